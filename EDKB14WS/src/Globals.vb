Imports System.Data
Imports System.Reflection
Imports System.IO

Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports EDKB14WS.edokadb

''' <summary>
''' Every member here is shared by all classes of the service, including the connection providers
''' and the event log.
''' </summary>
Module Globals
#Region "Public Objects"
    'Objekt für Parameterzugriff
    Public Param As Parameters
    Public Applikationsdaten As DataTable
    Public AppldataRow As Integer
	Public sConnectionString As String
	Public profilnr As Integer
	Public TGNummer As String
	Public LogEntry As Log
	Public Startzeit As Date
	Public Endzeit As Date
	Public PrintLogType As EventLogEntryType

	Public DivFnkt As New clsDivFnkt

	Public conn As New clsConnectionProvider
	Public connJournale As New clsConnectionProvider


	Public CurrentMitarbeiterdata As New DataTable
	Public LogData As New DataTable

	'Eventlog
	Dim EVLog As New EventLog("Log_EDKB14")


#End Region

#Region "Proceduren"

	Public Function In_Runtime() As Boolean

		' Prüft die Startzeit des Services
		' Ist die Endzeit kleiner als die Startzeit, dann ist die Endzeit am Folgetag
		' In diesem Fall prüfe ich ob die Zeit aktuell nach der Startzeit und vor der Endzeit
		If Endzeit.ToString("t") < Startzeit.ToString("t") Then
			If Now.ToString("t") > Startzeit.ToString("t") Or Now.ToString("t") < Endzeit.ToString("t") Then
				Return True
			End If
		Else
			If Now.ToString("t") > Startzeit.ToString("t") And Now.ToString("t") < Endzeit.ToString("t") Then
				Return True
			End If
		End If
		Return False

	End Function


	Public Function ApplicationPath() As String

        ' The result ends with a backslash so callers append a bare file name, e.g. "C:\Svc\" &
        ' "edkb08struktur.xml".
        Return IO.Path.GetDirectoryName(System.Reflection.Assembly.GetEntryAssembly.Location) & "\"

    End Function

	'Schreiben EventLog
	'Eigenen Eventlog schreiben
	'Eventscanner Agent sucht nach Error events, agegnommene werden als incidents abgelegt
	Public Sub PrintLog(ByVal message As String, Optional ByVal eventmessage As EventLogEntryType = EventLogEntryType.Information)

		' Creating an event source needs administrative rights, so the service account needs them
		' while the source "EDKB14" does not yet exist.
		If Not EventLog.SourceExists("EDKB14") Then
			EventLog.CreateEventSource("EDKB14", "EDKB14 Log")
		End If

		EVLog.Source = "EDKB14 Log"
		EventLog.WriteEntry(EVLog.Source, message, eventmessage)

	End Sub
#End Region

End Module
