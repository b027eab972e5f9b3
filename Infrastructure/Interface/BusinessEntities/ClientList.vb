Imports System.ComponentModel

Namespace [Interface].BusinessEntities

    ''' <summary>
    ''' A list of client entities that can be sorted and searched by property name.
    ''' </summary>
    Public Class ClientList(Of T)
        Inherits List(Of T)

        Public Sub New()
        End Sub

        Public Sub New(ByVal items As IEnumerable(Of T))
            MyBase.New(items)
        End Sub

        ''' <summary>
        ''' Sorts the list in place by the value of the named property.
        ''' </summary>
        Public Sub SortList(ByVal propertyName As String, ByVal direction As ListSortDirection)
            Dim prop = GetType(T).GetProperty(propertyName)
            Dim sorted = If(direction = ListSortDirection.Ascending,
                            Me.OrderBy(Function(item) prop.GetValue(item, Nothing)),
                            Me.OrderByDescending(Function(item) prop.GetValue(item, Nothing))).ToList()
            Clear()
            AddRange(sorted)
        End Sub

        ''' <summary>
        ''' Sets result to the first item whose named properties all equal the criteria's values,
        ''' or to Nothing when no item matches.
        ''' </summary>
        Public Sub FindFirstInTheList(ByVal criteria As Hashtable, ByRef result As T)
            Dim names = criteria.Keys.Cast(Of String)().ToList()
            result = Me.FirstOrDefault(Function(item) names.All(Function(name) Object.Equals(GetType(T).GetProperty(name).GetValue(item, Nothing), criteria(name))))
        End Sub

    End Class

End Namespace
