Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

Namespace TALMEBEX.CodeController.Interface.BusinessEntities
    Public Class cCodeType
        Public Property ID As Integer
        Public Property cCodeList As New ClientList(Of cCode)
    End Class

    ''' <summary>A code of a code list; Status "A" is active.</summary>
    Public Class cCode
        Public Property AssignedCd As String
        Public Property LongDc As String
        Public Property Status As String
    End Class
End Namespace

Namespace TALMEBEX.CodeController.Interface.Services
    Public Interface ICodeService
        ''' <summary>The code list of the type; its inactive codes too when includeInactive is True.</summary>
        Function GetCodeList(ByVal codeTypeId As Integer, ByVal includeInactive As Boolean) As BusinessEntities.cCodeType
    End Interface
End Namespace
