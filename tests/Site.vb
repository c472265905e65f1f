Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Xunit

' The running site, started by run.sh as the README does; it is stopped with all it started at the end.
Public Class Site
    Implements IDisposable
    Public Const Address = "http://127.0.0.1:8180/"
    Private Shared ReadOnly Root As String = IO.Path.GetFullPath(IO.Path.Combine(AppContext.BaseDirectory, "../../../.."))
    Private ReadOnly run As Process
    Private ReadOnly output As New Text.StringBuilder

    Public Sub New()
        run = Process.Start(New ProcessStartInfo("bash", "run.sh") With {.WorkingDirectory = Root, .RedirectStandardOutput = True})
        AddHandler run.OutputDataReceived, Sub(sender, e)
                                               SyncLock output
                                                   output.AppendLine(e.Data)
                                               End SyncLock
                                           End Sub
        run.BeginOutputReadLine()
        Using client As New HttpClient()
            For i = 1 To 240
                Try
                    If client.GetAsync(Address & "img/logo.gif").Result.IsSuccessStatusCode Then Return
                Catch ex As AggregateException
                End Try
                Threading.Thread.Sleep(1000)
            Next
        End Using
        Throw New TimeoutException("The site did not start.")
    End Sub

    ' One query on the site's database, through Debian's sqlite3; the row's fields come back split by "|".
    Public Function Query(sql As String) As String
        Dim sqlite = Process.Start(New ProcessStartInfo("sqlite3", {IO.Path.Combine(Root, "src/App_Data/reg.db"), sql}) With {.RedirectStandardOutput = True})
        Dim result = sqlite.StandardOutput.ReadToEnd().Trim()
        sqlite.WaitForExit()
        Return result
    End Function

    ' The HTML body of the mail that the SMTP server run.sh started printed for this address.
    Public Function MailTo(address As String) As String
        For i = 1 To 20
            Dim mail As Match
            SyncLock output
                mail = Regex.Match(output.ToString(), "To: " & Regex.Escape(address) & "\n[\s\S]*?\n\n([\s\S]*?)------------ END MESSAGE")
            End SyncLock
            If mail.Success Then Return Text.Encoding.UTF8.GetString(Convert.FromBase64String(mail.Groups(1).Value))
            Threading.Thread.Sleep(500)
        Next
        Return ""
    End Function

    ' Sends a registration request through reg.aspx, as a visitor following a result page's link.
    Public Sub Register(domain As String, email As String, Optional remarks As String = "")
        Dim page = New Browser().Submit("reg.aspx?myinfo=域名&domain=" & domain, "Text1", "张三", "Text4", "010-88886666",
                                        "Text5", email, "TextBox1", remarks, "Button1", "提交申请")
        Assert.Contains("alert('域名提交成功，谢谢使用我们的服务...');window.location='index.aspx'", page)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        run.Kill(True)
    End Sub
End Class

<CollectionDefinition("site")>
Public Class SiteCollection
    Implements ICollectionFixture(Of Site)
End Class

' A browser without script: it keeps cookies, follows redirects and posts a page's form with what a
' browser sends (hidden and text fields, ticked boxes, selected options) and the values given; a
' field given as Nothing is left out.
Public Class Browser
    Private ReadOnly client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer()})
    Public Url As String

    Public Function GetPage(path As String) As String
        Return Read(client.GetAsync(Site.Address & path).Result)
    End Function

    Public Function Submit(path As String, ParamArray fields As String()) As String
        Dim page = GetPage(path)
        Dim form As New Dictionary(Of String, String)
        For Each tag As Match In Regex.Matches(page, "<input[^>]*>")
            Dim type = Attribute(tag.Value, "type")
            If {"hidden", "text", "password"}.Contains(type) OrElse tag.Value.Contains("checked=""checked""") Then
                form(Attribute(tag.Value, "name")) = If(Attribute(tag.Value, "value"), If(type = "checkbox", "on", ""))
            End If
        Next
        For Each selected As Match In Regex.Matches(page, "<select name=""([^""]+)""[\s\S]*?<option selected=""selected"" value=""([^""]*)""")
            form(selected.Groups(1).Value) = WebUtility.HtmlDecode(selected.Groups(2).Value)
        Next
        For i = 0 To fields.Length - 1 Step 2
            If fields(i + 1) Is Nothing Then form.Remove(fields(i)) Else form(fields(i)) = fields(i + 1)
        Next
        Return Read(client.PostAsync(Site.Address & path, New FormUrlEncodedContent(form)).Result)
    End Function

    Private Function Read(response As HttpResponseMessage) As String
        Url = response.RequestMessage.RequestUri.AbsolutePath
        Return response.EnsureSuccessStatusCode().Content.ReadAsStringAsync().Result
    End Function

    Private Shared Function Attribute(tag As String, name As String) As String
        Dim value = Regex.Match(tag, "\b" & name & "=""([^""]*)""")
        Return If(value.Success, WebUtility.HtmlDecode(value.Groups(1).Value), Nothing)
    End Function
End Class
