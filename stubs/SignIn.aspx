<%@ Page Language="VB" %>
<%-- Stand-in for the sign-in of the larger program: it puts the hospital code, user code and user name that a person
     enters into the session, as that sign-in does, and opens the duty view. It grants nothing: the rights come from
     MenuBLL and the users' menu rows in the database. start.sh links it into the site as SignIn.aspx. --%>
<script runat="server">
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs)
        If Request.HttpMethod = "POST" Then
            Session("HoCode") = Request.Form("HoCode")
            Session("UserCode") = Request.Form("UserCode")
            Session("UserName") = Request.Form("UserName")
            Response.Redirect("DutyView.aspx?dpSlno=" & HttpUtility.UrlEncode(Request.Form("dpSlno")))
        End If
    End Sub
</script>
<!doctype html>
<html>
<head><title>Sign in (stand-in)</title></head>
<body>
    <form method="post" action="SignIn.aspx">
        Hospital code: <input name="HoCode" value="H1" /><br />
        User code: <input name="UserCode" /><br />
        User name: <input name="UserName" /><br />
        Schedule: <input name="dpSlno" value="1" /><br />
        <input type="submit" value="Sign in" />
    </form>
</body>
</html>
