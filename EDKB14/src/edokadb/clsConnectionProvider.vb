Option Explicit On

Imports System
Imports System.Data
Imports System.Data.SqlClient

Namespace edokadb

''' <summary>
''' Eine gemeinsame Verbindung fuer mehrere edokadb-Klassen (Globals.conn, Globals.connJournale).
''' Der Verbindungsstring kommt aus Parameters.xml.
''' </summary>
Public Class clsConnectionProvider

#Region "Members"
	Private m_scoDBConnection As New SqlConnection
	Private m_sConnectionString As String = ""
	Private m_bIsTransactionPending As Boolean
	Private m_stCurrentTransaction As SqlTransaction
#End Region	' Members

#Region "Operations"
	''' <summary>
	''' Oeffnet die Verbindung, falls sie nicht schon offen ist.
	''' </summary>
	Public Function OpenConnection() As Boolean
		If m_scoDBConnection.State <> ConnectionState.Open Then
			m_scoDBConnection.ConnectionString = m_sConnectionString
			m_scoDBConnection.Open()
		End If
		Return True
	End Function

	''' <summary>
	''' Schliesst die Verbindung; eine offene Transaktion wird mit True committed, sonst
	''' zurueckgesetzt.
	''' </summary>
	Public Function CloseConnection(ByVal bCommitPendingTransaction As Boolean) As Boolean
		If m_bIsTransactionPending Then
			If bCommitPendingTransaction Then
				m_stCurrentTransaction.Commit()
			Else
				m_stCurrentTransaction.Rollback()
			End If
			m_bIsTransactionPending = False
			m_stCurrentTransaction = Nothing
		End If
		m_scoDBConnection.Close()
		Return True
	End Function
#End Region	' Operations

#Region "Properties"
	Public ReadOnly Property scoDBConnection() As SqlConnection
		Get
			Return m_scoDBConnection
		End Get
	End Property

	Public Property sConnectionString() As String
		Get
			Return m_sConnectionString
		End Get
		Set(ByVal Value As String)
			m_sConnectionString = Value
			If m_scoDBConnection.State = ConnectionState.Closed Then
				m_scoDBConnection.ConnectionString = Value
			End If
		End Set
	End Property

	Public ReadOnly Property bIsTransactionPending() As Boolean
		Get
			Return m_bIsTransactionPending
		End Get
	End Property

	Public ReadOnly Property stCurrentTransaction() As SqlTransaction
		Get
			Return m_stCurrentTransaction
		End Get
	End Property
#End Region	' Properties

End Class

End Namespace
