Imports System.ComponentModel
Imports Xunit

Public Class SortableBindingListTests

    ''' <summary>
    ''' Label has no IComparable, so sorting by Tag must fall back on its ToString text.
    ''' </summary>
    Public Class Label
        Public Text As String
        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    Public Class Item
        Public Property Name As String
        Public Property Tag As Label
    End Class

    Private Shared Function Names(ByVal list As IEnumerable(Of Item)) As String
        Return String.Join(" ", list.Select(Function(i) i.Name))
    End Function

    <Fact>
    Public Sub ApplySortOrdersByOnePropertyAndRemoveSortKeepsTheOrder()
        Dim list As New SortableBindingList(Of Item)
        For Each name As String In {"b", "c", "a"}
            list.Add(New Item With {.Name = name})
        Next
        Dim bindingList As IBindingList = list
        Dim prop As PropertyDescriptor = TypeDescriptor.GetProperties(GetType(Item))("Name")
        Dim resets As Integer = 0
        ' Only Reset notifications are counted. The test expects each ApplySort to raise exactly
        ' one, so the two sorts below give 2.
        AddHandler list.ListChanged, Sub(s, e) If e.ListChangedType = ListChangedType.Reset Then resets += 1

        bindingList.ApplySort(prop, ListSortDirection.Ascending)
        Assert.Equal("a b c", Names(list))
        Assert.True(bindingList.IsSorted)
        Assert.Same(prop, bindingList.SortProperty)
        Assert.Equal(ListSortDirection.Ascending, bindingList.SortDirection)

        bindingList.ApplySort(prop, ListSortDirection.Descending)
        Assert.Equal("c b a", Names(list))
        Assert.Equal(ListSortDirection.Descending, bindingList.SortDirection)
        Assert.Equal(2, resets)

        ' RemoveSort only clears the sorted state. The items keep the last sorted order "c b a"
        ' and do not return to the insertion order "b c a".
        bindingList.RemoveSort()
        Assert.False(bindingList.IsSorted)
        Assert.Equal("c b a", Names(list))
    End Sub

    <Fact>
    Public Sub AValueThatIsNotComparableSortsByItsText()
        ' One Label instance is shared by two items, so their Tag values are the same object and
        ' should compare as equal.
        Dim shared9 As New Label With {.Text = "9"}
        Dim list As New SortableBindingList(Of Item)
        list.Add(New Item With {.Name = "nine", .Tag = shared9})
        list.Add(New Item With {.Name = "ten", .Tag = New Label With {.Text = "10"}})
        list.Add(New Item With {.Name = "also nine", .Tag = shared9})
        Dim prop As PropertyDescriptor = TypeDescriptor.GetProperties(GetType(Item))("Tag")

        ' Comparing by text puts "10" before "9", because the character '1' orders before '9'.
        ' That is why "ten" comes first.
        CType(list, IBindingList).ApplySort(prop, ListSortDirection.Ascending)
        Assert.Equal("ten", list(0).Name)
        ' The two items that share the same Label compare as 0, so their relative order after the
        ' sort is not checked.
        Assert.Equal(0, New PropertyComparer(Of Item)(prop, ListSortDirection.Ascending).Compare(list(1), list(2)))
        ' A new Item has a Nothing Tag. The test expects any Tag to compare greater than Nothing
        ' in ascending order, so Nothing values sort first.
        Assert.True(New PropertyComparer(Of Item)(prop, ListSortDirection.Ascending).Compare(list(0), New Item) > 0)
    End Sub
End Class
