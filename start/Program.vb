Imports TALMEBEX.BFPCController.Interface.Services
Imports TALMEBEX.BFPCController.Services
Imports TALMEBEX.BFPCPeerCounseller
Imports TALMEBEX.ClinicServer
Imports TALMEBEX.ClinicServicesDataModule.Interface.Services
Imports TALMEBEX.ClinicServicesDataModule.Services
Imports TALMEBEX.CodeController.Interface.Services
Imports TALMEBEX.CodeController.Services
Imports TALMEBEX.CSViewModule.Enumerations
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities
Imports TALMEBEX.ErrorMessageController.Interface.Services
Imports TALMEBEX.ErrorMessageController.Services
Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.LAClinicCountiesController.Interface.Services
Imports TALMEBEX.LAClinicCountiesController.Services
Imports TALMEBEX.LoginController.Interface.Services
Imports TALMEBEX.LoginController.Services
Imports TALMEBEX.OperationController.Interface.Services
Imports TALMEBEX.OperationController.Services
Imports TALMEBEX.UIOutputImageController.Interface.Services
Imports TALMEBEX.UIOutputImageController.Services

''' <summary>
''' The host program's part: loads the data file, puts the services in the root WorkItem, and shows the
''' BF PC Documentation panel with the commands its presenters listen for.
''' Arguments: [data file] [family ID, default the first family] [participant number in the family, default 1].
''' </summary>
Public Module Program
    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment on the UI thread for COM-based features such
    ''' as the clipboard, drag and drop and the common dialogs.
    ''' </summary>
    <STAThread()>
    Public Sub Main(ByVal args As String())
        Application.EnableVisualStyles()
        ' The three arguments are optional and positional, and CInt throws on a non-numeric value.
        ' The default data path is relative to the working directory. For example, "data.xml 12 2"
        ' opens the family whose FFFamilyID is 12 at its second participant, and no arguments
        ' opens the first family at its first participant.
        Application.Run(New MainWindow(CreateWorkItem(If(args.Length > 0, args(0), "stubs/ClinicServer/clinic-data.xml"),
            If(args.Length > 1, CInt(args(1)), 0), If(args.Length > 2, CInt(args(2)), 1))))
    End Sub

    Public Function CreateWorkItem(ByVal dataPath As String, ByVal familyId As Integer, ByVal participantNumber As Integer) As WorkItem
        Dim store As New ClinicStore(dataPath)
        Dim families = store.Load().Families
        Dim login As New LoginService(store)
        ' A family ID of 0 selects the first family in the file. Any other value must match some
        ' family's FFFamilyID, or First throws InvalidOperationException. The service receives
        ' that family's Guid ID, not the FFFamilyID.
        Dim dataModule As New ClinicServicesDataModuleService(store, login, If(familyId = 0, families(0), families.First(Function(f) f.FFFamilyID = familyId)).ID)
        ' The participant number is 1-based, so number 1 selects index 0. This assignment replaces
        ' whatever participant the service held after it was constructed.
        dataModule.CurrentParticipant = dataModule.BenefitFamily.CurrentParticipants(participantNumber - 1)
        ' Every service is registered under its interface before the window is built, because
        ' building the panel through SmartParts.AddNew injects these services into it. That is why
        ' CreateWorkItem must run before New MainWindow. The same login instance serves both the
        ' WorkItem and the data module.
        Dim root As New WorkItem
        root.Services.Add(Of ILoginService)(login)
        root.Services.Add(Of IClinicServicesDataModuleService)(dataModule)
        root.Services.Add(Of IBFPCService)(New BFPCService(store))
        root.Services.Add(Of ICodeService)(New CodeService(store))
        root.Services.Add(Of IErrorMessageService)(New ErrorMessageService(store))
        root.Services.Add(Of ILocalAgencyService)(New LocalAgencyService)
        root.Services.Add(Of IOperationService)(New OperationService(store))
        root.Services.Add(Of IUIOutputImageService)(New UIOutputImageService(store))
        root.Services.Add(Of IEntityTranslatorService)(New EntityTranslatorService)
        Return root
    End Function
End Module

''' <summary>The main window: the panel, the program's commands, the error list and the family alert line.</summary>
Public Class MainWindow : Inherits Form
    ''' <summary>
    ''' These four publications are global, so the topic name alone links each one to any matching
    ''' subscription in the WorkItem tree. They are wired only when the window is added to the
    ''' WorkItem's Items at the end of the constructor.
    ''' </summary>
    <EventPublication("Save", PublicationScope.Global)>
    Public Event SaveCommand As EventHandler

    <EventPublication("RefreshFamily", PublicationScope.Global)>
    Public Event RefreshCommand As EventHandler

    <EventPublication("ShowOverAgeAndDeceased", PublicationScope.Global)>
    Public Event ShowOverAgeAndDeceased As EventHandler

    <EventPublication("CloseView", PublicationScope.Global)>
    Public Event CloseCommand As EventHandler

    Public ReadOnly Panel As BreastFeedingPeerCounseling
    Public ReadOnly ErrorList As New ListBox With {.Dock = DockStyle.Bottom, .Height = 80}
    Public ReadOnly AlertLine As New ToolStripStatusLabel
    Public ReadOnly Commands As New ToolStrip
    Private ReadOnly _workItem As WorkItem

    Public Sub New(ByVal workItem As WorkItem)
        _workItem = workItem
        Dim host As New Panel With {.Dock = DockStyle.Fill, .AutoScroll = True}
        Dim status As New StatusStrip
        status.Items.Add(AlertLine)
        ' Save only raises the topic; all saving happens in the subscribers.
        Commands.Items.Add("Save", Nothing, Sub() RaiseEvent SaveCommand(Me, EventArgs.Empty))
        Commands.Items.Add("Refresh", Nothing, Sub()
                                                   ' The family is reloaded first, so subscribers
                                                   ' handling RefreshFamily read the new copy. Swapping
                                                   ' these two steps would let them redraw the old one.
                                                   _workItem.Services.Get(Of IClinicServicesDataModuleService)().RefreshBenefitFamily()
                                                   RaiseEvent RefreshCommand(Me, EventArgs.Empty)
                                               End Sub)
        Commands.Items.Add("Show over-age and deceased", Nothing, Sub() RaiseEvent ShowOverAgeAndDeceased(Me, EventArgs.Empty))
        Commands.Items.Add("Close", Nothing, Sub() RaiseEvent CloseCommand(Me, EventArgs.Empty))
        ' Docking runs from the last control in the collection to the first. The toolbar and
        ' status strip are therefore placed before the error list, and the Fill host, added first,
        ' takes whatever space is left.
        Controls.AddRange(New Control() {host, ErrorList, status, Commands})
        ' Creating the panel through the WorkItem is what gives it its injected services.
        Panel = workItem.SmartParts.AddNew(Of BreastFeedingPeerCounseling)()
        ' Without a border, the panel shows as a plain area inside the host rather than as a
        ' framed window.
        Panel.FormBorderStyle = FormBorderStyle.None
        Text = Panel.Text
        host.Controls.Add(Panel)
        Panel.Show()
        ClientSize = New Size(820, 680)
        ' Adding the window to the WorkItem connects its publications and subscriptions. The
        ' command buttons can only be clicked after this point, so their events reach the
        ' presenters.
        workItem.Items.Add(Me)
    End Sub

    ''' <summary>
    ''' ThreadOption.UserInterface runs the handler on the UI thread, which is required because it
    ''' changes controls.
    ''' </summary>
    <EventSubscription("ShowErrorMessages", Thread:=ThreadOption.UserInterface)>
    Public Sub OnShowErrorMessages(ByVal sender As Object, ByVal e As DataEventArgs(Of IList))
        ' The list always shows only the latest set of messages, so an empty set clears it.
        ErrorList.Items.Clear()
        ' Each item is cast to cErrorMessage as the loop reads it, so an item of any other type
        ' throws InvalidCastException.
        For Each message As cErrorMessage In e.Data
            ErrorList.Items.Add(message.PublicErrorDc)
        Next
    End Sub

    <EventSubscription("UpdateFamilyAlerts", Thread:=ThreadOption.UserInterface)>
    Public Sub OnUpdateFamilyAlerts(ByVal sender As Object, ByVal e As DataEventArgs(Of FamilyAlertUpdateData))
        ' The "T" format is the current culture's long time pattern.
        AlertLine.Text = "Family alerts updated: " & e.Data.ToString() & " at " & Date.Now.ToString("T")
    End Sub

    ''' <summary>LoadPopUp: the summary of the pregnancy and contact in the WorkItem's state, in a window of its own.</summary>
    <EventSubscription("", Thread:=ThreadOption.UserInterface)>
    Public Sub OnLoadPopUp(ByVal sender As Object, ByVal e As EventArgs)
        ' The summary is built through the WorkItem so that its presenter can read the pregnancy
        ' and contact from the WorkItem's state.
        Dim summary As BreastFeedingPeerCounselingSimmary = _workItem.SmartParts.AddNew(Of BreastFeedingPeerCounselingSimmary)()
        Dim popup As New Form With {.Text = summary.Text, .AutoScroll = True, .ClientSize = New Size(720, 620), .StartPosition = FormStartPosition.CenterParent}
        popup.Controls.Add(summary)
        ' If the summary closes itself, its wrapper window closes with it, so no empty popup is
        ' left open.
        AddHandler summary.FormClosed, Sub() popup.Close()
        summary.Show()
        ' Passing Me as owner keeps the popup above the main window and closes it along with that
        ' window. The popup is modeless, so the main window stays usable.
        popup.Show(Me)
    End Sub
End Class
