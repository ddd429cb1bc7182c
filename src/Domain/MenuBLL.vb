Namespace Cylaza.Mediware.CAS.Domain
    ''' <summary>
    ''' Returns one row for each matching USER_MENU entry. A menu granted twice therefore comes back
    ''' twice, and an empty table means the user has no rights in that module.
    ''' </summary>
    Public Class MenuBLL
        'The menu rights (CMENU_UNIQUEID) of the user in the module.
        Public Function GetUserMenuData(ByVal hoCode As String, ByVal userCode As String, ByVal userName As String,
                                        ByVal moduleCode As String, ByVal menuType As String, ByVal parentMenu As String) As DataTable
            Return DataAccess.GetTable("SELECT CMENU_UNIQUEID FROM USER_MENU WHERE HO_CODE = @p0 AND US_CODE = @p1 AND MODULE = @p2",
                                       hoCode, userCode, moduleCode)
        End Function
    End Class
End Namespace
