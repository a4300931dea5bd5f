Imports System.Net
Imports Xunit

' Requests go to the application that ./start.sh serves.
Public Class AppTests
    ''' <summary>
    ''' Returns the response body for path on the local app; reusing one CookieContainer across
    ''' calls keeps its session cookie, while omitting it gives each call a new container and a new
    ''' session.
    ''' </summary>
    Private Shared Function Fetch(ByVal path As String, Optional ByVal cookies As CookieContainer = Nothing) As String
        Dim request As HttpWebRequest = CType(WebRequest.Create("http://127.0.0.1:8080/" & path), HttpWebRequest)
        request.CookieContainer = If(cookies, New CookieContainer)
        Using response As WebResponse = request.GetResponse(), reader As New IO.StreamReader(response.GetResponseStream())
            Return reader.ReadToEnd()
        End Using
    End Function

    ''' <summary>
    ''' Each row gives a page and the targets its HyperLink1 and HyperLink2 must have; the empty
    ''' path requests the site root.
    ''' </summary>
    <Theory>
    <InlineData("", "Page.aspx", "Page1.aspx")>
    <InlineData("Page.aspx", "Default.aspx", "Page1.aspx")>
    <InlineData("Page1.aspx", "Default.aspx", "Page.aspx")>
    Public Sub EachPageLinksToTheTwoOthers(ByVal page As String, ByVal link1 As String, ByVal link2 As String)
        Dim html As String = Fetch(page)
        Assert.Matches("<form [^>]*id=""form1""", html)
        Assert.Contains("<a id=""HyperLink1"" href=""" & link1 & """", html)
        Assert.Contains("<a id=""HyperLink2"" href=""" & link2 & """", html)
    End Sub

    <Fact>
    Public Sub EveryResponseEndsWithTheTimingLine()
        ' The $ anchor requires the timing line to be the last text of the response, with the
        ' duration as hours:minutes:seconds plus a fraction.
        Assert.Matches("<b> From the Timing module; this request took \d\d:\d\d:\d\d\.\d+</b></br>$", Fetch("Page.aspx"))
    End Sub

    <Fact>
    Public Sub TheHandlerKeepsItsValueForOneSession()
        Dim cookies As New CookieContainer
        Assert.StartsWith("This was in session state: <b>", Fetch("HandlerWithSessionStateVB.ashx", cookies))
        ' The second call shares the cookies, so it sees the value the first call stored; the
        ' third call has its own container and gets an empty value again.
        Assert.StartsWith("This was in session state: This goes in session state<b>", Fetch("HandlerWithSessionStateVB.ashx", cookies))
        Assert.StartsWith("This was in session state: <b>", Fetch("HandlerWithSessionStateVB.ashx"))
    End Sub
End Class

Public Class TimingModuleTests
    Private Class SeededTimingModule
        Inherits TimingModuleVB
        ''' <summary>
        ''' Each argument is added to the inherited duration list as a TimeSpan of that many ticks,
        ''' so averages can be checked without real requests.
        ''' </summary>
        Public Sub New(ByVal ParamArray ticks As Long())
            For Each t As Long In ticks
                _alRequestDurations.Add(TimeSpan.FromTicks(t))
            Next
        End Sub
    End Class

    <Fact>
    Public Sub TheAverageIsRoundedToAWholeTick()
        ' 10 and 15 ticks average 12.5, and all three average methods are expected to return 12
        ' whole ticks; an empty list is expected to give zero.
        Dim m As New SeededTimingModule(10, 15)
        Assert.Equal(12L, m.GetAverageLengthOfRequest().Ticks)
        Assert.Equal(12L, m.GetAverageLengthOfRequest1().Ticks)
        Assert.Equal(12L, CType(m, ITimerModule).GetAverageLengthOfRequest().Ticks)
        Dim empty As New SeededTimingModule()
        Assert.Equal(TimeSpan.Zero, empty.GetAverageLengthOfRequest())
        Assert.Equal(TimeSpan.Zero, CType(empty, ITimerModule).GetAverageLengthOfRequest())
    End Sub
End Class
