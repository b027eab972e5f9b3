Imports TALMEBEX.Infrastructure.Interface.Services

Namespace Library.EntityTranslators

    ''' <summary>
    ''' A translator between one business entity type and one service entity type; it calls
    ''' BusinessToService or ServiceToBusiness by the direction asked for.
    ''' </summary>
    Public MustInherit Class EntityMapperTranslator(Of TBusinessEntity, TServiceEntity)
        Implements IEntityTranslator

        ''' <summary>
        ''' Types must match exactly, in either direction, so one registered mapper serves both
        ''' ways. A type derived from either entity is refused.
        ''' </summary>
        Public Function CanTranslate(ByVal targetType As Type, ByVal sourceType As Type) As Boolean Implements IEntityTranslator.CanTranslate
            Return (targetType Is GetType(TServiceEntity) AndAlso sourceType Is GetType(TBusinessEntity)) OrElse
                   (targetType Is GetType(TBusinessEntity) AndAlso sourceType Is GetType(TServiceEntity))
        End Function

        ''' <summary>
        ''' Only the target type chooses the direction. Any target other than TServiceEntity goes to
        ''' ServiceToBusiness, so if both type arguments are the same type, BusinessToService runs.
        ''' Called without a passing CanTranslate, a source of another type makes DirectCast throw
        ''' InvalidCastException.
        ''' </summary>
        Public Function Translate(ByVal service As IEntityTranslatorService, ByVal targetType As Type, ByVal source As Object) As Object Implements IEntityTranslator.Translate
            If targetType Is GetType(TServiceEntity) Then
                Return BusinessToService(service, DirectCast(source, TBusinessEntity))
            End If
            Return ServiceToBusiness(service, DirectCast(source, TServiceEntity))
        End Function

        ''' <summary>
        ''' The service argument lets an override translate its nested entities and arrays through
        ''' the registry that called it.
        ''' </summary>
        Protected MustOverride Function BusinessToService(ByVal service As IEntityTranslatorService, ByVal value As TBusinessEntity) As TServiceEntity

        Protected MustOverride Function ServiceToBusiness(ByVal service As IEntityTranslatorService, ByVal value As TServiceEntity) As TBusinessEntity

    End Class

End Namespace
