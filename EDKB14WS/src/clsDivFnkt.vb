' Writes messages to the journal through one reused journal-entry object and echoes each message
' to the console before inserting it.
Imports System.Data.Sqltypes
Imports System.Data.SqlClient


Public Class clsDivFnkt
    Private clsjournaleintrag As New EDKB14WS.edokadb.clsJournaleintrag()
    Enum Enum_InfoTyp
        Keine = 0
        Information = 1
        Warnung = 2
        Fehler = 3
    End Enum
    Sub InsertJournale(ByVal Message As String, ByVal sTyp As Enum_InfoTyp)
        Try
            Select Case sTyp
                Case Is = Enum_InfoTyp.Information
                Case Is = Enum_InfoTyp.Warnung
                Case Is = Enum_InfoTyp.Fehler
            End Select
            ' Every entry gets journal number -3 and the current time. The same object's fields
            ' are overwritten on each call.
            clsjournaleintrag.iJournalnr = New SqlInt32(-3)
            clsjournaleintrag.daDatumzeit = New SqlDateTime(Now)
            clsjournaleintrag.sEintrag = New SqlString(Message)
            clsjournaleintrag.cpMainConnectionProvider = connJournale
            Console.WriteLine(Message)
            connJournale.OpenConnection()
            clsjournaleintrag.Insert()
        Catch ex As Exception
            ' Failures are not rethrown; their message is passed to LogEntry.Writelog as a Debug
            ' entry.
            LogEntry.Writelog(Log.Logtype.Debug, ex.Message)
        Finally
            ' Runs whether or not the insert succeeded, so the journal connection opened above is
            ' closed on both paths.
            Call connJournale.CloseConnection(True)
        End Try

    End Sub


End Class
