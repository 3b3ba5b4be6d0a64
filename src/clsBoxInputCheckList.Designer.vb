Partial Class clsBoxInputCheckList
    Inherits frmBoxInput

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'clsBoxCheckList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(584, 404)
        Me.Name = "clsBoxCheckList"
        Me.ResumeLayout(False)

    End Sub

End Class
