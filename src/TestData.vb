''' <summary>
''' Holds a pair of strings, each exposed as a property over a public field, since PropertyComparer
''' reads values by property name when the grid sorts.
''' </summary>
Public Class TestData

    Public Property string1() As String
        Get
            Return m_String1
        End Get
        Set(ByVal value As String)
            m_String1 = value
        End Set
    End Property
    Public m_String1 As String
    Public Property string2() As String
        Get
            Return m_string2
        End Get
        Set(ByVal value As String)
            m_string2 = value
        End Set
    End Property
    Public m_string2 As String

    Public Sub New(ByVal s1 As String, ByVal s2 As String)
        string1 = s1
        string2 = s2
    End Sub

End Class
