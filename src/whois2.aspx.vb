Public Class whois2
    Inherits System.Web.UI.Page

#Region " Web Form Designer "
    'NOTE: The following procedure is required by the Web Form Designer
    'It can be modified using the Web Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents myvit As System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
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
        On Error Resume Next

        url = Session("sesData") ''读取from传递过来的查询网址
        Dim domainText As String = Server.HtmlEncode(Session("sesData2"))
        Dim whoisRequest As System.Net.WebRequest
        Dim WebResponse As System.Net.WebResponse
        Dim strWebStream As System.IO.Stream
        Dim strRead As System.IO.StreamReader
        whoisRequest = System.Net.WebRequest.Create(url)
        WebResponse = whoisRequest.GetResponse()
        strWebStream = WebResponse.GetResponseStream()
        strRead = New System.IO.StreamReader(strWebStream, System.Text.Encoding.UTF8)
        html = strRead.ReadToEnd()
        WebResponse.Close()
        Dim w, x, y As Integer
        w = InStr(html, "继续查询") '开始
        w = w + 15
        x = InStr(html, "返回首页") '结束
        x = x - 55

        y = x - w
        myvit.Text = ReplaceTableStyles(Mid(html, w, y)) ''应用ReplaceTableStyles函数处理表格

        ''下面是对意外情况的改写
        Dim registeredAt, listedAt, freeAt, restrictedAt
        registeredAt = InStr(myvit.Text, "域名状态")
        If registeredAt <> 0 Then : Label2.Text = "你查询的域名<font color='#FF0000'> " & domainText & " </font>已经被注册，以下是注册者资料" : End If
        listedAt = InStr(myvit.Text, "经主管部门批准您申请的域名已经被列入限制注册名单")
        If listedAt <> 0 Then : Label2.Text = "你查询的域名<font color='#FF0000'> " & domainText & " </font>已经被列入限制注册名单，根据有关规定,此类域名不能通过联机注册，如果你是政府机关还是有希望注册的" : myvit.Text = "" : End If
        freeAt = InStr(myvit.Text, "你所查询的信息不存在")
        If freeAt <> 0 Then : Label2.Text = "你查询的地域域名<font color='#FF0000'> " & domainText & " </font>还没有被注册  <a href=""reg.aspx?myinfo=地域域名&domain=" & domainText & """><u>点击这里立即注册</u></a>" : myvit.Text = "" : End If
        restrictedAt = InStr(myvit.Text, "对不起，您申请的域名限制注册")
        If restrictedAt <> 0 Then : Label2.Text = "你查询的域名<font color='#FF0000'> " & domainText & " </font>限制注册..." : myvit.Text = "" : End If

        Dim endTime = Timer()
        MsgsjLabel.Text = "<font color='#800000'> " & FormatNumber((endTime - startTime) * 1000, 3) & " </font> 毫秒"
        If Err.Number <> 0 Then ucdos.Text = "对不起，网页出现错误，请跟网站管理员联系。"

    End Sub
    Public Function ReplaceTableStyles(ByRef aaa1 As String)
        ''以下代码处理表格
        aaa1 = aaa1.Replace("<table border=1 cellspacing=0 cellpadding=2>", "<table cellspacing=1 bgcolor='#000000'>")
        aaa1 = aaa1.Replace("<td class=""t_blue"">", "<td bgcolor=""#FFFFFF"">")
        Return aaa1
    End Function

End Class
