Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

Namespace TALMEBEX.OperationController.Interface.BusinessEntities
    Public Class cSerializedInventoryItemReadOnly
        Public Property ID As Guid
        Public Property Description As String
        Public Property ProductSerialNr As String
    End Class

    Public Class cNonSerializedInventoryCategoryReadonly
        Public Property ID As Guid
        Public Property Description As String
        ''' <summary>
        ''' The list is created with the category, so a category with no types has an empty list
        ''' rather than Nothing, and types can be added without a null check.
        ''' </summary>
        Public Property cNonSerializedInventoryTypeReadonlyList As New ClientList(Of cNonSerializedInventoryTypeReadonly)
    End Class

    Public Class cNonSerializedInventoryTypeReadonly
        Public Property ID As Guid
        Public Property Description As String
        Public Property DisplaySeqNr As Integer
    End Class
End Namespace

Namespace TALMEBEX.OperationController.Interface.Services
    Public Interface IOperationService
        Function GetSerializedInventoryItem(ByVal id As Guid) As BusinessEntities.cSerializedInventoryItemReadOnly
        ''' <summary>
        ''' The result is a ClientList, so it can be bound directly and ordered with SortList, for
        ''' example by "DisplaySeqNr" on a category's type list.
        ''' </summary>
        Function GetNonSerializedInventoryCategory() As ClientList(Of BusinessEntities.cNonSerializedInventoryCategoryReadonly)
    End Interface
End Namespace
