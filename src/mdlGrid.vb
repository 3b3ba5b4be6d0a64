Imports System.Windows.Forms

Module mdlGrid
#Region "GRID PROPIO"
    Public Function fnGrdLoad(ByRef grdX As DataGridView, ByRef dtX As DataTable) As Integer
        With grdX
            .Columns.Clear()
            .Rows.Clear()
            ' Row headers take 4% of the grid width, so a 500-pixel grid gives 20.
            .RowHeadersWidth = .Width * 0.04
            For c As Integer = 0 To dtX.Columns.Count - 1
                .Columns.Add(dtX.Columns(c).ToString, dtX.Columns(c).ToString)
            Next
            For r As Integer = 0 To dtX.Rows.Count - 1
                .Rows.Add()
                For c As Integer = 0 To dtX.Columns.Count - 1
                    ' Every cell holds the value's string form, so DBNull becomes "" and numbers
                    ' sort as text.
                    .Rows(r).Cells(c).Value = dtX.Rows(r).Item(c).ToString
                Next
            Next
        End With
        ' Returns the number of rows loaded.
        Return dtX.Rows.Count
    End Function

    ''' <summary>
    ''' lstColWidth holds one percentage per column index and needs at least ColumnCount entries.
    ''' </summary>
    Public Sub fnGrdSetColWidth(ByRef grdX As DataGridView, ByVal lstColWidth As List(Of Single))
        Dim tw As Integer = 0
        Dim c As Integer
        With grdX
            If .ColumnCount > 0 Then
                .RowHeadersWidth = SystemInformation.VerticalScrollBarWidth * 1.5
                For c = 0 To .ColumnCount - 1
                    If .Columns(c).Visible Then
                        ' Each share comes from the width left after row headers (or 2 when
                        ' hidden), the scroll bar and 2 pixels. With a 600-pixel grid, 26-pixel
                        ' headers and a 17-pixel scroll bar, 555 remain, so 20% gives 111. No
                        ' width goes below the column's minimum (Mono throws where .NET raises it).
                        .Columns(c).Width = Math.Max(.Columns(c).MinimumWidth, (.Width - CInt(IIf(.RowHeadersVisible, .RowHeadersWidth, 2)) - SystemInformation.VerticalScrollBarWidth - 2) * lstColWidth(c) / 100)
                        tw += .Columns(c).Width
                    End If
                Next
                c = 0
                If tw > .ColumnCount * .Columns(0).MinimumWidth Then
                    ' Rounding can push the total past the available width. Pixels are removed one
                    ' at a time, round-robin, from visible columns still above column 0's minimum
                    ' width, and never below those minimums, however narrow the grid.
                    Do While tw > .Width - CInt(IIf(.RowHeadersVisible, .RowHeadersWidth, 2)) - SystemInformation.VerticalScrollBarWidth - 2 AndAlso tw > .ColumnCount * .Columns(0).MinimumWidth
                        If .Columns(c).Visible AndAlso .Columns(c).Width > .Columns(0).MinimumWidth Then
                            .Columns(c).Width -= 1
                            tw -= 1
                        End If
                        c += 1
                        c = c Mod .Columns.Count
                    Loop
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Returns the first row whose cell matches, ignoring case. Returns -1 when nothing matches, or
    ''' -2 after the message when the column does not exist.
    ''' </summary>
    Public Function fnGrdSeek(ByRef grdSeek As DataGridView, ByVal strColumnName As String, ByVal strValue As String, ByVal blnCurrentCell As Boolean) As Integer
        With grdSeek
            If .Columns.Contains(strColumnName) Then
                For r As Integer = 0 To .RowCount - 1
                    If String.Compare(Convert.ToString(.Rows(r).Cells(strColumnName).Value), strValue, True) = 0 Then
                        If blnCurrentCell Then .CurrentCell = .Rows(r).Cells(strColumnName)
                        Return r
                    End If
                Next
            Else
                MessageBox.Show("no se encuentra la columna:" & strColumnName, "error en: fnGrdSeek", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return -2
            End If
            Return -1
        End With
    End Function
#End Region
End Module
