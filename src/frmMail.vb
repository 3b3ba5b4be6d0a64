Imports System.Net.Mail
''' <summary>
''' Redacta un e-mail y lo envía, uno por contacto, con un solo clsBoxMail.
''' </summary>
Public Class frmMail
    Private myRetardo As Single
    Private myContactList As List(Of clsContacto)
    Private myHtmPathname As String
    Private myEncabezado As Boolean
    Private myBoxMail As clsBoxMail

    ''' <summary>
    ''' Con htmPathname el cuerpo es ese archivo HTML; sin él, el texto del mensaje, precedido por el
    ''' nombre del contacto cuando encabezado es True. Muestra la ventana en forma modal.
    ''' </summary>
    Public Sub fnInit(ByVal connectionString As String, ByVal smtpServer As String, ByVal smtpUser As String, ByVal smtpPass As String, ByVal fromMail As String, ByVal fromDisplayName As String, ByVal retardo As Single, ByVal contactList As List(Of clsContacto), ByVal htmPathname As String, ByVal encabezado As Boolean)
        myRetardo = retardo
        myContactList = contactList
        myHtmPathname = htmPathname
        myEncabezado = encabezado
        myBoxMail = New clsBoxMail(smtpServer, smtpUser, smtpPass, fromMail, fromDisplayName)
        If myHtmPathname <> "" Then
            lblMensaje.Text = "Archivo HTML"
            txtMensaje.Text = myHtmPathname
            txtMensaje.ReadOnly = True
        End If
        Me.ShowDialog()
    End Sub

    Private Sub btnAdjuntar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdjuntar.Click
        Dim adjunto As String = myBoxMail.AdjuntarDialog()
        If adjunto <> "" Then lstAdjuntos.Items.Add(adjunto)
    End Sub

    ''' <summary>
    ''' Sin registrar, solo los primeros sysProductoNoRegistradoMailsMax contactos reciben el e-mail.
    ''' Entre dos envíos espera myRetardo segundos; el Cancelar del despachador detiene el envío.
    ''' </summary>
    Private Sub btnEnviar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnviar.Click
        Dim cantidad As Integer = myContactList.Count
        If Not sysProductoRegistrado Then cantidad = Math.Min(cantidad, sysProductoNoRegistradoMailsMax)
        Dim enviados As Integer = 0
        Dim mySender As New frmMailSender("Enviando...")
        For i As Integer = 0 To cantidad - 1
            Dim myContacto As clsContacto = myContactList(i)
            If i > 0 Then Threading.Thread.Sleep(CInt(myRetardo * 1000))
            If Not mySender.fnShow(myContacto.Email, CByte(i * 100 / cantidad)) Then Exit For
            With myBoxMail
                .ToClear()
                .ToAdd(New MailAddress(myContacto.Email, myContacto.Nombre))
                If myHtmPathname <> "" Then
                    .RedactarHtm(txtAsunto.Text, myHtmPathname)
                Else
                    .RedactarString(txtAsunto.Text, False, IIf(myEncabezado, myContacto.Nombre & vbCrLf, "").ToString & txtMensaje.Text)
                End If
                If .Enviar() Then enviados += 1
            End With
        Next
        mySender.Dispose()
        MessageBox.Show("e-mails enviados: " & enviados.ToString, "enviar", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
