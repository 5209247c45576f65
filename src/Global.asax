<%@ Application Language="VB" %>
<%-- A plain stand-in for the larger program's sign-in: each session gets the hospital of the "HoCode" setting. --%>
<script runat="server">
    Sub Session_Start(ByVal sender As Object, ByVal e As EventArgs)
        Session("HoCode") = System.Configuration.ConfigurationManager.AppSettings("HoCode")
    End Sub
</script>
