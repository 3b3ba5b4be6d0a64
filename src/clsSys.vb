''' <summary>
''' Builds one set of shared application services from a single connection string: an OleDb-backed
''' DBM, a ContactoAdmin that works over that same DBM instance, and a mail configuration loaded
''' right away. The connection string is kept and exposed read-only.
''' </summary>
Public Class clsSys

    Public DBM As clsDbm
    Public ContactoAdmin As clsContactoAdmin
    Public Config As configMail

    Private myConnectionString As String

    Public Sub New(ByVal appName As String, ByVal connectionString As String)
        myConnectionString = connectionString
        ' LogErrorTxt is handed over as a delegate, so the DBM can call this private method.
        DBM = New clsDbmOleDb(connectionString, AddressOf LogErrorTxt)
        ContactoAdmin = New clsContactoAdmin(DBM)
        Config = New configMail(appName)
        ' Load runs here, so Config already holds its loaded values when the constructor returns.
        Config.Load()
    End Sub

    Public ReadOnly Property ConnectionString() As String
        Get
            Return myConnectionString
        End Get
    End Property

    ''' <summary>
    ''' Appends one line per error to logError.txt beside the executable; the first call creates the
    ''' file with an INICIO line. Each line is "timestamp|SRC:source|MSG:message".
    ''' </summary>
    Private Sub LogErrorTxt(ByVal errMessage As String, ByVal errSource As String)
        Dim FILE_NAME As String = My.Application.Info.DirectoryPath & "\logError.txt"
        Dim objWriter As System.IO.StreamWriter
        If (Not System.IO.File.Exists(FILE_NAME)) Then
            objWriter = System.IO.File.CreateText(FILE_NAME)
            objWriter.WriteLine(Now.ToString("yyyy/MM/dd HH:mm:ss") & "|" & "INICIO:")
            objWriter.Flush()
            objWriter.Close()
        End If
        ' Runs on every call, including the first, so a new file gets the INICIO line followed by
        ' this error.
        objWriter = System.IO.File.AppendText(FILE_NAME)
        objWriter.WriteLine(Now.ToString("yyyy/MM/dd HH:mm:ss") & "|" & "SRC:" & errSource & "|" & "MSG:" & errMessage)
        objWriter.Flush()
        objWriter.Close()
    End Sub

End Class
