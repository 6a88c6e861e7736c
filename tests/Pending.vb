Imports BFPCStart
Imports TALMEBEX.BFPCPeerCounseller
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities

''' <summary>
''' Tests that fail on faults of the program itself, left out of the build (BFPCTests.vbproj) until
''' the program is mended; each names the job it belongs to.
''' </summary>
Public Class PendingTests : Inherits ProgramTest

    ''' <summary>
    ''' Job 5: a contact without a contact date is refused with message 9001. Validate tests
    ''' ContactDt.ToString = String.Empty, which a DateTimeOffset never gives, so the branch cannot fire.
    ''' </summary>
    <Fact>
    Public Sub ValidateRequiresAContactDate()
        Dim window As MainWindow = Open()
        Dim contact As New cBFPCContact(True) With {.BFPC_ID = Guid.NewGuid(), .ContactTypeCd = "NOAN"}
        Member(Of BFPCPresenter)(window.Panel, "_presenter").Validate(New cPregnancy, contact)
        Assert.Equal({"Contact Date is required."}, Errors(window))
    End Sub

    ''' <summary>
    ''' Job 15: GetTotalPages estimates the full summary's pages, contacts included. Its contact loop
    ''' adds each contact's height but never starts a new page, so it stays at 1 however many contacts.
    ''' </summary>
    <Fact>
    Public Sub GetTotalPagesCountsTheContacts()
        Dim window As MainWindow = Open()
        Dim pregnancy As cPregnancy = Member(Of BindingSource)(window.Panel, "bsPregnancy").Current
        For i As Integer = 1 To 12
            pregnancy.cBFPCContactList.Add(New cBFPCContact(True) With {.ContactDt = New Date(2025, 9, i), .ContactTypeCd = "MAIL", .Notes = "Short."})
        Next
        Dim summary = OpenSummary(window)
        Assert.True(summary.GetTotalPages(pregnancy) > 1)
    End Sub
End Class
