Imports System.Drawing.Printing
Imports BFPCStart
Imports TALMEBEX.BFPCPeerCounseller
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Control
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

''' <summary>One test a job of the program, driven as the start joins it.</summary>
Public Class JobTests : Inherits ProgramTest
    ''' <summary>
    ''' The contact the panel shows first when the default family opens, with date 11/20/2026.
    ''' StoredContact finds it in the saved file by this ID, and the save test expects it to still
    ''' be current after saving.
    ''' </summary>
    Private Shared ReadOnly NewestContact As Guid = New Guid("c0c0c0c0-0000-0000-0000-000000000003")
    ''' <summary>
    ''' The contact dated 10/05/2025, the last one the summary lists. BindData selects it directly
    ''' in the public-calls test, and its counselor shows as Kim Nguyen.
    ''' </summary>
    Private Shared ReadOnly OldestContact As Guid = New Guid("c0c0c0c0-0000-0000-0000-000000000002")

    <Fact>
    Public Sub OpenShowsNewestPregnancyAndItsFirstContactReadOnly()
        ' Open loads the default family without touching the data file. With nothing being added
        ' or edited, the counselor combo must be read-only.
        Dim window As MainWindow = Open()
        Dim panel = window.Panel
        Assert.Equal("Breastfeeding", Member(Of Label)(panel, "lblCategoryData").Text)
        Assert.Equal("03/12/1995", Member(Of Label)(panel, "lblDOBData").Text)
        ' Dates are compared as MM/dd/yyyy strings, so the time of day a picker carries cannot
        ' fail the check.
        Assert.Equal("11/20/2026", Member(Of WICDateTimePicker)(panel, "dtmContactDate").Value.ToString("MM/dd/yyyy"))
        Assert.Equal("Maria Lopez", Member(Of WICComboBox)(panel, "cboPeerCounselor").Text)
        Assert.Equal("Home Visit", Member(Of WICComboBox)(panel, "cboContactType").Text)
        Dim post = Member(Of WICCheckedListBox)(panel, "chklstPostPartum")
        ' CheckedItems holds the bound topic objects, so GetItemText turns them into display text
        ' first. The expected array follows list order, not the order the topics were ticked.
        Assert.Equal({"Latch and positioning", "Pumping and returning to work"}, post.CheckedItems.Cast(Of Object)().Select(Function(i) post.GetItemText(i)).ToArray())
        Assert.StartsWith("Baby latching well.", Member(Of TextBox)(panel, "txtNotes").Text)
        Assert.Equal("01/10/2027", Member(Of WICDateTimePicker)(panel, "dtmNextContactDate").Value.ToString("MM/dd/yyyy"))
        ' NullableValue is Nothing when the pregnancy has no exit date stored.
        Assert.Null(Member(Of WICDateTimePicker)(panel, "dtmProgramExitDate").NullableValue)
        Assert.True(Member(Of WICComboBox)(panel, "cboPeerCounselor").ReadOnly)
        Assert.Equal("jsmith", Member(Of Label)(panel, "lblModifiedUser").Text)
    End Sub

    <Fact>
    Public Sub NavigatorsMoveBetweenContactsPregnanciesAndParticipants()
        ' The three navigators each move at a different level. baseNavigatorUserControl moves
        ' among the current pregnancy's contacts, baseNavigatorPreg among pregnancies, and
        ' bngPrimary among family members.
        Dim panel = Open().Panel
        Dim contacts = Member(Of NavigatorUserControl)(panel, "baseNavigatorUserControl")
        ' Moving ">" goes from the 11/20/2026 contact to the 04/02/2026 one, so contacts run
        ' newest first. Every field and the checked topics follow the newly selected contact.
        Press(contacts, ">")
        Assert.Equal("04/02/2026", Member(Of WICDateTimePicker)(panel, "dtmContactDate").Value.ToString("MM/dd/yyyy"))
        Assert.Equal("Telephone Support", Member(Of WICComboBox)(panel, "cboContactType").Text)
        Assert.Equal({"Milk supply"}, Checked(Member(Of WICCheckedListBox)(panel, "chklstPostPartum")))
        Assert.Equal("Follow-up call after delivery.", Member(Of TextBox)(panel, "txtNotes").Text)
        ' A move to the next pregnancy rebinds to that pregnancy's contact and to its own exit
        ' date, 12/01/2022.
        Press(Member(Of NavigatorUserControl)(panel, "baseNavigatorPreg"), ">")
        Assert.Equal("05/01/2022", Member(Of WICDateTimePicker)(panel, "dtmContactDate").Value.ToString("MM/dd/yyyy"))
        Assert.Equal("Peer Support Group", Member(Of WICComboBox)(panel, "cboContactType").Text)
        Assert.Equal({"Family support"}, Checked(Member(Of WICCheckedListBox)(panel, "chklstPrenatal")))
        Assert.Equal("12/01/2022", Member(Of WICDateTimePicker)(panel, "dtmProgramExitDate").NullableValue.Value.ToString("MM/dd/yyyy"))
        Press(Member(Of NavigatorUserControl)(panel, "bngPrimary"), ">")
        Assert.Equal("Infant", Member(Of Label)(panel, "lblCategoryData").Text)
        Assert.Equal("03/20/2026", Member(Of Label)(panel, "lblDOBData").Text)
        ' For the infant, the prenatal list shows no items at all, not merely none checked.
        Assert.Empty(Shown(Member(Of WICCheckedListBox)(panel, "chklstPrenatal")))
    End Sub

    <Fact>
    Public Sub AddMakesANewEditableContactWithTheFamilyCounselorFromActiveLists()
        Dim panel = Open().Panel
        ' The pregnancy is read before Add so the test can check that the new contact joins this
        ' very object's list.
        Dim pregnancy As cPregnancy = Member(Of BindingSource)(panel, "bsPregnancy").Current
        Dim contacts = Member(Of NavigatorUserControl)(panel, "baseNavigatorUserControl")
        Press(contacts, "Add")
        Dim added As cBFPCContact = panel.CurrentBFPC
        Assert.True(added.isNew)
        ' Assert.Same requires the very instance the panel holds to sit last in the pregnancy's
        ' list.
        Assert.Same(added, pregnancy.cBFPCContactList.Last())
        Assert.Equal(pregnancy.ID, added.Preg_ID)
        ' The counselor ID is filled in without any choice by the user, and the combo below shows
        ' it as Maria Lopez, the only name it offers.
        Assert.Equal(New Guid("bbbbbbbb-0000-0000-0000-000000000001"), added.BFPC_ID)
        Dim counselors = Member(Of WICComboBox)(panel, "cboPeerCounselor")
        Assert.False(counselors.ReadOnly)
        Assert.Equal("Maria Lopez", counselors.Text)
        Assert.Equal({"Maria Lopez"}, Shown(counselors))
        ' The contact types appear in this fixed order. These are the display names, while Choose
        ' and the stored file use codes such as TELE and MAIL.
        Assert.Equal({"No Answer", "Clinic Visit", "Home Visit", "Hospital Visit", "Telephone Support", "Peer Support Group", "Mailing", "Class Support"},
                     Shown(Member(Of WICComboBox)(panel, "cboContactType")))
        Assert.Equal({"Benefits of breastfeeding", "Getting started in the hospital", "Family support"}, Shown(Member(Of WICCheckedListBox)(panel, "chklstPrenatal")))
        ' Four postpartum topics are offered on a new contact, and none start ticked.
        Assert.Equal(4, Shown(Member(Of WICCheckedListBox)(panel, "chklstPostPartum")).Length)
        Assert.Empty(Checked(Member(Of WICCheckedListBox)(panel, "chklstPostPartum")))
        Assert.False(Member(Of WICCheckedListBox)(panel, "chklstPrenatal").ReadOnly)
    End Sub

    <Fact>
    Public Sub EditChangesTheContactAndItsTopicRows()
        Dim panel = Open().Panel
        ' Edit unlocks the current contact, and each Enter, Choose, Type or Tick below writes
        ' straight through to the bound objects. The asserts therefore read the objects, not the
        ' controls.
        Press(Member(Of NavigatorUserControl)(panel, "baseNavigatorUserControl"), "Edit")
        Enter(Member(Of WICDateTimePicker)(panel, "dtmContactDate"), Date.Today.AddDays(-1))
        ' Choose takes the code, while the combo displays the matching name, Telephone Support.
        Choose(Member(Of WICComboBox)(panel, "cboContactType"), "TELE")
        Type(Member(Of TextBox)(panel, "txtNotes"), "Called back.")
        Enter(Member(Of WICDateTimePicker)(panel, "dtmNextContactDate"), Date.Today)
        ' The next-contact and exit dates are stored on the pregnancy rather than on the contact,
        ' as the asserts at 91 and 92 show.
        Enter(Member(Of WICDateTimePicker)(panel, "dtmProgramExitDate"), Date.Today)
        ' Ticking a topic that was unticked adds a new documentation row marked isNew. Unticking a
        ' stored topic moves its row to cBFPCDocumentationDeletedList instead of dropping it.
        Tick(Member(Of WICCheckedListBox)(panel, "chklstPostPartum"), "Milk supply", True)
        Tick(Member(Of WICCheckedListBox)(panel, "chklstPostPartum"), "Latch and positioning", False)
        Dim contact As cBFPCContact = panel.CurrentBFPC
        Assert.Equal(Date.Today.AddDays(-1), contact.ContactDt.Date)
        Assert.Equal("TELE", contact.ContactTypeCd)
        Assert.Equal("Called back.", contact.Notes)
        Dim pregnancy As cPregnancy = Member(Of BindingSource)(panel, "bsPregnancy").Current
        Assert.Equal(Date.Today, pregnancy.BFPCNextContactDt.Value.Date)
        Assert.Equal(Date.Today, pregnancy.BFPCExitDt.Value.Date)
        Dim milkSupply As New Guid("e0e0e0e0-0000-0000-0000-000000000006")
        Assert.True(contact.cBFPCDocumentationList.Single(Function(d) d.BFPCT_ID = milkSupply).isNew)
        Assert.Equal(New Guid("e0e0e0e0-0000-0000-0000-000000000005"), contact.cBFPCDocumentationDeletedList.Single().BFPCT_ID)
        ' The contact began with two topics (latch, pumping). Adding Milk supply and removing
        ' Latch and positioning leaves 2 + 1 − 1 = 2 rows.
        Assert.Equal(2, contact.cBFPCDocumentationList.Count)
    End Sub

    <Fact>
    Public Sub ValidationShowsErrorsAndHoldsNavigationUntilCleared()
        Dim window As MainWindow = Open()
        Dim contacts = Member(Of NavigatorUserControl)(window.Panel, "baseNavigatorUserControl")
        Press(contacts, "Edit")
        ' The next-contact date is set to today first. The stored 01/10/2027 would otherwise trip
        ' the earlier-than-today rule once that date passes, so the future contact date stays the
        ' only error.
        Enter(Member(Of WICDateTimePicker)(window.Panel, "dtmNextContactDate"), Date.Today)
        Enter(Member(Of WICDateTimePicker)(window.Panel, "dtmContactDate"), Date.Today.AddDays(1))
        Assert.Equal({"Contact Date cannot be a future date."}, Errors(window))
        ' While any error is shown, the contact navigator refuses to move.
        Assert.False(CanPress(contacts, ">"))
        Enter(Member(Of WICDateTimePicker)(window.Panel, "dtmContactDate"), Date.Today)
        Assert.Empty(Errors(window))
        Assert.True(CanPress(contacts, ">"))
    End Sub

    <Fact>
    Public Sub SaveStoresTheFamilyAndReturnsThePanelToReadOnly()
        Dim window As MainWindow = Open()
        Dim panel = window.Panel
        Press(Member(Of NavigatorUserControl)(panel, "baseNavigatorUserControl"), "Edit")
        ' A date one day back trips the next-contact rule. Moving it 14 days ahead clears the rule
        ' again before saving.
        Enter(Member(Of WICDateTimePicker)(panel, "dtmNextContactDate"), Date.Today.AddDays(-1))
        Assert.NotEmpty(Errors(window))
        Enter(Member(Of WICDateTimePicker)(panel, "dtmNextContactDate"), Date.Today.AddDays(14))
        Choose(Member(Of WICComboBox)(panel, "cboContactType"), "TELE")
        Type(Member(Of TextBox)(panel, "txtNotes"), "Called back.")
        Tick(Member(Of WICCheckedListBox)(panel, "chklstPostPartum"), "Milk supply", True)
        ' Save writes the family to the data file, which StoredContact then reads back.
        Press(window.Commands, "Save")
        Dim contact As XElement = StoredContact(NewestContact)
        Assert.Equal("TELE", contact.@ContactTypeCd)
        Assert.Equal("Called back.", contact.@Notes)
        ' Two stored topics plus the newly ticked Milk supply give 3 documentation elements.
        Assert.Equal(3, contact.Descendants("cBFPCDocumentation").Count())
        ' The element two levels above the contact carries the pregnancy's BFPCNextContactDt.
        Assert.Equal(Date.Today.AddDays(14), DateTimeOffset.Parse(contact.Parent.Parent.@BFPCNextContactDt).Date)
        Assert.Equal(NewestContact, panel.CurrentBFPC.ID)
        ' After saving, the panel shows today as the modified date, stays on the same contact and
        ' returns every control to read-only.
        Assert.Equal(Date.Today.ToString("MM/dd/yyyy"), Member(Of Label)(panel, "lblmodifiedDate").Text)
        Assert.True(Member(Of WICComboBox)(panel, "cboContactType").ReadOnly)
        Assert.True(Member(Of WICCheckedListBox)(panel, "chklstPostPartum").ReadOnly)
        Assert.Empty(Errors(window))
    End Sub

    <Fact>
    Public Sub DeleteMovesTheContactToTheDeletedListAndResetsThePregnancyDates()
        Dim window As MainWindow = Open()
        Dim panel = window.Panel
        Dim contacts = Member(Of NavigatorUserControl)(panel, "baseNavigatorUserControl")
        Press(contacts, "Edit")
        ' Both pregnancy dates are changed to three days ahead before the delete. The asserts
        ' after it can then show that the delete puts back the stored values: no exit date, and a
        ' next contact of 01/10/2027.
        Enter(Member(Of WICDateTimePicker)(panel, "dtmNextContactDate"), Date.Today.AddDays(3))
        Enter(Member(Of WICDateTimePicker)(panel, "dtmProgramExitDate"), Date.Today.AddDays(3))
        Dim pregnancy As cPregnancy = Member(Of BindingSource)(panel, "bsPregnancy").Current
        ' The answer is queued before the press, because the confirmation box comes up during
        ' Delete.
        AnswerNextMessageBox(DialogResult.Yes)
        Press(contacts, "Delete")
        Assert.Equal(NewestContact, pregnancy.cBFPCContactDeletedList.Single().ID)
        ' Three contacts minus the deleted one leaves 2. The panel then shows the 04/02/2026
        ' contact, whose only topic is Milk supply.
        Assert.Equal(2, pregnancy.cBFPCContactList.Count)
        Assert.Equal({"Milk supply"}, Checked(Member(Of WICCheckedListBox)(panel, "chklstPostPartum")))
        Assert.Null(pregnancy.BFPCExitDt)
        Assert.Null(Member(Of WICDateTimePicker)(panel, "dtmProgramExitDate").NullableValue)
        Assert.Equal("01/10/2027", Member(Of WICDateTimePicker)(panel, "dtmNextContactDate").NullableValue.Value.ToString("MM/dd/yyyy"))
        ' The future exit date entered above no longer raises an error once it is reset.
        Assert.Empty(Errors(window))
        Press(window.Commands, "Save")
        Assert.Null(StoredContact(NewestContact))
        ' After Save, the deleted contact is absent from the file, and the pregnancy's element
        ' holds 2 contacts.
        Assert.Equal(2, Stored().Descendants("cPregnancy").Single(Function(p) p.@ID = pregnancy.ID.ToString()).Descendants("cBFPCContact").Count())
    End Sub

    <Fact>
    Public Sub RefreshReloadsTheFamilyAndShowOverAgeRebindsTheHeader()
        Dim window As MainWindow = Open()
        Dim data As XDocument = Stored()
        ' The data file is rewritten outside the program. Refresh must therefore reload from disk
        ' for the new note to appear.
        data.Descendants("cBFPCContact").First(Function(c) c.@ID = NewestContact.ToString()).@Notes = "Changed at another desk."
        data.Save(DataPath)
        Press(window.Commands, "Refresh")
        Assert.Equal("Changed at another desk.", Member(Of TextBox)(window.Panel, "txtNotes").Text)
        ' The description is changed only in memory. The label can show it only if the command
        ' rebinds the header from the loaded participant.
        window.Panel.CurrentParticipant.BFDescription = "Mostly Breastfeeding"
        Press(window.Commands, "Show over-age and deceased")
        Assert.Equal("Mostly Breastfeeding", Member(Of Label)(window.Panel, "lblBFDescriptionData").Text)
    End Sub

    <Fact>
    Public Sub SecurityFollowsAccessInsertDateAndCategory()
        ' The first contact's InsertDt is pinned ten days back, so its full rights do not depend
        ' on the date the tests run.
        Dim panel = Open(edit:=Sub(data) data.Descendants("cBFPCContact").First(Function(c) c.@ID = NewestContact.ToString()).@InsertDt = InFile(DateTimeOffset.Now.AddDays(-10))).Panel
        Dim contacts = Member(Of NavigatorUserControl)(panel, "baseNavigatorUserControl")
        Assert.Equal({True, True, True}, {CanPress(contacts, "Add"), CanPress(contacts, "Edit"), CanPress(contacts, "Delete")})
        Press(contacts, ">")
        ' The second contact allows Add but refuses Edit and Delete.
        Assert.Equal({True, False, False}, {CanPress(contacts, "Add"), CanPress(contacts, "Edit"), CanPress(contacts, "Delete")})
        Press(Member(Of NavigatorUserControl)(panel, "bngPrimary"), ">")
        ' With the infant participant selected, no button is allowed.
        Assert.Equal({False, False, False}, {CanPress(contacts, "Add"), CanPress(contacts, "Edit"), CanPress(contacts, "Delete")})
    End Sub

    <Fact>
    Public Sub FamilyAlertUpdatesReachTheProgram()
        Dim window As MainWindow = Open()
        Press(Member(Of NavigatorUserControl)(window.Panel, "baseNavigatorUserControl"), "Add")
        ' Add reports a FamilyMemberList alert in the window's alert line.
        Assert.StartsWith("Family alerts updated: FamilyMemberList", window.AlertLine.Text)
        Press(Member(Of NavigatorUserControl)(window.Panel, "baseNavigatorUserControl"), "Edit")
        Tick(Member(Of WICCheckedListBox)(window.Panel, "chklstPostPartum"), "Milk supply", True)
        Assert.StartsWith("Family alerts updated: BreadfeedingPeerCounseling", window.AlertLine.Text)
        ' The line is cleared so the next assert proves that entering the exit date raises an
        ' alert of its own.
        window.AlertLine.Text = ""
        Enter(Member(Of WICDateTimePicker)(window.Panel, "dtmProgramExitDate"), Date.Today)
        Assert.StartsWith("Family alerts updated: BreadfeedingPeerCounseling", window.AlertLine.Text)
    End Sub

    <Fact>
    Public Sub CloseRemovesThePanelAndItsMessages()
        Dim window As MainWindow = Open()
        Dim panel = window.Panel
        Press(Member(Of NavigatorUserControl)(panel, "baseNavigatorUserControl"), "Edit")
        Enter(Member(Of WICDateTimePicker)(panel, "dtmContactDate"), Date.Today.AddDays(1))
        Assert.NotEmpty(Errors(window))
        Press(window.Commands, "Close")
        Assert.Empty(Errors(window))
        ' Close clears the errors, sets the panel's bsBFPCContact field to Nothing and disposes
        ' the panel.
        Assert.Null(Member(Of BindingSource)(panel, "bsBFPCContact"))
        Assert.True(panel.IsDisposed)
    End Sub

    <Fact>
    Public Sub SummaryShowsThePregnancyItsEquipmentAndEveryContactNewestFirst()
        Dim window As MainWindow = Open()
        Dim summary = OpenSummary(window)
        Assert.Equal("Ana Maria Garcia", Member(Of Label)(summary, "lblNameDataval").Text)
        Assert.Equal("Breastfeeding", Member(Of Label)(summary, "lblCategoryData").Text)
        Assert.Equal("12-3", Member(Of Label)(summary, "lblLAClinicData").Text)
        Assert.Equal("100234", Member(Of Label)(summary, "lblFamilyIDData").Text)
        ' The label pair reads "ADD:" with the delivery date here. For a pregnant participant the
        ' same pair shows "EDD:".
        Assert.Equal("ADD: 03/20/2026", Member(Of Label)(summary, "lblDeliveryDate").Text & Member(Of Label)(summary, "lblDeliveryDateData").Text)
        Assert.Equal("(555) 123-4567", Member(Of Label)(summary, "lblPhoneData").Text)
        Assert.Equal("125 Main St, Apt: 4B, Springfield, IL 62701 1234", Member(Of Label)(summary, "lblAddressData").Text)
        Dim texts As String() = SummaryTexts(summary)
        ' The infant row begins at the infant's name, followed by label/value pairs. The weight is
        ' shown in pounds and ounces with a fraction, "7 lbs 8 5/8 oz".
        Assert.Equal({"Lucia Garcia", "Weeks Gestation:", "39", "DOB:", "03/20/2026", "Birth Weight:", "7 lbs 8 5/8 oz"}, texts.SkipWhile(Function(t) t <> "Lucia Garcia").Take(7).ToArray())
        Assert.Contains("03/25/2026 - Double electric breast pump, PIS-20931, 03/25/2026 - Milk storage bags, Nipple shield", texts)
        Dim dateAt As Func(Of String, Integer) = Function(d) Array.IndexOf(texts, d)
        ' The contacts' dates must appear newest first in the summary's texts.
        Assert.True(dateAt("11/20/2026") < dateAt("04/02/2026") AndAlso dateAt("04/02/2026") < dateAt("10/05/2025"))
        ' The 11 texts after the oldest contact's date are its label/value pairs. The infant's age
        ' is computed at run time because it changes with today's date.
        Assert.Equal({"BF PC:", "Kim Nguyen", "Contact Type:", "Clinic Visit", "Infant Current Age:", AgeOfLucia(), "Infant Current Weight:", "17 lbs 4 oz",
                      "Content Topics:", "Benefits of breastfeeding, Getting started in the hospital", "Notes:"},
                     texts.SkipWhile(Function(t) t <> "10/05/2025").Skip(1).Take(11).ToArray())
        ' The vertical scroll bar must have a positive range.
        Assert.True(Member(Of VScrollBar)(summary, "VScrollBar1").Maximum > 0)
        Dim popup As Form = summary.Parent
        Member(Of Panel)(summary, "pnlContact").Controls.OfType(Of Button)().Single(Function(b) b.Text = "&Close").PerformClick()
        ' Pending window messages are pumped so the close has taken effect before OpenForms is
        ' checked.
        Application.DoEvents()
        Assert.DoesNotContain(popup, Application.OpenForms.Cast(Of Form)())
    End Sub

    <Fact>
    Public Sub PrintFullSummaryBuildsEveryPageWithHeaderAndFooterImages()
        Dim summary = OpenSummary(Open())
        Dim preview As New PreviewPrintController
        ' A PreviewPrintController renders the pages without a printer. The number of page objects
        ' PrintSummary returns must match the pages it rendered.
        Dim pages = PrintSummary(summary, preview)
        Assert.Equal(preview.GetPreviewPageInfo().Length, pages.Count)
        ' All pages' lines are flattened into one list, and items with IsLine are dropped. Only
        ' text items are left to compare.
        Dim lines As String()() = pages.SelectMany(Function(p) p.Lines).Select(Function(l) l.Items.Where(Function(i) Not i.IsLine).Select(Function(i) i.Text).ToArray()).ToArray()
        Assert.Equal({"Name: ", "Ana Maria Garcia", "Category: ", "Breastfeeding"}, lines(1))
        Assert.Equal({"Infant's Name:", "Lucia Garcia", "DOB:", "03/20/2026"}, lines.First(Function(l) l.Length > 0 AndAlso l(0) = "Infant's Name:"))
        ' The printed equipment line ends at "Milk", shorter than the on-screen text asserted at
        ' 223.
        Assert.Equal({"BF Equipment:", "03/25/2026 - Double electric breast pump, PIS-20931, 03/25/2026 - Milk"}, lines.Single(Function(l) l.Contains("BF Equipment:")))
        ' On each contact line, item 1 is the date and item 3 is the counselor.
        Assert.Equal({"11/20/2026 Maria Lopez", "04/02/2026 Maria Lopez", "10/05/2025 Kim Nguyen"},
                     lines.Where(Function(l) l.Length > 0 AndAlso l(0) = "Contact Date:").Select(Function(l) l(1) & " " & l(3)).ToArray())
        ' The presenter is read as Object, so HeaderImage and FooterImage are reached late-bound.
        Dim presenter As Object = Member(Of Object)(summary, "_presenter")
        Assert.Equal(New Size(75, 75), CType(presenter.HeaderImage, Image).Size)
        Assert.Equal(New Size(200, 50), CType(presenter.FooterImage, Image).Size)
    End Sub

    <Fact>
    Public Sub PrintVisitFormPrintsAsManyPagesAsItsFooterCounts()
        ' A family member with no participant type, listed before the infant, is passed over.
        Dim summary = OpenSummary(Open(edit:=Sub(d) d.Descendants("cParticipant").First(Function(p) p.@FirstName = "Lucia").AddBeforeSelf(<cParticipant FirstName="Tom" LastName="Garcia"/>)))
        Dim preview As New PreviewPrintController
        ' The visit form has its own PrintDocument, pdvisit. It is printed through the preview
        ' controller so its rendered pages can be counted.
        Dim document = Member(Of PrintDocument)(summary, "pdvisit")
        document.PrintController = preview
        document.Print()
        Assert.Equal(2, preview.GetPreviewPageInfo().Length)
        ' The estimate from GetTotpages must agree with the 2 pages actually rendered.
        Assert.Equal(2, CInt(summary.GetTotpages()))
    End Sub

    <Fact>
    Public Sub PublicCallsOfThePanelAndTheSummary()
        Dim window As MainWindow = Open()
        ' The panel is driven through its IBFPC interface, not through controls.
        Dim view As IBFPC = window.Panel
        view.BindData(OldestContact)
        Assert.Equal(OldestContact, view.CurrentBFPC.ID)
        Assert.Equal("Kim Nguyen", Member(Of WICComboBox)(window.Panel, "cboPeerCounselor").Text)
        ' MakeReadOnly(False) unlocks the fields without pressing Edit.
        view.MakeReadOnly(False)
        Assert.False(Member(Of WICDateTimePicker)(window.Panel, "dtmContactDate").ReadOnly)
        Dim summary = OpenSummary(window)
        Assert.Equal("Clinic Visit", summary.GetContacttypeCd("CLNC"))
        Dim popup As Form = summary.Parent
        ' Calling OnCloseView on the summary's presenter must dispose the summary and close the
        ' popup form that holds it.
        CType(Member(Of Object)(summary, "_presenter"), BFPCSummaryPopupPresenter).OnCloseView()
        Application.DoEvents()
        Assert.True(summary.IsDisposed)
        Assert.DoesNotContain(popup, Application.OpenForms.Cast(Of Form)())
    End Sub

    ''' <summary>The infant's age as the summary gives it today.</summary>
    Private Shared Function AgeOfLucia() As String
        ' The birth date matches Lucia's DOB of 03/20/2026, so the expected text comes from the
        ' same AgeForInfant property rather than a fixed string.
        Return New cFamilyMember With {.BirthDtDate = New Date(2026, 3, 20)}.AgeForInfant
    End Function
End Class
