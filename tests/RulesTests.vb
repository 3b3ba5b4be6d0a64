''' <summary>
''' The program's helper modules, called as the program calls them.
''' </summary>
Public Class RulesTests
    <Fact>
    Public Sub RemoveAccentsKeepsTheBaseLetters()
        ' Accents and ñ become their base letters; case, spaces and punctuation stay.
        Assert.Equal("Perez Nunez, Angela", RemoveAccents("Pérez Núñez, Ángela"))
    End Sub

    <Fact>
    Public Sub BigMessageBoxWithAbortRetryIgnoreOffersRetry()
        Dim result As DialogResult
        ' The big box titled "Enviar" offers Reintentar among its buttons, and that click returns
        ' Retry.
        Drive(Sub() result = fnBoxMsgBig("¿ Reintentar ?", "Enviar", MessageBoxButtons.AbortRetryIgnore, MessageBoxIcon.Question),
              OnForm(Of Form)(Sub(f) Click(f, "&Reintentar"), "Enviar"))
        Assert.Equal(DialogResult.Retry, result)
    End Sub

    <Fact>
    Public Sub GrdSeekPassesOverEmptyCells()
        Using grid As New DataGridView()
            grid.Columns.Add("Nombre", "Nombre")
            grid.Rows.Add("Ana")
            ' -1 means no row matched.
            Assert.Equal(-1, fnGrdSeek(grid, "Nombre", "Eva", False))
        End Using
    End Sub

    <Fact>
    Public Sub ColumnWidthsStopAtTheirMinimumOnAGridNarrowerThanThem()
        Using grid As New DataGridView()
            grid.Columns.Add("id", "id")
            grid.Columns.Add("Nombre", "Nombre")
            ' Row headers and the scroll bar taken, 9 pixels are left for two columns of at least 5.
            grid.Width = CInt(SystemInformation.VerticalScrollBarWidth * 1.5) + SystemInformation.VerticalScrollBarWidth + 2 + 9
            ' Run on a task with a 5-second wait, so the test fails rather than hangs if
            ' fnGrdSetColWidth does not return.
            Assert.True(Threading.Tasks.Task.Run(Sub() fnGrdSetColWidth(grid, New List(Of Single)({0, 100}))).Wait(5000))
            ' Both columns stop at 5 pixels even though the weights ask for 0 and 100.
            Assert.Equal({5, 5}, grid.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.Width))
        End Using
    End Sub

    <Fact>
    Public Sub WhereBetweenKeepsTheTableAlias()
        Dim sql As String = New clsSqlSelect().SelectField("c", "Nombre", "Nombre", "").From("contacto", "c").From("contacto_grupo", "g") _
            .WhereBetween("c", "id", "1", "2").WhereBetween("g", "id", "1", "3").GetSql()
        ' Each Between keeps its own alias, and the two are joined by "and".
        Assert.Equal("select c.Nombre from contacto as c, contacto_grupo as g where c.id between 1 and 2 and g.id between 1 and 3", sql)
    End Sub

    <Fact>
    Public Sub FechaIsMonthFirstOnADayFirstCulture()
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' es-AR writes the day first.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("es-AR")
        Try
            ' Fecha still writes month/day/year inside #: 3 May 2010 gives #05/03/2010#.
            Assert.Equal("#05/03/2010#", New clsDbmOleDb("", Nothing).Fecha(New Date(2010, 5, 3)))
        Finally
            ' The thread's culture is put back even if the assertion fails.
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub
End Class
