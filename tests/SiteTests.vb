' Starts the site through run.sh, as a user would, and stops it with all it started.
Public Class Site
    Implements IDisposable
    Public Const Page = "http://127.0.0.1:8080/Default.aspx"
    ''' <summary>
    ''' With cookie handling off, no cookies carry over between requests, so the Cookie header each
    ''' tick sets is the only one the site sees.
    ''' </summary>
    Public ReadOnly Client As New HttpClient(New HttpClientHandler With {.UseCookies = False})
    ''' <summary>
    ''' The shell starts as soon as the fixture is built, and the path climbs four levels from the
    ''' build output folder to reach run.sh.
    ''' </summary>
    ReadOnly Server As Process = Process.Start("sh", IO.Path.Combine(AppContext.BaseDirectory, "../../../../run.sh"))

    Public Sub New()
        ' Polls once a second until the page answers; after three minutes the filter stops
        ' catching, so the last error fails the fixture.
        Dim deadline = Date.Now.AddMinutes(3)
        Do
            Try
                Client.GetStringAsync(Page).Wait()
                Exit Do
            Catch When Date.Now < deadline
                Threading.Thread.Sleep(1000)
            End Try
        Loop
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Kill(True) ends the whole process tree, including what run.sh started.
        Server.Kill(True)
    End Sub
End Class

Public Class SiteTests
    Implements IClassFixture(Of Site)
    ReadOnly Site As Site

    Public Sub New(site As Site)
        Me.Site = site
    End Sub

    ' Posts back a tick of the timer, as the browser does, with the given Cookie header.
    Function Tick(cookie As String) As String
        Dim form = Site.Client.GetStringAsync(Site.Page).Result
        Dim fields = {"__VIEWSTATE", "__EVENTVALIDATION"}.ToDictionary(Function(n) n, Function(n) Regex.Match(form, "id=""" & n & """ value=""([^""]*)").Groups(1).Value)
        ' Posting with the timer as event target makes the page handle the postback as a timer
        ' tick.
        fields("__EVENTTARGET") = "GeoLocation1$Timer1"
        Dim post As New HttpRequestMessage(HttpMethod.Post, Site.Page) With {.Content = New FormUrlEncodedContent(fields)}
        If cookie <> "" Then post.Headers.Add("Cookie", cookie)
        Return Site.Client.SendAsync(post).Result.Content.ReadAsStringAsync().Result
    End Function

    <Fact>
    Sub TickShowsTheCookieAndStopsTheTimer()
        ' A missing cookie and an empty one both leave the label empty and the timer running.
        For Each cookie In {"", "cityname="}
            Dim polling = Tick(cookie)
            Assert.Contains("Label1""></span>", polling)
            Assert.Contains("{""enabled"":true", polling)
        Next
        Dim shown = Tick("cityname=A&B")
        ' The cookie value comes back HTML-encoded, and the timer is then disabled.
        Assert.Contains("Label1"">A&amp;B</span>", shown)
        Assert.Contains("{""enabled"":false", shown)
    End Sub

    <Fact>
    Sub BrowserSeesTheCityOfItsPosition()
        Dim options As New ChromeOptions With {.BinaryLocation = "/usr/bin/chromium"}
        options.AddArguments("--headless", "--no-sandbox", "--disable-background-networking")
        Using browser As New ChromeDriver(ChromeDriverService.CreateDefaultService("/usr/bin", "chromedriver"), options)
            browser.ExecuteCdpCommand("Browser.grantPermissions", New Dictionary(Of String, Object) From {{"permissions", {"geolocation"}}})
            ' Position 48.8, 2.3 lies nearest Paris among the cities of the reverse geocoding
            ' table.
            browser.ExecuteCdpCommand("Emulation.setGeolocationOverride", New Dictionary(Of String, Object) From {{"latitude", 48.8}, {"longitude", 2.3}, {"accuracy", 1}})
            browser.Navigate().GoToUrl(Site.Page)
            Dim deadline = Date.Now.AddSeconds(60)
            ' Checks every half second for up to a minute; the assert that follows reports a
            ' timeout.
            Do Until browser.PageSource.Contains(">Paris</span>") OrElse Date.Now > deadline
                Threading.Thread.Sleep(500)
            Loop
            Assert.Contains(">Paris</span>", browser.PageSource)
        End Using
    End Sub
End Class
