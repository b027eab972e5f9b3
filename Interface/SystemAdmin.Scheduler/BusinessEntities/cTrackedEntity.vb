Namespace SystemAdmin.Scheduler.Interface.BusinessEntities

    ''' <summary>
    ''' Change tracking for a record. The incoming translator keeps every loaded value in
    ''' OriginalValues under its property's name. A record without originals is new; a loaded one
    ''' is changed while any of those properties differs from its original, Nothing and "" being
    ''' equal for strings.
    ''' </summary>
    Public MustInherit Class cTrackedEntity

        Public ReadOnly Property OriginalValues As New Dictionary(Of String, Object)

        Public ReadOnly Property isNew As Boolean
            Get
                Return OriginalValues.Count = 0
            End Get
        End Property

        Public ReadOnly Property isChanged As Boolean
            Get
                Return OriginalValues.Any(Function(original) Not SameValue(original.Value, Me.GetType().GetProperty(original.Key).GetValue(Me, Nothing)))
            End Get
        End Property

        Friend Shared Function Edited(ByVal record As cTrackedEntity) As Boolean
            Return record.isNew OrElse record.isChanged
        End Function

        Private Shared Function SameValue(ByVal original As Object, ByVal current As Object) As Boolean
            If TypeOf original Is String OrElse TypeOf current Is String Then Return CStr(original) = CStr(current)
            Return Object.Equals(original, current)
        End Function

    End Class

    ''' <summary>
    ''' A tracked record with the insert and modify audit fields and their display forms.
    ''' </summary>
    Public MustInherit Class cAuditedEntity
        Inherits cTrackedEntity

        Public Property InsertStfpID As Guid
        Public Property InsertDt As Date
        Public Property LocalInsertDt As Date
        Public Property ModifyStfpID As Guid
        Public Property ModifiedUserName As String
        Public Property ModifyDt As Date
        Public Property ModifiedDate As String
        Public Property LocalModifiedDt As Date
        Public Property LocalModifiedDate As String

    End Class

End Namespace
