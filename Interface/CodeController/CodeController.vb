Imports TALMEBEX.CodeController.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

Namespace CodeController.Interface.Services

    ''' <summary>
    ''' Reads the code tables.
    ''' </summary>
    Public Interface ICodeService

        ''' <summary>
        ''' The codes of one code type; withBlankItem puts an empty code first, activeOnly leaves
        ''' out the codes no longer in use.
        ''' </summary>
        Function GetCodeList(ByVal codeTypeId As Integer, Optional ByVal withBlankItem As Boolean = False, Optional ByVal activeOnly As Boolean = False) As cCodeType

    End Interface

End Namespace

Namespace CodeController.Interface.BusinessEntities

    Public Class cCodeType
        Public Property cCodeList As New ClientList(Of cCode)
    End Class

    ''' <summary>
    ''' One code: AssignedCd is stored, LongDc is shown.
    ''' </summary>
    Public Class cCode
        Public Property AssignedCd As String
        Public Property LongDc As String
    End Class

End Namespace
