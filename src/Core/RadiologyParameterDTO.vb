Namespace Cylaza.Mediware.CAS.Core
    Public Class RadiologyParameterDTO
        'Y: the call-patient column is shown.
        Public Property CallPatient As String
        'E: the user picks the machine before a patient is called.
        Public Property CallMode As String
    End Class
End Namespace
