<%@ Page AutoEventWireup="false" CodeBehind="Login.aspx.vb" Inherits="Login" %>
<!DOCTYPE html>
<!-- Stand-in for the larger program's sign-in: no passwords, it only stores the codes the page reads. -->
<html>
<body>
    <form id="form1" runat="server">
        <p>Sign-in stand-in</p>
        User code <input type="text" name="UserCode" /><br />
        Head office code <input type="text" name="HoCode" /><br />
        Outlet code <input type="text" name="OutletCode" /><br />
        Indent outlet code <input type="text" name="IndentOutletCode" /><br />
        <input type="submit" value="Sign in" />
    </form>
</body>
</html>
