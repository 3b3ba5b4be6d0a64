' Collects standalone helpers for a Windows Forms program: lenient number conversion, command-line
' lookups, a large modal message box, a ping that never throws, bounded left and right substrings,
' a select-all handler, string-to-list splitting and an error box. The functions share no state
' and can be called in any order. Each reads only its arguments, the command line or the primary
' screen. The message box builds a new form on every call and blocks until the user answers.
Imports System.Windows.Forms
Imports System.Net.NetworkInformation

Module mdlBox
#Region "BOX PROPIO"
    ''' <summary>
    ''' Val reads the leading numeric part and gives 0 when there is none, so "12abc" gives 12 and
    ''' "abc" gives 0. CInt then rounds halves to even, so "2.5" gives 2.
    ''' </summary>
    Public Function CIntVal(ByVal strInput As String) As Integer
        Return CInt(Val(strInput))
    End Function
    Public Function CIntVal(ByVal objInput As Object) As Integer
        Return CInt(Val(objInput))
    End Function

    Public Function fnBoxCommandParamExists(ByVal paramName As String) As Boolean
        Dim strTemp As String
        ' Matches by case-insensitive substring within each argument, so "/db" also counts as
        ' present when an argument is "/DBX" or "x/db:main".
        For Each strTemp In My.Application.CommandLineArgs
            If InStr(strTemp, paramName, CompareMethod.Text) > 0 Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Function fnBoxCommandParamValue(ByVal param As String) As String
        Dim strTemp As String
        ' Searches the whole command line as one string and takes what follows the first match, up
        ' to the next space. With "/db:main /x" and param "/db:", the result is "main". A value
        ' therefore cannot contain spaces, and a missing parameter gives an empty string.
        If InStr(Command(), param, CompareMethod.Text) > 0 Then
            strTemp = Mid(Command(), InStr(Command(), param, CompareMethod.Text) + Len(param))
            If InStr(strTemp, " ", CompareMethod.Binary) > 0 Then
                Return Left(strTemp, InStr(strTemp, " ") - 1)
            End If
            Return strTemp
        End If
        Return ""

    End Function

    Public Function fnBoxMsgBig(ByVal msgText As String, ByVal msgCaption As String, ByVal msgButtons As MessageBoxButtons, ByVal msgIcon As MessageBoxIcon) As DialogResult
        Dim newMessageBox As New Form
        With newMessageBox
            .StartPosition = FormStartPosition.CenterScreen
            ' The dialog takes 44% of the primary screen's working height and 55% of its width.
            ' The label fills the top half and the button panel the bottom third.
            .Height = Screen.PrimaryScreen.WorkingArea.Height * 0.44
            .Width = Screen.PrimaryScreen.WorkingArea.Width * 0.55
            .Text = msgCaption
            Dim labelA As New Label
            labelA.Font = New System.Drawing.Font("Arial", 22, FontStyle.Regular)
            labelA.TextAlign = ContentAlignment.MiddleCenter
            labelA.AutoSize = False
            labelA.UseCompatibleTextRendering = True
            labelA.Top = 0
            labelA.Dock = DockStyle.Top
            labelA.Height = .Height * 0.5
            labelA.Text = msgText
            .Controls.Add(labelA)

            Dim panelA As New FlowLayoutPanel
            panelA.Dock = DockStyle.Bottom
            panelA.Height = .Height * 0.33
            ' Right-to-left flow puts the first button added at the far right, so the order of the
            ' blocks below sets the visual order. YesNoCancel shows Si, No, Cancelar from left to
            ' right, and AbortRetryIgnore shows Abortar, Reintentar, Ignorar.
            panelA.FlowDirection = FlowDirection.RightToLeft

            Dim gfont As New Font("Arial", 15, FontStyle.Regular)

            If msgButtons = MessageBoxButtons.OKCancel Or msgButtons = MessageBoxButtons.RetryCancel Or msgButtons = MessageBoxButtons.YesNoCancel Then
                Dim btnCancel As New Button
                btnCancel.Font = gfont
                btnCancel.Width = .Width * 0.2F
                btnCancel.Height = .Height * 0.3F
                ' Setting DialogResult on a button makes a click close the modal form and return
                ' that value from ShowDialog.
                btnCancel.DialogResult = Windows.Forms.DialogResult.Cancel
                btnCancel.Text = "&Cancelar"
                panelA.Controls.Add(btnCancel)
            End If

            If msgButtons = MessageBoxButtons.OK Or msgButtons = MessageBoxButtons.OKCancel Then
                Dim btnOk As New Button
                btnOk.Font = gfont
                btnOk.Width = .Width * 0.2F
                btnOk.Height = .Height * 0.3F
                btnOk.Text = "&Aceptar"
                btnOk.DialogResult = Windows.Forms.DialogResult.OK
                panelA.Controls.Add(btnOk)
            End If

            If msgButtons = MessageBoxButtons.YesNo Or msgButtons = MessageBoxButtons.YesNoCancel Then
                Dim btnNo As New Button
                btnNo.Font = gfont
                btnNo.Width = .Width * 0.2F
                btnNo.Height = .Height * 0.3F
                btnNo.Text = "&No"
                btnNo.DialogResult = Windows.Forms.DialogResult.No
                panelA.Controls.Add(btnNo)
            End If

            If msgButtons = MessageBoxButtons.YesNo Or msgButtons = MessageBoxButtons.YesNoCancel Then
                Dim btnYes As New Button
                btnYes.Font = gfont
                btnYes.Width = .Width * 0.2F
                btnYes.Height = .Height * 0.3F
                btnYes.Text = "&Si"
                btnYes.DialogResult = Windows.Forms.DialogResult.Yes
                panelA.Controls.Add(btnYes)
            End If

            If msgButtons = MessageBoxButtons.AbortRetryIgnore Then
                Dim btnIgnore As New Button
                btnIgnore.Font = gfont
                btnIgnore.Width = .Width * 0.2F
                btnIgnore.Height = .Height * 0.3F
                btnIgnore.Text = "&Ignorar"
                btnIgnore.DialogResult = Windows.Forms.DialogResult.Ignore
                panelA.Controls.Add(btnIgnore)
            End If

            If msgButtons = MessageBoxButtons.RetryCancel Or msgButtons = MessageBoxButtons.AbortRetryIgnore Then
                Dim btnRetry As New Button
                btnRetry.Font = gfont
                btnRetry.Width = .Width * 0.2F
                btnRetry.Height = .Height * 0.3F
                btnRetry.Text = "&Reintentar"
                btnRetry.DialogResult = Windows.Forms.DialogResult.Retry
                panelA.Controls.Add(btnRetry)
            End If

            If msgButtons = MessageBoxButtons.AbortRetryIgnore Then
                Dim btnAbort As New Button
                btnAbort.Font = gfont
                btnAbort.Width = .Width * 0.2F
                btnAbort.Height = .Height * 0.3F
                btnAbort.Text = "&Abortar"
                btnAbort.DialogResult = Windows.Forms.DialogResult.Abort
                panelA.Controls.Add(btnAbort)
            End If

            .Controls.Add(panelA)

        End With
        ' The form is built fresh on every call and shown modally, so the call blocks until a
        ' button is pressed; it is disposed once closed.
        fnBoxMsgBig = newMessageBox.ShowDialog
        newMessageBox.Dispose()
    End Function

    Public Function fnBoxPing(hostNameOrAddress As String, timeOut As Integer) As Boolean
        Try
            ' Ping reports whether a reply arrived within timeOut milliseconds. Any exception,
            ' such as an unresolvable host name, is also reported as False, so callers cannot tell
            ' a failure from a missing reply.
            Return My.Computer.Network.Ping(hostNameOrAddress, timeOut)
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function fnBoxLeft(ByVal xxText As String, ByVal xxLength As Integer) As String
        ' A length of zero or less gives an empty string, and a shorter text is returned whole, so
        ' fnBoxLeft("abc", 5) is "abc". The text itself must not be Nothing.
        If xxLength > 0 Then
            If xxText.Length > xxLength Then
                Return xxText.Substring(0, xxLength)
            Else
                Return xxText
            End If
        Else
            Return ""
        End If
    End Function
    Public Function fnBoxRight(ByVal xxText As String, ByVal xxLength As Integer) As String
        If xxLength > 0 Then
            If xxText.Length > 0 Then
                If xxText.Length > xxLength Then
                    ' Takes the last xxLength characters: for "abcdef" and 2 the start is 6 - 2 =
                    ' 4, giving "ef".
                    Return xxText.Substring(xxText.Length - xxLength, xxLength)
                Else
                    Return xxText
                End If
            Else
                Return ""
            End If
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Has an event-handler signature so it can be wired to events of text and combo boxes. Any
    ''' other sender is left untouched.
    ''' </summary>
    Public Sub fnBoxSelectAll(ByVal sender As Object, ByVal e As System.EventArgs)
        If TypeOf sender Is TextBox Then
            Dim x As TextBox = CType(sender, TextBox)
            x.SelectAll()
        ElseIf TypeOf sender Is ComboBox Then
            Dim x As ComboBox = CType(sender, ComboBox)
            x.SelectAll()
        End If
    End Sub

    Public Function fnBoxList(Of T)(ByVal xxList As String, Optional ByVal xxSeparator As Char = ","c) As List(Of T)
        Dim newlst As New List(Of T)
        ' Pieces are cast as they stand, without trimming, so "a, b" yields "a" and " b", and an
        ' empty input yields one empty item.
        For Each item As String In xxList.Split(xxSeparator)
            newlst.Add(CType(CObj(item), T))
        Next
        Return newlst
    End Function

    Public Sub fnBoxError(ByVal xxErrMessage As String, ByVal xxSource As String)
        ' Shows a modal error box with xxSource as its caption and returns only after it is
        ' dismissed.
        MessageBox.Show(xxErrMessage, xxSource, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub
#End Region

End Module
