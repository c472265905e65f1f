<%@ Page Inherits="WebApplicationppppppppp.RegisterPage" AutoEventWireup="false" ValidateRequest="false" %>
<html>
<head><meta charset="utf-8"><title>域名注册申请</title></head>
<body>
  <form runat="server">
    <h3>域名注册申请</h3>
    <p>姓名：<input type="text" id="Text1" runat="server" />
      <asp:RequiredFieldValidator id="RequiredFieldValidator1" runat="server" ControlToValidate="Text1" ErrorMessage="请填写姓名" />
      <asp:RegularExpressionValidator id="RegularExpressionValidator1" runat="server" ControlToValidate="Text1" ValidationExpression=".{1,20}" ErrorMessage="姓名最多 20 个字" /></p>
    <p>电话：<input type="text" id="Text4" runat="server" />
      <asp:RequiredFieldValidator id="RequiredFieldValidator4" runat="server" ControlToValidate="Text4" ErrorMessage="请填写电话" />
      <asp:RegularExpressionValidator id="RegularExpressionValidator4" runat="server" ControlToValidate="Text4" ValidationExpression="[0-9-]{7,20}" ErrorMessage="电话格式不对" /></p>
    <p>电子信箱：<input type="text" id="Text5" runat="server" />
      <asp:RequiredFieldValidator id="RequiredFieldValidator5" runat="server" ControlToValidate="Text5" ErrorMessage="请填写电子信箱" />
      <asp:RegularExpressionValidator id="RegularExpressionValidator5" runat="server" ControlToValidate="Text5" ValidationExpression="[\w.-]+@[\w-]+(\.[\w-]+)*" ErrorMessage="电子信箱格式不对" /></p>
    <p>其它说明：<br /><asp:TextBox id="TextBox1" runat="server" TextMode="MultiLine" Rows="5" Columns="40" />
      <asp:RegularExpressionValidator id="RegularExpressionValidator3" runat="server" ControlToValidate="TextBox1" ValidationExpression="[\s\S]{0,200}" ErrorMessage="其它说明最多 200 个字" /></p>
    <p><input type="submit" id="Button1" runat="server" value="提交申请" /> <asp:Label id="msg" runat="server" /></p>
    <%-- Mono writes the button's own validating onclick with broken quotes, so it is set again here. --%>
    <script type="text/javascript">document.getElementById('Button1').onclick = function () { return typeof (Page_ClientValidate) != 'function' || Page_ClientValidate(); };</script>
  </form>
</body>
</html>
