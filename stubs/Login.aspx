<%-- Sign-in stand-in: puts the typed outlet code into Session("MRDOutletCode") and opens the consultation list. --%>
<%@ Page Language="VB" %>
<script runat="server">
    Sub btnSignIn_Click(ByVal sender As Object, ByVal e As EventArgs)
        Session("MRDOutletCode") = txtOutlet.Text
        Response.Redirect("~/MRD/ConsultationList.aspx")
    End Sub
</script>
<html>
<body>
    <form id="login" runat="server">
        Outlet code <asp:TextBox ID="txtOutlet" runat="server" />
        <asp:Button ID="btnSignIn" runat="server" Text="Sign in" OnClick="btnSignIn_Click" />
    </form>
</body>
</html>
