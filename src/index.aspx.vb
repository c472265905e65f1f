''' <summary>
''' Serves an admin page that lists and deletes rows of the 用户注册表 table in an Access database once
''' the visitor has entered the value held in the 后台密码 app setting. Button1_Click checks the typed
''' text, stores it in Session("admin") and redirects back, so Page_Load runs again with the stored
''' value. Page_Load first deletes any row named by the id request value, then, when the session
''' value matches the setting, hides the login controls and binds every table row to MyRepeater.
''' Session("admin") is the only state carried between requests.
''' </summary>
Public Class admin
    Inherits System.Web.UI.Page

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    Protected WithEvents ImageButton1 As System.Web.UI.WebControls.ImageButton
    Protected WithEvents MyRepeater As System.Web.UI.WebControls.Repeater

    'NOTE: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置初始化页的用户代码
        InitializeComponent()
    End Sub
#End Region
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents TextBox1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置初始化页的用户代码
        TextBox1.Attributes.Add("onkeydown", "if(event.keyCode==13){event.keyCode=9,document.all.Button1.click();}")
        Dim rowId
        rowId = Request("id")
        ' The delete runs when both the id value and the session value are non-empty, and it comes
        ' before the listing below, so a request like index.aspx?id=5 already shows the table
        ' without row 5.
        If rowId <> "" And Session("admin") <> "" Then
            '建立数据库连接
            Dim MyConnection As New OleDb.OleDbConnection
            Dim sqlCommand As OleDb.OleDbCommand, sqlstring As String
            ' The database file named by the 数据库 app setting is resolved one folder above this
            ' page's folder.
            MyConnection.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Server.MapPath("../" & System.Configuration.ConfigurationSettings.AppSettings("数据库"))
            MyConnection.Open()
            sqlstring = "Delete From 用户注册表 Where 编号=?"
            sqlCommand = New OleDb.OleDbCommand(sqlstring, MyConnection)
            sqlCommand.Parameters.Add(New OleDb.OleDbParameter("@编号", OleDb.OleDbType.Integer))
            ' OleDb binds parameters by position to the ? placeholder; the @编号 name only serves to
            ' find the parameter in the collection.
            sqlCommand.Parameters("@编号").Value = rowId
            Try
                sqlCommand.ExecuteNonQuery()
            Finally
                ' Finally closes the connection even when the delete throws.
                MyConnection.Close()
            End Try
        End If
        If Session("admin") = System.Configuration.ConfigurationSettings.AppSettings("后台密码") Then
            TextBox1.Visible = False
            Button1.Visible = False
            Label1.Visible = False
            Dim provider, source, strConn, sql As String
            Dim myConn As OleDb.OleDbConnection, myComm As OleDb.OleDbDataAdapter, ds As DataSet
            '建立数据库连接
            provider = "Provider=Microsoft.Jet.OLEDB.4.0"
            source = "Data Source=" & Server.MapPath("../" & System.Configuration.ConfigurationSettings.AppSettings("数据库"))
            strConn = provider & ";" & source
            myConn = New OleDb.OleDbConnection(strConn)
            myConn.Open()
            '建立SQL语句
            sql = "Select * From 用户注册表"
            myComm = New OleDb.OleDbDataAdapter(sql, myConn)
            ds = New DataSet
            myComm.Fill(ds, "用户注册表")
            ' Each row of the filled 用户注册表 table becomes one repeater item.
            MyRepeater.DataSource = ds.Tables("用户注册表").DefaultView
            MyRepeater.DataBind()
            myConn.Close()
        End If
    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If TextBox1.Text = System.Configuration.ConfigurationSettings.AppSettings("后台密码") Then
            Session("admin") = TextBox1.Text
            ' The redirect makes a fresh request, so Page_Load rechecks the stored session value
            ' and shows the listing.
            Response.Redirect("index.aspx")
        Else
            ' A mismatch sends a script that alerts and reloads index.aspx, leaving
            ' Session("admin") unchanged.
            Response.Write("<script language=javascript>alert('验证错误，请重试...');window.location='index.aspx';</script>")

        End If

    End Sub

End Class
