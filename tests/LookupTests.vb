Imports Xunit

' The five lookups of the search page (WebForm3 in whois.2.aspx.vb), their result pages and whois.aspx.
<Collection("site")>
Public Class LookupTests
    ''' <summary>
    ''' xunit builds a new instance for each Fact, so each test starts with its own cookies and Url.
    ''' </summary>
    Private ReadOnly browser As New Browser()

    <Fact>
    Public Sub DomainCheckListsTakenNamesWithWhoisLinksAndFreeNamesWithRegisterLinks()
        ' mynet and myorg are ticked on top of whatever the page already checks. Browser follows
        ' the redirect, so Url shows where the form sent the visitor.
        Dim page = browser.Submit("index.aspx", "TextBox1", "example", "mynet", "on", "myorg", "on", "Button1", "查询")
        Assert.Equal("/whois1.aspx", browser.Url)
        ' Taken names link to whois.aspx with the extension key as a yes flag. Free names link to
        ' reg.aspx with the full name.
        Assert.Contains("以下的域名已被注册</font><br>example.com <a href=""whois.aspx?myinfo=域名&domain=example&com=yes""", page)
        Assert.Contains("example.net <a href=""whois.aspx?myinfo=域名&domain=example&net=yes""", page)
        Assert.Contains("以下的域名未被注册</font><br>example.org <a href=""reg.aspx?myinfo=域名&domain=example.org""", page)
    End Sub

    <Fact>
    Public Sub CnLookupShowsRegistrantFreeLinkOrRestriction()
        ' Each radio button in the cnsuffix group picks a .cn suffix. As the assertions show,
        ' RadioButton1 gives .com.cn, RadioButton2 .net.cn and RadioButton4 .gov.cn.
        Dim page = browser.Submit("index.aspx", "TextBox4", "example", "cnsuffix", "RadioButton1", "Button2", "查询")
        Assert.Contains("example.com.cn </font>已经被注册", page)
        Assert.Contains("北京示例科技有限公司", page)
        ' A name missing from the registry gets a register link whose myinfo labels the kind of
        ' name.
        page = browser.Submit("index.aspx", "TextBox4", "newname", "cnsuffix", "RadioButton2", "Button2", "查询")
        Assert.Contains("<a href=""reg.aspx?myinfo=地域域名&domain=newname.net.cn""><u>点击这里立即注册</u></a>", page)
        page = browser.Submit("index.aspx", "TextBox4", "china", "cnsuffix", "RadioButton4", "Button2", "查询")
        Assert.Contains("china.gov.cn </font>已经被列入限制注册名单", page)
    End Sub

    <Fact>
    Public Sub ChineseDomainLookupSendsNameAndSuffixInGb2312()
        ' ListBox1 keeps its preselected option, which gives .cn. The server decodes the query as
        ' GB2312, so the lookup only matches if the page sends that encoding.
        Dim page = browser.Submit("index.aspx", "TextBox5", "中国", "Button3", "查询")
        Assert.Equal("/whois4.aspx", browser.Url)
        Assert.Contains("中国.cn </font>已经被注册", page)
        Assert.Contains("创建日期</td><td>2003-01-20", page)
        ' Posting ".中国" replaces the preselected option.
        page = browser.Submit("index.aspx", "TextBox5", "北京", "ListBox1", ".中国", "Button3", "查询")
        Assert.Contains("<a href=""reg.aspx?myinfo=通用域名&domain=北京.中国"">", page)
    End Sub

    <Fact>
    Public Sub KeywordLookupShowsTakenOrFree()
        Dim page = browser.Submit("index.aspx", "TextBox6", "示例", "Button4", "查询")
        Assert.Equal("/whois6.aspx", browser.Url)
        Assert.Contains("示例 </font>已经被注册", page)
        page = browser.Submit("index.aspx", "TextBox6", "北京", "Button4", "查询")
        Assert.Contains("<a href=""reg.aspx?myinfo=3721实名&domain=北京"">", page)
    End Sub

    <Fact>
    Public Sub UniversalAddressLookupShowsTakenOrFree()
        ' The handling-number row comes from the registry's keyword entry, shown through the
        ' queryserver answer.
        Dim page = browser.Submit("index.aspx", "TextBox7", "示例", "Button5", "查询")
        Assert.Equal("/whois5.aspx", browser.Url)
        Assert.Contains("示例 </font>已经被注册", page)
        Assert.Contains("通用网址处理号</td><td>KW0001024", page)
        page = browser.Submit("index.aspx", "TextBox7", "北京", "Button5", "查询")
        Assert.Contains("<a href=""reg.aspx?myinfo=通用网址&domain=北京"">", page)
    End Sub

    <Fact>
    Public Sub WhoisDetailsShowTheRecordAndHandCnNamesOnToWhois2()
        ' com=yes is appended as ".com". The missing name's quotes come back HTML-encoded, and
        ' comcn=yes is handed on to the .cn result page.
        Assert.Contains("Registrant: Example Trading Co.", browser.GetPage("whois.aspx?myinfo=域名&domain=example&com=yes"))
        Assert.Contains("No match for &quot;example.org&quot;", browser.GetPage("whois.aspx?myinfo=域名&domain=example&org=yes"))
        Assert.Contains("example.com.cn </font>已经被注册", browser.GetPage("whois.aspx?myinfo=域名&domain=example&comcn=yes"))
    End Sub

    <Fact>
    Public Sub MistakesAreAnsweredWithAlertsAndGoNoFurther()
        ' The empty-input alert also sends the visitor back to index.aspx.
        Const empty = "alert('请你输入要查询的域名再按提交');window.location='index.aspx';"
        Assert.Contains(empty, browser.Submit("index.aspx", "TextBox1", "", "Button1", "查询"))
        Assert.Contains(empty, browser.Submit("index.aspx", "TextBox4", "", "Button2", "查询"))
        ' Nothing drops ListBox1 from the post, as if no option were chosen, and that counts as
        ' empty input.
        Assert.Contains(empty, browser.Submit("index.aspx", "TextBox5", "中国", "ListBox1", Nothing, "Button3", "查询"))
        Assert.Contains("alert('请你输入要查询的实名再按提交')", browser.Submit("index.aspx", "TextBox6", "", "Button4", "查询"))
        Assert.Contains("alert('你要查询的域名格式错:\n你查询的域名只能由字母、-及数字组成", browser.Submit("index.aspx", "TextBox1", "a--b", "Button1", "查询"))
        Assert.Contains("alert('你要查询的域名格式错:\n中文域名必须要包括一个汉字", browser.Submit("index.aspx", "TextBox5", "abc", "Button3", "查询"))
        Assert.Contains("alert('你输入的字符非法", browser.Submit("index.aspx", "TextBox6", "a b", "Button4", "查询"))
        Assert.Contains("alert('你要查询的域名格式错:\n通用网址", browser.Submit("index.aspx", "TextBox7", "-ab", "Button5", "查询"))
        ' Bad text in another box fails every form, since the page has one IsValid.
        Assert.Contains("alert('你要查询的域名格式错", browser.Submit("index.aspx", "TextBox1", "example", "TextBox7", "-ab", "Button1", "查询"))
        ' Failed validation means no redirect, so the visitor stays on index.aspx.
        Assert.Equal("/index.aspx", browser.Url)
        ' The three-character minimum applies only when myorg is ticked. The same two-letter name
        ' without it goes through to whois1.aspx.
        Assert.Contains("最少要有三个字符组成", browser.Submit("index.aspx", "TextBox1", "ab", "myorg", "on", "Button1", "查询"))
        browser.Submit("index.aspx", "TextBox1", "ab", "Button1", "查询")
        Assert.Equal("/whois1.aspx", browser.Url)
    End Sub
End Class
