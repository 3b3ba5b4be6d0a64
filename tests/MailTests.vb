
''' <summary>
''' frmMail.fnInit as frmMain.btnEmail_Click calls it, sending to an SMTP server on loopback.
''' </summary>
Public Class MailTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets its own server and folder, and
    ''' Dispose releases both.
    ''' </summary>
    Private ReadOnly myServer As New SmtpSink()
    ''' <summary>
    ''' A random folder under the temp path holds the attachment and the HTML files, and Dispose
    ''' deletes it with its contents.
    ''' </summary>
    Private ReadOnly myFolder As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())

    Public Sub New()
        IO.Directory.CreateDirectory(myFolder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        myServer.Dispose()
        IO.Directory.Delete(myFolder, True)
    End Sub

    Public Shared Function Contacts(ByVal count As Integer) As List(Of clsContacto)
        Return Enumerable.Range(1, count).Select(Function(i) New clsContacto(Nothing) With {.Nombre = "Contacto " & i, .Email = "c" & i & "@correo.example"}).ToList()
    End Function

    ''' <summary>
    ''' The step that only clicks Enviar on frmMail.
    ''' </summary>
    Public Shared ReadOnly Enviar As Stepper = OnForm(Of frmMail)(Sub(f) Click(f, "&Enviar"))

    Private Function Recipients() As IEnumerable(Of String)
        ' Each received message's one To address, in arrival order.
        Return myServer.Received.Select(Function(m) m.To.Mailboxes.Single().Address)
    End Function

    ''' <summary>
    ''' Opens frmMail, types the subject (and the message for the plain types), then takes the
    ''' steps; returns the closing message.
    ''' </summary>
    Private Function Send(ByVal list As List(Of clsContacto), ByVal htm As String, ByVal header As Boolean, ByVal retardo As Single, ByVal ParamArray steps As Stepper()) As String
        ' Receives the text of the closing message, which Send returns; Single fails the test
        ' unless it appeared exactly once.
        Dim seen As New List(Of String)
        Dim all As New List(Of Stepper) From {
            OnForm(Of frmMail)(Sub(f)
                                   f.txtAsunto.Text = "Novedades"
                                   ' The message is typed only for plain text; with an HTML file,
                                   ' txtMensaje shows the file's path.
                                   If htm = "" Then f.txtMensaje.Text = "Hola a todos"
                               End Sub)}
        all.AddRange(steps)
        ' Matches the closing message whatever its count and records its full text in seen.
        all.Add(Answer("e-mails enviados: ", DialogResult.OK, seen))
        ' The same arguments frmMain passes, with a loopback SMTP server and the delay given.
        Drive(Sub() Call New frmMail().fnInit("", "127.0.0.1", "usuario", "clave", "yo@correo.example", "Remitente", retardo, list, htm, header), all.ToArray())
        Return seen.Single()
    End Function

    <Fact>
    Public Sub PlainTextWithAnAttachmentReachesEachContact()
        Dim attachment As String = IO.Path.Combine(myFolder, "lista.txt")
        IO.File.WriteAllText(attachment, "precios de hoy")
        Assert.Equal("e-mails enviados: 2", Send(Contacts(2), "", False, 0,
            OnForm(Of frmMail)(Sub(f) Click(f, "A&djuntar...")), ChooseFile(attachment),
            OnForm(Of frmMail)(Sub(f)
                                   ' The list holds the full path AdjuntarDialog returned.
                                   Assert.Equal(attachment, f.lstAdjuntos.Items(0))
                                   Click(f, "&Enviar")
                               End Sub)))
        Assert.Equal({"c1@correo.example", "c2@correo.example"}, Recipients())
        For Each mail As MimeKit.MimeMessage In myServer.Received
            Assert.Equal("Novedades", mail.Subject)
            Assert.Equal("yo@correo.example", mail.From.Mailboxes.Single().Address)
            ' TrimEnd drops the line break that follows the body.
            Assert.Equal("Hola a todos", mail.TextBody.TrimEnd())
            Dim part As MimeKit.MimePart = CType(mail.Attachments.Single(), MimeKit.MimePart)
            ' The part's file name ends in the attachment's name.
            Assert.EndsWith("lista.txt", part.FileName)
            Using content As New IO.MemoryStream()
                part.Content.DecodeTo(content)
                Assert.Equal("precios de hoy", Text.Encoding.UTF8.GetString(content.ToArray()))
            End Using
        Next
    End Sub

    <Fact>
    Public Sub PlainTextWithHeaderStartsWithTheContactsName()
        Send(Contacts(2), "", True, 0, Enviar)
        ' With the header, each body starts with that contact's own name on a line of its own.
        Assert.Equal({"Contacto 1" & vbLf & "Hola a todos", "Contacto 2" & vbLf & "Hola a todos"}, myServer.Received.Select(Function(m) m.TextBody.TrimEnd()))
    End Sub

    <Fact>
    Public Sub HtmlFileSendsThePageWithItsImageEmbedded()
        Dim page As String = IO.Path.Combine(myFolder, "oferta.htm")
        ' Two images, one with a "./" prefix, the other with none, both beside the page.
        IO.File.WriteAllText(page, "<html><body><p>Oferta</p><img src=""./logo.png""><img src=""pie.gif""></body></html>")
        IO.File.WriteAllBytes(IO.Path.Combine(myFolder, "logo.png"), {137, 80, 78, 71})
        IO.File.WriteAllBytes(IO.Path.Combine(myFolder, "pie.gif"), {71, 73, 70, 56})
        Assert.Equal("e-mails enviados: 1", Send(Contacts(1), page, False, 0, Enviar))
        Dim mail As MimeKit.MimeMessage = myServer.Received.Single()
        Assert.Equal("Novedades", mail.Subject)
        Assert.Equal({"c1@correo.example"}, Recipients())
        ' Each img src is replaced by cid:img1, cid:img2 in the order the images appear.
        Assert.Equal("<html><body><p>Oferta</p><img src=""cid:img1""><img src=""cid:img2""></body></html>", mail.HtmlBody)
        Dim image As MimeKit.MimePart = mail.BodyParts.OfType(Of MimeKit.MimePart)().Single(Function(p) p.ContentId = "img1")
        ' Each image's content type follows its file's extension.
        Assert.Equal("image/png", image.ContentType.MimeType)
        Assert.Equal("image/gif", mail.BodyParts.OfType(Of MimeKit.MimePart)().Single(Function(p) p.ContentId = "img2").ContentType.MimeType)
    End Sub

    <Fact>
    Public Sub UnregisteredSendsToTheFirstSevenOnly()
        ' The tests run unregistered: nine contacts, cantidad = Min(9, 7) = 7.
        Assert.Equal("e-mails enviados: 7", Send(Contacts(9), "", False, 0, Enviar))
        Assert.Equal(Enumerable.Range(1, 7).Select(Function(i) "c" & i & "@correo.example"), Recipients())
    End Sub

    <Fact>
    Public Sub CancelarInTheProgressWindowStopsSending()
        ' With retardo 0.3, btnEnviar sleeps 300 ms before the second mail; once the first mail
        ' has arrived the step clicks Cancelar, the next fnShow returns False and the loop ends
        ' with one mail sent.
        Assert.Equal("e-mails enviados: 1", Send(Contacts(5), "", False, 0.3, Enviar,
            Function(top As Form) If(TypeOf top Is frmMailSender AndAlso Not myServer.Received.IsEmpty, Sub() Click(top, "&Cancelar"), Nothing)))
        Assert.Equal({"c1@correo.example"}, Recipients())
    End Sub

    <Fact>
    Public Sub CancelarSendsNothing()
        Drive(Sub() Call New frmMail().fnInit("", "127.0.0.1", "usuario", "clave", "yo@correo.example", "Remitente", 0, Contacts(2), "", False),
              OnForm(Of frmMail)(Sub(f) Click(f, "&Cancelar")))
        ' Cancelar closes frmMail without running btnEnviar, so nothing is sent.
        Assert.Empty(myServer.Received)
    End Sub
End Class
