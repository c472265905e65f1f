''' <summary>
''' Fetches a lookup page from the URL in Session("wwwnetcn") and cuts a slice between two marker
''' texts at fixed offsets. It wraps that slice in a table, rewrites its links, images and labels
''' through ReplaceWhoisLinks, and shows the result along with the elapsed time. If the rewritten
''' text reports a connection timeout, it emits a script that offers to reload whois1.aspx. Errors
''' are skipped silently and reported through ucdos at the end.
''' </summary>
Public Class whois1
    Inherits System.Web.UI.Page

#Region " Web Form Designer "
    'NOTE: The following procedure is required by the Web Form Designer
    'It can be modified using the Web Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents MsgLabel As System.Web.UI.WebControls.Label
    Protected WithEvents MsgsjLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ucdos As System.Web.UI.WebControls.Label

    'NOTE: The Web Form Designer needs this placeholder declaration.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()

    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        Dim startTime = Timer()
        Dim html As String, url As String
        url = Session("wwwnetcn") ''读取from.aspx传递过来的查询网址
        ' Failures after this point are skipped, not thrown, and Err.Number records them for the
        ' check below.
        On Error Resume Next
        Dim whoisRequest As System.Net.WebRequest
        Dim WebResponse As System.Net.WebResponse
        Dim strWebStream As System.IO.Stream
        Dim strRead As System.IO.StreamReader
        whoisRequest = System.Net.WebRequest.Create(url)
        WebResponse = whoisRequest.GetResponse()
        strWebStream = WebResponse.GetResponseStream()
        strRead = New System.IO.StreamReader(strWebStream, System.Text.Encoding.Default)
        html = strRead.ReadToEnd()
        WebResponse.Close()
        Dim w, x, y As Integer
        ' Both markers are moved by fixed offsets. A start marker at 1000 gives w=1215, and an end
        ' marker at 3000 gives x=2742, so y=1527 characters are taken. If a marker is missing,
        ' InStr returns 0, and the resulting negative length makes Mid raise an error, which shows
        ' up through ucdos.
        w = InStr(html, "<b>域名查询结果</b>") '开始
        w = w + 215
        x = InStr(html, "如果您已经是万网的注册用户") '结束
        x = x - 258
        y = x - w

        Dim tableStart As String
        tableStart = "<table border='0' cellpadding='0' cellspacing='1' style='border-collapse: collapse' width='450' bgcolor='#000000' id='table1'> " & _
        "<tr> " & _
        "<td bgcolor='#FFFFFF'>"
        Dim tableEnd As String
        tableEnd = "</td> " & _
        "</tr> " & _
        "</table>"
        Dim table As String
        ' The slice is rewritten here, and the whole table is rewritten again below. A second pass
        ' changes nothing, because no replacement output contains any search text.
        table = tableStart & ReplaceWhoisLinks(Mid(html, w, y)) & tableEnd

        ' Because the parameter is ByRef, this call also overwrites the table variable with the
        ' rewritten text.
        MsgLabel.Text = ReplaceWhoisLinks(table) ''应用ReplaceWhoisLinks函数处理表格

        ''下面是对意外情况的改写，比如连接超时
        Dim timeoutAt
        ' The searched text exists only after ReplaceWhoisLinks has rewritten the timeout heading,
        ' so this check depends on that replacement.
        timeoutAt = InStr(ReplaceWhoisLinks(table), "以下域名连接超时")
        If timeoutAt <> 0 Then
            ' The label carries a script: if the user confirms, the page reloads whois1.aspx to
            ' query again.
            Label1.Text = "<font color='#FF0000'>域名数据读取比较麻烦，请您重试几次.........</font><script> if (confirm('查询域名时最少有一个whois连接超时，请点击确定重试')) window.location.replace('whois1.aspx') </script>"
        Else
            Label1.Text = ""
        End If
        ' The error check comes before the timing, so the elapsed time is shown even when an error
        ' occurred.
        If Err.Number <> 0 Then ucdos.Text = "对不起，网页出现错误，请跟网站管理员联系。"

        Dim endTime = Timer()
        MsgsjLabel.Text = "<font color='#800000'> " & FormatNumber((endTime - startTime) * 1000, 3) & " </font> 毫秒"

    End Sub
    ''' <summary>
    ''' The function applies the replacements in sequence and returns the result as Object, since no
    ''' return type is declared. Being ByRef, it also changes the caller's variable when that
    ''' variable is passed directly.
    ''' </summary>
    Public Function ReplaceWhoisLinks(ByRef aaa1 As String)
        ''处理表格，链接等
        aaa1 = aaa1.Replace("连接超时的域名", "以下域名连接超时，请重试")
        aaa1 = aaa1.Replace("http://agentwhois.hichina.com/whois/logoin.gif", "img/logo.gif")
        aaa1 = aaa1.Replace("EAEAEA", "#FFFFFF")
        aaa1 = aaa1.Replace("<b><font face=""黑体"" size=""2"">未被注册的域名：</font></b>", "<font color='#FF0000'><img border='0' src='img/14.gif' width='20' height='20'>以下的域名未被注册</font>")
        aaa1 = aaa1.Replace("<b><font face=""黑体"" size=""2"">已被注册的域名：</font></b>", "<font color='#FF0000'><img border='0' src='img/28.gif' width='20' height='20'>以下的域名已被注册</font>")
        aaa1 = aaa1.Replace("http://agentwhois.hichina.com/cgi-bin/Whois.cgi?", "#")
        ' Lookup links are redirected to the local whois.aspx with a myinfo parameter added in
        ' front, and the original query string is kept after the "&".
        aaa1 = aaa1.Replace("http://panda.www.net.cn/cgi-bin/Whois.cgi?", "whois.aspx?myinfo=域名&")
        aaa1 = aaa1.Replace("http://panda.www.net.cn/cgi-bin/Check.cgi?", "#")

        ' All three registration paths are sent to reg.aspx, and each keeps its original query
        ' string after "&".
        aaa1 = aaa1.Replace("/has_client/buy/domain_service/domainreg_d1_2.asp?", "reg.aspx?myinfo=域名&")
        aaa1 = aaa1.Replace("/has_client/buy/domain_service/domain_name_reg_d1_3.asp?", "reg.aspx?myinfo=域名&")
        aaa1 = aaa1.Replace("/has_client/buy/domain_service/domain_com_reg_d1_3.asp?", "reg.aspx?myinfo=域名&")
        Return aaa1
    End Function

End Class
