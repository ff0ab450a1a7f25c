Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports Xunit

Public Class ProgramTests

    <Fact>
    Public Sub StartOpensAndKeepsTheMainWindow()
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TORTERIOTORTERIOTools.exe")
        Using program As Process = Process.Start("mono", """" & exe & """")
            ' A process that has not exited after four seconds counts as having kept its main
            ' window open. Killing it before the assert means no process outlives the test,
            ' whether it passes or fails.
            Thread.Sleep(4000)
            Dim running As Boolean = Not program.HasExited
            If running Then program.Kill()
            Assert.True(running, "the program ended at once")
        End Using
    End Sub

    ''' <summary>
    ''' The form is shown first so its controls are created. Then the Button1 click is expected to
    ''' fill DataGridView1, which every grid test reads afterwards.
    ''' </summary>
    Private Shared Function FilledGrid(ByVal form As TestForm1) As DataGridView
        form.Show()
        CType(form.Controls("Button1"), Button).PerformClick()
        Return CType(form.Controls("DataGridView1"), DataGridView)
    End Function

    Private Shared Function Rows(ByVal grid As DataGridView) As String
        ' Each row becomes first cell, slash, second cell, and the rows are joined by spaces. A
        ' Nothing cell value concatenates as empty, so a row "c" with no second value prints as
        ' "c/".
        Return String.Join(" ", grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value & "/" & r.Cells(1).Value))
    End Function

    <Fact>
    Public Sub Button1FillsTheGridWithTheFiveRows()
        Using form As New TestForm1
            Dim grid As DataGridView = FilledGrid(form)
            Assert.Equal(2, grid.Columns.Count)
            Assert.Equal("a/e b/d c/c d/b e/a", Rows(grid))
        End Using
    End Sub

    <Fact>
    Public Sub HeaderSortOrdersTheRowsAndShowsTheGlyph()
        Using form As New TestForm1
            Dim grid As DataGridView = FilledGrid(form)
            Dim column As DataGridViewColumn = grid.Columns("Column2")

            ' Sorting Column2 ascending runs a to e on the second cell, which reverses the filled
            ' order "a/e … e/a".
            grid.Sort(column, ListSortDirection.Ascending)
            Assert.Equal("e/a d/b c/c b/d a/e", Rows(grid))
            Assert.Equal(SortOrder.Ascending, column.HeaderCell.SortGlyphDirection)

            grid.Sort(column, ListSortDirection.Descending)
            Assert.Equal("a/e b/d c/c d/b e/a", Rows(grid))
            Assert.Equal(SortOrder.Descending, column.HeaderCell.SortGlyphDirection)

            ' After the descending sort, index 2 is the "c/c" row. Clearing its string2 shows that
            ' a Nothing value is placed before every other value in an ascending sort.
            CType(grid.Rows(2).DataBoundItem, TestData).string2 = Nothing
            grid.Sort(column, ListSortDirection.Ascending)
            Assert.Equal("c/ e/a d/b b/d a/e", Rows(grid))
        End Using
    End Sub
End Class
