' Times one operation with a Stopwatch while also recording wall-clock start and end times.
' StartClock and StopClock drive both. TimeSpan and Ticks read the Stopwatch, and Span formats
' them into the text that ToString and the debugger display show.
Imports System.Diagnostics

<System.Diagnostics.DebuggerDisplay("PerformanceItem: id={m_PerformanceId} span={Span}")>
Public Class PerformanceItem
    Implements IPerformanceItem


    Private m_PerformanceId As Long
    Private m_PerformanceDescription As String
    Private m_TimeStart As DateTime
    Private m_TimeEnd As DateTime

    ''' <summary>
    ''' The Stopwatch is created with the item and never reset. A second StartClock after StopClock
    ''' adds to the elapsed time, while TimeStart moves to the new start.
    ''' </summary>
    Private m_Stopwatch As Stopwatch = New Stopwatch()

    Public Sub New()
        'do nothing
    End Sub

    Public Sub New(description As String)
        m_PerformanceDescription = description
        m_TimeStart = TimeStart
    End Sub

    Public Sub StartClock() Implements IPerformanceItem.StartClock
        m_Stopwatch.Start()
        m_TimeStart = System.DateTime.Now
    End Sub

    Public Sub StopClock() Implements IPerformanceItem.StopClock
        m_Stopwatch.Stop()
        m_TimeEnd = System.DateTime.Now
    End Sub

    Public Property PerformanceDescription As String Implements IPerformanceItem.PerformanceDescription
        Get
            Return m_PerformanceDescription
        End Get
        Set(value As String)
            m_PerformanceDescription = value
        End Set
    End Property

    Public Property PerformanceId As Long Implements IPerformanceItem.PerformanceId
        Get
            Return m_PerformanceId
        End Get
        Set(value As Long)
            m_PerformanceId = value
        End Set
    End Property

    Public ReadOnly Property TimeEnd As Date Implements IPerformanceItem.TimeEnd
        Get
            Return m_TimeEnd
        End Get
    End Property

    Public ReadOnly Property TimeStart As Date Implements IPerformanceItem.TimeStart
        Get
            Return m_TimeStart
        End Get
    End Property

    Public ReadOnly Property TimeSpan As TimeSpan Implements IPerformanceItem.TimeSpan
        Get
            Return m_Stopwatch.Elapsed
        End Get
    End Property

    ''' <summary>
    ''' Uses the TimeSpan components, not totals: 90.5 seconds shows minutes= 1 seconds= 30
    ''' milliseconds= 500. Days are left out, so 25 hours shows hours= 1.
    ''' </summary>
    Public ReadOnly Property Span As String Implements IPerformanceItem.Span
        Get
            Return "PerfInfo: Desc= " + m_PerformanceDescription + " hours= " + TimeSpan.Hours.ToString + " minutes= " + TimeSpan.Minutes.ToString + " seconds= " + TimeSpan.Seconds.ToString + " milliseconds= " + TimeSpan.Milliseconds.ToString + " ticks= " + Ticks.ToString
        End Get
    End Property

    ''' <summary>
    ''' Stopwatch.ElapsedTicks counts timer ticks at Stopwatch.Frequency, which can differ from the
    ''' 100-nanosecond ticks of TimeSpan.
    ''' </summary>
    Public ReadOnly Property Ticks As Long Implements IPerformanceItem.Ticks
        Get
            Return m_Stopwatch.ElapsedTicks
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return Span
    End Function
End Class
