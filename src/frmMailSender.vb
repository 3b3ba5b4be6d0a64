''' <summary>
''' Shows progress for a caller's loop: each fnShow call displays the current value and a 0–100
''' percent, then returns False once Cancel has been clicked.
''' </summary>
Public Class frmMailSender
    Private myCancel As Boolean = False
    Public Sub New(ByVal descripcion As String)

        ' Llamada necesaria para el Diseñador
        InitializeComponent()

        ' Agregar cualquier inicialización después de la llamada a InitializeComponent().
        Me.lblDescripcion.Text = descripcion
        Me.pgbSender.Maximum = 100
        Me.pgbSender.Minimum = 0
    End Sub
    Public Function fnShow(ByVal valor As String, ByVal percent As Byte) As Boolean

        Me.txtValor.Text = valor
        ' Percent must stay within 0–100; for example, 40 gives Value 40.
        Me.pgbSender.Value = CInt(Me.pgbSender.Maximum * percent / 100)
        My.Application.DoEvents()
        Me.Text = "infoMail "
        Me.btnCancelar.Enabled = True
        Me.Refresh()
        My.Application.DoEvents()

        Me.Show()
        ' DoEvents lets a pending Cancel click run before the flag is read.
        My.Application.DoEvents()

        Return Not myCancel

    End Function

    Private Sub btnCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelar.Click
        myCancel = True
        Me.btnCancelar.Enabled = False
    End Sub
End Class
