Imports System.Net
Imports System.IO
''' <summary>
''' Page that queries a remote lookup for a Chinese keyword address, cuts out and restyles the
''' result block, and sets a status message from phrases found in it.
''' </summary>
Public Class whois5   '通用网址
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Drops a divider line and a provider notice, and turns the remote table into a black-bordered
    ''' one with white cells; the argument is also rewritten in place.
    ''' </summary>
    Function CleanResultHtml(ByRef aaa1 As String)

        aaa1 = aaa1.Replace("<hr color='#508ddb' width='490'>", "")
        aaa1 = aaa1.Replace("以下信息由相应的注册服务机构提供", " ")
        aaa1 = aaa1.Replace("<table border=1 cellspacing=0 cellpadding=2 width='490'>", "<table cellspacing=1 bgcolor='#000000'>")
        aaa1 = aaa1.Replace("<td class=""t_blue"">", "<td bgcolor=""#FFFFFF"">")
        Return aaa1
    End Function

    Protected WithEvents ElapsedLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents ucdos As System.Web.UI.WebControls.Label
    Protected WithEvents myvit As System.Web.UI.WebControls.Label

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    '以下占位符声明是 Web 窗体设计器所必需的。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器要求该方法调用。
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Shangbiaoa, Shangbiaob As Integer
        Dim startTime As Object
        Dim shuzichangdu As Integer
        Dim bodys, url As String
        Dim Qtwebrequest As WebRequest
        Dim myhb As WebResponse
        Dim mystream As Stream
        Dim srmyurl As StreamReader
        startTime = DateAndTime.Timer()
        On Error Resume Next
        ' Only the first session value is sent here, URL-encoded as GB2312.
        url = "http://seal.cnnic.net.cn/queryserver?nameInfo=" + System.Web.HttpUtility.UrlEncode(Session("sesDatacn"), System.Text.Encoding.GetEncoding("GB2312")) + "&entityName=keyword"
        Qtwebrequest = WebRequest.Create(url)
        Qtwebrequest.Headers("Accept-Language") = "zh-CN"
        myhb = Qtwebrequest.GetResponse()
        mystream = myhb.GetResponseStream()
        ' The body is decoded with the server's default ANSI code page.
        srmyurl = New StreamReader(mystream, System.Text.Encoding.Default)
        bodys = srmyurl.ReadToEnd()
        myhb.Close()

        '下面这一行代码是从网页上截取一段来分析来的（判断字符串位置）
        Shangbiaoa = InStr(bodys, "继续查询")
        ' If the first marker is absent, InStr gives 0, so the start becomes 15 and the cut begins
        ' near the top of the page.
        Shangbiaoa = Shangbiaoa + 15
        Shangbiaob = InStr(bodys, "返回首页")
        Shangbiaob = Shangbiaob - 55
        ' The length is the gap between the two adjusted positions: markers at 200 and 900 give
        ' start 215, end 845 and length 630.
        shuzichangdu = Shangbiaob - Shangbiaoa
        myvit.Text = CleanResultHtml(Mid(bodys, Shangbiaoa, shuzichangdu))
        Dim A, B, c, D, E1 As String
        ' The two refusal checks run first and clear myvit, so a refused keyword cannot then match
        ' the registered or free phrases.
        A = InStr(myvit.Text, "您所查询的通用网址不能被注册")  '如果网页里面出现"不能够注册等字样"
        If A <> 0 Then
            Label2.Text = "你查询的通用网址<font color='#FF0000'> " & System.Web.HttpUtility.HtmlEncode(Session("sesDatacn")) & " </font>不能注册"
            myvit.Text = ""
        End If
        B = InStr(myvit.Text, "您查询的通用网址已经被列入限制注册名单")  '如果网页里面出现"不能够注册等字样"
        If B <> 0 Then
            Label2.Text = "你查询的通用网址<font color='#FF0000'> " & System.Web.HttpUtility.HtmlEncode(Session("sesDatacn")) & " </font>限制注册"
            myvit.Text = ""
        End If

        ' Registration is detected by the handling-number field, and this branch leaves myvit
        ' filled so the details show.
        c = InStr(myvit.Text, "通用网址处理号")
        If c <> 0 Then
            Label2.Text = "你查询的通用网址<font color='#FF0000'> " & System.Web.HttpUtility.HtmlEncode(Session("sesDatacn")) & " </font>已经被注册，以下是注册者资料"
        End If
        D = InStr(myvit.Text, "您查询的通用网址目前没有被注册")

        If D <> 0 Then
            ' The free case adds a link to reg.aspx that carries the HTML-encoded keyword.
            Label2.Text = "你查询的通用网址<font color='#FF0000'> " & System.Web.HttpUtility.HtmlEncode(Session("sesDatacn")) & " </font>还没有被注册  <a href=""reg.aspx?myinfo=通用网址&domain=" & System.Web.HttpUtility.HtmlEncode(Session("sesDatacn")) & """><u>点击这里立即注册</u></a>"
            myvit.Text = ""
        End If
        ' A match here still overwrites any message set above.
        E1 = InStr(myvit.Text, "对不起，您申请的域名限制注册")  '如果网页里面出现"不能够注册等字样"

        If E1 <> 0 Then
            Label2.Text = "你查询的通用网址<font color='#FF0000'> " & System.Web.HttpUtility.HtmlEncode(Session("sesDatacn")) & " </font>限制注册..."
            myvit.Text = ""
        End If
        Dim endTime As Object
        endTime = DateAndTime.Timer()
        ElapsedLabel.Text = "<font color='#800000'> " + FormatNumber((endTime - startTime) * 1000, 3) + " </font> 毫秒"
        ' Any error skipped since On Error Resume Next is reported here, while labels set before
        ' it keep their values.
        If Err.Number <> 0 Then '显示错误
            ucdos.Text = "对不起，网页出现错误，请跟网站管理员联系。"
        End If
    End Sub

End Class
