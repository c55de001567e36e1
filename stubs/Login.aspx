<%-- Stand-in for the larger hospital program's sign-in, which is not part of this repository:
     it keeps the typed user code and branch (HO) code in the session, with no password and no
     user table, and goes back to ReturnUrl. --%>
<%@ Page Language="VB" %>
<script runat="server">
    Protected Sub btnSignIn_Click(ByVal sender As Object, ByVal e As EventArgs)
        Session("UserCode") = txtUserCode.Text.Trim()
        Session("HoCode") = txtHoCode.Text.Trim()
        Dim returnUrl As String = Request.QueryString("ReturnUrl")
        If String.IsNullOrEmpty(returnUrl) Then returnUrl = "~/src/DonorScreening.aspx?searchid=0"
        Response.Redirect(returnUrl)
    End Sub
</script>
<!DOCTYPE html>
<html>
<head><title>Sign in</title></head>
<body>
    <form id="Form1" runat="server">
        <h3>Sign in</h3>
        <p>User code <asp:TextBox ID="txtUserCode" runat="server" /></p>
        <p>Branch (HO) code <asp:TextBox ID="txtHoCode" runat="server" /></p>
        <asp:Button ID="btnSignIn" runat="server" Text="Sign in" OnClick="btnSignIn_Click" />
    </form>
</body>
</html>
