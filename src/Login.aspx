<%@ Page Language="VB" %>
<%-- Stand-in for the hospital's sign-in service: it checks no password and only sets the session values that the
     radiology screens read, filled in with the user of the master data. --%>
<script runat="server">
    Protected Sub btnSignIn_Click(ByVal sender As Object, ByVal e As EventArgs)
        Session("UserCode") = txtUserCode.Text.Trim()
        Session("UserName") = txtUserName.Text.Trim()
        Session("HoCode") = txtHoCode.Text.Trim()
        Session("OutletCode") = txtOutletCode.Text.Trim()
        Response.Redirect("~/Radiology/RadiologyWaitingList.aspx")
    End Sub
</script>
<!DOCTYPE html>
<html>
<head>
    <title>Sign in</title>
</head>
<body>
    <form id="form1" runat="server">
    <p>User code <asp:TextBox ID="txtUserCode" runat="server" Text="U001" /></p>
    <p>User name <asp:TextBox ID="txtUserName" runat="server" Text="Anita Rao" /></p>
    <p>Hospital <asp:TextBox ID="txtHoCode" runat="server" Text="H01" /></p>
    <p>Outlet <asp:TextBox ID="txtOutletCode" runat="server" Text="O01" /></p>
    <asp:Button ID="btnSignIn" runat="server" Text="Sign in" OnClick="btnSignIn_Click" />
    </form>
</body>
</html>
