Option Explicit On

Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes

Namespace edokadb

''' <summary>
''' Basis aller edokadb-Klassen. Ohne Connection-Provider arbeitet eine Instanz auf einer eigenen
''' Verbindung (m_bMainConnectionIsCreatedLocal); mit Provider nutzt sie dessen Verbindung und
''' dessen offene Transaktion.
''' </summary>
Public Class clsDBInteractionBase
	Implements IDisposable

#Region "Members"
	Protected m_scoMainConnection As SqlConnection
	Protected m_bMainConnectionIsCreatedLocal As Boolean
	Protected m_cpMainConnectionProvider As clsConnectionProvider
	Protected m_iErrorCode As SqlInt32
#End Region	' Members

#Region "C'tor"
	Public Sub New()
		' Bis ein Provider zugewiesen wird, gehoert die Verbindung der Instanz selbst.
		m_scoMainConnection = New SqlConnection
		m_bMainConnectionIsCreatedLocal = True
		m_iErrorCode = New SqlInt32(0)
	End Sub
#End Region

#Region "Operations"
	Public Overridable Function Insert() As Boolean
		Return False
	End Function

	Public Overridable Function Update() As Boolean
		Return False
	End Function

	Public Overridable Function Delete() As Boolean
		Return False
	End Function

	Public Overridable Function SelectOne() As DataTable
		Return Nothing
	End Function

	Public Overridable Function SelectAll() As DataTable
		Return Nothing
	End Function

	''' <summary>
	''' Schliesst nur eine lokal erzeugte Verbindung; die des Providers bleibt dem Provider.
	''' </summary>
	Public Sub Dispose() Implements IDisposable.Dispose
		If m_bMainConnectionIsCreatedLocal AndAlso Not m_scoMainConnection Is Nothing Then
			m_scoMainConnection.Close()
		End If
	End Sub
#End Region	' Operations

#Region "Properties"
	Public Property cpMainConnectionProvider() As clsConnectionProvider
		Get
			Return m_cpMainConnectionProvider
		End Get
		Set(ByVal Value As clsConnectionProvider)
			If Value Is Nothing Then
				Throw New ArgumentNullException("cpMainConnectionProvider", "Nothing passed as value to this property which is not allowed.")
			End If
			If m_bMainConnectionIsCreatedLocal Then
				m_scoMainConnection.Dispose()
			End If
			m_cpMainConnectionProvider = Value
			m_scoMainConnection = Value.scoDBConnection
			m_bMainConnectionIsCreatedLocal = False
		End Set
	End Property
#End Region	' Properties

End Class

End Namespace
