' Shows a scrolling popup summary of one participant's breastfeeding peer-counseling record and
' prints it in two forms through two PrintDocument objects. BindData, the view-interface entry
' point, reads the participant, family, address, pregnancy, infants, breast pumps and contacts
' from the presenter and lays them out as labels at computed pixel positions. It also fills fields
' that printing reuses, such as _bfpcname, _bFPCAdd, _infCurrAge and _infCurrWeight. The summary
' printout builds every line once in PreparePages and then draws one 45-line page per PrintPage
' call. The visit form draws directly in Pd_PrintPage and continues across pages through section
' counters and per-list index marks, which its click handler resets before each job. GetTotpages
' estimates the page count shown in the visit form's footer.
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities.PrintSystemHelper
Imports TALMEBEX.Infrastructure.Interface.WICExtensions
Imports Microsoft.Practices.ObjectBuilder
Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.CompositeUI.SmartParts
Imports TALMEBEX.Infrastructure.Interface.UserControls

<SmartPart()> _
Partial Public Class BreastFeedingPeerCounselingSimmary
    Inherits TALMEBEX.Infrastructure.Layout.BaseClass_Simple_Popup
    Implements IBFPCSummaryPopup

    ''' <summary>
    ''' Set through the Presenter property. Every method here reads its data through it, so it must
    ''' be assigned before OnLoad or BindData run.
    ''' </summary>
    Private _presenter As BFPCSummaryPopupPresenter = Nothing
    Dim _pregnancy As ClinicServicesDataModule.Interface.BusinessEntities.cPregnancy
    ''' <summary>
    ''' Scroll bar value at the last pScrollForm call. The next scroll moves controls by the
    ''' difference between this value and the new one.
    ''' </summary>
    Private _oldPos As Integer
    ''' <summary>
    ''' _infCurrAge and _infCurrWeight hold one text entry per matched infant. BindData and
    ''' Pd_PrintPage append to them, and PreparePages clears and refills them. The contact sections
    ''' of both the screen and the summary printout read them. Once ArrayListToString has met one of
    ''' them empty, that list holds a single "NA".
    ''' </summary>
    Private _infCurrAge As New ArrayList
    Private _infCurrWeight As New ArrayList
    ''' <summary>
    ''' Counselor name for the contact currently being laid out or printed, overwritten for each
    ''' contact. It is "NA" when the lookup finds nobody or a blank name.
    ''' </summary>
    Private _BFPC As String
    ''' <summary>
    ''' Page counter for the visit form. It is zeroed on click, shown plus one as the page number,
    ''' and incremented at every page end. PreparePages also increments it.
    ''' </summary>
    Dim _currentIndex As Integer = 0
    ''' <summary>
    ''' Delivery-date text set by BindData: "EDD:" or "ADD:" followed by padding and either a date
    ''' or "NA". Both printouts draw it 4.8 inches right of the left margin on the LA-Clinic line.
    ''' </summary>
    Private _bFPCAdd As String
    ''' <summary>
    ''' _infName, _DOB, _weeksGestation and _birthWeight are parallel lists, so index n in each
    ''' belongs to the same infant. Pd_PrintPage clears and rebuilds them on every page call before
    ''' it draws the infant rows from them.
    ''' </summary>
    Dim _infName As New ArrayList
    Dim _DOB As New ArrayList
    Dim _weeksGestation As New ArrayList
    Dim _birthWeight As New ArrayList
    Private _pnlSize As Size
    ''' <summary>
    ''' Y position of the close panel after BindData, used by OnLoad as the scroll bar's Maximum.
    ''' The Scroll handler copies that Maximum back into it.
    ''' </summary>
    Private _pnlHeight As Integer
    ''' <summary>
    ''' Name of the counselor tied to the presenter's current contact, drawn on the visit form. It
    ''' is empty when there is no current contact.
    ''' </summary>
    Private _bfpcname As String
    ''' <summary>
    ''' False until PreparePages has built the summary pages for the current job. The summary click
    ''' clears it so that each job rebuilds its lines from current data.
    ''' </summary>
    Private _pagesPrepared As Boolean = False
    ''' <summary>
    ''' Holds the summary printout's prepared pages. PrintDocument_PrintPage2 draws
    ''' Pages(_iCurrentPage) from it.
    ''' </summary>
    Private _printJob As New Infrastructure.Interface.BusinessEntities.PrintSystemHelper.PrintJob
    ''' <summary>
    ''' Prepared lines per summary page. For example, 100 lines are split into pages of 45, 45 and
    ''' 10.
    ''' </summary>
    Private _nRowsPerPage As Int16 = 45
    ''' <summary>
    ''' Zero-based index of the next summary page to draw. PreparePages resets it to 0, and each
    ''' PrintPage call advances it after drawing.
    ''' </summary>
    Private _iCurrentPage As Int32 = 0
    Private oStringFormat As StringFormat
    Private oStringFormatComboBox As StringFormat
    Private oButton As Button
    Private oCheckbox As CheckBox
    Private oComboBox As ComboBox
    Private nTotalWidth As Int16
    Private nRowPos As Int16
    ''' <summary>
    ''' Set when a visit-form item does not fit on the page and cleared when it does. Both
    ''' BeginPrint handlers set it to True at the start of a job.
    ''' </summary>
    Private NewPage As Boolean
    ''' <summary>
    ''' Incremented at each visit-form overflow and reset to 1 by the print buttons. GetTotalPages
    ''' also uses it as its running page count.
    ''' </summary>
    Private nPageNo As Int16
    Private Header As String = "Header Test"
    Private sUserName As String = "Pat"
    Private nRowsPerPage As Integer
    Private icontact As Integer = 0
    ''' <summary>
    ''' PreparePages builds its header, infant and equipment blocks only while this is 0. Both
    ''' BeginPrint handlers zero it, and the visit form's infant loop increments it when it runs out
    ''' of room.
    ''' </summary>
    Private _curr As Integer
    Private _currInf As Integer
    ''' <summary>
    ''' Zeroed by the summary print click. PreparePages builds its header only while _currInf is
    ''' also 0, and builds the infant and equipment blocks only while _currBreastpump is 0.
    ''' </summary>
    Private _currBreastpump As Integer
    ''' <summary>
    ''' Index mark for breast pumps in PreparePages. Pumps at a lower index are skipped, and the
    ''' mark moves up to each pump that is added. Both print buttons zero it.
    ''' </summary>
    Private iVal As Int16
    Private tmpinf As Integer
    Private _currinfant As Integer
    ''' <summary>
    ''' Index mark for infants in PreparePages, used the same way as iVal for pumps. Starting from
    ''' 0, every infant is added in list order.
    ''' </summary>
    Private valinf As Integer
    ''' <summary>
    ''' Next sorted contact to add to the summary lines, where -1 means not started.
    ''' PrintDocument_BeginPrint sets it to -1, and PreparePages turns that into 0 and advances it
    ''' past every contact it adds.
    ''' </summary>
    Private contactIndex As Integer = -1
    Private bfpcval As Integer
    Private tmpvalpost As Integer = 0
    Private tmpvalpre As Integer = 0
    ''' <summary>
    ''' tmpvalcontact, preval, postval and lineval are the visit form's resume marks for
    ''' contact-type codes, prenatal topics, postpartum topics and note lines. Each item below its
    ''' mark was drawn on an earlier page. The visit-form click handler zeroes them.
    ''' </summary>
    Private tmpvalcontact As Integer = 0
    Private tmpline As Integer = 0
    Private postval As Integer = 0
    Private preval As Integer = 0

    Private currval As Integer = 0
    Private lineval As Integer = 0
    ''' <summary>
    ''' Section counters for the visit form. _currPre, _currPost, _currline and _contact become
    ''' nonzero when their section runs out of room. _currcontact also changes when a later
    ''' contact-type code is drawn. A nonzero counter makes later pages skip every section and
    ''' heading before it.
    ''' </summary>
    Private _currPre As Integer = 0
    Private _currPost As Integer = 0
    Private _currcontact As Integer = 0
    Private _currline As Integer = 0
    Private _contact As Integer = 0
    ''' <summary>
    ''' Running page total computed by GetTotpages and returned from it.
    ''' </summary>
    Private visittotalpageno As Integer

    ''' <summary>
    ''' With TopLevel False the form can be placed inside another control as a child instead of
    ''' opening as its own window.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        TopLevel = False
    End Sub

    ''' <summary>
    ''' ObjectBuilder's CreateNew attribute has a new presenter built and passed in here. The setter
    ''' also points the presenter back at this view, and that link must exist before OnLoad calls
    ''' OnViewReady.
    ''' </summary>
    <CreateNew()> _
    Public WriteOnly Property Presenter() As BFPCSummaryPopupPresenter
        Set(ByVal value As BFPCSummaryPopupPresenter)
            _presenter = value
            _presenter.View = Me
        End Set
    End Property
    ''' <summary>
    ''' OnViewReady runs before the base OnLoad. _pnlHeight is assigned only in BindData and the
    ''' scroll handler. The scroll range set below is the close-area position only if BindData
    ''' has already run by this point; otherwise it is 0.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)

        _presenter.OnViewReady()
        MyBase.OnLoad(e)
        Me.HScroll = True
        barBaseStatus.Hide()
        ' The height is fixed at 1800 pixels. Content beyond the visible area is reached by
        ' pScrollForm, which moves controls up as VScrollBar1 advances.
        Me.Height = 1800
        VScrollBar1.Maximum = _pnlHeight

    End Sub
    ''' <summary>
    ''' Fills the participant header, then builds the infant, equipment and contact sections as
    ''' labels added to pnlContact at computed positions. YValue and YContactCT are the first
    ''' and second row of the block being laid out, and both move down after each block. It also
    ''' records _bfpcname and _bFPCAdd for the printouts, and _pnlHeight for the scroll range.
    ''' </summary>
    Public Sub BindData() Implements IBFPCSummaryPopup.BindData
        ' Each infant detail starts as "NA". The no-infant branch draws these defaults unchanged.
        Dim infantWeeksGestation As String = "NA"
        Dim infantDOB As String = "NA"
        Dim infantName As String = "NA"
        Dim infantBirthWeight As String = "NA"

        Dim XValue As Integer = 0
        Dim XFullNameValue As Integer
        Dim YValue As Integer = 0

        ' Layout grid: captions at X 0 and values at X 100. The first block's two rows are at Y
        ' 115 and 135, and each later block moves both rows down.
        XFullNameValue = XValue + 100
        YValue = 115

        Dim YContactCT As Integer = YValue + 20

        ' The displayed date comes from the UTC clock, formatted as month/day/year.
        lblCurrentDataData.Text = Format(System.DateTime.UtcNow, "MM/dd/yyyy")

        ' A fixed 250-pixel name label with ellipsis, so a long name ends in "..." instead of
        ' growing into the next column.
        lblNameDataval.Size = New System.Drawing.Size(250, 13)
        lblNameDataval.AutoEllipsis = True

        lblNameDataval.Text = Getname()
        lblAgeData.Text = _presenter.Participant.Age
        lblCategoryData.Text = GetPartCatg()

        lblLAClinicData.Text = _presenter.CurrentFFLAID.ToString() & "-" & _presenter.CurrentFFClinicID
        lblFamilyIDData.Text = _presenter.CurrentBenefitFamily.FFFamilyID

        ' Counselors for the current local agency. This list is only used to find the name that
        ' belongs to the presenter's current contact.
        Dim bfpcReadonlyList As ClientList(Of TALMEBEX.BFPCController.Interface.BusinessEntities.cBFPCReadOnly) = _presenter.GetBFPC(_presenter.CurrentLAID)

        If Not _presenter.CurrentBFPCContact Is Nothing Then

            ' The first counselor whose ID equals the contact's BFPC_ID supplies the name, and
            ' Exit For stops the search there. If none matches, _bfpcname keeps whatever value it
            ' already had.
            For Each bfpc As BFPCController.Interface.BusinessEntities.cBFPCReadOnly In bfpcReadonlyList
                If bfpc.ID = _presenter.CurrentBFPCContact.BFPC_ID Then
                    If bfpc.FirstLastName.ToString() <> String.Empty Then
                        _bfpcname = bfpc.FirstLastName
                    Else
                        _bfpcname = String.Empty
                    End If
                    Exit For
                End If
            Next
        Else
            _bfpcname = String.Empty
        End If

        ' Pregnant participants show an expected delivery date (EDD), and others an actual
        ' delivery date (ADD). In the pregnant case _bFPCAdd is overwritten below with the padded
        ' caption followed by the value shown on screen, which is either a date or "NA".
        If _presenter.Participant.IsPregnant Then
            lblDeliveryDate.Text = "EDD: "
            _bFPCAdd = "EDD: "

            If Not _presenter.CurrentPregnancy Is Nothing Then
                If _presenter.CurrentPregnancy.ExpectedDeliveryDt.HasValue Then
                    lblDeliveryDateData.Text = _presenter.CurrentPregnancy.ExpectedDeliveryDt.Value.ToString("MM/dd/yyyy")
                Else
                    lblDeliveryDateData.Text = "NA"
                End If
            Else
                lblDeliveryDateData.Text = "NA"
            End If
            _bFPCAdd = "EDD:         " + lblDeliveryDateData.Text
        Else
            lblDeliveryDate.Text = "ADD: "
            ' When the participant is not pregnant and there is no current pregnancy, the date
            ' label keeps its designer text and _bFPCAdd keeps its earlier value.
            If Not _presenter.CurrentPregnancy Is Nothing Then
                If _presenter.CurrentPregnancy.ActualDeliveryDt.HasValue Then
                    lblDeliveryDateData.Text = _presenter.CurrentPregnancy.ActualDeliveryDt.Value.ToString("MM/dd/yyyy")
                Else
                    lblDeliveryDateData.Text = "NA"
                End If
                _bFPCAdd = "ADD:         " + lblDeliveryDateData.Text
            End If


        End If

        ' GetPhone returns "Do Not Call" when the family does not allow calls. On screen that case
        ' blanks both the caption and the value, while an empty number blanks only the caption.
        lblPhoneData.Text = GetPhone()

        If (lblPhoneData.Text.ToString().IsEqual(String.Empty)) Then
            lblPhone.Text = String.Empty
        ElseIf (lblPhoneData.Text.ToString().IsEqual("Do Not Call")) Then
            lblPhone.Text = String.Empty
            lblPhoneData.Text = String.Empty
        End If

        If Not _presenter.CurrentAddress Is Nothing Then
            lblAddressData.Text = GetAddr()
        Else
            lblAddressData.Text = "NA"
        End If

        ' The infant, equipment and contact sections are built only when there is a current
        ' pregnancy. Without one, YContactCT is still 135 when the close controls are placed.
        If Not _presenter.CurrentPregnancy Is Nothing Then
            If _presenter.CurrentPregnancy.cInfantBornList.Count > 0 Then
                ' One two-row block per born infant. For example, the first infant's rows are at Y
                ' 115 and 135, after which YValue becomes 160 and YContactCT 185 for the second
                ' infant.
                For Each inf As ClinicServicesDataModule.Interface.BusinessEntities.cInfantBorn In _presenter.CurrentPregnancy.cInfantBornList
                    Dim FullNameLabel As New Label
                    Dim FullNameData As New Label
                    Dim WksGestationLabel As New Label
                    Dim WksGestationData As New Label
                    Dim DOBLabel As New Label
                    Dim DOBData As New Label
                    Dim BirthWtLabel As New Label
                    Dim BirthWtData As New Label
                    Dim infrName As String = inf.InfantFullName.Trim
                    Dim currPregid As Guid = inf.Preg_ID

                    ' Each detail starts as "NA" for every infant, so an unmatched infant shows
                    ' "NA" throughout.
                    infantWeeksGestation = "NA"
                    infantDOB = "NA"
                    infantBirthWeight = "NA"
                    infantName = "NA"
                    ' These lists are cleared at the start of each infant. Pd_PrintPage clears and
                    ' refills them before drawing, so the visit form does not depend on what is
                    ' left in them here.
                    _infName.Clear()
                    _DOB.Clear()
                    _birthWeight.Clear()
                    _weeksGestation.Clear()
                    ' An infant is linked to a family participant by exact equality of trimmed
                    ' full names, first name first, and the first match wins. An infant with no
                    ' match keeps "NA" for every detail and adds nothing to the age and weight
                    ' lists.
                    For Each participant As ClinicServicesDataModule.Interface.BusinessEntities.cParticipant In _presenter.CurrentBenefitFamily.CurrentParticipants
                        Dim fullname As String = participant.FullNameFirstNameFirst.Trim
                        If infrName = fullname Then
                            infantName = fullname
                            If participant.BirthDtDate.HasValue Then
                                infantDOB = participant.BirthDtDate.Value.ToString("MM/dd/yyyy")
                            Else
                                infantDOB = "NA"
                            End If


                            If participant.AgeForInfant.ToString() <> String.Empty Then
                                _infCurrAge.Add(participant.AgeForInfant.ToString())
                            Else
                                _infCurrAge.Add("NA")
                            End If
                            ' Infants aged 36 months or younger pass True as the third argument of
                            ' convertDecimaltoFractionWithLabel for the current weight. Birth
                            ' weight always passes True.
                            Dim ageLimeted As Boolean
                            If participant.AgeInMonths <= 36 Then
                                ageLimeted = True
                            Else
                                ageLimeted = False
                            End If
                            ' A weight entry is added only when CurrentAnthro exists.
                            ' _infCurrWeight can therefore hold fewer entries than _infCurrAge,
                            ' and its positions need not line up with the infants.
                            If Not participant.CurrentAnthro Is Nothing Then
                                If participant.CurrentAnthro.WeightLBS.HasValue Then
                                    Dim convertedWeight As String = participant.CurrentAnthro.convertDecimaltoFractionWithLabel(True, participant.CurrentAnthro.WeightLBS.Value, ageLimeted)
                                    _infCurrWeight.Add(convertedWeight.ToString())
                                Else
                                    _infCurrWeight.Add("NA")
                                End If
                            End If

                            If Not participant.CurrentBirthAnthro Is Nothing Then
                                If participant.CurrentBirthAnthro.DiagnosedWeeksGestationNr.HasValue Then
                                    infantWeeksGestation = participant.CurrentBirthAnthro.DiagnosedWeeksGestationString
                                Else
                                    infantWeeksGestation = participant.CurrentBirthAnthro.WeeksGestationString
                                End If

                                If participant.CurrentBirthAnthro.WeightLBS.HasValue Then
                                    ' Birth weight is formatted with the converter on
                                    ' CurrentAnthro, but the value comes from CurrentBirthAnthro.
                                    infantBirthWeight = participant.CurrentAnthro.convertDecimaltoFractionWithLabel(True, participant.CurrentBirthAnthro.WeightLBS.Value, True)
                                Else
                                    infantBirthWeight = "NA"
                                End If


                            End If

                            Exit For
                        End If
                    Next

                    _infName.Add(infantName)
                    _DOB.Add(infantDOB)
                    _weeksGestation.Add(infantWeeksGestation)
                    _birthWeight.Add(infantBirthWeight)


                    FullNameLabel.Text = "Infant's Name:"
                    FullNameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
                    ' Row one places the right-aligned caption at X 0, 100 wide, and the name at X
                    ' 100, 230 wide with ellipsis.
                    FullNameLabel.Location = New System.Drawing.Point(XValue, YValue)
                    FullNameLabel.Size = New Drawing.Size(100, 20)
                    pnlContact.Controls.Add(FullNameLabel)

                    FullNameData.Text = infantName
                    FullNameData.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
                    FullNameData.AutoEllipsis = True
                    FullNameData.Location = New System.Drawing.Point(XFullNameValue, YValue)
                    FullNameData.Size = New Drawing.Size(230, 20)
                    pnlContact.Controls.Add(FullNameData)

                    WksGestationLabel.Text = "Weeks Gestation:"
                    WksGestationLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
                    WksGestationLabel.Location = New System.Drawing.Point(XValue, YContactCT)
                    WksGestationLabel.Size = New Drawing.Size(100, 20)
                    pnlContact.Controls.Add(WksGestationLabel)

                    WksGestationData.Text = infantWeeksGestation
                    WksGestationData.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
                    WksGestationData.Location = New System.Drawing.Point(XFullNameValue, YContactCT)
                    WksGestationData.Size = New Drawing.Size(70, 20)
                    pnlContact.Controls.Add(WksGestationData)

                    ' The DOB and Birth Weight captions sit at X 330. Their values sit at 100 +
                    ' (330 - 30) = 400.
                    Dim dob As Integer = 330

                    DOBLabel.Text = "DOB:"
                    DOBLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
                    DOBLabel.Location = New System.Drawing.Point((XValue + dob), YValue)
                    DOBLabel.Size = New Drawing.Size(70, 20)
                    pnlContact.Controls.Add(DOBLabel)

                    DOBData.Text = infantDOB
                    DOBData.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
                    DOBData.Location = New System.Drawing.Point(XFullNameValue + ((XValue + dob) - 30), YValue)
                    DOBData.Size = New Drawing.Size(70, 20)
                    pnlContact.Controls.Add(DOBData)

                    BirthWtLabel.Text = "Birth Weight:"
                    BirthWtLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
                    BirthWtLabel.Location = New System.Drawing.Point((XValue + dob), YContactCT)
                    BirthWtLabel.Size = New Drawing.Size(70, 20)
                    pnlContact.Controls.Add(BirthWtLabel)

                    BirthWtData.Text = infantBirthWeight
                    BirthWtData.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
                    BirthWtData.Location = New System.Drawing.Point(XFullNameValue + ((XValue + dob) - 30), YContactCT)
                    BirthWtData.Size = New Drawing.Size(100, 20)
                    pnlContact.Controls.Add(BirthWtData)

                    ' Each infant block takes 50 pixels because both rows move down by 25 twice.
                    YValue = YContactCT + 25
                    YContactCT = YValue + 25
                Next
            Else
                ' With no born infants, one placeholder block is drawn with the "NA" defaults. Its
                ' right column uses 316, so its values land at 100 + 316 = 416.
                Dim FullNameLabel As New Label
                Dim FullNameData As New Label
                Dim WksGestationLabel As New Label
                Dim WksGestationData As New Label
                Dim DOBLabel As New Label
                Dim DOBData As New Label
                Dim BirthWtLabel As New Label
                Dim BirthWtData As New Label

                FullNameLabel.Text = "Infant's Name:"
                FullNameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
                FullNameLabel.Location = New System.Drawing.Point(XValue, YValue)
                FullNameLabel.Size = New Drawing.Size(100, 20)
                pnlContact.Controls.Add(FullNameLabel)

                FullNameData.Text = infantName
                FullNameData.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
                FullNameData.Location = New System.Drawing.Point(XFullNameValue, YValue)
                FullNameData.Size = New Drawing.Size(100, 20)
                pnlContact.Controls.Add(FullNameData)

                WksGestationLabel.Text = "Weeks Gestation:"
                WksGestationLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
                WksGestationLabel.Location = New System.Drawing.Point(XValue, YContactCT)
                WksGestationLabel.Size = New Drawing.Size(100, 20)
                pnlContact.Controls.Add(WksGestationLabel)

                WksGestationData.Text = infantWeeksGestation
                WksGestationData.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
                WksGestationData.Location = New System.Drawing.Point(XFullNameValue, YContactCT)
                WksGestationData.Size = New Drawing.Size(70, 20)
                pnlContact.Controls.Add(WksGestationData)

                Dim dob As Integer = 316

                DOBLabel.Text = "DOB:"
                DOBLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
                DOBLabel.Location = New System.Drawing.Point((XValue + dob), YValue)
                DOBLabel.Size = New Drawing.Size(70, 20)
                pnlContact.Controls.Add(DOBLabel)

                DOBData.Text = infantDOB
                DOBData.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
                DOBData.Location = New System.Drawing.Point(XFullNameValue + (XValue + dob), YValue)
                DOBData.Size = New Drawing.Size(70, 20)
                pnlContact.Controls.Add(DOBData)

                BirthWtLabel.Text = "Birth Weight:"
                BirthWtLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
                BirthWtLabel.Location = New System.Drawing.Point((XValue + dob), YContactCT)
                BirthWtLabel.Size = New Drawing.Size(70, 20)
                pnlContact.Controls.Add(BirthWtLabel)

                BirthWtData.Text = infantBirthWeight
                BirthWtData.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
                BirthWtData.Location = New System.Drawing.Point(XFullNameValue + (XValue + dob), YContactCT)
                BirthWtData.Size = New Drawing.Size(100, 20)
                pnlContact.Controls.Add(BirthWtData)

                YValue = YContactCT + 25
                YContactCT = YValue + 25


            End If

            ' A 1-pixel bordered label 537 wide serves as the divider under the infant blocks,
            ' placed at the already advanced YValue. Both rows then move 5 below YContactCT. For
            ' example, after one infant the line is at 160 and the next rows are at 190 and 195.
            Dim classLine As New Label()
            classLine.BorderStyle = BorderStyle.FixedSingle
            classLine.Size = New Drawing.Size(537, 1)
            classLine.Location = New System.Drawing.Point(0, YValue)
            pnlContact.Controls.Add(classLine)


            YValue = YContactCT + 5
            YContactCT = YValue + 5

            Dim arrBF As New ArrayList

            ' Each pump becomes one text entry from GetBFEquipment, and all entries are joined
            ' with ", " into one wrapped label beside the "BF Equipment:" caption.
            If _presenter.CurrentPregnancy.cBreastPumpList.Count > 0 Then
                Dim BFEquip As New Label
                BFEquip.Text = "BF Equipment:"
                BFEquip.TextAlign = System.Drawing.ContentAlignment.MiddleRight
                BFEquip.Size = New Drawing.Size(100, 20)
                BFEquip.Location = New System.Drawing.Point((XValue), (YValue - 5))
                pnlContact.Controls.Add(BFEquip)

                For Each breastpump As ClinicServicesDataModule.Interface.BusinessEntities.cBreastPump In _presenter.CurrentPregnancy.cBreastPumpList
                    Dim ReadonlySerializedInvItem As OperationController.Interface.BusinessEntities.cSerializedInventoryItemReadOnly
                    Dim NonSerList As New ClientList(Of OperationController.Interface.BusinessEntities.cNonSerializedInventoryTypeReadonly)
                    Dim SerItem_ID As Guid = Nothing
                    ' Finds the serialized item issued for this pump through the participant's
                    ' inventory history. If several entries match, the last one wins because the
                    ' loop does not stop. If none match, SerItem_ID keeps its default value.
                    For Each invHistory As ClinicServicesDataModule.Interface.BusinessEntities.cSerializedInventoryItemHistory In _presenter.Participant.cSerializedInventoryItemHistoryList
                        If breastpump.SIIHIssued_ID IsNot Nothing Then
                            If breastpump.SIIHIssued_ID.Value = invHistory.ID Then
                                SerItem_ID = invHistory.SII_ID
                            End If
                        End If
                    Next

                    ReadonlySerializedInvItem = _presenter.CurrentSerializedInventory(SerItem_ID)

                    ' Each supply is resolved to its inventory type, and supplies that resolve to
                    ' Nothing are left out.
                    For Each BFsupply As ClinicServicesDataModule.Interface.BusinessEntities.cBFSupply In breastpump.cBFSupplyList

                        Dim NonSerializedInvType As OperationController.Interface.BusinessEntities.cNonSerializedInventoryTypeReadonly = _presenter.CurrentNonSerializedInventoryType(BFsupply.NSIT_ID)
                        If NonSerializedInvType IsNot Nothing Then
                            NonSerList.Add(NonSerializedInvType)
                        End If
                    Next
                    arrBF.Add(GetBFEquipment(breastpump, ReadonlySerializedInvItem, NonSerList))
                Next
                If arrBF.Count > 0 Then
                    Dim BFList As New Label
                    AddHandler BFList.Resize, AddressOf ResizeValue
                    BFList.AutoSize = True
                    BFList.Text = ArrayListToString(arrBF, ", ")
                    BFList.TextAlign = System.Drawing.ContentAlignment.MiddleLeft

                    ' The label's height comes from the text's single-line width in Tahoma 8
                    ' divided by the fixed 400-pixel width, with 18 pixels per started line. For
                    ' example, 950 pixels of text gives 2.375, which rounds up to 3 lines or 54
                    ' pixels. A zero ratio falls back to 18.
                    Dim g As Drawing.Graphics, myFont As New System.Drawing.Font("Tahoma", 8, FontStyle.Regular), c As New Drawing.SizeF(0, 0)
                    g = BFList.CreateGraphics()
                    c = g.MeasureString(BFList.Text, myFont)
                    g.Dispose()
                    myFont.Dispose()

                    ' AutoSize is switched off so that the assigned width and height are kept.
                    BFList.AutoSize = False
                    BFList.Width = 400
                    Dim iCount As Decimal
                    iCount = c.Width / BFList.Width
                    If (iCount > 0) Then
                        BFList.Height = CInt(Math.Ceiling(iCount) * 18)
                    Else
                        BFList.Height = 18
                    End If
                    ' The list sits at X 120 on the caption's row. Only YContactCT advances, by
                    ' the list's computed height, while YValue stays where it was.
                    BFList.Location = New Point(XFullNameValue + 20, YValue - 5)
                    pnlContact.Controls.Add(BFList)
                    YContactCT = YContactCT + BFList.Height
                End If
            Else
                Dim BFEquip As New Label
                Dim Equiplist As New Label

                BFEquip.Text = "BF Equipment:"
                BFEquip.TextAlign = System.Drawing.ContentAlignment.MiddleRight
                BFEquip.Size = New Drawing.Size(100, 20)
                BFEquip.Location = New System.Drawing.Point((XValue), (YValue - 5))
                pnlContact.Controls.Add(BFEquip)

                ' With no pumps, "NA" is drawn at X 105 and both rows advance in 15-pixel steps.
                ' For example, rows at 190 and 195 become 210 and 225.
                Dim fEquipValue As Integer = 105
                Equiplist.Text = "NA"
                Equiplist.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
                Equiplist.Size = New Drawing.Size(100, 20)

                Equiplist.Location = New System.Drawing.Point((XValue) + fEquipValue, YValue - 5)
                pnlContact.Controls.Add(Equiplist)
                YValue = YContactCT + 15
                YContactCT = YValue + 15

            End If


            ' Contacts are laid out newest first, from a separate list filled with the pregnancy's
            ' contacts and ordered by ContactDt in the descending direction passed to SortList.
            If _presenter.CurrentPregnancy.cBFPCContactList.Count > 0 Then

                Dim sortedcontactList As New ClientList(Of ClinicServicesDataModule.Interface.BusinessEntities.cBFPCContact)
                sortedcontactList.AddRange(_presenter.CurrentPregnancy.cBFPCContactList)
                sortedcontactList.SortList("ContactDt", System.ComponentModel.ListSortDirection.Descending)
                ' Counseling document types. They turn each documentation row's BFPCT_ID into a
                ' topic name.
                Dim bfpcDocTypes As ClientList(Of BFPCController.Interface.BusinessEntities.cBFPCDocType) = _presenter.SACSDataset

                For Each contact As ClinicServicesDataModule.Interface.BusinessEntities.cBFPCContact In sortedcontactList

                    ' BFTopics and each document's NameOfDoc are written back onto the contact
                    ' objects, so PreparePages works with the same rebuilt values. Clearing first
                    ' stops repeated calls from duplicating topics. A contact whose documents
                    ' match no type ends with an empty list, which ArrayListToString then fills
                    ' with "NA".
                    contact.BFTopics.Clear()

                    If contact.cBFPCDocumentationList.Count > 0 Then

                        For Each doc As ClinicServicesDataModule.Interface.BusinessEntities.cBFPCDocumentation In contact.cBFPCDocumentationList
                            For Each docType As TALMEBEX.BFPCController.Interface.BusinessEntities.cBFPCDocType In bfpcDocTypes
                                If (docType.ID = doc.BFPCT_ID) Then
                                    doc.NameOfDoc = docType.NameWithYield
                                    contact.BFTopics.Add(docType.NameWithYield.ToString)
                                End If
                            Next
                        Next
                    Else
                        contact.BFTopics.Add("NA")
                    End If


                    Dim bfpcreadonly As BFPCController.Interface.BusinessEntities.cBFPCReadOnly
                    ' Counselor name for each contact. A missing counselor or a blank name shows
                    ' "NA".
                    bfpcreadonly = _presenter.GetBFPCById(contact.BFPC_ID)
                    If Not bfpcreadonly Is Nothing Then
                        If Not String.IsNullOrEmpty(bfpcreadonly.FirstLastName) Then

                            _BFPC = bfpcreadonly.FirstLastName
                        Else
                            _BFPC = "NA"
                        End If
                    Else
                        _BFPC = "NA"
                    End If


                    Dim ContactDateLable As New Label
                    Dim ContactDateData As New Label
                    Dim ContactTypeLable As New Label
                    Dim ContactTypeData As New Label
                    Dim InfCurrAgeLabel As New Label
                    Dim InfCurrAgeData As New Label
                    Dim InfCurrWeightLabel As New Label
                    Dim InfCurrWeightData As New Label
                    Dim CntTopicsLable As New Label
                    Dim CntTopicsData As New Label
                    Dim NotesLabel As New Label
                    Dim NotesData As New Label
                    Dim BFPCLabel As New Label
                    Dim BFPCName As New Label
                    Dim classLine1 As New Label()

                    ' Each contact starts with a divider at YContactCT, after which YValue =
                    ' YContactCT + 5 and YContactCT = YValue + 5. For example, a divider at 300
                    ' gives a first row at 310.
                    classLine1.BorderStyle = BorderStyle.FixedSingle
                    classLine1.Size = New Drawing.Size(537, 1)
                    classLine1.Location = New System.Drawing.Point(0, YContactCT)
                    pnlContact.Controls.Add(classLine1)


                    YValue = YContactCT + 5
                    YContactCT = YValue + 5

                    ' Contact blocks use their own columns: captions at X 0, 120 wide, and values
                    ' at X 120. The date caption starts at X 20 and is resized to 100 wide, so it
                    ' also ends at 120.
                    XValue = 0
                    XFullNameValue = 0

                    ContactDateLable.Text = "Contact Date:"
                    ContactDateLable.TextAlign = System.Drawing.ContentAlignment.MiddleRight
                    ContactDateLable.Size = New Drawing.Size(120, 20)
                    ContactDateLable.Location = New System.Drawing.Point(XValue + 20, YContactCT)
                    pnlContact.Controls.Add(ContactDateLable)

                    ContactDateData.Text = contact.ContactDt.ToString("MM/dd/yyyy")
                    ContactDateData.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
                    ContactDateLable.Size = New Drawing.Size(100, 20)
                    ContactDateData.Location = New System.Drawing.Point(XFullNameValue + 120, YContactCT)
                    pnlContact.Controls.Add(ContactDateData)


                    ' The BF PC caption is at X 310 and the name at X 350, both at YValue + 12,
                    ' which is 7 pixels below the date row.
                    Dim BFPCvalue As Integer = 310
                    BFPCLabel.Text = "BF PC:"
                    BFPCLabel.Size = New Drawing.Size(40, 20)
                    BFPCLabel.Location = New System.Drawing.Point(BFPCvalue, YValue + 12)
                    pnlContact.Controls.Add(BFPCLabel)

                    BFPCName.Text = _BFPC
                    BFPCName.Size = New Drawing.Size(200, 20)
                    BFPCName.Location = New System.Drawing.Point(BFPCvalue + 40, YValue + 12)
                    pnlContact.Controls.Add(BFPCName)

                    ' Each fixed row below advances YContactCT by 25, while the list rows advance
                    ' by their computed heights.
                    YContactCT = YContactCT + 25

                    ContactTypeLable.Text = "Contact Type:"
                    ContactTypeLable.TextAlign = System.Drawing.ContentAlignment.MiddleRight
                    ContactTypeLable.Size = New Drawing.Size(120, 20)
                    ContactTypeLable.Location = New System.Drawing.Point(XValue, YContactCT)
                    pnlContact.Controls.Add(ContactTypeLable)

                    ' GetContacttypeCd translates the stored code into display text. An unknown
                    ' code shows "NA".
                    ContactTypeData.Text = GetContacttypeCd(contact.ContactTypeCd)
                    ContactTypeData.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
                    ContactTypeData.Size = New Drawing.Size(100, 20)

                    ContactTypeData.Location = New System.Drawing.Point(XFullNameValue + 120, YContactCT)
                    pnlContact.Controls.Add(ContactTypeData)
                    YContactCT = YContactCT + 25
                    InfCurrAgeLabel.Text = "Infant Current Age:"
                    InfCurrAgeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
                    InfCurrAgeLabel.Size = New Drawing.Size(120, 20)
                    InfCurrAgeLabel.Location = New System.Drawing.Point(XValue, YContactCT)
                    pnlContact.Controls.Add(InfCurrAgeLabel)

                    AddHandler InfCurrAgeData.Resize, AddressOf ResizeValue
                    InfCurrAgeData.AutoSize = True
                    InfCurrAgeData.Text = ArrayListToString(_infCurrAge, ",")
                    InfCurrAgeData.TextAlign = System.Drawing.ContentAlignment.MiddleLeft

                    ' Uses the same width-based height estimate as the equipment list, but
                    ' computed against 440 pixels; the label is later shown 400 wide with that
                    ' height. For example, 900 pixels of text / 440 = 2.05, which gives 3 lines or
                    ' 54 pixels.
                    Dim g As Drawing.Graphics, myFont As New System.Drawing.Font("Tahoma", 8, FontStyle.Regular), c As New Drawing.SizeF(0, 0)

                    g = InfCurrAgeData.CreateGraphics()
                    c = g.MeasureString(InfCurrAgeData.Text, myFont)
                    g.Dispose()
                    myFont.Dispose()
                    InfCurrAgeData.AutoSize = False

                    InfCurrAgeData.Width = 440

                    Dim iCount As Decimal
                    iCount = c.Width / InfCurrAgeData.Width
                    If (iCount > 0) Then
                        InfCurrAgeData.Height = CInt(Math.Ceiling(iCount) * 18)

                    Else
                        InfCurrAgeData.Height = 18
                    End If
                    InfCurrAgeData.Text = ArrayListToString(_infCurrAge, ",")


                    InfCurrAgeData.Size = New Drawing.Size(400, InfCurrAgeData.Height)
                    InfCurrAgeData.Location = New Point(XFullNameValue + 120, YContactCT)
                    pnlContact.Controls.Add(InfCurrAgeData)

                    YContactCT = YContactCT + InfCurrAgeData.Height

                    InfCurrWeightLabel.Text = "Infant Current Weight:"
                    InfCurrWeightLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
                    InfCurrWeightLabel.Size = New Drawing.Size(120, 20)
                    InfCurrWeightLabel.Location = New System.Drawing.Point(XValue, YContactCT)
                    pnlContact.Controls.Add(InfCurrWeightLabel)


                    AddHandler InfCurrWeightData.Resize, AddressOf ResizeValue
                    InfCurrWeightData.AutoSize = True
                    InfCurrWeightData.Text = ArrayListToString(_infCurrWeight, ",")
                    InfCurrWeightData.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
                    Dim g1 As Drawing.Graphics, myFont1 As New System.Drawing.Font("Tahoma", 8, FontStyle.Regular), c1 As New Drawing.SizeF(0, 0)

                    g1 = InfCurrWeightData.CreateGraphics()
                    c1 = g1.MeasureString(InfCurrWeightData.Text, myFont1)
                    g1.Dispose()
                    myFont1.Dispose()
                    InfCurrWeightData.AutoSize = False

                    InfCurrWeightData.Width = 440

                    Dim iCount1 As Decimal
                    iCount1 = c1.Width / InfCurrWeightData.Width
                    If (iCount1 > 0) Then

                        InfCurrWeightData.Height = CInt(Math.Ceiling(iCount1) * 18)

                    Else
                        InfCurrWeightData.Height = 18
                    End If
                    ' The final size keeps the computed height but narrows the label to 400
                    ' pixels, so wrapping can need more lines than were counted.
                    InfCurrWeightData.Size = New Drawing.Size(400, InfCurrWeightData.Height)
                    InfCurrWeightData.Location = New Point(XFullNameValue + 120, YContactCT)
                    pnlContact.Controls.Add(InfCurrWeightData)

                    YContactCT = YContactCT + InfCurrWeightData.Height


                    CntTopicsLable.Text = "Content Topics:"
                    CntTopicsLable.TextAlign = System.Drawing.ContentAlignment.MiddleRight
                    CntTopicsLable.Size = New Drawing.Size(120, 20)
                    CntTopicsLable.Location = New System.Drawing.Point(XValue, YContactCT)

                    pnlContact.Controls.Add(CntTopicsLable)

                    AddHandler CntTopicsData.Resize, AddressOf ResizeValue
                    CntTopicsData.AutoSize = True
                    ' Topics are joined with ", " and sized against a 400-pixel width at 18 pixels
                    ' per started line.
                    CntTopicsData.Text = ArrayListToString(contact.BFTopics, ", ")
                    CntTopicsData.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
                    Dim g2 As Drawing.Graphics, myFont2 As New System.Drawing.Font("Tahoma", 8, FontStyle.Regular), c2 As New Drawing.SizeF(0, 0)

                    g2 = CntTopicsData.CreateGraphics()
                    c2 = g2.MeasureString(CntTopicsData.Text, myFont2)
                    g2.Dispose()
                    myFont2.Dispose()
                    CntTopicsData.AutoSize = False

                    CntTopicsData.Width = 400

                    Dim iCount2 As Decimal
                    iCount2 = c2.Width / CntTopicsData.Width
                    If (iCount2 > 0) Then

                        CntTopicsData.Height = CInt(Math.Ceiling(iCount2) * 18)

                    Else
                        CntTopicsData.Height = 18
                    End If
                    CntTopicsData.Location = New Point(XFullNameValue + 120, YContactCT)
                    pnlContact.Controls.Add(CntTopicsData)

                    YContactCT = YContactCT + CntTopicsData.Height

                    NotesLabel.Text = "Notes:"
                    NotesLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
                    NotesLabel.Size = New Drawing.Size(120, 20)
                    NotesLabel.Location = New System.Drawing.Point(XValue, YContactCT)

                    pnlContact.Controls.Add(NotesLabel)
                    AddHandler NotesData.Resize, AddressOf ResizeValue

                    NotesData.AutoSize = True

                    ' Line breaks in the notes become spaces so that the single-line measurement
                    ' below covers the whole text.
                    NotesData.Text = contact.NotesNull.Replace(vbNewLine, " ")

                    NotesData.TextAlign = System.Drawing.ContentAlignment.TopLeft
                    Dim g3 As Drawing.Graphics, myFont3 As New System.Drawing.Font("Tahoma", 8, FontStyle.Regular), c3 As New Drawing.SizeF(0, 0)

                    g3 = NotesData.CreateGraphics()
                    c3 = g3.MeasureString(contact.NotesNull.Replace(vbNewLine, " "), myFont3)
                    g3.Dispose()
                    myFont3.Dispose()
                    NotesData.AutoSize = False

                    NotesData.Width = 400

                    Dim iCount3 As Decimal
                    iCount3 = c3.Width / NotesData.Width
                    If (iCount3 > 0) Then

                        ' Notes use 20 pixels per started line. For example, 1,000 pixels of text
                        ' / 400 = 2.5, which gives 3 lines or 60 pixels.
                        NotesData.Height = CInt(Math.Ceiling(iCount3) * 20)

                    Else
                        NotesData.Height = 20
                    End If
                    NotesData.Location = New Point(XFullNameValue + 120, YContactCT)
                    pnlContact.Controls.Add(NotesData)

                    ' An extra 15 pixels separates consecutive contact blocks.
                    YContactCT = YContactCT + (NotesData.Height + 15)


                Next

            End If


        End If

        Dim pnlClose As New Panel
        ' pnlClose is added to the form itself, not to pnlContact. Its Y becomes _pnlHeight, the
        ' value OnLoad uses as the scroll bar's Maximum.
        pnlClose.Location = New System.Drawing.Point(100, (YContactCT) + 38)
        pnlClose.Size = New System.Drawing.Size(500, 30)
        Controls.Add(pnlClose)

        Dim btnClose As New Button()
        AddHandler btnClose.Click, AddressOf CloseSummary
        btnClose.Text = "&Close"
        btnClose.Size = New Size(80, 23)
        ' The Close button goes inside pnlContact 15 pixels below the last row, while pnlClose
        ' sits 38 below that row on the form itself. With no pregnancy YContactCT is still 135, so
        ' they land at 150 and 173.
        btnClose.Location = New System.Drawing.Point(200, (YContactCT) + 15)

        pnlContact.Controls.Add(btnClose)

        _pnlHeight = pnlClose.Location.Y


    End Sub
    Public Sub CloseSummary(ByVal sender As Object, ByVal e As EventArgs)
        Close()
    End Sub
    ''' <summary>
    ''' Scrolls by moving controls instead of the form. Every form-level control except the scroll
    ''' bar and buttons shifts by _oldPos minus the new value. For example, moving from 0 to 40
    ''' lowers each Top by 40, and moving back to 10 raises each by 30.
    ''' </summary>
    Private Sub pScrollForm()
        Dim oControl As Control
        For Each oControl In Me.Controls
            If Not TypeOf (oControl) Is VScrollBar And Not TypeOf (oControl) Is Button Then
                oControl.Top = oControl.Top + _oldPos - VScrollBar1.Value
            End If
        Next


        ' Storing the new value makes the next call move controls only by the further change.
        _oldPos = VScrollBar1.Value
    End Sub
    Public Sub setfocus() Implements IBFPCSummaryPopup.setfocus
    End Sub

    Private Sub VScrollBar1_ChangeUICues(ByVal sender As Object, ByVal e As System.Windows.Forms.UICuesEventArgs) Handles VScrollBar1.ChangeUICues

    End Sub
    ''' <summary>
    ''' Maps a four-letter contact-type code to display text. Any other value, including Nothing,
    ''' gives "NA". No return type is declared, so callers receive the string as Object.
    ''' </summary>
    Public Function GetContacttypeCd(ByVal value As String)
        Dim result As String = "NA"
        Select Case value
            Case "NOAN"
                result = "No Answer"
            Case "CLNC"
                result = "Clinic Visit"
            Case "HOME"
                result = "Home Visit"
            Case "HOSP"
                result = "Hospital visit"
            Case "TELE"
                result = "Telephone Support"
            Case "SGRP"
                result = "Peer support Group"
            Case "MAIL"
                result = "Mailing"
            Case "CLAS"
                result = "Class Support"
            Case "OTHR"
                result = "Other"
        End Select
        Return result
    End Function

    ''' <summary>
    ''' Joins the list's entries with delim. An empty list has "NA" added to the caller's own list,
    ''' so afterwards it holds one element and later additions follow that "NA". Every element must
    ''' be a String, or ToArray(GetType(String)) throws InvalidCastException.
    ''' </summary>
    Public Function ArrayListToString(ByVal ar As ArrayList, ByVal delim As String) As String
        If ar.Count <= 0 Then
            ar.Add("NA")
        End If
        Return String.Join(delim, CType(ar.ToArray(GetType(String)), String()))
    End Function
    ''' <summary>
    ''' Copies the bar's Maximum into _pnlHeight, then moves the controls by the change in value.
    ''' </summary>
    Private Sub VScrollBar1_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles VScrollBar1.Scroll
        _pnlHeight = VScrollBar1.Maximum
        pScrollForm()
    End Sub

    ''' <summary>
    ''' Empty body, so the Resize handlers that BindData and GetTotalPages attach have no effect.
    ''' </summary>
    Private Sub ResizeValue(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Resets the summary's progress fields and clears _pagesPrepared so that the first PrintPage
    ''' call rebuilds the lines. Print raises BeginPrint, then QueryPageSettings and PrintPage for
    ''' each page. Any exception, such as an unreachable default printer, is reported only through a
    ''' message box.
    ''' </summary>
    Private Sub btnPrintSummary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrintSummary.Click
        icontact = 0
        iVal = 0
        _currBreastpump = 0
        _currInf = 0
        _curr = 0
        valinf = 0

        nPageNo = 1
        _currentIndex = 0
        _pagesPrepared = False
        Try

            Call _printDocument.Print()

        Catch ex As Exception

            MessageBox.Show("Unable to print. Please check if default printer is accessible ", "UIOutput")

        End Try
    End Sub
    ''' <summary>
    ''' Builds every summary line for the whole job in one pass and splits them into pages. Margins
    ''' arrive in hundredths of an inch and are converted to inches. X offsets such as leftMargin +
    ''' 0.8 are also inches, matching the Inch unit used when drawing. Long values are split by
    ''' SplitStringByLengthAndCRLF at 70 characters: the first piece goes on the caption's line and
    ''' each further piece on its own line at the same X.
    ''' </summary>
    Private Sub PreparePages(ByVal e As PrintPageEventArgs)
        Dim pages As New List(Of PrintSystemHelper.PrintPage)
        Dim fonts As Font = New Drawing.Font("Arial", 10, FontStyle.Regular)
        Dim topMargin As Single = CSng(e.MarginBounds.Top / 100)
        Dim leftMargin As Single = CSng(e.MarginBounds.Left / 100)
        Dim bottomMargin As Single = CSng(e.MarginBounds.Bottom / 100)
        Dim rightMargin As Single = CSng(e.MarginBounds.Right / 100)
        Dim lines As New List(Of PrintSystemHelper.PrintLine)
        Dim line As New PrintSystemHelper.PrintLine
        Dim strLen As Integer = 70
        ' The header block is added only while _curr, _currBreastpump and _currInf are all 0. The
        ' infant block needs _curr and _currBreastpump to be 0, and the equipment block needs
        ' _curr to be 0. The summary click and BeginPrint zero these before a job.
        If _curr = 0 Then
            If _currBreastpump = 0 Then
                If _currInf = 0 Then
                    line.Add(New PrintSystemHelper.PrintObject("Date: ", fonts, Brushes.Black, (leftMargin)))
                    line.Add(New PrintSystemHelper.PrintObject(System.DateTime.UtcNow.ToString("MM/dd/yyyy"), fonts, Brushes.Black, (leftMargin + 0.8)))
                    Dim currName As String = Getname()
                    ' The name is cut to 50 characters. The Category column starts 4.8 inches from
                    ' the left margin on the same line.
                    If currName.Length > 50 Then
                        currName = currName.Substring(0, 50)
                    End If
                    lines.Add(line)
                    line = New PrintSystemHelper.PrintLine
                    line.Add(New PrintSystemHelper.PrintObject("Name: ", fonts, Brushes.Black, (leftMargin)))
                    line.Add(New PrintSystemHelper.PrintObject(currName, fonts, Brushes.Black, (leftMargin + 0.8)))
                    line.Add(New PrintSystemHelper.PrintObject("Category: ", fonts, Brushes.Black, (leftMargin + 4.8)))
                    line.Add(New PrintSystemHelper.PrintObject(GetPartCatg(), fonts, Brushes.Black, (leftMargin + 5.5)))
                    lines.Add(line)
                    line = New PrintSystemHelper.PrintLine
                    line.Add(New PrintSystemHelper.PrintObject("LA-Clinic: ", fonts, Brushes.Black, (leftMargin)))
                    line.Add(New PrintSystemHelper.PrintObject(_presenter.CurrentFFLAID.ToString() & "-" & _presenter.CurrentFFClinicID.ToString(), fonts, Brushes.Black, (leftMargin + 0.8)))
                    line.Add(New PrintSystemHelper.PrintObject(_bFPCAdd, fonts, Brushes.Black, (leftMargin + 4.8)))

                    lines.Add(line)
                    line = New PrintSystemHelper.PrintLine
                    line.Add(New PrintSystemHelper.PrintObject("Age: ", fonts, Brushes.Black, (leftMargin)))
                    line.Add(New PrintSystemHelper.PrintObject(_presenter.Participant.Age.ToString(), fonts, Brushes.Black, (leftMargin + 0.8)))
                    ' The Family ID caption and value are drawn as one text object at +3.1 inches.
                    line.Add(New PrintSystemHelper.PrintObject("Family ID: " & CStr(_presenter.CurrentBenefitFamily.FFFamilyID), fonts, Brushes.Black, (leftMargin + 3.1)))
                    line.Add(New PrintSystemHelper.PrintObject("Phone: ", fonts, Brushes.Black, (leftMargin + 4.8)))
                    line.Add(New PrintSystemHelper.PrintObject(GetPhone, fonts, Brushes.Black, (leftMargin + 5.5)))
                    lines.Add(line)
                    line = New PrintSystemHelper.PrintLine
                    line.Add(New PrintSystemHelper.PrintObject("Address: ", fonts, Brushes.Black, (leftMargin)))
                    line.Add(New PrintSystemHelper.PrintObject(GetAddr, fonts, Brushes.Black, (leftMargin + 0.8)))
                    lines.Add(line)
                    line = New PrintSystemHelper.PrintLine
                    line.Add(New PrintSystemHelper.PrintObject(" ", fonts, Brushes.Black, (leftMargin)))
                    lines.Add(line)
                End If
                If Not _presenter.CurrentPregnancy Is Nothing Then
                    ' The age and weight lists are cleared and refilled from the infants here, so
                    ' the contact lines below print values from this pass and not whatever
                    ' BindData left.
                    _infCurrAge.Clear()
                    _infCurrWeight.Clear()
                    If _presenter.CurrentPregnancy.cInfantBornList.Count > 0 Then

                        Dim infantName As String = "NA"
                        Dim infantDOB As String = "NA"
                        Dim infantBirthWeight As String = "NA"
                        Dim infantWeeksGestation As String = "NA"

                        For Each inf As ClinicServicesDataModule.Interface.BusinessEntities.cInfantBorn In _presenter.CurrentPregnancy.cInfantBornList
                            Dim infrName As String = inf.InfantFullName
                            infantName = "NA"
                            infantDOB = "NA"
                            infantBirthWeight = "NA"
                            infantWeeksGestation = "NA"


                            ' valinf marks the first infant still to add. Infants at a lower index
                            ' are skipped, and the mark moves to each infant that is added.
                            If _presenter.CurrentPregnancy.cInfantBornList.IndexOf(inf) >= valinf Then

                                valinf = _presenter.CurrentPregnancy.cInfantBornList.IndexOf(inf)

                                ' Names are compared untrimmed across all family participants, and
                                ' a matched name is cut to 50 characters for print. The first
                                ' match wins.
                                For Each participant As ClinicServicesDataModule.Interface.BusinessEntities.cParticipant In _presenter.CurrentBenefitFamily.CurrentParticipants
                                    Dim fullname As String = participant.FullNameFirstNameFirst
                                    If infrName = fullname Then
                                        If (infrName.Length > 50) Then
                                            infantName = infrName.Substring(0, 50)
                                        Else
                                            infantName = infrName
                                        End If


                                        If participant.BirthDtDate.HasValue Then
                                            infantDOB = participant.BirthDtDate.Value.ToString("MM/dd/yyyy")
                                        Else

                                            infantDOB = "NA"

                                        End If

                                        If participant.AgeForInfant.ToString() <> String.Empty Then
                                            _infCurrAge.Add(participant.AgeForInfant.ToString())
                                        Else
                                            _infCurrAge.Add("NA")
                                        End If
                                        Dim ageLimeted As Boolean
                                        If participant.AgeInMonths <= 36 Then
                                            ageLimeted = True
                                        Else
                                            ageLimeted = False
                                        End If
                                        If Not participant.CurrentAnthro Is Nothing Then
                                            If participant.CurrentAnthro.WeightLBS.HasValue Then
                                                Dim convertedWeight As String = participant.CurrentAnthro.convertDecimaltoFractionWithLabel(True, participant.CurrentAnthro.WeightLBS.Value, ageLimeted)
                                                _infCurrWeight.Add(convertedWeight.ToString())
                                            Else
                                                _infCurrWeight.Add("NA")
                                            End If

                                        End If
                                        If Not participant.CurrentBirthAnthro Is Nothing Then
                                            If participant.CurrentBirthAnthro.DiagnosedWeeksGestationNr.HasValue Then
                                                ' A diagnosed gestation takes precedence over the
                                                ' recorded one.
                                                infantWeeksGestation = participant.CurrentBirthAnthro.DiagnosedWeeksGestationString
                                            Else
                                                infantWeeksGestation = participant.CurrentBirthAnthro.WeeksGestationString
                                            End If

                                            If participant.CurrentBirthAnthro.WeightLBS.HasValue Then
                                                infantBirthWeight = participant.CurrentAnthro.convertDecimaltoFractionWithLabel(True, participant.CurrentBirthAnthro.WeightLBS.Value, True)
                                            Else
                                                infantBirthWeight = "NA"
                                            End If

                                        End If

                                        Exit For
                                    End If
                                Next
                                line = New PrintSystemHelper.PrintLine
                                line.Add(New PrintSystemHelper.PrintObject("Infant's Name:", fonts, Brushes.Black, (leftMargin)))
                                line.Add(New PrintSystemHelper.PrintObject(infantName, fonts, Brushes.Black, (leftMargin + 1.2)))
                                line.Add(New PrintSystemHelper.PrintObject("DOB:", fonts, Brushes.Black, (leftMargin + 4.8)))
                                line.Add(New PrintSystemHelper.PrintObject(infantDOB, fonts, Brushes.Black, (leftMargin + 5.7)))
                                lines.Add(line)
                                line = New PrintSystemHelper.PrintLine
                                line.Add(New PrintSystemHelper.PrintObject("Weeks Gestation:", fonts, Brushes.Black, (leftMargin)))
                                line.Add(New PrintSystemHelper.PrintObject(infantWeeksGestation.ToString, fonts, Brushes.Black, (leftMargin + 1.2)))
                                line.Add(New PrintSystemHelper.PrintObject("Birth Weight:", fonts, Brushes.Black, (leftMargin + 4.8)))
                                line.Add(New PrintSystemHelper.PrintObject(infantBirthWeight, fonts, Brushes.Black, (leftMargin + 5.7)))

                                lines.Add(line)

                            End If
                        Next

                    Else
                        line = New PrintSystemHelper.PrintLine
                        line.Add(New PrintSystemHelper.PrintObject("Infant's Name:", fonts, Brushes.Black, (leftMargin)))
                        line.Add(New PrintSystemHelper.PrintObject("NA", fonts, Brushes.Black, (leftMargin + 1.2)))
                        line.Add(New PrintSystemHelper.PrintObject("DOB:", fonts, Brushes.Black, (leftMargin + 4.8)))
                        line.Add(New PrintSystemHelper.PrintObject("NA", fonts, Brushes.Black, (leftMargin + 5.7)))
                        lines.Add(line)
                        line = New PrintSystemHelper.PrintLine
                        line.Add(New PrintSystemHelper.PrintObject("Weeks Gestation:", fonts, Brushes.Black, (leftMargin)))
                        line.Add(New PrintSystemHelper.PrintObject("NA", fonts, Brushes.Black, (leftMargin + 1.2)))
                        line.Add(New PrintSystemHelper.PrintObject("Birth Weight:", fonts, Brushes.Black, (leftMargin + 4.8)))
                        line.Add(New PrintSystemHelper.PrintObject("NA", fonts, Brushes.Black, (leftMargin + 5.7)))
                        lines.Add(line)
                    End If
                    ' A blank line, then a rule drawn from 50 to 550 points.
                    lines.Add(New PrintSystemHelper.PrintLine(New PrintSystemHelper.PrintObject(" ", fonts, Brushes.Black, (leftMargin))))
                    line = New PrintSystemHelper.PrintLine
                    line.Add(New PrintSystemHelper.PrintObjectLine(Pens.Black, 50, 550))
                    lines.Add(line)
                End If
            End If
            line = New PrintSystemHelper.PrintLine
            line.Add(New PrintSystemHelper.PrintObject(" ", fonts, Brushes.Black, (leftMargin)))
            lines.Add(line)
            line = New PrintSystemHelper.PrintLine
            line.Add(New PrintSystemHelper.PrintObject(" ", fonts, Brushes.Black, (leftMargin)))
            lines.Add(line)

            If Not _presenter.CurrentPregnancy Is Nothing Then
                If _presenter.CurrentPregnancy.cBreastPumpList.Count > 0 Then
                    Dim arrBF As New ArrayList

                    For Each breastpump As ClinicServicesDataModule.Interface.BusinessEntities.cBreastPump In _presenter.CurrentPregnancy.cBreastPumpList
                        If _presenter.CurrentPregnancy.cBreastPumpList.IndexOf(breastpump) >= iVal Then
                            iVal = _presenter.CurrentPregnancy.cBreastPumpList.IndexOf(breastpump)
                            Dim ReadonlySerializedInvItem As OperationController.Interface.BusinessEntities.cSerializedInventoryItemReadOnly
                            Dim SerItem_ID As Guid = Nothing
                            For Each invHistory As ClinicServicesDataModule.Interface.BusinessEntities.cSerializedInventoryItemHistory In _presenter.Participant.cSerializedInventoryItemHistoryList
                                ' SIIHIssued_ID is nullable. When it has no value the lifted
                                ' comparison yields Nothing, which If treats as False, so that
                                ' pump matches no history entry.
                                If breastpump.SIIHIssued_ID = invHistory.ID Then
                                    SerItem_ID = invHistory.SII_ID
                                End If
                            Next
                            ReadonlySerializedInvItem = _presenter.CurrentSerializedInventory(SerItem_ID)
                            Dim NonSerList As New ClientList(Of OperationController.Interface.BusinessEntities.cNonSerializedInventoryTypeReadonly)

                            For Each BFsupply As ClinicServicesDataModule.Interface.BusinessEntities.cBFSupply In breastpump.cBFSupplyList

                                Dim NonSerializedInvType As OperationController.Interface.BusinessEntities.cNonSerializedInventoryTypeReadonly = _presenter.CurrentNonSerializedInventoryType(BFsupply.NSIT_ID)
                                If NonSerializedInvType IsNot Nothing Then
                                    NonSerList.Add(NonSerializedInvType)
                                End If
                            Next
                            arrBF.Add(GetBFEquipment(breastpump, ReadonlySerializedInvItem, NonSerList))
                        End If
                    Next
                    line = New PrintSystemHelper.PrintLine
                    line.Add(New PrintSystemHelper.PrintObject("BF Equipment:", fonts, Brushes.Black, (leftMargin)))
                    ' arrBF is empty only if the iVal mark skipped every pump, in which case "NA"
                    ' is printed.
                    If arrBF.Count > 0 Then

                        For Each str As String In PrintSystemHelper.SplitStringByLengthAndCRLF(ArrayListToString(arrBF, ", "), strLen)
                            line.Add(New PrintSystemHelper.PrintObject(str.Replace(vbNewLine, String.Empty), fonts, Brushes.Black, (leftMargin + 1.2)))
                            lines.Add(line)
                            line = New PrintSystemHelper.PrintLine

                        Next
                    Else
                        line.Add(New PrintSystemHelper.PrintObject("NA", fonts, Brushes.Black, (leftMargin + 1.2)))
                        lines.Add(line)
                    End If
                Else
                    line = New PrintSystemHelper.PrintLine
                    line.Add(New PrintSystemHelper.PrintObject("BF Equipment:", fonts, Brushes.Black, (leftMargin)))
                    line.Add(New PrintSystemHelper.PrintObject("NA", fonts, Brushes.Black, (leftMargin + 1.2)))
                    lines.Add(line)
                End If
            End If
        End If


        ' Contact('s)
        If Not _presenter.CurrentPregnancy Is Nothing Then
            If _presenter.CurrentPregnancy.cBFPCContactList.Count > 0 Then
                Dim sortedcontactList As New ClientList(Of ClinicServicesDataModule.Interface.BusinessEntities.cBFPCContact)
                sortedcontactList.AddRange(_presenter.CurrentPregnancy.cBFPCContactList)
                sortedcontactList.SortList("ContactDt", System.ComponentModel.ListSortDirection.Descending)

                ' The -1 set by BeginPrint becomes 0, so preparation starts at the newest contact.
                ' The loop then adds every remaining contact and leaves contactIndex past the end.
                If contactIndex = -1 Then
                    contactIndex = 0
                End If
                Dim bfpcDocTypes As ClientList(Of BFPCController.Interface.BusinessEntities.cBFPCDocType) = _presenter.SACSDataset

                While contactIndex <= (sortedcontactList.Count - 1)

                    Dim contact As ClinicServicesDataModule.Interface.BusinessEntities.cBFPCContact = sortedcontactList(contactIndex)
                    ' Topics are rebuilt the same way as in BindData, writing the same values back
                    ' to the contact and its documents.
                    contact.BFTopics.Clear()

                    If contact.cBFPCDocumentationList.Count > 0 Then

                        For Each doc As ClinicServicesDataModule.Interface.BusinessEntities.cBFPCDocumentation In contact.cBFPCDocumentationList
                            For Each docType As TALMEBEX.BFPCController.Interface.BusinessEntities.cBFPCDocType In bfpcDocTypes
                                If (docType.ID = doc.BFPCT_ID) Then
                                    doc.NameOfDoc = docType.NameWithYield
                                    contact.BFTopics.Add(docType.NameWithYield.ToString)
                                End If
                            Next
                        Next
                    Else
                        contact.BFTopics.Add("NA")
                    End If



                    Dim bfpcreadonly As BFPCController.Interface.BusinessEntities.cBFPCReadOnly
                    bfpcreadonly = _presenter.GetBFPCById(contact.BFPC_ID)

                    If Not bfpcreadonly Is Nothing Then
                        If Not String.IsNullOrEmpty(bfpcreadonly.FirstLastName) Then

                            _BFPC = bfpcreadonly.FirstLastName
                        Else
                            _BFPC = "NA"
                        End If
                    Else
                        _BFPC = "NA"
                    End If


                    ' Each contact begins with a blank line and a rule from 50 to 550 points.
                    line = New PrintSystemHelper.PrintLine(New PrintSystemHelper.PrintObject(" ", fonts, Brushes.Black, (leftMargin)))
                    lines.Add(line)
                    line = New PrintSystemHelper.PrintLine
                    line.Add(New PrintSystemHelper.PrintObjectLine(Pens.Black, 50, 550))
                    lines.Add(line)
                    line = New PrintSystemHelper.PrintLine
                    line.Add(New PrintSystemHelper.PrintObject("Contact Date:", fonts, Brushes.Black, (leftMargin)))
                    line.Add(New PrintSystemHelper.PrintObject((contact.ContactDt).ToString("MM/dd/yyyy"), fonts, Brushes.Black, (leftMargin + 1.5)))
                    line.Add(New PrintSystemHelper.PrintObject("BF PC:", fonts, Brushes.Black, (leftMargin + 4.2)))
                    line.Add(New PrintSystemHelper.PrintObject(_BFPC.ToString, fonts, Brushes.Black, (leftMargin + 4.8)))
                    lines.Add(line)
                    line = New PrintSystemHelper.PrintLine
                    line.Add(New PrintSystemHelper.PrintObject("Contact Type:", fonts, Brushes.Black, (leftMargin)))
                    line.Add(New PrintSystemHelper.PrintObject(GetContacttypeCd(contact.ContactTypeCd), fonts, Brushes.Black, (leftMargin + 1.5)))
                    lines.Add(line)
                    line = New PrintSystemHelper.PrintLine
                    line.Add(New PrintSystemHelper.PrintObject("Infant Current Age:", fonts, Brushes.Black, (leftMargin)))
                    ' Ages and weights come from the pregnancy-wide lists built above, so the same
                    ' text is printed under every contact.
                    For Each str As String In PrintSystemHelper.SplitStringByLengthAndCRLF(ArrayListToString(_infCurrAge, ","), strLen)
                        line.Add(New PrintSystemHelper.PrintObject(str.Replace(vbNewLine, String.Empty), fonts, Brushes.Black, (leftMargin + 1.5)))
                        lines.Add(line)
                        line = New PrintSystemHelper.PrintLine

                    Next
                    line = New PrintSystemHelper.PrintLine
                    line.Add(New PrintSystemHelper.PrintObject("Infant Current Weight:", fonts, Brushes.Black, (leftMargin)))
                    For Each str As String In PrintSystemHelper.SplitStringByLengthAndCRLF(ArrayListToString(_infCurrWeight, ","), strLen)
                        line.Add(New PrintSystemHelper.PrintObject(str.Replace(vbNewLine, String.Empty), fonts, Brushes.Black, (leftMargin + 1.5)))
                        lines.Add(line)
                        line = New PrintSystemHelper.PrintLine

                    Next
                    line = New PrintSystemHelper.PrintLine
                    line.Add(New PrintSystemHelper.PrintObject("Content Topics:", fonts, Brushes.Black, (leftMargin)))
                    For Each str As String In PrintSystemHelper.SplitStringByLengthAndCRLF(ArrayListToString(contact.BFTopics, ", "), strLen)
                        line.Add(New PrintSystemHelper.PrintObject(str.Replace(vbNewLine, String.Empty), fonts, Brushes.Black, (leftMargin + 1.5)))
                        lines.Add(line)
                        line = New PrintSystemHelper.PrintLine
                    Next
                    line = New PrintSystemHelper.PrintLine
                    line.Add(New PrintSystemHelper.PrintObject("Notes:", fonts, Brushes.Black, (leftMargin)))
                    ' Notes are split on their own line breaks and at 70 characters, and any
                    ' remaining newlines are removed from each piece.
                    For Each str As String In PrintSystemHelper.SplitStringByLengthAndCRLF(contact.NotesNull, strLen)
                        line.Add(New PrintSystemHelper.PrintObject(str.Replace(vbNewLine, String.Empty), fonts, Brushes.Black, (leftMargin + 1.5)))
                        lines.Add(line)
                        line = New PrintSystemHelper.PrintLine
                    Next

                    contactIndex += 1
                End While
            End If
        End If

        ' Full 45-line pages are taken off the front, and whatever is left becomes the last page.
        ' For example, 100 lines give 45, 45 and 10. Exactly 90 lines give two full pages and no
        ' empty third one, and 45 or fewer lines give a single page.
        If (lines.Count > _nRowsPerPage) Then
            While (lines.Count >= _nRowsPerPage)
                pages.Add(New PrintSystemHelper.PrintPage(lines.GetRange(0, _nRowsPerPage)))
                lines.RemoveRange(0, _nRowsPerPage)
            End While
        End If

        If lines.Count > 0 Then
            pages.Add(New PrintSystemHelper.PrintPage(lines))
        End If

        _currentIndex += 1
        _pagesPrepared = True
        _printJob.Pages = pages
        ' The next PrintPage call starts drawing from the first prepared page.
        _iCurrentPage = 0
    End Sub
    ''' <summary>
    ''' Draws one prepared summary page per call in inch units: header image and title, then each
    ''' line one text height below the one before, starting 2 inches down. Rule objects are drawn
    ''' with the unit switched to points, so their Y is inches times 72 and their X values are
    ''' points. The unit is switched back before the next text.
    ''' </summary>
    Private Sub PrintDocument_PrintPage2(ByVal sender As Object, _
                ByVal e As PrintPageEventArgs) Handles _printDocument.PrintPage
        ' Pages are built on the first call of a job, because that is where the PrintPageEventArgs
        ' first supply the margin bounds.
        If Not _pagesPrepared Then

            PreparePages(e)

        End If

        Dim d As Graphics = e.Graphics
        d.PageUnit = GraphicsUnit.Inch

        Dim textFont As New Font("Arial", 10, FontStyle.Regular)
        Dim FontTitle As New Font("Arial", 12, FontStyle.Bold)

        Dim headerHeight As Single
        Dim topMargin As Single = CSng(e.MarginBounds.Top / 100)
        Dim leftMargin As Single = CSng(e.MarginBounds.Left / 100)
        Dim bottomMargin As Single = CSng(e.MarginBounds.Bottom / 100)
        Dim rightMargin As Single = CSng(e.MarginBounds.Right / 100)
        Dim ImageHeight As Single = 0.75
        Dim ImageWidth As Single = 0.75
        Dim footerImageHeight As Single = 0.5
        Dim footerImageWidth As Single = 2
        Dim headerTextHeight As Single = 1
        ' Footer text sits half an inch below the margin box's height. For example, margins of 75
        ' top and bottom on an 11-inch page leave a 9.5-inch box, which puts the footer text at 10
        ' inches and the footer image at 9.5.
        Dim footerTextHeight As Single = (e.MarginBounds.Height / 100) + 0.5
        Dim footerXPos As Single = 3
        Dim footerYPos As Single = footerTextHeight - 0.5


        ' A header image, if present, is sized from its pixel dimensions divided by 100. Otherwise
        ' the title is positioned as if the image were 0.75 inch wide.
        If _presenter.HeaderImage IsNot Nothing Then
            ImageHeight = CSng(_presenter.HeaderImage.Height / 100)
            ImageWidth = CSng(_presenter.HeaderImage.Width / 100)
        End If

        headerHeight = headerTextHeight

        If _presenter.HeaderImage IsNot Nothing Then
            d.DrawImage(_presenter.HeaderImage, leftMargin, topMargin, ImageWidth, ImageHeight)
        End If
        ' The title starts 1.4 inches right of the image's width from the left margin, and 0.3
        ' inch below the top margin.
        d.DrawString("WIC Program-BF PC Full Summary", FontTitle, Brushes.Black, leftMargin + ImageWidth + 1.4, topMargin + 0.3)
        headerHeight = headerHeight + 1
        For Each textLine As PrintSystemHelper.PrintLine In _printJob.Pages(_iCurrentPage).Lines

            ' The Y position moves down before each line is drawn, so the first line lands one
            ' text height below 2 inches.
            headerHeight = CSng(headerHeight + (textFont.GetHeight(e.Graphics)))
            For Each po As PrintSystemHelper.PrintObject In textLine.Items
                If Not po.IsLine Then
                    d.DrawString(po.Text, po.Font, po.Brush, po.X, headerHeight)
                Else
                    Dim pol As PrintSystemHelper.PrintObjectLine = po
                    d.PageUnit = GraphicsUnit.Point
                    d.DrawLine(pol.Pen, po.X, headerHeight * 72, pol.X2, headerHeight * 72)
                    d.PageUnit = GraphicsUnit.Inch
                End If
            Next
        Next
        If _presenter.FooterImage IsNot Nothing Then
            d.DrawImage(_presenter.FooterImage, footerXPos, footerYPos, footerImageWidth, footerImageHeight)
        End If

        d.DrawString("Page " + (_iCurrentPage + 1).ToString + " of " & _printJob.Pages.Count, textFont, Brushes.Black, leftMargin + 5.5, footerTextHeight)

        ' More pages follow until the last prepared page is drawn. The index then advances for the
        ' next call.
        e.HasMorePages = _iCurrentPage < _printJob.Pages.Count - 1

        _iCurrentPage += 1
        d = Nothing

    End Sub
    ''' <summary>
    ''' Starts each summary job at the first section and, through contactIndex = -1, at the first
    ''' contact.
    ''' </summary>
    Private Sub PrintDocument_BeginPrint(ByVal sender As Object, _
     ByVal e As System.Drawing.Printing.PrintEventArgs) Handles _printDocument.BeginPrint
        _curr = 0
        NewPage = True
        contactIndex = -1

    End Sub
    ''' <summary>
    ''' Sets margins in hundredths of an inch: 0.75 top and bottom, 0.6 right and 0.65 left.
    ''' PrintPage's MarginBounds reflect these values.
    ''' </summary>
    Private Sub PrintDocument_QueryPageSettings(ByVal sender As Object, _
    ByVal e As System.Drawing.Printing.QueryPageSettingsEventArgs) Handles _printDocument.QueryPageSettings
        Dim pageMargins As Margins = e.PageSettings.Margins
        pageMargins.Top = 75
        pageMargins.Bottom = 75
        pageMargins.Right = 60
        pageMargins.Left = 65
    End Sub
    ''' <summary>
    ''' Joins the non-blank name parts in the order first, middle, last, suffix, separated by single
    ''' spaces. A part is kept as given when its trimmed form is not empty. For example, first "X",
    ''' middle "   " and last "Y" give "X Y". With no participant the result is an empty string.
    ''' </summary>
    Public Function Getname() As String
        Dim participant As New ClinicServicesDataModule.Interface.BusinessEntities.cParticipant
        participant = _presenter.Participant
        Dim disname As New ArrayList()
        If Not participant Is Nothing Then
            If participant.FirstName IsNot Nothing Then
                If participant.FirstName.Trim().ToString() <> String.Empty Then
                    disname.Add(participant.FirstName)
                End If
            End If
            If participant.MiddleName IsNot Nothing Then
                If participant.MiddleName.Trim().ToString() <> String.Empty Then
                    disname.Add(participant.MiddleName)
                End If

            End If
            If participant.LastName IsNot Nothing Then
                If participant.LastName.Trim().ToString() <> String.Empty Then
                    disname.Add(participant.LastName)
                End If
            End If
            If participant.LastNameSuffix IsNot Nothing Then
                If participant.LastNameSuffix.Trim().ToString() <> String.Empty Then
                    disname.Add(participant.LastNameSuffix)
                End If
            End If
        End If
        Dim sValues As String() = CType(disname.ToArray(GetType(String)), String())
        Return String.Join(" ", sValues).TrimStart(" ").TrimEnd(" ")

    End Function
    ''' <summary>
    ''' Returns the category of the participant's current type, or "NA" when there is no current
    ''' type. The participant itself must not be Nothing.
    ''' </summary>
    Public Function GetPartCatg() As String
        Dim partCatg As String
        If Not _presenter.Participant.CurrentParticipantType Is Nothing Then
            partCatg = _presenter.Participant.CurrentParticipantType.Category
        Else
            partCatg = "NA"
        End If
        Return partCatg
    End Function
    ''' <summary>
    ''' Returns "NA" when there is no family or no area code, and "Do Not Call" when AllowCallIn is
    ''' False or unset. When calls are allowed it returns the formatted number if a number exists;
    ''' otherwise the starting "NA" stays.
    ''' </summary>
    Public Function GetPhone() As String
        Dim phone As String = "NA"
        If Not _presenter.CurrentBenefitFamily Is Nothing Then
            If Not String.IsNullOrEmpty(_presenter.CurrentBenefitFamily.HomePhoneAreaCd) Then
                If _presenter.CurrentBenefitFamily.AllowCallIn.GetValueOrDefault(False) = True Then
                    If Not String.IsNullOrEmpty(_presenter.CurrentBenefitFamily.HomePhoneNr) Then
                        phone = _presenter.CurrentBenefitFamily.FormattedHomePhoneNumber

                    End If
                Else
                    phone = "Do Not Call"
                End If

            Else
                phone = "NA"
            End If
        End If
        Return phone
    End Function
    ''' <summary>
    ''' Builds one address line from street 1, then ", street 2", the apartment, the PO box, ",
    ''' city", ", state", " zip" and " zip+4". In VB, &lt;&gt; String.Empty is also False for
    ''' Nothing, so unset parts are skipped. For example, apartment "4B" appends ", Apt: 4B", while
    ''' "Apt 4B" is appended unchanged.
    ''' </summary>
    Public Function GetAddr() As String
        Dim FullAddress As String = "NA"
        If Not _presenter.CurrentAddress Is Nothing Then

            FullAddress = _presenter.CurrentAddress.StreetAddrLine1

            If Not String.IsNullOrEmpty(FullAddress) Then
                FullAddress = FullAddress.Trim()
            End If

            If (_presenter.CurrentAddress.StreetAddrLine2 <> String.Empty) Then
                FullAddress = FullAddress + ", " + _presenter.CurrentAddress.StreetAddrLine2.Trim
            End If

            If (_presenter.CurrentAddress.Apartment <> String.Empty) Then
                If (_presenter.CurrentAddress.Apartment.ToUpper().StartsWith("APT")) Then
                    FullAddress = FullAddress + ", " + _presenter.CurrentAddress.Apartment.Trim
                Else
                    FullAddress = FullAddress + ", Apt: " + _presenter.CurrentAddress.Apartment.Trim
                End If
            End If
            If (_presenter.CurrentAddress.POBox <> String.Empty) Then

                ' The PO box gets a separating comma only when text comes before it. A numeric box
                ' is labeled "PO Box:", and any other text is added after a space.
                If Not String.IsNullOrEmpty(FullAddress) Then
                    FullAddress = FullAddress & ", "
                End If

                If IsNumeric(_presenter.CurrentAddress.POBox) Then
                    FullAddress = FullAddress & "PO Box: " & _presenter.CurrentAddress.POBox.Trim
                Else
                    FullAddress = FullAddress & " " & _presenter.CurrentAddress.POBox.Trim
                End If
            End If

            If (_presenter.CurrentAddress.City <> String.Empty) Then
                FullAddress = FullAddress + ", " + _presenter.CurrentAddress.City.Trim
            End If

            If (_presenter.CurrentAddress.State <> String.Empty) Then
                FullAddress = FullAddress + ", " + _presenter.CurrentAddress.State.Trim
            End If

            If (_presenter.CurrentAddress.ZipCode <> String.Empty) Then
                FullAddress = FullAddress + " " + _presenter.CurrentAddress.ZipCode.Trim
            End If

            If (_presenter.CurrentAddress.ZipPlus4 <> String.Empty) Then
                FullAddress = FullAddress + " " + _presenter.CurrentAddress.ZipPlus4.Trim
            End If
            ' A completely empty result becomes "NA".
            If String.IsNullOrEmpty(FullAddress) Then
                FullAddress = "NA"
            End If

        Else
            FullAddress = "NA"
        End If
        Return FullAddress
    End Function
    ''' <summary>
    ''' Describes one pump as text: its recorded date, then " - description" and ", serial" from the
    ''' serialized item, then its supply descriptions in DisplaySeqNr order. With an item this reads
    ''' "D - Desc, Serial, D - Kit, Bag"; without one, "D - Kit, Bag". A Nothing pump gives "NA".
    ''' The sort reorders the list the caller passed in.
    ''' </summary>
    Public Function GetBFEquipment(ByVal breastpump As ClinicServicesDataModule.Interface.BusinessEntities.cBreastPump, ByVal seritem As OperationController.Interface.BusinessEntities.cSerializedInventoryItemReadOnly, ByVal NonSerList As ClientList(Of OperationController.Interface.BusinessEntities.cNonSerializedInventoryTypeReadonly)) As String

        Dim pumplist As String = "NA"


        If Not breastpump Is Nothing Then
            If breastpump.RecordedDt.ToString() <> String.Empty Then
                pumplist = breastpump.RecordedDt.ToString("MM/dd/yyyy")
            Else
                pumplist = "NA"
            End If

            If Not seritem Is Nothing Then
                If Not seritem.Description Is Nothing Then
                    pumplist = pumplist & " - " & seritem.Description
                End If
                If Not seritem.ProductSerialNr Is Nothing Then
                    pumplist = pumplist & ", " & seritem.ProductSerialNr
                End If
            End If

            Dim DescList As New ArrayList()
            If NonSerList.Count > 0 Then
                NonSerList.SortList("DisplaySeqNr", System.ComponentModel.ListSortDirection.Ascending)
            End If

            For Each item As OperationController.Interface.BusinessEntities.cNonSerializedInventoryTypeReadonly In NonSerList
                If Not String.IsNullOrEmpty(item.Description) Then
                    DescList.Add(item.Description)
                End If
            Next

            If DescList.Count > 0 Then
                If Not seritem Is Nothing Then
                    pumplist = pumplist & ", " & breastpump.RecordedDt.ToString("MM/dd/yyyy") & " - " & String.Join(", ", CType(DescList.ToArray(GetType(String)), String()))

                Else
                    pumplist = pumplist & " - " & String.Join(", ", CType(DescList.ToArray(GetType(String)), String()))

                End If
            End If
        End If
        Return pumplist
    End Function

    ''' <summary>
    ''' Estimates the summary page count by adding fixed increments to a running height that starts
    ''' at 2.79854369. It starts a new page, resetting the height to 2, whenever the next increment
    ''' would pass 9.3. Infants and pumps are tested for page breaks, while contacts only add
    ''' height. Infant and pump counts come from the presenter's current pregnancy; contacts come
    ''' from currPreg.
    ''' </summary>
    Public Function GetTotalPages(ByVal currPreg As ClinicServicesDataModule.Interface.BusinessEntities.cPregnancy) As Int16
        nPageNo = 1
        Dim runningHeight As Decimal = 2.79854369D
        If Not currPreg Is Nothing Then


            If _presenter.CurrentPregnancy.cInfantBornList.Count > 0 Then
                For Each infant As ClinicServicesDataModule.Interface.BusinessEntities.cInfantBorn In _presenter.CurrentPregnancy.cInfantBornList
                    ' For example, at a running height of 9.1, adding 0.319417298 gives 9.42,
                    ' which passes 9.3. The page count goes up and the height restarts at 2 before
                    ' this infant's three increments are added.
                    If (runningHeight + 0.319417298) > 9.3 Then
                        runningHeight = 2
                        nPageNo += 1
                    End If
                    runningHeight = runningHeight + 0.159708649
                    runningHeight = runningHeight + 0.159708649
                    runningHeight = runningHeight + 0.159708649
                Next

            Else
                runningHeight = runningHeight + 0.159708649
                runningHeight = runningHeight + 0.159708649
            End If

            runningHeight = runningHeight + 0.638834596

            If _presenter.CurrentPregnancy.cBreastPumpList.Count > 0 Then
                For Each breastpump As ClinicServicesDataModule.Interface.BusinessEntities.cBreastPump In _presenter.CurrentPregnancy.cBreastPumpList
                    If (runningHeight + 0.319417298) > 9.3 Then
                        nPageNo += 1
                        runningHeight = 2
                    End If
                    runningHeight = runningHeight + 0.319417298
                Next

            Else
                runningHeight = runningHeight + 0.319417298
            End If
            ' Each contact adds six steps, of which age (x = 3), weight (x = 4) and topics (x = 5)
            ' scale by their measured line counts, and then adds the notes.
            For Each contact As ClinicServicesDataModule.Interface.BusinessEntities.cBFPCContact In currPreg.cBFPCContactList

                Dim NotesData As New Label

                NotesData.AutoSize = True

                NotesData.Text = contact.NotesNull.Replace(vbNewLine, " ")

                Dim g3 As Drawing.Graphics, myFont3 As New System.Drawing.Font("Tahoma", 8, FontStyle.Regular), c3 As New Drawing.SizeF(0, 0)

                g3 = NotesData.CreateGraphics()
                c3 = g3.MeasureString(NotesData.Text, myFont3)
                NotesData.AutoSize = False

                NotesData.Width = 440

                Dim iCount3 As Integer
                ' The notes use CInt, which rounds to the nearest whole number instead of rounding
                ' up. For example, 1,000 pixels / 440 = 2.27 gives 2, a 40-pixel height, and
                ' 0.159708649 × 40 / 12 added to the running height.
                iCount3 = CInt(c3.Width / NotesData.Width)
                If (iCount3 > 0) Then

                    NotesData.Height = CInt(Math.Ceiling(iCount3) * 20)

                Else
                    NotesData.Height = 20
                End If
                Dim x As Integer = 0
                While x <= 5
                    If x = 5 Then
                        Dim CntTopicsData As New Label
                        CntTopicsData.AutoSize = True

                        CntTopicsData.Text = ArrayListToString(contact.BFTopics, ",")

                        Dim g2 As Drawing.Graphics, myFont2 As New System.Drawing.Font("Tahoma", 8, FontStyle.Regular), c2 As New Drawing.SizeF(0, 0)

                        g2 = CntTopicsData.CreateGraphics()
                        c2 = g2.MeasureString(ArrayListToString(contact.BFTopics, ","), myFont2)
                        CntTopicsData.AutoSize = False

                        CntTopicsData.Width = 440

                        Dim iCount2 As Decimal
                        iCount2 = c2.Width / CntTopicsData.Width
                        If (iCount2 > 0) Then

                            ' 12 pixels per started line, and height / 12 turns the height back
                            ' into a line count. For example, 500 pixels / 440 = 1.14 gives 2
                            ' lines, a 24-pixel height, and two increments.
                            CntTopicsData.Height = CInt(Math.Ceiling(iCount2) * 12)

                        Else
                            CntTopicsData.Height = 12
                        End If
                        runningHeight = runningHeight + 0.159708649 * (CntTopicsData.Height / 12)
                    ElseIf x = 3 Then
                        Dim InfCurrAgeData As New Label()
                        AddHandler InfCurrAgeData.Resize, AddressOf ResizeValue
                        InfCurrAgeData.AutoSize = True
                        InfCurrAgeData.Text = ArrayListToString(_infCurrAge, ",")
                        Dim g As Drawing.Graphics, myFont As New System.Drawing.Font("Tahoma", 8, FontStyle.Regular), c As New Drawing.SizeF(0, 0)

                        g = InfCurrAgeData.CreateGraphics()
                        c = g.MeasureString(InfCurrAgeData.Text, myFont)
                        InfCurrAgeData.AutoSize = False

                        InfCurrAgeData.Width = 440

                        Dim iCount As Decimal
                        iCount = c.Width / InfCurrAgeData.Width
                        If (iCount > 0) Then

                            InfCurrAgeData.Height = CInt(Math.Ceiling(iCount) * 12)

                        Else
                            InfCurrAgeData.Height = 12
                        End If
                        runningHeight = runningHeight + 0.159708649 * (InfCurrAgeData.Height / 12)
                    ElseIf x = 4 Then
                        Dim InfCurrWeightData As New Label()
                        InfCurrWeightData.AutoSize = True
                        InfCurrWeightData.Text = ArrayListToString(_infCurrWeight, ",")
                        Dim g1 As Drawing.Graphics, myFont1 As New System.Drawing.Font("Tahoma", 8, FontStyle.Regular), c1 As New Drawing.SizeF(0, 0)

                        g1 = InfCurrWeightData.CreateGraphics()
                        c1 = g1.MeasureString(InfCurrWeightData.Text, myFont1)
                        InfCurrWeightData.AutoSize = False

                        InfCurrWeightData.Width = 440

                        Dim iCount1 As Decimal
                        iCount1 = c1.Width / InfCurrWeightData.Width
                        If (iCount1 > 0) Then

                            InfCurrWeightData.Height = CInt(Math.Ceiling(iCount1) * 12)

                        Else
                            InfCurrWeightData.Height = 12
                        End If
                        runningHeight = runningHeight + 0.159708649 * (InfCurrWeightData.Height / 12)
                    Else
                        runningHeight = runningHeight + 0.159708649
                    End If

                    x = x + 1
                End While

                runningHeight = runningHeight + 0.159708649 * (NotesData.Height / 12)
            Next
        End If
        Return nPageNo

    End Function

    ''' <summary>
    ''' Zeroes every visit-form section counter and resume mark so that the first page starts from
    ''' the participant header, then prints pdvisit. Errors are reported only through a message box.
    ''' </summary>
    Private Sub btnPrintVisitForm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrintVisitForm.Click
        visittotalpageno = 0
        _contact = 0
        tmpline = 0
        lineval = 0
        _currline = 0
        tmpvalpost = 0
        tmpvalpre = 0
        postval = 0
        preval = 0
        iVal = 0
        nPageNo = 1
        _currentIndex = 0
        _currPost = 0
        _currPre = 0
        currval = 0
        tmpvalcontact = 0
        _currcontact = 0
        Try

            Call pdvisit.Print()

        Catch ex As Exception

            MessageBox.Show("Unable to print. Please check if default printer is accessible ", "UIOutput")

        End Try
    End Sub


    ''' <summary>
    ''' Shows a Retry/Cancel connectivity dialog and returns the user's choice as a MsgBoxResult. It
    ''' does not throw.
    ''' </summary>
    Private Function ReThrowException(ByVal ex As Exception) As MsgBoxResult
        Return MessageBox.Show("The workstation or application cannot communicate with the server." & vbCrLf & "When the connectivity problem has been resolved, press Retry;" & vbCrLf & "otherwise, press Cancel to close the application.", "Connectivity Problem", MessageBoxButtons.RetryCancel, MessageBoxIcon.Question)
    End Function
    ''' <summary>
    ''' Draws one visit-form page per call. The sections, in order, are the participant header with
    ''' infants, contact-type checkboxes, prenatal topics, postpartum topics, five note lines, and
    ''' the next contact date with the termination line. When an item would pass the footer limit,
    ''' the handler draws the footer and page number, sets HasMorePages, increments that section's
    ''' counter and returns. The next call skips the finished sections and resumes the list at its
    ''' saved index.
    ''' </summary>
    Private Sub Pd_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles pdvisit.PrintPage
        If Not _presenter.CurrentPregnancy Is Nothing Then


            Dim infantName As String
            Dim infantDOB As String
            Dim infantBirthWeight As String
            Dim infantWeeksGestation As String

            If Not _presenter.CurrentPregnancy Is Nothing Then
                If _presenter.CurrentPregnancy.cInfantBornList.Count > 0 Then
                    ' The infant lists are rebuilt on every page call. Only participants flagged
                    ' IsInfant can match, and names are cut to 50 characters. The age and weight
                    ' lists are appended to here, not cleared.
                    _infName.Clear()
                    _DOB.Clear()
                    _birthWeight.Clear()
                    _weeksGestation.Clear()

                    For Each inf As ClinicServicesDataModule.Interface.BusinessEntities.cInfantBorn In _presenter.CurrentPregnancy.cInfantBornList

                        Dim infrName As String = inf.InfantFullName
                        infantName = "NA"
                        infantDOB = "NA"
                        infantBirthWeight = "NA"
                        infantWeeksGestation = "NA"

                        For Each participant As ClinicServicesDataModule.Interface.BusinessEntities.cParticipant In _presenter.CurrentBenefitFamily.CurrentParticipants
                            If participant.IsInfant Then

                                Dim fullname As String = participant.FullNameFirstNameFirst
                                If infrName = fullname Then
                                    If (infrName.Length > 50) Then
                                        infantName = infrName.Substring(0, 50)
                                    Else
                                        infantName = infrName
                                    End If


                                    If participant.BirthDtDate.HasValue Then
                                        infantDOB = participant.BirthDtDate.Value.ToString("MM/dd/yyyy")
                                    Else

                                        infantDOB = "NA"

                                    End If

                                    If participant.AgeForInfant.ToString() <> String.Empty Then
                                        _infCurrAge.Add(participant.AgeForInfant.ToString())
                                    Else
                                        _infCurrAge.Add("NA")
                                    End If
                                    Dim ageLimeted As Boolean
                                    If participant.AgeInMonths <= 36 Then
                                        ageLimeted = True
                                    Else
                                        ageLimeted = False
                                    End If
                                    If Not participant.CurrentAnthro Is Nothing Then
                                        If participant.CurrentAnthro.WeightLBS.HasValue Then
                                            Dim convertedWeight As String = participant.CurrentAnthro.convertDecimaltoFractionWithLabel(True, participant.CurrentAnthro.WeightLBS.Value, ageLimeted)
                                            _infCurrWeight.Add(convertedWeight.ToString())
                                        Else
                                            _infCurrWeight.Add("NA")
                                        End If

                                    End If
                                    If Not participant.CurrentBirthAnthro Is Nothing Then
                                        If participant.CurrentBirthAnthro.DiagnosedWeeksGestationNr.HasValue Then
                                            infantWeeksGestation = participant.CurrentBirthAnthro.DiagnosedWeeksGestationString
                                        Else
                                            infantWeeksGestation = participant.CurrentBirthAnthro.WeeksGestationString
                                        End If

                                        If participant.CurrentBirthAnthro.WeightLBS.HasValue Then
                                            infantBirthWeight = participant.CurrentAnthro.convertDecimaltoFractionWithLabel(True, participant.CurrentBirthAnthro.WeightLBS.Value, True)
                                        Else
                                            infantBirthWeight = "NA"
                                        End If

                                    End If

                                    Exit For
                                End If
                            End If
                        Next

                        _infName.Add(infantName)
                        _DOB.Add(infantDOB)
                        _weeksGestation.Add(infantWeeksGestation)
                        _birthWeight.Add(infantBirthWeight)

                    Next
                End If
            End If
        End If

        ' Get a reference to the Graphics object used for printing
        Dim g As Graphics = e.Graphics
        g.PageUnit = GraphicsUnit.Inch

        ' Create a font object
        'Note: You would create, and store, this font as a member 
        'variable once and reuse it for each page, however
        'I'm creating it here so that this code is only dealing with printing a page
        Dim f As New Font("Arial", 10, FontStyle.Regular)
        Dim f2 As New Font("Arial", 11, FontStyle.Bold)
        Dim fTitle As New Font("Arial", 12, FontStyle.Bold)

        ' Define some variables for column spacing and number of pages
        Dim topMargin As Single = CSng(e.MarginBounds.Top / 100)
        Dim leftMargin As Single = CSng(e.MarginBounds.Left / 100)
        Dim bottomMargin As Single = CSng(e.MarginBounds.Bottom / 100)
        Dim rightMargin As Single = CSng(e.MarginBounds.Right / 100)
        Dim ImageHeight As Single = 0.75
        Dim ImageWidth As Single = 0.75
        Dim footerImageHeight As Single = 0.5
        Dim footerImageWidth As Single = 2
        Dim headerTextHeight As Single = 1
        Dim headerHeight As Single
        Dim footerTextHeight As Single = CSng(e.MarginBounds.Height / 100 + 0.5)
        Dim footerXPos As Single = 3
        Dim footerYPos As Single = footerTextHeight - 0.5

        Dim prenatal As New ClientList(Of BFPCController.Interface.BusinessEntities.cBFPCDocType)
        Dim bfpcDocTypes As ClientList(Of BFPCController.Interface.BusinessEntities.cBFPCDocType)
        Dim postnatal As New ClientList(Of BFPCController.Interface.BusinessEntities.cBFPCDocType)
        If _presenter.HeaderImage IsNot Nothing Then
            ImageHeight = CSng(_presenter.HeaderImage.Height / 100)
            ImageWidth = CSng(_presenter.HeaderImage.Width / 100)
        End If

        If _currentIndex = 0 Then

            headerHeight = headerTextHeight

            If _presenter.HeaderImage IsNot Nothing Then
                g.DrawImage(_presenter.HeaderImage, leftMargin, topMargin, ImageWidth, ImageHeight)
            End If
            g.DrawString("WIC Program-BF PC Visit Form", fTitle, Brushes.Black, leftMargin + ImageWidth + 1.4, topMargin + 0.3)
            headerHeight = headerHeight + 1
        Else
            headerHeight = headerTextHeight

            If _presenter.HeaderImage IsNot Nothing Then
                g.DrawImage(_presenter.HeaderImage, leftMargin, topMargin, ImageWidth, ImageHeight)
            End If
            g.DrawString("WIC Program-BF PC Visit Form", fTitle, Brushes.Black, leftMargin + ImageWidth + 1.4, topMargin + 0.3)
            headerHeight = headerHeight + 1
        End If


        ' The nested counters choose the starting section. _contact > 0 jumps to the closing rows,
        ' _currline > 0 resumes at the note lines, _currPost > 0 at postpartum topics, and
        ' _currPre > 0 at prenatal topics. _currcontact > 0 resumes at the contact types without
        ' the participant header.
        If _contact = 0 Then
            If _currline = 0 Then
                If _currPost = 0 Then
                    If _currPre = 0 Then

                        If _currcontact = 0 Then
                            g.DrawString("Contact Date:  ", f, Brushes.Black, leftMargin, headerHeight)
                            ' A run of underscores leaves a blank space for the contact date.
                            g.DrawString("________________", f, Brushes.Black, leftMargin + 1, headerHeight)
                            headerHeight = headerHeight + f.GetHeight(e.Graphics)

                            g.DrawString("BF PC: ", f, Brushes.Black, leftMargin, headerHeight)
                            g.DrawString(_bfpcname, f, Brushes.Black, leftMargin + 0.8, headerHeight)

                            Dim currName As String = Getname()
                            If currName.Length > 50 Then
                                currName = currName.Substring(0, 50)
                            End If
                            headerHeight = headerHeight + f.GetHeight(e.Graphics)
                            g.DrawString("Name: ", f, Brushes.Black, leftMargin, headerHeight)
                            g.DrawString(currName, f, Brushes.Black, leftMargin + 0.8, headerHeight)
                            g.DrawString("Category: ", f, Brushes.Black, leftMargin + 4.8, headerHeight)
                            g.DrawString(GetPartCatg(), f, Brushes.Black, leftMargin + 5.5, headerHeight)
                            headerHeight = headerHeight + f.GetHeight(e.Graphics)
                            g.DrawString("LA-Clinic: ", f, Brushes.Black, leftMargin, headerHeight)
                            g.DrawString(_presenter.CurrentFFLAID.ToString() & "-" & _presenter.CurrentFFClinicID.ToString(), f, Brushes.Black, leftMargin + 0.8, headerHeight)
                            g.DrawString(_bFPCAdd, f, Brushes.Black, leftMargin + 4.8, headerHeight)
                            headerHeight = headerHeight + f.GetHeight(e.Graphics)

                            g.DrawString("Age: ", f, Brushes.Black, leftMargin, headerHeight)
                            g.DrawString(_presenter.Participant.Age.ToString(), f, Brushes.Black, leftMargin + 0.8, headerHeight)
                            g.DrawString("Family ID: " & CStr(_presenter.CurrentBenefitFamily.FFFamilyID), f, Brushes.Black, leftMargin + 3.1, headerHeight)
                            g.DrawString("Phone: ", f, Brushes.Black, leftMargin + 4.8, headerHeight)
                            g.DrawString(GetPhone, f, Brushes.Black, leftMargin + 5.5, headerHeight)
                            headerHeight = headerHeight + f.GetHeight(e.Graphics)
                            g.DrawString("Address: ", f, Brushes.Black, leftMargin, headerHeight)
                            g.DrawString(GetAddr, f, Brushes.Black, leftMargin + 0.8, headerHeight)
                            headerHeight = headerHeight + f.GetHeight(e.Graphics)
                            Dim x As Integer = 0

                            If Not _presenter.CurrentPregnancy Is Nothing Then

                                If _infName.Count > 0 Then
                                    For x = 0 To _infName.Count - 1
                                        ' The infant fit test stops 0.3 inch above the footer
                                        ' image, while the other sections stop 0.2 inch above it.
                                        If headerHeight + 0.319417298 > (footerYPos - 0.3) Then
                                            NewPage = True
                                            e.HasMorePages = True
                                            nPageNo += 1
                                            _curr += 1
                                            If _presenter.FooterImage IsNot Nothing Then
                                                g.DrawImage(_presenter.FooterImage, footerXPos, footerYPos, footerImageWidth, footerImageHeight)
                                            End If

                                            Exit For
                                        Else
                                            e.HasMorePages = False
                                            NewPage = False
                                        End If

                                        If NewPage Then
                                            Dim eArgs As New System.Drawing.Printing.QueryPageSettingsEventArgs(e.PageSettings)
                                            Pd_QueryPageSettings(sender, eArgs)
                                            headerHeight = headerTextHeight
                                            If _presenter.HeaderImage IsNot Nothing Then
                                                g.DrawImage(_presenter.HeaderImage, leftMargin, topMargin, ImageWidth, ImageHeight)
                                            End If
                                            g.DrawString("WIC Program-BF PC Full Summary", fTitle, Brushes.Black, leftMargin + ImageWidth + 1, topMargin + 0.3)
                                            headerHeight = headerHeight + 1

                                        End If

                                        headerHeight = headerHeight + f.GetHeight(e.Graphics)
                                        g.DrawString("Infant's Name:", f, Brushes.Black, leftMargin, headerHeight)
                                        g.DrawString(CType(_infName(x), String), f, Brushes.Black, leftMargin + 1.2, headerHeight)
                                        g.DrawString("DOB:", f, Brushes.Black, leftMargin + 4.8, headerHeight)
                                        g.DrawString(CType(_DOB(x), String), f, Brushes.Black, leftMargin + 5.7, headerHeight)
                                        headerHeight = headerHeight + f.GetHeight(e.Graphics)
                                        g.DrawString("Weeks Gestation:", f, Brushes.Black, leftMargin, headerHeight)
                                        g.DrawString(CType(_weeksGestation(x), String), f, Brushes.Black, leftMargin + 1.2, headerHeight)
                                        g.DrawString("Birth Weight:", f, Brushes.Black, leftMargin + 4.8, headerHeight)
                                        g.DrawString(CType(_birthWeight(x), String), f, Brushes.Black, leftMargin + 5.7, headerHeight)

                                        headerHeight = headerHeight + f.GetHeight(e.Graphics)

                                    Next

                                Else
                                    headerHeight = headerHeight + f.GetHeight(e.Graphics)
                                    g.DrawString("Infant's Name:", f, Brushes.Black, leftMargin, headerHeight)
                                    g.DrawString("NA", f, Brushes.Black, leftMargin + 1.2, headerHeight)
                                    g.DrawString("DOB:", f, Brushes.Black, leftMargin + 4.8, headerHeight)
                                    g.DrawString("NA", f, Brushes.Black, leftMargin + 5.7, headerHeight)
                                    headerHeight = headerHeight + f.GetHeight(e.Graphics)
                                    g.DrawString("Weeks Gestation:", f, Brushes.Black, leftMargin, headerHeight)
                                    g.DrawString("NA", f, Brushes.Black, leftMargin + 1.2, headerHeight)
                                    g.DrawString("Birth Weight:", f, Brushes.Black, leftMargin + 4.8, headerHeight)
                                    g.DrawString("NA", f, Brushes.Black, leftMargin + 5.7, headerHeight)

                                    headerHeight = headerHeight + f.GetHeight(e.Graphics)
                                End If

                                g.PageUnit = System.Drawing.GraphicsUnit.Point
                                ' A divider 15 points below the last infant row, from 50 to 550
                                ' points. The unit returns to inches for the text that follows.
                                g.DrawLine(Pens.Black, 50, (headerHeight * 72) + 15, 550, (headerHeight * 72) + 15)
                                g.PageUnit = GraphicsUnit.Inch
                                headerHeight = headerHeight + (f.GetHeight(e.Graphics) * 2)
                                g.DrawString("Type Of Contact:", f2, Brushes.Black, leftMargin, headerHeight)
                                headerHeight = headerHeight + f.GetHeight(e.Graphics)
                            End If
                        End If
                        Dim contctCd As CodeController.Interface.BusinessEntities.cCode

                        ' Only codes with a non-empty long description are drawn. tmpvalcontact is
                        ' moved to each code before the fit test, so a code that does not fit is
                        ' the first one drawn on the next page. For example, with codes 0 to 8 and
                        ' an overflow at 6, the next page draws 6, 7 and 8.
                        For Each contctCd In _presenter.ActiveContactTypeCodes

                            If contctCd.LongDc.ToString() <> String.Empty Then

                                If _presenter.ActiveContactTypeCodes.IndexOf(contctCd) >= tmpvalcontact Then
                                    tmpvalcontact = _presenter.ActiveContactTypeCodes.IndexOf(contctCd)

                                    If headerHeight + 0.319417298 > (footerYPos - 0.2) Then
                                        NewPage = True
                                        e.HasMorePages = True
                                        nPageNo += 1
                                        _currcontact += 1
                                        If _presenter.FooterImage IsNot Nothing Then
                                            g.DrawImage(_presenter.FooterImage, footerXPos, footerYPos, footerImageWidth, footerImageHeight)

                                        End If
                                        ' The total comes from GetTotpages, which replays the
                                        ' layout with the same increments and limits.
                                        g.DrawString("Page " + (_currentIndex + 1).ToString + " of " + (GetTotpages()).ToString, f, Brushes.Black, leftMargin + 5.5, footerTextHeight)
                                        _currentIndex = _currentIndex + 1
                                        Exit Sub
                                    Else
                                        e.HasMorePages = False
                                        NewPage = False
                                    End If

                                    If NewPage Then
                                        Dim eArgs As New System.Drawing.Printing.QueryPageSettingsEventArgs(e.PageSettings)
                                        Pd_QueryPageSettings(sender, eArgs)
                                        headerHeight = headerTextHeight
                                        If _presenter.HeaderImage IsNot Nothing Then
                                            g.DrawImage(_presenter.HeaderImage, leftMargin, topMargin, ImageWidth, ImageHeight)
                                        End If
                                        g.DrawString("WIC Program-BF PC Full Summary", fTitle, Brushes.Black, leftMargin + ImageWidth + 1, topMargin + 0.3)
                                        headerHeight = headerHeight + 1

                                    End If

                                    ' _currcontact takes the index of the code just drawn, so any
                                    ' code past index 0 also keeps later pages from redrawing the
                                    ' participant header.
                                    _currcontact = _presenter.ActiveContactTypeCodes.IndexOf(contctCd)

                                    headerHeight = headerHeight + f.GetHeight(e.Graphics)
                                    g.PageUnit = System.Drawing.GraphicsUnit.Point

                                    ' A 10-point square drawn in point units at the left margin
                                    ' acts as the checkbox, and its label follows 0.2 inch to the
                                    ' right.
                                    g.DrawRectangle(Pens.Black, leftMargin * 72, headerHeight * 72, 10, 10)
                                    g.PageUnit = GraphicsUnit.Inch
                                    g.DrawString(contctCd.LongDc, f, Brushes.Black, leftMargin + 0.2, headerHeight)
                                    headerHeight = headerHeight + f.GetHeight(e.Graphics)
                                End If
                            End If
                        Next
                        headerHeight = headerHeight + f.GetHeight(e.Graphics)
                        g.DrawString("Prenatal Topics:", f2, Brushes.Black, leftMargin, headerHeight)

                        headerHeight = headerHeight + f.GetHeight(e.Graphics)

                    End If

                    ' Topic lists are rebuilt from SACSDataset on every page call. Only rows
                    ' with Status "A" are kept. DocTypeCd "POST" goes to the postpartum list,
                    ' and every other active type goes to the prenatal list.
                    bfpcDocTypes = _presenter.SACSDataset
                    For Each docType As BFPCController.Interface.BusinessEntities.cBFPCDocType In bfpcDocTypes
                        If docType.Status = "A" Then
                            If docType.DocTypeCd = "POST" Then
                                postnatal.Add(docType)
                            Else
                                prenatal.Add(docType)
                            End If
                        End If
                    Next

                    If Not prenatal Is Nothing Then
                        If prenatal.Count > 0 Then

                            ' preval resumes the prenatal list the same way tmpvalcontact does.
                            ' Topics need 0.638834596 of room before the limit, twice the
                            ' 0.319417298 used for contact types.
                            For Each currPrenatal As BFPCController.Interface.BusinessEntities.cBFPCDocType In prenatal
                                If currPrenatal.NameWithYield.ToString() <> String.Empty Then
                                    If prenatal.IndexOf(currPrenatal) >= preval Then
                                        preval = prenatal.IndexOf(currPrenatal)

                                        If headerHeight + 0.638834596 > (footerYPos - 0.2) Then
                                            NewPage = True
                                            e.HasMorePages = True
                                            nPageNo += 1
                                            _currPre += 1
                                            If _presenter.FooterImage IsNot Nothing Then
                                                g.DrawImage(_presenter.FooterImage, footerXPos, footerYPos, footerImageWidth, footerImageHeight)

                                            End If
                                            g.DrawString("Page " + (_currentIndex + 1).ToString + " of " + (GetTotpages()).ToString, f, Brushes.Black, leftMargin + 5.5, footerTextHeight)
                                            _currentIndex = _currentIndex + 1
                                            Exit Sub
                                        Else
                                            e.HasMorePages = False
                                            NewPage = False
                                        End If

                                        If NewPage Then
                                            Dim eArgs As New System.Drawing.Printing.QueryPageSettingsEventArgs(e.PageSettings)
                                            Pd_QueryPageSettings(sender, eArgs)
                                            headerHeight = headerTextHeight
                                            If _presenter.HeaderImage IsNot Nothing Then
                                                g.DrawImage(_presenter.HeaderImage, leftMargin, topMargin, ImageWidth, ImageHeight)
                                            End If
                                            g.DrawString("WIC Program-BF PC Full Summary", fTitle, Brushes.Black, leftMargin + ImageWidth + 1, topMargin + 0.3)
                                            headerHeight = headerHeight + 1

                                        End If

                                        headerHeight = headerHeight + f.GetHeight(e.Graphics)
                                        g.PageUnit = System.Drawing.GraphicsUnit.Point

                                        g.DrawRectangle(Pens.Black, leftMargin * 72, headerHeight * 72, 10, 10)
                                        g.PageUnit = GraphicsUnit.Inch

                                        g.DrawString(currPrenatal.NameWithYield, f, Brushes.Black, leftMargin + 0.2, headerHeight)
                                        headerHeight = headerHeight + f.GetHeight(e.Graphics)
                                    End If
                                End If
                            Next
                        End If

                    End If
                    headerHeight = headerHeight + f.GetHeight(e.Graphics)
                    g.DrawString("Postpartum Topics:", f2, Brushes.Black, leftMargin, headerHeight)

                    headerHeight = headerHeight + f.GetHeight(e.Graphics)

                End If
                ' The topic lists are cleared and rebuilt here because a page that resumes at
                ' postpartum topics skipped the earlier build. Clearing first avoids duplicates on
                ' pages where that build did run.
                bfpcDocTypes = _presenter.SACSDataset

                postnatal.Clear()
                prenatal.Clear()
                For Each docType As BFPCController.Interface.BusinessEntities.cBFPCDocType In bfpcDocTypes

                    If docType.Status = "A" Then
                        If docType.DocTypeCd = "POST" Then
                            postnatal.Add(docType)
                        Else
                            prenatal.Add(docType)
                        End If
                    End If

                Next
                If Not postnatal Is Nothing Then
                    If postnatal.Count > 0 Then

                        For Each currPost As BFPCController.Interface.BusinessEntities.cBFPCDocType In postnatal
                            If currPost.NameWithYield.ToString() <> String.Empty Then
                                ' postval resumes the postpartum list. An overflow sets _currPost,
                                ' so the next page starts directly with the remaining postpartum
                                ' topics.
                                If postnatal.IndexOf(currPost) >= postval Then
                                    postval = postnatal.IndexOf(currPost)

                                    If headerHeight + 0.638834596 > (footerYPos - 0.2) Then
                                        NewPage = True
                                        e.HasMorePages = True
                                        nPageNo += 1
                                        _currPost += 1
                                        If _presenter.FooterImage IsNot Nothing Then
                                            g.DrawImage(_presenter.FooterImage, footerXPos, footerYPos, footerImageWidth, footerImageHeight)

                                        End If
                                        g.DrawString("Page " + (_currentIndex + 1).ToString + " of " + (GetTotpages()).ToString, f, Brushes.Black, leftMargin + 5.5, footerTextHeight)
                                        _currentIndex = _currentIndex + 1
                                        Exit Sub
                                    Else
                                        e.HasMorePages = False
                                        NewPage = False
                                    End If

                                    If NewPage Then
                                        Dim eArgs As New System.Drawing.Printing.QueryPageSettingsEventArgs(e.PageSettings)
                                        PrintDocument_QueryPageSettings(sender, eArgs)
                                        headerHeight = headerTextHeight
                                        If _presenter.HeaderImage IsNot Nothing Then
                                            g.DrawImage(_presenter.HeaderImage, leftMargin, topMargin, ImageWidth, ImageHeight)
                                        End If

                                        g.DrawString("WIC Program-BF PC Full Summary", fTitle, Brushes.Black, leftMargin + ImageWidth + 1, topMargin + 0.3)
                                        headerHeight = headerHeight + 1
                                    End If

                                    headerHeight = headerHeight + f.GetHeight(e.Graphics)
                                    g.PageUnit = System.Drawing.GraphicsUnit.Point

                                    g.DrawRectangle(Pens.Black, leftMargin * 72, headerHeight * 72, 10, 10)
                                    g.PageUnit = GraphicsUnit.Inch

                                    g.DrawString(currPost.NameWithYield, f, Brushes.Black, leftMargin + 0.2, headerHeight)
                                    headerHeight = headerHeight + f.GetHeight(e.Graphics)
                                End If
                            End If
                        Next
                    End If

                End If
                headerHeight = headerHeight + f.GetHeight(e.Graphics)
                g.DrawString("Notes:", f2, Brushes.Black, leftMargin, headerHeight)
                headerHeight = headerHeight + f.GetHeight(e.Graphics)
            End If
            Dim m As Integer = 0

            For m = 0 To 4
                If m >= lineval Then
                    lineval = m
                    If headerHeight + 0.319417298 > (footerYPos - 0.2) Then
                        NewPage = True
                        e.HasMorePages = True
                        nPageNo += 1
                        _currline += 1
                        If _presenter.FooterImage IsNot Nothing Then
                            g.DrawImage(_presenter.FooterImage, footerXPos, footerYPos, footerImageWidth, footerImageHeight)

                        End If
                        g.DrawString("Page " + (_currentIndex + 1).ToString + " of " + (GetTotpages()).ToString, f, Brushes.Black, leftMargin + 5.5, footerTextHeight)
                        _currentIndex = _currentIndex + 1
                        Exit Sub
                    Else
                        e.HasMorePages = False
                        NewPage = False
                    End If

                    If NewPage Then
                        Dim eArgs As New System.Drawing.Printing.QueryPageSettingsEventArgs(e.PageSettings)
                        PrintDocument_QueryPageSettings(sender, eArgs)
                        headerHeight = headerTextHeight
                        If _presenter.HeaderImage IsNot Nothing Then
                            g.DrawImage(_presenter.HeaderImage, leftMargin, topMargin, ImageWidth, ImageHeight)
                        End If

                        g.DrawString("WIC Program-BF PC Full Summary", fTitle, Brushes.Black, leftMargin + ImageWidth + 1, topMargin + 0.3)
                        headerHeight = headerHeight + 1
                    End If
                    g.PageUnit = System.Drawing.GraphicsUnit.Point
                    g.DrawLine(Pens.Black, 50, (headerHeight * 72) + 15, 550, (headerHeight * 72) + 15)
                    g.PageUnit = GraphicsUnit.Inch
                    headerHeight = headerHeight + f.GetHeight(e.Graphics)
                    headerHeight = headerHeight + f.GetHeight(e.Graphics)

                End If


            Next
            ' The closing rows need 0.638834596 of room. If there is less, _contact is set and the
            ' next page carries only the header and these rows.
            If headerHeight + 0.638834596 > (footerYPos - 0.2) Then
                NewPage = True
                e.HasMorePages = True
                nPageNo += 1
                _contact += 1
                If _presenter.FooterImage IsNot Nothing Then
                    g.DrawImage(_presenter.FooterImage, footerXPos, footerYPos, footerImageWidth, footerImageHeight)

                End If
                g.DrawString("Page " + (_currentIndex + 1).ToString + " of " + (GetTotpages()).ToString, f, Brushes.Black, leftMargin + 5.5, footerTextHeight)
                _currentIndex = _currentIndex + 1
                Exit Sub
            Else
                e.HasMorePages = False
                NewPage = False
            End If

            If NewPage Then
                Dim eArgs As New System.Drawing.Printing.QueryPageSettingsEventArgs(e.PageSettings)
                PrintDocument_QueryPageSettings(sender, eArgs)
                headerHeight = headerTextHeight
                If _presenter.HeaderImage IsNot Nothing Then
                    g.DrawImage(_presenter.HeaderImage, leftMargin, topMargin, ImageWidth, ImageHeight)
                End If

                g.DrawString("WIC Program-BF PC Full Summary", fTitle, Brushes.Black, leftMargin + ImageWidth + 1, topMargin + 0.3)
                headerHeight = headerHeight + 1
            End If

        End If
        headerHeight = headerHeight + f.GetHeight(e.Graphics)
        ' A fill-in line from 100 points right of the left margin to X 400 points, 15 points below
        ' the text.
        g.DrawString("Next Contact Date:", f2, Brushes.Black, leftMargin, headerHeight)
        g.PageUnit = System.Drawing.GraphicsUnit.Point
        g.DrawLine(Pens.Black, (leftMargin * 72) + 100, (headerHeight * 72) + 15, 400, (headerHeight * 72) + 15)
        g.PageUnit = GraphicsUnit.Inch

        headerHeight = headerHeight + f.GetHeight(e.Graphics)
        headerHeight = headerHeight + f.GetHeight(e.Graphics)
        g.DrawString("Term from Program:", f2, Brushes.Black, leftMargin, headerHeight)
        g.DrawString("Yes", f2, Brushes.Black, leftMargin + 1.8, headerHeight)
        g.DrawString("No", f2, Brushes.Black, leftMargin + 2.4, headerHeight)
        headerHeight = headerHeight + f.GetHeight(e.Graphics)

        If _presenter.FooterImage IsNot Nothing Then
            g.DrawImage(_presenter.FooterImage, footerXPos, footerYPos, footerImageWidth, footerImageHeight)
        End If

        g.DrawString("Page " + (_currentIndex + 1).ToString + " of " + (GetTotpages()).ToString, f, Brushes.Black, leftMargin + 5.5, footerTextHeight)
        _currentIndex = _currentIndex + 1

        ' Make sure we clean up after ourselves
        g = Nothing
    End Sub
    ''' <summary>
    ''' Resets _curr and NewPage for each visit-form job. The section counters and resume marks are
    ''' reset by the click handler instead.
    ''' </summary>
    Private Sub Pd_BeginPrint(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles pdvisit.BeginPrint

        _curr = 0
        NewPage = True

    End Sub
    ''' <summary>
    ''' Uses the same margins as the summary document, in hundredths of an inch.
    ''' </summary>
    Private Sub Pd_QueryPageSettings(ByVal sender As Object, _
    ByVal e As System.Drawing.Printing.QueryPageSettingsEventArgs) Handles pdvisit.QueryPageSettings
        Dim pageMargins As Margins = e.PageSettings.Margins
        pageMargins.Top = 75
        pageMargins.Bottom = 75
        pageMargins.Right = 60
        pageMargins.Left = 65
    End Sub

    ''' <summary>
    ''' Replays the visit-form layout with fixed increments to predict its page count. The height
    ''' starts at 2.79854369 and restarts at 2 on a new page whenever the next item would pass 9.3.
    ''' The sections follow Pd_PrintPage: infants at three increments each, contact types with text
    ''' at two each, prenatal and postpartum topics at two each tested against four, five note
    ''' lines, then the closing rows. The result is returned as Object, since no return type is
    ''' declared.
    ''' </summary>
    Public Function GetTotpages()

        visittotalpageno = 1
        Dim runningHeight As Decimal = 2.79854369D

        Dim bfpcDocTypes As ClientList(Of BFPCController.Interface.BusinessEntities.cBFPCDocType)
        Dim prenatal As New ClientList(Of BFPCController.Interface.BusinessEntities.cBFPCDocType)
        Dim postnatal As New ClientList(Of BFPCController.Interface.BusinessEntities.cBFPCDocType)
        If Not _presenter.CurrentPregnancy Is Nothing AndAlso _presenter.CurrentPregnancy.cInfantBornList.Count > 0 Then
            For Each infant As ClinicServicesDataModule.Interface.BusinessEntities.cInfantBorn In _presenter.CurrentPregnancy.cInfantBornList
                If (runningHeight + 0.319417298) > 9.3 Then
                    visittotalpageno += 1
                    runningHeight = 2
                End If
                runningHeight = runningHeight + 0.159708649
                runningHeight = runningHeight + 0.159708649
                runningHeight = runningHeight + 0.159708649
            Next
        Else
            runningHeight = runningHeight + 0.159708649
            runningHeight = runningHeight + 0.159708649
        End If
        ' For example, with no pregnancy or no infants the height reaches 2.79854369 + 2 ×
        ' 0.159708649 + 0.638834596 = 3.756795584 before the contact types.
        runningHeight = runningHeight + 0.638834596

        Dim contcd As CodeController.Interface.BusinessEntities.cCode

        For Each contcd In _presenter.ActiveContactTypeCodes
            If contcd.LongDc.ToString() <> String.Empty Then
                If (runningHeight + 0.319417298) > 9.3 Then
                    visittotalpageno += 1
                    runningHeight = 2
                End If
                runningHeight = runningHeight + 0.159708649
                runningHeight = runningHeight + 0.159708649
            End If
        Next

        runningHeight = runningHeight + 0.159708649
        runningHeight = runningHeight + 0.159708649
        bfpcDocTypes = _presenter.SACSDataset
        For Each docType As BFPCController.Interface.BusinessEntities.cBFPCDocType In bfpcDocTypes

            If docType.Status = "A" Then
                If docType.DocTypeCd = "POST" Then
                    postnatal.Add(docType)
                Else
                    prenatal.Add(docType)
                End If
            End If


        Next
        If Not prenatal Is Nothing Then
            If prenatal.Count > 0 Then

                For Each currPrenatal As BFPCController.Interface.BusinessEntities.cBFPCDocType In prenatal
                    If currPrenatal.NameWithYield.ToString() <> String.Empty Then
                        If (runningHeight + 0.638834596) > 9.3 Then
                            visittotalpageno += 1
                            runningHeight = 2
                        End If
                        runningHeight = runningHeight + 0.159708649
                        runningHeight = runningHeight + 0.159708649
                    End If
                Next
            End If
        End If
        runningHeight = runningHeight + 0.159708649
        runningHeight = runningHeight + 0.159708649
        If Not postnatal Is Nothing Then
            If postnatal.Count > 0 Then
                For Each currPost As BFPCController.Interface.BusinessEntities.cBFPCDocType In postnatal
                    If currPost.NameWithYield.ToString() <> String.Empty Then

                        If (runningHeight + 0.638834596) > 9.3 Then
                            visittotalpageno += 1
                            runningHeight = 2
                        End If
                        runningHeight = runningHeight + 0.159708649
                        runningHeight = runningHeight + 0.159708649
                    End If
                Next
            End If
        End If
        runningHeight = runningHeight + 0.159708649
        runningHeight = runningHeight + 0.159708649
        Dim x As Integer = 0
        For x = 0 To 4

            If (runningHeight + 0.319417298) > 9.3 Then
                visittotalpageno += 1
                runningHeight = 2
            End If
            runningHeight = runningHeight + 0.159708649
            runningHeight = runningHeight + 0.159708649


        Next

        ' The closing rows get one fit test followed by four increments. Those last additions do
        ' not change the returned count.
        If (runningHeight + 0.319417298) > 9.3 Then
            visittotalpageno += 1
            runningHeight = 2
        End If
        runningHeight = runningHeight + 0.159708649
        runningHeight = runningHeight + 0.159708649
        runningHeight = runningHeight + 0.159708649
        runningHeight = runningHeight + 0.159708649

        Return visittotalpageno

    End Function

End Class
