''' <summary>
''' Main window of a mailing tool. It checks a registration key, opens the system object over the
''' Access file base2010.mdb, and shows a banner page from the web when a ping succeeds, or from a
''' local file otherwise. The buttons lead to contact-group management, SMTP settings, and the
''' mailing flow: pick active groups, validate each contact's address, choose the mail type, then
''' pass the contacts and settings to frmMail.fnInit. mySys is built in the constructor and used by
''' the contacts, config and email handlers. The flag sysProductoRegistrado is written by fnCheckKey
''' and read when the title is built.
''' </summary>
Public Class frmMain
    Private Const myCntWebInit As String = "http://www.vendorsite.example/infoMail/frmMain.htm"

    Private mySys As clsSys

    Public Sub New()
        ' Each startup stage writes its label here before it runs, so the catch caption shows
        ' which stage failed.
        Dim myLastRoutineString As String = ""

        Try

            ' This call is required by the designer.
            InitializeComponent()
            ' Add any initialization after the InitializeComponent() call.
            lblVersion.Text = "2010.012"

            myLastRoutineString = "VERIFICA PRODUCTO-REGISTRADO"
            If (Not fnCheckKey()) Then
                btnRegistrar.Enabled = True
                MessageBox.Show("producto sin registrar. cantidad máxima de envios: " & CStr(sysProductoNoRegistradoMailsMax), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                btnRegistrar.Enabled = False
            End If

            myLastRoutineString = "INICIALIZA LA VARIABLE <SYS>"
            ' The connection string points to base2010.mdb in the application directory, so the
            ' database must sit next to the executable.
            mySys = New clsSys("infoMail", "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & My.Application.Info.DirectoryPath & "\base2010.mdb")
            ' IIf returns Object, hence the ToString; " (producto sin registrar)" is appended only
            ' while the flag is False.
            Me.Text = "infoMail - 2010" & IIf(sysProductoRegistrado, "", " (producto sin registrar)").ToString


            'si existe la conexion a internet cargo el sitio web; caso contrario el archivo LOCAL
            myLastRoutineString = "CARGA BANNER INICIAL INTERNER/LOCAL"
            ' The ping timeout is in milliseconds: 100 when the /dev command-line switch is
            ' present, 5000 otherwise; a failed or throwing ping falls through to the local
            ' banner.
            If (fnPing("www.vendorsite.example", IIf(fnBoxCommandParamExists("/dev"), 100, 5000))) Then
                myLastRoutineString = "CARGA BANNER DE INTERNET"
                wbrMain.Url = New Uri(myCntWebInit)
            Else
                myLastRoutineString = "CARGA BANNER LOCAL"
                Dim localFilename = My.Application.Info.DirectoryPath & "\frmMain.htm"
                ' When the local page is also missing, only a message is shown and construction
                ' continues, so the form opens with an empty browser.
                If (My.Computer.FileSystem.FileExists(localFilename)) Then
                    wbrMain.DocumentText = My.Computer.FileSystem.ReadAllText(localFilename)
                Else
                    MessageBox.Show("archivo no se encuentra: " & localFilename, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                End If
            End If

        Catch exError As Exception
            MessageBox.Show(Err.Number & " - " & Err.Description, "error en: frmMain.New/" & myLastRoutineString, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the key file in the application directory under the code "iMAIL" and stores the result
    ''' in the shared flag; the register button stays enabled only while unregistered, keeping
    ''' button state and flag in step.
    ''' </summary>
    Private Function fnCheckKey() As Boolean
        Dim myBoxKeyCode As New clsBoxKeyCode("iMAIL", My.Application.Info.DirectoryPath)
        sysProductoRegistrado = myBoxKeyCode.CheckFileKey
        btnRegistrar.Enabled = Not sysProductoRegistrado
        Return sysProductoRegistrado
    End Function

    ''' <summary>
    ''' Network.Ping throws on failures such as an unresolvable host; every exception maps to False,
    ''' so callers only choose between the web and local banners.
    ''' </summary>
    Private Function fnPing(ByVal hostNameOrAdress As String, ByVal timeout As Integer) As Boolean
        Try
            Return My.Computer.Network.Ping(hostNameOrAdress, timeout)
        Catch e As Exception
            Return False
        End Try
    End Function

    Private Sub btnRegistrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegistrar.Click
        ' The key file is re-read first, so an already registered product just gets a
        ' confirmation.
        If (fnCheckKey()) Then
            MessageBox.Show("producto registrado", My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            Dim myBoxKeyCode As New clsBoxKeyCode("iMAIL", My.Application.Info.DirectoryPath)
            ' Only when the entered key is accepted is the key file checked again to confirm
            ' registration; both failure paths force the flag to False and warn.
            If (myBoxKeyCode.ValidateInputKey) Then
                If (fnCheckKey()) Then
                    MessageBox.Show("producto registrado satisfactoriamente", My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    sysProductoRegistrado = False
                    MessageBox.Show("producto sin registrar", My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Else
                sysProductoRegistrado = False
                MessageBox.Show("producto sin registrar", My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End If
    End Sub

    ''' <summary>
    ''' End stops the process at once, without raising the form's closing events.
    ''' </summary>
    Private Sub btnSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSalir.Click
        End
    End Sub

    Private Sub btnContactos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnContactos.Click
        Try
            Dim myContactoGrupo As clsContactoGrupo
            ' The group dialog reopens after each group's contact dialog closes; the loop ends
            ' when Grupo_Admin returns Nothing.
            Do
                myContactoGrupo = mySys.ContactoAdmin.Grupo_Admin
                If (Not myContactoGrupo Is Nothing) Then
                    mySys.ContactoAdmin.AdminDialog_GrupoActivo(myContactoGrupo.Id, True, False, 0)
                End If
            Loop While Not myContactoGrupo Is Nothing
            Me.Focus()
        Catch exError As Exception
            MessageBox.Show(exError.Message, Me.Name & ".btnContactos", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConfig.Click
        Dim myBoxInput As New clsBoxInput
        With myBoxInput
            .fnHeader("Configuración", "determine los valores de conexión para el envío del e-mails")

            ' Each field uses the same string as label and key, and fnGetText below must repeat it
            ' exactly, including the & accelerator.
            .fnAddInputText("Servidor &SMTP", "Servidor &SMTP", mySys.Config.smtpServer)
            .fnAddInputText("&Usuario (SMTP)", "&Usuario (SMTP)", mySys.Config.smtpUser)
            .fnAddInputText("&Contraseña (SMTP)", "&Contraseña (SMTP)", mySys.Config.smtpPass)
            .fnAddInputText("Correo &electrónico", "Correo &electrónico", mySys.Config.fromMail)
            .fnAddInputText("&Remitente", "&Remitente", mySys.Config.fromDisplayName)
            .fnAddInputText("Retraso entre envíos (segundos)", "Retraso entre envíos (segundos)", mySys.Config.retardo.ToString(Globalization.CultureInfo.InvariantCulture))

            ' fnShowOkCancel returns a string, so it is compared with the name "OK".
            If .fnShowOkCancel("Configuración") = DialogResult.OK.ToString Then
                mySys.Config.smtpServer = .fnGetText("Servidor &SMTP")
                mySys.Config.smtpUser = .fnGetText("&Usuario (SMTP)")
                mySys.Config.smtpPass = .fnGetText("&Contraseña (SMTP)")
                mySys.Config.fromMail = .fnGetText("Correo &electrónico")
                mySys.Config.fromDisplayName = .fnGetText("&Remitente")
                mySys.Config.retardo = Val(.fnGetText("Retraso entre envíos (segundos)"))
                ' Save runs only after all six fields are assigned; Cancel leaves the
                ' configuration untouched.
                mySys.Config.Save()
            End If
        End With
    End Sub

    Private Sub btnEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEmail.Click
        Try
            ' Only active groups are offered, each pre-checked.
            Dim myContactoGrupoList As List(Of clsContactoGrupo) = mySys.ContactoAdmin.Grupo_FindAll_Activo(True)
            Dim myContactoGrupoIEnumerator As IEnumerator(Of clsContactoGrupo) = myContactoGrupoList.GetEnumerator

            With New clsBoxInputCheckList
                .fnHeader("Seleccionar destinatarios", "seleccione los grupos a los que desea enviarles el e-mail")
                myContactoGrupoIEnumerator.Reset()
                While myContactoGrupoIEnumerator.MoveNext()
                    .fnAddItem(myContactoGrupoIEnumerator.Current, True)
                End While

                If .fnShowOkCancel("Seleccionar destinatarios") = DialogResult.OK.ToString Then
                    ' The list is replaced by the checked groups only; the unchecked ones are
                    ' dropped.
                    myContactoGrupoList = .fnGetChecked(Of clsContactoGrupo)(True)

                    Dim myContactoList As New List(Of clsContacto)
                    With New frmMailSender("Verificando direcciones...")
                        For Each myContactoGrupo As clsContactoGrupo In myContactoGrupoList
                            ' i restarts for each group, and i Mod 100 makes the progress value
                            ' wrap from 0 to 99; the 250th contact has i = 249, shown as 49.
                            Dim i As Integer = 0
                            For Each myContacto As clsContacto In mySys.ContactoAdmin.Contacto_FindAll_Grupo(myContactoGrupo.Id)
                                .fnShow(myContacto.Email, i Mod 100)
                                i += 1
                                ' Only addresses that pass fnMailAdressCheck are kept; an invalid
                                ' one asks whether to continue.
                                If (fnMailAdressCheck(myContacto.Email)) Then
                                    myContactoList.Add(myContacto)
                                Else
                                    ' Answering No closes the progress window and leaves the handler,
                                    ' sending nothing, even for addresses already accepted.
                                    If (MessageBox.Show("La direccion de e-mail [" & myContacto.Email & "] del contacto [" & myContactoGrupo.Nombre & "\" & myContacto.Nombre & "] no es válida" & vbCrLf & vbCrLf & "¿ Desea continuar ?", "verificación e-mail", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No) Then
                                        .Dispose()
                                        Exit Sub
                                    End If
                                End If
                            Next
                        Next
                        ' The progress window closes before the mail-type dialog opens.
                        .Dispose()
                    End With
                    ' The list is empty when no group was checked, when the groups have no
                    ' contacts, or when every address failed and the user chose to continue.
                    If (myContactoList.Count > 0) Then
                        Dim myFrmMail As New frmMail
                        With New clsBoxInput
                            .fnHeader("Tipo de e-mail", "seleccione el tipo de e-mail que desea enviar")
                            .fnAddInputRadio("&Tipo de e-mail", "&Tipo de e-mail")
                            .fnAddInputRadioItem("&Tipo de e-mail", "&Texto plano", "&Texto plano", True)
                            .fnAddInputRadioItem("&Tipo de e-mail", "Texto plano con &encabezado", "Texto plano con &encabezado", False)
                            .fnAddInputRadioItem("&Tipo de e-mail", "A&rchivo HTML", "A&rchivo HTML", False)

                            ' Cancelling here leaves myFrmMail unused, and nothing is sent.
                            If .fnShowOkCancel("Tipo de e-mail") = DialogResult.OK.ToString Then
                                ' The HTML option needs a .htm file; its path is passed with False
                                ' for the header flag, and cancelling the file dialog sends
                                ' nothing.
                                If (.fnGetRadioItem("&Tipo de e-mail", "A&rchivo HTML")) Then
                                    Dim myFileDialog As New OpenFileDialog
                                    With myFileDialog
                                        .Filter = "Archivos HTML (*.htm)|*.htm"
                                        .Title = "Archivo HTML"
                                        .Multiselect = False
                                        .InitialDirectory = "c:\"
                                        If (.ShowDialog = Windows.Forms.DialogResult.OK) Then
                                            ' fnInit gets the connection string, SMTP server,
                                            ' user, password, sender address and name, the delay
                                            ' in seconds, the validated contacts, and the file
                                            ' path.
                                            myFrmMail.fnInit(mySys.ConnectionString, mySys.Config.smtpServer, mySys.Config.smtpUser, mySys.Config.smtpPass, mySys.Config.fromMail, mySys.Config.fromDisplayName, mySys.Config.retardo, myContactoList, .FileName, False)
                                        End If
                                    End With
                                Else
                                    ' Both plain-text choices pass an empty file path; the final
                                    ' argument is True only when the plain text with header option
                                    ' is selected.
                                    myFrmMail.fnInit(mySys.ConnectionString, mySys.Config.smtpServer, mySys.Config.smtpUser, mySys.Config.smtpPass, mySys.Config.fromMail, mySys.Config.fromDisplayName, mySys.Config.retardo, myContactoList, "", .fnGetRadioItem("&Tipo de e-mail", "Texto plano con &encabezado"))
                                End If
                            Else
                            End If
                        End With
                    Else
                        MessageBox.Show("no se ha seleccionado ningun destinatario", "enviar", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                End If
            End With

        Catch exError As Exception
            ' Errors anywhere in the mailing flow end up here and are only shown.
            MessageBox.Show(Err.Number & " - " & Err.Description, "error en: frmMain.btnEmail", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    
End Class
