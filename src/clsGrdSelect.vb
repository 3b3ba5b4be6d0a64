' Shows a DataTable or SQL result in a read-only, full-row grid inside the frmBoxInput dialog and
' returns the Tag string left when the dialog closes. fnSelect stores widths and sort settings,
' loads the grid through myGridRefresh and blocks in ShowDialog. Handlers registered with this
' class's delegate run while the dialog is open and can call fnGridRefresh, fnSelected and fnGet
' on the same grid. Typing in a sorted grid jumps to a matching row, and Enter triggers the form's
' accept button.
Imports System.Text

Public Class clsGrdSelect
    Inherits frmBoxInput

    Private Const myCntCopiar As String = "Co&piar al portapapeles"
    ''' <summary>
    ''' Handler signature for this dialog's menu items and buttons; it receives the dialog itself,
    ''' so it can read the selection or reload the grid.
    ''' </summary>
    Public Delegate Sub dlgGrdSelect(ByRef grdS As clsGrdSelect)

    Private myDbm As clsDbm
    Private grdMain As DataGridView
    Private mySqlSelect As String
    Private myGrdColWidth As List(Of Single)
    Private myGrdSort As Boolean
    Private myGrdSortAscending As Boolean
    Private myGrdSortField As String
    ''' <summary>
    ''' Type-ahead buffer, matched against the sorted column and cleared after myKeyPressedTimeOut
    ''' seconds without a key.
    ''' </summary>
    Private myKeyPressed As String = ""
    Private myKeyPressedLastTime As DateTime = Now()
    Private myKeyPressedTimeOut As Int32 = 1

    ''' <summary>
    ''' Grid-select handlers keyed by the caption of their menu item or button.
    ''' </summary>
    Private myDlgGrdSelect As New Collection

    Public Sub New(ByRef dbmX As clsDbm, ByVal bytWidthPercent As Byte, ByVal bytHeightPercent As Byte)
        MyBase.New(bytWidthPercent, bytHeightPercent)
        fnInit(dbmX)
    End Sub

    ''' <summary>
    ''' Keeps frmBoxInput's designer size.
    ''' </summary>
    Public Sub New(ByRef dbmX As clsDbm)
        MyBase.New()
        fnInit(dbmX)
    End Sub

    ''' <summary>
    ''' Setup shared by both constructors; it runs after the base constructor because it inserts
    ''' into the menu that constructor builds.
    ''' </summary>
    Private Sub fnInit(ByRef dbmX As clsDbm)
        KeyPreview = True
        '------- init objects and data
        myDbm = dbmX
        '------ init menu
        fnAddMenuHandler(myCntCopiar, AddressOf fnCopiar)
        fnAddMenu("-")
        '------ init objects and data
        grdMain = New DataGridView
        '------ init handlers
        AddHandler grdMain.KeyPress, AddressOf fnSortSearchKeyPress
        AddHandler grdMain.KeyDown, AddressOf fnUploadEnterKeyDown
        '------ init forms
        With grdMain
            ' The grid joins grpMain before sizing because the next lines read .Parent; the anchor
            ' then keeps it filling the group box.
            grpMain.Controls.Add(grdMain)
            .Left = 0
            .Top = 0
            .Width = .Parent.Width
            .Height = .Parent.Height
            .Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right Or AnchorStyles.Bottom
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            ' Users never edit cells, so typed characters reach the type-ahead search instead of
            ' opening an editor. Mono still begins an edit on a keystroke unless the grid is ReadOnly.
            .EditMode = DataGridViewEditMode.EditProgrammatically
            .ReadOnly = True
            .Visible = True
        End With
        '------ refresh
        Refresh()
    End Sub

    ''' <summary>
    ''' Registers the base item with fnHandlerBoxInput and keeps the caller's delegate under the
    ''' same caption; on a repeated caption the first delegate stays.
    ''' </summary>
    Public Sub fnAddMenuHandler(ByVal strIdText As String, ByVal fnHandler As dlgGrdSelect)
        MyBase.fnAddMenuHandler(strIdText, AddressOf fnHandlerBoxInput)
        If myDlgGrdSelect.Contains(strIdText) = False Then myDlgGrdSelect.Add(fnHandler, strIdText)
    End Sub
    Public Sub fnAddButtonLeftHandler(ByVal strIdText As String, ByVal blnAcceptButton As Boolean, ByVal blnCancelButton As Boolean, ByVal fnHandler As dlgGrdSelect)
        MyBase.fnAddButtonLeftHandler(strIdText, blnAcceptButton, blnCancelButton, AddressOf fnHandlerBoxInput)
        If myDlgGrdSelect.Contains(strIdText) = False Then myDlgGrdSelect.Add(fnHandler, strIdText)
    End Sub
    ''' <summary>
    ''' The base class calls this for captions registered here; it forwards to the stored
    ''' grid-select delegate, passing this dialog.
    ''' </summary>
    Private Sub fnHandlerBoxInput(ByRef frmBI As frmBoxInput, ByVal strSenderText As String)
        If myDlgGrdSelect.Contains(strSenderText) Then CType(myDlgGrdSelect(strSenderText), dlgGrdSelect).Invoke(Me)
    End Sub

    ''' <summary>
    ''' Reloads the rows, reapplies widths and the stored sort, then optionally makes current the
    ''' first row whose search column equals the value ignoring case, so "a10" finds "A10"; with no
    ''' match, row 0 stays current.
    ''' </summary>
    Private Sub myGridRefresh(ByRef dtSelect As DataTable, ByVal xxSearch As Boolean, ByVal strSearchField As String, ByVal strSearchValue As String)
        '------ necesario para evitar que el orden de columnas programado sea movido manualmente en runtime
        fnGrdLoad(grdMain, dtSelect)
        fnGrdSetColWidth(grdMain, myGrdColWidth)

        With grdMain
            ' Users may reorder columns only when sorting is on. A missing sort column is reported
            ' and this call sorts nothing.
            .AllowUserToOrderColumns = myGrdSort
            If myGrdSort Then
                If .Columns.Contains(myGrdSortField) Then
                    If myGrdSortAscending Then
                        .Sort(.Columns(myGrdSortField), System.ComponentModel.ListSortDirection.Ascending)
                    Else
                        .Sort(.Columns(myGrdSortField), System.ComponentModel.ListSortDirection.Descending)
                    End If
                Else
                    MessageBox.Show("no se encuentra la columna: " & myGrdSortField, "error en: myGridRefresh", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End If
        End With

        With grdMain
            ' The search runs only when it was requested, rows exist and the column is present.
            If xxSearch And .Rows.Count > 0 And .Columns.Contains(strSearchField) Then

                ' Moving CurrentCell also moves the full-row selection that fnGet reads.
                .CurrentCell = .Rows(0).Cells(strSearchField)

                For idxRow As Int32 = 0 To .Rows.Count - 1
                    If String.Compare(.Rows(idxRow).Cells(strSearchField).Value.ToString, strSearchValue, True) = 0 Then
                        .CurrentCell = .Rows(idxRow).Cells(strSearchField)
                        Exit For
                    End If
                Next
            End If
        End With

    End Sub
    ''' <summary>
    ''' Re-runs the query stored by the SQL-based fnSelect; this overload and the parameterless one
    ''' need that query to have been stored first.
    ''' </summary>
    Public Sub fnGridRefresh(ByVal strSearchField As String, ByVal strSearchValue As String)
        myGridRefresh(myDbm.GetTable(mySqlSelect), True, strSearchField, strSearchValue)
    End Sub

    Public Sub fnGridRefresh()
        myGridRefresh(myDbm.GetTable(mySqlSelect), False, "", "")
    End Sub

    ''' <summary>
    ''' Reloads from a caller's table and leaves the stored query as it was.
    ''' </summary>
    Public Sub fnGridRefresh(ByRef dtSelect As DataTable, ByVal searchField As String, ByVal searchValue As String)
        myGridRefresh(dtSelect, True, searchField, searchValue)
    End Sub

    ''' <summary>
    ''' Tag starts as idEscape, so closing the window by other means returns idEscape. A button or
    ''' menu entry without a handler replaces it with its own id.
    ''' </summary>
    Public Function fnSelect(ByRef dtSelect As DataTable, ByVal lstGrdColWidth As List(Of Single), _
                           ByVal strFormTitle As String, ByVal strTitle As String, ByVal strSubtitle As String, _
                           ByVal blnSort As Boolean, ByVal strSortedField As String, ByVal blnSortAscending As Boolean, _
                           ByVal blnSearch As Boolean, ByVal strSearchField As String, ByVal strSearchValue As String, _
                           ByVal idEscape As String _
                           ) As String
        myGrdColWidth = lstGrdColWidth

        myGrdSort = blnSort
        myGrdSortAscending = blnSortAscending
        myGrdSortField = strSortedField

        myGridRefresh(dtSelect, blnSearch, strSearchField, strSearchValue)

        With Me
            .Tag = idEscape
            .Text = strFormTitle
            .lblTitle.Text = strTitle
            .lblSubtitle.Text = strSubtitle
            .ShowDialog()
            Return .Tag.ToString()
        End With
    End Function

    Public Function fnSelect(ByVal strSqlSelect As String, ByVal lstGrdColWidth As List(Of Single), _
                           ByVal strFormTitle As String, ByVal strTitle As String, ByVal strSubtitle As String, _
                           ByVal blnSort As Boolean, ByVal strSortedField As String, ByVal blnSortAscending As Boolean, _
                           ByVal blnSearch As Boolean, ByVal strSearchField As String, ByVal strSearchValue As String, _
                           ByVal idEscape As String _
                           ) As String
        ' Keeping the query lets fnGridRefresh re-run it from inside a handler.
        mySqlSelect = strSqlSelect
        Return fnSelect(myDbm.GetTable(strSqlSelect), lstGrdColWidth, strFormTitle, strTitle, strSubtitle, _
                        blnSort, strSortedField, blnSortAscending, _
                        blnSearch, strSearchField, strSearchValue, _
                        idEscape)
    End Function

    Public Function fnSelect(ByVal strSqlSelect As String, ByVal lstGrdColWidth As List(Of Single), _
                           ByVal strFormTitle As String, ByVal strTitle As String, ByVal strSubtitle As String, _
                           ByVal strSortedField As String, ByVal blnSortAscending As Boolean, _
                           ByVal strSearchField As String, ByVal strSearchValue As String, _
                           ByVal idEscape As String _
                           ) As String
        Return fnSelect(strSqlSelect, lstGrdColWidth, strFormTitle, strTitle, strSubtitle, _
                        True, strSortedField, blnSortAscending, _
                        True, strSearchField, strSearchValue, _
                        idEscape)
    End Function

    Public Function fnSelect(ByVal strSqlSelect As String, ByVal lstGrdColWidth As List(Of Single), _
                           ByVal strFormTitle As String, ByVal strTitle As String, ByVal strSubtitle As String, _
                           ByVal strSortedField As String, ByVal blnSortAscending As Boolean, _
                           ByVal idEscape As String _
                           ) As String
        Return fnSelect(strSqlSelect, lstGrdColWidth, strFormTitle, strTitle, strSubtitle, _
                        True, strSortedField, blnSortAscending, _
                        False, "", "", _
                        idEscape)
    End Function

    ''' <summary>
    ''' Callers check this before fnGet, which reads SelectedRows(0).
    ''' </summary>
    Public Function fnSelected() As Boolean
        Return grdMain.SelectedRows.Count > 0
    End Function

    ''' <summary>
    ''' Returns the column's text from the first selected row; an unknown column shows an error box
    ''' and returns "".
    ''' </summary>
    Public Function fnGet(ByVal strField As String) As String
        If grdMain.Columns.Contains(strField) Then
            Return grdMain.SelectedRows(0).Cells(strField).Value.ToString()
        Else
            MessageBox.Show("no se encuentra la columna: " & strField, "error en: clsGrdSelect.fnGet", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return ""
        End If
    End Function

    ''' <summary>
    ''' ResizeEnd fires once when the user finishes resizing, so widths are recomputed once per
    ''' drag.
    ''' </summary>
    Private Sub frmGrdSelect_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        '------ control slow resize
        fnGrdSetColWidth(grdMain, myGrdColWidth)
    End Sub

    ''' <summary>
    ''' Each key extends the buffer and backspace shortens it. Enter is left to the KeyDown handler.
    ''' When the grid has no sort order, nothing moves.
    ''' </summary>
    Private Sub fnSortSearchKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If CType(e.KeyChar, String) <> vbCr Then
            If DateDiff(DateInterval.Second, myKeyPressedLastTime, Now()) >= myKeyPressedTimeOut Then myKeyPressed = ""
            If CType(e.KeyChar, String) = Chr(8) Then
                If myKeyPressed.Length > 0 Then myKeyPressed = myKeyPressed.Remove(myKeyPressed.Length - 1)
            Else
                myKeyPressed &= CType(e.KeyChar, String)
            End If

            With grdMain
                If .Rows.Count > 0 Then
                    Select Case .SortOrder
                        ' The last row is the fallback, then the first row at or after the buffer
                        ' ignoring case wins: with Ana, Beto, Carla, "b" lands on Beto and "z" on
                        ' Carla.
                        Case SortOrder.Ascending
                            .CurrentCell = .Rows(.Rows.Count - 1).Cells(.SortedColumn.Index)

                            For idxRow As Int32 = 0 To .Rows.Count - 1
                                If String.Compare(.Rows(idxRow).Cells(.SortedColumn.Index).Value.ToString, myKeyPressed, True) >= 0 Then
                                    .CurrentCell = .Rows(idxRow).Cells(.SortedColumn.Index)
                                    Exit For
                                End If
                            Next

                        ' Scanning upward from the bottom finds the smallest value at or after the
                        ' buffer; with none, row 0, the largest, stays current.
                        Case SortOrder.Descending
                            .CurrentCell = .Rows(0).Cells(.SortedColumn.Index)

                            For idxRow As Int32 = .Rows.Count - 1 To 0 Step -1
                                If String.Compare(.Rows(idxRow).Cells(.SortedColumn.Index).Value.ToString, myKeyPressed, True) >= 0 Then
                                    .CurrentCell = .Rows(idxRow).Cells(.SortedColumn.Index)
                                    Exit For
                                End If
                            Next

                    End Select
                End If
            End With
            myKeyPressedLastTime = Now()
        End If
    End Sub

    ''' <summary>
    ''' Form.ProcessDialogKey clicks the AcceptButton when one is set; SuppressKeyPress marks the
    ''' key handled and stops the matching KeyPress.
    ''' </summary>
    Private Sub fnUploadEnterKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyData = Keys.Enter Then
            ProcessDialogKey(Keys.Enter)
            e.SuppressKeyPress = True
        End If
    End Sub

    ''' <summary>
    ''' Each cell is followed by a tab and each row by a carriage return, so rows a,b and c,d give
    ''' "a⇥b⇥↵c⇥d⇥↵". The success box shows even for an empty grid.
    ''' </summary>
    Private Sub fnCopiar(ByRef grdS As clsGrdSelect)
        Dim strbu As New StringBuilder()
        UseWaitCursor = True
        With grdMain
            For dRow As Int32 = 0 To .RowCount - 1
                For dCol As Int32 = 0 To .Rows(dRow).Cells.Count - 1
                    strbu.Append(.Rows(dRow).Cells(dCol).Value.ToString())
                    strbu.Append(vbTab)
                Next
                strbu.Append(vbCr)
            Next
        End With

        UseWaitCursor = False
        Clipboard.Clear()
        ' SetText refuses an empty text: an empty grid leaves the clipboard cleared.
        If strbu.Length > 0 Then Clipboard.SetText(strbu.ToString())
        MessageBox.Show("Proceso satisfactorio", "Copiar", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

End Class
