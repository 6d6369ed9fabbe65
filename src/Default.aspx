<%@ Page AutoEventWireup="false" Inherits="_Default" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta charset="utf-8" />
    <title>Student login</title>
</head>
<body>
    <form id="form1" runat="server">
        <asp:Label ID="Label1" runat="server" /><br />
        <asp:Label ID="Label5" runat="server" /><br />
        <asp:Label ID="Label2" runat="server" /><br />
        <asp:Image ID="Image1" runat="server" /><br />
        หมายเลขประจำตัว/Student ID <asp:TextBox ID="TextBox1" runat="server" /><br />
        วันเกิด/Birthday <asp:TextBox ID="TextBox2" runat="server" /><br />
        <asp:Button ID="Button1" runat="server" Text="เข้าสู่ระบบ" />
        <asp:Button ID="Button2" runat="server" Text="Login" /><br />
        <asp:Label ID="Label3" runat="server" /><br />
        <asp:Label ID="Label4" runat="server" />
    </form>
</body>
</html>
