' Echoes a message to the console and stores it as a journal entry through the shared journal
' connection.
Imports System
Imports System.Data.SqlTypes
Imports EDKB14.edokadb
Public Class clsDivFnkt
    ''' <summary>
    ''' The same instance is reused for every call, and each call overwrites its fields.
    ''' </summary>
    Private journaleintrag As New edokadb.clsJournaleintrag
    Public Sub InsertJournale(ByVal Message As String, ByVal sTyp As Enum_InfoTyp)

        If sTyp <> Enum_InfoTyp.Keine Then
            'nichts
        End If

        journaleintrag.iJournalnr = New SqlTypes.SqlInt32(-3)
        journaleintrag.daDatumzeit = New SqlTypes.SqlDateTime(Now)
        journaleintrag.sEintrag = New SqlTypes.SqlString(Message)
        journaleintrag.cpMainConnectionProvider = Globals.connJournale
        Console.WriteLine(Message)
        ' Opening happens outside the Try, so the Finally close runs only for an opened
        ' connection, even when Insert throws.
        Globals.connJournale.OpenConnection()
        Try
            journaleintrag.Insert()
        Finally
            Globals.connJournale.CloseConnection(True)
        End Try

    End Sub

    Public Enum Enum_InfoTyp
        Keine
        Information
        Warnung
        Fehler
    End Enum
End Class
