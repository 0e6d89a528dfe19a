Option Explicit On
Option Strict On

Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes

Namespace edokadb

''' <summary>
''' Data-access class for one office-template record. The private members hold one row, and the
''' operations move it to and from the stored procedures named dbo.pr_office_vorlage_*. Whether a
''' connection is opened, closed or joined to a transaction depends on the members inherited from
''' clsDBInteractionBase.
''' </summary>
Public Class clsOffice_vorlage
	Inherits clsDBInteractionBase

#Region "Members"
	''' <summary>
	''' Datenkapselnde Membervariable für Eigenschaft "bDokument_geschuetzt".
	''' Type: bit (1)
	''' </summary>
	Private m_bDokument_geschuetzt As SqlBoolean
	''' <summary>
	''' Datenkapselnde Membervariable für Eigenschaft "bIdv_nativ".
	''' Type: bit (1)
	''' </summary>
	Private m_bIdv_nativ As SqlBoolean
	''' <summary>
	''' Datenkapselnde Membervariable für Eigenschaft "bAbsender_ersteller".
	''' Type: bit (1)
	''' </summary>
	Private m_bAbsender_ersteller As SqlBoolean
	''' <summary>
	''' Datenkapselnde Membervariable für Eigenschaft "bAktiv".
	''' Type: bit (1)
	''' </summary>
	Private m_bAktiv As SqlBoolean
	''' <summary>
	''' Datenkapselnde Membervariable für Eigenschaft "bBchorizontal".
	''' Type: bit (1)
	''' </summary>
	Private m_bBchorizontal As SqlBoolean
	''' <summary>
	''' Datenkapselnde Membervariable für Eigenschaft "bKopfzeile_generieren".
	''' Type: bit (1)
	''' </summary>
	Private m_bKopfzeile_generieren As SqlBoolean
	''' <summary>
	''' Datenkapselnde Membervariable für Eigenschaft "bIdv_vorlage".
	''' Type: bit (1)
	''' </summary>
	Private m_bIdv_vorlage As SqlBoolean
	''' <summary>
	''' Datenkapselnde Membervariable für Eigenschaft "daMutiert_am".
	''' Type: datetime (8)
	''' </summary>
	Private m_daMutiert_am As SqlDateTime
	''' <summary>
	''' Datenkapselnde Membervariable für Eigenschaft "daErstellt_am".
	''' Type: datetime (8)
	''' </summary>
	Private m_daErstellt_am As SqlDateTime
	''' <summary>
	''' Datenkapselnde Membervariable für Eigenschaft "iMandantnr".
	''' Type: int (4)
	''' </summary>
	Private m_iMandantnr As SqlInt32
	''' <summary>
	''' Datenkapselnde Membervariable für Eigenschaft "iBch".
	''' Type: int (4)
	''' </summary>
	Private m_iBch As SqlInt32
	''' <summary>
	''' Datenkapselnde Membervariable für Eigenschaft "iBcw".
	''' Type: int (4)
	''' </summary>
	Private m_iBcw As SqlInt32
	''' <summary>
	''' Datenkapselnde Membervariable für Eigenschaft "iOffice_vorlagenr".
	''' Type: int (4)
	''' </summary>
	Private m_iOffice_vorlagenr As SqlInt32
	''' <summary>
	''' Datenkapselnde Membervariable für Eigenschaft "iMutierer".
	''' Type: int (4)
	''' </summary>
	Private m_iMutierer As SqlInt32
	''' <summary>
	''' Datenkapselnde Membervariable für Eigenschaft "iAnwendungnr".
	''' Type: int (4)
	''' </summary>
	Private m_iAnwendungnr As SqlInt32
	''' <summary>
	''' Datenkapselnde Membervariable für Eigenschaft "iOwner".
	''' Type: int (4)
	''' </summary>
	Private m_iOwner As SqlInt32
	''' <summary>
	''' Datenkapselnde Membervariable für Eigenschaft "iKlassifizierung".
	''' Type: int (4)
	''' </summary>
	Private m_iKlassifizierung As SqlInt32
	''' <summary>
	''' Datenkapselnde Membervariable für Eigenschaft "iVorlageid".
	''' Type: int (4)
	''' </summary>
	Private m_iVorlageid As SqlInt32
	''' <summary>
	''' Datenkapselnde Membervariable für Eigenschaft "iBcpl".
	''' Type: int (4)
	''' </summary>
	Private m_iBcpl As SqlInt32
	''' <summary>
	''' Datenkapselnde Membervariable für Eigenschaft "iBcpt".
	''' Type: int (4)
	''' </summary>
	Private m_iBcpt As SqlInt32
	''' <summary>
	''' Datenkapselnde Membervariable für Eigenschaft "sPrefix_dokumentname".
	''' Type: varchar (255)
	''' </summary>
	Private m_sPrefix_dokumentname As SqlString
	''' <summary>
	''' Datenkapselnde Membervariable für Eigenschaft "sIdv_id".
	''' Type: varchar (50)
	''' </summary>
	Private m_sIdv_id As SqlString
	''' <summary>
	''' Datenkapselnde Membervariable für Eigenschaft "sOffice_vorlage".
	''' Type: varchar (255)
	''' </summary>
	Private m_sOffice_vorlage As SqlString
	''' <summary>
	''' Datenkapselnde Membervariable für Eigenschaft "sBezeichnung".
	''' Type: varchar (255)
	''' </summary>
	Private m_sBezeichnung As SqlString
	''' <summary>
	''' Datenkapselnde Membervariable für Eigenschaft "sBeschreibung".
	''' Type: varchar (255)
	''' </summary>
	Private m_sBeschreibung As SqlString
	''' <summary>
	''' Datenkapselnde Membervariable für Eigenschaft "sVorlagename".
	''' Type: varchar (255)
	''' </summary>
	Private m_sVorlagename As SqlString
#End Region	' Members

#Region "Operations"
	''' <summary>
	''' Sends every member as a parameter to pr_office_vorlage_Insert, including iOffice_vorlagenr.
	''' Parameter names must match the procedure's, because SqlClient binds stored-procedure
	''' parameters by name, not by position.
	''' </summary>
	Public Overrides Function Insert() As Boolean
		Dim cmdToExecute As SqlCommand = New SqlCommand

		cmdToExecute.CommandText = "dbo.[pr_office_vorlage_Insert]"
		cmdToExecute.CommandType = CommandType.StoredProcedure

		' Verbindung zur Datenbank
		cmdToExecute.Connection = m_scoMainConnection

		' Every SqlParameter below uses the order name, type, size, direction, isNullable,
		' precision, scale, source column, row version, value. The isNullable flag does not stop a
		' NULL from being sent. A member that was never assigned is a default
		' SqlInt32/SqlString/SqlBoolean/SqlDateTime, which is Null, so it goes to the procedure as
		' NULL. The setters only reject NULL when they are called.
		Try
			' Parameter, die uns die Stored Procedure zurückliefert

			' Parameter-Objekte erzeugen

			' Basis-Parameter
			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@ioffice_vorlagenr", _
				SqlDbType.Int, _
				4, _
				ParameterDirection.Input, _
				False, _
				10, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_iOffice_vorlagenr))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@sbezeichnung", _
				SqlDbType.VarChar, _
				255, _
				ParameterDirection.Input, _
				True, _
				0, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_sBezeichnung))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@sbeschreibung", _
				SqlDbType.VarChar, _
				255, _
				ParameterDirection.Input, _
				True, _
				0, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_sBeschreibung))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@ivorlageid", _
				SqlDbType.Int, _
				4, _
				ParameterDirection.Input, _
				True, _
				10, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_iVorlageid))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@svorlagename", _
				SqlDbType.VarChar, _
				255, _
				ParameterDirection.Input, _
				True, _
				0, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_sVorlagename))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@sprefix_dokumentname", _
				SqlDbType.VarChar, _
				255, _
				ParameterDirection.Input, _
				True, _
				0, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_sPrefix_dokumentname))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@bidv_vorlage", _
				SqlDbType.Bit, _
				1, _
				ParameterDirection.Input, _
				False, _
				1, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_bIdv_vorlage))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@sidv_id", _
				SqlDbType.VarChar, _
				50, _
				ParameterDirection.Input, _
				True, _
				0, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_sIdv_id))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@soffice_vorlage", _
				SqlDbType.VarChar, _
				255, _
				ParameterDirection.Input, _
				True, _
				0, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_sOffice_vorlage))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@babsender_ersteller", _
				SqlDbType.Bit, _
				1, _
				ParameterDirection.Input, _
				True, _
				1, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_bAbsender_ersteller))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@bidv_nativ", _
				SqlDbType.Bit, _
				1, _
				ParameterDirection.Input, _
				False, _
				1, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_bIdv_nativ))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@bdokument_geschuetzt", _
				SqlDbType.Bit, _
				1, _
				ParameterDirection.Input, _
				True, _
				1, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_bDokument_geschuetzt))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@bkopfzeile_generieren", _
				SqlDbType.Bit, _
				1, _
				ParameterDirection.Input, _
				False, _
				1, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_bKopfzeile_generieren))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@iklassifizierung", _
				SqlDbType.Int, _
				4, _
				ParameterDirection.Input, _
				True, _
				10, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_iKlassifizierung))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@ibcpt", _
				SqlDbType.Int, _
				4, _
				ParameterDirection.Input, _
				False, _
				10, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_iBcpt))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@ibcpl", _
				SqlDbType.Int, _
				4, _
				ParameterDirection.Input, _
				True, _
				10, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_iBcpl))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@ibcw", _
				SqlDbType.Int, _
				4, _
				ParameterDirection.Input, _
				False, _
				10, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_iBcw))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@ibch", _
				SqlDbType.Int, _
				4, _
				ParameterDirection.Input, _
				False, _
				10, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_iBch))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@bbchorizontal", _
				SqlDbType.Bit, _
				1, _
				ParameterDirection.Input, _
				True, _
				1, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_bBchorizontal))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@imandantnr", _
				SqlDbType.Int, _
				4, _
				ParameterDirection.Input, _
				True, _
				10, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_iMandantnr))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@baktiv", _
				SqlDbType.Bit, _
				1, _
				ParameterDirection.Input, _
				True, _
				1, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_bAktiv))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@daerstellt_am", _
				SqlDbType.DateTime, _
				8, _
				ParameterDirection.Input, _
				True, _
				23, _
				3, _
				"", _
				DataRowVersion.Proposed, _
				m_daErstellt_am))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@damutiert_am", _
				SqlDbType.DateTime, _
				8, _
				ParameterDirection.Input, _
				True, _
				23, _
				3, _
				"", _
				DataRowVersion.Proposed, _
				m_daMutiert_am))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@imutierer", _
				SqlDbType.Int, _
				4, _
				ParameterDirection.Input, _
				True, _
				10, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_iMutierer))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@ianwendungnr", _
				SqlDbType.Int, _
				4, _
				ParameterDirection.Input, _
				True, _
				10, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_iAnwendungnr))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@iowner", _
				SqlDbType.Int, _
				4, _
				ParameterDirection.Input, _
				True, _
				10, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_iOwner))

			' For an output parameter the passed value of m_iErrorCode is not sent. It only fixes
			' the parameter's value type as SqlInt32, which the read-back after execution relies
			' on.
			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@iErrorCode", _
				SqlDbType.Int, _
				4, _
				ParameterDirection.Output, _
				True, _
				10, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_iErrorCode))


			' Jetzt die Stored Procedure ausführen...
			If m_bMainConnectionIsCreatedLocal Then
				' A locally created connection is opened and closed by this method alone. A
				' connection from the provider is expected to be open already and is left open for
				' the provider's transaction.
				m_scoMainConnection.Open()
			Else
				' Eine vorhandene Transaktion dieser Connection zuweisen
				If m_cpMainConnectionProvider.bIsTransactionPending Then
					' A command on a connection with an open transaction must be given that
					' transaction, or SqlClient refuses to run it. The shared connection is
					' already open here, so it is not opened again.
					cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
				End If
			End If
			cmdToExecute.ExecuteNonQuery()

			' The cast to SqlInt32 works only because the output parameter was created with an
			' SqlInt32 value, so SqlClient hands the result back as an SqlInt32. If the procedure
			' leaves @iErrorCode NULL, the check below fails on it, and the Catch wraps that.
			m_iErrorCode = CType(cmdToExecute.Parameters("@iErrorCode").Value, SqlInt32)
			' Any code other than 0 becomes an exception inside the Try. The Catch wraps it again,
			' so callers find the procedure's message in InnerException. This method returns True
			' or throws, and never returns False.
			If Not m_iErrorCode.Equals(New SqlInt32(0)) Then
				Throw New Exception("Stored Procedure 'pr_office_vorlage_Insert' reported the ErrorCode: " & m_iErrorCode.ToString)
			Else
				Return True
			End If

		Catch ex As Exception
			' The message names the class and the method. The real cause, a SqlException or the
			' error-code exception, is always in InnerException.
			Throw New Exception("clsOffice_vorlage::Insert::Error occured.", ex)
		Finally
			' Only a connection opened by this method is closed here. This also runs after an
			' error and after the error-code exception, so a local connection never stays open. A
			' provider connection stays open for the rest of its transaction.
			If m_bMainConnectionIsCreatedLocal Then
				m_scoMainConnection.Close()
			End If
			cmdToExecute.Dispose()
		End Try

	End Function


	''' <summary>
	''' Same parameter set as Insert, sent to pr_office_vorlage_Update. iOffice_vorlagenr should
	''' hold the key of an existing row. Any member left unset goes out as NULL, not as "unchanged".
	''' </summary>
	Public Overrides Function Update() As Boolean
		Dim cmdToExecute As SqlCommand = New SqlCommand

		' The name is bracketed, so it is used as written. Renaming the procedure means changing
		' this string and the error text below together.
		cmdToExecute.CommandText = "dbo.[pr_office_vorlage_Update]"
		cmdToExecute.CommandType = CommandType.StoredProcedure

		' Verbindung zur Datenbank
		cmdToExecute.Connection = m_scoMainConnection

		Try
			' Parameter, die uns die Stored Procedure zurückliefert

			' Parameter-Objekte erzeugen

			' Basis-Parameter
			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@ioffice_vorlagenr", _
				SqlDbType.Int, _
				4, _
				ParameterDirection.Input, _
				False, _
				10, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_iOffice_vorlagenr))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@sbezeichnung", _
				SqlDbType.VarChar, _
				255, _
				ParameterDirection.Input, _
				True, _
				0, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_sBezeichnung))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@sbeschreibung", _
				SqlDbType.VarChar, _
				255, _
				ParameterDirection.Input, _
				True, _
				0, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_sBeschreibung))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@ivorlageid", _
				SqlDbType.Int, _
				4, _
				ParameterDirection.Input, _
				True, _
				10, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_iVorlageid))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@svorlagename", _
				SqlDbType.VarChar, _
				255, _
				ParameterDirection.Input, _
				True, _
				0, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_sVorlagename))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@sprefix_dokumentname", _
				SqlDbType.VarChar, _
				255, _
				ParameterDirection.Input, _
				True, _
				0, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_sPrefix_dokumentname))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@bidv_vorlage", _
				SqlDbType.Bit, _
				1, _
				ParameterDirection.Input, _
				False, _
				1, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_bIdv_vorlage))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@sidv_id", _
				SqlDbType.VarChar, _
				50, _
				ParameterDirection.Input, _
				True, _
				0, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_sIdv_id))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@soffice_vorlage", _
				SqlDbType.VarChar, _
				255, _
				ParameterDirection.Input, _
				True, _
				0, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_sOffice_vorlage))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@babsender_ersteller", _
				SqlDbType.Bit, _
				1, _
				ParameterDirection.Input, _
				True, _
				1, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_bAbsender_ersteller))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@bidv_nativ", _
				SqlDbType.Bit, _
				1, _
				ParameterDirection.Input, _
				False, _
				1, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_bIdv_nativ))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@bdokument_geschuetzt", _
				SqlDbType.Bit, _
				1, _
				ParameterDirection.Input, _
				True, _
				1, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_bDokument_geschuetzt))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@bkopfzeile_generieren", _
				SqlDbType.Bit, _
				1, _
				ParameterDirection.Input, _
				False, _
				1, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_bKopfzeile_generieren))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@iklassifizierung", _
				SqlDbType.Int, _
				4, _
				ParameterDirection.Input, _
				True, _
				10, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_iKlassifizierung))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@ibcpt", _
				SqlDbType.Int, _
				4, _
				ParameterDirection.Input, _
				False, _
				10, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_iBcpt))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@ibcpl", _
				SqlDbType.Int, _
				4, _
				ParameterDirection.Input, _
				True, _
				10, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_iBcpl))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@ibcw", _
				SqlDbType.Int, _
				4, _
				ParameterDirection.Input, _
				False, _
				10, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_iBcw))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@ibch", _
				SqlDbType.Int, _
				4, _
				ParameterDirection.Input, _
				False, _
				10, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_iBch))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@bbchorizontal", _
				SqlDbType.Bit, _
				1, _
				ParameterDirection.Input, _
				True, _
				1, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_bBchorizontal))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@imandantnr", _
				SqlDbType.Int, _
				4, _
				ParameterDirection.Input, _
				True, _
				10, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_iMandantnr))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@baktiv", _
				SqlDbType.Bit, _
				1, _
				ParameterDirection.Input, _
				True, _
				1, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_bAktiv))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@daerstellt_am", _
				SqlDbType.DateTime, _
				8, _
				ParameterDirection.Input, _
				True, _
				23, _
				3, _
				"", _
				DataRowVersion.Proposed, _
				m_daErstellt_am))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@damutiert_am", _
				SqlDbType.DateTime, _
				8, _
				ParameterDirection.Input, _
				True, _
				23, _
				3, _
				"", _
				DataRowVersion.Proposed, _
				m_daMutiert_am))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@imutierer", _
				SqlDbType.Int, _
				4, _
				ParameterDirection.Input, _
				True, _
				10, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_iMutierer))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@ianwendungnr", _
				SqlDbType.Int, _
				4, _
				ParameterDirection.Input, _
				True, _
				10, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_iAnwendungnr))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@iowner", _
				SqlDbType.Int, _
				4, _
				ParameterDirection.Input, _
				True, _
				10, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_iOwner))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@iErrorCode", _
				SqlDbType.Int, _
				4, _
				ParameterDirection.Output, _
				True, _
				10, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_iErrorCode))


			' Jetzt die Stored Procedure ausführen...
			If m_bMainConnectionIsCreatedLocal Then
				m_scoMainConnection.Open()
			Else
				' Eine vorhandene Transaktion dieser Connection zuweisen
				If m_cpMainConnectionProvider.bIsTransactionPending Then
					cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
				End If
			End If
			cmdToExecute.ExecuteNonQuery()

			m_iErrorCode = CType(cmdToExecute.Parameters("@iErrorCode").Value, SqlInt32)
			If Not m_iErrorCode.Equals(New SqlInt32(0)) Then
				Throw New Exception("Stored Procedure 'pr_office_vorlage_Update' reported the ErrorCode: " & m_iErrorCode.ToString)
			Else
				Return True
			End If

		Catch ex As Exception
			Throw New Exception("clsOffice_vorlage::Update::Error occured.", ex)
		Finally
			If m_bMainConnectionIsCreatedLocal Then
				m_scoMainConnection.Close()
			End If
			cmdToExecute.Dispose()
		End Try

	End Function


	''' <summary>
	''' Sends only iOffice_vorlagenr, so the key must be set before calling. The other members are
	''' not changed by the delete.
	''' </summary>
	Public Overrides Function Delete() As Boolean
		Dim cmdToExecute As SqlCommand = New SqlCommand

		cmdToExecute.CommandText = "dbo.[pr_office_vorlage_Delete]"
		cmdToExecute.CommandType = CommandType.StoredProcedure

		' Verbindung zur Datenbank
		cmdToExecute.Connection = m_scoMainConnection

		Try
			' Parameter, die uns die Stored Procedure zurückliefert

			' Parameter-Objekte erzeugen

			' Basis-Parameter
			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@ioffice_vorlagenr", _
				SqlDbType.Int, _
				4, _
				ParameterDirection.Input, _
				False, _
				10, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_iOffice_vorlagenr))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@iErrorCode", _
				SqlDbType.Int, _
				4, _
				ParameterDirection.Output, _
				True, _
				10, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_iErrorCode))


			' Jetzt die Stored Procedure ausführen...
			If m_bMainConnectionIsCreatedLocal Then
				m_scoMainConnection.Open()
			Else
				' Eine vorhandene Transaktion dieser Connection zuweisen
				If m_cpMainConnectionProvider.bIsTransactionPending Then
					cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
				End If
			End If
			cmdToExecute.ExecuteNonQuery()

			m_iErrorCode = CType(cmdToExecute.Parameters("@iErrorCode").Value, SqlInt32)
			If Not m_iErrorCode.Equals(New SqlInt32(0)) Then
				Throw New Exception("Stored Procedure 'pr_office_vorlage_Delete' reported the ErrorCode: " & m_iErrorCode.ToString)
			Else
				Return True
			End If

		Catch ex As Exception
			Throw New Exception("clsOffice_vorlage::Delete::Error occured.", ex)
		Finally
			If m_bMainConnectionIsCreatedLocal Then
				m_scoMainConnection.Close()
			End If
			cmdToExecute.Dispose()
		End Try

	End Function


	''' <summary>
	''' Loads the row whose key is in iOffice_vorlagenr into the members and also returns the filled
	''' table. With a nonzero error code the table is filled, but nothing is copied into the members
	''' before the exception.
	''' </summary>
	Public Overrides Function SelectOne() As DataTable
		Dim cmdToExecute As SqlCommand = New SqlCommand

		cmdToExecute.CommandText = "dbo.[pr_office_vorlage_SelectOne]"
		cmdToExecute.CommandType = CommandType.StoredProcedure

		' Ergebnis-Tabelle erzeugen
		Dim dt As DataTable = New DataTable("office_vorlage")

		' The adapter keeps a reference to this command, so the connection and transaction set on
		' the command later still apply when Fill runs.
		Dim da As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

		' Verbindung zur Datenbank
		cmdToExecute.Connection = m_scoMainConnection

		Try
			' Parameter-Objekte erzeugen
			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@ioffice_vorlagenr", _
				SqlDbType.Int, _
				4, _
				ParameterDirection.Input, _
				False, _
				10, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_iOffice_vorlagenr))

			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@iErrorCode", _
				SqlDbType.Int, _
				4, _
				ParameterDirection.Output, _
				True, _
				10, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_iErrorCode))


			' Jetzt die Stored Procedure ausführen...
			If m_bMainConnectionIsCreatedLocal Then
				m_scoMainConnection.Open()
			Else
				' Eine vorhandene Transaktion dieser Connection zuweisen
				If m_cpMainConnectionProvider.bIsTransactionPending Then
					cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
				End If
			End If

			' Output parameters are filled only once the result reader is closed. Fill closes it,
			' so @iErrorCode must be read after Fill and never before.
			da.Fill(dt)

			m_iErrorCode = CType(cmdToExecute.Parameters("@iErrorCode").Value, SqlInt32)
			If Not m_iErrorCode.Equals(New SqlInt32(0)) Then

				Throw New Exception("Stored Procedure 'pr_office_vorlage_SelectOne' reported the ErrorCode: " & m_iErrorCode.ToString)

			Else
				' With zero rows every member keeps its previous value, and an empty table is
				' returned without an error. Callers must check Rows.Count to tell "not found"
				' from a loaded record. Only row 0 is mapped if the procedure returns more than
				' one.
				If dt.Rows.Count > 0 Then

					' The columns read without a DBNull check (office_vorlagenr, idv_vorlage,
					' idv_nativ, kopfzeile_generieren, bcpt, bcw, bch) must never be NULL in the
					' result. A DBNull there ends in an InvalidCastException, wrapped by the
					' Catch. The Int32 and Boolean values become SqlInt32 and SqlBoolean by
					' implicit conversion.
					m_iOffice_vorlagenr = CType(dt.Rows(0)("office_vorlagenr"), Int32)

					If (dt.Rows(0)("bezeichnung") Is DBNull.Value) Then
						m_sBezeichnung = SqlString.Null
					Else
						m_sBezeichnung = CType(dt.Rows(0)("bezeichnung"), String)
					End If

					If (dt.Rows(0)("beschreibung") Is DBNull.Value) Then
						m_sBeschreibung = SqlString.Null
					Else
						m_sBeschreibung = CType(dt.Rows(0)("beschreibung"), String)
					End If

					If (dt.Rows(0)("vorlageid") Is DBNull.Value) Then
						m_iVorlageid = SqlInt32.Null
					Else
						m_iVorlageid = CType(dt.Rows(0)("vorlageid"), Int32)
					End If

					If (dt.Rows(0)("vorlagename") Is DBNull.Value) Then
						m_sVorlagename = SqlString.Null
					Else
						m_sVorlagename = CType(dt.Rows(0)("vorlagename"), String)
					End If

					If (dt.Rows(0)("prefix_dokumentname") Is DBNull.Value) Then
						m_sPrefix_dokumentname = SqlString.Null
					Else
						m_sPrefix_dokumentname = CType(dt.Rows(0)("prefix_dokumentname"), String)
					End If

					' idv_vorlage, idv_nativ and kopfzeile_generieren map to the setters that
					' refuse NULL, so these columns are read without a DBNull check.
					m_bIdv_vorlage = CType(dt.Rows(0)("idv_vorlage"), Boolean)

					If (dt.Rows(0)("idv_id") Is DBNull.Value) Then
						m_sIdv_id = SqlString.Null
					Else
						m_sIdv_id = CType(dt.Rows(0)("idv_id"), String)
					End If

					If (dt.Rows(0)("office_vorlage") Is DBNull.Value) Then
						m_sOffice_vorlage = SqlString.Null
					Else
						m_sOffice_vorlage = CType(dt.Rows(0)("office_vorlage"), String)
					End If

					If (dt.Rows(0)("absender_ersteller") Is DBNull.Value) Then
						m_bAbsender_ersteller = SqlBoolean.Null
					Else
						m_bAbsender_ersteller = CType(dt.Rows(0)("absender_ersteller"), Boolean)
					End If

					m_bIdv_nativ = CType(dt.Rows(0)("idv_nativ"), Boolean)

					If (dt.Rows(0)("dokument_geschuetzt") Is DBNull.Value) Then
						m_bDokument_geschuetzt = SqlBoolean.Null
					Else
						m_bDokument_geschuetzt = CType(dt.Rows(0)("dokument_geschuetzt"), Boolean)
					End If

					m_bKopfzeile_generieren = CType(dt.Rows(0)("kopfzeile_generieren"), Boolean)

					If (dt.Rows(0)("klassifizierung") Is DBNull.Value) Then
						m_iKlassifizierung = SqlInt32.Null
					Else
						m_iKlassifizierung = CType(dt.Rows(0)("klassifizierung"), Int32)
					End If

					m_iBcpt = CType(dt.Rows(0)("bcpt"), Int32)

					If (dt.Rows(0)("bcpl") Is DBNull.Value) Then
						m_iBcpl = SqlInt32.Null
					Else
						m_iBcpl = CType(dt.Rows(0)("bcpl"), Int32)
					End If

					m_iBcw = CType(dt.Rows(0)("bcw"), Int32)

					m_iBch = CType(dt.Rows(0)("bch"), Int32)

					If (dt.Rows(0)("bchorizontal") Is DBNull.Value) Then
						m_bBchorizontal = SqlBoolean.Null
					Else
						m_bBchorizontal = CType(dt.Rows(0)("bchorizontal"), Boolean)
					End If

					If (dt.Rows(0)("mandantnr") Is DBNull.Value) Then
						m_iMandantnr = SqlInt32.Null
					Else
						m_iMandantnr = CType(dt.Rows(0)("mandantnr"), Int32)
					End If

					If (dt.Rows(0)("aktiv") Is DBNull.Value) Then
						m_bAktiv = SqlBoolean.Null
					Else
						m_bAktiv = CType(dt.Rows(0)("aktiv"), Boolean)
					End If

					If (dt.Rows(0)("erstellt_am") Is DBNull.Value) Then
						m_daErstellt_am = SqlDateTime.Null
					Else
						' The value comes from a datetime column, so it always lies within
						' SqlDateTime's range, and the implicit conversion from Date cannot fail
						' here.
						m_daErstellt_am = CType(dt.Rows(0)("erstellt_am"), Date)
					End If

					If (dt.Rows(0)("mutiert_am") Is DBNull.Value) Then
						m_daMutiert_am = SqlDateTime.Null
					Else
						m_daMutiert_am = CType(dt.Rows(0)("mutiert_am"), Date)
					End If

					If (dt.Rows(0)("mutierer") Is DBNull.Value) Then
						m_iMutierer = SqlInt32.Null
					Else
						m_iMutierer = CType(dt.Rows(0)("mutierer"), Int32)
					End If

					If (dt.Rows(0)("anwendungnr") Is DBNull.Value) Then
						m_iAnwendungnr = SqlInt32.Null
					Else
						m_iAnwendungnr = CType(dt.Rows(0)("anwendungnr"), Int32)
					End If

					If (dt.Rows(0)("owner") Is DBNull.Value) Then
						m_iOwner = SqlInt32.Null
					Else
						m_iOwner = CType(dt.Rows(0)("owner"), Int32)
					End If

				End If
				' The same table that was mapped is returned, so the caller sees exactly the row
				' the members were taken from.
				Return dt
			End If

		Catch ex As Exception
			Throw New Exception("clsOffice_vorlage::SelectOne::Error occured.", ex)
		Finally
			If m_bMainConnectionIsCreatedLocal Then
				m_scoMainConnection.Close()
			End If
			cmdToExecute.Dispose()
			' The adapter is disposed after the command. Neither call closes a provider
			' connection; that stays with the provider.
			da.Dispose()
		End Try

	End Function


	''' <summary>
	''' Returns every row as a DataTable. No member is set, so the object's current record is left
	''' unchanged.
	''' </summary>
	Public Overrides Function SelectAll() As DataTable
		Dim cmdToExecute As SqlCommand = New SqlCommand

		cmdToExecute.CommandText = "dbo.[pr_office_vorlage_SelectAll]"
		cmdToExecute.CommandType = CommandType.StoredProcedure

		' Ergebnis-Tabelle erzeugen
		Dim dt As DataTable = New DataTable("office_vorlage")

		Dim da As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

		' Verbindung zur Datenbank
		cmdToExecute.Connection = m_scoMainConnection

		Try
			cmdToExecute.Parameters.Add(New SqlParameter( _
				"@iErrorCode", _
				SqlDbType.Int, _
				4, _
				ParameterDirection.Output, _
				True, _
				10, _
				0, _
				"", _
				DataRowVersion.Proposed, _
				m_iErrorCode))


			' Jetzt die Stored Procedure ausführen...
			If m_bMainConnectionIsCreatedLocal Then
				m_scoMainConnection.Open()
			Else
				' Eine vorhandene Transaktion dieser Connection zuweisen
				If m_cpMainConnectionProvider.bIsTransactionPending Then
					cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
				End If
			End If

			' Fill uses the connection as it is. If a provider connection was not opened by its
			' owner, Fill opens and closes it by itself, and outside any transaction.
			da.Fill(dt)

			m_iErrorCode = CType(cmdToExecute.Parameters("@iErrorCode").Value, SqlInt32)
			If Not m_iErrorCode.Equals(New SqlInt32(0)) Then

				Throw New Exception("Stored Procedure 'pr_office_vorlage_SelectAll' reported the ErrorCode: " & m_iErrorCode.ToString)

			Else
				Return dt
			End If

		Catch ex As Exception
			Throw New Exception("clsOffice_vorlage::SelectAll::Error occured.", ex)
		Finally
			If m_bMainConnectionIsCreatedLocal Then
				m_scoMainConnection.Close()
			End If
			cmdToExecute.Dispose()
			da.Dispose()
		End Try

	End Function


#End Region	' Operations

#Region "Properties"
	' Autogenerated
	''' <summary>
	''' Eigenschaft für Column "ioffice_vorlagenr".
	''' Datentyp: int (4)
	''' Ist Nullable: False
	''' </summary>
	Public Property iOffice_vorlagenr() As SqlInt32
		Get
			Return m_iOffice_vorlagenr
		End Get

		Set(ByVal Value As SqlInt32)
			' Setters of columns that are NOT NULL in the table reject
			' SqlInt32.Null/SqlBoolean.Null with ArgumentOutOfRangeException. Values loaded by
			' SelectOne bypass this check by writing the members directly.
			If Value.IsNull Then
				Throw New ArgumentOutOfRangeException("iOffice_vorlagenr", "iOffice_vorlagenr can't be NULL")
			Else
				m_iOffice_vorlagenr = Value
			End If
		End Set

	End Property

	' Autogenerated
	''' <summary>
	''' Eigenschaft für Column "sbezeichnung".
	''' Datentyp: varchar (255)
	''' Ist Nullable: True
	''' </summary>
	Public Property sBezeichnung() As SqlString
		Get
			Return m_sBezeichnung
		End Get

		Set(ByVal Value As SqlString)
			m_sBezeichnung = Value
		End Set

	End Property

	' Autogenerated
	''' <summary>
	''' Eigenschaft für Column "sbeschreibung".
	''' Datentyp: varchar (255)
	''' Ist Nullable: True
	''' </summary>
	Public Property sBeschreibung() As SqlString
		Get
			Return m_sBeschreibung
		End Get

		Set(ByVal Value As SqlString)
			m_sBeschreibung = Value
		End Set

	End Property

	' Autogenerated
	''' <summary>
	''' Eigenschaft für Column "ivorlageid".
	''' Datentyp: int (4)
	''' Ist Nullable: True
	''' </summary>
	Public Property iVorlageid() As SqlInt32
		Get
			Return m_iVorlageid
		End Get

		Set(ByVal Value As SqlInt32)
			m_iVorlageid = Value
		End Set

	End Property

	' Autogenerated
	''' <summary>
	''' Eigenschaft für Column "svorlagename".
	''' Datentyp: varchar (255)
	''' Ist Nullable: True
	''' </summary>
	Public Property sVorlagename() As SqlString
		Get
			Return m_sVorlagename
		End Get

		Set(ByVal Value As SqlString)
			m_sVorlagename = Value
		End Set

	End Property

	' Autogenerated
	''' <summary>
	''' Eigenschaft für Column "sprefix_dokumentname".
	''' Datentyp: varchar (255)
	''' Ist Nullable: True
	''' </summary>
	Public Property sPrefix_dokumentname() As SqlString
		Get
			Return m_sPrefix_dokumentname
		End Get

		Set(ByVal Value As SqlString)
			m_sPrefix_dokumentname = Value
		End Set

	End Property

	' Autogenerated
	''' <summary>
	''' Eigenschaft für Column "bidv_vorlage".
	''' Datentyp: bit (1)
	''' Ist Nullable: False
	''' </summary>
	Public Property bIdv_vorlage() As SqlBoolean
		Get
			Return m_bIdv_vorlage
		End Get

		Set(ByVal Value As SqlBoolean)
			If Value.IsNull Then
				' Same NOT NULL rule as for iOffice_vorlagenr. A bit column here needs an explicit
				' True or False before Insert or Update.
				Throw New ArgumentOutOfRangeException("bIdv_vorlage", "bIdv_vorlage can't be NULL")
			Else
				m_bIdv_vorlage = Value
			End If
		End Set

	End Property

	' Autogenerated
	''' <summary>
	''' Eigenschaft für Column "sidv_id".
	''' Datentyp: varchar (50)
	''' Ist Nullable: True
	''' </summary>
	Public Property sIdv_id() As SqlString
		Get
			Return m_sIdv_id
		End Get

		Set(ByVal Value As SqlString)
			m_sIdv_id = Value
		End Set

	End Property

	' Autogenerated
	''' <summary>
	''' Eigenschaft für Column "soffice_vorlage".
	''' Datentyp: varchar (255)
	''' Ist Nullable: True
	''' </summary>
	Public Property sOffice_vorlage() As SqlString
		Get
			Return m_sOffice_vorlage
		End Get

		Set(ByVal Value As SqlString)
			m_sOffice_vorlage = Value
		End Set

	End Property

	' Autogenerated
	''' <summary>
	''' Eigenschaft für Column "babsender_ersteller".
	''' Datentyp: bit (1)
	''' Ist Nullable: True
	''' </summary>
	Public Property bAbsender_ersteller() As SqlBoolean
		Get
			Return m_bAbsender_ersteller
		End Get

		Set(ByVal Value As SqlBoolean)
			m_bAbsender_ersteller = Value
		End Set

	End Property

	' Autogenerated
	''' <summary>
	''' Eigenschaft für Column "bidv_nativ".
	''' Datentyp: bit (1)
	''' Ist Nullable: False
	''' </summary>
	Public Property bIdv_nativ() As SqlBoolean
		Get
			Return m_bIdv_nativ
		End Get

		Set(ByVal Value As SqlBoolean)
			If Value.IsNull Then
				Throw New ArgumentOutOfRangeException("bIdv_nativ", "bIdv_nativ can't be NULL")
			Else
				m_bIdv_nativ = Value
			End If
		End Set

	End Property

	' Autogenerated
	''' <summary>
	''' Eigenschaft für Column "bdokument_geschuetzt".
	''' Datentyp: bit (1)
	''' Ist Nullable: True
	''' </summary>
	Public Property bDokument_geschuetzt() As SqlBoolean
		Get
			Return m_bDokument_geschuetzt
		End Get

		Set(ByVal Value As SqlBoolean)
			m_bDokument_geschuetzt = Value
		End Set

	End Property

	' Autogenerated
	''' <summary>
	''' Eigenschaft für Column "bkopfzeile_generieren".
	''' Datentyp: bit (1)
	''' Ist Nullable: False
	''' </summary>
	Public Property bKopfzeile_generieren() As SqlBoolean
		Get
			Return m_bKopfzeile_generieren
		End Get

		Set(ByVal Value As SqlBoolean)
			If Value.IsNull Then
				Throw New ArgumentOutOfRangeException("bKopfzeile_generieren", "bKopfzeile_generieren can't be NULL")
			Else
				m_bKopfzeile_generieren = Value
			End If
		End Set

	End Property

	' Autogenerated
	''' <summary>
	''' Eigenschaft für Column "iklassifizierung".
	''' Datentyp: int (4)
	''' Ist Nullable: True
	''' </summary>
	Public Property iKlassifizierung() As SqlInt32
		Get
			Return m_iKlassifizierung
		End Get

		Set(ByVal Value As SqlInt32)
			m_iKlassifizierung = Value
		End Set

	End Property

	' Autogenerated
	''' <summary>
	''' Eigenschaft für Column "ibcpt".
	''' Datentyp: int (4)
	''' Ist Nullable: False
	''' </summary>
	Public Property iBcpt() As SqlInt32
		Get
			Return m_iBcpt
		End Get

		Set(ByVal Value As SqlInt32)
			If Value.IsNull Then
				' iBcpt, iBcw and iBch are the NOT NULL int columns. Any integer, including 0 and
				' negative values, is accepted. Only Null is refused.
				Throw New ArgumentOutOfRangeException("iBcpt", "iBcpt can't be NULL")
			Else
				m_iBcpt = Value
			End If
		End Set

	End Property

	' Autogenerated
	''' <summary>
	''' Eigenschaft für Column "ibcpl".
	''' Datentyp: int (4)
	''' Ist Nullable: True
	''' </summary>
	Public Property iBcpl() As SqlInt32
		Get
			Return m_iBcpl
		End Get

		Set(ByVal Value As SqlInt32)
			m_iBcpl = Value
		End Set

	End Property

	' Autogenerated
	''' <summary>
	''' Eigenschaft für Column "ibcw".
	''' Datentyp: int (4)
	''' Ist Nullable: False
	''' </summary>
	Public Property iBcw() As SqlInt32
		Get
			Return m_iBcw
		End Get

		Set(ByVal Value As SqlInt32)
			If Value.IsNull Then
				Throw New ArgumentOutOfRangeException("iBcw", "iBcw can't be NULL")
			Else
				m_iBcw = Value
			End If
		End Set

	End Property

	' Autogenerated
	''' <summary>
	''' Eigenschaft für Column "ibch".
	''' Datentyp: int (4)
	''' Ist Nullable: False
	''' </summary>
	Public Property iBch() As SqlInt32
		Get
			Return m_iBch
		End Get

		Set(ByVal Value As SqlInt32)
			If Value.IsNull Then
				Throw New ArgumentOutOfRangeException("iBch", "iBch can't be NULL")
			Else
				m_iBch = Value
			End If
		End Set

	End Property

	' Autogenerated
	''' <summary>
	''' Eigenschaft für Column "bbchorizontal".
	''' Datentyp: bit (1)
	''' Ist Nullable: True
	''' </summary>
	Public Property bBchorizontal() As SqlBoolean
		Get
			Return m_bBchorizontal
		End Get

		Set(ByVal Value As SqlBoolean)
			m_bBchorizontal = Value
		End Set

	End Property

	' Autogenerated
	''' <summary>
	''' Eigenschaft für Column "imandantnr".
	''' Datentyp: int (4)
	''' Ist Nullable: True
	''' </summary>
	Public Property iMandantnr() As SqlInt32
		Get
			Return m_iMandantnr
		End Get

		Set(ByVal Value As SqlInt32)
			m_iMandantnr = Value
		End Set

	End Property

	' Autogenerated
	''' <summary>
	''' Eigenschaft für Column "baktiv".
	''' Datentyp: bit (1)
	''' Ist Nullable: True
	''' </summary>
	Public Property bAktiv() As SqlBoolean
		Get
			Return m_bAktiv
		End Get

		Set(ByVal Value As SqlBoolean)
			m_bAktiv = Value
		End Set

	End Property

	' Autogenerated
	''' <summary>
	''' Eigenschaft für Column "daerstellt_am".
	''' Datentyp: datetime (8)
	''' Ist Nullable: True
	''' </summary>
	Public Property daErstellt_am() As SqlDateTime
		Get
			Return m_daErstellt_am
		End Get

		Set(ByVal Value As SqlDateTime)
			m_daErstellt_am = Value
		End Set

	End Property

	' Autogenerated
	''' <summary>
	''' Eigenschaft für Column "damutiert_am".
	''' Datentyp: datetime (8)
	''' Ist Nullable: True
	''' </summary>
	Public Property daMutiert_am() As SqlDateTime
		Get
			Return m_daMutiert_am
		End Get

		Set(ByVal Value As SqlDateTime)
			m_daMutiert_am = Value
		End Set

	End Property

	' Autogenerated
	''' <summary>
	''' Eigenschaft für Column "imutierer".
	''' Datentyp: int (4)
	''' Ist Nullable: True
	''' </summary>
	Public Property iMutierer() As SqlInt32
		Get
			Return m_iMutierer
		End Get

		Set(ByVal Value As SqlInt32)
			m_iMutierer = Value
		End Set

	End Property

	' Autogenerated
	''' <summary>
	''' Eigenschaft für Column "ianwendungnr".
	''' Datentyp: int (4)
	''' Ist Nullable: True
	''' </summary>
	Public Property iAnwendungnr() As SqlInt32
		Get
			Return m_iAnwendungnr
		End Get

		Set(ByVal Value As SqlInt32)
			m_iAnwendungnr = Value
		End Set

	End Property

	' Autogenerated
	''' <summary>
	''' Eigenschaft für Column "iowner".
	''' Datentyp: int (4)
	''' Ist Nullable: True
	''' </summary>
	Public Property iOwner() As SqlInt32
		Get
			Return m_iOwner
		End Get

		Set(ByVal Value As SqlInt32)
			m_iOwner = Value
		End Set

	End Property

#End Region	' Properties
End Class

End Namespace
