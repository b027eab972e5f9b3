Namespace [Interface].Services

    ''' <summary>
    ''' Translates between business entities and service entities with the translators
    ''' registered in it.
    ''' </summary>
    Public Interface IEntityTranslatorService

        Sub RegisterEntityTranslator(ByVal translator As IEntityTranslator)

        ''' <summary>
        ''' Uses the translator registered for the source's run-time type and T. Arrays are
        ''' translated element by element; an empty array gives an empty array.
        ''' </summary>
        Function Translate(Of T)(ByVal source As Object) As T

    End Interface

    ''' <summary>
    ''' One translator between a pair of types, in both directions.
    ''' </summary>
    Public Interface IEntityTranslator

        Function CanTranslate(ByVal targetType As Type, ByVal sourceType As Type) As Boolean

        Function Translate(ByVal service As IEntityTranslatorService, ByVal targetType As Type, ByVal source As Object) As Object

    End Interface

End Namespace
