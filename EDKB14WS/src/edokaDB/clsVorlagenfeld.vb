' Holds one row of the vorlagenfeld table in nullable SqlTypes fields and runs one dbo stored
' procedure for each database operation over the connection that clsDBInteractionBase supplies.
' Every method follows the same path: it builds a StoredProcedure command, binds the fields as
' input parameters plus an @iErrorCode output, opens the connection only when it is local and
' otherwise joins the provider's pending transaction, executes, and then checks the returned error
' code. Callers set the properties before calling a method, and SelectOne is the only method that
' copies results back into the fields. Any failure, including a nonzero error code, reaches the
' caller as a wrapped exception, so the Boolean results are only ever True.
Option Explicit On
Option Strict On

Namespace edokadb
''' <summary>
''' Overrides Insert, Update, Delete, SelectOne and SelectAll from clsDBInteractionBase, and adds
''' two UpdateAll and two SelectAll variants keyed on dokumenttypnr and vorlagenfeldregelnr.
''' m_scoMainConnection, m_bMainConnectionIsCreatedLocal, m_cpMainConnectionProvider and
''' m_iErrorCode come from the base class.
''' </summary>
Public Class clsVorlagenfeld
  Inherits clsDBInteractionBase

#Region "Class Member Declarations"
  ''' <summary>
  ''' A SqlTypes struct that has never been assigned is Null, so every field here stays Null until a
  ''' property or SelectOne sets it. A Null field is passed to the procedure as a database NULL.
  ''' </summary>
  Private m_bEinstiegsmakro, m_bAusstiegsmakro, m_bAktiv As SqlTypes.SqlBoolean
  Private m_daErstellt_am, m_daMutiert_am As SqlTypes.SqlDateTime
  ''' <summary>
  ''' m_iDokumenttypnrOld is read only by UpdateAllWdokumenttypnrLogic, and SelectOne never fills
  ''' it, so the caller must set it explicitly before that call.
  ''' </summary>
  Private m_iVorlagenfeldnr, m_iMandantnr, m_iDokumenttypnr, m_iDokumenttypnrOld As SqlTypes.SqlInt32
  ''' <summary>
  ''' m_iVorlagenfeldregelnrOld is likewise used only by UpdateAllWvorlagenfeldregelnrLogic and is
  ''' never loaded from a row.
  ''' </summary>
  Private m_iMutierer, m_iVorlagenfeldregelnr, m_iVorlagenfeldregelnrOld As SqlTypes.SqlInt32
  ''' <summary>
  ''' These strings are bound as VarChar with size 255 in Insert and Update.
  ''' </summary>
  Private m_sBeginntextmarke, m_sFeldname, m_sTestdaten, m_sEndetextmarke As SqlTypes.SqlString
#End Region ' Class Member Declarations

  ''' <summary>
  ''' Does no work of its own, so all column fields start Null and the connection setup is left to
  ''' the base class.
  ''' </summary>
  Sub New()
  End Sub

  ''' <summary>
  ''' Sends every column field to pr_vorlagenfeld_Insert and returns True only when the procedure
  ''' reports error code 0. Every other outcome throws.
  ''' </summary>
  Public Overrides Function Insert() As Boolean

    ' A new command is built on each call and disposed in Finally, so no command or parameter
    ' state carries over between calls.
    Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand()

    cmdToExecute.CommandText = "dbo.[pr_vorlagenfeld_Insert]"

    ' With StoredProcedure, SqlClient binds the parameters by name, so the order of the Add calls
    ' does not matter, but each name must match a parameter of the procedure.
    cmdToExecute.CommandType = CommandType.StoredProcedure

    ' Use base class' connection object
    cmdToExecute.Connection = m_scoMainConnection

    Try
      ' The key is sent as it stands in m_iVorlagenfeldnr. The iVorlagenfeldnr setter rejects
      ' Null, but a key that was never set is still Null here.
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@ivorlagenfeldnr", SqlDbType.Int, 4, ParameterDirection.Input, False, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iVorlagenfeldnr))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@idokumenttypnr", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iDokumenttypnr))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@ivorlagenfeldregelnr", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iVorlagenfeldregelnr))
      ' SqlClient cuts input strings to the parameter Size, so a 300-character feldname reaches
      ' the procedure as its first 255 characters. The same applies to both bookmark fields and to
      ' testdaten.
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sfeldname", SqlDbType.VarChar, 255, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_sFeldname))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sbeginntextmarke", SqlDbType.VarChar, 255, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_sBeginntextmarke))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sendetextmarke", SqlDbType.VarChar, 255, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_sEndetextmarke))
      ' SqlBoolean values go out as Bit. True and False become 1 and 0, and Null becomes NULL.
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@beinstiegsmakro", SqlDbType.Bit, 1, ParameterDirection.Input, True, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_bEinstiegsmakro))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@bausstiegsmakro", SqlDbType.Bit, 1, ParameterDirection.Input, True, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_bAusstiegsmakro))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@stestdaten", SqlDbType.VarChar, 255, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_sTestdaten))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@imandantnr", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iMandantnr))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@baktiv", SqlDbType.Bit, 1, ParameterDirection.Input, True, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_bAktiv))
      ' Precision 23 with scale 3 matches SQL Server datetime. A SqlDateTime is held to datetime's
      ' range, so a value that fits the field also fits the column.
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@daerstellt_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, m_daErstellt_am))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@damutiert_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, m_daMutiert_am))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@imutierer", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iMutierer))
      ' The procedure writes the error code through this output parameter. Its value is read back
      ' only after execution, because output values are not filled until the call completes.
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iErrorCode))

      ' A locally created connection is opened here and closed in Finally. A shared connection
      ' from the provider is used as it is and is never opened or closed by this class.
      If m_bMainConnectionIsCreatedLocal Then
        m_scoMainConnection.Open()
      Else
        ' Use base class' transaction object
        If m_cpMainConnectionProvider.bIsTransactionPending Then
          ' SqlClient refuses to run a command on a connection with an open transaction unless
          ' that transaction is assigned to the command, so this keeps the insert inside the
          ' caller's unit of work.
          cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
        End If
      End If

      ' The affected row count is ignored, and success is judged solely by @iErrorCode.
      cmdToExecute.ExecuteNonQuery()

      ' The error code is read only after the procedure has run. If the procedure leaves it NULL,
      ' the check below fails on it, and that is also wrapped as a failure.
      m_iErrorCode = CType(cmdToExecute.Parameters("@iErrorCode").Value, SqlTypes.SqlInt32)

      ' SqlInt32.Equals is true only for a non-Null 0. For example, 0 returns True, 3 throws
      ' "...reported the ErrorCode: 3", and Null throws as well.
      If Not (m_iErrorCode.Equals(New SqlTypes.SqlInt32(0))) Then
        ' This exception is caught by the Catch below and rewrapped, so callers find the error
        ' code text in the InnerException.
        Throw New System.Exception("Stored Procedure 'pr_vorlagenfeld_Insert' reported the ErrorCode: " & m_iErrorCode.ToString())
      Else
        Return True
      End If

    Catch e As Exception
      ' Every failure, from opening the connection to the error code check, surfaces as this one
      ' message, with the original exception kept as the inner exception.
      Throw New System.Exception("clsVorlagenfeld::Insert::Error occured.", e)
    Finally
      ' The Finally block runs on success and on failure, so a local connection never stays open
      ' after a call. A provider's connection is left open for its owner.
      If m_bMainConnectionIsCreatedLocal Then
        m_scoMainConnection.Close()
      End If
      cmdToExecute.Dispose()
    End Try

  End Function

  ''' <summary>
  ''' Sends the same full set of fields as Insert to pr_vorlagenfeld_Update. Every field goes out as
  ''' it stands, Null included, so load the row with SelectOne or set each property first.
  ''' </summary>
  Public Overrides Function Update() As Boolean

    Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand()

    cmdToExecute.CommandText = "dbo.[pr_vorlagenfeld_Update]"

    cmdToExecute.CommandType = CommandType.StoredProcedure

    ' Use base class' connection object
    cmdToExecute.Connection = m_scoMainConnection

    Try
      ' m_iVorlagenfeldnr is passed as the first parameter, as in Insert and Delete.
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@ivorlagenfeldnr", SqlDbType.Int, 4, ParameterDirection.Input, False, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iVorlagenfeldnr))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@idokumenttypnr", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iDokumenttypnr))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@ivorlagenfeldregelnr", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iVorlagenfeldregelnr))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sfeldname", SqlDbType.VarChar, 255, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_sFeldname))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sbeginntextmarke", SqlDbType.VarChar, 255, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_sBeginntextmarke))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sendetextmarke", SqlDbType.VarChar, 255, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_sEndetextmarke))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@beinstiegsmakro", SqlDbType.Bit, 1, ParameterDirection.Input, True, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_bEinstiegsmakro))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@bausstiegsmakro", SqlDbType.Bit, 1, ParameterDirection.Input, True, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_bAusstiegsmakro))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@stestdaten", SqlDbType.VarChar, 255, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_sTestdaten))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@imandantnr", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iMandantnr))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@baktiv", SqlDbType.Bit, 1, ParameterDirection.Input, True, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_bAktiv))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@daerstellt_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, m_daErstellt_am))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@damutiert_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, m_daMutiert_am))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@imutierer", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iMutierer))
      ' This is the output slot for the error code, handled exactly as in Insert.
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iErrorCode))

      If m_bMainConnectionIsCreatedLocal Then
        m_scoMainConnection.Open()
      Else
        ' Use base class' transaction object
        If m_cpMainConnectionProvider.bIsTransactionPending Then
          ' The command is enlisted in the provider's pending transaction, for the same reason as
          ' in Insert.
          cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
        End If
      End If

      cmdToExecute.ExecuteNonQuery()

      ' The error code is read after ExecuteNonQuery, and a NULL value fails the check below just
      ' as it does in Insert.
      m_iErrorCode = CType(cmdToExecute.Parameters("@iErrorCode").Value, SqlTypes.SqlInt32)

      ' Only a non-Null 0 counts as success. Any other code is thrown and then wrapped by the
      ' Catch.
      If Not (m_iErrorCode.Equals(New SqlTypes.SqlInt32(0))) Then
        Throw New System.Exception("Stored Procedure 'pr_vorlagenfeld_Update' reported the ErrorCode: " & m_iErrorCode.ToString())
      Else
        Return True
      End If

    Catch e As Exception
      ' The wrapper message names Update, and the procedure's own message stays in the
      ' InnerException.
      Throw New System.Exception("clsVorlagenfeld::Update::Error occured.", e)
    Finally
      If m_bMainConnectionIsCreatedLocal Then
        m_scoMainConnection.Close()
      End If
      cmdToExecute.Dispose()
    End Try

  End Function

  ''' <summary>
  ''' Calls pr_vorlagenfeld_UpdateAllWdokumenttypnrLogic with the current and the old dokumenttypnr.
  ''' Set both iDokumenttypnr and iDokumenttypnrOld first, because no other field is sent.
  ''' </summary>
  Public Function UpdateAllWdokumenttypnrLogic() As Boolean

    Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand()

    cmdToExecute.CommandText = "dbo.[pr_vorlagenfeld_UpdateAllWdokumenttypnrLogic]"

    cmdToExecute.CommandType = CommandType.StoredProcedure

    ' Use base class' connection object
    cmdToExecute.Connection = m_scoMainConnection

    Try
      ' The current value comes from m_iDokumenttypnr, which SelectOne may have loaded from a row.
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@idokumenttypnr", SqlDbType.Int, 4, ParameterDirection.Input, False, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iDokumenttypnr))
      ' The old value comes only from the iDokumenttypnrOld property, since no method here fills
      ' it.
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@idokumenttypnrOld", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iDokumenttypnrOld))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iErrorCode))

      If m_bMainConnectionIsCreatedLocal Then
        m_scoMainConnection.Open()
      Else
        ' Use base class' transaction object
        If m_cpMainConnectionProvider.bIsTransactionPending Then
          cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
        End If
      End If

      ' The result is judged only by @iErrorCode, as in the other write methods.
      cmdToExecute.ExecuteNonQuery()

      ' The returned error code also replaces m_iErrorCode in the base class, so the last call's
      ' code remains readable there.
      m_iErrorCode = CType(cmdToExecute.Parameters("@iErrorCode").Value, SqlTypes.SqlInt32)

      If Not (m_iErrorCode.Equals(New SqlTypes.SqlInt32(0))) Then
        Throw New System.Exception("Stored Procedure 'pr_vorlagenfeld_UpdateAllWdokumenttypnrLogic' reported the ErrorCode: " & m_iErrorCode.ToString())
      Else
        Return True
      End If

    Catch e As Exception
      Throw New System.Exception("clsVorlagenfeld::UpdateAllWdokumenttypnrLogic::Error occured.", e)
    Finally
      If m_bMainConnectionIsCreatedLocal Then
        m_scoMainConnection.Close()
      End If
      cmdToExecute.Dispose()
    End Try

  End Function

  ''' <summary>
  ''' Calls pr_vorlagenfeld_UpdateAllWvorlagenfeldregelnrLogic with the current and the old
  ''' vorlagenfeldregelnr. Both properties must be set beforehand, and no other field is sent.
  ''' </summary>
  Public Function UpdateAllWvorlagenfeldregelnrLogic() As Boolean

    Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand()

    cmdToExecute.CommandText = "dbo.[pr_vorlagenfeld_UpdateAllWvorlagenfeldregelnrLogic]"

    cmdToExecute.CommandType = CommandType.StoredProcedure

    ' Use base class' connection object
    cmdToExecute.Connection = m_scoMainConnection

    Try
      ' The current value comes from m_iVorlagenfeldregelnr.
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@ivorlagenfeldregelnr", SqlDbType.Int, 4, ParameterDirection.Input, False, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iVorlagenfeldregelnr))
      ' The old value comes from m_iVorlagenfeldregelnrOld, which only its property sets.
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@ivorlagenfeldregelnrOld", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iVorlagenfeldregelnrOld))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iErrorCode))

      If m_bMainConnectionIsCreatedLocal Then
        m_scoMainConnection.Open()
      Else
        ' Use base class' transaction object
        If m_cpMainConnectionProvider.bIsTransactionPending Then
          cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
        End If
      End If

      cmdToExecute.ExecuteNonQuery()

      m_iErrorCode = CType(cmdToExecute.Parameters("@iErrorCode").Value, SqlTypes.SqlInt32)

      If Not (m_iErrorCode.Equals(New SqlTypes.SqlInt32(0))) Then
        Throw New System.Exception("Stored Procedure 'pr_vorlagenfeld_UpdateAllWvorlagenfeldregelnrLogic' reported the ErrorCode: " & m_iErrorCode.ToString())
      Else
        Return True
      End If

    Catch e As Exception
      Throw New System.Exception("clsVorlagenfeld::UpdateAllWvorlagenfeldregelnrLogic::Error occured.", e)
    Finally
      If m_bMainConnectionIsCreatedLocal Then
        m_scoMainConnection.Close()
      End If
      cmdToExecute.Dispose()
    End Try

  End Function

  ''' <summary>
  ''' Calls pr_vorlagenfeld_Delete with only the key, so iVorlagenfeldnr must be set or loaded
  ''' before the call. The other fields keep their values afterwards.
  ''' </summary>
  Public Overrides Function Delete() As Boolean

    Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand()

    cmdToExecute.CommandText = "dbo.[pr_vorlagenfeld_Delete]"

    cmdToExecute.CommandType = CommandType.StoredProcedure

    ' Use base class' connection object
    cmdToExecute.Connection = m_scoMainConnection

    Try
      ' The key is the only input parameter here, and every other field is ignored.
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@ivorlagenfeldnr", SqlDbType.Int, 4, ParameterDirection.Input, False, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iVorlagenfeldnr))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iErrorCode))

      If m_bMainConnectionIsCreatedLocal Then
        m_scoMainConnection.Open()
      Else
        ' Use base class' transaction object
        If m_cpMainConnectionProvider.bIsTransactionPending Then
          cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
        End If
      End If

      cmdToExecute.ExecuteNonQuery()

      ' The procedure's reported code decides success, and the affected row count is not checked.
      m_iErrorCode = CType(cmdToExecute.Parameters("@iErrorCode").Value, SqlTypes.SqlInt32)

      If Not (m_iErrorCode.Equals(New SqlTypes.SqlInt32(0))) Then
        Throw New System.Exception("Stored Procedure 'pr_vorlagenfeld_Delete' reported the ErrorCode: " & m_iErrorCode.ToString())
      Else
        Return True
      End If

    Catch e As Exception
      Throw New System.Exception("clsVorlagenfeld::Delete::Error occured.", e)
    Finally
      If m_bMainConnectionIsCreatedLocal Then
        m_scoMainConnection.Close()
      End If
      cmdToExecute.Dispose()
    End Try

  End Function

  ''' <summary>
  ''' Runs pr_vorlagenfeld_SelectOne for m_iVorlagenfeldnr, copies the first returned row into the
  ''' fields and returns the filled DataTable. When no row comes back, the fields keep their
  ''' previous values and an empty table is returned.
  ''' </summary>
  Public Overrides Function SelectOne() As DataTable

    Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand()

    cmdToExecute.CommandText = "dbo.[pr_vorlagenfeld_SelectOne]"

    cmdToExecute.CommandType = CommandType.StoredProcedure

    ' DataTable das 'vorlagenfeld' genannt wird
    Dim dt As DataTable = New DataTable("vorlagenfeld")

    ' Adapter, der die DataTable (als Methoden-Parameter angegeben) füllt. Die Daten stammen aus der DB
    ' aus der Query, die als Command angegeben ist.
    Dim da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cmdToExecute)

    ' Use base class' connection object
    cmdToExecute.Connection = m_scoMainConnection

    Try
      ' The lookup key is read from m_iVorlagenfeldnr, so set iVorlagenfeldnr before calling.
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@ivorlagenfeldnr", SqlDbType.Int, 4, ParameterDirection.Input, False, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iVorlagenfeldnr))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iErrorCode))

      If m_bMainConnectionIsCreatedLocal Then
        m_scoMainConnection.Open()
      Else
        ' Use base class' transaction object
        If m_cpMainConnectionProvider.bIsTransactionPending Then
          cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
        End If
      End If

      ' Fill reads all rows and closes its reader. Output parameter values become available only
      ' after that, which is why @iErrorCode is read on the next line and not before.
      da.Fill(dt)

      m_iErrorCode = CType(cmdToExecute.Parameters("@iErrorCode").Value, SqlTypes.SqlInt32)

      ' A nonzero or NULL code throws even when rows came back, so the table is then neither used
      ' nor returned.
      If Not (m_iErrorCode.Equals(New SqlTypes.SqlInt32(0))) Then
        Throw New System.Exception("Stored Procedure 'pr_vorlagenfeld_SelectOne' reported the ErrorCode: " & m_iErrorCode.ToString())
      Else
        ' Only row 0 is copied into the fields. When the procedure returns more rows, the rest
        ' stay in the returned table only.
        If dt.Rows.Count > 0 Then
          ' The key column is cast without a DBNull check, so the row must carry a non-NULL
          ' vorlagenfeldnr, or the cast throws and the error is wrapped below. The value is
          ' assigned to the field directly, not through the property, so its Null check does not
          ' run here.
          m_iVorlagenfeldnr = CType(dt.Rows(0)("vorlagenfeldnr"), Int32)
          ' Each nullable column is mapped the same way: DBNull becomes the SqlTypes Null of the
          ' field, and any other value is cast to the CLR type and widened to the SqlTypes struct.
          If (dt.Rows(0)("dokumenttypnr") Is System.DBNull.Value) Then
            m_iDokumenttypnr = SqlTypes.SqlInt32.Null
          Else
            m_iDokumenttypnr = CType(dt.Rows(0)("dokumenttypnr"), Int32)
          End If
          If (dt.Rows(0)("vorlagenfeldregelnr") Is System.DBNull.Value) Then
            m_iVorlagenfeldregelnr = SqlTypes.SqlInt32.Null
          Else
            m_iVorlagenfeldregelnr = CType(dt.Rows(0)("vorlagenfeldregelnr"), Int32)
          End If
          If (dt.Rows(0)("feldname") Is System.DBNull.Value) Then
            m_sFeldname = SqlTypes.SqlString.Null
          Else
            m_sFeldname = CType(dt.Rows(0)("feldname"), String)
          End If
          If (dt.Rows(0)("beginntextmarke") Is System.DBNull.Value) Then
            m_sBeginntextmarke = SqlTypes.SqlString.Null
          Else
            m_sBeginntextmarke = CType(dt.Rows(0)("beginntextmarke"), String)
          End If
          If (dt.Rows(0)("endetextmarke") Is System.DBNull.Value) Then
            m_sEndetextmarke = SqlTypes.SqlString.Null
          Else
            m_sEndetextmarke = CType(dt.Rows(0)("endetextmarke"), String)
          End If
          If (dt.Rows(0)("einstiegsmakro") Is System.DBNull.Value) Then
            m_bEinstiegsmakro = SqlTypes.SqlBoolean.Null
          Else
            ' Bit columns arrive as Boolean and widen to SqlBoolean, so a stored 1 becomes
            ' SqlBoolean.True.
            m_bEinstiegsmakro = CType(dt.Rows(0)("einstiegsmakro"), Boolean)
          End If
          If (dt.Rows(0)("ausstiegsmakro") Is System.DBNull.Value) Then
            m_bAusstiegsmakro = SqlTypes.SqlBoolean.Null
          Else
            m_bAusstiegsmakro = CType(dt.Rows(0)("ausstiegsmakro"), Boolean)
          End If
          If (dt.Rows(0)("testdaten") Is System.DBNull.Value) Then
            m_sTestdaten = SqlTypes.SqlString.Null
          Else
            m_sTestdaten = CType(dt.Rows(0)("testdaten"), String)
          End If
          If (dt.Rows(0)("mandantnr") Is System.DBNull.Value) Then
            m_iMandantnr = SqlTypes.SqlInt32.Null
          Else
            m_iMandantnr = CType(dt.Rows(0)("mandantnr"), Int32)
          End If
          If (dt.Rows(0)("aktiv") Is System.DBNull.Value) Then
            m_bAktiv = SqlTypes.SqlBoolean.Null
          Else
            m_bAktiv = CType(dt.Rows(0)("aktiv"), Boolean)
          End If
          If (dt.Rows(0)("erstellt_am") Is System.DBNull.Value) Then
            m_daErstellt_am = SqlTypes.SqlDateTime.Null
          Else
            ' Datetime columns arrive as Date and convert to SqlDateTime, which keeps the
            ' milliseconds that the scale 3 parameters send back on Update.
            m_daErstellt_am = CType(dt.Rows(0)("erstellt_am"), Date)
          End If
          If (dt.Rows(0)("mutiert_am") Is System.DBNull.Value) Then
            m_daMutiert_am = SqlTypes.SqlDateTime.Null
          Else
            m_daMutiert_am = CType(dt.Rows(0)("mutiert_am"), Date)
          End If
          If (dt.Rows(0)("mutierer") Is System.DBNull.Value) Then
            m_iMutierer = SqlTypes.SqlInt32.Null
          Else
            m_iMutierer = CType(dt.Rows(0)("mutierer"), Int32)
          End If
        End If
        ' The table is returned on both paths, whether it has rows or is empty. Callers can test
        ' Rows.Count to tell whether the key was found.
        Return dt
      End If

    Catch e As Exception
      Throw New System.Exception("clsVorlagenfeld::SelectOne::Error occured.", e)
    Finally
      If m_bMainConnectionIsCreatedLocal Then
        m_scoMainConnection.Close()
      End If
      cmdToExecute.Dispose()
      ' The adapter is disposed together with the command, whether Fill succeeded or not.
      da.Dispose()
    End Try

  End Function

  ''' <summary>
  ''' Calls pr_vorlagenfeld_SelectAll and returns every row it yields. Apart from m_iErrorCode, no
  ''' field is changed.
  ''' </summary>
  Public Overrides Function SelectAll() As DataTable

    Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand()

    cmdToExecute.CommandText = "dbo.[pr_vorlagenfeld_SelectAll]"

    cmdToExecute.CommandType = CommandType.StoredProcedure

    ' DataTable das 'vorlagenfeld' genannt wird
    Dim dt As DataTable = New DataTable("vorlagenfeld")

    ' Adapter, der die DataTable (als Methoden-Parameter angegeben) füllt. Die Daten stammen aus der DB
    ' aus der Query, die als Command angegeben ist.
    Dim da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cmdToExecute)

    ' Use base class' connection object
    cmdToExecute.Connection = m_scoMainConnection

    Try
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iErrorCode))

      If m_bMainConnectionIsCreatedLocal Then
        m_scoMainConnection.Open()
      Else
        ' Use base class' transaction object
        If m_cpMainConnectionProvider.bIsTransactionPending Then
          cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
        End If
      End If

      ' The adapter fills the table over the connection prepared above, and the error code is read
      ' only afterwards.
      da.Fill(dt)

      m_iErrorCode = CType(cmdToExecute.Parameters("@iErrorCode").Value, SqlTypes.SqlInt32)

      If Not (m_iErrorCode.Equals(New SqlTypes.SqlInt32(0))) Then
        Throw New System.Exception("Stored Procedure 'pr_vorlagenfeld_SelectAll' reported the ErrorCode: " & m_iErrorCode.ToString())
      Else
        ' The table is returned as filled and may be empty.
        Return dt
      End If

    Catch e As Exception
      Throw New System.Exception("clsVorlagenfeld::SelectAll::Error occured.", e)
    Finally
      If m_bMainConnectionIsCreatedLocal Then
        m_scoMainConnection.Close()
      End If
      cmdToExecute.Dispose()
      da.Dispose()
    End Try

  End Function

  ''' <summary>
  ''' Calls pr_vorlagenfeld_SelectAllWdokumenttypnrLogic with m_iDokumenttypnr and returns the rows
  ''' in a table. Unlike SelectOne, it does not copy them into the fields.
  ''' </summary>
  Public Function SelectAllWdokumenttypnrLogic() As DataTable

    Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand()

    cmdToExecute.CommandText = "dbo.[pr_vorlagenfeld_SelectAllWdokumenttypnrLogic]"

    cmdToExecute.CommandType = CommandType.StoredProcedure

    ' DataTable das 'vorlagenfeld' genannt wird
    Dim dt As DataTable = New DataTable("vorlagenfeld")

    ' Adapter, der die DataTable (als Methoden-Parameter angegeben) füllt. Die Daten stammen aus der DB
    ' aus der Query, die als Command angegeben ist.
    Dim da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cmdToExecute)

    ' Use base class' connection object
    cmdToExecute.Connection = m_scoMainConnection

    Try
      ' The parameter is taken from the current iDokumenttypnr, and a Null field is sent as NULL.
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@idokumenttypnr", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iDokumenttypnr))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iErrorCode))

      If m_bMainConnectionIsCreatedLocal Then
        m_scoMainConnection.Open()
      Else
        ' Use base class' transaction object
        If m_cpMainConnectionProvider.bIsTransactionPending Then
          cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
        End If
      End If

      ' The rows are read before the output code, because output values arrive only after the
      ' reader closes.
      da.Fill(dt)

      m_iErrorCode = CType(cmdToExecute.Parameters("@iErrorCode").Value, SqlTypes.SqlInt32)

      If Not (m_iErrorCode.Equals(New SqlTypes.SqlInt32(0))) Then
        Throw New System.Exception("Stored Procedure 'pr_vorlagenfeld_SelectAllWdokumenttypnrLogic' reported the ErrorCode: " & m_iErrorCode.ToString())
      Else
        ' The table is returned only when the error code is a non-Null 0.
        Return dt
      End If

    Catch e As Exception
      Throw New System.Exception("clsVorlagenfeld::SelectAllWdokumenttypnrLogic::Error occured.", e)
    Finally
      If m_bMainConnectionIsCreatedLocal Then
        m_scoMainConnection.Close()
      End If
      cmdToExecute.Dispose()
      da.Dispose()
    End Try

  End Function

  ''' <summary>
  ''' Calls pr_vorlagenfeld_SelectAllWvorlagenfeldregelnrLogic with m_iVorlagenfeldregelnr and
  ''' returns the rows without touching the fields.
  ''' </summary>
  Public Function SelectAllWvorlagenfeldregelnrLogic() As DataTable

    Dim cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand()

    cmdToExecute.CommandText = "dbo.[pr_vorlagenfeld_SelectAllWvorlagenfeldregelnrLogic]"

    cmdToExecute.CommandType = CommandType.StoredProcedure

    ' DataTable das 'vorlagenfeld' genannt wird
    Dim dt As DataTable = New DataTable("vorlagenfeld")

    ' Adapter, der die DataTable (als Methoden-Parameter angegeben) füllt. Die Daten stammen aus der DB
    ' aus der Query, die als Command angegeben ist.
    Dim da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cmdToExecute)

    ' Use base class' connection object
    cmdToExecute.Connection = m_scoMainConnection

    Try
      ' The parameter is taken from the current iVorlagenfeldregelnr, and a Null field is sent as
      ' NULL.
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@ivorlagenfeldregelnr", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iVorlagenfeldregelnr))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iErrorCode))

      If m_bMainConnectionIsCreatedLocal Then
        m_scoMainConnection.Open()
      Else
        ' Use base class' transaction object
        If m_cpMainConnectionProvider.bIsTransactionPending Then
          cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
        End If
      End If

      ' The result rows are read in full before the error code is checked.
      da.Fill(dt)

      m_iErrorCode = CType(cmdToExecute.Parameters("@iErrorCode").Value, SqlTypes.SqlInt32)

      If Not (m_iErrorCode.Equals(New SqlTypes.SqlInt32(0))) Then
        Throw New System.Exception("Stored Procedure 'pr_vorlagenfeld_SelectAllWvorlagenfeldregelnrLogic' reported the ErrorCode: " & m_iErrorCode.ToString())
      Else
        ' The table is returned only when the error code is a non-Null 0.
        Return dt
      End If

    Catch e As Exception
      Throw New System.Exception("clsVorlagenfeld::SelectAllWvorlagenfeldregelnrLogic::Error occured.", e)
    Finally
      If m_bMainConnectionIsCreatedLocal Then
        m_scoMainConnection.Close()
      End If
      cmdToExecute.Dispose()
      da.Dispose()
    End Try

  End Function

#Region "Class Property Declarations"
  ''' <summary>
  ''' This is the only property whose setter validates its input.
  ''' </summary>
  Public Property iVorlagenfeldnr() As SqlTypes.SqlInt32
    Get
      Return m_iVorlagenfeldnr
    End Get
    Set(ByVal Value As SqlTypes.SqlInt32)
      ' Assigning SqlInt32.Null throws ArgumentOutOfRangeException, while any number, including 0
      ' or a negative one, is accepted.
      If Value.IsNull Then
        Throw New ArgumentOutOfRangeException("iVorlagenfeldnr", "iVorlagenfeldnr can't be NULL")
      End If

      m_iVorlagenfeldnr = Value
    End Set
  End Property ' iVorlagenfeldnr

  ''' <summary>
  ''' Accepts Null. Besides Insert and Update, this value also feeds UpdateAllWdokumenttypnrLogic
  ''' and SelectAllWdokumenttypnrLogic.
  ''' </summary>
  Public Property iDokumenttypnr() As SqlTypes.SqlInt32
    Get
      Return m_iDokumenttypnr
    End Get
    Set(ByVal Value As SqlTypes.SqlInt32)
      m_iDokumenttypnr = Value
    End Set
  End Property ' iDokumenttypnr
  ''' <summary>
  ''' This is the counterpart that UpdateAllWdokumenttypnrLogic sends alongside iDokumenttypnr, and
  ''' only that method reads it.
  ''' </summary>
  Public Property iDokumenttypnrOld() As SqlTypes.SqlInt32
    Get
      Return m_iDokumenttypnrOld
    End Get
    Set(ByVal Value As SqlTypes.SqlInt32)
      m_iDokumenttypnrOld = Value
    End Set
  End Property ' iDokumenttypnrOld

  ''' <summary>
  ''' Accepts Null. The value also feeds UpdateAllWvorlagenfeldregelnrLogic and
  ''' SelectAllWvorlagenfeldregelnrLogic.
  ''' </summary>
  Public Property iVorlagenfeldregelnr() As SqlTypes.SqlInt32
    Get
      Return m_iVorlagenfeldregelnr
    End Get
    Set(ByVal Value As SqlTypes.SqlInt32)
      m_iVorlagenfeldregelnr = Value
    End Set
  End Property ' iVorlagenfeldregelnr
  ''' <summary>
  ''' This is the counterpart that UpdateAllWvorlagenfeldregelnrLogic sends alongside
  ''' iVorlagenfeldregelnr.
  ''' </summary>
  Public Property iVorlagenfeldregelnrOld() As SqlTypes.SqlInt32
    Get
      Return m_iVorlagenfeldregelnrOld
    End Get
    Set(ByVal Value As SqlTypes.SqlInt32)
      m_iVorlagenfeldregelnrOld = Value
    End Set
  End Property ' iVorlagenfeldregelnrOld

  ''' <summary>
  ''' Any length is stored here, but Insert and Update send at most 255 characters of it.
  ''' </summary>
  Public Property sFeldname() As SqlTypes.SqlString
    Get
      Return m_sFeldname
    End Get
    Set(ByVal Value As SqlTypes.SqlString)
      m_sFeldname = Value
    End Set
  End Property ' sFeldname

  Public Property sBeginntextmarke() As SqlTypes.SqlString
    Get
      Return m_sBeginntextmarke
    End Get
    Set(ByVal Value As SqlTypes.SqlString)
      m_sBeginntextmarke = Value
    End Set
  End Property ' sBeginntextmarke

  Public Property sEndetextmarke() As SqlTypes.SqlString
    Get
      Return m_sEndetextmarke
    End Get
    Set(ByVal Value As SqlTypes.SqlString)
      m_sEndetextmarke = Value
    End Set
  End Property ' sEndetextmarke

  ''' <summary>
  ''' Null, True and False are all accepted and sent unchanged as a Bit or NULL.
  ''' </summary>
  Public Property bEinstiegsmakro() As SqlTypes.SqlBoolean
    Get
      Return m_bEinstiegsmakro
    End Get
    Set(ByVal Value As SqlTypes.SqlBoolean)
      m_bEinstiegsmakro = Value
    End Set
  End Property ' bEinstiegsmakro

  Public Property bAusstiegsmakro() As SqlTypes.SqlBoolean
    Get
      Return m_bAusstiegsmakro
    End Get
    Set(ByVal Value As SqlTypes.SqlBoolean)
      m_bAusstiegsmakro = Value
    End Set
  End Property ' bAusstiegsmakro

  Public Property sTestdaten() As SqlTypes.SqlString
    Get
      Return m_sTestdaten
    End Get
    Set(ByVal Value As SqlTypes.SqlString)
      m_sTestdaten = Value
    End Set
  End Property ' sTestdaten

  Public Property iMandantnr() As SqlTypes.SqlInt32
    Get
      Return m_iMandantnr
    End Get
    Set(ByVal Value As SqlTypes.SqlInt32)
      m_iMandantnr = Value
    End Set
  End Property ' iMandantnr

  Public Property bAktiv() As SqlTypes.SqlBoolean
    Get
      Return m_bAktiv
    End Get
    Set(ByVal Value As SqlTypes.SqlBoolean)
      m_bAktiv = Value
    End Set
  End Property ' bAktiv

  ''' <summary>
  ''' SqlDateTime cannot hold dates outside SQL Server's datetime range, so an out-of-range Date
  ''' fails when it is converted, before this setter runs.
  ''' </summary>
  Public Property daErstellt_am() As SqlTypes.SqlDateTime
    Get
      Return m_daErstellt_am
    End Get
    Set(ByVal Value As SqlTypes.SqlDateTime)
      m_daErstellt_am = Value
    End Set
  End Property ' daErstellt_am

  Public Property daMutiert_am() As SqlTypes.SqlDateTime
    Get
      Return m_daMutiert_am
    End Get
    Set(ByVal Value As SqlTypes.SqlDateTime)
      m_daMutiert_am = Value
    End Set
  End Property ' daMutiert_am

  ''' <summary>
  ''' No check is made, and the value is passed to Insert and Update as it stands.
  ''' </summary>
  Public Property iMutierer() As SqlTypes.SqlInt32
    Get
      Return m_iMutierer
    End Get
    Set(ByVal Value As SqlTypes.SqlInt32)
      m_iMutierer = Value
    End Set
  End Property ' iMutierer

#End Region ' Class Property Declarations
End Class
End Namespace
