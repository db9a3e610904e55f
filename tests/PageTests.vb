Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Text
Imports System.Text.RegularExpressions
Imports Xunit

' Runs against the site that run.sh starts on 127.0.0.1, which reads the SQL Server stand-in's
' sample rows (stubs/SqlServer/SampleRows.sql).
Public Class PageTests
    Private Const Site As String = "http://127.0.0.1:8088"
    Private ReadOnly Client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer()}) With {.BaseAddress = New Uri(Site)}

    ' The page's DOM after its script and AJAX have run, as headless Chromium shows it.
    Private Shared Function BrowserDom(ByVal path As String) As String
        Dim profile = Directory.CreateTempSubdirectory().FullName
        Dim chromium = Process.Start(New ProcessStartInfo("chromium", "--headless --no-sandbox --disable-gpu --disable-background-networking --disable-component-update --disable-sync --no-first-run --virtual-time-budget=5000 --user-data-dir=" & profile & " --dump-dom " & Site & path) With {.RedirectStandardOutput = True})
        Dim dom = chromium.StandardOutput.ReadToEnd()
        chromium.WaitForExit()
        Return dom
    End Function

    Private Function RequestList(ByVal outCode As String, ByVal search As String) As String
        Dim body = New StringContent("{""OutCode"":""" & outCode & """,""Search"":""" & search & """}", Encoding.UTF8, "application/json")
        Dim answer = Client.PostAsync("/NS/RelieveRequestList.aspx/GetRelieveRequestList", body).Result
        Return Text.Json.JsonDocument.Parse(answer.EnsureSuccessStatusCode().Content.ReadAsStringAsync().Result).RootElement.GetProperty("d").GetString()
    End Function

    <Fact>
    Public Sub SignedInUserOpensTheListOfTheSessionsOutlet()
        Dim page = Client.GetStringAsync("/SignIn.ashx?OutletCode=W1").Result
        Assert.Contains("Relieve Request List", page)
        Assert.Equal(2, Regex.Matches(page, "OutCode = 'W1';").Count)
        Dim links = Regex.Matches(page, "(?:href|src)=""\.\./([^""]+)""")
        Assert.Equal(5, links.Count)
        For Each link As Match In links
            Assert.Equal(HttpStatusCode.OK, Client.GetAsync("/" & link.Groups(1).Value).Result.StatusCode)
        Next

        Dim dom = BrowserDom("/SignIn.ashx?OutletCode=W1")
        Assert.Matches("<input type=""button"" id=""btnClose"" value=""Close"">", dom)
        Assert.Contains("id=""txtSearch""", dom)
        Assert.Matches("<div id=""RequestList""[^>]*><table>.*RR0002.*RR0003.*RR0001.*</table></div>", dom)
    End Sub

    <Fact>
    Public Sub ModuleNspbTakesTheOutletFromTheQueryAndHidesClose()
        Dim dom = BrowserDom("/NS/RelieveRequestList.aspx?module=NSPB&oucode=W2")
        Assert.Contains("id=""btnClose"" value=""Close"" style=""display: none;""", dom)
        Assert.Matches("<div id=""RequestList""[^>]*><table>.*RR0005.*RR0004.*</table></div>", dom)
        Assert.DoesNotContain("RR0001", dom)

        ' The outlet is JavaScript-encoded inside the script's string, and trimmed by the script.
        Dim page = Client.GetStringAsync("/NS/RelieveRequestList.aspx?module=NSPB&oucode=W%272").Result
        Assert.Equal(2, Regex.Matches(page, "OutCode = 'W\\u00272'.trim\(\);").Count)
    End Sub

    <Fact>
    Public Sub MarkupInTheQueryIsRefused()
        Dim answer = Client.GetAsync("/NS/RelieveRequestList.aspx?module=%3Cb%3Ex").Result
        Assert.Equal(HttpStatusCode.InternalServerError, answer.StatusCode)
        Dim page = answer.Content.ReadAsStringAsync().Result
        Assert.Contains("potentially dangerous", page)
        Assert.DoesNotContain("txtSearch", page)
    End Sub

    <Fact>
    Public Sub ListsTheOutletsRequestsNewestFirstEncoded()
        Dim list = RequestList("W1", "")
        Assert.Matches("^<table><tr><th>Request No</th>.*RR0002.*RR0003.*RR0001.*</table>$", list)
        Assert.DoesNotContain("RR0004", list)
        Assert.Contains("<td>Mary O&#39;Neil &amp; Son</td>", list)
        Assert.DoesNotContain("<td>", RequestList("W9", ""))
    End Sub

    <Fact>
    Public Sub SearchNarrowsByRequestNoOrPatientName()
        Assert.Equal(1, Regex.Matches(RequestList("W1", "0002"), "<td>RR").Count)
        Dim byName = RequestList("W1", "tan")
        Assert.Equal(1, Regex.Matches(byName, "<td>RR").Count)
        Assert.Contains("Tan Ah Kow", byName)
        Assert.DoesNotContain("<td>", RequestList("W2", "Tan"))
    End Sub
End Class
