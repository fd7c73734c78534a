<%-- Stand-in for the lab portal's sign-in page, which is not part of this project: it signs in
     whoever gives an LPRH code and a HO code, with no password. start.sh links it into src/LP/. --%>
<%@ Page Language="VB" %>
<script runat="server">
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        If Request.QueryString("LPRHCode") <> "" And Request.QueryString("HoCode") <> "" Then
            Session("LPRHCode") = Request.QueryString("LPRHCode")
            Session("HoCode") = Request.QueryString("HoCode")
            Response.Redirect("~/LP/LPDashboard.aspx")
        End If
    End Sub
</script>
<!DOCTYPE html>
<html>
<body>
    <form method="get">
        LPRH code <input name="LPRHCode" />
        HO code <input name="HoCode" />
        <input type="submit" value="Sign in" />
    </form>
</body>
</html>
