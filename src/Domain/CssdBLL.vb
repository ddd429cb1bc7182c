Namespace Cylaza.Mediware.CAS.Domain
    Public Class CssdBLL
        'Machines of the type (R: radiology) whose name starts with the filter.
        Public Function GetMachines(ByVal eqType As String, ByVal filter As String) As DataTable
            Return DataAccess.GetTable("SELECT EQ_CODE, EQ_NAME FROM EQUIPMENT WHERE EQ_TYPE = @p0 AND EQ_NAME LIKE @p1 || '%' ORDER BY EQ_NAME",
                                       eqType, filter)
        End Function

        'Radiologists whose name starts with the filter.
        Public Function GetDoctorsForRadiology(ByVal filter As String) As DataTable
            Return DataAccess.GetTable("SELECT DO_CODE, DOC_NAME FROM DOCTOR WHERE DO_RADIOLOGIST = 'Y' AND DOC_NAME LIKE @p0 || '%' ORDER BY DOC_NAME",
                                       filter)
        End Function
    End Class
End Namespace
