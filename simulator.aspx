<%@ Page Language="C#" AutoEventWireup="false" Inherits="simulator" %>

<!DOCTYPE html>

<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title></title>
</head>
<body>
    <form id="form1" runat="server">
        <asp:FileUpload ID="upl_configXml" runat="server" />
        <br />
        <asp:Button ID="btn_request" runat="server" Text="Request Phone" />
    </form>
</body>
</html>
