Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' A small SMTP server on 127.0.0.1:25 that keeps, in order, each message it is sent. netDumbster
''' drops the connection under Mono on a message with an attachment or alternate views (Mono's
''' AttachmentBase.ContentId is Nothing where .NET makes one up), so the tests use this instead.
''' </summary>
Public Class SmtpSink
    Implements IDisposable

    Private ReadOnly myListener As New TcpListener(IPAddress.Loopback, 25)
    Public ReadOnly Received As New Concurrent.ConcurrentQueue(Of MimeKit.MimeMessage)

    Public Sub New()
        myListener.Start()
        Dim serving As New Threading.Thread(AddressOf Serve) With {.IsBackground = True}
        serving.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        myListener.Stop()
    End Sub

    Private Sub Serve()
        Try
            Do
                Using client As TcpClient = myListener.AcceptTcpClient()
                    Dim reader As New IO.StreamReader(client.GetStream(), Text.Encoding.UTF8)
                    Dim writer As New IO.StreamWriter(client.GetStream(), Text.Encoding.ASCII) With {.AutoFlush = True, .NewLine = vbCrLf}
                    writer.WriteLine("220 localhost")
                    Dim line As String = reader.ReadLine()
                    Do While line IsNot Nothing AndAlso Not line.ToUpperInvariant().StartsWith("QUIT")
                        If line.ToUpperInvariant() = "DATA" Then
                            writer.WriteLine("354 end with .")
                            Dim data As New Text.StringBuilder
                            line = reader.ReadLine()
                            Do Until line = "."
                                data.Append(If(line.StartsWith(".."), line.Substring(1), line)).Append(vbCrLf)
                                line = reader.ReadLine()
                            Loop
                            Received.Enqueue(MimeKit.MimeMessage.Load(New IO.MemoryStream(Text.Encoding.UTF8.GetBytes(data.ToString()))))
                        End If
                        writer.WriteLine("250 ok")
                        line = reader.ReadLine()
                    Loop
                    If line IsNot Nothing Then writer.WriteLine("221 bye")
                End Using
            Loop
        Catch ex As SocketException
            ' Dispose stopped the listener.
        End Try
    End Sub
End Class
