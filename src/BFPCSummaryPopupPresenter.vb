' Serves a summary popup view with participant, family, pregnancy, contact, code list, document
' type, inventory and image data. The CompositeUI container supplies services through the
' constructor and the write-only properties. OnViewReady loads the header and footer images before
' it asks the view to bind, so the view can read them during binding. Most properties read and
' write shared state held by the data module, the login settings or WorkItem.State, so a write
' here is seen by other users of that state. OnCloseView closes the view, then disposes the view
' and the presenter.
Imports TALMEBEX.Infrastructure.Layout.ClientCommunication
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.OperationController.Interface.BusinessEntities
Imports TALMEBEX.OperationController.Interface
Imports TALMEBEX.OperationController.Interface.Services
Imports TALMEBEX.BFPCController.Services
Imports TALMEBEX.BFPCController.Interface.Services
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.ClinicServicesDataModule.Interface.Services
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities
Imports TALMEBEX.CodeController.Interface.Services
Imports TALMEBEX.CodeController.Interface.BusinessEntities
Imports TALMEBEX.LAClinicCountiesController.Interface.Services
Imports TALMEBEX.LoginController.Interface.Services
Imports TALMEBEX.BFPCController.Interface.BusinessEntities
Imports System.Text
Imports TALMEBEX.UIOutputImageController.Interface.Services
Imports TALMEBEX.UIOutputImageController.Interface.BusinessEntities
Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Win32
Imports System.IO
Imports System.Drawing


Public Class BFPCSummaryPopupPresenter
    Inherits Infrastructure.Interface.Presenter(Of IBFPCSummaryPopup)

#Region "Instance Variables"
    Private _dataModule As IClinicServicesDataModuleService
    Private _codeService As ICodeService
    Private _SACSDataset As BFPCService
    Private _SACS As IBFPCService
    Private _BFPCDocTypes As ClientList(Of cBFPCDocType)
    Private _translator As IEntityTranslatorService
    Private _laClinicService As ILocalAgencyService
    Private _strErrorMsg As StringBuilder = Nothing
    Private _loginservice As ILoginService
#End Region

    ''' <summary>
    ''' Set by GetUIOutputImages. Each stays Nothing when no image of its type is found or the
    ''' lookup throws.
    ''' </summary>
    Private _headerImage As cUIOutputImage
    Private _footerImage As cUIOutputImage
    Private _UIOutputImagesService As IUIOutputImageService
    Private _operationService As IOperationService

#Region "Service Dependancies"
    ''' <summary>
    ''' Setter-only dependency that the container fills after construction. Members that use the
    ''' login service need it to be set first.
    ''' </summary>
    <ServiceDependency()> _
    Public WriteOnly Property LoginService() As ILoginService
        Set(ByVal value As ILoginService)
            _loginservice = value
        End Set
    End Property
    <ServiceDependency()> _
    Public WriteOnly Property CodeService() As ICodeService
        Set(ByVal value As ICodeService)
            _codeService = value
        End Set
    End Property
    ''' <summary>
    ''' The translator comes in through the constructor, so it is available before any property
    ''' injection happens.
    ''' </summary>
    Public Sub New(<ServiceDependency()> ByVal translator As IEntityTranslatorService)
        _translator = translator
    End Sub
    <ServiceDependency()> _
    Public WriteOnly Property ClinicServiceDataModule() As IClinicServicesDataModuleService
        Set(ByVal value As IClinicServicesDataModuleService)
            _dataModule = value
        End Set
    End Property
    <ServiceDependency()> _
    Public WriteOnly Property SACS() As IBFPCService
        Set(ByVal value As IBFPCService)
            _SACS = value
        End Set
    End Property

    <ServiceDependency()> _
    Public WriteOnly Property LAClinicService() As ILocalAgencyService
        Set(ByVal value As ILocalAgencyService)
            _laClinicService = value
        End Set
    End Property

    <ServiceDependency()> _
    Public WriteOnly Property OperationService() As IOperationService
        Set(ByVal value As IOperationService)
            _operationService = value
        End Set
    End Property
#End Region

#Region "OnViewReady"
    ''' <summary>
    ''' GetUIOutputImages must run before BindData so that HeaderImage and FooterImage already hold
    ''' data when the view binds.
    ''' </summary>
    Public Overrides Sub OnViewReady()
        MyBase.OnViewReady()

        ' Get The Header and Footer Image for the Summary Pop Up 
        GetUIOutputImages()

        Me.View.BindData()
    End Sub
#End Region
#Region "Datasets"
    Friend ReadOnly Property ContactTypeCodes() As ClientList(Of cCode)
        Get
            ' The code service is called again on every read because nothing is cached. Code type
            ' 35 is passed as given.
            Dim contactTypeCodeType As cCodeType = _codeService.GetCodeList(35, True)

            Return contactTypeCodeType.cCodeList
        End Get
    End Property
    ''' <summary>
    ''' Copies into a new list only the contact type codes whose Status field equals "A". The result
    ''' is an empty list, not Nothing, when none match.
    ''' </summary>
    Friend ReadOnly Property ActiveContactTypeCodes() As ClientList(Of cCode)
        Get
            Dim codeList As ClientList(Of cCode)
            Dim codes As ClientList(Of cCode)
            codeList = Me.ContactTypeCodes
            codes = New ClientList(Of cCode)
            Dim h As New Hashtable()
            h.Add("Status", "A")
            codeList.FindIntheList(h, codes)
            Return codes
        End Get
    End Property
#End Region
#Region "Current Participant & Family Properties"
    Public Property Participant() As cParticipant
        Get
            ' Goes through to the data module's shared current participant, so setting it changes
            ' the participant for every other consumer of that module.
            Return Me._dataModule.CurrentParticipant
        End Get
        Set(ByVal value As cParticipant)
            Me._dataModule.CurrentParticipant = value
        End Set
    End Property
    Public Property CurrentLAID() As System.Guid
        Get
            ' The user application setting is fetched from the login service on each access, and
            ' the value is read from or written to that object.
            Return Me._loginservice.GetUserApplicationSetting.LAID
        End Get
        Set(ByVal value As Guid)
            Me._loginservice.GetUserApplicationSetting.LAID = value

        End Set
    End Property
    Public Property CurrentFFLAID() As Integer
        Get
            Return Me._loginservice.GetUserApplicationSetting.FFLocalAgencyID
        End Get
        Set(ByVal value As Integer)
            Me._loginservice.GetUserApplicationSetting.FFLocalAgencyID = value

        End Set
    End Property


    Public Property CurrentFFClinicID() As Integer
        Get
            Return Me._loginservice.GetUserApplicationSetting.FFClinicID
        End Get
        Set(ByVal value As Integer)
            Me._loginservice.GetUserApplicationSetting.FFClinicID = value

        End Set
    End Property
    Public ReadOnly Property CurrentBenefitFamily() As cBenefitFamily
        Get
            Return Me._dataModule.BenefitFamily
        End Get
    End Property
    Public ReadOnly Property CurrentAddress() As cFamilyAddress
        Get
            ' Uses the mailing address when there is one and falls back to the physical address
            ' otherwise. The result is Nothing if both are missing, and the call throws if
            ' BenefitFamily is Nothing.
            Return If(_dataModule.BenefitFamily.CurrentMailingAddress Is Nothing, _dataModule.BenefitFamily.CurrentPhysicalAddress, _dataModule.BenefitFamily.CurrentMailingAddress)
        End Get
    End Property

    Public ReadOnly Property CurrentFamilyMember() As cFamilyMember
        Get
            Return _
            Me._dataModule.CurrentFamilyMember
        End Get
    End Property
    Public ReadOnly Property CurrentPregnancy() As cPregnancy
        Get
            ' Returns whatever another component stored under "Pregnancy". CType throws
            ' InvalidCastException if that object is of another type.
            Return CType(WorkItem.State("Pregnancy"), cPregnancy)
        End Get
    End Property
    Public ReadOnly Property CurrentBFPCContact() As cBFPCContact
        Get
            Return CType(WorkItem.State("BFPCContact"), cBFPCContact)
        End Get
    End Property

#End Region
    Public Property SACSDataset() As ClientList(Of cBFPCDocType)
        Set(ByVal value As ClientList(Of cBFPCDocType))
            _BFPCDocTypes = value
        End Set
        Get
            ' Returns the list that was assigned, if any. Otherwise it calls GetBFPCDOCs on every
            ' read without storing the result.
            Return If(_BFPCDocTypes, _SACS.GetBFPCDOCs())
        End Get
    End Property
    ''' <summary>
    ''' Default property, so callers can write presenter(id) to fetch a serialized inventory item
    ''' from the operation service.
    ''' </summary>
    Default Public ReadOnly Property CurrentSerializedInventory(ByVal id As Guid) As cSerializedInventoryItemReadOnly
        Get
            Return _operationService.GetSerializedInventoryItem(id)
        End Get
    End Property
    Public ReadOnly Property CurrentNonSerializedInventoryType(ByVal NSIT_Id As Guid) As cNonSerializedInventoryTypeReadonly
        Get
            ' When no type matches, a new empty instance is returned rather than Nothing.
            Dim retsc As New cNonSerializedInventoryTypeReadonly
            For Each item As cNonSerializedInventoryCategoryReadonly In _operationService.GetNonSerializedInventoryCategory
                For Each type As cNonSerializedInventoryTypeReadonly In item.cNonSerializedInventoryTypeReadonlyList
                    If type.ID = NSIT_Id Then
                        retsc = type
                        ' Leaves only the inner loop. Later categories are still scanned, so if an
                        ' ID appears in more than one category, the last match is returned.
                        Exit For
                    End If
                Next
            Next
            Return retsc
        End Get
    End Property
#Region "BFPCs"
    Public Function GetBFPC(ByVal id As Guid) As ClientList(Of cBFPCReadOnly)
        ' Passes the given id and True straight to the service and returns its list unchanged.
        Return Me._SACS.GetAgencyBFPCs(id, True)
    End Function
    Public Function GetBFPCById(ByVal id As Guid) As cBFPCReadOnly

        Return Me._SACS.GetBFPC(id)
    End Function
#End Region

    Private Sub GetUIOutputImages()
        Try
            '******** Default Search Criterea *********'

            Dim OutputImageConColl As ClientList(Of cUIOutputImage) = WorkItem.Services.Get(Of IUIOutputImageService)(True).GetUIOutputImages


            Dim h As New Hashtable()

            h.Add("ImageTypeCd", "CLNS")
            _headerImage = OutputImageConColl.FindFirstInTheList(h)

            '********* Search Criterea *********'
            h.Clear()
            h.Add("ImageTypeCd", "BRST")
            _footerImage = OutputImageConColl.FindFirstInTheList(h)
        Catch ex As Exception

        End Try
    End Sub

    Public ReadOnly Property HeaderImage() As Image
        Get
            Dim retImage As Image = Nothing
            Dim imgStream As MemoryStream
            If Not _headerImage Is Nothing Then
                ' A new Image is built from the stored bytes on each read. Image.FromStream needs
                ' the stream to stay open for the life of the image, so the stream is not closed
                ' here.
                imgStream = New MemoryStream(_headerImage.OutputImage)
                retImage = Image.FromStream(imgStream)
            End If

            Return retImage

        End Get

    End Property
    Public ReadOnly Property FooterImage() As Image
        Get
            Dim retImage As Image = Nothing
            Dim imgStream As MemoryStream
            If Not _footerImage Is Nothing Then
                ' Same decoding as HeaderImage, using the footer bytes. Returns Nothing when no
                ' footer image was found.
                imgStream = New MemoryStream(_footerImage.OutputImage)
                retImage = Image.FromStream(imgStream)
            End If

            Return retImage

        End Get

    End Property

    Public Sub OnCloseView()
        ' The view is closed first and disposed only if it implements IDisposable. The presenter
        ' disposes itself last and must not be used after this call.
        CloseView()
        If TypeOf Me.View Is IDisposable Then
            CType(Me.View, IDisposable).Dispose()
        End If

        Me.Dispose()
    End Sub


End Class
