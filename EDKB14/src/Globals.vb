' Holds process-wide state shared across the classes: two connection providers, the loaded
' Parameters, the log and the Startzeit/Endzeit window. It also has helpers for the window check,
' the executable's folder and event-log output. The shown code sets the providers' connection
' strings only in the Parameters constructor.
Option Explicit On 
Imports Microsoft.Office.Interop
Imports EDKB14.edokadb
Module Globals

    Public DivFnkt As New clsDivFnkt
    Public conn As New edokadb.clsConnectionProvider
    Public connJournale As New edokadb.clsConnectionProvider
    Public Applikationsdaten As DataTable
    Public CurrentMitarbeiterdata As New DataTable
    Public AppldataRow As Int32
    Public LogData As New DataTable
    Public sConnectionString As String
    Public profilnr As Int32
    Public TGNummer As String
    Public LogEntry As Log
    Public Startzeit As Date
    Public Endzeit As Date
    ''' <summary>
    ''' Only its Source property is used; the entry itself is written through the shared
    ''' EventLog.WriteEntry call.
    ''' </summary>
    Private EVLog As New System.Diagnostics.EventLog("Log_EDKB14")
    Public Param As Parameters
    Public PrintLogType As Diagnostics.EventLogEntryType

    Public Function In_Runtime() As Boolean
        ' Times are compared as short-time strings rather than Date values, and with strict
        ' inequalities, so the result is False at exactly Startzeit. When Endzeit equals
        ' Startzeit, the Else branch can never match and every call returns False.
        If Endzeit.ToString("t") < Startzeit.ToString("t") Then
            'Endzeit < Startzeit
            'Beispiel: Start 20:00, Ende 06:00 -> Function läuft von 20:00 - 06:00
            If Now.ToString("t") > Startzeit.ToString("t") Or Now.ToString("t") < Endzeit.ToString("t") Then
                Return True
            End If
        Else
            'Endzeit > Startzeit
            'Beispiel: Start 06:00, Ende 20:00 -> Function läuft nur von  06:00 - 20:00
            If Now.ToString("t") > Startzeit.ToString("t") And Now.ToString("t") < Endzeit.ToString("t") Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' The trailing backslash lets callers append a file name directly.
    ''' </summary>
    Public Function ApplicationPath() As String
        Return System.IO.Path.GetDirectoryName(Reflection.Assembly.GetEntryAssembly.Location) & "\"
    End Function
    Public Sub PrintLog(ByVal message As String, Optional ByVal eventmessage As System.Diagnostics.EventLogEntryType = Diagnostics.EventLogEntryType.Information)
        If Diagnostics.EventLog.SourceExists("EDKB14") = False Then
            Diagnostics.EventLog.CreateEventSource("EDKB14", "EDKB14 Log")
        End If
        EVLog.Source = "EDKB14 Log"
        Diagnostics.EventLog.WriteEntry(EVLog.Source, message, eventmessage)
    End Sub

End Module
