' Shows a modal list of check boxes that fills grpMain, with menu entries that check every item or
' invert each item's state. Callers add items with fnAddItem, call fnShowOkCancel, and then
' collect items by check state with fnGetChecked.
Partial Public Class clsBoxInputCheckList
    Private myList As CheckedListBox

    Public Sub New()
        InitializeComponent()
        MyBase.fnAddMenuHandler("&Seleccionar todo", AddressOf fnSeleccionarTodo)
        MyBase.fnAddMenuHandler("&Invertir selección", AddressOf fnInvertirSeleccion)
        myList = New CheckedListBox
        With Me.myList
            ' The list is inset by grpMain.Left on every side, including the top, and anchored to
            ' all edges so that it resizes with the group box.
            .Top = Me.grpMain.Left
            .Left = Me.grpMain.Left
            .Height = Me.grpMain.Height - (2 * Me.grpMain.Left)
            .Width = Me.grpMain.Width - (2 * Me.grpMain.Left)
            .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        End With
        Me.grpMain.Controls.Add(Me.myList)
    End Sub
    Private Sub fnSeleccionarTodo(ByRef frmBI As frmBoxInput, ByVal strSenderText As String)
        With Me.myList
            ' The list is disabled during the bulk change, then re-enabled and refocused.
            .Enabled = False
            For intI As Integer = 0 To .Items.Count - 1
                .SetItemChecked(intI, True)
            Next
            .Enabled = True
            .Focus()
        End With
    End Sub
    Private Sub fnInvertirSeleccion(ByRef frmBI As frmBoxInput, ByVal strSenderText As String)
        With Me.myList
            .Enabled = False
            For intI As Integer = 0 To .Items.Count - 1
                .SetItemChecked(intI, Not .GetItemChecked(intI))
            Next
            .Enabled = True
            .Focus()
        End With
    End Sub
    Public Sub fnAddItem(ByVal item As Object, ByVal blnChecked As Boolean)
        myList.Items.Add(item, blnChecked)
    End Sub
    ''' <summary>
    ''' Returns the items whose check state equals [checked], so False yields the unchecked ones;
    ''' each item is cast to T, which throws for an item of another type.
    ''' </summary>
    Public Function fnGetChecked(Of T)(ByVal [checked] As Boolean) As List(Of T)
        Dim myResult As New List(Of T)
        With Me.myList
            For intI As Integer = 0 To .Items.Count - 1
                If .GetItemChecked(intI) = [checked] Then
                    myResult.Add(CType(.Items(intI), T))
                End If
            Next
        End With
        Return myResult
    End Function
    Public Function fnShowOkCancel(ByVal formTitle As String) As String
        With Me.myList
            ' Highlights the first item when the list is not empty; the result is the Tag read
            ' after the modal dialog closes.
            If .Items.Count > 0 Then
                .SelectedIndex = 0
            End If
        End With
        MyBase.fnAddButtonOkCancel()
        Me.Text = formTitle
        Me.ShowDialog()
        Return Me.Tag.ToString
    End Function
End Class
