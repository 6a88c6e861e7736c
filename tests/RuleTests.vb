Imports System.Drawing.Printing
Imports BFPCStart
Imports TALMEBEX.BFPCPeerCounseller
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Control
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.LoginController.Interface.BusinessEntities
Imports TALMEBEX.LoginController.Interface.Services
Imports TALMEBEX.OperationController.Interface.BusinessEntities

''' <summary>The rules the jobs rest on: the presenter's validation and access, the summary's texts and pages, the store.</summary>
Public Class RuleTests : Inherits ProgramTest
    ''' <summary>
    ''' GetAccess is asked about this unit name. The unit-access test restores Add rights by adding
    ''' an entry with this UnitName, so the panel's checks look up the same name.
    ''' </summary>
    Private Const Unit As String = "AS BF PC Documentation"
    Private Shared ReadOnly NewestContact As Guid = New Guid("c0c0c0c0-0000-0000-0000-000000000003")

    Private Shared Function Presenter(ByVal window As MainWindow) As BFPCPresenter
        ' This reads the panel's private _presenter field, so Validate and GetAccess can be called
        ' directly.
        Return Member(Of BFPCPresenter)(window.Panel, "_presenter")
    End Function

    ''' <summary>
    ''' Turns a day offset from today into a DateTimeOffset at midnight, so Day(-1) is yesterday. A
    ''' missing offset stays Nothing, which lets an InlineData Nothing mean "no date".
    ''' </summary>
    Private Shared Function Day(ByVal offset As Integer?) As DateTimeOffset?
        If Not offset.HasValue Then Return Nothing
        Return New DateTimeOffset(Date.Today.AddDays(offset.Value))
    End Function

    Private Shared Function Buttons(ByVal panel As BreastFeedingPeerCounseling) As Boolean()
        Dim contacts = Member(Of NavigatorUserControl)(panel, "baseNavigatorUserControl")
        ' Returns whether Add, Edit and Delete are enabled, in that order.
        Return {CanPress(contacts, "Add"), CanPress(contacts, "Edit"), CanPress(contacts, "Delete")}
    End Function

    <Theory>
    <InlineData("CLNC", False, 0, True)>
    <InlineData("HOME", False, 0, True)>
    <InlineData("HOSP", False, 0, True)>
    <InlineData("TELE", False, 0, True)>
    <InlineData("SGRP", False, 0, True)>
    <InlineData("NOAN", False, 0, False)>
    <InlineData("HOME", True, 0, False)>
    <InlineData("HOME", False, 1, False)>
    Public Sub TopicsAreRequiredForFiveContactTypesWithoutAnExitDate(ByVal type As String, ByVal exited As Boolean, ByVal topics As Integer, ByVal required As Boolean)
        Dim window As MainWindow = Open()
        ' The date and counselor are valid, so the topic rule is the only one that can fail.
        Dim contact As New cBFPCContact(True) With {.ContactDt = Date.Today, .BFPC_ID = Guid.NewGuid(), .ContactTypeCd = type}
        If topics > 0 Then contact.cBFPCDocumentationList.Add(New cBFPCDocumentation(True, contact.ID, Guid.NewGuid()))
        ' An exit date of today counts as exited without tripping the exit date's own future-date
        ' rule.
        Dim pregnancy As New cPregnancy With {.BFPCExitDt = If(exited, Day(0), Nothing)}
        ' Validate's result goes through CBool before it is compared.
        Assert.Equal(Not required, CBool(Presenter(window).Validate(pregnancy, contact)))
        ' Worked rows: HOME with no exit date and no topics fails. The same type with an exit
        ' date, or with one topic, passes. NOAN never needs topics.
        Assert.Equal(If(required, {"Prenatal or Postpartum Topics is required."}, New String() {}), Errors(window))
    End Sub

    <Fact>
    Public Sub CounselorAndContactTypeAreRequired()
        Dim window As MainWindow = Open()
        Dim contact As New cBFPCContact(True) With {.ContactDt = Date.Today}
        Assert.False(CBool(Presenter(window).Validate(New cPregnancy, contact)))
        ' Both messages appear, counselor first and then contact type.
        Assert.Equal({"Peer Counselor is required.", "Type of Contact is required."}, Errors(window))
        contact.BFPC_ID = Guid.NewGuid()
        contact.ContactTypeCd = "MAIL"
        ' MAIL is not one of the five types that need topics, so an empty pregnancy passes.
        Assert.True(CBool(Presenter(window).Validate(New cPregnancy, contact)))
        Assert.Empty(Errors(window))
    End Sub

    <Fact>
    Public Sub AddForAFamilyWithoutACounselorAsksForOne()
        ' Family 100377 has no counselor to fill in on Add, so the new contact starts with the
        ' counselor error.
        Dim window As MainWindow = Open(100377)
        Dim before As String = IO.File.ReadAllText(DataPath)
        Press(Member(Of NavigatorUserControl)(window.Panel, "baseNavigatorUserControl"), "Add")
        Assert.True(window.Panel.CurrentBFPC.isNew)
        Assert.Contains("Peer Counselor is required.", Errors(window))
        Press(window.Commands, "Save")
        ' The refused save leaves the data file byte-for-byte unchanged.
        Assert.Equal(before, IO.File.ReadAllText(DataPath))
        ' The counselor combo is chosen by its Guid value, where the contact type is chosen by its
        ' code.
        Choose(Member(Of WICComboBox)(window.Panel, "cboPeerCounselor"), New Guid("bbbbbbbb-0000-0000-0000-000000000004"))
        Assert.DoesNotContain("Peer Counselor is required.", Errors(window))
    End Sub

    <Theory>
    <InlineData(1, Nothing, Nothing, Nothing, "Contact Date cannot be a future date.")>
    <InlineData(0, Nothing, Nothing, Nothing, "")>
    <InlineData(0, 1, Nothing, Nothing, "BF PC Exit Date cannot be a future date.")>
    <InlineData(0, 0, Nothing, Nothing, "")>
    <InlineData(0, Nothing, -1, Nothing, "BF PC Next Contact Date cannot be earlier than today.")>
    <InlineData(0, Nothing, 0, Nothing, "")>
    <InlineData(-2, -1, 0, Nothing, "BF PC Next Contact Date cannot be later than BF PC Exit Date.")>
    <InlineData(-2, 0, 0, Nothing, "")>
    <InlineData(-11, Nothing, Nothing, -10, "Contact Date cannot be earlier than Woman's Last Menstrual Period Date.")>
    <InlineData(-10, Nothing, Nothing, -10, "")>
    Public Sub DatesAreCheckedAgainstTodayTheExitDateAndTheLMP(ByVal contactDay As Integer, ByVal exitDay As Integer?, ByVal nextDay As Integer?, ByVal lmpDay As Integer?, ByVal message As String)
        Dim window As MainWindow = Open()
        ' NOAN avoids the topic rule, and a counselor is set. Each row can then fail only on its
        ' dates.
        Dim contact As New cBFPCContact(True) With {.ContactDt = Day(contactDay).Value, .BFPC_ID = Guid.NewGuid(), .ContactTypeCd = "NOAN"}
        Dim pregnancy As New cPregnancy With {.BFPCExitDt = Day(exitDay), .BFPCNextContactDt = Day(nextDay)}
        If lmpDay.HasValue Then pregnancy.LastMenstrualPeriod = Date.Today.AddDays(lmpDay.Value)
        ' Each row yields at most one message, and a row is valid exactly when its message is
        ' empty.
        Assert.Equal(message = "", CBool(Presenter(window).Validate(pregnancy, contact)))
        Assert.Equal(If(message = "", New String() {}, {message}), Errors(window))
        ' Without a contact, Validate passes even though the LMP is set.
        If lmpDay.HasValue Then Assert.True(CBool(Presenter(window).Validate(pregnancy, Nothing)))
    End Sub

    <Fact>
    Public Sub ValidationRunsOnlyWhileAddingOrEditing()
        Dim window As MainWindow = Open()
        Dim panel = window.Panel
        Dim pregnancy As cPregnancy = Member(Of BindingSource)(panel, "bsPregnancy").Current
        ' The pregnancy's date is set in memory to yesterday. No message appears while
        ' _enableValidate is off.
        pregnancy.BFPCNextContactDt = Day(-1)
        Assert.False(Member(Of Boolean)(panel, "_enableValidate"))
        Assert.Empty(Errors(window))
        Press(Member(Of NavigatorUserControl)(panel, "baseNavigatorUserControl"), "Edit")
        Assert.True(Member(Of Boolean)(panel, "_enableValidate"))
        ' Edit turns validation on, and the existing bad date is reported at once.
        Assert.Equal({"BF PC Next Contact Date cannot be earlier than today."}, Errors(window))
        Assert.False(CanPress(Member(Of NavigatorUserControl)(panel, "baseNavigatorUserControl"), ">"))
        ' While editing with an error, only Delete stays enabled.
        Assert.Equal({False, False, True}, Buttons(panel))
        Assert.False(Member(Of TextBox)(panel, "txtNotes").ReadOnly)
        Press(window.Commands, "Save")
        Assert.Empty(Errors(window))
        Assert.False(Member(Of Boolean)(panel, "_enableValidate"))
        Assert.True(Member(Of TextBox)(panel, "txtNotes").ReadOnly)
        ' The pregnancy is read again from bsPregnancy after the save. It is then changed to two
        ' days back, with no message because validation is off.
        pregnancy = Member(Of BindingSource)(panel, "bsPregnancy").Current
        pregnancy.BFPCNextContactDt = Day(-2)
        Assert.Empty(Errors(window))
    End Sub

    <Fact>
    Public Sub ARefusedSaveLeavesTheFileAndKeepsThePanelEditableUntilASaveSucceeds()
        Dim window As MainWindow = Open()
        Dim before As String = IO.File.ReadAllText(DataPath)
        Press(Member(Of NavigatorUserControl)(window.Panel, "baseNavigatorUserControl"), "Add")
        Press(window.Commands, "Save")
        Assert.Equal(before, IO.File.ReadAllText(DataPath))
        ' A save with errors writes nothing, keeps the message and leaves _enableValidate on and
        ' the combo editable.
        Assert.Equal({"Type of Contact is required."}, Errors(window))
        Assert.False(Member(Of WICComboBox)(window.Panel, "cboContactType").ReadOnly)
        Assert.True(Member(Of Boolean)(window.Panel, "_enableValidate"))
        Choose(Member(Of WICComboBox)(window.Panel, "cboContactType"), "MAIL")
        Press(window.Commands, "Save")
        ' The new contact is found in the file by the ID the panel gave it.
        Assert.Equal("MAIL", StoredContact(window.Panel.CurrentBFPC.ID).@ContactTypeCd)
        Assert.Empty(Errors(window))
        Assert.True(Member(Of WICComboBox)(window.Panel, "cboContactType").ReadOnly)
    End Sub

    <Fact>
    Public Sub TheStoreStampsChangedAndNewRecordsAndDropsRemovedTopics()
        Dim window As MainWindow = Open()
        Dim panel = window.Panel
        Dim contacts = Member(Of NavigatorUserControl)(panel, "baseNavigatorUserControl")
        Press(contacts, "Edit")
        Tick(Member(Of WICCheckedListBox)(panel, "chklstPostPartum"), "Latch and positioning", False)
        Type(Member(Of TextBox)(panel, "txtNotes"), "Called back.")
        Press(window.Commands, "Save")
        Press(contacts, "Add")
        Dim pregnancy As cPregnancy = Member(Of BindingSource)(panel, "bsPregnancy").Current
        Dim added As cBFPCContact = pregnancy.cBFPCContactList.Single(Function(c) c.isNew)
        ' The type is set on the object directly. MAIL needs no topics, so this save passes
        ' validation.
        added.ContactTypeCd = "MAIL"
        Press(window.Commands, "Save")
        Dim changed As XElement = StoredContact(NewestContact)
        ' Only the one topic row still ticked survives in the file. The unticked row is dropped.
        Assert.Equal({"d0d0d0d0-0000-0000-0000-000000000005"}, changed.Descendants("cBFPCDocumentation").Select(Function(d) d.@ID).ToArray())
        Assert.Equal(Date.Today, DateTimeOffset.Parse(changed.@ModifiedDt).Date)
        ' The changed contact gets today's ModifiedDt but keeps its original InsertDt.
        Assert.Equal("2026-11-20T14:30:00-06:00", changed.@InsertDt)
        ' The second save writes the family again, but a contact that was not changed keeps its
        ' old ModifiedDt.
        Assert.Equal("2026-04-02T09:30:00-05:00", StoredContact(New Guid("c0c0c0c0-0000-0000-0000-000000000004")).@ModifiedDt)
        Dim stored As XElement = StoredContact(added.ID)
        ' A new contact gets the signed-in user in both user-name fields, and today as its insert
        ' date.
        Assert.Equal({"jsmith", "jsmith"}, {stored.@InsertUserName, stored.@ModifiedUserName})
        Assert.Equal(Date.Today, DateTimeOffset.Parse(stored.@InsertDt).Date)
    End Sub

    <Fact>
    Public Sub SecurityFollowsTheUnitAccess()
        Dim window As MainWindow = Open()
        Dim contacts = Member(Of NavigatorUserControl)(window.Panel, "baseNavigatorUserControl")
        ' This is the login service's own list, so clearing it changes what the presenter sees on
        ' its next access check.
        Dim access As ClientList(Of cUnitAccess) = Member(Of ILoginService)(Presenter(window), "_loginservice").GetUserApplicationSetting().cUnitAccessList
        access.Clear()
        ' Navigating re-runs the access check. With no unit entries, nothing is allowed.
        Press(contacts, ">")
        Assert.Equal({False, False, False}, Buttons(window.Panel))
        access.Add(New cUnitAccess With {.UnitName = Unit, .CanAdd = True})
        ' An entry that grants only CanAdd enables Add alone.
        Press(contacts, "<")
        Assert.Equal({True, False, False}, Buttons(window.Panel))
    End Sub

    <Theory>
    <InlineData("P", True)>
    <InlineData("N", True)>
    <InlineData("C", False)>
    Public Sub OnlyWomenMayHaveContactsAdded(ByVal participantType As String, ByVal canAdd As Boolean)
        ' Only the first CurrentParticipantType in the file is rewritten before loading. Types P
        ' and N allow Add, and C does not.
        Dim panel = Open(edit:=Sub(data) data.Descendants("CurrentParticipantType").First().@ParticipantTypeCD = participantType).Panel
        Assert.Equal(canAdd, Buttons(panel)(0))
    End Sub

    <Fact>
    Public Sub EditAndDeleteAreRefusedPastTheUnitsEditDays()
        Dim window As MainWindow = Open()
        Dim bfpc As BFPCPresenter = Presenter(window)
        Dim recent = bfpc.GetAccess(Unit, DateTimeOffset.Now.AddDays(-180))
        Assert.Equal({True, True, True}, {recent.CanAdd, recent.CanEdit, recent.CanDelete})
        ' Worked limit: 180 days back still gives full rights, while 181 days back leaves only
        ' Add.
        Dim old = bfpc.GetAccess(Unit, DateTimeOffset.Now.AddDays(-181))
        Assert.Equal({True, False, False}, {old.CanAdd, old.CanEdit, old.CanDelete})
        ' A unit with no entry gives Nothing rather than an object with every right off.
        Assert.Null(bfpc.GetAccess("Another Unit", DateTimeOffset.Now))
        ' Single shows the settings hold exactly one unit entry. Clearing its EditDays removes the
        ' age limit, so even five years back stays editable.
        Member(Of ILoginService)(bfpc, "_loginservice").GetUserApplicationSetting().cUnitAccessList.Single().EditDays = Nothing
        Assert.True(bfpc.GetAccess(Unit, DateTimeOffset.Now.AddYears(-5)).CanEdit)
    End Sub

    <Fact>
    Public Sub HeaderShowsAPregnantParticipantsDatesAndIndicators()
        Dim panel = Open(100377).Panel
        ' Weeks gestation is the whole number of days from 2026-05-20 to today, divided by 7 with
        ' integer division. For example, 30 days gives 4.
        Assert.Equal({"Pregnant", "Active", "03/31/2027", "12/05/2026", "02/24/2027", ((Date.Today - New Date(2026, 5, 20)).Days \ 7).ToString()},
                     {"lblCategoryData", "lblWICStatusData", "lblCertEndData", "lblLastFBData", "lblEDDData", "lblWeeksGestData"}.Select(Function(n) Member(Of Label)(panel, n).Text).ToArray())
        Assert.True(Member(Of Label)(panel, "lblHighRiskInd").Visible)
        Assert.False(Member(Of Label)(panel, "lblFMInd").Visible)
        Assert.False(Member(Of Label)(panel, "lblBreastPumpInd").Visible)
    End Sub

    <Fact>
    Public Sub SummaryOfAPregnantParticipantShowsTheEDDAndHidesADoNotCallPhone()
        Dim summary = OpenSummary(Open(100377))
        Assert.Equal("EDD: 02/24/2027", Member(Of Label)(summary, "lblDeliveryDate").Text & Member(Of Label)(summary, "lblDeliveryDateData").Text)
        ' Where calls are not allowed, both the phone label and its value are blank.
        Assert.Equal("", Member(Of Label)(summary, "lblPhone").Text & Member(Of Label)(summary, "lblPhoneData").Text)
        Assert.Equal("9 Oak Ave, PO Box: 42, Riverton, IL 62561", Member(Of Label)(summary, "lblAddressData").Text)
        Dim texts As String() = SummaryTexts(summary)
        ' Without an infant, the infant name and weeks gestation both read NA.
        Assert.Equal({"NA", "Weeks Gestation:", "NA"}, texts.SkipWhile(Function(t) t <> "Infant's Name:").Skip(1).Take(3).ToArray())
        Assert.Equal("NA", texts.SkipWhile(Function(t) t <> "BF Equipment:").Skip(1).First())
    End Sub

    <Fact>
    Public Sub GetAddrJoinsTheAddressParts()
        Dim summary = OpenSummary(Open())
        Dim family As cBenefitFamily = Member(Of BFPCSummaryPopupPresenter)(summary, "_presenter").CurrentBenefitFamily
        family.CurrentMailingAddress = New cFamilyAddress With {.StreetAddrLine1 = " 125 Main St ", .StreetAddrLine2 = "Rear", .Apartment = "apt 4B", .City = "Springfield", .State = "IL", .ZipCode = "62701"}
        Assert.Equal("125 Main St, Rear, apt 4B, Springfield, IL 62701", summary.GetAddr())
        family.CurrentMailingAddress = New cFamilyAddress With {.POBox = "42", .City = "Riverton", .ZipCode = "62561", .ZipPlus4 = "0042"}
        ' A PO box alone gets the "PO Box:" label. With no state, the ZIP and ZIP+4 follow the
        ' city, separated by spaces.
        Assert.Equal("PO Box: 42, Riverton 62561 0042", summary.GetAddr())
        family.CurrentMailingAddress = New cFamilyAddress With {.StreetAddrLine1 = "9 Oak Ave", .POBox = "Box C"}
        ' When a street line is present, the PO box is joined without its label. Two spaces come
        ' before "Box C".
        Assert.Equal("9 Oak Ave,  Box C", summary.GetAddr())
        family.CurrentMailingAddress = Nothing
        ' Without a mailing address, the physical address is used.
        Assert.Equal("125 Main St, Springfield, IL 62701", summary.GetAddr())
        family.CurrentPhysicalAddress = Nothing
        Assert.Equal("NA", summary.GetAddr())
        family.CurrentPhysicalAddress = New cFamilyAddress
        ' Both a missing address and an empty one give NA.
        Assert.Equal("NA", summary.GetAddr())
    End Sub

    <Fact>
    Public Sub GetPhoneGivesTheNumberOnlyWhenCallsAreAllowed()
        Dim summary = OpenSummary(Open())
        Dim family As cBenefitFamily = Member(Of BFPCSummaryPopupPresenter)(summary, "_presenter").CurrentBenefitFamily
        Assert.Equal("(555) 123-4567", summary.GetPhone())
        family.HomePhoneNr = Nothing
        ' Worked precedence from these asserts: a blank area code gives NA first, then calls not
        ' allowed give Do Not Call, then a missing number gives NA.
        Assert.Equal("NA", summary.GetPhone())
        family.AllowCallIn = Nothing
        ' AllowCallIn left as Nothing counts as not allowed, even though the number is also
        ' missing here.
        Assert.Equal("Do Not Call", summary.GetPhone())
        family.AllowCallIn = False
        Assert.Equal("Do Not Call", summary.GetPhone())
        family.HomePhoneAreaCd = ""
        Assert.Equal("NA", summary.GetPhone())
    End Sub

    <Fact>
    Public Sub GetnameJoinsTheNonBlankNameParts()
        Dim window As MainWindow = Open()
        Dim summary = OpenSummary(window)
        Dim participant As cParticipant = window.Panel.CurrentParticipant
        participant.FirstName = " Ana"
        participant.MiddleName = "  "
        participant.LastNameSuffix = "Jr "
        ' Each name part is trimmed, and a middle name of only spaces is left out.
        Assert.Equal("Ana Garcia Jr", summary.Getname())
        participant.FirstName = Nothing
        participant.LastNameSuffix = Nothing
        Assert.Equal("Garcia", summary.Getname())
    End Sub

    <Fact>
    Public Sub GetBFEquipmentListsThePumpItsSerialItemAndSortedSupplies()
        Dim summary = OpenSummary(Open())
        Dim pump As New cBreastPump With {.RecordedDt = New DateTimeOffset(2026, 3, 25, 10, 0, 0, TimeSpan.Zero)}
        Dim item As New cSerializedInventoryItemReadOnly With {.Description = "Pump", .ProductSerialNr = "SN1"}
        ' A fresh list is built for each call, so every call starts from the same order 3, 1, 2.
        Dim supplies As Func(Of ClientList(Of cNonSerializedInventoryTypeReadonly)) =
            Function() New ClientList(Of cNonSerializedInventoryTypeReadonly) From {
                New cNonSerializedInventoryTypeReadonly With {.Description = "Bags", .DisplaySeqNr = 3},
                New cNonSerializedInventoryTypeReadonly With {.Description = "", .DisplaySeqNr = 1},
                New cNonSerializedInventoryTypeReadonly With {.Description = "Shield", .DisplaySeqNr = 2}}
        ' The pump's date is followed by the item's description and serial. The supplies are
        ' sorted by DisplaySeqNr, share one date prefix, and any blank description is skipped.
        Assert.Equal("03/25/2026 - Pump, SN1, 03/25/2026 - Shield, Bags", summary.GetBFEquipment(pump, item, supplies()))
        Assert.Equal("03/25/2026 - Shield, Bags", summary.GetBFEquipment(pump, Nothing, supplies()))
        Assert.Equal("03/25/2026 - Pump, SN1", summary.GetBFEquipment(pump, item, New ClientList(Of cNonSerializedInventoryTypeReadonly)))
        ' Without a pump the result is NA, even when an item is given.
        Assert.Equal("NA", summary.GetBFEquipment(Nothing, item, supplies()))
    End Sub

    <Theory>
    <InlineData("NOAN", "No Answer")>
    <InlineData("CLNC", "Clinic Visit")>
    <InlineData("HOME", "Home Visit")>
    <InlineData("HOSP", "Hospital visit")>
    <InlineData("TELE", "Telephone Support")>
    <InlineData("SGRP", "Peer support Group")>
    <InlineData("MAIL", "Mailing")>
    <InlineData("CLAS", "Class Support")>
    <InlineData("OTHR", "Other")>
    <InlineData("home", "NA")>
    <InlineData(Nothing, "NA")>
    Public Sub GetContacttypeCdNamesTheContactType(ByVal code As String, ByVal name As String)
        ' The summary is built directly, without opening the program.
        Dim summary As New BreastFeedingPeerCounselingSimmary
        ' Codes are matched case-sensitively, so "home" and Nothing both give NA. Some of these
        ' names differ in case from the combo's display texts.
        Assert.Equal(name, summary.GetContacttypeCd(code))
    End Sub

    <Fact>
    Public Sub ArrayListToStringJoinsOrGivesNA()
        Dim summary As New BreastFeedingPeerCounselingSimmary
        Assert.Equal("a, b", summary.ArrayListToString(New ArrayList From {"a", "b"}, ", "))
        Dim empty As New ArrayList
        Assert.Equal("NA", summary.ArrayListToString(empty, ","))
        ' An empty list gives NA and also gets "NA" added to the list itself.
        Assert.Equal({"NA"}, empty.ToArray())
    End Sub

    ''' <summary>The full summary's lines are cut into pages of 45: exactly 90 lines make two pages, 98 make 45, 45 and 8.</summary>
    <Theory>
    <InlineData(0, New Integer() {45, 45})>
    <InlineData(1, New Integer() {45, 45, 8})>
    Public Sub PreparePagesCutsTheLinesIntoPagesOf45(ByVal extraContacts As Integer, ByVal pageLines As Integer())
        Dim window As MainWindow = Open()
        ' This counts the lines of the default family's full summary.
        Dim baseLines As Integer = PrintSummary(OpenSummary(window)).Sum(Function(p) p.Lines.Count)
        Dim pregnancy As cPregnancy = Member(Of BindingSource)(window.Panel, "bsPregnancy").Current
        ' A contact adds 7 lines plus its note lines. With 90 − base − 7 note lines the total is
        ' exactly 90, and one extra "Short." contact adds 8 more, making 98.
        Dim noteLines As Integer = 90 - baseLines - 7
        pregnancy.cBFPCContactList.Add(New cBFPCContact(True) With {.ContactDt = New Date(2025, 9, 20), .ContactTypeCd = "MAIL",
            .Notes = String.Join(vbLf, Enumerable.Repeat("Note line", noteLines))})
        For i As Integer = 1 To extraContacts
            pregnancy.cBFPCContactList.Add(New cBFPCContact(True) With {.ContactDt = New Date(2025, 9, 10), .ContactTypeCd = "MAIL", .Notes = "Short."})
        Next
        Dim summary = OpenSummary(window)
        Dim preview As New PreviewPrintController
        Assert.Equal(pageLines, PrintSummary(summary, preview).Select(Function(p) p.Lines.Count).ToArray())
        Assert.Equal(pageLines.Length, preview.GetPreviewPageInfo().Length)
    End Sub

    ''' <summary>The visit form's estimate: the data file's contact types and topics need a second page; without the contact types they fit on one.</summary>
    <Theory>
    <InlineData("A", 2)>
    <InlineData("I", 1)>
    Public Sub GetTotpagesCountsTheVisitFormsPages(ByVal contactTypeStatus As String, ByVal pages As Integer)
        Dim summary = OpenSummary(Open(edit:=Sub(data)
                                                  ' Every cCode in the data file gets the same status
                                                  ' before loading.
                                                  For Each code In data.Descendants("cCode")
                                                      code.@Status = contactTypeStatus
                                                  Next
                                              End Sub))
        Assert.Equal(pages, CInt(summary.GetTotpages()))
    End Sub

    ''' <summary>The full summary's estimate starts a second page at the fourteenth infant of a pregnancy without a pump.</summary>
    <Theory>
    <InlineData(13, 1)>
    <InlineData(14, 2)>
    Public Sub GetTotalPagesCountsTheInfantRows(ByVal infants As Integer, ByVal pages As Integer)
        Dim window As MainWindow = Open()
        Dim summary = OpenSummary(window)
        Dim pregnancy As cPregnancy = Member(Of BindingSource)(window.Panel, "bsPregnancy").Current
        pregnancy.cBreastPumpList.Clear()
        ' Infants already in the file are kept, and only enough are added to reach the count.
        Do While pregnancy.cInfantBornList.Count < infants
            pregnancy.cInfantBornList.Add(New cInfantBorn With {.InfantFullName = "Twin " & pregnancy.cInfantBornList.Count})
        Loop
        Assert.Equal(pages, CInt(summary.GetTotalPages(pregnancy)))
        ' Without a pregnancy, the estimate is one page.
        Assert.Equal(1, CInt(summary.GetTotalPages(Nothing)))
    End Sub
End Class
