' Acts as the presenter between the IBFPC view and the injected clinic data module, code, login,
' BFPC and local agency services. Most properties read or write state held by those services
' rather than by the presenter, so the services must be injected before any getter runs. Validate
' checks the current pregnancy and contact, looks up each failure's text through
' IErrorMessageService, sends the list to the view, and keeps the joined text in _strErrorMsg.
' Save calls SaveBenefitFamily and, on success, rebinds the view, makes it read-only and clears
' the errors. ShowBFPCSummary puts data in WorkItem.State and then raises the global LoadPopUp
' event.
Option Strict On
Option Explicit On

Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports System.Text
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.LAClinicCountiesController.Interface.Services
Imports TALMEBEX.LoginController.Interface.Services
Imports TALMEBEX.CSViewModule
Imports TALMEBEX.ClinicServicesDataModule.Interface.Services
Imports TALMEBEX.CodeController.Interface.Services
Imports TALMEBEX.BFPCController.Interface.Services
Imports TALMEBEX.BFPCController.Services
Imports TALMEBEX.BFPCController.Interface.BusinessEntities
Imports TALMEBEX.CodeController.Interface.BusinessEntities
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities
Imports TALMEBEX.ErrorMessageController.Interface.Services
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities
Imports Microsoft.Practices.EnterpriseLibrary.Validation
Imports TALMEBEX.Infrastructure.Interface.Enumerations

''' <summary>
''' Typed to IBFPC through the generic base, so View exposes the BFPC screen's members such as
''' BindData, CurrentBFPC and MakeReadOnly.
''' </summary>
Public Class BFPCPresenter : Inherits CSViewModule.ClinicServicePresenter(Of IBFPC)

    ''' <summary>
    ''' Published with global scope through the CAB event broker. ShowBFPCSummary raises it only
    ''' after storing the popup's data in WorkItem.State.
    ''' </summary>
    <EventPublication("", PublicationScope.Global)> _
    Public Event LoadPopUp As EventHandler(Of EventArgs)

    Private _dataModule As IClinicServicesDataModuleService
    Private _codeService As ICodeService

    Private _SACSDataset As BFPCService
    Private _SACS As IBFPCService
    Private _translator As IEntityTranslatorService
    Private _laClinicService As ILocalAgencyService
    ''' <summary>
    ''' Stays Nothing until the first Validate call creates it. ClearErrorMessages checks for
    ''' Nothing before truncating it, so it can run before any validation.
    ''' </summary>
    Private _strErrorMsg As StringBuilder = Nothing
    Private _loginservice As ILoginService
    Private _preg As ClinicServicesDataModule.Interface.BusinessEntities.cPregnancy
    Private _participantcount As Integer
    Private _sortedPregnancyList As ClientList(Of cPregnancy)

    ''' <summary>
    ''' Setter injection runs after the constructor. CurrentLAID dereferences this field, so it
    ''' fails if the presenter is used before injection.
    ''' </summary>
    <ServiceDependency()> _
    Public WriteOnly Property LoginService() As ILoginService
        Set(ByVal value As ILoginService)
            _loginservice = value
        End Set
    End Property


    <ServiceDependency()> _
    Public WriteOnly Property CodeService() As ICodeService
        Set(ByVal value As ICodeService)
            _codeService = value
        End Set
    End Property

    ''' <summary>
    ''' Only the translator arrives through the constructor. Every other dependency is set through
    ''' the ServiceDependency properties after construction.
    ''' </summary>
    Public Sub New( _
                   <ServiceDependency()> ByVal translator As IEntityTranslatorService)
        _translator = translator
    End Sub

    <ServiceDependency()> _
    Public WriteOnly Property ClinicServiceDataModule() As IClinicServicesDataModuleService
        Set(ByVal value As IClinicServicesDataModuleService)
            _dataModule = value
        End Set
    End Property


    <ServiceDependency()> _
Public WriteOnly Property SACS() As IBFPCService
        Set(ByVal value As IBFPCService)
            _SACS = value
        End Set
    End Property


    <ServiceDependency()> _
    Public WriteOnly Property LAClinicService() As ILocalAgencyService
        Set(ByVal value As ILocalAgencyService)
            _laClinicService = value
        End Set
    End Property

    Public Property Participant() As cParticipant
        Get
            ' The current participant is kept in the data module, so setting it changes what the
            ' module reports to every caller that shares that service instance.
            Return _dataModule.CurrentParticipant
        End Get
        Set(ByVal value As cParticipant)
            _dataModule.CurrentParticipant = value
        End Set
    End Property

    Public Property ParticipantCount() As Integer

        Get
            ' Every Get recounts BenefitFamily.CurrentParticipants and overwrites the field. A
            ' value assigned through the setter is therefore replaced on the next read.
            _participantcount = _dataModule.BenefitFamily.CurrentParticipants.Count
            Return _participantcount
        End Get
        Set(ByVal value As Integer)
            _participantcount = value
        End Set
    End Property

    'UAT-1730
    Friend ReadOnly Property ContactTypeCodes As ClientList(Of CodeController.Interface.BusinessEntities.cCode)
        Get
            ' Asks the code service for code type 35 with the True flag on every access. Nothing
            ' is cached, so each read of this property or ActiveContactTypeCodes calls the service
            ' again.
            Dim contactTypeCodeType As CodeController.Interface.BusinessEntities.cCodeType = _codeService.GetCodeList(35, True)
            ' This is the unfiltered list; ActiveContactTypeCodes narrows it to status "A".
            Return contactTypeCodeType.cCodeList

        End Get
    End Property

    'UAT-1730
    Friend ReadOnly Property ActiveContactTypeCodes As ClientList(Of CodeController.Interface.BusinessEntities.cCode)
        Get
            ' The Status = "A" condition table and an empty list are passed to FindIntheList,
            ' which fills codes. The list from ContactTypeCodes is not replaced.
            Dim codeList As ClientList(Of CodeController.Interface.BusinessEntities.cCode) = Me.ContactTypeCodes
            Dim codes As New ClientList(Of CodeController.Interface.BusinessEntities.cCode)
            Dim conditionHash As New Hashtable
            conditionHash.Add("Status", "A")

            'Filtering the active code from the list.
            codeList.FindIntheList(conditionHash, codes)
            Return codes

        End Get
    End Property

    Public Property CurrentLAID() As System.Guid
        Get
            ' Reads and writes go through GetUserApplicationSetting each time, so the LAID lives
            ' on that settings object and not in the presenter.
            Return _loginservice.GetUserApplicationSetting.LAID
        End Get

        Set(ByVal Value As System.Guid)
            _loginservice.GetUserApplicationSetting.LAID = Value
        End Set

    End Property

    'UAT-3559 
    Public ReadOnly Property CurrentFamily() As cBenefitFamily
        Get
            Return _dataModule.BenefitFamily

        End Get
    End Property

    ''' <summary>
    ''' An empty list is sent to DisplayErrorMessages so the view drops any errors shown earlier.
    ''' Truncating the buffer also makes a later read of its length report no errors.
    ''' </summary>
    Public Sub ClearErrorMessages()
        Dim lst_cErrorMessages As New ClientList(Of cErrorMessage)

        If Not _strErrorMsg Is Nothing Then
            _strErrorMsg.Length = 0
        End If

        DisplayErrorMessages(lst_cErrorMessages)

    End Sub

    ''' <summary>
    ''' As the default property, it is called as presenter(True) or presenter(False). The flag
    ''' passes straight to GetBFPCDOCs, so each call goes to the service.
    ''' </summary>
    Default Public ReadOnly Property SACSDataset(ByVal ActiveOnly As Boolean) As ClientList(Of cBFPCDocType)
        Get
            Return _SACS.GetBFPCDOCs(ActiveOnly)
        End Get


    End Property

    ''' <summary>
    ''' The base class is prepared first, and then focus is set before the view binds its data.
    ''' </summary>
    Public Overrides Sub OnViewReady()
        MyBase.OnViewReady()

        View.SetFocus()
        View.BindData()

    End Sub

    ''' <summary>
    ''' Only rebinds the view here; the base implementation is not called.
    ''' </summary>
    Protected Overrides Sub OnRefreshFamily()
        'UAT-4595:When BFPC form is refreshed, the contact date and peer councellor values should be blank, note desired to appear based on the 'ActiveFamilyMember' drop down. 
        View.BindData()
    End Sub



    ''' <summary>
    ''' The base runs its close handling before the view gets its own PrepareToClose call.
    ''' </summary>
    Protected Overrides Sub PrepareToClose()

        MyBase.PrepareToClose()

        View.PrepareToClose()

    End Sub

    ''' <summary>
    ''' Passes the agency id with both flags True to GetAgencyBFPCs.
    ''' </summary>
    Public Function GetActiveBFPC(ByVal id As System.Guid) As ClientList(Of cBFPCReadOnly)
        'This function returns all the active BFPC docs as well 

        Return _SACS.GetAgencyBFPCs(id, True, True)

    End Function

    ''' <summary>
    ''' The two flags passed to GetBFPC are True and False, as the comment below describes.
    ''' </summary>
    Public Function GetAllBFPC() As ClientList(Of cBFPCReadOnly)
        'returns the active BFPC, not discontinued
        Return _SACS.GetBFPC(True, False)

    End Function


    ''' <summary>
    ''' The new contact is built with the True constructor argument and is not attached to the
    ''' family here. Only the family-member alert list is refreshed before the contact is returned.
    ''' </summary>
    Public Function CreateBFPCContact() As cBFPCContact
        Dim BFPCcontact As New cBFPCContact(True)
        UpdateFamilyAlerts(CSViewModule.Enumerations.FamilyAlertUpdateData.FamilyMemberList)
        Return BFPCcontact

    End Function

    ''' <summary>
    ''' The result is an Object that holds a Boolean, True when no message was appended. If CurrPreg
    ''' is Nothing, no rule runs, an empty list is displayed and the result is True.
    ''' </summary>
    Public Function Validate(ByVal CurrPreg As cPregnancy, ByVal CurrBFPC As cBFPCContact) As Object

        Dim validResults As ValidationResults = New ValidationResults()
        ' The error message service is fetched from WorkItem.Services at call time, not injected.
        Dim errorMessageService As IErrorMessageService = WorkItem.Services.Get(Of IErrorMessageService)()
        Dim errorMessages As New ClientList(Of cErrorMessage)

        'Initialize error message to empty StringBuilder if one hasn't yet been created
        If _strErrorMsg Is Nothing Then
            _strErrorMsg = New System.Text.StringBuilder
        Else
            _strErrorMsg.Length = 0
        End If

        'BFPC Pに! Contact Date 必
        If Not CurrPreg Is Nothing Then
            If Not CurrBFPC Is Nothing Then
                ' A missing contact date adds code 9001 with the field name "Contact Date".
                If CurrBFPC.ContactDt.ToString = String.Empty Then
                    Dim lst_Fields As New List(Of String)
                    lst_Fields.Add("Contact Date")

                    validResults.AddResult( _
                            New WICValidationResult(lst_Fields, _
                                           "9001", _
                                           CurrBFPC, _
                                           "ContactDt", _
                                           Nothing, _
                                           Nothing))

                End If
                'BFPC Pに! Peer Counselor 必
                If CurrBFPC.BFPC_ID = Nothing Then
                    Dim lst_Fields As New List(Of String)
                    lst_Fields.Add("Peer Counselor")

                    validResults.AddResult( _
                            New WICValidationResult(lst_Fields, _
                                           "9001", _
                                           CurrBFPC, _
                                           "PeerCounselor", _
                                           Nothing, _
                                           Nothing))

                ElseIf CurrBFPC.BFPC_ID = Guid.Empty Then
                    Dim lst_Fields As New List(Of String)
                    lst_Fields.Add("Peer Counselor")

                    validResults.AddResult( _
                            New WICValidationResult(lst_Fields, _
                                           "9001", _
                                           CurrBFPC, _
                                           "Peercounselor", _
                                           Nothing, _
                                           Nothing))

                End If

                'UAT-2473
                If CurrBFPC.ContactTypeCd = Nothing Then
                    Dim lst_Fields As New List(Of String)
                    lst_Fields.Add("Type of Contact")

                    validResults.AddResult( _
                            New WICValidationResult(lst_Fields, _
                                           "9001", _
                                           CurrBFPC, _
                                           "Contact", _
                                           Nothing, _
                                           Nothing))
                End If

                'UAT-2173
                If CurrBFPC.ContactTypeCd <> String.Empty Then
                    Dim ContactType As String = CurrBFPC.ContactTypeCd.ToString
                    ' Topics are required only for these five contact types, only while the
                    ' pregnancy has no BFPC exit date, and only when the documentation list is
                    ' empty. Example: a HOME contact with no topics and no exit date fails. The
                    ' same contact passes once an exit date is set.
                    If ContactType = "CLNC" OrElse ContactType = "HOME" OrElse ContactType = "HOSP" OrElse ContactType = "TELE" OrElse ContactType = "SGRP" Then
                        If Not CurrPreg.BFPCExitDt.HasValue AndAlso CurrBFPC.cBFPCDocumentationList().Count() <= 0 Then
                            Dim lst_Fields As New List(Of String)
                            lst_Fields.Add("Prenatal or Postpartum Topics")

                            validResults.AddResult(
                                        New WICValidationResult(lst_Fields,
                                                       "9001",
                                                       CurrBFPC,
                                                       "Prenatal or Postpartum Topics",
                                                       Nothing,
                                                       Nothing))
                        End If
                    End If
                End If

                'BFPC Pに! C はFuture Dateできない。  
                If CurrBFPC.ContactDt.ToString <> String.Empty Then
                    ' Both sides are reduced to .Date, so a contact dated today passes at any hour
                    ' and one dated tomorrow adds 9024.
                    If CurrBFPC.ContactDt.Date > Date.Now.Date Then
                        Dim lst_Fields As New List(Of String)
                        lst_Fields.Add("Contact Date")

                        validResults.AddResult(
                                New WICValidationResult(lst_Fields,
                                               "9024",
                                               CurrBFPC,
                                               "contact Date",
                                               Nothing,
                                               Nothing))
                    End If
                End If

            End If

            'BFPC Pに! P Exit Date Future Dateできない。  
            If CurrPreg.BFPCExitDt.HasValue Then
                If CurrPreg.BFPCExitDt.Value.Date > Date.Now.Date Then
                    Dim lst_Fields As New List(Of String)
                    lst_Fields.Add("BF PC Exit Date")

                    validResults.AddResult( _
                            New WICValidationResult(lst_Fields, _
                                           "9024", _
                                           CurrBFPC, _
                                           "BF PC Date", _
                                           Nothing, _
                                           Nothing))

                End If
            End If


            'BFPC Pに! P Next Contact Date こより過去Dateできない。で 当日可.
            If CurrPreg.BFPCNextContactDt.HasValue Then
                ' Only the right side is truncated to midnight. Any time today is not less than
                ' today's midnight and passes; any time yesterday adds 9025.
                If CurrPreg.BFPCNextContactDt.Value < Date.Now.Date Then
                    Dim lst_Fields As New List(Of String)
                    lst_Fields.Add("BF PC Next Contact Date")

                    validResults.AddResult( _
                            New WICValidationResult(lst_Fields, _
                                           "9025", _
                                           CurrBFPC, _
                                           "BF PC nextDate", _
                                           Nothing, _
                                           Nothing))
                End If
            End If


            'BFPC Pに! Next Contact Date Greater than Pregnancy BFPC Exit Date Ⅰ  

            If CurrPreg.BFPCExitDt.HasValue And CurrPreg.BFPCNextContactDt.HasValue Then
                If CurrPreg.BFPCNextContactDt.Value > CurrPreg.BFPCExitDt.Value Then

                    Dim lst_Fields As New List(Of String)
                    lst_Fields.Add("BF PC Next Contact Date")
                    lst_Fields.Add("BF PC Exit Date")
                    validResults.AddResult( _
                            New WICValidationResult(lst_Fields, _
                                           "9008", _
                                           CurrBFPC, _
                                           "BF PC Exit Date", _
                                           Nothing, _
                                           Nothing))

                End If
            End If

            'BFPC Pに! C BF PC Contact Date less than Pregnancy LMP Date Ⅰ 
            If CurrPreg.LastMenstrualPeriod.HasValue AndAlso Not CurrBFPC Is Nothing AndAlso CurrBFPC.ContactDt.ToString <> String.Empty Then
                If CurrBFPC.ContactDt.Date < CurrPreg.LastMenstrualPeriod.Value.Date Then
                    Dim lst_Fields As New List(Of String)
                    lst_Fields.Add("Contact Date")
                    lst_Fields.Add("Woman's Last Menstrual Period Date")

                    validResults.AddResult( _
                            New WICValidationResult(lst_Fields, _
                                           "9007", _
                                           CurrBFPC, _
                                           "Contact Date", _
                                           Nothing, _
                                           Nothing))


                End If
            End If
        End If

        Dim errorMsg As cErrorMessage


        ' Each result's Message holds the error number as text. Convert.ToInt32 turns it into the
        ' lookup key, so a non-numeric message throws here.
        For Each wicvr As WICValidationResult In validResults
            errorMsg = errorMessageService.GetErrorMessage(Convert.ToInt32(wicvr.Message))
            ' The looked-up PublicErrorDc is used as a format string, and the result's Parameters
            ' fill its placeholders. The formatted text replaces the stored description on that
            ' cErrorMessage object.
            errorMsg.PublicErrorDc = String.Format(errorMsg.PublicErrorDc, wicvr.Parameters)
            errorMessages.Add(errorMsg)
            _strErrorMsg.AppendLine(errorMsg.PublicErrorDc)
        Next
        ' The list is displayed even when it is empty, which removes errors left in the view by an
        ' earlier validation.
        DisplayErrorMessages(errorMessages)

        Return _strErrorMsg.Length = 0

    End Function

    Public Sub ShowBFPCSummary(ByVal value As cPregnancy, ByVal bfpcContact As cBFPCContact)
        ' Both values are stored under fixed keys before the event is raised. A subscriber that
        ' reads WorkItem.State("BFPCContact") and ("Pregnancy") in its handler finds this contact
        ' and pregnancy.
        WorkItem.State("BFPCContact") = bfpcContact
        WorkItem.State("Pregnancy") = value

        RaiseEvent LoadPopUp(Me, New EventArgs)
    End Sub


    ''' <summary>
    ''' The broker delivers this handler on the user interface thread, so the header can be rebound
    ''' even if the event is fired from another thread.
    ''' </summary>
    <EventSubscription("ShowOverAgeAndDeceased", Thread:=ThreadOption.UserInterface)> _
    Public Sub OnShowingOverAgeAndDeceased(ByVal sender As Object, ByVal e As EventArgs)
        View.BindParticipantHeaderData()
    End Sub

    Protected Overrides Function Save() As Boolean
        ' The selected contact is captured before saving. After the rebind, the view can return to
        ' the same record by its ID.
        Dim contactid As cBFPCContact
        View.SetFocus()
        contactid = View.CurrentBFPC
        ' On failure nothing below runs, so the view stays editable and keeps any displayed
        ' errors.
        Dim returnValue As Boolean = SaveBenefitFamily()
        If returnValue Then
            If Not contactid Is Nothing Then
                View.BindData(contactid.ID)
            Else
                View.BindData()
            End If
            View.MakeReadOnly(True)
            'UAT-3319 start
            ClearErrorMessages()
            'UAT-3319 end
        End If


        Return returnValue

    End Function

End Class
