' Produces a made-up CQ spot line for myCall once per second and passes it to a caller-supplied
' delegate. Each line uses a random spotter from the given list and a random dB value. Only one
' generator exists at a time: Start creates it with its timer, and Stop disposes the timer and
' drops the instance.
Imports System.Threading

Namespace AlleRel.Net
Class MyCQSpotsTestGenerator
    Private Sub New(ByVal myCall As String, ByVal potentialSpotterCalls As String(), ByVal method As NewCQSpotMethod)
        ' The first tick comes after one second and the rest every second after that, on a
        ' thread-pool thread.
        m_timer = New Timer(Sub(state As Object) GenerateMyCQSpot(), Nothing, 1000, 1000)
        m_newSpotMethod = method
        m_myCall = myCall
        m_potentialSpotterCalls = potentialSpotterCalls
        m_random = New Random()
    End Sub

    Private Sub GenerateMyCQSpot()
        ' An empty spotter array makes this index fail, since Next(0) returns 0.
        Dim spotterCall = m_potentialSpotterCalls(m_random.Next(m_potentialSpotterCalls.Length))
        ' dB value from 0 to 49 inclusive.
        Dim rssi = m_random.Next(50)
        Dim newSpot = String.Format("DX de {0}-#:     3531.0  {1}        CW {2} dB 32 WPM CQ           V {3}Z{4}", spotterCall, m_myCall, rssi, "0000", Environment.NewLine)
        m_newSpotMethod.Invoke(newSpot)
    End Sub

    Public Shared Sub Start(ByVal myCall As String, ByVal potentialSpotters As String(), ByVal method As NewCQSpotMethod)
        ' A second Start while one is running is ignored, along with its arguments.
        If (_instance Is Nothing) Then
            _instance = New MyCQSpotsTestGenerator(myCall, potentialSpotters, method)
        End If
    End Sub

    Public Shared Sub [Stop]()
        If (_instance IsNot Nothing) Then
            If (_instance.m_timer IsNot Nothing) Then
                _instance.m_timer.Dispose()
                _instance.m_timer = Nothing
            End If
            _instance = Nothing
        End If
    End Sub

    Private Shared _instance As MyCQSpotsTestGenerator = Nothing

    Private m_timer As Timer = Nothing
    Private m_newSpotMethod As NewCQSpotMethod = Nothing
    Private m_myCall As String = Nothing
    Private m_potentialSpotterCalls As String() = Nothing
    Private m_random As Random = Nothing
End Class
End Namespace
