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
        site.Register("abc.com", email, "it's a<b")
        Assert.Equal("域名 abc.com|张三|010-88886666|it&nbsp;s&nbsp;a&lt;b",
                     site.Query("select 申请的域名, 用户名, 电话, 其它说明 from 用户注册表 where 电子信箱 = '" & email & "'"))
        Dim mail = site.MailTo(email)
        Assert.Contains("尊敬的 张三", mail)
        Assert.Contains("网上注册的<font color='#FF0000'>域名 abc.com </font>我们已经受理", mail)
    End Sub
End Class
