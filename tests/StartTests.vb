
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The start, Configuración and Nuevo e-mail's frmMail, each driven as a user drives it.
''' </summary>
Public Class StartTests
    ''' <summary>
    ''' frmMain as My.Application makes it: the unregistered warning answered. Any other box, such
    ''' as the one for a missing frmMain.htm, fails Drive.
    ''' </summary>
    Public Shared Function StartMain() As frmMain
        Dim main As frmMain = Nothing
        ' Drive runs the constructor while its timer answers the warning box it shows. The step
        ' matches any message box whose text contains this phrase, so a different box fails its
        ' assertion.
        Drive(Sub() main = New frmMain(), Answer("producto sin registrar. cantidad máxima de envios: 7", DialogResult.OK))
        ' The constructor only builds the form, so it must be shown here before the tests read its
        ' state.
        main.Show()
        Return main
    End Function

    <Fact>
    Public Sub StartWarnsUnregisteredAndLoadsTheBanner()
        Using main As frmMain = StartMain()
            Assert.Equal("infoMail - 2010 (producto sin registrar)", main.Text)
            Assert.True(main.btnRegistrar.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ConfiguracionSavesTheTypedValues()
        Using main As frmMain = StartMain()
            ' Clicking the button opens the dialog modally, and Drive's step fills it in while the
            ' dialog waits.
            Drive(Sub() main.btnConfig.PerformClick(),
                  OnForm(Of clsBoxInput)(
                      Sub(box)
                          ' Controls(key) looks fields up by control Name, and here the names are
                          ' the label texts with their ampersands.
                          box.grpMain.Controls("Servidor &SMTP").Text = "127.0.0.1"
                          box.grpMain.Controls("&Usuario (SMTP)").Text = "usuario"
                          box.grpMain.Controls("&Contraseña (SMTP)").Text = "clave"
                          box.grpMain.Controls("Correo &electrónico").Text = "yo@correo.example"
                          box.grpMain.Controls("&Remitente").Text = "Remitente de prueba"
                          box.grpMain.Controls("Retraso entre envíos (segundos)").Text = "0.2"
                          Click(box, "&Aceptar")
                      End Sub))
            ' The main form is enabled again only once the dialog has closed.
            Assert.True(main.Enabled)
            ' A fresh configMail reads from storage, so these checks prove the values were saved
            ' and not just held in memory.
            Dim saved As New configMail("infoMail")
            saved.Load()
            Assert.Equal("127.0.0.1", saved.smtpServer)
            Assert.Equal("usuario", saved.smtpUser)
            Assert.Equal("clave", saved.smtpPass)
            Assert.Equal("yo@correo.example", saved.fromMail)
            Assert.Equal("Remitente de prueba", saved.fromDisplayName)
            Assert.Equal(0.2!, saved.retardo)
            ' Where the decimal separator is a comma, the delay shown and saved still reads back.
            Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
            ' es-AR writes 0.2 as "0,2". Accepting the dialog unchanged saves the shown delay
            ' again under that culture.
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("es-AR")
            Try
                Drive(Sub() main.btnConfig.PerformClick(), OnForm(Of clsBoxInput)(Sub(box) Click(box, "&Aceptar")))
                saved.Load()
            Finally
                ' The culture is restored even on failure, because the tests share one thread and
                ' run one after another.
                Threading.Thread.CurrentThread.CurrentCulture = culture
            End Try
            Assert.Equal(0.2!, saved.retardo)
        End Using
    End Sub

    <Fact>
    Public Sub RegistrarWithAWrongKeyOrCancelarStaysUnregistered()
        Dim keyFile As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "iMAIL.key")
        Dim codes As New List(Of String)
        Using main As frmMain = StartMain()
            ' The steps run in order: first the registration box with its title, then the message
            ' box that follows it.
            Drive(Sub() main.btnRegistrar.PerformClick(),
                  OnForm(Of clsBoxInput)(Sub(b)
                                             ' Only sunken labels with text are taken as the codes
                                             ' shown; five codes of five characters each are
                                             ' expected.
                                             codes.AddRange(From l In b.grpMain.Controls.OfType(Of Label)() Where l.BorderStyle = BorderStyle.Fixed3D AndAlso l.Text <> "" Select l.Text)
                                             b.grpMain.Controls("0").Text = "AAAAA"
                                             Click(b, "&Aceptar")
                                         End Sub, "infoBOX - Registración"),
                  Answer("producto sin registrar", DialogResult.OK))
            Assert.Equal(5, codes.Count)
            Assert.All(codes, Sub(code) Assert.Equal(5, code.Length))
            ' A wrong key must leave no key file next to the test assembly.
            Assert.False(IO.File.Exists(keyFile))
            ' Cancelling shows the same unregistered message box.
            Drive(Sub() main.btnRegistrar.PerformClick(),
                  OnForm(Of clsBoxInput)(Sub(b) Click(b, "&Cancelar"), "infoBOX - Registración"),
                  Answer("producto sin registrar", DialogResult.OK))
            Assert.False(IO.File.Exists(keyFile))
            Assert.True(main.Enabled)
        End Using
    End Sub
End Class
