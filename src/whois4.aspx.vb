Imports System.Net
Imports System.IO
''' <summary>
''' Page that queries a remote whois page for a Chinese domain, cuts the result block out of its
''' HTML and picks a status message from phrases found in it.
''' </summary>
Public Class whois4  '中文通用域名
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Swaps the remote table and cell styling for a black-bordered table with white cells; the
    ''' argument is rewritten in place as well as returned.
    ''' </summary>
    Function CleanResultHtml(ByRef aaa1 As String)

        aaa1 = aaa1.Replace("<table border=1 cellspacing=0 cellpadding=2>", "<table cellspacing=1 bgcolor='#000000'>")
        aaa1 = aaa1.Replace("<td class=""t_blue"">", "<td bgcolor=""#FFFFFF"">")
        Return aaa1
    End Function
    Protected WithEvents ucdos As System.Web.UI.WebControls.Label
    Protected WithEvents ElapsedLabel As System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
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
        ' Every failing statement after this is skipped, so a failed request leaves later steps
        ' working on empty values; the Err.Number check at the end reports it.
        On Error Resume Next
        ' Both session values are joined into one query value, and each is URL-encoded as GB2312.
        url = "http://cwhois.cnnic.net.cn/whois?value=" + System.Web.HttpUtility.UrlEncode(Session("sesDatacn"), System.Text.Encoding.GetEncoding("GB2312")) + System.Web.HttpUtility.UrlEncode(Session("sesDatacn1"), System.Text.Encoding.GetEncoding("GB2312")) + "&entity=domain"
        Qtwebrequest = WebRequest.Create(url)
        Qtwebrequest.Headers("Accept-Language") = "zh-CN"
        myhb = Qtwebrequest.GetResponse()
        mystream = myhb.GetResponseStream()
        srmyurl = New StreamReader(mystream, System.Text.Encoding.Default)
        bodys = srmyurl.ReadToEnd()
        myhb.Close()
        ' The fragment runs from 15 characters past the first marker to 55 characters before the
        ' second: markers at 100 and 400 give start 115, end 345 and length 230.
        Shangbiaoa = InStr(bodys, "继续查询")
        Shangbiaoa = Shangbiaoa + 15
        Shangbiaob = InStr(bodys, "返回首页")
        Shangbiaob = Shangbiaob - 55
        ' A missing end marker makes the length negative, so Mid raises an error and myvit keeps
        ' its earlier text.
        shuzichangdu = Shangbiaob - Shangbiaoa
        myvit.Text = CleanResultHtml(Mid(bodys, Shangbiaoa, shuzichangdu))
        Dim A, B, c, D As String
        ' Later matches overwrite Label2, and branches that clear myvit stop all later checks from
        ' matching, since InStr on an empty string returns 0.
        A = InStr(myvit.Text, "创建日期")
        If A <> 0 Then
            ' This branch leaves myvit filled so the registrant details show under the message.
            Label2.Text = "你查询的中文通用域名<font color='#FF0000'> " & System.Web.HttpUtility.HtmlEncode(Session("sesDatacn") & Session("sesDatacn1")) & " </font>已经被注册，以下是注册者资料"
        End If
        B = InStr(myvit.Text, "经主管部门批准您申请的域名已经被列入限制注册名单")  '如果网页里面出现"不能够注册等字样"
        If B <> 0 Then
            Label2.Text = "你查询的中文通用域名<font color='#FF0000'> " & System.Web.HttpUtility.HtmlEncode(Session("sesDatacn") & Session("sesDatacn1")) & " </font>已经被列入限制注册名单，根据有关规定,此类域名不能通过联机注册，如果你是政府机关还是有希望注册的"
            myvit.Text = ""
        End If
        c = InStr(myvit.Text, "你所查询的信息不存在")
        If c <> 0 Then
            Label2.Text = "你查询的中文通用域名<font color='#FF0000'> " & System.Web.HttpUtility.HtmlEncode(Session("sesDatacn") & Session("sesDatacn1")) & " </font>还没有被注册  <a href=""reg.aspx?myinfo=通用域名&domain=" & System.Web.HttpUtility.HtmlEncode(Session("sesDatacn") & Session("sesDatacn1")) & """><u>点击这里立即注册</u></a>"
            myvit.Text = ""
        End If
        D = InStr(myvit.Text, "对不起，您申请的域名限制注册")  '如果网页里面出现"不能够注册等字样"
        If D <> 0 Then
            Label2.Text = "你查询的中文通用域名<font color='#FF0000'> " & System.Web.HttpUtility.HtmlEncode(Session("sesDatacn") & Session("sesDatacn1")) & " </font>限制注册..."
            myvit.Text = ""
        End If

        Dim endTime As Object
        endTime = DateAndTime.Timer()
        ' Timer counts seconds since midnight, so a difference of 0.25 s shows as 250.000
        ' milliseconds.
        ElapsedLabel.Text = "<font color='#800000'> " + FormatNumber((endTime - startTime) * 1000, 3) + " </font> 毫秒"
        If Err.Number <> 0 Then '显示错误
            ucdos.Text = "对不起，网页出现错误，请跟网站管理员联系。"
        End If
    End Sub

End Class
