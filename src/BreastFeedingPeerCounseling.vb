' Shows and edits the peer-counseling contacts recorded for a participant's pregnancies, including
' each contact's type, counselor, notes, dates and two check lists of documentation types. Three
' binding sources form a chain: bsParticipant feeds bsPregnancy through cPregnancyList, and
' bsPregnancy feeds bsBFPCContact through cBFPCContactList, so moving a parent refilters its
' children. The injected BFPCPresenter supplies the code lists, counselors, access rights and
' validation, and it receives this form as its View. Position and list-change handlers refresh
' _currentItem and then call SetSecurity, which recomputes the add, edit and delete flags. Each
' call to _presenter.Validate stores its result in _participantNavigate, which decides whether the
' contact navigator may move.
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities
Imports TALMEBEX.ClinicServicesDataModule.Interface
Imports TALMEBEX.CSViewModule
Imports TALMEBEX.Infrastructure.Control
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities


<Global.Microsoft.Practices.CompositeUI.SmartParts.SmartPartAttribute()> Partial Public Class BreastFeedingPeerCounseling
    Implements IBFPC

#Region "Class-level Declarations"

    ''' <summary>
    ''' Chains the navigators so that bngPrimary drives baseNavigatorPreg, which in turn drives
    ''' baseNavigatorUserControl for the contacts.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        bngPrimary.MychildNavigator = baseNavigatorPreg
        baseNavigatorPreg.MychildNavigator = baseNavigatorUserControl

        ' A form with TopLevel left True cannot be added to another control's Controls collection,
        ' so this setting lets the view be hosted inside a container.
        Me.TopLevel = False

    End Sub

    ''' <summary>
    ''' Holds the last result of _presenter.Validate; it is copied into
    ''' baseNavigatorUserControl.EnableNavigation each time it is computed.
    ''' </summary>
    Private _participantNavigate As Boolean = False
    Private _presenter As BFPCPresenter = Nothing
    ''' <summary>
    ''' Cache used by CurrentBFPC: it is refreshed only while bsBFPCContact has a valid position, so
    ''' at position -1 the getter returns whatever record was cached last, or Nothing if none was
    ''' ever read.
    ''' </summary>
    Private _currentBFPCRec As cBFPCContact
    Private _navigatorChanged As Boolean = False
    Private _bsChange As Boolean = False
    Private _postDocList As New ClientList(Of BFPCController.Interface.BusinessEntities.cBFPCDocType)
    Private _prenatalDocList As New ClientList(Of BFPCController.Interface.BusinessEntities.cBFPCDocType)
    Private _bfpcDocListDataarray As New ArrayList
    Private _bfpcDataArray As New ArrayList
    Private _PrevBFPC As Guid = Nothing
    ''' <summary>
    ''' Set to the exit-date picker's name when a valid date is entered, and read and cleared by
    ''' bsPregnancy_CurrentItemChanged.
    ''' </summary>
    Private _lastEventControlName As String
    ''' <summary>
    ''' The contact whose InsertDt SetSecurity passes to GetAccess; each handler that calls
    ''' SetSecurity refreshes it first.
    ''' </summary>
    Private _currentItem As cBFPCContact
#End Region

#Region "Properites"

    ''' <summary>
    ''' Expects the Presenter setter to have run before load; once the presenter has prepared the
    ''' view, every editor starts locked.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        _presenter.OnViewReady()
        MakeReadOnly(True)
    End Sub

    ''' <summary>
    ''' Injected by ObjectBuilder because of CreateNew; the setter also gives the presenter its
    ''' back-reference to this view, so the presenter can call the IBFPC members.
    ''' </summary>
    <Global.Microsoft.Practices.ObjectBuilder.CreateNewAttribute()> _
    Public WriteOnly Property Presenter() As BFPCPresenter
        Set(ByVal value As BFPCPresenter)
            _presenter = value
            _presenter.View = Me
        End Set
    End Property

    ''' <summary>
    ''' Reads bsBFPCContact.Current only when Position is 0 or higher, so an empty contact list does
    ''' not overwrite the cached record.
    ''' </summary>
    Public ReadOnly Property CurrentBFPC() As cBFPCContact Implements IBFPC.CurrentBFPC
        Get
            If bsBFPCContact.Position >= 0 Then
                _currentBFPCRec = bsBFPCContact.Current
            End If
            Return _currentBFPCRec
        End Get
    End Property

#End Region

#Region "Overrides"
    ''' <summary>
    ''' Focus moves to the hidden focus box before the base action runs; after the base action, the
    ''' editors are both unlocked and enabled for the new record.
    ''' </summary>
    Protected Overrides Sub OnAddNewItemClick()
        SetFocus()
        MyBase.OnAddNewItemClick()
        MakeReadOnly(False)
        EnableControls(True)
    End Sub

    Protected Overrides Sub OnMoveNextItemClick()
        SetFocus()
        MyBase.OnMoveNextItemClick()
    End Sub

    Protected Overrides Sub OnMovePreviousItemClick()
        SetFocus()
        MyBase.OnMovePreviousItemClick()
    End Sub

    ''' <summary>
    ''' While a contact is being edited, Add and Edit are turned off on the contact navigator, and
    ''' navigation is allowed only when the presenter reports the current pregnancy and contact as
    ''' valid.
    ''' </summary>
    Protected Overrides Sub OnEditItemClick()
        SetFocus()
        MyBase.OnEditItemClick()
        baseNavigatorUserControl.NavigatorAddIsEnabled = False
        baseNavigatorUserControl.NavigatorEditIsEnabled = False
        MakeReadOnly(False)
        _participantNavigate = _presenter.Validate(bsPregnancy.Current, Me.CurrentBFPC)

        baseNavigatorUserControl.EnableNavigation = _participantNavigate
        If Not CurrentBFPC Is Nothing Then
            ' The check lists are rebuilt so that their checked items match the documentation rows
            ' of the record being edited.
            BindChkLst(CurrentBFPC)
        Else
            BindChkLst(Nothing)
        End If
        dtmContactDate.Focus()

    End Sub

    ''' <summary>
    ''' Asks for confirmation and removes the current contact only if the user agrees and at least
    ''' one contact exists. The return value is the user's answer, so it can be True even when there
    ''' was nothing to remove.
    ''' </summary>
    Protected Overrides Function DeleteItem() As Boolean

        Dim currPreg As cPregnancy = bsPregnancy.Current
        Dim bDelete As Boolean = _presenter.ConfirmDeletion("BF PC Documentation Data")


        If bDelete AndAlso bsBFPCContact.Count > 0 Then
            If Not CurrentBFPC.isNew Then 'Add to the deleted list if it is not new. If it is new, you do not have to delete it because it does not exist in the database.
                ' Only records that already exist in storage are queued on the pregnancy's deleted
                ' list for the save step; new records are simply dropped from the binding list.
                CType(bsPregnancy.Current, cPregnancy).cBFPCContactDeletedList.Add(bsBFPCContact.Current)
            End If
            ' Assigns the pregnancy binding list back to the participant's cPregnancyList before
            ' the contact is removed.
            CType(bsParticipant.Current, cParticipant).cPregnancyList = bsPregnancy.List
            bsBFPCContact.RemoveCurrent()
            If Not currPreg Is Nothing Then
                ' Deleting a contact clears the program exit date and restores the next-contact
                ' date to its saved value. The two ReadValue calls then push these reset values
                ' into the pickers at once.
                currPreg.BFPCExitDt = Nothing
                currPreg.BFPCNextContactDt = currPreg.BFPCNextContactDtAsSaved
                dtmNextContactDate.DataBindings(0).ReadValue()
                dtmProgramExitDate.DataBindings(0).ReadValue()
            End If
            bsParticipant.ResetBindings(False)
            _presenter.ClearErrorMessages()
            ' When the pregnancy has no contacts left, the check lists are rebuilt empty.
            If Not currPreg Is Nothing AndAlso currPreg.cBFPCContactList.Count = 0 Then
                BindChkLst(Nothing)
            End If

        End If

        Return bDelete

    End Function
#End Region

#Region "IBFPC Implementation"

    ''' <summary>
    ''' Rebinds everything, then scans the contacts in order and selects the first one with ID equal
    ''' to newID. If no contact matches, the position stays where BindData left it.
    ''' </summary>
    Public Sub BindData(ByVal newID As Guid) Implements IBFPC.BindData

        BindData()
        For ii As Integer = 0 To bsBFPCContact.Count - 1
            If CType(bsBFPCContact(ii), cBFPCContact).ID = newID Then
                bsBFPCContact.Position = ii
                Exit For
            End If
        Next
    End Sub

    Public Sub BindData() Implements IBFPC.BindData

        ' Binding stays suspended while the data sources are relinked, so the child sources do not
        ' react to half-built states.
        bsPregnancy.SuspendBinding()

        ' Sorting by EffectiveDt in descending order puts the newest pregnancy first, and the
        ' index-0 reads further down rely on that order.
        _presenter.Participant.cPregnancyList.SortList("EffectiveDt", System.ComponentModel.ListSortDirection.Descending)

        ' Links the chain bsParticipant → bsPregnancy (cPregnancyList) → bsBFPCContact
        ' (cBFPCContactList); each child shows the list of its parent's current item.
        bsPregnancy.DataSource = bsParticipant
        bsPregnancy.DataMember = "cPregnancyList"

        bsBFPCContact.DataSource = bsPregnancy
        bsBFPCContact.DataMember = "cBFPCContactList"


        bsPregnancy.ResumeBinding()

        ' Existing bindings are cleared first, because binding the same control property twice
        ' raises an ArgumentException when BindData runs again.
        cboContactType.DataBindings.Clear()
        cboContactType.ValueMember = "AssignedCd"
        cboContactType.DisplayMember = "LongDc"
        cboContactType.MyList = _presenter.ContactTypeCodes
        cboContactType.MyActiveList = _presenter.ActiveContactTypeCodes
        cboContactType.DataBindings.Add(New System.Windows.Forms.Binding("selectedValue", bsBFPCContact, "ContactTypeCd", True))
        BindComboPeerCounseler()
        baseNavigatorPreg.BindingSource = bsPregnancy
        baseNavigatorPreg.DisplayMember = "EffectiveDtstring"
        baseNavigatorPreg.ValueMember = "ID"
        NavigatorControl.BindingSource = bsBFPCContact
        NavigatorControl.DisplayMember = "title"
        NavigatorControl.ValueMember = "ID"
        baseNavigatorUserControl.DisplayMember = "recordedDtstring"
        baseNavigatorUserControl.ValueMember = "ID"

        ' With no pregnancies, both navigators are disabled. Otherwise the first pregnancy's dates
        ' are loaded, and if that pregnancy has contacts, its first contact also goes through
        ' Bindvalues, which defaults the contact date and fills the check lists.
        If Not bsParticipant.Current Is Nothing Then
            If CType(bsParticipant.Current, cParticipant).cPregnancyList.Count > 0 Then
                Bindvalues(CType(bsParticipant.Current, cParticipant).cPregnancyList(0))
                baseNavigatorPreg.Enabled = True
                NavigatorControl.Enabled = True
            Else
                baseNavigatorPreg.Enabled = False
                NavigatorControl.Enabled = False
            End If
            If CType(bsParticipant.Current, cParticipant).cPregnancyList.Count > 0 Then
                baseNavigatorPreg.Enabled = True
                If CType(bsParticipant.Current, cParticipant).cPregnancyList(0).cBFPCContactList.Count > 0 Then
                    NavigatorControl.Enabled = True
                    Bindvalues(CType(bsParticipant.Current, cParticipant).cPregnancyList(0).cBFPCContactList(0))
                End If
            Else
                baseNavigatorPreg.Enabled = False
                NavigatorControl.Enabled = False

            End If
        End If


        ' Navigation is switched on for all three navigators, whatever the enabling above decided.
        bngPrimary.EnableNavigation = True
        baseNavigatorPreg.EnableNavigation = True
        NavigatorControl.EnableNavigation = True

        _bsChange = True        'set the bs_changed value to true. 
    End Sub

    ''' <summary>
    ''' List-change events are silenced before each source is released, so teardown does not start
    ''' the validation handlers. Later handlers check bsBFPCContact for Nothing because of this
    ''' step.
    ''' </summary>
    Private Sub PrepareToClose() Implements IBFPC.PrepareToClose
        If Not bsBFPCContact Is Nothing Then
            bsBFPCContact.RaiseListChangedEvents = False

            bsBFPCContact = Nothing

        End If

        If Not bsPregnancy Is Nothing Then
            bsPregnancy.RaiseListChangedEvents = False

            bsPregnancy = Nothing

        End If
    End Sub


#End Region

#Region "Binding Methods"

    ''' <summary>
    ''' Copies the pregnancy's next-contact and exit dates into both Value and NullableValue of the
    ''' pickers. A date without a value leaves its picker as it was.
    ''' </summary>
    Private Sub Bindvalues(ByVal currPreg As cPregnancy)
        If Not currPreg Is Nothing Then
            If currPreg.BFPCNextContactDt.HasValue Then
                ' Only the DateTime part of the stored value reaches the picker.
                dtmNextContactDate.Value = currPreg.BFPCNextContactDt.Value.DateTime
                dtmNextContactDate.NullableValue = currPreg.BFPCNextContactDt.Value.DateTime

            End If
            If currPreg.BFPCExitDt.HasValue Then
                dtmProgramExitDate.Value = currPreg.BFPCExitDt.Value.DateTime
                dtmProgramExitDate.NullableValue = currPreg.BFPCExitDt.Value.DateTime

            End If
        End If
    End Sub
    ''' <summary>
    ''' Gives the contact date a default of DateTime.UtcNow when it is DateTime.MinValue, copies the
    ''' counselor combo's selected item into BFPCName, and then rebuilds the check lists for this
    ''' contact.
    ''' </summary>
    Private Sub Bindvalues(ByVal currBFPC As cBFPCContact)

        If Not currBFPC Is Nothing Then
            If currBFPC.ContactDt.ToString = String.Empty Or currBFPC.ContactDt = DateTime.MinValue Then
                currBFPC.ContactDt = DateTime.UtcNow
            End If
            If currBFPC.BFPC_ID.ToString <> String.Empty Then
                currBFPC.BFPCName = cboPeerCounselor.SelectedItem
            End If
            BindChkLst(currBFPC)
        End If


    End Sub
    ''' <summary>
    ''' Combines the two overloads above: the contact is prepared as in the single-contact overload,
    ''' or the check lists are emptied when the contact is Nothing, and then the pregnancy dates are
    ''' loaded.
    ''' </summary>
    Private Sub Bindvalues(ByVal currPreg As cPregnancy, ByVal currBFPC As cBFPCContact)

        If Not currPreg Is Nothing Then
            If Not currBFPC Is Nothing Then
                If currBFPC.ContactDt.ToString = String.Empty Or currBFPC.ContactDt = DateTime.MinValue Then
                    currBFPC.ContactDt = DateTime.UtcNow
                End If
                If currBFPC.BFPC_ID.ToString <> String.Empty Then
                    currBFPC.BFPCName = cboPeerCounselor.SelectedItem
                End If
                BindChkLst(currBFPC)
            Else
                BindChkLst(Nothing)
            End If

            If currPreg.BFPCNextContactDt.HasValue Then
                dtmNextContactDate.Value = currPreg.BFPCNextContactDt.Value.DateTime
                dtmNextContactDate.NullableValue = currPreg.BFPCNextContactDt.Value.DateTime

            End If
            If currPreg.BFPCExitDt.HasValue Then
                dtmProgramExitDate.Value = currPreg.BFPCExitDt.Value.DateTime
                dtmProgramExitDate.NullableValue = currPreg.BFPCExitDt.Value.DateTime

            End If
        End If

    End Sub
    ''' <summary>
    ''' Rebuilds both check lists from scratch. Document types with DocTypeCd "POST" go to the
    ''' postpartum list, and every other code goes to the prenatal list. For example, with types
    ''' A(POST), B(PRE) and C(POST) and one documentation row pointing at C, the postpartum list
    ''' shows A and C with C checked, and the prenatal list shows B unchecked.
    ''' </summary>
    Public Sub BindChkLst(ByVal currBFPC As cBFPCContact)
        Dim bfpcDocTypes As ClientList(Of BFPCController.Interface.BusinessEntities.cBFPCDocType)
        ' These fields are replaced on every call. The ItemCheck handlers index into them by
        ' SelectedIndex, so they must keep the same order as the items shown.
        _postDocList = New ClientList(Of BFPCController.Interface.BusinessEntities.cBFPCDocType)
        _prenatalDocList = New ClientList(Of BFPCController.Interface.BusinessEntities.cBFPCDocType)
        Dim postChecked As New ClientList(Of BFPCController.Interface.BusinessEntities.cBFPCDocType)
        Dim prenatalChecked As New ClientList(Of BFPCController.Interface.BusinessEntities.cBFPCDocType)
        If Not currBFPC Is Nothing Then
            ' The document types come from the presenter's default member, which is passed the
            ' _enableValidate flag.
            bfpcDocTypes = _presenter(_enableValidate)
            For Each item As BFPCController.Interface.BusinessEntities.cBFPCDocType In bfpcDocTypes
                If item.DocTypeCd = "POST" Then
                    _postDocList.Add(item)
                Else
                    _prenatalDocList.Add(item)
                End If

            Next

            Dim checkedDocTypes As New ClientList(Of BFPCController.Interface.BusinessEntities.cBFPCDocType)
            Dim docType As New BFPCController.Interface.BusinessEntities.cBFPCDocType

            ' For each documentation row, finds the type with the same ID, stamps the row's
            ' NameOfDoc with that type's NameWithYield, and records the type as checked.
            For Each item As cBFPCDocumentation In currBFPC.cBFPCDocumentationList
                For Each cbfpItem As BFPCController.Interface.BusinessEntities.cBFPCDocType In bfpcDocTypes
                    If cbfpItem.ID = item.BFPCT_ID Then
                        item.NameOfDoc = cbfpItem.NameWithYield
                        docType = cbfpItem
                    End If
                Next
                checkedDocTypes.Add(docType)
            Next
            ' Checked types are split by the same "POST" rule as the full lists, so each list's
            ' checked set can only contain items of its own kind.
            For Each item As BFPCController.Interface.BusinessEntities.cBFPCDocType In checkedDocTypes
                If item.DocTypeCd = "POST" Then
                    postChecked.Add(item)
                Else
                    prenatalChecked.Add(item)
                End If
            Next

        End If

        ' DisplayMember, ValueMember and CheckedMember are all set before SetBindingSource, and
        ' the checked items are matched to list items through ID.
        chklstPostPartum.DisplayMember = "NameWithYield"
        chklstPostPartum.ValueMember = "ID"
        chklstPostPartum.ValueMemberOnSelected = "ID"
        chklstPostPartum.CheckedMember = "ID"
        chklstPostPartum.SetBindingSource(Of BFPCController.Interface.BusinessEntities.cBFPCDocType, BFPCController.Interface.BusinessEntities.cBFPCDocType)(_postDocList, postChecked)

        chklstPrenatal.DisplayMember = "NameWithYield"
        chklstPrenatal.ValueMember = "ID"
        chklstPrenatal.ValueMemberOnSelected = "ID"
        chklstPrenatal.CheckedMember = "ID"
        chklstPrenatal.SetBindingSource(Of BFPCController.Interface.BusinessEntities.cBFPCDocType, BFPCController.Interface.BusinessEntities.cBFPCDocType)(_prenatalDocList, prenatalChecked)

    End Sub

    ''' <summary>
    ''' MyList receives every counselor, and MyActiveList receives only those the presenter returns
    ''' for the family's LocalAgencyId; both are sorted by FirstName. The combo's SelectedValue is
    ''' then bound to the contact's BFPC_ID.
    ''' </summary>
    Public Sub BindComboPeerCounseler()
        Dim AllBfpcs As ClientList(Of BFPCController.Interface.BusinessEntities.cBFPCReadOnly)
        Dim ActiveBfpcs As ClientList(Of BFPCController.Interface.BusinessEntities.cBFPCReadOnly)
        Dim currLACGUID As Guid = _presenter.CurrentFamily.LocalAgencyId
        AllBfpcs = _presenter.GetAllBFPC()
        AllBfpcs.SortList("FirstName", ComponentModel.ListSortDirection.Ascending)
        ActiveBfpcs = _presenter.GetActiveBFPC(currLACGUID)
        ActiveBfpcs.SortList("FirstName", ComponentModel.ListSortDirection.Ascending)
        With cboPeerCounselor
            ' Clearing first keeps repeated calls from adding a second SelectedValue binding.
            .DataBindings.Clear()

            .DisplayMember = "FirstLastName"
            .ValueMember = "ID"
            .MyList = AllBfpcs

            .MyActiveList = ActiveBfpcs
            .DataBindings.Add(New WicBinding("SelectedValue", bsBFPCContact, "BFPC_ID", True))
        End With
    End Sub

    ''' <summary>
    ''' Delegates the participant header binding to the base form.
    ''' </summary>
    Public Sub BindParticipantHeaderData() Implements IBFPC.BindParticipantHeaderData
        MyBase.BindParticipantData()
    End Sub

#End Region

#Region "Event Handlers"

    ''' <summary>
    ''' _currentItem is taken from the contacts only when the participant's first pregnancy has any,
    ''' so that SetSecurity can pass its insert date. The form then returns to read-only.
    ''' </summary>
    Protected Overrides Sub ParticipantHeaderCurrentChanged()

        If Not Me.CurrentParticipant Is Nothing AndAlso Me.CurrentParticipant.cPregnancyList.Count > 0 Then
            If Me.CurrentParticipant.cPregnancyList(0).cBFPCContactList.Count > 0 Then
                _currentItem = Me.CurrentBFPC
            Else
                _currentItem = Nothing
            End If
        Else
            _currentItem = Nothing
        End If
        SetSecurity()
        MakeReadOnly(True)

    End Sub
    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)

        ' _currentItem is captured before the base OnShown runs.
        _currentItem = Me.CurrentBFPC

        MyBase.OnShown(e)
        ' Add is enabled only when the presenter's ParticipantCount is above zero.
        baseNavigatorUserControl.NavigatorAddIsEnabled = _presenter.ParticipantCount > 0

        ' The summary button is usable only when at least one contact exists.
        If Not Me.bsBFPCContact Is Nothing Then
            If bsBFPCContact.Count = 0 Then
                btnSummary.Enabled = False
            Else
                btnSummary.Enabled = True
            End If
        End If


    End Sub

#End Region

#Region "Base Form Abstract Method Implementations"


    ''' <summary>
    ''' For an existing record, asks for access with its insert date in local time; with no record,
    ''' asks without a date. Add needs at least one pregnancy, Edit needs at least one contact, and
    ''' Delete needs neither count. All three need a current participant who is pregnant,
    ''' breastfeeding or not breastfeeding. For example, CanAdd True with one pregnancy, no contacts
    ''' and a breastfeeding participant gives _canAdd True and _canEdit False. A Nothing access
    ''' result sets all three to False, and the base method then applies the flags.
    ''' </summary>
    Protected Overrides Sub SetSecurity()
        Dim unitAccess As TALMEBEX.Infrastructure.Interface.IUnitAccess = Nothing
        ' Mono's binding sources move position while InitializeComponent runs, before the presenter is injected.
        If _presenter Is Nothing Then Exit Sub

        If Not _currentItem Is Nothing Then
            unitAccess = _presenter.GetAccess("AS BF PC Documentation", _currentItem.InsertDt.ToLocalTime)
        Else
            unitAccess = _presenter.GetAccess("AS BF PC Documentation")
        End If


        If Not unitAccess Is Nothing Then
            _canAdd = (unitAccess.CanAdd AndAlso bsPregnancy.Count > 0 AndAlso Not Me.CurrentParticipant Is Nothing AndAlso (Me.CurrentParticipant.IsPregnant OrElse Me.CurrentParticipant.IsBreastfeeding OrElse Me.CurrentParticipant.IsNotBreastfeeding))
            _canEdit = (unitAccess.CanEdit AndAlso bsBFPCContact.Count > 0 AndAlso Not Me.CurrentParticipant Is Nothing AndAlso (Me.CurrentParticipant.IsPregnant OrElse Me.CurrentParticipant.IsBreastfeeding OrElse Me.CurrentParticipant.IsNotBreastfeeding))
            _canDelete = (unitAccess.CanDelete AndAlso Not Me.CurrentParticipant Is Nothing AndAlso (Me.CurrentParticipant.IsPregnant OrElse Me.CurrentParticipant.IsBreastfeeding OrElse Me.CurrentParticipant.IsNotBreastfeeding))

        Else
            _canAdd = False
            _canEdit = False
            _canDelete = False
        End If
        MyBase.SetSecurity()

    End Sub


    Public Sub SetFocus() Implements IBFPC.SetFocus
        txtFocus.Focus()
    End Sub

    ''' <summary>
    ''' Locks or unlocks every editor and shows the required markers only while the editors are
    ''' editable. The postpartum and prenatal labels are marked required only when the contact has a
    ''' contact type; when CurrentBFPC is Nothing, those two labels keep their previous state.
    ''' </summary>
    Protected Overrides Sub MakeReadOnly(ByVal value As Boolean) Implements IBFPC.MakeReadOnly

        cboContactType.ReadOnly = value
        cboPeerCounselor.ReadOnly = value
        chklstPostPartum.ReadOnly = value
        chklstPrenatal.ReadOnly = value
        txtNotes.ReadOnly = value
        dtmNextContactDate.ReadOnly = value
        dtmProgramExitDate.ReadOnly = value
        dtmContactDate.ReadOnly = value
        btnSummary.Enabled = True '/Never ReadOnly.
        extbase.SetRequired(lblContactDate, Not value)
        extbase.SetRequired(lblContactType, Not value)
        extbase.SetRequired(lblPeerCounselor, Not value)
        If Not CurrentBFPC Is Nothing Then
            extbase.SetRequired(lblPostpartum, Not value AndAlso Not String.IsNullOrEmpty(CurrentBFPC.ContactTypeCd))
            extbase.SetRequired(lblPrenatal, Not value AndAlso Not String.IsNullOrEmpty(CurrentBFPC.ContactTypeCd))
        End If

    End Sub

    ''' <summary>
    ''' Changes Enabled rather than ReadOnly. In this form it is only ever called with True, from
    ''' the add paths.
    ''' </summary>
    Private Sub EnableControls(ByVal value As Boolean)

        cboContactType.Enabled = value
        cboPeerCounselor.Enabled = value
        chklstPostPartum.Enabled = value
        chklstPrenatal.Enabled = value
        txtNotes.Enabled = value
        dtmNextContactDate.Enabled = value
        dtmProgramExitDate.Enabled = value
        dtmContactDate.Enabled = value
        btnSummary.Enabled = True '/Never ReadOnly.

    End Sub
#End Region

#Region "Events"


    ''' <summary>
    ''' Revalidates when a pregnancy is added or changed, but only once the presenter exists and
    ''' validation is switched on.
    ''' </summary>
    Private Sub bsPregnancy_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles bsPregnancy.ListChanged
        If Not _presenter Is Nothing Then
            If _enableValidate Then
                If e.ListChangedType = ComponentModel.ListChangedType.ItemAdded OrElse e.ListChangedType = ComponentModel.ListChangedType.ItemChanged Then
                    _participantNavigate = _presenter.Validate(bsPregnancy.Current, Me.CurrentBFPC)
                    baseNavigatorUserControl.EnableNavigation = _participantNavigate
                End If
            End If

        End If
    End Sub
    ''' <summary>
    ''' Supplies the object that the binding source adds. It is linked to the current pregnancy by
    ''' ID and given the family's default counselor when one is set. It reads bsPregnancy.Current
    ''' without a check, and _canAdd requires bsPregnancy.Count &gt; 0.
    ''' </summary>
    Private Sub bsBFPCContact_AddingNew(ByVal sender As Object, ByVal e As System.ComponentModel.AddingNewEventArgs) Handles bsBFPCContact.AddingNew

        Dim currPreg As cPregnancy = bsPregnancy.Current
        Dim newBFPC As cBFPCContact = _presenter.CreateBFPCContact()
        newBFPC.Preg_ID = currPreg.ID
        If _presenter.CurrentFamily.BFPC_ID.HasValue Then
            newBFPC.BFPC_ID = _presenter.CurrentFamily.BFPC_ID.Value
        End If

        e.NewObject = newBFPC

        MakeReadOnly(False)
        EnableControls(True)
        ' The Delete button is enabled so the unsaved record can be discarded.
        Me.baseNavigatorUserControl.BindingNavigatorDeleteItem.Enabled = True

    End Sub
    ''' <summary>
    ''' Only new records are revalidated when the current contact changes.
    ''' </summary>
    Private Sub bsBFPCContact_CurrentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles bsBFPCContact.CurrentChanged

        If Not CurrentBFPC Is Nothing AndAlso _enableValidate AndAlso CurrentBFPC.isNew Then
            _participantNavigate = _presenter.Validate(bsPregnancy.Current, CurrentBFPC)

            baseNavigatorUserControl.EnableNavigation = _participantNavigate

        End If

    End Sub


    ''' <summary>
    ''' An edited contact triggers revalidation and a fresh security check. Apart from that, the
    ''' summary button follows the contact count, and focus goes to the contact date whenever
    ''' contacts exist.
    ''' </summary>
    Private Sub bsBFPCContact_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles bsBFPCContact.ListChanged
        If Not _presenter Is Nothing Then
            If _enableValidate Then

                If e.ListChangedType = ComponentModel.ListChangedType.ItemChanged Then
                    _participantNavigate = _presenter.Validate(bsPregnancy.Current, CurrentBFPC)

                    baseNavigatorUserControl.EnableNavigation = _participantNavigate
                    SetSecurity()

                End If

            End If
            If Not Me.bsBFPCContact Is Nothing Then
                If bsBFPCContact.Count = 0 Then
                    btnSummary.Enabled = False
                Else
                    btnSummary.Enabled = True
                    dtmContactDate.Focus()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Enables the pregnancy and contact navigators from the counts in the child sources. The check
    ''' lists are emptied for participants who are infants, children or not breastfeeding, and
    ''' security is recomputed for the new current contact.
    ''' </summary>
    Private Sub bsParticipant_positionchanged(ByVal sender As Object, ByVal e As EventArgs) Handles bsParticipant.PositionChanged
        If bsPregnancy.Count > 0 Then
            baseNavigatorPreg.Enabled = True
            Me.baseNavigatorUserControl.Enabled = True
        Else
            baseNavigatorPreg.Enabled = False
            Me.baseNavigatorUserControl.Enabled = False
        End If
        If bsBFPCContact.Count > 0 Then
            Me.baseNavigatorUserControl.Enabled = True
            Me.baseNavigatorUserControl.NavigatorDeleteIsEnabled = True
            Me.baseNavigatorUserControl.NavigatorEditIsEnabled = True
            Me.baseNavigatorUserControl.NavigatorAddIsEnabled = True
        End If
        If Not Me.CurrentParticipant Is Nothing Then
            If Me.CurrentParticipant.IsInfant OrElse Me.CurrentParticipant.IsChild OrElse Me.CurrentParticipant.IsNotBreastfeeding Then
                BindChkLst(Nothing)
            End If
        End If

        If Not Me.CurrentBFPC Is Nothing Then
            _currentItem = Me.CurrentBFPC
        Else
            _currentItem = Nothing
        End If

        SetSecurity()

    End Sub
    ''' <summary>
    ''' Each pregnancy change returns the form to read-only and loads that pregnancy's dates,
    ''' together with the first entry of its cBFPCContactList when it has one.
    ''' </summary>
    Private Sub bsPregnancy_PositionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles bsPregnancy.PositionChanged
        MakeReadOnly(True)
        If bsPregnancy.Position >= 0 Then
            If CType(bsPregnancy.Current, cPregnancy).cBFPCContactList.Count > 0 Then
                Bindvalues(CType(bsPregnancy.Current, cPregnancy), CType(bsPregnancy.Current, cPregnancy).cBFPCContactList(0))
            Else
                Bindvalues(CType(bsPregnancy.Current, cPregnancy))
            End If
        End If

        If Not Me.CurrentBFPC Is Nothing Then
            _currentItem = Me.CurrentBFPC
        Else
            _currentItem = Nothing
        End If

        SetSecurity()

    End Sub
    ''' <summary>
    ''' Family alerts are refreshed only when this change followed a valid exit-date entry. The
    ''' marker is cleared after every item change, so only the next change can use it.
    ''' </summary>
    Private Sub bsPregnancy_CurrentItemChanged(ByVal sender As Object, ByVal e As EventArgs) Handles bsPregnancy.CurrentItemChanged
        If _lastEventControlName = dtmProgramExitDate.Name Then
            _presenter.UpdateFamilyAlerts(Enumerations.FamilyAlertUpdateData.BreadfeedingPeerCounseling)
        End If

        _lastEventControlName = String.Empty
    End Sub
    ''' <summary>
    ''' ItemCheck fires before the check state changes, so e.NewValue holds the pending state; the
    ''' type acted on is taken from SelectedIndex into _postDocList. Unchecking moves the first
    ''' matching documentation row to the deleted list. Checking adds a new row only when no row for
    ''' that type exists, so duplicates are not created.
    ''' </summary>
    Private Sub chklstPostPartum_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles chklstPostPartum.ItemCheck
        Dim selIndex As Integer = chklstPostPartum.SelectedIndex
        If selIndex >= 0 Then
            If e.NewValue = CheckState.Unchecked Then
                Dim selPostBFPCDocType As BFPCController.Interface.BusinessEntities.cBFPCDocType = _postDocList(selIndex)
                For Each item As cBFPCDocumentation In CurrentBFPC.cBFPCDocumentationList
                    If item.BFPCT_ID = selPostBFPCDocType.ID Then
                        CurrentBFPC.cBFPCDocumentationList.Remove(item)
                        CurrentBFPC.cBFPCDocumentationDeletedList.Add(item)
                        _presenter.UpdateFamilyAlerts(Enumerations.FamilyAlertUpdateData.BreadfeedingPeerCounseling)
                        ' Leaving the loop right after Remove keeps the For Each from advancing
                        ' over the list it just changed.
                        GoTo sections_change
                    End If
                Next
            Else
                Dim selPostBFPCDocType As BFPCController.Interface.BusinessEntities.cBFPCDocType = _postDocList(selIndex)
                Dim bExists As Boolean = False
                For Each item As cBFPCDocumentation In CurrentBFPC.cBFPCDocumentationList
                    If item.BFPCT_ID = selPostBFPCDocType.ID Then
                        bExists = True
                    End If
                Next
                If Not bExists Then
                    CurrentBFPC.cBFPCDocumentationList.Add(New cBFPCDocumentation(True, CurrentBFPC.ID, selPostBFPCDocType.ID))
                    _presenter.UpdateFamilyAlerts(Enumerations.FamilyAlertUpdateData.BreadfeedingPeerCounseling)
                End If
            End If
        End If
' Both branches end here, so the contact is revalidated after any change made through a selected
' item.
sections_change:
        If chklstPostPartum.SelectedIndex >= 0 Then
            _participantNavigate = _presenter.Validate(bsPregnancy.Current, CurrentBFPC)

            baseNavigatorUserControl.EnableNavigation = _participantNavigate
        End If
    End Sub

    Private Sub cboPeerCounselor_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboPeerCounselor.SelectedValueChanged
        If cboPeerCounselor.SelectedIndex >= 0 Then
            If chklstPostPartum.CheckedItems.Count <= 0 And chklstPrenatal.CheckedItems.Count <= 0 Then

            End If

        End If

    End Sub

    ''' <summary>
    ''' Same as the postpartum handler, but indexes into _prenatalDocList and uses chklstPrenatal's
    ''' selection.
    ''' </summary>
    Private Sub chklstPrenatal_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles chklstPrenatal.ItemCheck
        Dim selIndex As Integer = chklstPrenatal.SelectedIndex
        If selIndex >= 0 Then
            If e.NewValue = CheckState.Unchecked Then
                Dim selPrenatalBFPCDocType As BFPCController.Interface.BusinessEntities.cBFPCDocType = _prenatalDocList(selIndex)
                For Each item As cBFPCDocumentation In CurrentBFPC.cBFPCDocumentationList
                    If item.BFPCT_ID = selPrenatalBFPCDocType.ID Then
                        CurrentBFPC.cBFPCDocumentationList.Remove(item)
                        CurrentBFPC.cBFPCDocumentationDeletedList.Add(item)
                        _presenter.UpdateFamilyAlerts(Enumerations.FamilyAlertUpdateData.BreadfeedingPeerCounseling)
                        GoTo sections_change
                    End If
                Next
            Else
                Dim selPrenatalBFPCDocType As BFPCController.Interface.BusinessEntities.cBFPCDocType = _prenatalDocList(selIndex)
                Dim bExists As Boolean = False
                For Each item As cBFPCDocumentation In CurrentBFPC.cBFPCDocumentationList
                    If item.BFPCT_ID = selPrenatalBFPCDocType.ID Then
                        bExists = True
                    End If
                Next
                If Not bExists Then
                    CurrentBFPC.cBFPCDocumentationList.Add(New cBFPCDocumentation(True, CurrentBFPC.ID, selPrenatalBFPCDocType.ID))
                    _presenter.UpdateFamilyAlerts(Enumerations.FamilyAlertUpdateData.BreadfeedingPeerCounseling)
                End If

            End If
        End If
sections_change:
        If chklstPrenatal.SelectedIndex >= 0 Then
            _participantNavigate = _presenter.Validate(bsPregnancy.Current, CurrentBFPC)

            baseNavigatorUserControl.EnableNavigation = _participantNavigate
        End If
    End Sub

    ''' <summary>
    ''' Reloads the pickers and check lists for the newly current contact and its pregnancy, then
    ''' recomputes security.
    ''' </summary>
    Private Sub bsBFPCContact_PositionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles bsBFPCContact.PositionChanged

        Bindvalues(CType(bsPregnancy.Current, cPregnancy), CType(bsBFPCContact.Current, cBFPCContact))

        If Not Me.CurrentBFPC Is Nothing Then
            _currentItem = Me.CurrentBFPC
        Else
            _currentItem = Nothing
        End If

        SetSecurity()

    End Sub

    Private Sub btnSummary_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSummary.Click


        ' The presenter's participant is synchronized with the binding's current participant
        ' before the summary is opened.
        _presenter.Participant = bsParticipant.Current
        Dim currPreg As cPregnancy = bsPregnancy.Current
        _presenter.ShowBFPCSummary(currPreg, CurrentBFPC)

    End Sub


    ''' <summary>
    ''' Records that the exit date was the last valid entry, for bsPregnancy_CurrentItemChanged to
    ''' act on.
    ''' </summary>
    Private Sub dtmProgramExitDate_ValidDateEntered(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtmProgramExitDate.ValidDateEntered
        _lastEventControlName = dtmProgramExitDate.Name
    End Sub

    ''' <summary>
    ''' Both documentation labels become required only when validation is on and an item past index
    ''' 0 is selected; index 0 never marks them required.
    ''' </summary>
    Private Sub cboContactType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboContactType.SelectedIndexChanged
        extbase.SetRequired(lblPrenatal, _enableValidate AndAlso Me.cboContactType.SelectedIndex > 0)
        extbase.SetRequired(lblPostpartum, _enableValidate AndAlso Me.cboContactType.SelectedIndex > 0)
    End Sub
#End Region

End Class
