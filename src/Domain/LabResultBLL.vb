Namespace Cylaza.Mediware.CAS.Domain
    'The waiting list creates it and calls none of its members.
    Public Class LabResultBLL
    End Class
End Namespace
