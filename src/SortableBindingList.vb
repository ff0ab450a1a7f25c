Imports System.ComponentModel
Imports System.Reflection

''' <summary>
''' Orders items by one property, looked up by name through reflection on each item's runtime type
''' rather than read through the descriptor.
''' </summary>
Public Class PropertyComparer(Of T)
    Implements IComparer(Of T)

    Private _property As PropertyDescriptor
    Private _direction As ListSortDirection

    Sub New(ByVal prop As PropertyDescriptor, ByVal  direction As ListSortDirection)
        _property = prop
        _direction = direction
    End Sub

    Public Function Compare(ByVal x As T, ByVal y As T) As Integer Implements System.Collections.Generic.IComparer(Of T).Compare
        Dim xvalue As Object = GetPropertyValue(x, _property.Name)
        Dim yvalue As Object = GetPropertyValue(y, _property.Name)

        ' Depending on the direction of the sort we
        ' return the result of the comparison.

        If _direction = ListSortDirection.Ascending Then
            Return CompareAscending(xvalue, yvalue)
        Else
            Return CompareDescending(xvalue, yvalue)
        End If
    End Function

    Public Overloads Function Equals(ByVal x As T, ByVal y As T) As Boolean

        Return x.Equals(y)
    End Function

    Public Overloads Function GetHashCode(ByVal obj As T) As Integer
        Return obj.GetHashCode()

    End Function

    ' The following methods perform comparison for various types of objects.
    ' It first checks to see if the object implements the IComparable interface
    ' and then use this mechanism on the object to perform the comparison.
    ' Alternatively it compares the string representation of the objects.

    Private Function CompareAscending(ByVal xvalue As Object, ByVal yvalue As Object) As Integer

        Dim result As Integer

        ' The x value picks the path. Nothing sorts before any value, as CompareTo puts a value
        ' after Nothing.
        If TypeOf xvalue Is IComparable Then

            result = CType(xvalue, IComparable).CompareTo(yvalue)

        ElseIf xvalue Is Nothing OrElse yvalue Is Nothing Then

            result = If(xvalue Is Nothing, If(yvalue Is Nothing, 0, -1), 1)

        ElseIf xvalue.Equals(yvalue) Then

            result = 0
        Else
            ' This is a culture-sensitive text comparison, so number-like text sorts as text: "10"
            ' comes before "9".
            result = xvalue.ToString().CompareTo(yvalue.ToString())

        End If
        Return result
    End Function

    Private Function CompareDescending(ByVal xvalue As Object, ByVal yvalue As Object) As Integer
        ' The Comparison function will return a negative value 
        ' if x is less than y. We must reverse this value to 
        ' return the correct result when we are sorting in a 
        ' descending direction.

        Return CompareAscending(xvalue, yvalue) * -1

    End Function
    ''' <summary>
    ''' This runs twice per comparison, about 2·n·log n times per sort. The property must be public
    ''' on the item's type.
    ''' </summary>
    Private Function GetPropertyValue(ByVal value As T, ByVal prop As String) As Object
        ' Get the property information based on the
        ' type and the property name.
        Dim info As PropertyInfo = value.GetType().GetProperty(prop)

        ' Returns the property value.
        Return info.GetValue(value, Nothing)

    End Function
End Class

''' <summary>
''' Lets a bound DataGridView sort on a header click. The grid reads SortProperty and SortDirection
''' back to show the header glyph.
''' </summary>
Public Class SortableBindingList(Of T)
    Inherits BindingList(Of T)

#Region "Private variables"
    Private _isSorted As Boolean
    Private _SortDirection As ListSortDirection
    Private _prop As PropertyDescriptor
#End Region

    Protected Overrides ReadOnly Property SupportsSortingCore() As Boolean
        Get
            Return True
        End Get
    End Property

    Protected Overrides Sub ApplySortCore(ByVal prop As PropertyDescriptor, ByVal direction As ListSortDirection)


        ' With the parameterless constructor, Items is the wrapped List(Of T). Sorting it in place
        ' raises no per-item events.
        Dim itemsList As List(Of T) = CType(Me.Items, List(Of T))

        If itemsList IsNot Nothing Then

            ' If the underlying list is accessible then create a
            ' PropertyComparer with the information sent and sort the list.

            Dim pc As New PropertyComparer(Of T)(prop, direction)
            ' List(Of T).Sort is not stable, so rows with equal keys may swap places between
            ' sorts.
            itemsList.Sort(pc)

            ' Set the IsSorted property to true so that no other
            ' sorting will take place on this list and set the
            ' sort direction and the property used to sort.

            _isSorted = True
            _SortDirection = direction
            _prop = prop
        Else
            ' No underlying list is exposed then we cannot
            ' sort the list and the IsSorted property should remain
            ' false.

            _isSorted = False
        End If

        ' Fire the ListChanged event for the sort; otherwise
        ' the change is not reflected in the bound control.

        OnListChanged(New ListChangedEventArgs(ListChangedType.Reset, -1))
    End Sub

    Protected Overrides ReadOnly Property IsSortedCore() As Boolean
        Get

            ' Return the value of the underlying _isSorted 
            ' variable.

            Return _isSorted
        End Get
    End Property

    ''' <summary>
    ''' This only clears the flag. Items keep their sorted order, and the last property and
    ''' direction stay stored.
    ''' </summary>
    Protected Overrides Sub RemoveSortCore()

        ' Set the IsSorted property to false so that
        ' any searches on this list are not concluded using
        ' a binary search algorithm.

        _isSorted = False
    End Sub

    Protected Overrides ReadOnly Property SortDirectionCore() As ListSortDirection
        Get

            ' Return the last direction that was passed
            ' into the ApplySortCore method.

            Return _SortDirection

        End Get
    End Property

    Protected Overrides ReadOnly Property SortPropertyCore() As PropertyDescriptor
        Get

            ' Return the last property that was passed
            ' into the ApplySortCore method.

            Return _prop
        End Get
    End Property
End Class
