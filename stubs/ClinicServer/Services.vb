' Stand-in for the clinic application server's services: each answers from the data file through
' ClinicStore, filtering as its parameters say.
Imports TALMEBEX.BFPCController.Interface.BusinessEntities
Imports TALMEBEX.BFPCController.Interface.Services
Imports TALMEBEX.ClinicServer
Imports TALMEBEX.ClinicServicesDataModule.Interface.Services
Imports TALMEBEX.CodeController.Interface.BusinessEntities
Imports TALMEBEX.CodeController.Interface.Services
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities
Imports TALMEBEX.ErrorMessageController.Interface.Services
Imports TALMEBEX.LAClinicCountiesController.Interface.Services
Imports TALMEBEX.LoginController.Interface.BusinessEntities
Imports TALMEBEX.LoginController.Interface.Services
Imports TALMEBEX.OperationController.Interface.BusinessEntities
Imports TALMEBEX.OperationController.Interface.Services
Imports TALMEBEX.UIOutputImageController.Interface.BusinessEntities
Imports TALMEBEX.UIOutputImageController.Interface.Services

Namespace TALMEBEX.BFPCController.Services
    Public Class BFPCService : Implements IBFPCService
        Private ReadOnly _store As ClinicStore

        Public Sub New(ByVal store As ClinicStore)
            _store = store
        End Sub

        Public Function GetBFPCDOCs(Optional ByVal activeOnly As Boolean = False) As ClientList(Of cBFPCDocType) Implements IBFPCService.GetBFPCDOCs
            Return ToList(_store.Load().Topics.Where(Function(t) Not activeOnly OrElse t.Status = "A"))
        End Function

        Public Function GetBFPC(ByVal includeInactive As Boolean, ByVal currentOnly As Boolean) As ClientList(Of cBFPCReadOnly) Implements IBFPCService.GetBFPC
            Return ToList(_store.Load().Counselors.Where(Function(c) Wanted(c, Not includeInactive, currentOnly)))
        End Function

        Public Function GetBFPC(ByVal id As Guid) As cBFPCReadOnly Implements IBFPCService.GetBFPC
            Return _store.Load().Counselors.FirstOrDefault(Function(c) c.ID = id)
        End Function

        Public Function GetAgencyBFPCs(ByVal localAgencyId As Guid, ByVal activeOnly As Boolean, Optional ByVal currentOnly As Boolean = False) As ClientList(Of cBFPCReadOnly) Implements IBFPCService.GetAgencyBFPCs
            Return ToList(_store.Load().Counselors.Where(Function(c) c.LocalAgencyId = localAgencyId AndAlso Wanted(c, activeOnly, currentOnly)))
        End Function

        ''' <summary>Status "A" is active; a counselor whose EndDt has come is no longer current.</summary>
        Private Shared Function Wanted(ByVal counselor As cBFPCReadOnly, ByVal activeOnly As Boolean, ByVal currentOnly As Boolean) As Boolean
            Return (Not activeOnly OrElse counselor.Status = "A") AndAlso (Not currentOnly OrElse Not counselor.EndDt.HasValue OrElse counselor.EndDt.Value > Date.Today)
        End Function

        Private Shared Function ToList(Of T)(ByVal items As IEnumerable(Of T)) As ClientList(Of T)
            Dim list As New ClientList(Of T)
            list.AddRange(items)
            Return list
        End Function
    End Class
End Namespace

Namespace TALMEBEX.CodeController.Services
    ''' <summary>Code lists are read once and kept, as code tables are cached on the client.</summary>
    Public Class CodeService : Implements ICodeService
        Private ReadOnly _codeTypes As ClientList(Of cCodeType)

        Public Sub New(ByVal store As ClinicStore)
            _codeTypes = store.Load().CodeTypes
        End Sub

        Public Function GetCodeList(ByVal codeTypeId As Integer, ByVal includeInactive As Boolean) As cCodeType Implements ICodeService.GetCodeList
            Dim codeType As cCodeType = _codeTypes.First(Function(c) c.ID = codeTypeId)
            If includeInactive Then Return codeType
            Dim active As New cCodeType With {.ID = codeTypeId}
            active.cCodeList.AddRange(codeType.cCodeList.Where(Function(c) c.Status = "A"))
            Return active
        End Function
    End Class
End Namespace

Namespace TALMEBEX.ErrorMessageController.Services
    Public Class ErrorMessageService : Implements IErrorMessageService
        Private ReadOnly _store As ClinicStore

        Public Sub New(ByVal store As ClinicStore)
            _store = store
        End Sub

        Public Function GetErrorMessage(ByVal errorNr As Integer) As cErrorMessage Implements IErrorMessageService.GetErrorMessage
            Return _store.Load().ErrorMessages.First(Function(m) m.ErrorNr = errorNr)
        End Function
    End Class
End Namespace

Namespace TALMEBEX.LAClinicCountiesController.Services
    Public Class LocalAgencyService : Implements ILocalAgencyService
    End Class
End Namespace

Namespace TALMEBEX.LoginController.Services
    ''' <summary>The data file's user, signed in for the whole run.</summary>
    Public Class LoginService : Implements ILoginService
        Private ReadOnly _setting As cUserApplicationSetting

        Public Sub New(ByVal store As ClinicStore)
            _setting = store.Load().User
        End Sub

        Public Function GetUserApplicationSetting() As cUserApplicationSetting Implements ILoginService.GetUserApplicationSetting
            Return _setting
        End Function
    End Class
End Namespace

Namespace TALMEBEX.OperationController.Services
    Public Class OperationService : Implements IOperationService
        Private ReadOnly _store As ClinicStore

        Public Sub New(ByVal store As ClinicStore)
            _store = store
        End Sub

        Public Function GetSerializedInventoryItem(ByVal id As Guid) As cSerializedInventoryItemReadOnly Implements IOperationService.GetSerializedInventoryItem
            Return _store.Load().SerializedItems.FirstOrDefault(Function(i) i.ID = id)
        End Function

        Public Function GetNonSerializedInventoryCategory() As ClientList(Of cNonSerializedInventoryCategoryReadonly) Implements IOperationService.GetNonSerializedInventoryCategory
            Return _store.Load().InventoryCategories
        End Function
    End Class
End Namespace

Namespace TALMEBEX.UIOutputImageController.Services
    Public Class UIOutputImageService : Implements IUIOutputImageService
        Private ReadOnly _store As ClinicStore

        Public Sub New(ByVal store As ClinicStore)
            _store = store
        End Sub

        Public Function GetUIOutputImages() As ClientList(Of cUIOutputImage) Implements IUIOutputImageService.GetUIOutputImages
            Return _store.Load().Images
        End Function
    End Class
End Namespace

Namespace TALMEBEX.ClinicServicesDataModule.Services
    ''' <summary>Holds the family being worked on, loaded from the store, and saves it back.</summary>
    Public Class ClinicServicesDataModuleService : Implements IClinicServicesDataModuleService
        Private ReadOnly _store As ClinicStore
        Private ReadOnly _loginService As ILoginService
        Private ReadOnly _familyId As Guid
        Private _family As cBenefitFamily

        Public Sub New(ByVal store As ClinicStore, ByVal loginService As ILoginService, ByVal familyId As Guid)
            _store = store
            _loginService = loginService
            _familyId = familyId
            RefreshBenefitFamily()
        End Sub

        Public ReadOnly Property BenefitFamily As cBenefitFamily Implements IClinicServicesDataModuleService.BenefitFamily
            Get
                Return _family
            End Get
        End Property

        Public Property CurrentParticipant As cParticipant Implements IClinicServicesDataModuleService.CurrentParticipant

        Public ReadOnly Property CurrentFamilyMember As cFamilyMember Implements IClinicServicesDataModuleService.CurrentFamilyMember
            Get
                Return CurrentParticipant
            End Get
        End Property

        ''' <summary>Stores the family, then loads it again as stored.</summary>
        Public Sub SaveBenefitFamily() Implements IClinicServicesDataModuleService.SaveBenefitFamily
            _store.SaveFamily(_family, _loginService.GetUserApplicationSetting().UserName)
            RefreshBenefitFamily()
        End Sub

        ''' <summary>Loads the family as stored; the current participant stays the one with the same ID.</summary>
        Public Sub RefreshBenefitFamily() Implements IClinicServicesDataModuleService.RefreshBenefitFamily
            _family = _store.Load().Families.First(Function(f) f.ID = _familyId)
            CurrentParticipant = _family.CurrentParticipants.FirstOrDefault(Function(p) CurrentParticipant IsNot Nothing AndAlso p.ID = CurrentParticipant.ID)
            If CurrentParticipant Is Nothing Then CurrentParticipant = _family.CurrentParticipants.FirstOrDefault()
        End Sub
    End Class
End Namespace
