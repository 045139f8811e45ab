<%-- Stand-in for the hospital system's sign-in page, which is not part of this screen: no password, no user check.
     It keeps a user code and a hospital code in the session, as the real sign-in does, and returns to the page asked for. --%>
<%@ Page Language="VB" EnableEventValidation="false" %>
<script runat="server">
    Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs)
        If IsPostBack AndAlso txtUserCode.Text.Trim <> "" AndAlso txtHoCode.Text.Trim <> "" Then
            Session("UserCode") = txtUserCode.Text.Trim
            Session("HoCode") = txtHoCode.Text.Trim
            Dim returnUrl As String = Request.QueryString("ReturnUrl")
            If returnUrl Is Nothing OrElse Not returnUrl.StartsWith("/") Then returnUrl = "~/Insurance/AddHospitalInsurance.aspx"
            Response.Redirect(returnUrl)
        End If
    End Sub
</script>
<!DOCTYPE html>
<html>
<head><title>Sign in</title></head>
<body>
    <form id="form1" runat="server">
        User code <asp:TextBox ID="txtUserCode" runat="server" />
        Hospital code <asp:TextBox ID="txtHoCode" runat="server" />
        <asp:Button ID="btnSignIn" runat="server" Text="Sign in" />
    </form>
</body>
</html>
