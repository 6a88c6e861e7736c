Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities
Imports TALMEBEX.ClinicServicesDataModule.Interface.Services
Imports TALMEBEX.Infrastructure.Control

Namespace TALMEBEX.ClinicServicesDataModule

    ''' <summary>
    ''' Base of the clinic service panels: a header over the family's participants (bngPrimary over
    ''' bsParticipant) and a record navigator whose buttons call the overridables below. While adding or
    ''' editing, _enableValidate is True; a successful save turns it off again.
    ''' </summary>
    Public MustInherit Class BaseClass_ParticipantHeader_Navigator_Form : Inherits Form

        Protected WithEvents bsParticipant As New WICBindingSource
        ''' <summary>
        ''' The panel's own record navigator. OnAddNewItemClick, OnMoveNextItemClick and
        ''' OnMovePreviousItemClick call its BindingSource, so a derived panel has to assign that
        ''' BindingSource before these buttons are used.
        ''' </summary>
        Protected WithEvents baseNavigatorUserControl As New NavigatorUserControl With {.NavigatorLabelText = "Record Date"}
        Protected ttpLabels As New ToolTip
        ''' <summary>
        ''' Header area, 800 by 99. The labels below sit on it in three rows, at y = 30, 52 and 74.
        ''' </summary>
        Protected pnlHeader As New Panel With {.Location = New Point(0, 0), .Size = New Size(800, 99)}
        ''' <summary>
        ''' Only moves between the family's participants: its add, edit and delete buttons are
        ''' turned off.
        ''' </summary>
        Protected bngPrimary As New NavigatorUserControl With {.Location = New Point(0, 0), .NavigatorLabelText = "Participant",
            .NavigatorAddIsUsed = False, .NavigatorEditIsUsed = False, .NavigatorDeleteIsUsed = False}
        ''' <summary>
        ''' A one-pixel text box placed outside the form's visible area.
        ''' </summary>
        Protected txtFocus As New TextBox With {.Location = New Point(-20, -20), .Size = New Size(1, 1)}
        Protected lblmodifiedDate As New Label With {.AutoSize = True}
        Protected lblModifiedUser As New Label With {.AutoSize = True}
        ''' <summary>
        ''' Each caption label is paired with a "Data" label beside it. ShowParticipant fills the
        ''' Data labels for the current participant.
        ''' </summary>
        Protected lblCategory As Label = HeaderLabel("Category:", 5, 30)
        Protected lblCategoryData As Label = HeaderLabel("", 70, 30)
        Protected lblDOB As Label = HeaderLabel("DOB:", 230, 30)
        Protected lblDOBData As Label = HeaderLabel("", 265, 30)
        Protected lblAgeData As Label = HeaderLabel("", 345, 30)
        Protected lblWICStatus As Label = HeaderLabel("WIC Status:", 450, 30)
        Protected lblWICStatusData As Label = HeaderLabel("", 520, 30)
        Protected lblCertEnd As Label = HeaderLabel("Cert End:", 5, 52)
        Protected lblCertEndData As Label = HeaderLabel("", 70, 52)
        Protected lblLastFB As Label = HeaderLabel("Last FB:", 230, 52)
        Protected lblLastFBData As Label = HeaderLabel("", 290, 52)
        Protected lblEDD As Label = HeaderLabel("EDD:", 450, 52)
        Protected lblEDDData As Label = HeaderLabel("", 485, 52)
        Protected lblWeeksGest As Label = HeaderLabel("Wks Gest:", 580, 52)
        Protected lblWeeksGestData As Label = HeaderLabel("", 645, 52)
        Protected lblGAA As Label = HeaderLabel("GAA:", 5, 74)
        Protected lblGAAData As Label = HeaderLabel("", 70, 74)
        Protected lblBFDescriptionData As Label = HeaderLabel("", 230, 74)
        ''' <summary>
        ''' Indicator labels keep their fixed text. ShowParticipant shows or hides each one from the
        ''' matching flag on the participant.
        ''' </summary>
        Protected lblFMInd As Label = HeaderLabel("FM", 450, 74)
        Protected lblFosterInd As Label = HeaderLabel("FC", 485, 74)
        Protected lblHighRiskInd As Label = HeaderLabel("HR", 520, 74)
        Protected lblSpecialNeedsInd As Label = HeaderLabel("SN", 555, 74)
        Protected lblInterpreterInd As Label = HeaderLabel("IN", 590, 74)
        Protected lblBreastPumpInd As Label = HeaderLabel("BP", 625, 74)
        Protected lblBloodWorkInd As Label = HeaderLabel("BW", 660, 74)
        Protected lblMiscarriageInd As Label = HeaderLabel("MC", 695, 74)

        ''' <summary>
        ''' The derived panel sets these three flags. SetSecurity copies them onto the record
        ''' navigator's Add, Edit and Delete buttons.
        ''' </summary>
        Protected _canAdd As Boolean
        Protected _canEdit As Boolean
        Protected _canDelete As Boolean
        ''' <summary>
        ''' Turned on by the Add and Edit clicks, and turned off in OnFamilyReloaded once the family
        ''' is saved or refreshed.
        ''' </summary>
        Protected _enableValidate As Boolean

        Private _dataModule As IClinicServicesDataModuleService

        ''' <summary>
        ''' The header labels and bngPrimary go inside pnlHeader. The panel itself, the record
        ''' navigator, txtFocus and the two modified labels are added to the form directly.
        ''' </summary>
        Public Sub New()
            pnlHeader.Controls.Add(bngPrimary)
            pnlHeader.Controls.AddRange(New Windows.Forms.Control() {lblCategory, lblCategoryData, lblDOB, lblDOBData, lblAgeData, lblWICStatus, lblWICStatusData,
                lblCertEnd, lblCertEndData, lblLastFB, lblLastFBData, lblEDD, lblEDDData, lblWeeksGest, lblWeeksGestData, lblGAA, lblGAAData, lblBFDescriptionData,
                lblFMInd, lblFosterInd, lblHighRiskInd, lblSpecialNeedsInd, lblInterpreterInd, lblBreastPumpInd, lblBloodWorkInd, lblMiscarriageInd})
            ' Only these two indicators get a tooltip; the other indicators show just their two
            ' letters.
            ttpLabels.SetToolTip(lblBreastPumpInd, "Breast Pump Issued")
            ttpLabels.SetToolTip(lblBloodWorkInd, "Blood Work Needed")
            Controls.AddRange(New Windows.Forms.Control() {pnlHeader, baseNavigatorUserControl, txtFocus, lblmodifiedDate, lblModifiedUser})
        End Sub

        Private Shared Function HeaderLabel(ByVal text As String, ByVal x As Integer, ByVal y As Integer) As Label
            Return New Label With {.Text = text, .Location = New Point(x, y), .AutoSize = True}
        End Function

        ''' <summary>
        ''' Injected by the container. Until it is set, _dataModule is Nothing. BindParticipantData
        ''' and ShowParticipant dereference it, so injection must happen before OnLoad.
        ''' </summary>
        <ServiceDependency()>
        Public WriteOnly Property ClinicDataModule As IClinicServicesDataModuleService
            Set(ByVal value As IClinicServicesDataModuleService)
                _dataModule = value
            End Set
        End Property

        Public Property HeaderText As String
            Get
                Return Text
            End Get
            Set(ByVal value As String)
                Text = value
            End Set
        End Property

        Public ReadOnly Property NavigatorControl As NavigatorUserControl
            Get
                Return baseNavigatorUserControl
            End Get
        End Property

        ''' <summary>
        ''' Nothing when no item is current or when the current item is not a cParticipant.
        ''' </summary>
        Public ReadOnly Property CurrentParticipant As cParticipant
            Get
                Return TryCast(bsParticipant.Current, cParticipant)
            End Get
        End Property

        ''' <summary>The participants are bound before the panel's own load code runs.</summary>
        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            ' Binding first means the participant header and the data module's CurrentParticipant
            ' are in place when the derived panel's Load handlers run.
            BindParticipantData()
            MyBase.OnLoad(e)
        End Sub

        ''' <summary>Binds the header to the family's participants, on the data module's current participant.</summary>
        Protected Sub BindParticipantData()
            ' Read before the rebind. The CurrentChanged handler writes the data module's
            ' CurrentParticipant whenever the binding position moves, which would overwrite the
            ' earlier selection.
            Dim current As cParticipant = _dataModule.CurrentParticipant
            bsParticipant.DataSource = _dataModule.BenefitFamily.CurrentParticipants
            ' IndexOf gives -1 when the saved participant is not in the new list, for example
            ' Nothing or a participant no longer current. Math.Max(0, -1) then selects the first
            ' participant.
            bsParticipant.Position = Math.Max(0, bsParticipant.IndexOf(current))
            ' The property name FullNameFirstNameFirst must match cFamilyMember's property
            ' exactly, because it is looked up by name.
            bngPrimary.DisplayMember = "FullNameFirstNameFirst"
            bngPrimary.BindingSource = bsParticipant
            ' Called directly, because the position may not have changed, and then CurrentChanged
            ' does not fill the header.
            ShowParticipant()
        End Sub

        Private Sub bsParticipant_CurrentChanged(ByVal sender As Object, ByVal e As EventArgs) Handles bsParticipant.CurrentChanged
            ' CurrentChanged can fire before the data module is injected, or while the list is
            ' empty. Both cases are skipped, because ShowParticipant needs both the data module
            ' and a participant.
            If _dataModule IsNot Nothing AndAlso CurrentParticipant IsNot Nothing Then ShowParticipant()
        End Sub

        Private Sub ShowParticipant()
            Dim participant As cParticipant = CurrentParticipant
            ' Writes the header's selection back to the shared data module, so other code reading
            ' CurrentParticipant sees the same participant.
            _dataModule.CurrentParticipant = participant
            ' The pregnancy with the latest EffectiveDt, or Nothing when the participant has none.
            Dim newest As cPregnancy = participant.cPregnancyList.OrderByDescending(Function(p) p.EffectiveDt).FirstOrDefault()
            lblCategoryData.Text = participant.CurrentParticipantType.Category
            lblDOBData.Text = DateText(participant.BirthDtDate)
            lblAgeData.Text = participant.Age
            lblWICStatusData.Text = participant.WICStatus
            lblCertEndData.Text = DateText(participant.CertEndDt)
            lblLastFBData.Text = DateText(participant.LastBenefitDt)
            ' EDD is shown only for a pregnant participant who has a pregnancy record; otherwise
            ' the label is blank.
            lblEDDData.Text = If(participant.IsPregnant AndAlso newest IsNot Nothing, DateText(newest.ExpectedDeliveryDt), String.Empty)
            ' Whole weeks since the last menstrual period, using integer division. An LMP 100 days
            ' ago gives 100 \ 7 = 14. It is blank without an LMP.
            lblWeeksGestData.Text = If(participant.IsPregnant AndAlso newest IsNot Nothing AndAlso newest.LastMenstrualPeriod.HasValue,
                ((Date.Today - newest.LastMenstrualPeriod.Value).Days \ 7).ToString(), String.Empty)
            lblBFDescriptionData.Text = participant.BFDescription
            lblFMInd.Visible = participant.FarmersMarketInd
            lblFosterInd.Visible = participant.FosterChildInd
            lblHighRiskInd.Visible = participant.HighRiskInd
            lblSpecialNeedsInd.Visible = participant.SpecialNeedsInd
            lblInterpreterInd.Visible = participant.InterpreterInd
            lblBreastPumpInd.Visible = participant.BreastPumpInd
            lblBloodWorkInd.Visible = participant.BloodWorkInd
            lblMiscarriageInd.Visible = participant.MiscarriageInd
            ' Hook for the derived panel, called after every header refresh, including the refresh
            ' done by BindParticipantData.
            ParticipantHeaderCurrentChanged()
        End Sub

        Private Shared Function DateText(ByVal value As Date?) As String
            Return If(value.HasValue, value.Value.ToString("MM/dd/yyyy"), String.Empty)
        End Function

        ''' <summary>The family was saved, or the program reloaded it: editing is over, bind to the family as stored.</summary>
        <EventSubscription("FamilySaved", Thread:=ThreadOption.UserInterface)>
        <EventSubscription("RefreshFamily", Thread:=ThreadOption.UserInterface)>
        Public Sub OnFamilyReloaded(ByVal sender As Object, ByVal e As EventArgs)
            ' Editing ends first, so the rebind and the header refresh run with validation off.
            _enableValidate = False
            BindParticipantData()
        End Sub

        Protected MustOverride Sub ParticipantHeaderCurrentChanged()

        Protected MustOverride Sub MakeReadOnly(ByVal value As Boolean)

        ''' <summary>Removes the current record when the user confirms; returns whether it was removed.</summary>
        Protected MustOverride Function DeleteItem() As Boolean

        ''' <summary>Applies _canAdd, _canEdit and _canDelete to the record navigator.</summary>
        Protected Overridable Sub SetSecurity()
            ' Enabled only; whether each button is used at all is a separate navigator setting.
            baseNavigatorUserControl.NavigatorAddIsEnabled = _canAdd
            baseNavigatorUserControl.NavigatorEditIsEnabled = _canEdit
            baseNavigatorUserControl.NavigatorDeleteIsEnabled = _canDelete
        End Sub

        ''' <summary>Adds through the navigator's BindingSource, whose AddingNew handler supplies the record.</summary>
        Protected Overridable Sub OnAddNewItemClick()
            ' Set before AddNew, so the AddingNew handler and any validation it triggers already
            ' run in edit mode.
            _enableValidate = True
            baseNavigatorUserControl.BindingSource.AddNew()
        End Sub

        Protected Overridable Sub OnEditItemClick()
            ' The base version only turns validation on; a derived panel adds its own edit steps.
            _enableValidate = True
        End Sub

        Protected Overridable Sub OnMoveNextItemClick()
            baseNavigatorUserControl.BindingSource.MoveNext()
        End Sub

        Protected Overridable Sub OnMovePreviousItemClick()
            baseNavigatorUserControl.BindingSource.MovePrevious()
        End Sub

        Private Sub Navigator_AddNewItemClick(ByVal sender As Object, ByVal e As EventArgs) Handles baseNavigatorUserControl.AddNewItemClick
            OnAddNewItemClick()
        End Sub

        Private Sub Navigator_EditItemClick(ByVal sender As Object, ByVal e As EventArgs) Handles baseNavigatorUserControl.EditItemClick
            OnEditItemClick()
        End Sub

        Private Sub Navigator_DeleteItemClick(ByVal sender As Object, ByVal e As EventArgs) Handles baseNavigatorUserControl.DeleteItemClick
            ' Security is reapplied only when DeleteItem reports that the record was actually
            ' removed.
            If DeleteItem() Then SetSecurity()
        End Sub

        Private Sub Navigator_MoveNextItemClick(ByVal sender As Object, ByVal e As HandledEventArgs) Handles baseNavigatorUserControl.MoveNextItemClick
            ' Handled is set on the navigator's event args, then the overridable move runs, so
            ' derived panels can replace the move.
            e.Handled = True
            OnMoveNextItemClick()
        End Sub

        Private Sub Navigator_MovePreviousItemClick(ByVal sender As Object, ByVal e As HandledEventArgs) Handles baseNavigatorUserControl.MovePreviousItemClick
            e.Handled = True
            OnMovePreviousItemClick()
        End Sub
    End Class
End Namespace
