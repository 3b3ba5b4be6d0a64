Imports System.Net.Mail
Public Class clsBoxMail
    Private i As Integer
    Private myMail As New MailMessage()
    Private adjuntos As Attachment
    Private envio As New SmtpClient()
    ''' <summary>
    ''' adaux collects every file picked through AdjuntarDialog as "path; " entries, in selection
    ''' order.
    ''' </summary>
    Private adaux, auxdir, auxdir2, auxdir3, auxcc, auxcc2, auxcco, auxcco2 As String
    ''' <summary>
    ''' Stream of the last file opened by AdjuntarDialog. It stays open while its attachment remains
    ''' in the message.
    ''' </summary>
    Private dato As System.IO.FileStream
    Private opfArchivos As New OpenFileDialog
    ''' <summary>
    ''' Sets up an SMTP client on fixed port 25 with the given credentials and sets the sender once.
    ''' Recipients, body and attachments are added later and persist across sends.
    ''' </summary>
    Public Sub New(strSmtpServer As String, strSmtpUser As String, strSmtpPass As String, strFromAdress As String, strFromDisplayName As String)
        envio.Credentials = New Net.NetworkCredential(strSmtpUser, strSmtpPass)
        envio.Host = strSmtpServer
        envio.Port = 25

        myMail.From = New MailAddress(strFromAdress, strFromDisplayName)
    End Sub
#Region "mail:sender"
#Region "adress"
    Public Function MailAdressCheck(ByVal strMailAdress As String) As Boolean
        Try
            ' The MailAddress constructor throws on a malformed address, and that exception is
            ' turned into False.
            Dim testMailAdress As New MailAddress(strMailAdress)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns the same instance so that calls can be chained.
    ''' </summary>
    Public Function ToAdd(ByVal mailPara As MailAddress) As clsBoxMail
        myMail.To.Add(mailPara)

        Return Me
    End Function
    Public Function ToClear() As clsBoxMail
        myMail.To.Clear()
        Return Me
    End Function
    Public Function ToToString() As String
        Return myMail.To.ToString
    End Function
#End Region
#Region "adjuntar"
    Public Sub Adjuntar(fileName As String)
        ' An Attachment built from a path reads the file itself, whereas AdjuntarDialog opens its
        ' own stream.
        myMail.Attachments.Add(New Attachment(fileName))
    End Sub
    Public Function AdjuntarDialog() As String
        Try
            opfArchivos.Filter = "Todos los Archivos (*.*)|*.*"
            opfArchivos.Title = "Adjuntar Archivos"
            opfArchivos.Multiselect = False
            opfArchivos.InitialDirectory = "c:\"
            ' Only one file can be selected. Cancelling returns "" and attaches nothing.
            If opfArchivos.ShowDialog = DialogResult.OK Then
                If adaux = "" Then
                    adaux = opfArchivos.FileName & "; "
                Else
                    Me.adaux += opfArchivos.FileName & "; "
                End If

                dato = New System.IO.FileStream(opfArchivos.FileName, IO.FileMode.Open, IO.FileAccess.Read)
                ' The attachment is named with the file name only, so its name omits the local
                ' directory.
                adjuntos = New Attachment(dato, IO.Path.GetFileName(opfArchivos.FileName))
                myMail.Attachments.Add(adjuntos)

                Return opfArchivos.FileName
            End If

            Return ""

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Correo", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return ""
        End Try
    End Function
    Public Sub BorrarAdjuntos()
        ' Disposing an attachment closes the file stream that AdjuntarDialog opened.
        For Each adjunto As Attachment In myMail.Attachments
            adjunto.Dispose()
        Next
        ' The collection is cleared after disposing, so the message keeps no disposed attachments
        ' for a later send.
        myMail.Attachments.Clear()
    End Sub
#End Region
#Region "redactar"
    Public Sub RedactarString(asunto As String, isBodyHtml As Boolean, body As String)
        With myMail
            .Subject = asunto
            .IsBodyHtml = isBodyHtml
            .Body = body
        End With
    End Sub
    ''' <summary>
    ''' Replaces any earlier alternate views with the two given ones. The caller supplies their
    ''' content and linked resources.
    ''' </summary>
    Public Sub RedactarPlantilla(asunto As String, alternateViewHtml As AlternateView, alternateViewJpg As AlternateView)
        With myMail
            .Subject = asunto
            .IsBodyHtml = True
            .AlternateViews.Clear()
            .AlternateViews.Add(alternateViewHtml)
            .AlternateViews.Add(alternateViewJpg)
        End With
    End Sub
    Public Sub RedactarHtm(mailAsunto As String, mailHtmPathname As String)
        Dim htmlBody As String = IO.File.ReadAllText(mailHtmPathname)
        Dim ResourceIds As New Dictionary(Of String, String)
        Dim conta As Integer = 0
        ' Each distinct src value gets a content id img1, img2, ... in order of first appearance,
        ' and every occurrence in the HTML is rewritten to cid:imgN. For example, src="logo.png"
        ' becomes src="cid:img1".
        For Each mailSrc As String In fnMailSrc(mailHtmPathname)
            conta += 1
            Dim cid As String = "img" & conta.ToString
            ResourceIds.Add(mailSrc, cid)
            htmlBody = htmlBody.Replace(mailSrc, "cid:" & cid)
        Next

        ' Both views carry the same rewritten HTML. One is labelled plain text and the other HTML.
        Dim htmlViewText As AlternateView = AlternateView.CreateAlternateViewFromString(htmlBody, Nothing, Net.Mime.MediaTypeNames.Text.Plain)
        Dim htmlView As AlternateView = AlternateView.CreateAlternateViewFromString(htmlBody, Nothing, Net.Mime.MediaTypeNames.Text.Html)

        ' This second pass reads the file again through fnMailSrc. The dictionary from the first
        ' pass supplies each image's content id, and paths resolve against the HTML file's own
        ' directory.
        For Each mailSrc As String In fnMailSrc(mailHtmPathname)
            ' Only GIF, JPG and PNG sources become linked resources. Other src values are still
            ' rewritten to cid: but get no matching resource.
            Select Case IO.Path.GetExtension(mailSrc).ToUpper
                Case ".GIF"
                    Dim resource As LinkedResource = New LinkedResource(IO.Path.Combine(IO.Path.GetDirectoryName(mailHtmPathname), mailSrc), Net.Mime.MediaTypeNames.Image.Gif)
                    resource.ContentId = ResourceIds(mailSrc)
                    htmlView.LinkedResources.Add(resource)

                Case ".JPG"
                    Dim resource As LinkedResource = New LinkedResource(IO.Path.Combine(IO.Path.GetDirectoryName(mailHtmPathname), mailSrc), Net.Mime.MediaTypeNames.Image.Jpeg)
                    resource.ContentId = ResourceIds(mailSrc)
                    htmlView.LinkedResources.Add(resource)

                Case ".PNG"
                    Dim resource As LinkedResource = New LinkedResource(IO.Path.Combine(IO.Path.GetDirectoryName(mailHtmPathname), mailSrc), "image/png")
                    resource.ContentId = ResourceIds(mailSrc)
                    htmlView.LinkedResources.Add(resource)

            End Select
        Next

        With myMail
            .Subject = mailAsunto
            .IsBodyHtml = True
            ' The body is carried only by the alternate views, and any views from an earlier
            ' composition are dropped first.
            .AlternateViews.Clear()
            .AlternateViews.Add(htmlViewText)
            .AlternateViews.Add(htmlView)
        End With
    End Sub
#End Region
#Region "enviar"
    Public Function Enviar() As Boolean
        Try
            ' SSL is switched off on every send.
            envio.EnableSsl = False
            ' Mono's SmtpClient reads an attachment's stream from where the last send left it.
            For Each adjunto As Attachment In myMail.Attachments
                adjunto.ContentStream.Position = 0
            Next
            ' Nothing is cleared here, so the same message, with its recipients and attachments,
            ' can be sent again.
            envio.Send(myMail)
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "clsBoxError.enviar", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function
#End Region
#End Region
End Class
