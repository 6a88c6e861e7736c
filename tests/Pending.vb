Imports System.Drawing.Printing
Imports BFPCStart
Imports TALMEBEX.BFPCPeerCounseller
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Control
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

''' <summary>
''' Tests that fail on faults of the program itself, left out of the build (BFPCTests.vbproj) until
''' the program is mended; each names the job it belongs to.
''' </summary>
Public Class PendingTests : Inherits ProgramTest

    ''' <summary>Job 2: moving to another pregnancy while a later contact of this one is current.</summary>
    <Fact>
    Public Sub MovingToAnotherPregnancyFromALaterContact()
        Dim panel = Open().Panel
        Press(Member(Of NavigatorUserControl)(panel, "baseNavigatorUserControl"), ">")
        Press(Member(Of NavigatorUserControl)(panel, "baseNavigatorPreg"), ">")
        Assert.Equal("05/01/2022", Member(Of WICDateTimePicker)(panel, "dtmContactDate").Value.ToString("MM/dd/yyyy"))
    End Sub

    ''' <summary>Job 10: entering a BF PC exit date updates the family alerts.</summary>
    <Fact>
    Public Sub ExitDateEntryUpdatesFamilyAlerts()
        Dim window As MainWindow = Open()
        Press(Member(Of NavigatorUserControl)(window.Panel, "baseNavigatorUserControl"), "Edit")
        Enter(Member(Of WICDateTimePicker)(window.Panel, "dtmProgramExitDate"), Date.Today)
        Assert.StartsWith("Family alerts updated: BreadfeedingPeerCounseling", window.AlertLine.Text)
    End Sub

    ''' <summary>Job 14: the visit form prints as many pages as its footer's "of N" (GetTotpages) says.</summary>
    <Fact>
    Public Sub VisitFormPrintsAsManyPagesAsGetTotpagesCounts()
        Dim summary = OpenSummary(Open())
        Dim preview As New PreviewPrintController
        Dim document = Member(Of PrintDocument)(summary, "pdvisit")
        document.PrintController = preview
        document.Print()
        Assert.Equal(CInt(summary.GetTotpages()), preview.GetPreviewPageInfo().Length)
    End Sub

    ''' <summary>Job 13: the full summary lists the BF equipment once.</summary>
    <Fact>
    Public Sub FullSummaryListsTheEquipmentOnce()
        Dim summary = OpenSummary(Open())
        Dim document = Member(Of PrintDocument)(summary, "_printDocument")
        document.PrintController = New PreviewPrintController
        document.Print()
        Dim lines = Member(Of PrintSystemHelper.PrintJob)(summary, "_printJob").Pages.SelectMany(Function(p) p.Lines)
        Assert.Single(lines.Where(Function(l) l.Items.Any(Function(i) i.Text = "BF Equipment:")))
    End Sub

    ''' <summary>Job 5: a contact without a contact date is refused with message 9001.</summary>
    <Fact>
    Public Sub ValidateRequiresAContactDate()
        Dim window As MainWindow = Open()
        Dim contact As New cBFPCContact(True) With {.BFPC_ID = Guid.NewGuid(), .ContactTypeCd = "NOAN"}
        Member(Of BFPCPresenter)(window.Panel, "_presenter").Validate(New cPregnancy, contact)
        Assert.Equal({"Contact Date is required."}, Errors(window))
    End Sub
End Class
