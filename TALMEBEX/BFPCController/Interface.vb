Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

Namespace TALMEBEX.BFPCController.Interface.BusinessEntities

    ''' <summary>A documentation topic; DocTypeCd "POST" is postpartum, any other prenatal. Status "A" is active.</summary>
    Public Class cBFPCDocType
        Public Property ID As Guid
        Public Property DocTypeCd As String
        Public Property Status As String
        Public Property NameWithYield As String
    End Class

    ''' <summary>A peer counselor of a local agency; Status "A" is active, EndDt the date the counselor was discontinued.</summary>
    Public Class cBFPCReadOnly
        Public Property ID As Guid
        Public Property FirstName As String
        Public Property LastName As String
        Public Property LocalAgencyId As Guid
        Public Property Status As String
        Public Property EndDt As Date?

        Public ReadOnly Property FirstLastName As String
            Get
                Return (FirstName & " " & LastName).Trim()
            End Get
        End Property
    End Class
End Namespace

Namespace TALMEBEX.BFPCController.Interface.Services
    Public Interface IBFPCService
        Function GetBFPCDOCs(Optional ByVal activeOnly As Boolean = False) As ClientList(Of BusinessEntities.cBFPCDocType)
        Function GetBFPC(ByVal includeInactive As Boolean, ByVal currentOnly As Boolean) As ClientList(Of BusinessEntities.cBFPCReadOnly)
        Function GetBFPC(ByVal id As Guid) As BusinessEntities.cBFPCReadOnly
        Function GetAgencyBFPCs(ByVal localAgencyId As Guid, ByVal activeOnly As Boolean, Optional ByVal currentOnly As Boolean = False) As ClientList(Of BusinessEntities.cBFPCReadOnly)
    End Interface
End Namespace
