Imports Mono.Data.Sqlite

''' <summary>
''' base2010.mdb beside the program (the test runner runs from the program's folder), made anew
''' from the shipped base2010.sql for each test.
''' </summary>
Public Module Db
    Private ReadOnly myFolder As String = AppDomain.CurrentDomain.BaseDirectory
    Private ReadOnly myFile As String = IO.Path.Combine(myFolder, "base2010.mdb")
    ''' <summary>As frmMain builds it.</summary>
    Public ReadOnly ConnectionString As String = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & myFolder & "\base2010.mdb"

    Public Sub Fresh(ByVal ParamArray inserts As String())
        IO.File.Delete(myFile)
        Execute(IO.File.ReadAllText(IO.Path.Combine(myFolder, "base2010.sql")))
        For Each sql As String In inserts
            Execute(sql)
        Next
    End Sub

    Private Sub Execute(ByVal sql As String)
        Using connection As New SqliteConnection("Data Source=" & myFile)
            connection.Open()
            Using command As New SqliteCommand(sql, connection)
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>Each row of the query as its values joined by "|".</summary>
    Public Function Rows(ByVal sql As String) As List(Of String)
        Dim result As New List(Of String)
        Using connection As New SqliteConnection("Data Source=" & myFile)
            connection.Open()
            Using reader As SqliteDataReader = New SqliteCommand(sql, connection).ExecuteReader()
                While reader.Read()
                    result.Add(String.Join("|", Enumerable.Range(0, reader.FieldCount).Select(Function(i) reader.GetValue(i).ToString())))
                End While
            End Using
        End Using
        Return result
    End Function

    ''' <summary>A step on the grid window with this title.</summary>
    Public Function OnGrid(ByVal title As String, ByVal act As Action(Of clsGrdSelect)) As Stepper
        Return OnForm(Of clsGrdSelect)(act, title)
    End Function

    Public Function Names(ByVal grid As Form) As String()
        Return Find(Of DataGridView)(grid, Function(g) True).Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("Nombre").Value.ToString()).ToArray()
    End Function

    ''' <summary>Selects the row with this Nombre, as a click on it does.</summary>
    Public Sub Pick(ByVal grid As Form, ByVal nombre As String)
        Dim view As DataGridView = Find(Of DataGridView)(grid, Function(g) True)
        Dim row As DataGridViewRow = view.Rows.Cast(Of DataGridViewRow).Single(Function(r) r.Cells("Nombre").Value.ToString() = nombre)
        view.CurrentCell = row.Cells("Nombre")
        Assert.Equal({row}, view.SelectedRows.Cast(Of DataGridViewRow))
    End Sub
End Module
