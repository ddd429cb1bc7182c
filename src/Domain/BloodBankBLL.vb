Namespace Cylaza.Mediware.CAS.Domain
    Public Class BloodBankBLL
        'Nurses whose name holds the filter.
        Public Function Bbank_Nurse(ByVal filter As String) As DataTable
            ' The filter matches anywhere in the name, and any % or _ in it acts as a LIKE
            ' wildcard.
            Return DataAccess.GetTable("SELECT Nr_Slno, Nr_Name FROM NURSE WHERE Nr_Name LIKE '%' || @p0 || '%' ORDER BY Nr_Name", filter)
        End Function
    End Class
End Namespace
