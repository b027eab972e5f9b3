' Stand-in for the error message service: answers the numbered messages of the stand-in data file.
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities
Imports TALMEBEX.ErrorMessageController.Interface.Services
Imports TALMEBEX.StandIn

Namespace ErrorMessageController.Services

    Public Class ErrorMessageService
        Implements IErrorMessageService

        Public Function GetErrorMessage(ByVal errorNumber As Integer) As cErrorMessage Implements IErrorMessageService.GetErrorMessage
            Dim message = StandInData.Root.<ErrorMessages>.<ErrorMessage>.Single(Function(m) CInt(m.@Number) = errorNumber)
            Return New cErrorMessage With {.PublicErrorCd = errorNumber, .PublicErrorDc = message.Value,
                                           .MessageboxIcon = CType([Enum].Parse(GetType(MessageBoxIcon), message.@Icon), MessageBoxIcon)}
        End Function

    End Class

End Namespace
