<%@ Page Inherits="WebApplicationppppppppp.whois2" AutoEventWireup="false" %>
<html>
<head><meta charset="utf-8"><title>CN 地域域名查询结果</title></head>
<body>
  <div><asp:Label id="Label2" runat="server" /></div>
  <div><asp:Label id="myvit" runat="server" /></div>
  <div><asp:Label id="ucdos" runat="server" /></div>
  <div><asp:Label id="MsgsjLabel" runat="server" /></div>
  <p><a href="index.aspx">返回查询</a></p>
</body>
</html>
