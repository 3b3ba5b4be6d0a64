Imports System.IO
Imports System.Net.Mail
Module mdlMail
    Public Const sysProductName As String = "iMAIL"
    Public Const sysMailControl As String = "controlmail@correo.example"
    Public Const sysProductoNoRegistradoMailsMax As Integer = 7
    Public myCntMailSenderAppName As String = "mailSender"
    Public myCntMailSenderSection As String = "mailSender"
    Public myCntMailSenderKeyTo As String = "mailto"

    Public sysProductoRegistrado As Boolean = False

    ''' <summary>
    ''' Same check as clsBoxMail.MailAdressCheck: a malformed address makes MailAddress throw, which
    ''' yields False.
    ''' </summary>
    Public Function fnMailAdressCheck(ByVal strMailAdress As String) As Boolean
        Try
            Dim testMailAdress As New MailAddress(strMailAdress)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns the distinct src values of the HTML file in first-appearance order, or Nothing after
    ''' showing any error.
    ''' </summary>
    Public Function fnMailSrc(ByVal htmPathname As String) As List(Of String)
        Try

            Dim resultFiles As New List(Of String)
            Dim htmlBody As String = IO.File.ReadAllText(htmPathname)
            Dim posSrc, posSrcStart, posSrcEnd As Integer


            posSrc = htmlBody.IndexOf("src=", StringComparison.OrdinalIgnoreCase)
            Do While posSrc > -1
                ' Skipping five characters passes over src= and its opening double quote, and the
                ' value is read up to the next double quote. For <img src="a.png"> this yields
                ' a.png.
                posSrcStart = posSrc + 5
                posSrcEnd = htmlBody.IndexOf("""", posSrcStart + 1)
                Dim resultFile As String = htmlBody.Substring(posSrcStart, posSrcEnd - posSrcStart)
                If Not resultFiles.Contains(resultFile) Then
                    resultFiles.Add(resultFile)
                End If
                ' The search resumes at the closing quote, so each attribute is read only once.
                posSrc = htmlBody.IndexOf("src=", posSrcEnd, StringComparison.OrdinalIgnoreCase)
            Loop

            Return resultFiles
        Catch ex As Exception
            MessageBox.Show(ex.Message, "error en: fnMailImages", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End Try
    End Function
End Module
