' Stand-in for System.Data.OracleClient and the Avaloq Oracle server, which can't be had here.
' The connection string names a plain address book (Data Source=path, relative to the program's
' folder): one line per container,
' tab-separated, the container id first and then its address lines. A connection keeps its
' session: open_session opens it, GET_MAIL_ADDR selects the container, get_addr returns that
' container's address lines separated by LF (empty for an unknown container).
Option Explicit On

Imports System.Collections.Generic
Imports System.Data
Imports System.Data.Common

Namespace System.Data.OracleClient

    Public Enum OracleType
        Int32 = 1
        VarChar = 2
    End Enum

    Public Class OracleParameter
        Public Property ParameterName As String
        Public Property OracleType As OracleType
        Public Property Size As Integer
        Public Property Value As Object
        Public Property Direction As ParameterDirection = ParameterDirection.Input

        Public Sub New(ByVal name As String, ByVal oracleType As OracleType)
            ParameterName = name
            Me.OracleType = oracleType
        End Sub

        Public Sub New(ByVal name As String, ByVal oracleType As OracleType, ByVal size As Integer)
            Me.New(name, oracleType)
            Me.Size = size
        End Sub
    End Class

    Public Class OracleParameterCollection
        Inherits List(Of OracleParameter)

        Public Overloads Function Add(ByVal value As OracleParameter) As OracleParameter
            MyBase.Add(value)
            Return value
        End Function

        Default Public Overloads ReadOnly Property Item(ByVal name As String) As OracleParameter
            Get
                Return Find(Function(p) String.Equals(p.ParameterName, name, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property
    End Class

    Public Class OracleConnection
        Implements IDisposable

        Public Property ConnectionString As String = ""
        Private m_state As ConnectionState = ConnectionState.Closed
        Friend SessionOffen As Boolean
        Friend Container As String
        Friend Adressbuch As Dictionary(Of String, String())

        Public ReadOnly Property State As ConnectionState
            Get
                Return m_state
            End Get
        End Property

        Public Sub Open()
            Dim b As New DbConnectionStringBuilder With {.ConnectionString = ConnectionString}
            Dim datei As Object = Nothing
            If Not b.TryGetValue("Data Source", datei) Then Throw New InvalidOperationException("Data Source fehlt im Verbindungsstring.")
            Adressbuch = New Dictionary(Of String, String())
            ' Ein relativer Pfad gilt ab dem Ordner des Programms
            For Each zeile As String In IO.File.ReadAllLines(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, CStr(datei)))
                Dim felder() As String = zeile.Split(ControlChars.Tab)
                If felder(0).Trim() <> "" Then Adressbuch(felder(0).Trim()) = felder.Skip(1).ToArray()
            Next
            m_state = ConnectionState.Open
        End Sub

        Public Function CreateCommand() As OracleCommand
            Return New OracleCommand With {.Connection = Me}
        End Function

        Public Sub Close()
            m_state = ConnectionState.Closed
            SessionOffen = False
            Container = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    Public Class OracleDataReader
    End Class

    Public Class OracleCommand
        Public Property Connection As OracleConnection
        Public Property CommandText As String = ""
        Public Property CommandType As CommandType = CommandType.Text
        Private m_parameters As New OracleParameterCollection

        Public ReadOnly Property Parameters As OracleParameterCollection
            Get
                Return m_parameters
            End Get
        End Property

        Public Function ExecuteReader() As OracleDataReader
            Ausfuehren()
            Return New OracleDataReader
        End Function

        Public Function ExecuteNonQuery() As Integer
            Ausfuehren()
            Return -1
        End Function

        ''' <summary>
        ''' Die drei Avaloq-Prozeduren, die EDKB14 ruft.
        ''' </summary>
        Private Sub Ausfuehren()
            If Connection Is Nothing OrElse Connection.State <> ConnectionState.Open Then Throw New InvalidOperationException("Die Verbindung ist nicht offen.")
            Select Case CommandText.ToLowerInvariant()
                Case "k.session#.open_session"
                    Connection.SessionOffen = True
                Case "k.s#quavarel$tax_de_mail_addr.get_mail_addr"
                    If Not Connection.SessionOffen Then Throw New InvalidOperationException("ORA-20000: keine Avaloq-Session")
                    Connection.Container = CStr(Parameters("i_cont_id").Value)
                Case "k.quavarel$get_addr"
                    If Not Connection.SessionOffen Then Throw New InvalidOperationException("ORA-20000: keine Avaloq-Session")
                    Dim zeilen() As String = Nothing
                    If Connection.Container Is Nothing OrElse Not Connection.Adressbuch.TryGetValue(Connection.Container, zeilen) Then zeilen = New String() {}
                    Parameters("o_addr").Value = String.Join(vbLf, zeilen)
                Case Else
                    Throw New InvalidOperationException("ORA-06550: unbekannte Prozedur " & CommandText)
            End Select
        End Sub
    End Class

End Namespace
