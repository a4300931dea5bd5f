' An ASP.NET HTTP module that times each request. BeginRequest puts the start time in the
' request's HttpContext.Items, and EndRequest reads it back, writes the elapsed time into the
' response and appends it to a list kept by the module instance. The averaging functions add up
' the stored ticks and divide by the count. The ITimerModule method hands off to the indexed-loop
' version.
Imports System
Imports System.Web

Public Class TimingModuleVB
    Implements IHttpModule, ITimerModule
    ''' <summary>
    ''' Holds one TimeSpan for each request that reached EndRequest, in the order the requests
    ''' finished.
    ''' </summary>
    Protected _alRequestDurations As New ArrayList
    Public Sub Init(ByVal httpApp As HttpApplication) Implements IHttpModule.Init
        AddHandler httpApp.BeginRequest, AddressOf Me.OnBeginRequest
        AddHandler httpApp.EndRequest, AddressOf Me.OnEndRequest
    End Sub
    Public Sub Dispose() Implements IHttpModule.Dispose
    End Sub
    Private Sub OnBeginRequest(ByVal src As Object, ByVal e As EventArgs)
        Dim dtBeginRequest As DateTime = DateTime.Now
        Dim CurrContext As HttpContext = HttpContext.Current
        CurrContext.Items("dateTimeBeginRequest") = dtBeginRequest
    End Sub
    Private Sub OnEndRequest(ByVal src As Object, ByVal e As EventArgs)
        Dim dtEndRequest As DateTime = DateTime.Now
        Dim CurrContext As HttpContext = HttpContext.Current
        ' Depends on OnBeginRequest having stored this key for the same request; CType unboxes the
        ' DateTime.
        Dim dtBeginRequest As DateTime = CType(CurrContext.Items("dateTimeBeginRequest"), DateTime)
        Dim tsRequestDuration As TimeSpan = dtEndRequest.Subtract(dtBeginRequest)
        CurrContext.Response.Write("<b> From the Timing module; this request took ")
        ' Duration gives the absolute value, so the text shown is never negative.
        CurrContext.Response.Write(tsRequestDuration.Duration.ToString & "</b></br>")
        _alRequestDurations.Add(tsRequestDuration)
    End Sub 'OnEndRequest

    Public Function GetAverageLengthOfRequest() As TimeSpan
        Dim tsSum As Long = 0
        For Each tsReqDuration As TimeSpan In _alRequestDurations
            tsSum += tsReqDuration.Ticks
        Next
        ' An empty list sums to zero, and this check returns TimeSpan.Zero before any division by
        ' zero.
        If _alRequestDurations.Count = 0 Then Return TimeSpan.Zero
        ' The / operator gives a Double, which is rounded back to Long; for example, 10 and 15
        ' ticks give 12.5, which is stored as 12.
        Dim tsAverageLength As Long = tsSum / _alRequestDurations.Count
        Return New TimeSpan(tsAverageLength)
    End Function

    Public Function GetAverageLengthOfRequest1() As TimeSpan
        Dim tsSum As Long = 0
        For i As Integer = 0 To _alRequestDurations.Count - 1
            Dim tsReqDuration As TimeSpan = CType(_alRequestDurations(i), TimeSpan)
            tsSum += tsReqDuration.Ticks
        Next
        If _alRequestDurations.Count = 0 Then Return TimeSpan.Zero
        Dim tsAverageLength As Long = tsSum / _alRequestDurations.Count
        Return New TimeSpan(tsAverageLength)
    End Function

    ''' <summary>
    ''' Callers that go through ITimerModule get the indexed-loop average, which equals the For Each
    ''' version.
    ''' </summary>
    Private Function ITimerModule_GetAverageLengthOfRequest() As TimeSpan Implements ITimerModule.GetAverageLengthOfRequest
        Return Me.GetAverageLengthOfRequest1()
    End Function
End Class


Public Interface ITimerModule
    Function GetAverageLengthOfRequest() As TimeSpan
End Interface
