Namespace TALMEBEX.ErrorMessageController.Interface.BusinessEntities
    Public Class cErrorMessage
        Public Property ErrorNr As Integer
        Public Property PublicErrorDc As String
    End Class
End Namespace

Namespace TALMEBEX.ErrorMessageController.Interface.Services
    Public Interface IErrorMessageService
        ''' <summary>A new message object on every call, so a caller may fill in its placeholders.</summary>
        Function GetErrorMessage(ByVal errorNr As Integer) As BusinessEntities.cErrorMessage
    End Interface
End Namespace
