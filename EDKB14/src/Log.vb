#Region "Imports"
Option Explicit On 
Imports System.IO
#End Region
Public Class Log
    Private mLogFileOK As String
    Private mLogfileNOK As String
    Private mLogFileDebug As String
    Private mdebugmode As Boolean

    Public Sub New(ByVal LogFileOK As String, ByVal logfilenok As String, ByVal logfiledebug As String, ByVal debugmode As Boolean)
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
        ' oeffnet die Ausgabedatei, je nach Logtype

        Select Case logtype


                ' Logfile für Dokumente, welche erfolgreich verarbeitet wurden
            Case Logtype.OK
                ' File number 99 is fixed, so only one log file can be open at a time; it is
                ' closed again at the end of every call.
                FileOpen(99, mLogFileOK, OpenMode.Append)
                ' Logfile für Dokumente, welche nicht verarbeitet werden konnten
            Case Logtype.NOK
                FileOpen(99, mLogfileNOK, OpenMode.Append)
                ' Debug Logfile
            Case Logtype.Debug
                ' The debug file is opened, and created if missing, even when debug mode is off;
                ' only the write is skipped.
                FileOpen(99, mLogFileDebug, OpenMode.Append)
                ' Debug File wird nur gefüllt wenn Debug = true
        End Select
        If logtype = Logtype.Debug And mdebugmode = True Then
            ' VB WriteLine writes the string in double quotes, so each line is enclosed in quotes.
            WriteLine(99, Now.ToString & vbTab & Inhalt)
            ' Die Okay/Nok Files werden in jedem Falle ausgegeben
        ElseIf logtype = Logtype.OK Or logtype = Logtype.NOK Then
            WriteLine(99, Now.ToString & vbTab & Inhalt)
        End If
        FileClose(99)

    End Sub
    Public Enum Logtype
        OK = 1
        NOK = 2
        Debug = 3
    End Enum

End Class
