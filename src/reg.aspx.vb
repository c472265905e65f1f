' Handles a registration form that stores a requested domain and contact details in the 用户注册表
' table, then mails an HTML acknowledgement to the address the user typed. Button1_ServerClick
' drives the whole flow: it stops when validation fails, inserts the row through a parameterised
' command, builds the mail body from the same values plus app settings, and hands it to
' Jmail_Send. EscapeHtml rewrites markup in the free-text remarks before they are stored. Mail
' server, account and password are read from app settings on each click.
Imports System.Web.Mail
Public Class RegisterPage
    Inherits System.Web.UI.Page

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    Protected WithEvents RequiredFieldValidator1 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents RegularExpressionValidator1 As System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents RegularExpressionValidator3 As System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents RequiredFieldValidator4 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents RegularExpressionValidator4 As System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents RequiredFieldValidator5 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents RegularExpressionValidator5 As System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents msg As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Text1, Text4 and Text5 supply the user name, phone and e-mail values used for both the
    ''' insert and the mail.
    ''' </summary>
    Protected WithEvents Text1 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Text4 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Text5 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Button1 As System.Web.UI.HtmlControls.HtmlInputButton

    'NOTE: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object
    ''' <summary>
    ''' TextBox1 holds the free-text remarks, which are stored only after EscapeHtml.
    ''' </summary>
    Protected WithEvents TextBox1 As System.Web.UI.WebControls.TextBox

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置初始化页的用户代码
        InitializeComponent()


    End Sub
#End Region
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置初始化页的用户代码

    End Sub

    ''' <summary>
    ''' IsValid reflects the validators declared above; checking it first keeps a malformed
    ''' submission from reaching the database or the mail server.
    ''' </summary>
    Private Sub Button1_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.ServerClick
        ' The validators show their messages on the page when a field is empty or malformed.
        If IsValid = False Then Exit Sub
        Dim myConn As OleDb.OleDbConnection, myCommand As OleDb.OleDbCommand
        Dim provider, source, strConn As String
        Dim sql_t As String
        '建立数据库连接
        provider = "Provider=Microsoft.Jet.OLEDB.4.0"  ''适用于Access2000
        ' Here the 数据库 setting is mapped relative to this page's own folder, not one level up as
        ' in index.aspx.
        source = "Data Source=" & Server.MapPath(System.Configuration.ConfigurationSettings.AppSettings("数据库"))
        strConn = provider & ";" & source
        myConn = New OleDb.OleDbConnection(strConn)
        myConn.Open()
        '建立SQL语句
        sql_t = "Insert Into 用户注册表 (申请的域名, 用户名, 电话, 电子信箱, 其它说明) Values(@申请的域名, @用户名, @电话, @电子信箱, @其它说明)"
        '创建OleDbCommand 对象
        myCommand = New OleDb.OleDbCommand(sql_t, myConn)
        ' OleDb binds these by position, so the Add order must match the order of the Values list;
        ' the @ names only serve for lookup below.
        myCommand.Parameters.Add(New OleDb.OleDbParameter("@申请的域名", OleDb.OleDbType.Char))
        myCommand.Parameters.Add(New OleDb.OleDbParameter("@用户名", OleDb.OleDbType.Char))
        myCommand.Parameters.Add(New OleDb.OleDbParameter("@电话", OleDb.OleDbType.Char))
        myCommand.Parameters.Add(New OleDb.OleDbParameter("@电子信箱", OleDb.OleDbType.Char))
        myCommand.Parameters.Add(New OleDb.OleDbParameter("@其它说明", OleDb.OleDbType.VarChar))
        Dim domain_name As String
        ' The domain is the myinfo and domain request values joined by one space, e.g. "abc" and
        ' ".com" give "abc .com"; this string is stored, used in the subject and shown in the
        ' mail.
        domain_name = Request.Item("myinfo") & " " & Request.Item("domain")
        myCommand.Parameters("@申请的域名").Value = domain_name
        myCommand.Parameters("@用户名").Value = Text1.Value
        myCommand.Parameters("@电话").Value = Text4.Value
        myCommand.Parameters("@电子信箱").Value = Text5.Value
        ' Because EscapeHtml takes its argument ByRef, VB also writes the escaped text back into
        ' TextBox1.Text after the call.
        myCommand.Parameters("@其它说明").Value = EscapeHtml(TextBox1.Text)
        Try
            ' If the insert throws, Finally still closes the connection and the exception skips
            ' the mail and confirmation.
            myCommand.ExecuteNonQuery()
        Finally
            '关闭数据连接
            myConn.Close()
        End Try

        Dim sTemp1, usernameM, psw, hosturl, Email, subject As String
        hosturl = System.Configuration.ConfigurationSettings.AppSettings("STMP服务器")
        usernameM = System.Configuration.ConfigurationSettings.AppSettings("信箱名")
        psw = System.Configuration.ConfigurationSettings.AppSettings("信箱密码")
        ' The acknowledgement goes to the address typed into Text5, the same value just stored.
        Email = Text5.Value
        subject = "您注册的 " & domain_name & " 我们已经受理"
        sTemp1 = "<html> <head> <LINK href='http://www.domainservice.example/whois/index.css' type='text/css' rel='stylesheet'> </head> <body>"
        sTemp1 = sTemp1 + "<div align='center'>"
        sTemp1 = sTemp1 + "<table cellspacing='1' style='border-collapse: collapse' width='562' bgcolor='#000000' id='table1' height='195'>"
        sTemp1 = sTemp1 + "<tr>"
        sTemp1 = sTemp1 + "<td nowrap bgcolor='#F6F6F6'>"
        sTemp1 = sTemp1 + "<div align='center'>"
        sTemp1 = sTemp1 + "<table border='0' cellpadding='0' style='border-collapse: collapse' width='485' id='table2' height='145'>"
        sTemp1 = sTemp1 + "<tr>"
        ' User-typed values are HtmlEncoded before entering the body, while the 网址 and 电话 settings
        ' are inserted as they stand.
        sTemp1 = sTemp1 + "<td height='25'>尊敬的 " & Server.HtmlEncode(Text1.Value) & "</td>"
        sTemp1 = sTemp1 + "</tr>"
        sTemp1 = sTemp1 + "<tr>"
        sTemp1 = sTemp1 + "<td height='74'>&nbsp;&nbsp;&nbsp;&nbsp;您在 " & System.Configuration.ConfigurationSettings.AppSettings("网址") & " 网上注册的<font color='#FF0000'>" & Server.HtmlEncode(domain_name) & " </font>我们已经受理，如果您还有什么疑问，请致电" & System.Configuration.ConfigurationSettings.AppSettings("电话") & "。<p>"
        sTemp1 = sTemp1 + "谢谢！！</td>"
        sTemp1 = sTemp1 + "</tr>"
        sTemp1 = sTemp1 + "<tr>"
        sTemp1 = sTemp1 + "<td>"
        sTemp1 = sTemp1 + "<p align='right'>"
        sTemp1 = sTemp1 + "<a target='_blank' href='" & System.Configuration.ConfigurationSettings.AppSettings("网址") & "'>" & System.Configuration.ConfigurationSettings.AppSettings("网址") & "</a></td>"
        sTemp1 = sTemp1 + "</tr>"
        sTemp1 = sTemp1 + "<tr>"
        sTemp1 = sTemp1 + "<td>"
        ' Now becomes text through VB's implicit date-to-string conversion, which follows the
        ' server's current culture.
        sTemp1 = sTemp1 + "<p align='right'>发信日期：" & Now & "</td>"
        sTemp1 = sTemp1 + "</tr></table></div></td></tr></table></body></html>"


        '加发Email
        Jmail_Send(usernameM, psw, usernameM, Email, "您注册的域名通知", "您注册的域名通知", subject, sTemp1, hosturl)
        ' The confirmation script is written whatever Jmail_Send returns, then sends the browser
        ' to index.aspx.
        Response.Write("<script language=javascript>alert('域名提交成功，谢谢使用我们的服务...');window.location='index.aspx';</script>")

    End Sub


    ''' <summary>
    ''' Builds one jmail.Message with an HTML body, authenticates with the given account, adds a
    ''' single recipient and returns the Boolean that Send reports.
    ''' </summary>
    Public Function Jmail_Send(ByVal myUN As String, ByVal myPW As String, ByVal fromEmailAddress As String, ByVal toEmailAddress As String, ByVal ccEmailAddress As String, ByVal bccEmailAddress As String, ByVal subject As String, ByVal body As String, ByVal MailServer As String) As Boolean
        Dim msg As New jmail.Message

        '使用组件发送邮件
        msg.Logging = True
        msg.Silent = True
        ' The caller passes the 信箱名 setting as both account name and sender address.
        msg.MailServerUserName = myUN
        msg.MailServerPassWord = myPW
        msg.From = fromEmailAddress
        msg.Subject = subject
        msg.HTMLBody = body


        msg.AddRecipient(toEmailAddress)

        'Send the message
        If msg.Send(MailServer, False) = True Then
            ' Assigning to the function name sets the value returned.
            Jmail_Send = True
        Else
            Jmail_Send = False
        End If

    End Function

    ''' <summary>
    ''' Order matters: spaces become &amp;nbsp; last, so the space left by a removed apostrophe is
    ''' converted too, e.g. "&lt;a b='c'&gt;" becomes
    ''' "&amp;lt;a&amp;nbsp;b=&amp;nbsp;c&amp;nbsp;&amp;gt;". The ByRef argument is rewritten in
    ''' place as well as returned.
    ''' </summary>
    Function EscapeHtml(ByRef input As String)
        input = input.Replace("<", "&lt;")
        input = input.Replace(">", "&gt;")
        input = input.Replace("'", " ")
        input = input.Replace(" ", "&nbsp;")
        Return input
    End Function


End Class
