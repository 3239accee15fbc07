<%@ Page AutoEventWireup="false" Inherits="cdata" %>
<html>
<body>
    <form id="form1" runat="server">
    </form>
</body>
</html>
