''' <summary>
''' Holds the SMTP sender settings and a delay value, and persists them with SaveSetting and
''' GetSetting under the application name given at construction and one fixed section. Save writes
''' each public field under its own key, and Load reads them back. Keys never written yield the
''' defaults passed in Load. Both methods share the key constants, so renaming one leaves values
''' stored under the old name unread.
''' </summary>
Public Structure configMail
    Public smtpServer As String
    Public smtpUser As String
    Public smtpPass As String
    Public fromMail As String
    Public fromDisplayName As String
    Public retardo As Single

    ''' <summary>
    ''' This is the first key of every stored value and is set only by New(appName), so Save and
    ''' Load depend on an instance built that way.
    ''' </summary>
    Private myAppName As String

    Private Const myCntSection As String = "ConfigMail"
    Private Const myCntKeyServer As String = "smtpServer"
    Private Const myCntKeyUser As String = "stmpUser"
    Private Const myCntKeyPass As String = "smtpPass"
    Private Const myCntKeyMail As String = "fromMail"
    Private Const myCntKeyName As String = "fromDisplayName"
    Private Const myCntKeyDelay As String = "delay"

    Public Sub New(ByVal appName As String)
        myAppName = appName
    End Sub

#Region "Public methods"
    Public Sub Save()
        SaveSetting(myAppName, myCntSection, myCntKeyServer, smtpServer)
        SaveSetting(myAppName, myCntSection, myCntKeyUser, smtpUser)
        SaveSetting(myAppName, myCntSection, myCntKeyPass, smtpPass)
        SaveSetting(myAppName, myCntSection, myCntKeyMail, fromMail)
        SaveSetting(myAppName, myCntSection, myCntKeyName, fromDisplayName)
        ' Written with '.' whatever the culture, as Val reads it back in Load.
        SaveSetting(myAppName, myCntSection, myCntKeyDelay, retardo.ToString(Globalization.CultureInfo.InvariantCulture))
    End Sub

    Public Sub Load()
        smtpServer = GetSetting(myAppName, myCntSection, myCntKeyServer, "smtp.tu-servidor.com.ar")
        smtpUser = GetSetting(myAppName, myCntSection, myCntKeyUser, "tu-usuario@tu-servidor.com.ar")
        smtpPass = GetSetting(myAppName, myCntSection, myCntKeyPass, "")
        fromMail = GetSetting(myAppName, myCntSection, myCntKeyMail, "tu-correo@tu-servidor.com.ar")
        fromDisplayName = GetSetting(myAppName, myCntSection, myCntKeyName, "tu nombre")
        ' Val reads up to the first character it can't parse, so "0.25" gives 0.25 and an
        ' unreadable value gives 0; the Double result is narrowed to Single.
        retardo = Val(GetSetting(myAppName, myCntSection, myCntKeyDelay, "0.1"))
    End Sub
#End Region

End Structure
