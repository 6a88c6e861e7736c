Imports System.ComponentModel
Imports TALMEBEX.BFPCController.Interface.BusinessEntities
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Control
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

''' <summary>The rules of the framework's lists, printing helper and controls, and of the entities, through the types themselves.</summary>
Public Class FrameworkTests : Inherits ProgramTest

    ''' <summary>
    ''' Each entity gets a fresh Guid, so two IDs never coincide unless a test copies one, as the
    ''' checked-list test does to match an entry by ID alone.
    ''' </summary>
    Private Shared Function Topic(ByVal name As String, ByVal type As String, ByVal status As String) As cBFPCDocType
        Return New cBFPCDocType With {.ID = Guid.NewGuid(), .NameWithYield = name, .DocTypeCd = type, .Status = status}
    End Function

    ''' <summary>A shown form holding the control, so its bindings work.</summary>
    Private Shared Function Shown(Of T As Control)(ByVal control As T) As T
        ' Bindings need a BindingContext, which the form supplies once the control sits on it.
        ' Showing the form and pumping messages lets handles and bindings settle before the test
        ' asserts.
        Dim form As New Form
        form.Controls.Add(control)
        form.Show()
        Application.DoEvents()
        Return control
    End Function

    <Fact>
    Public Sub ClientListSortsByAPropertyInEitherDirection()
        ' The Nothing name must sort before every text ascending and after every text descending,
        ' so a null value compares lowest rather than failing.
        Dim list As New ClientList(Of cBFPCDocType) From {Topic("b", "POST", "A"), Topic(Nothing, "PREN", "A"), Topic("c", "PREN", "I"), Topic("a", "POST", "A")}
        list.SortList("NameWithYield", ListSortDirection.Ascending)
        Assert.Equal({Nothing, "a", "b", "c"}, list.Select(Function(t) t.NameWithYield).ToArray())
        list.SortList("NameWithYield", ListSortDirection.Descending)
        Assert.Equal({"c", "b", "a", Nothing}, list.Select(Function(t) t.NameWithYield).ToArray())
    End Sub

    <Fact>
    Public Sub ClientListFindsTheItemsMatchingEveryCondition()
        Dim list As New ClientList(Of cBFPCDocType) From {Topic("a", "POST", "A"), Topic("b", "PREN", "A"), Topic("c", "POST", "I"), Topic("d", "POST", "A")}
        Dim found As New ClientList(Of cBFPCDocType)
        ' Every entry of the Hashtable must match. c is POST but has status I, and b is A but
        ' PREN, which leaves a and d in list order. Results go into the passed list rather than a
        ' return value.
        list.FindIntheList(New Hashtable From {{"Status", "A"}, {"DocTypeCd", "POST"}}, found)
        Assert.Equal({"a", "d"}, found.Select(Function(t) t.NameWithYield).ToArray())
        Assert.Equal("b", list.FindFirstInTheList(New Hashtable From {{"DocTypeCd", "PREN"}}).NameWithYield)
        ' When no item matches, the method gives Nothing rather than throwing.
        Assert.Null(list.FindFirstInTheList(New Hashtable From {{"Status", "X"}}))
    End Sub

    ''' <summary>
    ''' Text is cut every length characters and at each line break. In the second case ab ends at
    ''' the CRLF, which is dropped, and cdef starts a fresh count, giving cde and f. A bare LF
    ''' breaks too, and empty text gives one empty chunk, since splitting "" yields a single empty
    ''' string.
    ''' </summary>
    <Theory>
    <InlineData("abcdefg", 3, "abc|def|g")>
    <InlineData("ab" & vbCrLf & "cdef", 3, "ab|cde|f")>
    <InlineData("one" & vbLf & "two", 70, "one|two")>
    <InlineData("", 5, "")>
    Public Sub SplitStringByLengthAndCRLFBreaksAtLengthAndLineBreaks(ByVal text As String, ByVal length As Integer, ByVal chunks As String)
        Assert.Equal(chunks.Split("|"c), PrintSystemHelper.SplitStringByLengthAndCRLF(text, length).ToArray())
    End Sub

    <Fact>
    Public Sub DatePickerWritesAnEnteredDateBackAndRaisesValidDateEntered()
        Dim contact As New cBFPCContact(True) With {.ContactDt = New DateTimeOffset(2026, 1, 5, 0, 0, 0, TimeSpan.Zero)}
        Dim picker = Shown(New WICDateTimePicker)
        ' Update mode Never stops the Binding from writing on its own, so the write-back expected
        ' after Enter has to come from the picker itself.
        picker.DataBindings.Add(New Binding("Offset", New BindingSource With {.DataSource = New ClientList(Of cBFPCContact) From {contact}}, "ContactDt", True, DataSourceUpdateMode.Never))
        Dim entered As Integer = 0
        AddHandler picker.ValidDateEntered, Sub() entered += 1
        Assert.Equal(New Date(2026, 1, 5), picker.Value)
        ' Setting Value directly without pumping messages must leave both the entity and the event
        ' count unchanged. Enter differs only by running DoEvents afterwards.
        picker.Value = New Date(2026, 2, 1)
        Assert.Equal(New Date(2026, 1, 5), contact.ContactDt.Date)
        Assert.Equal(0, entered)
        Enter(picker, New Date(2026, 3, 1))
        Assert.Equal(New Date(2026, 3, 1), contact.ContactDt.Date)
        Assert.Equal(1, entered)
        ' While ReadOnly, an entered date must neither reach the entity nor raise
        ' ValidDateEntered.
        picker.ReadOnly = True
        Enter(picker, New Date(2026, 4, 1))
        Assert.Equal(New Date(2026, 3, 1), contact.ContactDt.Date)
        Assert.Equal(1, entered)
    End Sub

    <Fact>
    Public Sub DatePickerShowsANullableDateBlank()
        Dim pregnancy As New cPregnancy
        Dim picker = Shown(New WICDateTimePicker With {.CanBeNull = True})
        picker.DataBindings.Add(New Binding("NullableOffset", New BindingSource With {.DataSource = New ClientList(Of cPregnancy) From {pregnancy}}, "BFPCExitDt", True, DataSourceUpdateMode.Never))
        Assert.Null(picker.NullableValue)
        ' A single space as CustomFormat is how the blank null date is expected to show.
        Assert.Equal(" ", CType(picker, DateTimePicker).CustomFormat)
        Enter(picker, New Date(2026, 3, 1))
        Assert.Equal(New Date(2026, 3, 1), pregnancy.BFPCExitDt.Value.Date)
        Assert.Equal(New Date(2026, 3, 1), picker.NullableValue.Value)
    End Sub

    <Fact>
    Public Sub DatePickerTakesTheDateItHoldsHiddenWhenItIsPickedWhileBlank()
        Dim pregnancy As New cPregnancy
        Dim picker = Shown(New WICDateTimePicker With {.CanBeNull = True})
        picker.DataBindings.Add(New Binding("NullableOffset", New BindingSource With {.DataSource = New ClientList(Of cPregnancy) From {pregnancy}}, "BFPCExitDt", True, DataSourceUpdateMode.Never))
        Dim entered As Integer = 0
        AddHandler picker.ValidDateEntered, Sub() entered += 1
        ' While blank, the control still holds a date underneath. Picking that same date changes
        ' no value, yet the test expects it to count as an entry and be written back.
        Dim hidden As Date = CType(picker, DateTimePicker).Value
        Dim calendar = Member(Of MonthCalendar)(picker, "month_calendar")
        ' OnDateSelected is protected, so reflection raises the calendar's selection as a user's
        ' pick would, with month_calendar reached through Harness.Member.
        GetType(MonthCalendar).GetMethod("OnDateSelected", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(calendar, {New DateRangeEventArgs(hidden.Date, hidden.Date)})
        Assert.Equal(1, entered)
        Assert.Equal(hidden.Date, pregnancy.BFPCExitDt.Value.Date)
        Assert.Equal(hidden.Date, picker.NullableValue.Value.Date)
    End Sub

    <Fact>
    Public Sub CheckedListChecksTheBoundEntriesWithoutItemCheckAndKeepsThemWhileReadOnly()
        Dim list = Shown(New WICCheckedListBox With {.DisplayMember = "NameWithYield", .ValueMember = "ID", .CheckedMember = "ID"})
        Dim topics As New ClientList(Of cBFPCDocType) From {Topic("a", "POST", "A"), Topic("b", "POST", "A"), Topic("c", "POST", "A")}
        Dim checks As Integer = 0
        AddHandler list.ItemCheck, Sub() checks += 1
        ' The second list holds new entities that share only their ID with topics(2), so checking
        ' goes by CheckedMember value, not by reference. Binding must check them without raising
        ' ItemCheck.
        list.SetBindingSource(Of cBFPCDocType, cBFPCDocType)(topics, New List(Of cBFPCDocType) From {New cBFPCDocType With {.ID = topics(2).ID}})
        Assert.Equal({"a", "b", "c"}, Harness.Shown(list))
        Assert.Equal({"c"}, Checked(list))
        Assert.Equal(0, checks)
        list.ReadOnly = True
        ' ReadOnly blocks both the check and its ItemCheck.
        list.SetItemChecked(0, True)
        Assert.Equal({"c"}, Checked(list))
        Assert.Equal(0, checks)
        list.ReadOnly = False
        list.SetItemChecked(0, True)
        Assert.Equal({"a", "c"}, Checked(list))
        Assert.Equal(1, checks)
    End Sub

    <Fact>
    Public Sub ComboOffersTheActiveListWhileEditableAndShowsEveryItemReadOnly()
        Dim active As New cBFPCReadOnly With {.ID = Guid.NewGuid(), .FirstName = "Maria", .LastName = "Lopez"}
        Dim retired As New cBFPCReadOnly With {.ID = Guid.NewGuid(), .FirstName = "Rosa", .LastName = "Diaz"}
        Dim contact As New cBFPCContact(True) With {.BFPC_ID = retired.ID}
        ' Starting ReadOnly, the combo lists MyList, so the retired entry bound in contact still
        ' has a text to show, and the control is expected to be disabled.
        Dim combo = Shown(New WICComboBox With {.DisplayMember = "FirstLastName", .ValueMember = "ID", .ReadOnly = True})
        combo.MyList = New ClientList(Of cBFPCReadOnly) From {active, retired}
        combo.MyActiveList = New ClientList(Of cBFPCReadOnly) From {active}
        combo.DataBindings.Add(New WicBinding("SelectedValue", New BindingSource With {.DataSource = New ClientList(Of cBFPCContact) From {contact}}, "BFPC_ID", True))
        Assert.Equal("Rosa Diaz", combo.Text)
        Assert.Equal({"Maria Lopez", "Rosa Diaz"}, Harness.Shown(combo))
        Assert.False(combo.Enabled)
        ' Going editable swaps in MyActiveList, which lacks Rosa. The contact must still keep the
        ' retired ID, so the swap must not write back.
        combo.ReadOnly = False
        Assert.Equal({"Maria Lopez"}, Harness.Shown(combo))
        Assert.Equal(retired.ID, contact.BFPC_ID)
        combo.ReadOnly = True
        Assert.Equal("Rosa Diaz", combo.Text)
        combo.ReadOnly = False
        ' Choosing while editable is expected to write the ID into the contact through the
        ' WicBinding without an explicit WriteValue.
        combo.SelectedValue = active.ID
        Assert.Equal(active.ID, contact.BFPC_ID)
    End Sub

    <Fact>
    Public Sub NavigatorMovesAndShowsThePosition()
        Dim source As New BindingSource With {.DataSource = New ClientList(Of cBFPCContact) From {
            New cBFPCContact With {.ContactDt = New Date(2026, 3, 1)}, New cBFPCContact With {.ContactDt = New Date(2026, 2, 1)}, New cBFPCContact With {.ContactDt = New Date(2026, 1, 1)}}}
        Dim navigator = Shown(New NavigatorUserControl With {.BindingSource = source, .DisplayMember = "recordedDtstring"})
        ' The order is first, previous, next, last. At position 0 of 3, only the forward pair is
        ' enabled.
        Assert.Equal({False, False, True, True}, {CanPress(navigator, "|<"), CanPress(navigator, "<"), CanPress(navigator, ">"), CanPress(navigator, ">|")})
        ' The position text is the DisplayMember value, two spaces, then the position counted from
        ' 1 and the count.
        Assert.Contains("03/01/2026  (1 of 3)", Texts(navigator))
        Press(navigator, ">|")
        Assert.Equal(2, source.Position)
        Assert.Equal({True, True, False, False}, {CanPress(navigator, "|<"), CanPress(navigator, "<"), CanPress(navigator, ">"), CanPress(navigator, ">|")})
        Press(navigator, "<")
        Assert.Equal(1, source.Position)
        ' Setting Handled in a MovePreviousItemClick handler cancels the move, leaving position 1
        ' and the 2 of 3 text.
        AddHandler navigator.MovePreviousItemClick, Sub(sender, e) e.Handled = True
        Press(navigator, "<")
        Assert.Equal(1, source.Position)
        Assert.Contains("02/01/2026  (2 of 3)", Texts(navigator))
    End Sub

    <Fact>
    Public Sub NavigatorButtonStatesAndNavigationReachTheParent()
        Dim source As New BindingSource With {.DataSource = New ClientList(Of cBFPCContact) From {New cBFPCContact, New cBFPCContact}}
        Dim parent As New NavigatorUserControl With {.BindingSource = New BindingSource With {.DataSource = New ClientList(Of cBFPCContact) From {New cBFPCContact, New cBFPCContact}}}
        ' With edit unused, its button is hidden (Available is false), while a disabled delete
        ' button stays visible but cannot be pressed.
        Dim navigator = Shown(New NavigatorUserControl With {.BindingSource = source, .NavigatorEditIsUsed = False, .NavigatorDeleteIsEnabled = False})
        ' Once linked as the child, this navigator's EnableNavigation drives the parent's. Turning
        ' it off disables the parent's buttons and its flag, and turning it on brings them back.
        parent.MychildNavigator = navigator
        Dim added As Integer = 0
        AddHandler navigator.AddNewItemClick, Sub() added += 1
        Press(navigator, "Add")
        Assert.Equal(1, added)
        Assert.False(ToolItem(navigator, "Edit").Available)
        Assert.False(CanPress(navigator, "Delete"))
        navigator.EnableNavigation = False
        Assert.False(CanPress(navigator, ">"))
        Assert.False(parent.EnableNavigation)
        Assert.False(CanPress(parent, ">"))
        navigator.EnableNavigation = True
        Assert.True(CanPress(parent, ">"))
    End Sub

    ''' <summary>
    ''' This takes the first tool strip and its first item with the exact text. First throws when no
    ''' item has that text.
    ''' </summary>
    Private Shared Function ToolItem(ByVal navigator As NavigatorUserControl, ByVal text As String) As ToolStripItem
        Return navigator.Controls.OfType(Of ToolStrip)().First().Items.Cast(Of ToolStripItem)().First(Function(i) i.Text = text)
    End Function

    ''' <summary>
    ''' Every item's text is returned, labels included, so tests can look for the position text with
    ''' Contains.
    ''' </summary>
    Private Shared Function Texts(ByVal navigator As NavigatorUserControl) As String()
        Return navigator.Controls.OfType(Of ToolStrip)().First().Items.Cast(Of ToolStripItem)().Select(Function(i) i.Text).ToArray()
    End Function

    <Theory>
    <InlineData("P", "Pregnant", True, False, False, False, False)>
    <InlineData("b ", "Breastfeeding", False, True, False, False, False)>
    <InlineData("N", "Not Breastfeeding", False, False, True, False, False)>
    <InlineData("I", "Infant", False, False, False, True, False)>
    <InlineData("C", "Child", False, False, False, False, True)>
    <InlineData(Nothing, "NA", False, False, False, False, False)>
    Public Sub ParticipantTypeCodeGivesTheCategoryAndFlags(ByVal code As String, ByVal category As String, ByVal pregnant As Boolean, ByVal breastfeeding As Boolean, ByVal notBreastfeeding As Boolean, ByVal infant As Boolean, ByVal child As Boolean)
        ' The code "b " shows that letter case and surrounding spaces must not matter. Nothing
        ' gives NA with every flag false, and each other code sets exactly one flag.
        Dim participant As New cParticipant With {.CurrentParticipantType = New cParticipantType With {.ParticipantTypeCD = code}}
        Assert.Equal(category, participant.CurrentParticipantType.Category)
        Assert.Equal({pregnant, breastfeeding, notBreastfeeding, infant, child},
                     {participant.IsPregnant, participant.IsBreastfeeding, participant.IsNotBreastfeeding, participant.IsInfant, participant.IsChild})
    End Sub

    <Fact>
    Public Sub AgesFollowTheBirthDate()
        Dim born As Func(Of Date, cFamilyMember) = Function(d) New cFamilyMember With {.BirthDtDate = d}
        ' Exactly 24 months gives years, and one day short gives 23 months, so a month counts only
        ' once its day is reached. Likewise, 5 months less a day gives 4.
        Assert.Equal("2 Years", born(Date.Today.AddMonths(-24)).Age)
        Assert.Equal("23 Months", born(Date.Today.AddMonths(-24).AddDays(1)).Age)
        Assert.Equal(4, born(Date.Today.AddMonths(-5).AddDays(1)).AgeInMonths)
        Dim firstOfMonth As New Date(Date.Today.Year, Date.Today.Month, 1)
        ' For a birth on the first of the month two months back, on the 10th of this month the
        ' expected text is 2 Mos 9 Days.
        Assert.Equal("2 Mos " & (Date.Today.Day - 1) & " Days", born(firstOfMonth.AddMonths(-2)).AgeForInfant)
        Dim unknown As New cFamilyMember
        ' With no birth date set, both texts are empty rather than an error.
        Assert.Equal({"", ""}, {unknown.Age, unknown.AgeForInfant})
    End Sub

    <Fact>
    Public Sub NamesAndPhoneNumbersAreFormatted()
        ' A blank middle name adds no extra space, and the suffix follows the last name.
        Assert.Equal("Ana Garcia Jr", New cFamilyMember With {.FirstName = "Ana", .MiddleName = " ", .LastName = "Garcia", .LastNameSuffix = "Jr"}.FullNameFirstNameFirst)
        ' Seven digits get a dash after the third. The trimmed 12345 is not seven long, so it is
        ' shown without a dash after the area code.
        Assert.Equal("(555) 123-4567", New cBenefitFamily With {.HomePhoneAreaCd = "555", .HomePhoneNr = "1234567"}.FormattedHomePhoneNumber)
        Assert.Equal("(555) 12345", New cBenefitFamily With {.HomePhoneAreaCd = "555", .HomePhoneNr = " 12345 "}.FormattedHomePhoneNumber)
    End Sub

    <Theory>
    <InlineData(7.5390625, True, True, "7 lbs 8 5/8 oz")>
    <InlineData(7.5390625, False, True, "7-8 5/8")>
    <InlineData(7.53125, True, True, "7 lbs 8 1/2 oz")>
    <InlineData(7.5390625, True, False, "7 lbs 9 oz")>
    <InlineData(7.999, True, False, "8 lbs 0 oz")>
    <InlineData(17.25, True, True, "17 lbs 4 oz")>
    Public Sub WeightsAreGivenInPoundsAndOunces(ByVal pounds As Double, ByVal withLabel As Boolean, ByVal ageLimited As Boolean, ByVal text As String)
        ' InlineData cannot hold Decimal, so pounds arrive as Double. 7.5390625 lb leaves
        ' 0.5390625 × 16 = 8.625 oz, shown as 8 5/8 when age-limited and rounded to 9 otherwise.
        ' 7.999 lb is 15.984 oz, which rounds to 16 and carries into 8 lbs 0 oz. Without the
        ' label, pounds and ounces are joined by a dash.
        Assert.Equal(text, cAnthropometric.convertDecimaltoFractionWithLabel(withLabel, CDec(pounds), ageLimited))
    End Sub
End Class
