' Declares two view contracts without implementation: IBFPC for a view built around a current
' cBFPCContact that can bind data, take focus, lock editing and prepare to close, and
' IBFPCSummaryPopup for a popup that only binds and takes focus.
Imports TALMEBEX.Infrastructure.Interface.Action
Imports TALMEBEX.Infrastructure.Interface.Control
Imports TALMEBEX.Infrastructure.Library.Appearance.Interface
Imports System.Windows.Forms
Imports TALMEBEX.Infrastructure.Interface.TrackableObject
Imports TALMEBEX.ClinicServicesDataModule.Interface
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Library

Public Interface IBFPC
	Sub BindData()
	Sub SetFocus()
	Sub MakeReadOnly(ByVal value As Boolean)
	Sub BindData(ByVal newID As Guid)
	''' <summary>
	''' Read-only, so callers cannot replace the contact through this interface.
	''' </summary>
	ReadOnly Property CurrentBFPC As cBFPCContact
   Sub BindParticipantHeaderData()
   Sub PrepareToClose()
 End Interface

Public Interface IBFPCSummaryPopup
	Sub setfocus()
	Sub BindData()
End Interface
