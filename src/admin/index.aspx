<%@ Page Inherits="WebApplicationppppppppp.admin" AutoEventWireup="false" %>
<html>
<head><meta charset="utf-8"><title>域名申请管理</title></head>
<body>
  <form runat="server">
    <asp:Label id="Label1" runat="server" Text="管理密码：" />
    <asp:TextBox id="TextBox1" runat="server" TextMode="Password" />
    <asp:Button id="Button1" runat="server" Text="登录" />
    <asp:Repeater id="MyRepeater" runat="server">
      <HeaderTemplate><table border="1"><tr><th>编号</th><th>申请的域名</th><th>用户名</th><th>电话</th><th>电子信箱</th><th>其它说明</th><th></th></tr></HeaderTemplate>
      <ItemTemplate><tr>
        <td><%# DataBinder.Eval(Container.DataItem, "编号") %></td>
        <td><%# DataBinder.Eval(Container.DataItem, "申请的域名") %></td>
        <td><%# DataBinder.Eval(Container.DataItem, "用户名") %></td>
        <td><%# DataBinder.Eval(Container.DataItem, "电话") %></td>
        <td><%# DataBinder.Eval(Container.DataItem, "电子信箱") %></td>
        <td><%# DataBinder.Eval(Container.DataItem, "其它说明") %></td>
        <td><a href="index.aspx?id=<%# DataBinder.Eval(Container.DataItem, "编号") %>">删除</a></td>
      </tr></ItemTemplate>
      <FooterTemplate></table></FooterTemplate>
    </asp:Repeater>
  </form>
</body>
</html>
