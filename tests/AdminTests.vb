Imports Xunit

' admin/index.aspx (the admin class in index.aspx.vb): log in, list the requests, delete one.
<Collection("site")>
Public Class AdminTests
    ''' <summary>
    ''' The fixture is shared by every class in the "site" collection, so the database keeps rows
    ''' from other tests. Tests therefore use fresh Guid names and look for their own rows rather
    ''' than counting them all.
    ''' </summary>
    Private ReadOnly site As Site

    Public Sub New(site As Site)
        Me.site = site
    End Sub

    ''' <summary>
    ''' Browser keeps cookies, so after this post the same browser stays logged in for later GetPage
    ''' calls. The delete test relies on this.
    ''' </summary>
    Private Shared Function LogIn(browser As Browser) As String
        Return browser.Submit("admin/index.aspx", "TextBox1", "admin888", "Button1", "登录")
    End Function

    ''' <summary>
    ''' The site stores the requested domain after the kind label and a space ("域名 " from myinfo in
    ''' Register), so the match must include that prefix. Query trims sqlite3's output, so a missing
    ''' row gives "".
    ''' </summary>
    Private Function IdOf(domain As String) As String
        Return site.Query("select 编号 from 用户注册表 where 申请的域名 = '域名 " & domain & "'")
    End Function

    <Fact>
    Public Sub WrongPasswordIsRefusedAndTheRightOneOpensTheList()
        Dim browser As New Browser()
        ' A wrong password brings the alert, and a fresh GET still shows the password box.
        Assert.Contains("alert('验证错误，请重试...')", browser.Submit("admin/index.aspx", "TextBox1", "wrong", "Button1", "登录"))
        Assert.Contains("id=""TextBox1""", browser.GetPage("admin/index.aspx"))
        Dim page = LogIn(browser)
        Assert.DoesNotContain("id=""TextBox1""", page)
        Assert.Contains("<th>申请的域名</th>", page)
    End Sub

    <Fact>
    Public Sub ListShowsEveryRequestWithItsDeleteLink()
        ' Format "N" gives 32 hex digits with no hyphens, so these names cannot collide with rows
        ' left by other tests.
        Dim first = Guid.NewGuid().ToString("N") & ".com", second = Guid.NewGuid().ToString("N") & ".net"
        site.Register(first, "list@example.org", "第一")
        site.Register(second, "list@example.org")
        Dim page = LogIn(New Browser())
        Assert.Contains("<td>域名 " & first & "</td>", page)
        Assert.Contains("<td>第一</td>", page)
        Assert.Contains("<td>域名 " & second & "</td>", page)
        ' The delete link carries the row's number exactly as the database holds it.
        Assert.Contains("<a href=""index.aspx?id=" & IdOf(second) & """>", page)
    End Sub

    <Fact>
    Public Sub DeleteRemovesOnlyThatRowAndOnlyWhenLoggedIn()
        Dim kept = Guid.NewGuid().ToString("N") & ".com", deleted = Guid.NewGuid().ToString("N") & ".com"
        site.Register(kept, "delete@example.org")
        site.Register(deleted, "delete@example.org")
        Dim id = IdOf(deleted)
        ' This browser never logged in, so the request must leave the row: IdOf still returns the
        ' same id below.
        Call New Browser().GetPage("admin/index.aspx?id=" & id)
        Assert.Equal(id, IdOf(deleted))
        Dim browser As New Browser()
        LogIn(browser)
        ' The page returned after the delete is the list again, so it can show which row went and
        ' which stayed.
        Dim page = browser.GetPage("admin/index.aspx?id=" & id)
        Assert.DoesNotContain(deleted, page)
        Assert.Contains(kept, page)
        ' sqlite3 prints nothing when no row matches, which Query returns as "".
        Assert.Equal("", IdOf(deleted))
    End Sub
End Class
