<%@ Page AutoEventWireup="false" Inherits="Web_Demo._Default" %>
<html>
<body>
    <form id="form1" runat="server">
    </form>
</body>
</html>
