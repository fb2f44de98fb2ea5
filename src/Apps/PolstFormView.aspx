<%@ Page Language="VB" AutoEventWireup="false" Inherits="Apps_PolstFormView" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>POLST Form</title>
</head>
<body>
    <form id="form1" runat="server">
        <asp:HyperLink ID="lnkBack" runat="server" />
        <h2>POLST Form</h2>
        <asp:Label ID="lblMessage" runat="server" Visible="false" ForeColor="Red" />
        <p>Participant: <asp:Label ID="lblName" runat="server" /></p>
        <p>Registry ID: <asp:Label ID="lblRegistryID" runat="server" /></p>
        <p>Form: <asp:Label ID="lblPolstFormID" runat="server" /></p>
    </form>
</body>
</html>
