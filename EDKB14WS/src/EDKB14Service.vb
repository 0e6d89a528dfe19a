Imports System.ServiceProcess
Imports System.Threading

''' <summary>
''' Der Windows-Dienst EDKB14WS: startet alle TimerIntervallInMinuten einen Lauf von ModMain.Main.
''' Ein Lauf, der noch arbeitet, wird vom naechsten Tick nicht ueberholt.
''' </summary>
Public Class EDKB14Service
    Inherits ServiceBase

    Private WithEvents m_timer As Timers.Timer
    ''' <summary>
    ''' Tick takes this lock with TryEnter, so a tick that arrives while ModMain.Main is still
    ''' running returns at once and is skipped rather than queued.
    ''' </summary>
    Private m_sperre As New Object

    Public Shared Sub Main()
        ServiceBase.Run(New EDKB14Service)
    End Sub

    Public Sub New()
        ServiceName = "EDKB14WS"
    End Sub

    Protected Overrides Sub OnStart(ByVal args() As String)
        Param = New Parameters()
        LogEntry = New Log(Param.LogDir & Format(Now(), "ddMMyyyy hhmmss") & "_OK.txt", Param.LogDir & Format(Now(), "ddMMyyyy hhmmss") & "_NOK.txt", Param.LogDir & Format(Now(), "ddMMyyyy hhmmss") & "_Debug.txt", Param.DebugMode)
        ' Param must be loaded above, since the interval comes from it; Timers.Timer reads it as
        ' milliseconds and fires repeatedly until stopped.
        m_timer = New Timers.Timer(Param.TimerIntevall)
        m_timer.Start()
    End Sub

    Private Sub Tick(ByVal sender As Object, ByVal e As Timers.ElapsedEventArgs) Handles m_timer.Elapsed
        If Not Monitor.TryEnter(m_sperre) Then Return
        Try
            ModMain.Main()
        Catch ex As Exception
            ' The exception is logged and swallowed, so one failed run does not stop later ticks.
            LogEntry.Writelog(Log.Logtype.Debug, "Lauf abgebrochen: " & ex.Message)
        Finally
            ' Reached only after TryEnter succeeded, because the early return sits before the Try.
            Monitor.Exit(m_sperre)
        End Try
    End Sub

    Protected Overrides Sub OnStop()
        ' This only prevents new ticks; a run already in progress is not waited for.
        m_timer.Stop()
    End Sub

End Class
