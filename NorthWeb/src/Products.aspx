<%@ Page Inherits="NorthWeb.Products" AutoEventWireup="false" %>
<html>
<head><title>Products</title></head>
<body>
  <form id="Form1" runat="server">
    <asp:Button id="btnLocalQuery" runat="server" Text="Interrogazione Locale" />
    <asp:Button id="btnRemoteQuery" runat="server" Text="Interrogazione Remota" />
    <h3><asp:Label id="lblResults" runat="server" /></h3>
    <asp:Xml id="XmlControl" runat="server" />
  </form>
</body>
</html>
