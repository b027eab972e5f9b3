Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities

Namespace ErrorMessageController.Interface.Services

    ''' <summary>
    ''' Reads the program's numbered messages.
    ''' </summary>
    Public Interface IErrorMessageService

        ''' <summary>
        ''' A new message object on every call, as callers format its text in place.
        ''' </summary>
        Function GetErrorMessage(ByVal errorNumber As Integer) As cErrorMessage

    End Interface

End Namespace

Namespace ErrorMessageController.Interface.BusinessEntities

    ''' <summary>
    ''' A message shown to the user; PublicErrorDc may hold {0} style placeholders.
    ''' </summary>
    Public Class cErrorMessage
        Public Property PublicErrorCd As Integer
        Public Property PublicErrorDc As String
        Public Property MessageboxIcon As MessageBoxIcon
    End Class

End Namespace
