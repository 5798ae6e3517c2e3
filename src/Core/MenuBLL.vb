Namespace Cylaza.Sysatro.CAS.Core

    Public Class MenuBLL

        'The menu rights (CMENU_UNIQUEID) the user holds in the hospital's module; an empty menu id means any
        Public Function GetUserMenuData(ByVal hospitalCode As String, ByVal userCode As String, ByVal userName As String, ByVal moduleCode As String, ByVal menuType As String, ByVal menuId As String) As DataTable
            Return Db.Table("SELECT CMENU_UNIQUEID FROM USER_MENU WHERE UM_MHCODE = @p0 AND UM_USCODE = @p1 AND UM_MODULE = @p2 AND UM_TYPE = @p3 AND (@p4 = '' OR CMENU_UNIQUEID = @p4)", hospitalCode, userCode, moduleCode, menuType, menuId)
        End Function

    End Class

End Namespace
