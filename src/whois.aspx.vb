Imports System.Text
Imports System.IO
Imports System.Web

''' <summary>
''' Page_Init chooses a lookup URL from the query flags and stores it in Session("sesData"), and
''' Page_Load then fetches that URL and shows part of the reply.
''' </summary>
Public Class whois
    Inherits System.Web.UI.Page

#Region " Web Form Designer "
    'NOTE: The following procedure is required by the Web Form Designer
    'It can be modified using the Web Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents MsgLabel As System.Web.UI.WebControls.Label
    Protected WithEvents MsgsjLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ucdos As System.Web.UI.WebControls.Label

    'NOTE: The Web Form Designer needs this placeholder declaration.
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Initialization runs before Load, so Session("sesData") is already set when Page_Load reads
    ''' it. The four country-code flags are checked in order, and Server.Transfer stops this page's
    ''' processing, so the first flag equal to "yes" wins.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
        Dim czp As String
        ' The "domain" value is joined into every URL unchanged, as the name without its suffix.
        Dim comcn As String = Request("domain")
        If Request("comcn") = "yes" Then
            czp = ".com.cn"
            Session("sesData") = "http://ewhois.cnnic.net.cn/whois?value=" & comcn & czp & "&entity=domain"
            Session("sesData2") = comcn & czp
            Server.Transfer("whois2.aspx")
        End If
        If Request("netcn") = "yes" Then
            czp = ".net.cn"
            Session("sesData") = "http://ewhois.cnnic.net.cn/whois?value=" & comcn & czp & "&entity=domain"
            Session("sesData2") = comcn & czp
            Server.Transfer("whois2.aspx")
        End If
        If Request("orgcn") = "yes" Then
            czp = ".org.cn"
            Session("sesData") = "http://ewhois.cnnic.net.cn/whois?value=" & comcn & czp & "&entity=domain"
            Session("sesData2") = comcn & czp
            Server.Transfer("whois2.aspx")
        End If
        If Request("cn") = "yes" Then
            czp = ".cn"
            Session("sesData") = "http://ewhois.cnnic.net.cn/whois?value=" & comcn & czp & "&entity=domain"
            Session("sesData2") = comcn & czp
            Server.Transfer("whois2.aspx")
        End If

        ' Each matching flag overwrites czp, so the last one in this order wins: com=yes with
        ' tv=yes gives "tv=yes". If no flag matches, czp is Nothing and joins as empty text,
        ' giving "&&work=whois".
        If Request("com") = "yes" Then : czp = "com=yes" : End If
        If Request("net") = "yes" Then : czp = "net=yes" : End If
        If Request("org") = "yes" Then : czp = "org=yes" : End If
        If Request("cc") = "yes" Then : czp = "cc=yes" : End If
        If Request("biz") = "yes" Then : czp = "biz=yes" : End If
        If Request("info") = "yes" Then : czp = "info=yes" : End If
        If Request("name") = "yes" Then : czp = "name=yes" : End If
        If Request("tv") = "yes" Then : czp = "tv=yes" : End If

        ' This line is reached only when no country-code flag sent the request to whois2.aspx.
        Session("sesData") = "http://panda.www.net.cn/cgi-bin/Whois.cgi?domain=" & comcn & "&" & czp & "&work=whois&referer="
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ''读取from.aspx传递过来的查询网址
        'Put user code to initialize the page here
        Dim startTime = Timer()
        Dim html As String, url As String
        ' From here on, a failing statement is skipped and execution goes on to the next one, and
        ' the Err check at the end reports the failure.
        On Error Resume Next

        url = Session("sesData")
        Dim whoisRequest As System.Net.WebRequest
        Dim WebResponse As System.Net.WebResponse
        Dim strWebStream As System.IO.Stream
        Dim strRead As System.IO.StreamReader
        whoisRequest = System.Net.WebRequest.Create(url)

        WebResponse = whoisRequest.GetResponse()
        strWebStream = WebResponse.GetResponseStream()
        ' Encoding.Default decodes the reply with the system's ANSI code page.
        strRead = New System.IO.StreamReader(strWebStream, System.Text.Encoding.Default)
        html = strRead.ReadToEnd()
        WebResponse.Close()
        Dim w, x, y As Integer
        ' InStr is 1-based and returns 0 when the text is absent.
        w = InStr(html, "<!-- start -->")
        x = InStr(html, "<!-- end -->")

        ' The end marker is 12 characters long, so adding 15 keeps it plus three more characters.
        ' For example, w=101 and x=500 give x=515 and y=414, so Mid returns 414 characters
        ' starting at the start marker.
        x = x + 15
        y = x - w
        Dim result As String

        result = Mid(html, w, y)
        MsgLabel.Text = result
        ' Timer counts seconds since midnight, so the difference times 1000 gives milliseconds,
        ' shown with three decimals.
        Dim endTime = Timer()
        MsgsjLabel.Text = "<font color='#800000'> " & FormatNumber((endTime - startTime) * 1000, 3) & " </font> 毫秒"
        ' Any error raised earlier leaves Err.Number nonzero, which shows the error message in
        ' ucdos.
        If Err.Number <> 0 Then ucdos.Text = "对不起，网页出现错误，请跟网站管理员联系。"
    End Sub


End Class
