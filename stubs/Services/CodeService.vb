' Stand-in for the code table service: answers the code lists of the stand-in data file.
Imports TALMEBEX.CodeController.Interface.BusinessEntities
Imports TALMEBEX.CodeController.Interface.Services
Imports TALMEBEX.StandIn

Namespace CodeController.Services

    Public Class CodeService
        Implements ICodeService

        Public Function GetCodeList(ByVal codeTypeId As Integer, Optional ByVal withBlankItem As Boolean = False, Optional ByVal activeOnly As Boolean = False) As cCodeType Implements ICodeService.GetCodeList
            Dim codeType As New cCodeType
            If withBlankItem Then codeType.cCodeList.Add(New cCode With {.AssignedCd = "", .LongDc = ""})
            codeType.cCodeList.AddRange(From c In StandInData.Root.<CodeTypes>.<CodeType>.Single(Function(t) CInt(t.@ID) = codeTypeId).<Code>
                                        Where Not activeOnly OrElse IsActive(c)
                                        Select New cCode With {.AssignedCd = c.@AssignedCd, .LongDc = c.@LongDc})
            Return codeType
        End Function

    End Class

End Namespace
