Imports TALMEBEX.Infrastructure.Interface.Services

Namespace Library

    ''' <summary>
    ''' The translator registry the shell offers to every module.
    ''' </summary>
    Public Class EntityTranslatorService
        Implements IEntityTranslatorService

        ''' <summary>
        ''' Translators are searched in registration order. When two of them accept the same pair of
        ''' types, the first one registered is used, and registering a later one never replaces it.
        ''' </summary>
        Private ReadOnly _translators As New List(Of IEntityTranslator)

        Public Sub RegisterEntityTranslator(ByVal translator As IEntityTranslator) Implements IEntityTranslatorService.RegisterEntityTranslator
            _translators.Add(translator)
        End Sub

        Public Function Translate(Of T)(ByVal source As Object) As T Implements IEntityTranslatorService.Translate
            ' DirectCast needs the result to be a T already. When source is Nothing, the Nothing
            ' result becomes T's default value, such as 0 for an Integer.
            Return DirectCast(Translate(GetType(T), source), T)
        End Function

        Private Function Translate(ByVal targetType As Type, ByVal source As Object) As Object
            If source Is Nothing Then Return Nothing
            Dim sourceType = source.GetType()
            ' Both types must be arrays to take this branch. For example, a MasterSchedule() of
            ' length 3 gives a new 3-slot array of the target element type, and each element is
            ' translated on its own. A Nothing element stays Nothing.
            If targetType.IsArray AndAlso sourceType.IsArray Then
                Dim items = DirectCast(source, Array)
                Dim result = Array.CreateInstance(targetType.GetElementType(), items.Length)
                For i = 0 To items.Length - 1
                    result.SetValue(Translate(targetType.GetElementType(), items.GetValue(i)), i)
                Next
                Return result
            End If
            ' Each translator is asked with the exact run-time type of the source.
            Dim translator = _translators.FirstOrDefault(Function(candidate) candidate.CanTranslate(targetType, sourceType))
            If translator Is Nothing Then
                Throw New InvalidOperationException(String.Format("No translator is registered from {0} to {1}.", sourceType.FullName, targetType.FullName))
            End If
            ' The service passes itself, so the translator can send nested members back through
            ' this same registry.
            Return translator.Translate(Me, targetType, source)
        End Function

    End Class

End Namespace
