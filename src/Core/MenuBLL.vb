Namespace Cylaza.Mediware.CAS.Core
    Public Class MenuBLL
        'The menus granted to a user of a hospital in a module, with their CMENU_UNIQUEID; strCondition is appended as given.
        Public Function GetUserMenuData(ByVal hoCode As String, ByVal userCode As String, ByVal userName As String, ByVal moduleCode As String, ByVal menuType As String, ByVal strCondition As String) As DataTable
            Return GetTable("SELECT M.CMENU_UNIQUEID FROM USERMENU M JOIN USERMASTER U ON U.HO_CODE = M.HO_CODE AND U.USER_CODE = M.USER_CODE " &
                            "WHERE M.HO_CODE = @p0 AND M.USER_CODE = @p1 AND U.USER_NAME = @p2 AND M.MODULE_CODE = @p3 AND M.MENU_TYPE = @p4 " & strCondition,
                            hoCode, userCode, userName, moduleCode, menuType)
        End Function
    End Class
End Namespace
