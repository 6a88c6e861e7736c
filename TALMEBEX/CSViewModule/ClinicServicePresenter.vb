Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.ClinicServicesDataModule.Interface.Services
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities
Imports TALMEBEX.LoginController.Interface.BusinessEntities
Imports TALMEBEX.LoginController.Interface.Services

Namespace TALMEBEX.CSViewModule.Enumerations
    ''' <summary>The family data whose alerts the program should bring up to date.</summary>
    Public Enum FamilyAlertUpdateData
        FamilyMemberList
        BreadfeedingPeerCounseling
    End Enum
End Namespace

Namespace TALMEBEX.CSViewModule

    ''' <summary>
    ''' Base of the clinic service panels' presenters: it answers the program's Save, Refresh and Close
    ''' commands, saves the family, and sends error messages and family alert updates to the program.
    ''' </summary>
    Public MustInherit Class ClinicServicePresenter(Of T) : Inherits Presenter(Of T)

        <EventPublication("ShowErrorMessages", PublicationScope.Global)>
        Public Event ErrorMessagesChanged As EventHandler(Of DataEventArgs(Of IList))

        <EventPublication("UpdateFamilyAlerts", PublicationScope.Global)>
        Public Event FamilyAlertsChanged As EventHandler(Of DataEventArgs(Of Enumerations.FamilyAlertUpdateData))

        <EventPublication("FamilySaved", PublicationScope.WorkItem)>
        Public Event FamilySaved As EventHandler

        Private _familyDataModule As IClinicServicesDataModuleService
        Private _userLoginService As ILoginService

        <ServiceDependency()>
        Public WriteOnly Property FamilyDataModule As IClinicServicesDataModuleService
            Set(ByVal value As IClinicServicesDataModuleService)
                _familyDataModule = value
            End Set
        End Property

        <ServiceDependency()>
        Public WriteOnly Property UserLoginService As ILoginService
            Set(ByVal value As ILoginService)
                _userLoginService = value
            End Set
        End Property

        <EventSubscription("Save", Thread:=ThreadOption.UserInterface)>
        Public Sub OnSave(ByVal sender As Object, ByVal e As EventArgs)
            Save()
        End Sub

        ''' <summary>The program has reloaded the family.</summary>
        <EventSubscription("RefreshFamily", Thread:=ThreadOption.UserInterface)>
        Public Sub OnFamilyRefreshed(ByVal sender As Object, ByVal e As EventArgs)
            OnRefreshFamily()
        End Sub

        <EventSubscription("CloseView", Thread:=ThreadOption.UserInterface)>
        Public Sub OnClose(ByVal sender As Object, ByVal e As EventArgs)
            PrepareToClose()
            CloseView()
            Dispose()
        End Sub

        Protected MustOverride Function Save() As Boolean

        Protected MustOverride Sub OnRefreshFamily()

        ''' <summary>The panel's messages leave the program's error list when it closes.</summary>
        Protected Overridable Sub PrepareToClose()
            DisplayErrorMessages(New List(Of cErrorMessage))
        End Sub

        ''' <summary>Stores the family; a refusal is shown as an error and gives False.</summary>
        Protected Function SaveBenefitFamily() As Boolean
            Try
                _familyDataModule.SaveBenefitFamily()
            Catch ex As InvalidOperationException
                DisplayErrorMessages(New List(Of cErrorMessage) From {New cErrorMessage With {.PublicErrorDc = ex.Message}})
                Return False
            End Try
            RaiseEvent FamilySaved(Me, EventArgs.Empty)
            Return True
        End Function

        ''' <summary>Shows the messages in the program's error list; an empty list clears it.</summary>
        Protected Sub DisplayErrorMessages(ByVal errorMessages As IList)
            RaiseEvent ErrorMessagesChanged(Me, New DataEventArgs(Of IList)(errorMessages))
        End Sub

        Public Sub UpdateFamilyAlerts(ByVal data As Enumerations.FamilyAlertUpdateData)
            RaiseEvent FamilyAlertsChanged(Me, New DataEventArgs(Of Enumerations.FamilyAlertUpdateData)(data))
        End Sub

        Public Function ConfirmDeletion(ByVal itemName As String) As Boolean
            Return MessageBox.Show("Are you sure you want to delete this " & itemName & "?", "Confirm Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes
        End Function

        ''' <summary>The user's access to the unit, or Nothing without any.</summary>
        Public Function GetAccess(ByVal unitName As String) As IUnitAccess
            Return _userLoginService.GetUserApplicationSetting().cUnitAccessList.FirstOrDefault(Function(a) a.UnitName = unitName)
        End Function

        ''' <summary>As GetAccess, with edit and delete refused once the record is older than the unit's EditDays.</summary>
        Public Function GetAccess(ByVal unitName As String, ByVal insertDate As DateTimeOffset) As IUnitAccess
            Dim access As cUnitAccess = GetAccess(unitName)
            If access Is Nothing OrElse Not access.EditDays.HasValue OrElse (Date.Today - insertDate.Date).Days <= access.EditDays.Value Then Return access
            Return New cUnitAccess With {.UnitName = unitName, .CanAdd = access.CanAdd}
        End Function
    End Class
End Namespace
