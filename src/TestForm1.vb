' On the button click, loads five TestData rows into a SortableBindingList and binds it to the
' grid through a BindingSource, so the grid can sort them.
Imports System.Windows.Forms

Public Class TestForm1

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' The grid shows only the columns it already has.
        DataGridView1.AutoGenerateColumns = False


        Dim lst As New List(Of TestData)

        ' string2 runs opposite to string1, so either sort reverses the order.
        lst.Add(New TestData("a", "e"))
        lst.Add(New TestData("b", "d"))
        lst.Add(New TestData("c", "c"))
        lst.Add(New TestData("d", "b"))
        lst.Add(New TestData("e", "a"))
        Dim sortableList As New SortableBindingList(Of TestData)


        For Each data As TestData In lst
            sortableList.Add(data)
        Next


        Dim bindingsource As New BindingSource

        bindingsource.DataSource = sortableList
        DataGridView1.DataSource = bindingsource

    End Sub
End Class
