' Stand-in for the whois servers the search pages query (hichina Check.cgi, www.net.cn Whois.cgi,
' CNNIC ewhois, cwhois and the seal queryserver, 3721 newwhois.htm), which can't be reached from
' here. Web.config sends the pages' requests to it as their proxy. It answers on loopback from
' registry.txt, laying each answer out where the calling page cuts its result block.
' Usage: WhoisServer PORT REGISTRY-FILE
Imports System.Net
Imports System.Text
Imports System.Web

Module WhoisServer
    Private ReadOnly registry As New Dictionary(Of String, String())

    Sub Main(args As String())
        Encoding.RegisterProvider(CodePagesEncodingProvider.Instance)
        For Each line In IO.File.ReadAllLines(args(1))
            If line <> "" AndAlso Not line.StartsWith("#") Then
                Dim fields = line.Split(ControlChars.Tab)
                registry(fields(0) & " " & fields(1)) = fields
            End If
        Next
        Dim listener As New Sockets.TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Do
            Dim client = listener.AcceptTcpClient()
            Threading.Tasks.Task.Run(Sub() Serve(client))
        Loop
    End Sub

    ' Answers the requests on one connection, kept alive, until the caller closes it.
    Sub Serve(client As Sockets.TcpClient)
        Using stream = client.GetStream(), reader As New IO.StreamReader(stream, Encoding.ASCII)
            ' A proxy request names the whole URL: GET http://host/path?query HTTP/1.1
            Dim requestLine = reader.ReadLine()
            Do While requestLine <> ""
                Do While reader.ReadLine() <> "" : Loop
                Dim body = Encoding.UTF8.GetBytes(Answer(requestLine.Split(" "c)(1)))
                stream.Write(Encoding.ASCII.GetBytes("HTTP/1.1 200 OK" & vbCrLf & "Content-Type: text/html; charset=utf-8" & vbCrLf &
                    "Content-Length: " & body.Length & vbCrLf & vbCrLf))
                stream.Write(body)
                requestLine = reader.ReadLine()
            Loop
        End Using
    End Sub

    Function Answer(target As String) As String
        Dim parts = target.Split("?"c, 2)
        ' whois4, 5 and 6 encode their names in GB2312; the ASCII names of the others read the same.
        Dim query = HttpUtility.ParseQueryString(If(parts.Length > 1, parts(1), ""), Encoding.GetEncoding("GB2312"))
        Dim path = parts(0)
        If path.EndsWith("/Check.cgi") Then Return Check(query)
        If path.EndsWith("/Whois.cgi") Then Return Whois(query)
        If path.EndsWith("/whois") Then Return Cnnic(query("value"))
        If path.EndsWith("/queryserver") Then Return Keyword(query("nameInfo"))
        If path.EndsWith("/newwhois.htm") Then Return RealName(query("name"))
        Return "<html><body>not found</body></html>"
    End Function

    Function Find(kind As String, name As String) As String()
        Dim fields As String() = Nothing
        registry.TryGetValue(kind & " " & name.ToLowerInvariant(), fields)
        Return fields
    End Function

    ' The query's "ext=yes" keys name the extensions: com, net, ..., comcn for .com.cn.
    Function Suffix(key As String) As String
        If key.Length > 2 AndAlso key.EndsWith("cn") Then Return "." & key.Substring(0, key.Length - 2) & ".cn"
        Return "." & key
    End Function

    ' whois1.aspx cuts from 215 characters after "<b>域名查询结果</b>" to 258 before the end text.
    Function Check(query As Specialized.NameValueCollection) As String
        Dim name = query("domain")
        Dim free As New StringBuilder, taken As New StringBuilder
        For Each key As String In query.AllKeys
            If query(key) <> "yes" Then Continue For
            Dim full = name & Suffix(key)
            If Find("domain", full) Is Nothing Then
                free.Append(full & " <a href=""/has_client/buy/domain_service/domainreg_d1_2.asp?domain=" & full & """>注册</a><br>")
            Else
                taken.Append(full & " <a href=""http://panda.www.net.cn/cgi-bin/Whois.cgi?domain=" & name & "&" & key & "=yes"">查看</a><br>")
            End If
        Next
        Dim block = "<b><font face=""黑体"" size=""2"">未被注册的域名：</font></b><br>" & free.ToString() &
            "<b><font face=""黑体"" size=""2"">已被注册的域名：</font></b><br>" & taken.ToString()
        Return "<html><body><b>域名查询结果</b>" & Space(202) & block & Space(258) & "如果您已经是万网的注册用户，请登录。</body></html>"
    End Function

    ' whois.aspx shows what stands from "<!-- start -->" to three characters past "<!-- end -->".
    Function Whois(query As Specialized.NameValueCollection) As String
        Dim full = query("domain")
        For Each key As String In query.AllKeys
            If query(key) = "yes" Then full &= Suffix(key)
        Next
        Dim fields = Find("domain", full)
        Dim record = "No match for """ & full & """."
        If fields IsNot Nothing AndAlso fields(2) = "taken" Then
            record = "Domain Name: " & full & vbCrLf & "Registrant: " & fields(3) & vbCrLf & "Creation Date: " & fields(4) &
                vbCrLf & "Expiration Date: " & fields(5) & vbCrLf & "Status: " & fields(6)
        End If
        Return "<html><body><!-- start --><pre>" & HttpUtility.HtmlEncode(record) & "</pre><!-- end -->" & Space(3) & "</body></html>"
    End Function

    ' ewhois, cwhois and the queryserver pages are cut from 15 characters after "继续查询" to
    ' 55 before "返回首页".
    Function CnnicPage(block As String) As String
        Return "<html><body>继续查询" & Space(11) & block & Space(55) & "返回首页</body></html>"
    End Function

    Function Table(open As String, ParamArray rows As String()) As String
        Dim html As New StringBuilder(open)
        For i = 0 To rows.Length - 1 Step 2
            html.Append("<tr><td class=""t_blue"">" & rows(i) & "</td><td>" & HttpUtility.HtmlEncode(rows(i + 1)) & "</td></tr>")
        Next
        Return html.ToString() & "</table>"
    End Function

    Function Cnnic(name As String) As String
        Dim fields = Find("domain", name)
        If fields Is Nothing Then Return CnnicPage("你所查询的信息不存在")
        If fields(2) = "restricted" Then Return CnnicPage("经主管部门批准您申请的域名已经被列入限制注册名单")
        Return CnnicPage(Table("<table border=1 cellspacing=0 cellpadding=2>", "域名", name, "注册者", fields(3),
            "域名状态", fields(6), "创建日期", fields(4), "过期日期", fields(5)))
    End Function

    Function Keyword(name As String) As String
        Dim fields = Find("keyword", name)
        If fields Is Nothing Then Return CnnicPage("您查询的通用网址目前没有被注册")
        If fields(2) = "restricted" Then Return CnnicPage("您查询的通用网址已经被列入限制注册名单")
        Return CnnicPage("<hr color='#508ddb' width='490'>以下信息由相应的注册服务机构提供" &
            Table("<table border=1 cellspacing=0 cellpadding=2 width='490'>", "通用网址", name, "通用网址处理号", fields(6),
            "注册者", fields(3), "注册日期", fields(4), "到期日期", fields(5)))
    End Function

    ' whois6.aspx cuts from "<!--实名whois Start-->" to "<!--实名whois End-->".
    Function RealName(name As String) As String
        Dim fields = Find("realname", name)
        Dim state = "<td>--</td>"
        If fields IsNot Nothing Then
            state = "<td class=""mbody""><font color=""#FF0000"">" & If(fields(2) = "restricted", "非法", "不可售") & "</font></td>"
            If fields(2) = "taken" Then state &= "<td class=""mbody"">" & HttpUtility.HtmlEncode(fields(3)) & "</td><td class=""mbody"">" & fields(5) & "</td>"
        End If
        Return "<html><body><!--实名whois Start--><table><tr><td class=""mbody"">" & HttpUtility.HtmlEncode(name) & "</td>" & state &
            "</tr></table><!--实名whois End--></body></html>"
    End Function
End Module
