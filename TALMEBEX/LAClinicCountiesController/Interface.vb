Namespace TALMEBEX.LAClinicCountiesController.Interface.Services
    ''' <summary>Local agencies and their clinics; the presenters take it as a dependency.</summary>
    Public Interface ILocalAgencyService
    End Interface
End Namespace
