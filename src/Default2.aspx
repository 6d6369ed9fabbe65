<%@ Page AutoEventWireup="false" Inherits="Default2" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta charset="utf-8" />
    <title>Student</title>
</head>
<body>
    <form id="form1" runat="server">
        หมายเลขประจำตัว/Student ID <asp:Label ID="Label1" runat="server" />
    </form>
</body>
</html>
