<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BreastFeedingPeerCounseling
    Inherits TALMEBEX.ClinicServicesDataModule.BaseClass_ParticipantHeader_Navigator_Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.bsPregnancy = New TALMEBEX.Infrastructure.Control.WICBindingSource(Me.components)
        Me.lblContactDate = New System.Windows.Forms.Label()
        Me.bsBFPCContact = New TALMEBEX.Infrastructure.Control.WICBindingSource(Me.components)
        Me.lblPeerCounselor = New System.Windows.Forms.Label()
        Me.cboPeerCounselor = New TALMEBEX.Infrastructure.Control.WICComboBox()
        Me.cboContactType = New TALMEBEX.Infrastructure.Control.WICComboBox()
        Me.lblContactType = New System.Windows.Forms.Label()
        Me.btnSummary = New System.Windows.Forms.Button()
        Me.lblNotes = New System.Windows.Forms.Label()
        Me.txtNotes = New System.Windows.Forms.TextBox()
        Me.extbase = New TALMEBEX.Infrastructure.Control.WICExtender(Me.components)
        Me.lblPrenatal = New System.Windows.Forms.Label()
        Me.lblPostpartum = New System.Windows.Forms.Label()
        Me.lblProgramExit = New System.Windows.Forms.Label()
        Me.lblNextContactDate = New System.Windows.Forms.Label()
        Me.chklstPrenatal = New TALMEBEX.Infrastructure.Control.WICCheckedListBox()
        Me.chklstPostPartum = New TALMEBEX.Infrastructure.Control.WICCheckedListBox()
        Me.baseNavigatorPreg = New TALMEBEX.Infrastructure.Control.NavigatorUserControl()
        Me.bsAllTypeCd = New System.Windows.Forms.BindingSource(Me.components)
        Me.pnlTopics = New System.Windows.Forms.Panel()
        Me.dtmContactDate = New TALMEBEX.Infrastructure.Control.WICDateTimePicker()
        Me.hpHelp = New System.Windows.Forms.HelpProvider()
        Me.dtmProgramExitDate = New TALMEBEX.Infrastructure.Control.WICDateTimePicker()
        Me.dtmNextContactDate = New TALMEBEX.Infrastructure.Control.WICDateTimePicker()
        CType(Me.bsParticipant, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlHeader.SuspendLayout()
        CType(Me.bsPregnancy, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsBFPCContact, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsAllTypeCd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'extBase
        '
        Me.extbase.SetNeverResize(Me.lblCategory, False)
        Me.extbase.SetRequired(Me.lblCategory, False)
        Me.extbase.SetNeverResize(Me.lblCategoryData, False)
        Me.extbase.SetRequired(Me.lblCategoryData, False)
        Me.extbase.SetNeverResize(Me.lblBFDescriptionData, False)
        Me.extbase.SetRequired(Me.lblBFDescriptionData, False)
        Me.extbase.SetNeverResize(Me.lblFMInd, False)
        Me.extbase.SetRequired(Me.lblFMInd, False)
        Me.ttpLabels.SetToolTip(Me.lblFMInd, "Farmers' Market Eligible")
        Me.extbase.SetNeverResize(Me.lblFosterInd, False)
        Me.extbase.SetRequired(Me.lblFosterInd, False)
        Me.ttpLabels.SetToolTip(Me.lblFosterInd, "Foster Child")
        Me.extbase.SetNeverResize(Me.lblHighRiskInd, False)
        Me.extbase.SetRequired(Me.lblHighRiskInd, False)
        Me.ttpLabels.SetToolTip(Me.lblHighRiskInd, "High Risk")
        Me.extbase.SetNeverResize(Me.lblSpecialNeedsInd, False)
        Me.extbase.SetRequired(Me.lblSpecialNeedsInd, False)
        Me.ttpLabels.SetToolTip(Me.lblSpecialNeedsInd, "Special Needs")
        Me.extbase.SetNeverResize(Me.lblInterpreterInd, False)
        Me.extbase.SetRequired(Me.lblInterpreterInd, False)
        Me.ttpLabels.SetToolTip(Me.lblInterpreterInd, "Interpreter Needed")
        Me.extbase.SetNeverResize(Me.lblBreastPumpInd, False)
        Me.extbase.SetRequired(Me.lblBreastPumpInd, False)
        Me.extbase.SetNeverResize(Me.lblBloodWorkInd, False)
        Me.extbase.SetRequired(Me.lblBloodWorkInd, False)
        Me.extbase.SetNeverResize(Me.lblMiscarriageInd, False)
        Me.extbase.SetRequired(Me.lblMiscarriageInd, False)
        Me.ttpLabels.SetToolTip(Me.lblMiscarriageInd, "Miscarriage")
        Me.extbase.SetNeverResize(Me.lblDOB, False)
        Me.extbase.SetRequired(Me.lblDOB, False)
        Me.extbase.SetNeverResize(Me.lblDOBData, False)
        Me.extbase.SetRequired(Me.lblDOBData, False)
        Me.extbase.SetNeverResize(Me.lblGAA, False)
        Me.extbase.SetRequired(Me.lblGAA, False)
        Me.extbase.SetNeverResize(Me.lblGAAData, False)
        Me.extbase.SetRequired(Me.lblGAAData, False)
        Me.extbase.SetNeverResize(Me.lblWeeksGest, False)
        Me.extbase.SetRequired(Me.lblWeeksGest, False)
        Me.extbase.SetNeverResize(Me.lblWeeksGestData, False)
        Me.extbase.SetRequired(Me.lblWeeksGestData, False)
        Me.extbase.SetNeverResize(Me.lblWICStatus, False)
        Me.extbase.SetRequired(Me.lblWICStatus, False)
        Me.extbase.SetNeverResize(Me.lblWICStatusData, False)
        Me.extbase.SetRequired(Me.lblWICStatusData, False)
        Me.extbase.SetNeverResize(Me.lblCertEnd, False)
        Me.extbase.SetRequired(Me.lblCertEnd, False)
        Me.extbase.SetNeverResize(Me.lblCertEndData, False)
        Me.extbase.SetRequired(Me.lblCertEndData, False)
        Me.extbase.SetNeverResize(Me.lblLastFB, False)
        Me.extbase.SetRequired(Me.lblLastFB, False)
        Me.extbase.SetNeverResize(Me.lblLastFBData, False)
        Me.extbase.SetRequired(Me.lblLastFBData, False)
        Me.extbase.SetNeverResize(Me.lblEDD, False)
        Me.extbase.SetRequired(Me.lblEDD, False)
        Me.extbase.SetNeverResize(Me.lblAgeData, False)
        Me.extbase.SetRequired(Me.lblAgeData, False)
        Me.extbase.SetNeverResize(Me.lblEDDData, False)
        Me.extbase.SetRequired(Me.lblEDDData, False)
        '
        'baseNavigatorUserControl
        '
        Me.baseNavigatorUserControl.Location = New System.Drawing.Point(0, 125)
        Me.baseNavigatorUserControl.NavigatorAddIsEnabled = False
        Me.baseNavigatorUserControl.NavigatorAddIsUsed = True
        Me.baseNavigatorUserControl.NavigatorDeleteIsEnabled = False
        Me.baseNavigatorUserControl.NavigatorDeleteIsUsed = True
        Me.baseNavigatorUserControl.NavigatorEditIsEnabled = False
        Me.baseNavigatorUserControl.NavigatorEditIsUsed = True
        Me.baseNavigatorUserControl.NavigatorLabelText = "Record Date"
        Me.baseNavigatorUserControl.TabIndex = 11
        '
        'pnlHeader
        '
        Me.pnlHeader.Controls.Add(Me.pnlTopics)
        Me.pnlHeader.Controls.SetChildIndex(Me.pnlTopics, 0)
        Me.pnlHeader.Controls.SetChildIndex(Me.lblGAAData, 0)
        Me.pnlHeader.Controls.SetChildIndex(Me.lblGAA, 0)
        Me.pnlHeader.Controls.SetChildIndex(Me.bngPrimary, 0)
        Me.pnlHeader.Controls.SetChildIndex(Me.lblCategory, 0)
        Me.pnlHeader.Controls.SetChildIndex(Me.lblLastFB, 0)
        Me.pnlHeader.Controls.SetChildIndex(Me.lblDOB, 0)
        Me.pnlHeader.Controls.SetChildIndex(Me.lblWICStatus, 0)
        Me.pnlHeader.Controls.SetChildIndex(Me.lblWICStatusData, 0)
        Me.pnlHeader.Controls.SetChildIndex(Me.lblCertEnd, 0)
        Me.pnlHeader.Controls.SetChildIndex(Me.lblCertEndData, 0)
        Me.pnlHeader.Controls.SetChildIndex(Me.lblLastFBData, 0)
        Me.pnlHeader.Controls.SetChildIndex(Me.lblEDDData, 0)
        Me.pnlHeader.Controls.SetChildIndex(Me.lblFMInd, 0)
        Me.pnlHeader.Controls.SetChildIndex(Me.lblFosterInd, 0)
        Me.pnlHeader.Controls.SetChildIndex(Me.lblHighRiskInd, 0)
        Me.pnlHeader.Controls.SetChildIndex(Me.lblInterpreterInd, 0)
        Me.pnlHeader.Controls.SetChildIndex(Me.lblSpecialNeedsInd, 0)
        Me.pnlHeader.Controls.SetChildIndex(Me.lblBreastPumpInd, 0)
        Me.pnlHeader.Controls.SetChildIndex(Me.lblBloodWorkInd, 0)
        Me.pnlHeader.Controls.SetChildIndex(Me.lblCategoryData, 0)
        Me.pnlHeader.Controls.SetChildIndex(Me.lblDOBData, 0)
        Me.pnlHeader.Controls.SetChildIndex(Me.lblMiscarriageInd, 0)
        Me.pnlHeader.Controls.SetChildIndex(Me.lblBFDescriptionData, 0)
        Me.pnlHeader.Controls.SetChildIndex(Me.lblEDD, 0)
        Me.pnlHeader.Controls.SetChildIndex(Me.lblAgeData, 0)
        Me.pnlHeader.Controls.SetChildIndex(Me.lblWeeksGest, 0)
        Me.pnlHeader.Controls.SetChildIndex(Me.lblWeeksGestData, 0)
        '
        'lblmodifiedDate
        '
        Me.lblmodifiedDate.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsBFPCContact, "LocalModifiedDate", True))
        Me.lblmodifiedDate.Location = New System.Drawing.Point(690, 502)
        Me.extbase.SetNeverResize(Me.lblmodifiedDate, False)
        Me.extbase.SetRequired(Me.lblmodifiedDate, False)
        '
        'lblModifiedUser
        '
        Me.lblModifiedUser.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsBFPCContact, "ModifiedUserName", True))
        Me.lblModifiedUser.Location = New System.Drawing.Point(10, 502)
        Me.extbase.SetNeverResize(Me.lblModifiedUser, False)
        Me.extbase.SetRequired(Me.lblModifiedUser, False)
        '
        'txtFocus
        '
        Me.extbase.SetCanBeNegative(Me.txtFocus, False)
        Me.extbase.SetIntegerLength(Me.txtFocus, CType(0, Byte))
        Me.txtFocus.TabIndex = 0
        Me.extbase.SetValueType(Me.txtFocus, TALMEBEX.Infrastructure.Control.AcceptedType.Unknown)
        '
        'bsPregnancy
        '
        Me.bsPregnancy.AllowNew = True
        Me.bsPregnancy.DataMember = "cPregnancyList"
        Me.bsPregnancy.DataSource = GetType(TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities.cParticipant)
        '
        'lblContactDate
        '
        Me.lblContactDate.AutoSize = True
        Me.lblContactDate.Location = New System.Drawing.Point(133, 164)
        Me.lblContactDate.Name = "lblContactDate"
        Me.extbase.SetNeverResize(Me.lblContactDate, False)
        Me.extbase.SetRequired(Me.lblContactDate, False)
        Me.lblContactDate.Size = New System.Drawing.Size(71, 13)
        Me.lblContactDate.TabIndex = 17
        Me.lblContactDate.Text = "Contact Date"
        Me.lblContactDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblContactDate.UseMnemonic = False
        '
        'bsBFPCContact
        '
        Me.bsBFPCContact.AllowNew = True
        Me.bsBFPCContact.DataMember = "cBFPCContactList"
        Me.bsBFPCContact.DataSource = Me.bsPregnancy
        '
        'lblPeerCounselor
        '
        Me.lblPeerCounselor.AutoSize = True
        Me.lblPeerCounselor.Location = New System.Drawing.Point(126, 190)
        Me.lblPeerCounselor.Name = "lblPeerCounselor"
        Me.extbase.SetNeverResize(Me.lblPeerCounselor, False)
        Me.extbase.SetRequired(Me.lblPeerCounselor, False)
        Me.lblPeerCounselor.Size = New System.Drawing.Size(80, 13)
        Me.lblPeerCounselor.TabIndex = 16
        Me.lblPeerCounselor.Text = "Peer Counselor"
        Me.lblPeerCounselor.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblPeerCounselor.UseMnemonic = False
        '
        'cboPeerCounselor
        '
        Me.cboPeerCounselor.AllowNull = False
        Me.cboPeerCounselor.DataBindings.Add(New System.Windows.Forms.Binding("SelectedValue", Me.bsBFPCContact, "BFPC_ID", True))
        Me.cboPeerCounselor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPeerCounselor.DropDownWidth = 181
        Me.cboPeerCounselor.FormattingEnabled = True
        Me.cboPeerCounselor.Location = New System.Drawing.Point(215, 186)
        Me.cboPeerCounselor.MyActiveList = Nothing
        Me.cboPeerCounselor.MyList = Nothing
        Me.cboPeerCounselor.Name = "cboPeerCounselor"
        Me.cboPeerCounselor.ReadOnly = False
        Me.cboPeerCounselor.Size = New System.Drawing.Size(181, 21)
        Me.cboPeerCounselor.TabIndex = 2
        Me.cboPeerCounselor.Type = TALMEBEX.Infrastructure.Control.AcceptedType.Unknown
        '
        'cboContactType
        '
        Me.cboContactType.AllowNull = False
        Me.cboContactType.DataBindings.Add(New System.Windows.Forms.Binding("SelectedValue", Me.bsBFPCContact, "ContactTypeCd", True))
        Me.cboContactType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboContactType.DropDownWidth = 181
        Me.cboContactType.FormattingEnabled = True
        Me.cboContactType.Location = New System.Drawing.Point(215, 213)
        Me.cboContactType.MyActiveList = Nothing
        Me.cboContactType.MyList = Nothing
        Me.cboContactType.Name = "cboContactType"
        Me.cboContactType.ReadOnly = False
        Me.cboContactType.Size = New System.Drawing.Size(181, 21)
        Me.cboContactType.TabIndex = 3
        Me.cboContactType.Type = TALMEBEX.Infrastructure.Control.AcceptedType.Unknown
        '
        'lblContactType
        '
        Me.lblContactType.AutoSize = True
        Me.lblContactType.Location = New System.Drawing.Point(121, 217)
        Me.lblContactType.Name = "lblContactType"
        Me.extbase.SetNeverResize(Me.lblContactType, False)
        Me.extbase.SetRequired(Me.lblContactType, False)
        Me.lblContactType.Size = New System.Drawing.Size(85, 13)
        Me.lblContactType.TabIndex = 8
        Me.lblContactType.Text = "Type of Contact"
        Me.lblContactType.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblContactType.UseMnemonic = False
        '
        'btnSummary
        '
        Me.btnSummary.Location = New System.Drawing.Point(12, 207)
        Me.btnSummary.Name = "btnSummary"
        Me.btnSummary.Size = New System.Drawing.Size(75, 23)
        Me.btnSummary.TabIndex = 11
        Me.btnSummary.Text = "S&ummary"
        Me.btnSummary.UseVisualStyleBackColor = True
        '
        'lblNotes
        '
        Me.lblNotes.AutoSize = True
        Me.lblNotes.Location = New System.Drawing.Point(27, 383)
        Me.lblNotes.Name = "lblNotes"
        Me.extbase.SetNeverResize(Me.lblNotes, False)
        Me.extbase.SetRequired(Me.lblNotes, False)
        Me.lblNotes.Size = New System.Drawing.Size(35, 13)
        Me.lblNotes.TabIndex = 13
        Me.lblNotes.Text = "Notes"
        Me.lblNotes.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblNotes.UseMnemonic = False
        '
        'txtNotes
        '
        Me.extbase.SetCanBeNegative(Me.txtNotes, False)
        Me.txtNotes.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsBFPCContact, "Notes", True))
        Me.extbase.SetIntegerLength(Me.txtNotes, CType(0, Byte))
        Me.txtNotes.Location = New System.Drawing.Point(70, 383)
        Me.txtNotes.MaxLength = 4000
        Me.txtNotes.Multiline = True
        Me.txtNotes.Name = "txtNotes"
        Me.txtNotes.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtNotes.Size = New System.Drawing.Size(679, 110)
        Me.txtNotes.TabIndex = 8
        Me.extbase.SetValueType(Me.txtNotes, TALMEBEX.Infrastructure.Control.AcceptedType.Unknown)
        '
        'lblPrenatal
        '
        Me.lblPrenatal.AutoSize = True
        Me.lblPrenatal.Location = New System.Drawing.Point(71, 238)
        Me.lblPrenatal.Name = "lblPrenatal"
        Me.extbase.SetNeverResize(Me.lblPrenatal, False)
        Me.extbase.SetRequired(Me.lblPrenatal, False)
        Me.lblPrenatal.Size = New System.Drawing.Size(80, 13)
        Me.lblPrenatal.TabIndex = 404
        Me.lblPrenatal.Text = "Prenatal Topics"
        Me.lblPrenatal.UseMnemonic = False
        '
        'lblPostpartum
        '
        Me.lblPostpartum.AutoSize = True
        Me.lblPostpartum.Location = New System.Drawing.Point(415, 239)
        Me.lblPostpartum.Name = "lblPostpartum"
        Me.extbase.SetNeverResize(Me.lblPostpartum, False)
        Me.extbase.SetRequired(Me.lblPostpartum, False)
        Me.lblPostpartum.Size = New System.Drawing.Size(95, 13)
        Me.lblPostpartum.TabIndex = 406
        Me.lblPostpartum.Text = "Postpartum Topics"
        Me.lblPostpartum.UseMnemonic = False
        '
        'lblProgramExit
        '
        Me.lblProgramExit.AutoSize = True
        Me.lblProgramExit.Location = New System.Drawing.Point(449, 192)
        Me.lblProgramExit.Name = "lblProgramExit"
        Me.extbase.SetNeverResize(Me.lblProgramExit, False)
        Me.extbase.SetRequired(Me.lblProgramExit, False)
        Me.lblProgramExit.Size = New System.Drawing.Size(137, 13)
        Me.lblProgramExit.TabIndex = 410
        Me.lblProgramExit.Text = "Date Exited BF PC Program"
        Me.lblProgramExit.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblProgramExit.UseMnemonic = False
        '
        'lblNextContactDate
        '
        Me.lblNextContactDate.AutoSize = True
        Me.lblNextContactDate.Location = New System.Drawing.Point(487, 164)
        Me.lblNextContactDate.Name = "lblNextContactDate"
        Me.extbase.SetNeverResize(Me.lblNextContactDate, False)
        Me.extbase.SetRequired(Me.lblNextContactDate, False)
        Me.lblNextContactDate.Size = New System.Drawing.Size(97, 13)
        Me.lblNextContactDate.TabIndex = 409
        Me.lblNextContactDate.Text = "Next Contact Date"
        Me.lblNextContactDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblNextContactDate.UseMnemonic = False
        '
        'chklstPrenatal
        '
        Me.chklstPrenatal.CheckedMember = Nothing
        Me.chklstPrenatal.CheckOnClick = True
        Me.chklstPrenatal.DisplayMember = Nothing
        Me.chklstPrenatal.DisplayMemberOnSelected = Nothing
        Me.chklstPrenatal.FormattingEnabled = True
        Me.chklstPrenatal.Location = New System.Drawing.Point(70, 254)
        Me.chklstPrenatal.Name = "chklstPrenatal"
        Me.chklstPrenatal.ReadOnly = False
        Me.chklstPrenatal.Size = New System.Drawing.Size(335, 124)
        Me.chklstPrenatal.TabIndex = 6
        Me.chklstPrenatal.ValueMember = Nothing
        Me.chklstPrenatal.ValueMemberOnSelected = Nothing
        '
        'chklstPostPartum
        '
        Me.chklstPostPartum.CheckedMember = Nothing
        Me.chklstPostPartum.CheckOnClick = True
        Me.chklstPostPartum.DisplayMember = Nothing
        Me.chklstPostPartum.DisplayMemberOnSelected = Nothing
        Me.chklstPostPartum.FormattingEnabled = True
        Me.chklstPostPartum.Location = New System.Drawing.Point(411, 254)
        Me.chklstPostPartum.Name = "chklstPostPartum"
        Me.chklstPostPartum.ReadOnly = False
        Me.chklstPostPartum.Size = New System.Drawing.Size(338, 124)
        Me.chklstPostPartum.TabIndex = 7
        Me.chklstPostPartum.ValueMember = Nothing
        Me.chklstPostPartum.ValueMemberOnSelected = Nothing
        '
        'baseNavigatorPreg
        '
        Me.baseNavigatorPreg.AnyError = False
        Me.baseNavigatorPreg.BindingSource = Nothing
        Me.baseNavigatorPreg.CurrentlyAdding = False
        Me.baseNavigatorPreg.CurrentlyEditing = False
        Me.baseNavigatorPreg.DateValue = New Date(CType(0, Long))
        Me.baseNavigatorPreg.DisplayMember = ""
        Me.baseNavigatorPreg.Location = New System.Drawing.Point(0, 99)
        Me.baseNavigatorPreg.MychildNavigator = Nothing
        Me.baseNavigatorPreg.MyParentNavigator = Nothing
        Me.baseNavigatorPreg.Name = "baseNavigatorPreg"
        Me.baseNavigatorPreg.NavigatorAddIsEnabled = False
        Me.baseNavigatorPreg.NavigatorAddIsUsed = False
        Me.baseNavigatorPreg.NavigatorDeleteIsEnabled = False
        Me.baseNavigatorPreg.NavigatorDeleteIsUsed = False
        Me.baseNavigatorPreg.NavigatorEditIsEnabled = False
        Me.baseNavigatorPreg.NavigatorEditIsUsed = False
        Me.baseNavigatorPreg.NavigatorLabelText = "Pregnancy Record Date"
        Me.baseNavigatorPreg.PenEnabled = False
        Me.baseNavigatorPreg.PenVisible = False
        Me.baseNavigatorPreg.Size = New System.Drawing.Size(800, 25)
        Me.baseNavigatorPreg.TabIndex = 15
        Me.baseNavigatorPreg.TabStop = False
        Me.baseNavigatorPreg.UseDateTimeOffset = False
        Me.baseNavigatorPreg.ValueMember = ""
        '
        'pnlTopics
        '
        Me.pnlTopics.Location = New System.Drawing.Point(200, 257)
        Me.pnlTopics.Name = "pnlTopics"
        Me.pnlTopics.Size = New System.Drawing.Size(570, 124)
        Me.pnlTopics.TabIndex = 408
        '
        'dtmContactDate
        '
        Me.dtmContactDate.BindType = TALMEBEX.Infrastructure.Control.WICDateTimePicker.BindTypes.DateTimeOffset
        Me.dtmContactDate.CalendarForeColor = System.Drawing.Color.Empty
        Me.dtmContactDate.CalendarMonthBackground = System.Drawing.Color.Empty
        Me.dtmContactDate.CanBeNull = False
        Me.dtmContactDate.CustomFormat = "MM/dd/yyyy"
        Me.dtmContactDate.DataBindings.Add(New System.Windows.Forms.Binding("Offset", Me.bsBFPCContact, "ContactDt", True, System.Windows.Forms.DataSourceUpdateMode.Never))
        Me.dtmContactDate.DateAsSaved = New System.DateTimeOffset(1, 1, 1, 0, 0, 0, 0, System.TimeSpan.Parse("00:00:00"))
        Me.dtmContactDate.DateOnly = New Date(2007, 11, 21, 0, 0, 0, 0)
        Me.dtmContactDate.DateType = TALMEBEX.Infrastructure.Control.WICDateTimePicker.DateTypes.ShortDate
        Me.dtmContactDate.IncompleteDate = False
        Me.dtmContactDate.Location = New System.Drawing.Point(215, 160)
        Me.dtmContactDate.Name = "dtmContactDate"
        Me.dtmContactDate.NullableDateAsSaved = New System.DateTimeOffset(1, 1, 1, 0, 0, 0, 0, System.TimeSpan.Parse("00:00:00"))
        Me.dtmContactDate.Offset = New System.DateTimeOffset(2007, 11, 21, 12, 28, 25, 0, System.TimeSpan.Parse("-05:00:00"))
        Me.dtmContactDate.ReadOnly = False
        Me.dtmContactDate.Size = New System.Drawing.Size(100, 20)
        Me.dtmContactDate.SuppressValidation = False
        Me.dtmContactDate.TabIndex = 1
        Me.dtmContactDate.UseTime = False
        Me.dtmContactDate.UseUTC = False
        Me.dtmContactDate.UsingShortDate = False
        Me.dtmContactDate.Value = New Date(2007, 11, 21, 12, 28, 25, 0)
        '
        'hpHelp
        '
        Me.hpHelp.HelpNamespace = "TALMEBEX_Help.chm"
        '
        'dtmProgramExitDate
        '
        Me.dtmProgramExitDate.BindType = TALMEBEX.Infrastructure.Control.WICDateTimePicker.BindTypes.DateTimeOffset
        Me.dtmProgramExitDate.CalendarForeColor = System.Drawing.Color.Empty
        Me.dtmProgramExitDate.CalendarMonthBackground = System.Drawing.Color.Empty
        Me.dtmProgramExitDate.CanBeNull = True
        Me.dtmProgramExitDate.CustomFormat = "MM/dd/yyyy"
        Me.dtmProgramExitDate.DataBindings.Add(New System.Windows.Forms.Binding("NullableOffset", Me.bsPregnancy, "BFPCExitDt", True, System.Windows.Forms.DataSourceUpdateMode.Never))
        Me.dtmProgramExitDate.DateAsSaved = New System.DateTimeOffset(1, 1, 1, 0, 0, 0, 0, System.TimeSpan.Parse("00:00:00"))
        Me.dtmProgramExitDate.DateOnly = New Date(CType(0, Long))
        Me.dtmProgramExitDate.DateType = TALMEBEX.Infrastructure.Control.WICDateTimePicker.DateTypes.ShortDate
        Me.dtmProgramExitDate.IncompleteDate = False
        Me.dtmProgramExitDate.Location = New System.Drawing.Point(592, 190)
        Me.dtmProgramExitDate.Name = "dtmProgramExitDate"
        Me.dtmProgramExitDate.NullableDateAsSaved = New System.DateTimeOffset(1, 1, 1, 0, 0, 0, 0, System.TimeSpan.Parse("00:00:00"))
        Me.dtmProgramExitDate.Offset = New System.DateTimeOffset(1, 1, 1, 0, 0, 0, 0, System.TimeSpan.Parse("-05:00:00"))
        Me.dtmProgramExitDate.ReadOnly = False
        Me.dtmProgramExitDate.Size = New System.Drawing.Size(97, 19)
        Me.dtmProgramExitDate.SuppressValidation = False
        Me.dtmProgramExitDate.TabIndex = 5
        Me.dtmProgramExitDate.UseTime = False
        Me.dtmProgramExitDate.UseUTC = False
        Me.dtmProgramExitDate.UsingShortDate = False
        Me.dtmProgramExitDate.Value = New Date(CType(0, Long))
        '
        'dtmNextContactDate
        '
        Me.dtmNextContactDate.BindType = TALMEBEX.Infrastructure.Control.WICDateTimePicker.BindTypes.DateTimeOffset
        Me.dtmNextContactDate.CalendarForeColor = System.Drawing.Color.Empty
        Me.dtmNextContactDate.CalendarMonthBackground = System.Drawing.Color.Empty
        Me.dtmNextContactDate.CanBeNull = True
        Me.dtmNextContactDate.CustomFormat = "MM/dd/yyyy"
        Me.dtmNextContactDate.DataBindings.Add(New System.Windows.Forms.Binding("NullableOffset", Me.bsPregnancy, "BFPCNextContactDt", True, System.Windows.Forms.DataSourceUpdateMode.Never))
        Me.dtmNextContactDate.DateAsSaved = New System.DateTimeOffset(1, 1, 1, 0, 0, 0, 0, System.TimeSpan.Parse("00:00:00"))
        Me.dtmNextContactDate.DateOnly = New Date(CType(0, Long))
        Me.dtmNextContactDate.DateType = TALMEBEX.Infrastructure.Control.WICDateTimePicker.DateTypes.ShortDate
        Me.dtmNextContactDate.IncompleteDate = False
        Me.dtmNextContactDate.Location = New System.Drawing.Point(593, 164)
        Me.dtmNextContactDate.Name = "dtmNextContactDate"
        Me.dtmNextContactDate.NullableDateAsSaved = New System.DateTimeOffset(1, 1, 1, 0, 0, 0, 0, System.TimeSpan.Parse("00:00:00"))
        Me.dtmNextContactDate.Offset = New System.DateTimeOffset(1, 1, 1, 0, 0, 0, 0, System.TimeSpan.Parse("-05:00:00"))
        Me.dtmNextContactDate.ReadOnly = False
        Me.dtmNextContactDate.Size = New System.Drawing.Size(97, 19)
        Me.dtmNextContactDate.SuppressValidation = False
        Me.dtmNextContactDate.TabIndex = 4
        Me.dtmNextContactDate.UseTime = False
        Me.dtmNextContactDate.UseUTC = False
        Me.dtmNextContactDate.UsingShortDate = False
        Me.dtmNextContactDate.Value = New Date(CType(0, Long))
        '
        'BreastFeedingPeerCounseling
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(800, 532)
        Me.Controls.Add(Me.dtmProgramExitDate)
        Me.Controls.Add(Me.lblProgramExit)
        Me.Controls.Add(Me.dtmNextContactDate)
        Me.Controls.Add(Me.lblNextContactDate)
        Me.Controls.Add(Me.dtmContactDate)
        Me.Controls.Add(Me.lblPostpartum)
        Me.Controls.Add(Me.chklstPostPartum)
        Me.Controls.Add(Me.chklstPrenatal)
        Me.Controls.Add(Me.lblPrenatal)
        Me.Controls.Add(Me.txtNotes)
        Me.Controls.Add(Me.lblNotes)
        Me.Controls.Add(Me.btnSummary)
        Me.Controls.Add(Me.cboContactType)
        Me.Controls.Add(Me.lblContactType)
        Me.Controls.Add(Me.lblPeerCounselor)
        Me.Controls.Add(Me.lblContactDate)
        Me.Controls.Add(Me.baseNavigatorPreg)
        Me.Controls.Add(Me.cboPeerCounselor)
        Me.HeaderText = "BF PC Documentation"
        Me.hpHelp.SetHelpKeyword(Me, "/Clinic_Services_Panels/Assessment_Panels/BF_PC_Documentation_Panel.htm")
        Me.hpHelp.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.MinimumSize = New System.Drawing.Size(800, 532)
        Me.Name = "BreastFeedingPeerCounseling"
        Me.hpHelp.SetShowHelp(Me, True)
        Me.Controls.SetChildIndex(Me.cboPeerCounselor, 0)
        Me.Controls.SetChildIndex(Me.baseNavigatorUserControl, 0)
        Me.Controls.SetChildIndex(Me.baseNavigatorPreg, 0)
        Me.Controls.SetChildIndex(Me.lblContactDate, 0)
        Me.Controls.SetChildIndex(Me.lblPeerCounselor, 0)
        Me.Controls.SetChildIndex(Me.lblContactType, 0)
        Me.Controls.SetChildIndex(Me.cboContactType, 0)
        Me.Controls.SetChildIndex(Me.btnSummary, 0)
        Me.Controls.SetChildIndex(Me.lblNotes, 0)
        Me.Controls.SetChildIndex(Me.txtNotes, 0)
        Me.Controls.SetChildIndex(Me.lblPrenatal, 0)
        Me.Controls.SetChildIndex(Me.chklstPrenatal, 0)
        Me.Controls.SetChildIndex(Me.chklstPostPartum, 0)
        Me.Controls.SetChildIndex(Me.lblPostpartum, 0)
        Me.Controls.SetChildIndex(Me.pnlHeader, 0)
        Me.Controls.SetChildIndex(Me.txtFocus, 0)
        Me.Controls.SetChildIndex(Me.lblmodifiedDate, 0)
        Me.Controls.SetChildIndex(Me.lblModifiedUser, 0)
        Me.Controls.SetChildIndex(Me.dtmContactDate, 0)
        Me.Controls.SetChildIndex(Me.lblNextContactDate, 0)
        Me.Controls.SetChildIndex(Me.dtmNextContactDate, 0)
        Me.Controls.SetChildIndex(Me.lblProgramExit, 0)
        Me.Controls.SetChildIndex(Me.dtmProgramExitDate, 0)
        CType(Me.bsParticipant, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlHeader.ResumeLayout(False)
        CType(Me.bsPregnancy, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsBFPCContact, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsAllTypeCd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblContactDate As System.Windows.Forms.Label
    Friend WithEvents lblPeerCounselor As System.Windows.Forms.Label
    Friend WithEvents cboPeerCounselor As TALMEBEX.Infrastructure.Control.WICComboBox
    Friend WithEvents cboContactType As TALMEBEX.Infrastructure.Control.WICComboBox
    Friend WithEvents lblContactType As System.Windows.Forms.Label
    Friend WithEvents btnSummary As System.Windows.Forms.Button
    Friend WithEvents lblNotes As System.Windows.Forms.Label
    Friend WithEvents txtNotes As System.Windows.Forms.TextBox
    Friend WithEvents extbase As TALMEBEX.Infrastructure.Control.WICExtender
    Friend WithEvents chklstPrenatal As TALMEBEX.Infrastructure.Control.WICCheckedListBox
    Friend WithEvents chklstPostPartum As TALMEBEX.Infrastructure.Control.WICCheckedListBox
    Friend WithEvents lblPrenatal As System.Windows.Forms.Label
    Friend WithEvents lblPostpartum As System.Windows.Forms.Label
    Friend WithEvents bsPregnancy As TALMEBEX.Infrastructure.Control.WICBindingSource
    Friend WithEvents bsBFPCContact As TALMEBEX.Infrastructure.Control.WICBindingSource
    Friend WithEvents baseNavigatorPreg As TALMEBEX.Infrastructure.Control.NavigatorUserControl
    Friend WithEvents bsAllTypeCd As System.Windows.Forms.BindingSource
    Friend WithEvents pnlTopics As System.Windows.Forms.Panel
    Friend WithEvents dtmContactDate As TALMEBEX.Infrastructure.Control.WICDateTimePicker
    Friend WithEvents hpHelp As System.Windows.Forms.HelpProvider
    Friend WithEvents dtmProgramExitDate As TALMEBEX.Infrastructure.Control.WICDateTimePicker
    Friend WithEvents lblProgramExit As System.Windows.Forms.Label
    Friend WithEvents dtmNextContactDate As TALMEBEX.Infrastructure.Control.WICDateTimePicker
    Friend WithEvents lblNextContactDate As System.Windows.Forms.Label
End Class
