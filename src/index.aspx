<%@ Page Inherits="WebApplicationppppppppp.WebForm3" AutoEventWireup="false" %>
<html>
<head><meta charset="utf-8"><title>域名查询</title></head>
<body>
  <form runat="server">
    <h3>域名查询</h3>
    <p>www.<asp:TextBox id="TextBox1" runat="server" />
      <input type="submit" id="Button1" runat="server" value="查询" />
      <asp:RegularExpressionValidator id="RegularExpressionValidator1" runat="server" ControlToValidate="TextBox1" EnableClientScript="False" ValidationExpression="[a-zA-Z0-9]+(-[a-zA-Z0-9]+)*" ErrorMessage="*" /></p>
    <p>
      <asp:CheckBox id="mycom" runat="server" Text=".com" Checked="True" />
      <asp:CheckBox id="mynet" runat="server" Text=".net" />
      <asp:CheckBox id="myorg" runat="server" Text=".org" />
      <asp:CheckBox id="mycomcn" runat="server" Text=".com.cn" />
      <asp:CheckBox id="mynetcn" runat="server" Text=".net.cn" />
      <asp:CheckBox id="myorgcn" runat="server" Text=".org.cn" />
      <asp:CheckBox id="mycn" runat="server" Text=".cn" />
      <asp:CheckBox id="mycc" runat="server" Text=".cc" />
      <asp:CheckBox id="mytv" runat="server" Text=".tv" />
      <asp:CheckBox id="mybiz" runat="server" Text=".biz" />
      <asp:CheckBox id="myinfo" runat="server" Text=".info" />
      <asp:CheckBox id="myname" runat="server" Text=".name" />
    </p>
    <h3>CN 地域域名查询</h3>
    <p>www.<asp:TextBox id="TextBox4" runat="server" />
      <input type="submit" id="Button2" runat="server" value="查询" />
      <asp:RegularExpressionValidator id="Regularexpressionvalidator2" runat="server" ControlToValidate="TextBox4" EnableClientScript="False" ValidationExpression="[a-zA-Z0-9]+(-[a-zA-Z0-9]+)*" ErrorMessage="*" /></p>
    <p>
      <asp:RadioButton id="RadioButton1" runat="server" GroupName="cnsuffix" Text=".com.cn" Checked="True" />
      <asp:RadioButton id="RadioButton2" runat="server" GroupName="cnsuffix" Text=".net.cn" />
      <asp:RadioButton id="RadioButton3" runat="server" GroupName="cnsuffix" Text=".org.cn" />
      <asp:RadioButton id="RadioButton4" runat="server" GroupName="cnsuffix" Text=".gov.cn" />
      <asp:RadioButton id="RadioButton5" runat="server" GroupName="cnsuffix" Text=".ac.cn" />
      <asp:RadioButton id="RadioButton6" runat="server" GroupName="cnsuffix" Text=".bj.cn" />
      <asp:RadioButton id="RadioButton7" runat="server" GroupName="cnsuffix" Text=".sh.cn" />
      <asp:RadioButton id="RadioButton8" runat="server" GroupName="cnsuffix" Text=".tj.cn" />
      <asp:RadioButton id="RadioButton9" runat="server" GroupName="cnsuffix" Text=".cq.cn" />
      <asp:RadioButton id="RadioButton10" runat="server" GroupName="cnsuffix" Text=".he.cn" />
      <asp:RadioButton id="RadioButton12" runat="server" GroupName="cnsuffix" Text=".sx.cn" />
      <asp:RadioButton id="RadioButton13" runat="server" GroupName="cnsuffix" Text=".nm.cn" />
      <asp:RadioButton id="RadioButton14" runat="server" GroupName="cnsuffix" Text=".ln.cn" />
      <asp:RadioButton id="RadioButton15" runat="server" GroupName="cnsuffix" Text=".jl.cn" />
      <asp:RadioButton id="RadioButton16" runat="server" GroupName="cnsuffix" Text=".hl.cn" />
      <asp:RadioButton id="RadioButton17" runat="server" GroupName="cnsuffix" Text=".js.cn" />
      <asp:RadioButton id="RadioButton18" runat="server" GroupName="cnsuffix" Text=".zj.cn" />
      <asp:RadioButton id="RadioButton19" runat="server" GroupName="cnsuffix" Text=".ah.cn" />
      <asp:RadioButton id="RadioButton20" runat="server" GroupName="cnsuffix" Text=".fj.cn" />
      <asp:RadioButton id="RadioButton21" runat="server" GroupName="cnsuffix" Text=".jx.cn" />
      <asp:RadioButton id="RadioButton22" runat="server" GroupName="cnsuffix" Text=".sd.cn" />
      <asp:RadioButton id="RadioButton23" runat="server" GroupName="cnsuffix" Text=".ha.cn" />
      <asp:RadioButton id="RadioButton24" runat="server" GroupName="cnsuffix" Text=".hb.cn" />
      <asp:RadioButton id="RadioButton25" runat="server" GroupName="cnsuffix" Text=".hn.cn" />
      <asp:RadioButton id="RadioButton26" runat="server" GroupName="cnsuffix" Text=".gd.cn" />
      <asp:RadioButton id="RadioButton27" runat="server" GroupName="cnsuffix" Text=".gx.cn" />
      <asp:RadioButton id="RadioButton28" runat="server" GroupName="cnsuffix" Text=".hi.cn" />
      <asp:RadioButton id="RadioButton29" runat="server" GroupName="cnsuffix" Text=".sc.cn" />
      <asp:RadioButton id="RadioButton30" runat="server" GroupName="cnsuffix" Text=".gz.cn" />
      <asp:RadioButton id="RadioButton31" runat="server" GroupName="cnsuffix" Text=".yn.cn" />
      <asp:RadioButton id="RadioButton32" runat="server" GroupName="cnsuffix" Text=".xz.cn" />
      <asp:RadioButton id="RadioButton33" runat="server" GroupName="cnsuffix" Text=".sn.cn" />
      <asp:RadioButton id="RadioButton34" runat="server" GroupName="cnsuffix" Text=".gs.cn" />
      <asp:RadioButton id="RadioButton35" runat="server" GroupName="cnsuffix" Text=".qh.cn" />
    </p>
    <h3>中文域名查询</h3>
    <p><asp:TextBox id="TextBox5" runat="server" />
      <asp:ListBox id="ListBox1" runat="server" Rows="1">
        <asp:ListItem Selected="True">.cn</asp:ListItem>
        <asp:ListItem>.中国</asp:ListItem>
        <asp:ListItem>.公司</asp:ListItem>
        <asp:ListItem>.网络</asp:ListItem>
      </asp:ListBox>
      <input type="submit" id="Button3" runat="server" value="查询" />
      <asp:RegularExpressionValidator id="Regularexpressionvalidator3" runat="server" ControlToValidate="TextBox5" EnableClientScript="False" ValidationExpression="(?=.*[\u4e00-\u9fa5])[\u4e00-\u9fa5a-zA-Z0-9]+(-[\u4e00-\u9fa5a-zA-Z0-9]+)*" ErrorMessage="*" /></p>
    <h3>3721 实名查询</h3>
    <p><asp:TextBox id="TextBox6" runat="server" />
      <input type="submit" id="Button4" runat="server" value="查询" />
      <asp:RegularExpressionValidator id="Regularexpressionvalidator4" runat="server" ControlToValidate="TextBox6" EnableClientScript="False" ValidationExpression="[\u4e00-\u9fa5a-zA-Z0-9]+" ErrorMessage="*" /></p>
    <h3>通用网址查询</h3>
    <p><asp:TextBox id="TextBox7" runat="server" />
      <input type="submit" id="Button5" runat="server" value="查询" />
      <asp:RegularExpressionValidator id="Regularexpressionvalidator5" runat="server" ControlToValidate="TextBox7" EnableClientScript="False" ValidationExpression="[\u4e00-\u9fa5a-zA-Z0-9]+(-[\u4e00-\u9fa5a-zA-Z0-9]+)*" ErrorMessage="*" /></p>
  </form>
</body>
</html>
