Imports System
Imports System.Data
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports EDKB14WS.edokadb

Namespace edokadb
'---------------------------------------------------------------------
' <summary>
'   One instance of this class will represent one entire row from the '[EDOKADB].[dbo].[VV]' table in a C# friendly form.
' </summary>
'---------------------------------------------------------------------
Public Class clsVV
	Inherits clsDBInteractionBase

	''' <summary>
	''' Each column is held as SqlInt32 or SqlString so that SQL NULL can be kept in memory and
	''' passed on. The i and s prefixes mark these two types.
	''' </summary>
	Private m_iNRPRD00 As SqlInt32 
	Private m_iNRVBS00 As SqlInt32 
	Private m_iNRSPR00 As SqlInt32 
	Private m_iNRVVG00 As SqlInt32 
	Private m_iNRPAR00 As SqlInt32 
	Private m_sNAVVG00 As SqlString 
	Private m_sSAREC00 As SqlString 
	Private m_sBEPRDLG As SqlString 
	Private m_sTXRBK00 As SqlString 
	Private m_sNEVVG00 As SqlString 

	''' <summary>
	''' SqlInt32 and SqlString members start as Null. A fresh instance therefore sends Null for
	''' every column, including the key, until its properties are set.
	''' </summary>
	Public Sub New()
	End Sub

	'--------------------------------------------------------------------------------
	' <summary>
	'   Inserts a row into the '[EDOKADB].[dbo].[VV]' table. 
	' </summary>
	' <remarks>
	'   <para>
	'    Requirements for calling this method:
	'   </para>
	'   <list type="number">
	'    <item>
	'     The corresponding stored procedure 'dbo.[pr_VV_Insert]' must be deployed.
	'    </item>
	'    <item>
	'     The member variables, representing the table columns, that are NOT NULL shall be assigned in order to pass the values from 
	'     them to the stored procedure.
	'     Each of those member variables that are NULL will result in passing the DB level default values to the table.
	'     The rest of the member values are ignored.
	'    </item>
	'   </list>
	'  </remarks>
	'  <returns>True if operation was successful. If not an exception will be thrown.</returns>
	'  <exceptions cref="System.Exception">Exceptions are thrown to indicate error conditions</exceptions>
	'--------------------------------------------------------------------------------
	Public Overrides Function Insert() As Boolean

		Dim cmdToExecute As SqlCommand = New SqlCommand()

		cmdToExecute.CommandText = "dbo.[pr_VV_Insert]"
		cmdToExecute.CommandType = CommandType.StoredProcedure

		' Use base class' connection object
		cmdToExecute.Connection = m_scoMainConnection

		Try
			' Constructor arguments in order: type, size, direction, isNullable, precision, scale,
			' source column, row version, value. Stored procedure parameters bind by name, so the
			' names must match and their order does not matter. The key goes in as input, so the
			' caller supplies it, and nothing is read back after the insert.
			cmdToExecute.Parameters.Add(New SqlParameter("@iNRVVG00", _
													SqlDbType.Int, _
													4, _
													ParameterDirection.Input, _
													False, _
													10, _
													0, _
													"", _
													DataRowVersion.Proposed, _
													m_iNRVVG00))

			cmdToExecute.Parameters.Add(New SqlParameter("@iNRPAR00", _
													SqlDbType.Int, _
													4, _
													ParameterDirection.Input, _
													True, _
													10, _
													0, _
													"", _
													DataRowVersion.Proposed, _
													m_iNRPAR00))

			cmdToExecute.Parameters.Add(New SqlParameter("@iNRSPR00", _
													SqlDbType.Int, _
													4, _
													ParameterDirection.Input, _
													True, _
													10, _
													0, _
													"", _
													DataRowVersion.Proposed, _
													m_iNRSPR00))

			' Size caps what is sent, so a longer string is cut to 35 characters. The same applies
			' to the 16- and 1-character parameters below.
			cmdToExecute.Parameters.Add(New SqlParameter("@sBEPRDLG", _
													SqlDbType.NVarChar, _
													35, _
													ParameterDirection.Input, _
													True, _
													0, _
													0, _
													"", _
													DataRowVersion.Proposed, _
													m_sBEPRDLG))

			cmdToExecute.Parameters.Add(New SqlParameter("@iNRPRD00", _
													SqlDbType.Int, _
													4, _
													ParameterDirection.Input, _
													True, _
													10, _
													0, _
													"", _
													DataRowVersion.Proposed, _
													m_iNRPRD00))

			cmdToExecute.Parameters.Add(New SqlParameter("@sTXRBK00", _
													SqlDbType.VarChar, _
													35, _
													ParameterDirection.Input, _
													True, _
													0, _
													0, _
													"", _
													DataRowVersion.Proposed, _
													m_sTXRBK00))

			cmdToExecute.Parameters.Add(New SqlParameter("@sNEVVG00", _
													SqlDbType.VarChar, _
													16, _
													ParameterDirection.Input, _
													True, _
													0, _
													0, _
													"", _
													DataRowVersion.Proposed, _
													m_sNEVVG00))

			cmdToExecute.Parameters.Add(New SqlParameter("@sNAVVG00", _
													SqlDbType.VarChar, _
													16, _
													ParameterDirection.Input, _
													True, _
													0, _
													0, _
													"", _
													DataRowVersion.Proposed, _
													m_sNAVVG00))

			cmdToExecute.Parameters.Add(New SqlParameter("@iNRVBS00", _
													SqlDbType.Int, _
													4, _
													ParameterDirection.Input, _
													True, _
													10, _
													0, _
													"", _
													DataRowVersion.Proposed, _
													m_iNRVBS00))

			cmdToExecute.Parameters.Add(New SqlParameter("@sSAREC00", _
													SqlDbType.VarChar, _
													1, _
													ParameterDirection.Input, _
													True, _
													0, _
													0, _
													"", _
													DataRowVersion.Proposed, _
													m_sSAREC00))

			' With direction Output, the member value given here is not sent. The parameter only
			' receives the stored procedure's error code.
			cmdToExecute.Parameters.Add(New SqlParameter("@iErrorCode", _
													SqlDbType.Int, _
													4, _
													ParameterDirection.Output, _
													True, _
													10, _
													0, _
													"", _
													DataRowVersion.Proposed, _
													m_iErrorCode))

			' A connection created by this object is opened here and closed in Finally, so each
			' call is one complete round trip. A connection from a provider belongs to the
			' provider and is neither opened nor closed by this class.
			If (m_bMainConnectionIsCreatedLocal = True) Then
				' Open the connection that was created locally for this operation
				m_scoMainConnection.Open()
			Else
				' Enlist command in the transaction that is currently pending in the associated connection provider object.
				If (m_cpMainConnectionProvider.bIsTransactionPending = True) Then
					' A command on a connection with a pending local transaction must carry that
					' transaction, or ADO.NET refuses to run it. With no transaction pending, the
					' command runs on its own on the provider's connection, which must already be
					' open because it is never opened here.
					cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
				End If
			End If

			cmdToExecute.ExecuteNonQuery()
			' The output error code can only be read after execution. The stored procedure sets
			' it, and any value other than zero becomes an exception on the next lines.
			m_iErrorCode = CType(cmdToExecute.Parameters("@iErrorCode").Value, SqlInt32)

			' Throw an exception if stored procedure returned an error.
			If m_iErrorCode.Equals(CType(0, SqlInt32)) = False Then
				' ToString gives the plain number, so code 5 reads "... reported the ErrorCode:
				' 5".
				Throw New Exception("Stored Procedure 'pr_VV_Insert' reported the ErrorCode: " + m_iErrorCode.ToString())
			End If

			Return True
		Catch ex As Exception
			' Every failure, including the non-zero error code raised just above, reaches the
			' caller wrapped in this exception with the original as InnerException. The method
			' therefore never returns False.
			Throw New Exception("clsVV::Insert::Error occured.", ex)
		Finally
			If (m_bMainConnectionIsCreatedLocal = True) Then
				' Close the connection that was created locally for this operation
				m_scoMainConnection.Close()
			End If

			' The command is disposed on every path. The connection is only closed, never
			' disposed, so the same object can run further calls.
			cmdToExecute.Dispose()
		End Try
	End Function    ' Insert

	'--------------------------------------------------------------------------------
	' <summary>
	'   Updates a row in the '[EDOKADB].[dbo].[VV]' table.   
	' </summary>
	' <remarks>
	'   <para>
	'    Requirements for calling this method:
	'   </para>
	'   <list type="number">
	'    <item>
	'     The corresponding stored procedure 'dbo.[pr_VV_Update]' must be deployed.
	'    </item>
	'    <item>
	'     All columns of the table must be represented as member variables of the class. Actually the members that represent the primary key and the members
	'     that represent NOT NULL columns, without default value, must be assigned with the value they had when the row was fetched.
	'     The other members can have a new value to be passed to the table.
	'    </item>
	'   </list>
	'   <para>
	'    Requirements after calling this method:
	'   </para>
	'   <list type="bullet">
	'    <item>No vital member variables are populated.</item>
	'   </list>
	'  </remarks>
	'  <returns>True if operation was successful. If not an exception will be thrown.</returns>
	'  <exceptions cref="System.Exception">Exceptions are thrown to indicate error conditions</exceptions>
	'--------------------------------------------------------------------------------
	Public Overrides Function Update() As Boolean

		Dim cmdToExecute As SqlCommand = New SqlCommand()

		cmdToExecute.CommandText = "dbo.[pr_VV_Update]"
		cmdToExecute.CommandType = CommandType.StoredProcedure

		' Use base class' connection object
		cmdToExecute.Connection = m_scoMainConnection

		Try
			' Update sends every column, so a member that is still Null goes to the stored
			' procedure as Null. A column that should keep its stored value must hold that value,
			' as SelectOne leaves it.
			cmdToExecute.Parameters.Add(New SqlParameter("@iNRVVG00", _
													SqlDbType.Int, _
													4, _
													ParameterDirection.Input, _
													False, _
													10, _
													0, _
													"", _
													DataRowVersion.Proposed, _
													m_iNRVVG00))

			cmdToExecute.Parameters.Add(New SqlParameter("@iNRPAR00", _
													SqlDbType.Int, _
													4, _
													ParameterDirection.Input, _
													True, _
													10, _
													0, _
													"", _
													DataRowVersion.Proposed, _
													m_iNRPAR00))

			cmdToExecute.Parameters.Add(New SqlParameter("@iNRSPR00", _
													SqlDbType.Int, _
													4, _
													ParameterDirection.Input, _
													True, _
													10, _
													0, _
													"", _
													DataRowVersion.Proposed, _
													m_iNRSPR00))

			cmdToExecute.Parameters.Add(New SqlParameter("@sBEPRDLG", _
													SqlDbType.NVarChar, _
													35, _
													ParameterDirection.Input, _
													True, _
													0, _
													0, _
													"", _
													DataRowVersion.Proposed, _
													m_sBEPRDLG))

			cmdToExecute.Parameters.Add(New SqlParameter("@iNRPRD00", _
													SqlDbType.Int, _
													4, _
													ParameterDirection.Input, _
													True, _
													10, _
													0, _
													"", _
													DataRowVersion.Proposed, _
													m_iNRPRD00))

			cmdToExecute.Parameters.Add(New SqlParameter("@sTXRBK00", _
													SqlDbType.VarChar, _
													35, _
													ParameterDirection.Input, _
													True, _
													0, _
													0, _
													"", _
													DataRowVersion.Proposed, _
													m_sTXRBK00))

			cmdToExecute.Parameters.Add(New SqlParameter("@sNEVVG00", _
													SqlDbType.VarChar, _
													16, _
													ParameterDirection.Input, _
													True, _
													0, _
													0, _
													"", _
													DataRowVersion.Proposed, _
													m_sNEVVG00))

			cmdToExecute.Parameters.Add(New SqlParameter("@sNAVVG00", _
													SqlDbType.VarChar, _
													16, _
													ParameterDirection.Input, _
													True, _
													0, _
													0, _
													"", _
													DataRowVersion.Proposed, _
													m_sNAVVG00))

			cmdToExecute.Parameters.Add(New SqlParameter("@iNRVBS00", _
													SqlDbType.Int, _
													4, _
													ParameterDirection.Input, _
													True, _
													10, _
													0, _
													"", _
													DataRowVersion.Proposed, _
													m_iNRVBS00))

			cmdToExecute.Parameters.Add(New SqlParameter("@sSAREC00", _
													SqlDbType.VarChar, _
													1, _
													ParameterDirection.Input, _
													True, _
													0, _
													0, _
													"", _
													DataRowVersion.Proposed, _
													m_sSAREC00))

			cmdToExecute.Parameters.Add(New SqlParameter("@iErrorCode", _
													SqlDbType.Int, _
													4, _
													ParameterDirection.Output, _
													True, _
													10, _
													0, _
													"", _
													DataRowVersion.Proposed, _
													m_iErrorCode))

			If (m_bMainConnectionIsCreatedLocal = True) Then
				' Open the connection that was created locally for this operation
				m_scoMainConnection.Open()
			Else
				' Enlist command in the transaction that is currently pending in the associated connection provider object.
				If (m_cpMainConnectionProvider.bIsTransactionPending = True) Then
					cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
				End If
			End If

			cmdToExecute.ExecuteNonQuery()
			m_iErrorCode = CType(cmdToExecute.Parameters("@iErrorCode").Value, SqlInt32)

			' Throw an exception if stored procedure returned an error.
			If m_iErrorCode.Equals(CType(0, SqlInt32)) = False Then
				Throw New Exception("Stored Procedure 'pr_VV_Update' reported the ErrorCode: " + m_iErrorCode.ToString())
			End If

			Return True
		Catch ex As Exception
			' As in Insert, a non-zero error code and any ADO.NET failure both arrive as this
			' wrapper, so Update never returns False.
			Throw New Exception("clsVV::Update::Error occured.", ex)
		Finally
			If (m_bMainConnectionIsCreatedLocal = True) Then
				' Close the connection that was created locally for this operation
				m_scoMainConnection.Close()
			End If

			cmdToExecute.Dispose()
		End Try
	End Function    ' Update

	'--------------------------------------------------------------------------------
	' <summary>
	'   Deletes a row from the '[EDOKADB].[dbo].[VV]' table. 
	' </summary>
	' <remarks>
	'   <para>
	'    Requirements for calling this method:
	'   </para>
	'   <list type="number">
	'    <item>
	'     The corresponding stored procedure 'dbo.[pr_VV_Delete]' must be deployed.
	'    </item>
	'    <item>
	'     There must be one variable for each PRIMARY KEY column of the table. The variables must be assigned with the appropriate values.
	'    </item>
	'   </list>
	'   <para>
	'    Requirements after calling this method:
	'   </para>
	'   <list type="bullet">
	'    <item>No variables are populated.</item>
	'   </list>
	'  </remarks>
	'  <returns>True if operation was successful. If not an exception will be thrown.</returns>
	'  <exceptions cref="System.Exception">Exceptions are thrown to indicate error conditions</exceptions>
	'--------------------------------------------------------------------------------
	Public Overrides Function Delete() As Boolean

		Dim cmdToExecute As SqlCommand = New SqlCommand()

		cmdToExecute.CommandText = "dbo.[pr_VV_Delete]"
		cmdToExecute.CommandType = CommandType.StoredProcedure

		' Use base class' connection object
		cmdToExecute.Connection = m_scoMainConnection

		Try
			' Only the key is sent. The other members are neither used nor cleared by Delete.
			cmdToExecute.Parameters.Add(New SqlParameter("@iNRVVG00", _
													SqlDbType.Int, _
													4, _
													ParameterDirection.Input, _
													False, _
													10, _
													0, _
													"", _
													DataRowVersion.Proposed, _
													m_iNRVVG00))

			cmdToExecute.Parameters.Add(New SqlParameter("@iErrorCode", _
													SqlDbType.Int, _
													4, _
													ParameterDirection.Output, _
													True, _
													10, _
													0, _
													"", _
													DataRowVersion.Proposed, _
													m_iErrorCode))

			If (m_bMainConnectionIsCreatedLocal = True) Then
				' Open the connection that was created locally for this operation
				m_scoMainConnection.Open()
			Else
				' Enlist command in the transaction that is currently pending in the associated connection provider object.
				If (m_cpMainConnectionProvider.bIsTransactionPending = True) Then
					cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
				End If
			End If

			cmdToExecute.ExecuteNonQuery()
			m_iErrorCode = CType(cmdToExecute.Parameters("@iErrorCode").Value, SqlInt32)

			' Throw an exception if stored procedure returned an error.
			If m_iErrorCode.Equals(CType(0, SqlInt32)) = False Then
				Throw New Exception("Stored Procedure 'pr_VV_Delete' reported the ErrorCode: " + m_iErrorCode.ToString())
			End If

			Return True
		Catch ex As Exception
			Throw New Exception("clsVV::Delete::Error occured.", ex)
		Finally
			If (m_bMainConnectionIsCreatedLocal = True) Then
				' Close the connection that was created locally for this operation
				m_scoMainConnection.Close()
			End If

			cmdToExecute.Dispose()
		End Try
	End Function    ' Delete

	'--------------------------------------------------------------------------------
	' <summary>
	'   Selects a single row from the '[EDOKADB].[dbo].[VV]' table.
	' </summary>
	' <remarks>
	'   <para>
	'    Requirements for calling this method:
	'   </para>
	'   <list type="number">
	'    <item>
	'     The corresponding stored procedure 'dbo.[pr_VV_SelectOne]' must be deployed.
	'    </item>
	'    <item>
	'     There must be one variable for each PRIMARY KEY column of the table. The variables must be assigned with the appropriate values.
	'    </item>
	'   </list>
	'   <para>
	'    Requirements after calling this method:
	'   </para>
	'   <list type="bullet">
	'    <item>The member variables, representing the table columns, are populated with the values from the fetched row.</item>
	'   </list>
	'  </remarks>
	'  <returns>The row fetched from the table wrapped in a DataTable object.</returns>
	'  <exceptions cref="System.Exception">Exceptions are thrown to indicate error conditions</exceptions>
	'--------------------------------------------------------------------------------
	Public Overrides Function SelectOne() As DataTable

		Dim cmdToExecute As SqlCommand = New SqlCommand()

		cmdToExecute.CommandText = "dbo.[pr_VV_SelectOne]"
		cmdToExecute.CommandType = CommandType.StoredProcedure

		' Fill takes the columns from the stored procedure's result set, so the column names read
		' below must match what it returns.
		Dim resultTable As DataTable = New DataTable("VV")
		Dim sdaAdapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

		' Use base class' connection object
		cmdToExecute.Connection = m_scoMainConnection

		Try
			cmdToExecute.Parameters.Add(New SqlParameter("@iNRVVG00", _
													SqlDbType.Int, _
													4, _
													ParameterDirection.Input, _
													False, _
													10, _
													0, _
													"", _
													DataRowVersion.Proposed, _
													m_iNRVVG00))

			cmdToExecute.Parameters.Add(New SqlParameter("@iErrorCode", _
													SqlDbType.Int, _
													4, _
													ParameterDirection.Output, _
													True, _
													10, _
													0, _
													"", _
													DataRowVersion.Proposed, _
													m_iErrorCode))

			If (m_bMainConnectionIsCreatedLocal = True) Then
				' Open the connection that was created locally for this operation
				m_scoMainConnection.Open()
			Else
				' Enlist command in the transaction that is currently pending in the associated connection provider object.
				If (m_cpMainConnectionProvider.bIsTransactionPending = True) Then
					cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
				End If
			End If

			' Fill runs on the connection set up above. It reads the whole result before the
			' output error code is taken on the next line.
			sdaAdapter.Fill(resultTable)
			m_iErrorCode = CType(cmdToExecute.Parameters("@iErrorCode").Value, SqlInt32)

			' Throw an exception if stored procedure returned an error.
			If m_iErrorCode.Equals(CType(0, SqlInt32)) = False Then
				Throw New Exception("Stored Procedure 'pr_VV_SelectOne' reported the ErrorCode: " + m_iErrorCode.ToString())
			End If

			' Populate member vars with values from the returned row. DBNull values will be represented by NULL references.
			If (resultTable.Rows.Count > 0) Then
				' The key column is cast without a DBNull check. A DBNull or a non-integer here
				' would throw and be wrapped below.
				m_iNRVVG00 = New SqlInt32(CType(resultTable.Rows(0)("NRVVG00"), Integer))

				' DBNull becomes SqlInt32.Null or SqlString.Null, not a Nothing reference, so
				' callers should test with IsNull.
				If (resultTable.Rows(0)("NRPAR00") Is DBNull.Value) Then
					m_iNRPAR00 = SqlInt32.Null
				Else
					m_iNRPAR00 = New SqlInt32(CType(resultTable.Rows(0)("NRPAR00"), Integer))
				End If

				If (resultTable.Rows(0)("NRSPR00") Is DBNull.Value) Then
					m_iNRSPR00 = SqlInt32.Null
				Else
					m_iNRSPR00 = New SqlInt32(CType(resultTable.Rows(0)("NRSPR00"), Integer))
				End If

				If (resultTable.Rows(0)("BEPRDLG") Is DBNull.Value) Then
					m_sBEPRDLG = SqlString.Null
				Else
					m_sBEPRDLG = New SqlString(CType(resultTable.Rows(0)("BEPRDLG"), String))
				End If

				If (resultTable.Rows(0)("NRPRD00") Is DBNull.Value) Then
					m_iNRPRD00 = SqlInt32.Null
				Else
					m_iNRPRD00 = New SqlInt32(CType(resultTable.Rows(0)("NRPRD00"), Integer))
				End If

				If (resultTable.Rows(0)("TXRBK00") Is DBNull.Value) Then
					m_sTXRBK00 = SqlString.Null
				Else
					m_sTXRBK00 = New SqlString(CType(resultTable.Rows(0)("TXRBK00"), String))
				End If

				If (resultTable.Rows(0)("NEVVG00") Is DBNull.Value) Then
					m_sNEVVG00 = SqlString.Null
				Else
					m_sNEVVG00 = New SqlString(CType(resultTable.Rows(0)("NEVVG00"), String))
				End If

				If (resultTable.Rows(0)("NAVVG00") Is DBNull.Value) Then
					m_sNAVVG00 = SqlString.Null
				Else
					m_sNAVVG00 = New SqlString(CType(resultTable.Rows(0)("NAVVG00"), String))
				End If

				If (resultTable.Rows(0)("NRVBS00") Is DBNull.Value) Then
					m_iNRVBS00 = SqlInt32.Null
				Else
					m_iNRVBS00 = New SqlInt32(CType(resultTable.Rows(0)("NRVBS00"), Integer))
				End If

				If (resultTable.Rows(0)("SAREC00") Is DBNull.Value) Then
					m_sSAREC00 = SqlString.Null
				Else
					m_sSAREC00 = New SqlString(CType(resultTable.Rows(0)("SAREC00"), String))
				End If

			End If
			Return resultTable
		Catch ex As Exception
			Throw New Exception("clsVV::SelectOne::Error occured.", ex)
		Finally
			If (m_bMainConnectionIsCreatedLocal = True) Then
				' Close the connection that was created locally for this operation
				m_scoMainConnection.Close()
			End If

			cmdToExecute.Dispose()
			sdaAdapter.Dispose()
		End Try
	End Function    ' SelectOne

	'--------------------------------------------------------------------------------
	' <summary>
	'   Selects all the rows from the '[EDOKADB].[dbo].[VV]' table.
	' </summary>
	' <remarks>
	'   <para>
	'    Requirements for calling this method:
	'   </para>
	'   <list type="number">
	'    <item>
	'     The corresponding stored procedure 'dbo.[pr_VV_SelectAll]' must be deployed.
	'    </item>
	'   </list>
	'   <para>
	'    Requirements after calling this method:
	'   </para>
	'   <list type="bullet">
	'    <item>No member variables are populated.</item>
	'   </list>
	'  </remarks>
	'  <returns>A collection of rows fetched from the table wrapped in a filled DataTable object.</returns>
	'  <exceptions cref="System.Exception">Exceptions are thrown to indicate error conditions</exceptions>
	'--------------------------------------------------------------------------------
	Public Overrides Function SelectAll() As DataTable

		Dim cmdToExecute As SqlCommand = New SqlCommand()

		cmdToExecute.CommandText = "dbo.[pr_VV_SelectAll]"
		cmdToExecute.CommandType = CommandType.StoredProcedure

		Dim resultTable As DataTable = New DataTable("VV")
		Dim sdaAdapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

		' Use base class' connection object
		cmdToExecute.Connection = m_scoMainConnection

		Try
			cmdToExecute.Parameters.Add(New SqlParameter("@iErrorCode", _
													SqlDbType.Int, _
													4, _
													ParameterDirection.Output, _
													True, _
													10, _
													0, _
													"", _
													DataRowVersion.Proposed, _
													m_iErrorCode))

			If (m_bMainConnectionIsCreatedLocal = True) Then
				' Open the connection that was created locally for this operation
				m_scoMainConnection.Open()
			Else
				' Enlist command in the transaction that is currently pending in the associated connection provider object.
				If (m_cpMainConnectionProvider.bIsTransactionPending = True) Then
					cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
				End If
			End If

			' Unlike SelectOne, the members are left untouched, and rows are only available from
			' the returned table.
			sdaAdapter.Fill(resultTable)
			m_iErrorCode = CType(cmdToExecute.Parameters("@iErrorCode").Value, SqlInt32)

			' Throw an exception if stored procedure returned an error.
			If m_iErrorCode.Equals(CType(0, SqlInt32)) = False Then
				Throw New Exception("Stored Procedure 'pr_VV_SelectAll' reported the ErrorCode: " + m_iErrorCode.ToString())
			End If

			Return resultTable
		Catch ex As Exception
			Throw New Exception("clsVV::SelectAll::Error occured.", ex)
		Finally
			If (m_bMainConnectionIsCreatedLocal = True) Then
				' Close the connection that was created locally for this operation
				m_scoMainConnection.Close()
			End If

			cmdToExecute.Dispose()
			sdaAdapter.Dispose()
		End Try
	End Function    ' SelectAll

	'--------------------------------------------------------------------------------
	' <summary>This property is backed by a NOT NULL column.</summary>
	'--------------------------------------------------------------------------------
	Public Property iNRVVG00() As SqlInt32
		Get
			Return m_iNRVVG00
		End Get
		Set(ByVal Value As SqlInt32)
			' The key alone rejects Null. Any other setter stores Null, and that Null is later
			' sent to the database.
			If (Value.IsNull()) Then
				Throw New ArgumentOutOfRangeException("iNRVVG00", "iNRVVG00 can't be NULL")
			End If

			m_iNRVVG00 = Value
		End Set
	End Property

	'--------------------------------------------------------------------------------
	' <summary>This property is backed by a NULLABLE column.</summary>
	'--------------------------------------------------------------------------------
	Public Property iNRPAR00() As SqlInt32
		Get
			Return m_iNRPAR00
		End Get
		Set(ByVal Value As SqlInt32)
			m_iNRPAR00 = Value
		End Set
	End Property

	'--------------------------------------------------------------------------------
	' <summary>This property is backed by a NULLABLE column.</summary>
	'--------------------------------------------------------------------------------
	Public Property iNRSPR00() As SqlInt32
		Get
			Return m_iNRSPR00
		End Get
		Set(ByVal Value As SqlInt32)
			m_iNRSPR00 = Value
		End Set
	End Property

	'--------------------------------------------------------------------------------
	' <summary>This property is backed by a NULLABLE column.</summary>
	'--------------------------------------------------------------------------------
	Public Property sBEPRDLG() As SqlString
		Get
			Return m_sBEPRDLG
		End Get
		Set(ByVal Value As SqlString)
			m_sBEPRDLG = Value
		End Set
	End Property

	'--------------------------------------------------------------------------------
	' <summary>This property is backed by a NULLABLE column.</summary>
	'--------------------------------------------------------------------------------
	Public Property iNRPRD00() As SqlInt32
		Get
			Return m_iNRPRD00
		End Get
		Set(ByVal Value As SqlInt32)
			m_iNRPRD00 = Value
		End Set
	End Property

	'--------------------------------------------------------------------------------
	' <summary>This property is backed by a NULLABLE column.</summary>
	'--------------------------------------------------------------------------------
	Public Property sTXRBK00() As SqlString
		Get
			Return m_sTXRBK00
		End Get
		Set(ByVal Value As SqlString)
			m_sTXRBK00 = Value
		End Set
	End Property

	'--------------------------------------------------------------------------------
	' <summary>This property is backed by a NULLABLE column.</summary>
	'--------------------------------------------------------------------------------
	Public Property sNEVVG00() As SqlString
		Get
			Return m_sNEVVG00
		End Get
		Set(ByVal Value As SqlString)
			m_sNEVVG00 = Value
		End Set
	End Property

	'--------------------------------------------------------------------------------
	' <summary>This property is backed by a NULLABLE column.</summary>
	'--------------------------------------------------------------------------------
	Public Property sNAVVG00() As SqlString
		Get
			Return m_sNAVVG00
		End Get
		Set(ByVal Value As SqlString)
			m_sNAVVG00 = Value
		End Set
	End Property

	'--------------------------------------------------------------------------------
	' <summary>This property is backed by a NULLABLE column.</summary>
	'--------------------------------------------------------------------------------
	Public Property iNRVBS00() As SqlInt32
		Get
			Return m_iNRVBS00
		End Get
		Set(ByVal Value As SqlInt32)
			m_iNRVBS00 = Value
		End Set
	End Property

	'--------------------------------------------------------------------------------
	' <summary>This property is backed by a NULLABLE column.</summary>
	'--------------------------------------------------------------------------------
	Public Property sSAREC00() As SqlString
		Get
			Return m_sSAREC00
		End Get
		Set(ByVal Value As SqlString)
			m_sSAREC00 = Value
		End Set
	End Property

End Class    ' clsVV
End Namespace
