''' <summary>
''' Appends timestamped lines to one of three log files chosen by entry type; all three paths are
''' fixed at construction, and the OK and NOK paths can be replaced later. Each Writelog call opens
''' its file, writes at most one line and closes it again.
''' </summary>
Public Class Log

    Private mLogFileOK As String
    Private mLogfileNOK As String
    Private mLogFileDebug As String
    Private mdebugmode As Boolean
    Enum Logtype
        OK = 1
        NOK = 2
        Debug = 3
    End Enum

    Sub New(ByVal LogFileOK As String, ByVal logfilenok As String, ByVal logfiledebug As String, ByVal debugmode As Boolean)
        mLogFileOK = LogFileOK
        mLogfileNOK = logfilenok
        mLogFileDebug = logfiledebug
        mdebugmode = debugmode
    End Sub
    Public Sub set_file_names(ByVal LogFileOK As String, ByVal logfilenok As String)
        mLogFileOK = LogFileOK
        mLogfileNOK = logfilenok
    End Sub
    Public Sub Writelog(ByVal logtype As Logtype, ByVal Inhalt As String)
        Select Case logtype
            Case Is = Logtype.OK
                ' Every branch uses file number 99, so the closing FileClose is what frees it for
                ' the next call; a Debug entry opens its file even when debug mode is off.
                FileOpen(99, mLogFileOK, OpenMode.Append)
            Case Is = Logtype.NOK
                FileOpen(99, mLogfileNOK, OpenMode.Append)
            Case Is = Logtype.Debug
                FileOpen(99, mLogFileDebug, OpenMode.Append)
        End Select
        ' Debug lines are written only in debug mode, while OK and NOK lines are always written,
        ' each as the current time, a tab and the text.
        If logtype = Logtype.Debug And mdebugmode = True Then
            WriteLine(99, Now.ToString & vbTab & Inhalt)
        Else

            If logtype = Logtype.OK Or logtype = Logtype.NOK Then
                WriteLine(99, Now.ToString & vbTab & Inhalt)
            End If
        End If
        FileClose(99)
    End Sub

End Class
