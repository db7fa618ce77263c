<%@ Application Language="C#" %>
<script runat="server">
void Application_Start() { GWSDTA.GGlobal.Application_Start(); }
void Application_End() { GWSDTA.GGlobal.Application_End(); }
</script>
