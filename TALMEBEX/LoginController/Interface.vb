Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

Namespace TALMEBEX.LoginController.Interface.BusinessEntities
    ''' <summary>The signed-in user's settings: local agency and clinic, and access to the program's units.</summary>
    Public Class cUserApplicationSetting
        Public Property UserName As String
        Public Property LAID As Guid
        Public Property FFLocalAgencyID As Integer
        Public Property FFClinicID As Integer
        Public Property cUnitAccessList As New ClientList(Of cUnitAccess)
    End Class

    ''' <summary>Access to one unit; EditDays, when set, is how many days after its insert date a record may still be changed.</summary>
    Public Class cUnitAccess : Implements IUnitAccess
        Public Property UnitName As String
        Public Property CanAdd As Boolean Implements IUnitAccess.CanAdd
        Public Property CanEdit As Boolean Implements IUnitAccess.CanEdit
        Public Property CanDelete As Boolean Implements IUnitAccess.CanDelete
        Public Property EditDays As Integer?
    End Class
End Namespace

Namespace TALMEBEX.LoginController.Interface.Services
    Public Interface ILoginService
        Function GetUserApplicationSetting() As BusinessEntities.cUserApplicationSetting
    End Interface
End Namespace
