<%@ Page Language="VB" AutoEventWireup="true" %>
<%-- Stand-in for the program's sign-in: no password. It sets the two Session values that the
     rest of the program sets at sign-in, UserName and InsCounter, and goes back to ReturnUrl. --%>
<script runat="server">
    Sub btSignIn_Click(ByVal sender As Object, ByVal e As EventArgs)
        Session("UserName") = txtUserName.Text
        Session("InsCounter") = txtCounter.Text
        If Request.QueryString("ReturnUrl") <> "" Then Response.Redirect(Request.QueryString("ReturnUrl"))
        lblSignedIn.Text = "Signed in as " & Server.HtmlEncode(txtUserName.Text)
    End Sub
</script>
<!DOCTYPE html>
<html>
<head><title>Sign in</title></head>
<body>
    <form id="form1" runat="server">
        User name: <asp:TextBox ID="txtUserName" runat="server" />
        Counter: <asp:TextBox ID="txtCounter" runat="server" />
        <asp:Button ID="btSignIn" runat="server" Text="Sign in" OnClick="btSignIn_Click" />
        <asp:Label ID="lblSignedIn" runat="server" />
    </form>
</body>
</html>
