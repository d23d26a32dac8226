<%@ Page Language="C#" AutoEventWireup="true" CodeBehind="_Default.aspx.cs" Inherits="Dial._Default" %>
<!DOCTYPE html>
<html>
<head><title>Dial</title></head>
<body>
    <form id="form1" runat="server">
        <p>Line to use: <asp:DropDownList ID="DropDownListLine" runat="server" /></p>
        <p>Number to call: <asp:TextBox ID="TextBoxNumber" runat="server" /></p>
        <p>
            <asp:Button ID="ButtonDial" runat="server" Text="Dial" OnClick="ButtonDial_Click" />
            <asp:Button ID="ButtonHangup" runat="server" Text="Hangup" OnClick="ButtonHangup_Click" />
        </p>
        <p><asp:Label ID="LabelError" runat="server" ForeColor="Red" /></p>
    </form>
</body>
</html>
