Imports Xunit

' reg.aspx (RegisterPage): the request is stored through the OLE DB stand-in and confirmed by mail.
<Collection("site")>
Public Class RegisterTests
    Private ReadOnly site As Site

    Public Sub New(site As Site)
        Me.site = site
    End Sub

    <Fact>
    Public Sub RequestIsStoredWithEscapedRemarksAndConfirmedByMail()
        Dim email = "reg" & Guid.NewGuid().ToString("N") & "@example.org"
        ' The remarks hold an apostrophe and a "<" so the test can check how they are stored: as
        ' &nbsp; and as &lt;.
        site.Register("abc.com", email, "it's a<b")
        ' Query joins the row's fields with "|", and the domain is stored after its kind label.
        Assert.Equal("域名 abc.com|张三|010-88886666|it&nbsp;s&nbsp;a&lt;b",
                     site.Query("select 申请的域名, 用户名, 电话, 其它说明 from 用户注册表 where 电子信箱 = '" & email & "'"))
        ' MailTo polls the SMTP server's output for up to ten seconds before giving "".
        Dim mail = site.MailTo(email)
        Assert.Contains("尊敬的 张三", mail)
        Assert.Contains("网上注册的<font color='#FF0000'>域名 abc.com </font>我们已经受理", mail)
    End Sub

    <Fact>
    Public Sub PostWithEmptyOrMalformedFieldsIsRefusedOnTheServer()
        Dim email = "bad" & Guid.NewGuid().ToString("N") & "@"
        ' The post goes straight to the server, so only server-side validation stands between
        ' these fields and the database.
        Dim page = New Browser().Submit("reg.aspx?myinfo=域名&domain=abc.com", "Text1", "", "Text4", "010-88886666",
                                        "Text5", email, "Button1", "提交申请")
        Assert.DoesNotContain("域名提交成功", page)
        Assert.Contains("请填写姓名", page)
        Assert.Contains("电子信箱格式不对", page)
        ' A count of 0 for this unique address proves that nothing was stored.
        Assert.Equal("0", site.Query("select count(*) from 用户注册表 where 电子信箱 = '" & email & "'"))
    End Sub
End Class
