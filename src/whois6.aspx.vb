Imports System.Net
Imports System.IO
''' <summary>
''' Page that looks up a name on a remote real-name lookup page, cuts out the block between two HTML
''' comment markers, and sets a status message from the status cells in it.
''' </summary>
Public Class whois6
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Replaces two specific image-bearing header cells with a bare opening cell tag, so the remote
    ''' images are not shown.
    ''' </summary>
    Function CleanResultHtml(ByRef aaa1 As String)

        aaa1 = aaa1.Replace("<td width=""14%"" align=""center"" valign=""top"" style=""padding-top:20px""> <img src=""http://img.3721.com/i3721/com/buy/pic_shim.gif"" width=""59"" height=""43"" >", "<td>")
        aaa1 = aaa1.Replace("<td width=""14%"" align=""center"" valign=""top"" style=""padding-top:20px""> <img src=""http://img.3721.com/i3721/com/buy/pic_king.gif"" width=""59"" height=""43"" >", "<td>")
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
        On Error Resume Next
        ' The name comes from the session and is URL-encoded as GB2312.
        url = "http://customer.3721.com/newapply/newwhois.htm?name=" + System.Web.HttpUtility.UrlEncode(Session("3721"), System.Text.Encoding.GetEncoding("GB2312"))
        Qtwebrequest = WebRequest.Create(url)
        Qtwebrequest.Headers("Accept-Language") = "zh-CN"
        myhb = Qtwebrequest.GetResponse()
        mystream = myhb.GetResponseStream()
        srmyurl = New StreamReader(mystream, System.Text.Encoding.Default)
        bodys = srmyurl.ReadToEnd()
        myhb.Close()
        ' Mid keeps the start comment and stops just before the end one: markers at 50 and 850
        ' give 800 characters from position 50.
        Shangbiaoa = InStr(bodys, "<!--实名whois Start-->")
        Shangbiaob = InStr(bodys, "<!--实名whois End-->")
        ' If either marker is missing, Mid gets a start of 0 or a negative length and raises an
        ' error, which is skipped and leaves myvit unchanged.
        shuzichangdu = Shangbiaob - Shangbiaoa
        myvit.Text = CleanResultHtml(Mid(bodys, Shangbiaoa, shuzichangdu))
        Dim A, B, c As String
        ' The first red status cell marks the name as restricted and clears the table, so the
        ' later checks cannot match.
        A = InStr(myvit.Text, "<td class=""mbody""><font color=""#FF0000"">非法</font>")  '如果网页里面出现"不能够注册等字样"
        If A <> 0 Then
            Label2.Text = "你查询的3721实名<font color='#FF0000'> " & System.Web.HttpUtility.HtmlEncode(Session("3721")) & " </font>已经被列入限制注册名单"
            myvit.Text = ""
        End If

        ' This flag is treated as registered and keeps the table, so the holder's details show.
        B = InStr(myvit.Text, "<td class=""mbody""><font color=""#FF0000"">不可售</font>")
        If B <> 0 Then
            Label2.Text = "你查询的3721实名<font color='#FF0000'> " & System.Web.HttpUtility.HtmlEncode(Session("3721")) & " </font>已经被注册，以下是注册者资料"
        End If
        ' A "--" cell marks the name as free; because this check comes last, it overrides the
        ' registered message if both appear.
        c = InStr(myvit.Text, "<td>--</td>")
        If c <> 0 Then
            Label2.Text = "你查询的3721实名<font color='#FF0000'> " & System.Web.HttpUtility.HtmlEncode(Session("3721")) & " </font>还没有被注册  <a href=""reg.aspx?myinfo=3721实名&domain=" & System.Web.HttpUtility.HtmlEncode(Session("3721")) & """><u>点击这里立即注册</u></a>"
            myvit.Text = ""
        End If

        Dim endTime As Object
        endTime = DateAndTime.Timer()
        ElapsedLabel.Text = "<font color='#800000'> " + FormatNumber((endTime - startTime) * 1000, 3) + " </font> 毫秒"
        ' This reports an error from any skipped statement, including a failed request or a failed
        ' marker cut.
        If Err.Number <> 0 Then '显示错误
            ucdos.Text = "对不起，网页出现错误，请跟网站管理员联系。"
        End If
    End Sub

End Class
