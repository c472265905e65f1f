''' <summary>
''' Serves a domain lookup form with five search boxes, each submitted by its own server-click
''' button. Each handler first checks page validation and then that its box is not empty. If either
''' check fails, it writes an alert script that sends the browser back to index.aspx. Otherwise it
''' stores the search terms, or a complete lookup URL built from them, in session state and hands
''' off to a results page (whois1, whois2, whois4, whois5 or whois6), so those pages rely on the
''' session keys set here. Page_Load makes Enter in each box press its button, and ReplaceWhoisLinks
''' rewrites result HTML to local wording, images and links.
''' </summary>
Public Class WebForm3
    Inherits System.Web.UI.Page

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' The Protected WithEvents fields are bound by ID to the server controls declared in the page
    ''' markup, so renaming one here or there breaks the binding.
    ''' </summary>
    Protected WithEvents TextBox1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents CheckBox1 As System.Web.UI.WebControls.CheckBox
    ''' <summary>
    ''' Each of these suffix checkboxes adds one "&amp;suffix=yes" flag to the query that Button1
    ''' builds; several may be checked together.
    ''' </summary>
    Protected WithEvents mycom As System.Web.UI.WebControls.CheckBox
    Protected WithEvents mynet As System.Web.UI.WebControls.CheckBox
    Protected WithEvents myorg As System.Web.UI.WebControls.CheckBox
    Protected WithEvents mycomcn As System.Web.UI.WebControls.CheckBox
    Protected WithEvents mynetcn As System.Web.UI.WebControls.CheckBox
    Protected WithEvents myorgcn As System.Web.UI.WebControls.CheckBox
    Protected WithEvents mycn As System.Web.UI.WebControls.CheckBox
    Protected WithEvents mycc As System.Web.UI.WebControls.CheckBox
    Protected WithEvents mytv As System.Web.UI.WebControls.CheckBox
    Protected WithEvents mybiz As System.Web.UI.WebControls.CheckBox
    Protected WithEvents myname As System.Web.UI.WebControls.CheckBox
    Protected WithEvents myinfo As System.Web.UI.WebControls.CheckBox
    Protected WithEvents TextBox4 As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Button2 reads these radio buttons as the suffix choice; there is no RadioButton11 field, so
    ''' the list in Button2 skips that number too.
    ''' </summary>
    Protected WithEvents RadioButton1 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton2 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton3 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton4 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton5 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton6 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton7 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton8 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton9 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton10 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton12 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton13 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton14 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton15 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton16 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton17 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton18 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton19 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton20 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton21 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton22 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton23 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton24 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton25 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton26 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton27 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton28 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton29 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton30 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton31 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton32 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton33 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton34 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton35 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents TextBox5 As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Button3 stores the Value of the selected item as the suffix, and treats no selection the
    ''' same as an empty name.
    ''' </summary>
    Protected WithEvents ListBox1 As System.Web.UI.WebControls.ListBox
    Protected WithEvents Button1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Button2 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Button3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TextBox6 As System.Web.UI.WebControls.TextBox
    Protected WithEvents Button4 As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' HtmlInputButton causes validation by default, so these validators run before any ServerClick
    ''' handler, and each handler branches on the resulting IsValid.
    ''' </summary>
    Protected WithEvents RegularExpressionValidator1 As System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents ucdos As System.Web.UI.WebControls.Label
    Protected WithEvents TextBox7 As System.Web.UI.WebControls.TextBox
    Protected WithEvents Button5 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents msg As System.Web.UI.WebControls.Label
    Protected WithEvents Regularexpressionvalidator2 As System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents Regularexpressionvalidator3 As System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents Regularexpressionvalidator4 As System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents Regularexpressionvalidator5 As System.Web.UI.WebControls.RegularExpressionValidator

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    '不要删除或移动它。
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' InitializeComponent is empty, so this only keeps the designer's expected call order.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '此调用是 Web 窗体设计器所必需的。
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The handlers are added on every request, postbacks included, so each box keeps its Enter
    ''' behaviour after a round trip.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置初始化页的用户代码
        TextBox1.Attributes.Add("onkeydown", "if(event.keyCode==13){event.keyCode=9,document.all.Button1.click();}")
        ' Enter (key code 13) is turned into Tab (9) and the matching button is clicked, which
        ' submits only that box's search instead of the form's default button; document.all limits
        ' this to browsers that support that collection.
        TextBox4.Attributes.Add("onkeydown", "if(event.keyCode==13){event.keyCode=9,document.all.Button2.click();}")
        TextBox5.Attributes.Add("onkeydown", "if(event.keyCode==13){event.keyCode=9,document.all.Button3.click();}")
        TextBox7.Attributes.Add("onkeydown", "if(event.keyCode==13){event.keyCode=9,document.all.Button5.click();}")
        TextBox6.Attributes.Add("onkeydown", "if(event.keyCode==13){event.keyCode=9,document.all.Button4.click();}")
    End Sub

    ''' <summary>
    ''' Builds the multi-suffix availability check: the name plus one flag per checked suffix
    ''' becomes a full check URL that is kept in session for whois1.aspx.
    ''' </summary>
    Private Sub Button1_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.ServerClick

        If IsValid = False Then
            ' The script is written into the response ahead of the page output, so the browser
            ' shows the alert and then navigates to index.aspx instead of using the rendered form.
            Response.Write("<script language=javascript>alert('你要查询的域名格式错:\n你查询的域名只能由字母、-及数字组成，-不能出现连续及不能出现在开头或结尾');window.location='index.aspx';</script>")
            '你输入的域名不是由字母、数字或字母及数字或-组成
        Else
            Dim domain As String
            Dim query As String
            Dim nameLength As Integer
            domain = TextBox1.Text
            ' An empty name is rejected before any flags are built, so the length rule below never
            ' sees it.
            If TextBox1.Text = "" Then

                Response.Write("<script language=javascript>alert('请你输入要查询的域名再按提交');window.location='index.aspx';</script>")
            Else
                ' The name leads the query and the fixed big5=n flag follows. For example, "abc"
                ' with com and cn checked gives "abc&big5=n&com=yes&cn=yes", with flags in the
                ' order of these If blocks.
                query = domain & "&big5=n"

                If mycom.Checked = True Then
                    query = query & "&com=yes"
                End If
                If mynet.Checked = True Then
                    query = query & "&net=yes"
                End If
                If myorg.Checked = True Then
                    query = query & "&org=yes"
                End If
                If mycomcn.Checked = True Then
                    query = query & "&comcn=yes"
                End If
                If mynetcn.Checked = True Then
                    query = query & "&netcn=yes"
                End If
                If myorgcn.Checked = True Then
                    query = query & "&orgcn=yes"
                End If
                If mycn.Checked = True Then
                    query = query & "&cn=yes"
                End If
                If mycc.Checked = True Then
                    query = query & "&cc=yes"
                End If
                If mytv.Checked = True Then
                    query = query & "&tv=yes"
                End If
                If mybiz.Checked = True Then
                    query = query & "&biz=yes"
                End If
                If myinfo.Checked = True Then
                    query = query & "&info=yes"
                End If
                If myname.Checked = True Then
                    query = query & "&name=yes"
                End If

                nameLength = Len(domain)
                ' Names of one or two characters are refused only when org, biz, info, cc or name
                ' is among the checked suffixes. "ab" with just com passes, "ab" with org fails,
                ' and a three-character name always passes this check.
                If nameLength <= 2 And (myorg.Checked = True Or mybiz.Checked = True Or myinfo.Checked = True Or mycc.Checked = True Or myname.Checked = True) Then
                    Response.Write("<script language=javascript>alert('org | biz | info | cc | name 的域名最少要有三个字符组成!');window.location='index.aspx';</script>")

                Else
                    ' The full URL is kept in session because Response.Redirect makes the browser
                    ' issue a new request, and page fields do not survive into it.
                    Session("wwwnetcn") = "http://agentwhois.hichina.com/cgi-bin/Check.cgi?domain=" & query & "&referer="
                    Response.Redirect("whois1.aspx")
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Looks up one name under a single suffix picked from the radio buttons, and passes both the
    ''' lookup URL and the plain full name to whois2.aspx.
    ''' </summary>
    Private Sub Button2_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.ServerClick
        Dim mynetcn1 As String
        If IsValid = False Then
            Response.Write("<script language=javascript>alert('你要查询的域名格式错:\n你查询的域名只能由字母、-及数字组成，-不能出现连续及不能出现在开头或结尾');window.location='index.aspx';</script>")
        Else
            If TextBox4.Text = "" Then
                Response.Write("<script language=javascript>alert('请你输入要查询的域名再按提交');window.location='index.aspx';</script>")
            Else
                ' The checks run in sequence, so if more than one radio button were checked, the
                ' last one in this list would win.
                If RadioButton1.Checked = True Then
                    mynetcn1 = RadioButton1.Text
                End If
                If RadioButton2.Checked = True Then
                    mynetcn1 = RadioButton2.Text
                End If
                If RadioButton3.Checked = True Then
                    mynetcn1 = RadioButton3.Text
                End If
                If RadioButton4.Checked = True Then
                    mynetcn1 = RadioButton4.Text
                End If
                If RadioButton5.Checked = True Then
                    mynetcn1 = RadioButton5.Text
                End If
                If RadioButton6.Checked = True Then
                    mynetcn1 = RadioButton6.Text
                End If
                If RadioButton7.Checked = True Then
                    mynetcn1 = RadioButton7.Text
                End If
                If RadioButton8.Checked = True Then
                    mynetcn1 = RadioButton8.Text
                End If
                If RadioButton9.Checked = True Then
                    mynetcn1 = RadioButton9.Text
                End If
                If RadioButton10.Checked = True Then
                    mynetcn1 = RadioButton10.Text
                End If
                If RadioButton12.Checked = True Then
                    mynetcn1 = RadioButton12.Text
                End If
                If RadioButton13.Checked = True Then
                    mynetcn1 = RadioButton13.Text
                End If
                If RadioButton14.Checked = True Then
                    mynetcn1 = RadioButton14.Text
                End If
                If RadioButton15.Checked = True Then
                    mynetcn1 = RadioButton15.Text
                End If
                If RadioButton16.Checked = True Then
                    mynetcn1 = RadioButton16.Text
                End If
                If RadioButton17.Checked = True Then
                    mynetcn1 = RadioButton17.Text
                End If
                If RadioButton18.Checked = True Then
                    mynetcn1 = RadioButton18.Text
                End If
                If RadioButton19.Checked = True Then
                    mynetcn1 = RadioButton19.Text
                End If
                If RadioButton20.Checked = True Then
                    mynetcn1 = RadioButton20.Text
                End If
                If RadioButton21.Checked = True Then
                    mynetcn1 = RadioButton21.Text
                End If
                If RadioButton22.Checked = True Then
                    mynetcn1 = RadioButton22.Text
                End If
                If RadioButton23.Checked = True Then
                    mynetcn1 = RadioButton23.Text
                End If
                If RadioButton24.Checked = True Then
                    mynetcn1 = RadioButton24.Text
                End If
                If RadioButton25.Checked = True Then
                    mynetcn1 = RadioButton25.Text
                End If
                If RadioButton26.Checked = True Then
                    mynetcn1 = RadioButton26.Text
                End If
                If RadioButton27.Checked = True Then
                    mynetcn1 = RadioButton27.Text
                End If
                If RadioButton28.Checked = True Then
                    mynetcn1 = RadioButton28.Text
                End If
                If RadioButton29.Checked = True Then
                    mynetcn1 = RadioButton29.Text
                End If
                If RadioButton30.Checked = True Then
                    mynetcn1 = RadioButton30.Text
                End If
                If RadioButton31.Checked = True Then
                    mynetcn1 = RadioButton31.Text
                End If
                If RadioButton32.Checked = True Then
                    mynetcn1 = RadioButton32.Text
                End If
                If RadioButton33.Checked = True Then
                    mynetcn1 = RadioButton33.Text
                End If
                If RadioButton34.Checked = True Then
                    mynetcn1 = RadioButton34.Text
                End If
                If RadioButton35.Checked = True Then
                    mynetcn1 = RadioButton35.Text
                End If

                ' The radio's Text is appended straight to the name with no separator. If the
                ' chosen Text were ".cn", the name "abc" would become "abc.cn" inside the URL.
                Session("sesData") = "http://ewhois.cnnic.net.cn/whois?value=" & TextBox4.Text & mynetcn1 & "&entity=domain"


                ' The full name is stored separately from the URL so the next page can show or use
                ' it without parsing it back out.
                Session("sesData2") = TextBox4.Text & mynetcn1
                ' Server.Transfer runs whois2.aspx in this same request, so the browser's address
                ' stays on this page; session is used all the same.
                Server.Transfer("whois2.aspx")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Handles the name-plus-suffix search from TextBox5 and ListBox1, keeping the two parts
    ''' separate for whois4.aspx.
    ''' </summary>
    Private Sub Button3_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.ServerClick
        If IsValid = False Then
            Response.Write("<script language=javascript>alert('你要查询的域名格式错:\n中文域名必须要包括一个汉字.\n通用域名只能由汉字、字母、-及数字组成，-不能出现连续及不能出现在开头或结尾。');window.location='index.aspx';</script>")
        Else
            ' SelectedItem is Nothing when no suffix is selected in ListBox1, so that gets the same alert.
            If TextBox5.Text = "" Or ListBox1.SelectedItem Is Nothing Then
                Response.Write("<script language=javascript>alert('请你输入要查询的域名再按提交');window.location='index.aspx';</script>")
            Else
                ' The name and the suffix value are stored under two keys and are not joined here;
                ' sesDatacn is also written by Button5.
                Session("sesDatacn") = TextBox5.Text
                Session("sesDatacn1") = ListBox1.SelectedItem.Value

                Response.Redirect("whois4.aspx")


            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores the entered keyword alone in session and redirects to whois6.aspx; it builds no URL.
    ''' </summary>
    Private Sub Button4_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.ServerClick
        If IsValid = False Then
            Response.Write("<script language=javascript>alert('你输入的字符非法\n\n3721实名一般是由字母、数字或汉字组成');window.location='index.aspx';</script>")
        Else
            If TextBox6.Text = "" Then
                Response.Write("<script language=javascript>alert('请你输入要查询的实名再按提交');window.location='index.aspx';</script>")
            Else
                Session("3721") = TextBox6.Text
                Response.Redirect("whois6.aspx")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Stores the TextBox7 entry under sesDatacn, the same key Button3 uses, so whichever search
    ''' ran last decides what that key holds.
    ''' </summary>
    Private Sub Button5_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.ServerClick
        If IsValid = False Then

            Response.Write("<script language=javascript>alert('你要查询的域名格式错:\n通用网址一般由汉字、字母、-及数字组成，-不能出现连续及不能出现在开头或结尾');window.location='index.aspx';</script>")
        Else
            If TextBox7.Text = "" Then
                Response.Write("<script language=javascript>alert('请你输入要查询的域名再按提交');window.location='index.aspx';</script>")
            Else
                ' Only sesDatacn is set here, so a sesDatacn1 value left in session by an earlier
                ' Button3 search stays in place.
                Session("sesDatacn") = TextBox7.Text
                Response.Redirect("whois5.aspx")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Edits the HTML of a lookup result in place through ByRef and also returns it, so the
    ''' caller's variable and the return value end up with the same text. Each Replace is
    ''' case-sensitive and swaps every occurrence, and a Nothing argument throws at the first call.
    ''' </summary>
    Public Function ReplaceWhoisLinks(ByRef html As String)
        html = html.Replace("连接超时的域名", "以下域名连接超时，请重试")
        ' The remote logo image is swapped for the local img/logo.gif.
        html = html.Replace("http://agentwhois.hichina.com/whois/logoin.gif", "img/logo.gif")
        ' The bare colour digits are matched anywhere in the text, not only inside colour
        ' attributes.
        html = html.Replace("EAEAEA", "#FFFFFF")
        ' The exact markup of the unregistered and registered headings is replaced with red text
        ' and a local icon; any difference in spacing or quoting in the source means no match and
        ' the heading is left as it was.
        html = html.Replace("<b><font face=""黑体"" size=""2"">未被注册的域名：</font></b>", "<font color='#FF0000'><img border='0' src='img/14.gif' width='20' height='20'>以下的域名未被注册</font>")
        html = html.Replace("<b><font face=""黑体"" size=""2"">已被注册的域名：</font></b>", "<font color='#FF0000'><img border='0' src='img/28.gif' width='20' height='20'>以下的域名已被注册</font>")
        ' Check and Whois links to the external service are made inert as "#", except one Whois
        ' prefix that is sent to the local whois.aspx with its original query string kept after
        ' the "?".
        html = html.Replace("http://agentwhois.hichina.com/cgi-bin/Whois.cgi?", "#")
        html = html.Replace("http://panda.www.net.cn/cgi-bin/Whois.cgi?", "whois.aspx?")


        html = html.Replace("http://panda.www.net.cn/cgi-bin/Check.cgi?", "#")


        ' Each registration path ends in "?", and the replacement ends in "&", so the original
        ' parameters follow on. For example, a link ending "?domain=abc" becomes
        ' "reg.aspx?myinfo=<fixed value>&domain=abc".
        html = html.Replace("/has_client/buy/domain_service/domainreg_d1_2.asp?", "reg.aspx?myinfo=常用域名&")
        html = html.Replace("/has_client/buy/domain_service/domain_name_reg_d1_3.asp?", "reg.aspx?myinfo=常用域名&")
        html = html.Replace("/has_client/buy/domain_service/domain_com_reg_d1_3.asp?", "reg.aspx?myinfo=常用域名&")
        Return html
    End Function
End Class
