' Maps one row of the Office_Vorlage_Datei table onto typed fields and reads or writes it through
' stored procedures. Insert and Update send every field; Delete and SelectOne send only the key;
' SelectOne copies the first returned row back into the fields; SelectAll returns all rows and
' leaves the fields unchanged. Every method uses the inherited connection the same way: a locally
' created connection is opened and closed around the single call, while a provider's connection is
' used as it is and joins its pending transaction. Each procedure reports an error code through an
' output parameter, and any code other than 0 becomes an exception.
Namespace edokaDB
''' <summary>
''' Fields use SqlTypes structures so that a database NULL can be held and sent back as NULL, which
''' plain .NET value types cannot express.
''' </summary>
Public Class clsOffice_Vorlage_Datei
    Inherits clsDBInteractionBase

    Private m_bAktiv As SqlTypes.SqlBoolean
    Private m_bFreigegeben As SqlTypes.SqlBoolean
    Private m_daFragabe_am As SqlTypes.SqlDateTime
    Private m_daUebernahme_produktion As SqlTypes.SqlDateTime
    Private m_daMutiert_am As SqlTypes.SqlDateTime
    Private m_blobVorlage As SqlTypes.SqlBinary
    Private m_iFreigabe_durch As SqlTypes.SqlInt32
    ''' <summary>
    ''' Key of the row; it is the only value Delete and SelectOne send, so it must be set before
    ''' those calls.
    ''' </summary>
    Private m_iOffice_vorlage_dateinr As SqlTypes.SqlInt32
    Private m_iOffice_vorlagenr As SqlTypes.SqlInt32
    Private m_iMutierer As SqlTypes.SqlInt32
    Private m_sDateiname As SqlTypes.SqlString
    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Function Insert() As Boolean
        Dim sqlCmdEx As SqlClient.SqlCommand = New SqlClient.SqlCommand
        sqlCmdEx.CommandText = "dbo.[pr_Office_Vorlage_Datei_Insert]"
        sqlCmdEx.CommandType = CommandType.StoredProcedure
        sqlCmdEx.Connection = m_scoMainConnection
        Try

            ' Insert sends the key as an input, so the caller supplies it rather than receiving it
            ' back from the procedure.
            sqlCmdEx.Parameters.Add(New SqlClient.SqlParameter("@ioffice_vorlage_dateinr", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iOffice_vorlage_dateinr))
            sqlCmdEx.Parameters.Add(New SqlClient.SqlParameter("@ioffice_vorlagenr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iOffice_vorlagenr))
            ' The Image parameter's size comes from the blob length, and a NULL blob gives size 0;
            ' for example a 2048-byte document gives a size of 2048.
            Dim iLengthblobVorlage As Integer = 0
            If m_blobVorlage.IsNull = False Then
                iLengthblobVorlage = m_blobVorlage.Length
            End If
            sqlCmdEx.Parameters.Add(New SqlClient.SqlParameter("@blobvorlage", SqlDbType.Image, iLengthblobVorlage, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_blobVorlage))
            sqlCmdEx.Parameters.Add(New SqlClient.SqlParameter("@baktiv", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bAktiv))
            sqlCmdEx.Parameters.Add(New SqlClient.SqlParameter("@damutiert_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daMutiert_am))
            sqlCmdEx.Parameters.Add(New SqlClient.SqlParameter("@imutierer", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iMutierer))
            sqlCmdEx.Parameters.Add(New SqlClient.SqlParameter("@bfreigegeben", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bFreigegeben))
            sqlCmdEx.Parameters.Add(New SqlClient.SqlParameter("@dafragabe_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daFragabe_am))
            sqlCmdEx.Parameters.Add(New SqlClient.SqlParameter("@ifreigabe_durch", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iFreigabe_durch))
            sqlCmdEx.Parameters.Add(New SqlClient.SqlParameter("@dauebernahme_produktion", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daUebernahme_produktion))
            sqlCmdEx.Parameters.Add(New SqlClient.SqlParameter("@sdateiname", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sDateiname))
            ' The error code is declared as Output, so the value taken from m_iErrorCode here is
            ' only a placeholder; the procedure's value is read back after execution.
            sqlCmdEx.Parameters.Add(New SqlClient.SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))
            ' A locally created connection must be opened here because nothing else opens it. A
            ' shared connection is assumed to be open already, and the command is attached to the
            ' provider's transaction when one is pending, so this write commits or rolls back
            ' together with the other work in that transaction.
            If m_bMainConnectionIsCreatedLocal Then
                m_scoMainConnection.Open()
            Else
                If m_cpMainConnectionProvider.bIsTransactionPending Then
                    sqlCmdEx.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If
            sqlCmdEx.ExecuteNonQuery()
            ' Output parameters are only filled after execution, so this read has to follow
            ' ExecuteNonQuery.
            m_iErrorCode = CType(sqlCmdEx.Parameters.Item("@iErrorCode").Value, SqlTypes.SqlInt32)
            ' Any result other than 0 fails the call, for example 1. SqlInt32.Equals also returns
            ' False when the code comes back NULL, so a NULL code fails the call too.
            If m_iErrorCode.Equals(New SqlTypes.SqlInt32(0)) = False Then
                Throw New Exception("Stored Procedure 'pr_Office_Vorlage_Datei_Insert' reported the ErrorCode: " & m_iErrorCode.ToString)
            End If
            ' The method never returns False. Success is True, and every failure ends in an
            ' exception.
            Return True
        Catch ex As Exception
            Throw New Exception("clsOffice_Vorlage_Datei::Insert::Error occured.", ex)
        Finally
            If m_bMainConnectionIsCreatedLocal Then
                m_scoMainConnection.Close()
            End If
            sqlCmdEx.Dispose()
        End Try
    End Function


    ''' <summary>
    ''' Sends the same full parameter set as Insert, with the key picking the row to change. Fields
    ''' that were never set or were set to NULL are sent as NULL like all the others, so callers
    ''' usually load the row with SelectOne first and then change only the fields they need.
    ''' </summary>
    Public Overrides Function Update() As Boolean
        Dim sqlCmdEx As SqlClient.SqlCommand = New SqlClient.SqlCommand
        sqlCmdEx.CommandText = "dbo.[pr_Office_Vorlage_Datei_Update]"
        sqlCmdEx.CommandType = CommandType.StoredProcedure
        sqlCmdEx.Connection = m_scoMainConnection
        Try
            ' Only the key is marked as not nullable. The flag does not stop a NULL value from
            ' being sent, so the key still has to be set before the call.
            sqlCmdEx.Parameters.Add(New SqlClient.SqlParameter("@ioffice_vorlage_dateinr", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iOffice_vorlage_dateinr))
            sqlCmdEx.Parameters.Add(New SqlClient.SqlParameter("@ioffice_vorlagenr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iOffice_vorlagenr))
            ' Same size rule as Insert: the blob length, or 0 when the blob is NULL.
            Dim iLengthblobVorlage As Integer = 0
            If m_blobVorlage.IsNull = False Then
                iLengthblobVorlage = m_blobVorlage.Length
            End If
            sqlCmdEx.Parameters.Add(New SqlClient.SqlParameter("@blobvorlage", SqlDbType.Image, iLengthblobVorlage, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_blobVorlage))
            sqlCmdEx.Parameters.Add(New SqlClient.SqlParameter("@baktiv", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bAktiv))
            sqlCmdEx.Parameters.Add(New SqlClient.SqlParameter("@damutiert_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daMutiert_am))
            sqlCmdEx.Parameters.Add(New SqlClient.SqlParameter("@imutierer", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iMutierer))
            sqlCmdEx.Parameters.Add(New SqlClient.SqlParameter("@bfreigegeben", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bFreigegeben))
            sqlCmdEx.Parameters.Add(New SqlClient.SqlParameter("@dafragabe_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daFragabe_am))
            sqlCmdEx.Parameters.Add(New SqlClient.SqlParameter("@ifreigabe_durch", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iFreigabe_durch))
            sqlCmdEx.Parameters.Add(New SqlClient.SqlParameter("@dauebernahme_produktion", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daUebernahme_produktion))
            sqlCmdEx.Parameters.Add(New SqlClient.SqlParameter("@sdateiname", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sDateiname))
            sqlCmdEx.Parameters.Add(New SqlClient.SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))
            If m_bMainConnectionIsCreatedLocal Then
                m_scoMainConnection.Open()
            Else
                If m_cpMainConnectionProvider.bIsTransactionPending Then
                    sqlCmdEx.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If
            ' Connection handling and error-code checking match Insert: the code is read after
            ' execution and any value other than 0 is thrown and then wrapped.
            sqlCmdEx.ExecuteNonQuery()
            m_iErrorCode = CType(sqlCmdEx.Parameters.Item("@iErrorCode").Value, SqlTypes.SqlInt32)
            If m_iErrorCode.Equals(New SqlTypes.SqlInt32(0)) = False Then
                Throw New Exception("Stored Procedure 'pr_Office_Vorlage_Datei_Update' reported the ErrorCode: " & m_iErrorCode.ToString)
            End If
            Return True
        Catch ex As Exception
            Throw New Exception("clsOffice_Vorlage_Datei::Update::Error occured.", ex)
        Finally
            If m_bMainConnectionIsCreatedLocal Then
                m_scoMainConnection.Close()
            End If
            sqlCmdEx.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Removes the row identified only by m_iOffice_vorlage_dateinr. None of the other fields are
    ''' sent or cleared, so they keep their values after the row is deleted.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim sqlCmdEx As SqlClient.SqlCommand = New SqlClient.SqlCommand
        sqlCmdEx.CommandText = "dbo.[pr_Office_Vorlage_Datei_Delete]"
        sqlCmdEx.CommandType = CommandType.StoredProcedure
        sqlCmdEx.Connection = m_scoMainConnection
        Try
            sqlCmdEx.Parameters.Add(New SqlClient.SqlParameter("@ioffice_vorlage_dateinr", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iOffice_vorlage_dateinr))
            sqlCmdEx.Parameters.Add(New SqlClient.SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))
            If m_bMainConnectionIsCreatedLocal Then
                m_scoMainConnection.Open()
            Else
                If m_cpMainConnectionProvider.bIsTransactionPending Then
                    sqlCmdEx.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If
            sqlCmdEx.ExecuteNonQuery()
            m_iErrorCode = CType(sqlCmdEx.Parameters.Item("@iErrorCode").Value, SqlTypes.SqlInt32)
            If m_iErrorCode.Equals(New SqlTypes.SqlInt32(0)) = False Then
                Throw New Exception("Stored Procedure 'pr_Office_Vorlage_Datei_Delete' reported the ErrorCode: " & m_iErrorCode.ToString)
            End If
            Return True
        Catch ex As Exception
            Throw New Exception("clsOffice_Vorlage_Datei::Delete::Error occured.", ex)
        Finally
            If m_bMainConnectionIsCreatedLocal Then
                m_scoMainConnection.Close()
            End If
            sqlCmdEx.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Loads the row identified by the key through a data adapter, copies the first returned row
    ''' into the fields, and returns the filled table to the caller.
    ''' </summary>
    Public Overrides Function SelectOne() As DataTable
        Dim sqlCmdEx As SqlClient.SqlCommand = New SqlClient.SqlCommand
        sqlCmdEx.CommandText = "dbo.[pr_Office_Vorlage_Datei_SelectOne]"
        sqlCmdEx.CommandType = CommandType.StoredProcedure
        Dim dataTabResult As DataTable
        dataTabResult = New DataTable("Office_Vorlage_Datei")
        Dim sqlDataAdapter As SqlClient.SqlDataAdapter
        ' The adapter wraps the same command object, so the parameters and transaction set on
        ' sqlCmdEx below are the ones Fill uses.
        sqlDataAdapter = New SqlClient.SqlDataAdapter(sqlCmdEx)
        sqlCmdEx.Connection = m_scoMainConnection

        Try
            sqlCmdEx.Parameters.Add(New SqlClient.SqlParameter("@ioffice_vorlage_dateinr", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iOffice_vorlage_dateinr))
            sqlCmdEx.Parameters.Add(New SqlClient.SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))
            ' Because a local connection is already open when Fill runs, Fill leaves it open and
            ' the Finally block closes it. Fill only opens and closes a connection itself when it
            ' finds it closed.
            If m_bMainConnectionIsCreatedLocal Then
                m_scoMainConnection.Open()
            Else
                If m_cpMainConnectionProvider.bIsTransactionPending Then
                    sqlCmdEx.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If
            ' Fill reads the whole result set first. The output error code is only available after
            ' that, which is why it is read on the next line.
            sqlDataAdapter.Fill(dataTabResult)
            m_iErrorCode = CType(sqlCmdEx.Parameters.Item("@iErrorCode").Value, SqlTypes.SqlInt32)
            If m_iErrorCode.Equals(New SqlTypes.SqlInt32(0)) = False Then
                Throw New Exception("Stored Procedure 'pr_Office_Vorlage_Datei_SelectOne' reported the ErrorCode: " & m_iErrorCode.ToString)
            End If
            ' When no row matches, the fields keep their earlier values and an empty table is
            ' returned with no error. The caller has to check Rows.Count to tell that no row
            ' matched. If several rows came back, only the first would be used.
            If dataTabResult.Rows.Count > 0 Then
                ' The key column is converted without a DBNull check, which relies on the key
                ' never being NULL in the table.
                m_iOffice_vorlage_dateinr = CInt(dataTabResult.Rows(0).Item("office_vorlage_dateinr"))
                ' Each nullable column is copied as the matching SqlTypes Null rather than left
                ' unchanged, so a NULL in the database replaces whatever value the field held
                ' before.
                If dataTabResult.Rows(0).Item("office_vorlagenr") Is DBNull.Value Then
                    m_iOffice_vorlagenr = SqlTypes.SqlInt32.Null
                Else
                    m_iOffice_vorlagenr = CInt(dataTabResult.Rows(0).Item("office_vorlagenr"))
                End If
                If dataTabResult.Rows(0).Item("vorlage") Is DBNull.Value Then
                    m_blobVorlage = SqlTypes.SqlBinary.Null
                Else
                    ' The byte array converts implicitly to SqlBinary, so the length used by
                    ' Insert and Update later reflects the loaded document.
                    m_blobVorlage = CType(dataTabResult.Rows(0).Item("vorlage"), Byte())
                End If
                If dataTabResult.Rows(0).Item("aktiv") Is DBNull.Value Then
                    m_bAktiv = SqlTypes.SqlBoolean.Null
                Else
                    m_bAktiv = CBool(dataTabResult.Rows(0).Item("aktiv"))
                End If
                If dataTabResult.Rows(0).Item("mutiert_am") Is DBNull.Value Then
                    m_daMutiert_am = SqlTypes.SqlDateTime.Null
                Else
                    m_daMutiert_am = CDate(dataTabResult.Rows(0).Item("mutiert_am"))
                End If
                If dataTabResult.Rows(0).Item("mutierer") Is DBNull.Value Then
                    m_iMutierer = SqlTypes.SqlInt32.Null
                Else
                    m_iMutierer = CInt(dataTabResult.Rows(0).Item("mutierer"))
                End If
                If dataTabResult.Rows(0).Item("freigegeben") Is DBNull.Value Then
                    m_bFreigegeben = SqlTypes.SqlBoolean.Null
                Else
                    m_bFreigegeben = CBool(dataTabResult.Rows(0).Item("freigegeben"))
                End If
                ' The column name fragabe_am matches the field and property named daFragabe_am.
                If dataTabResult.Rows(0).Item("fragabe_am") Is DBNull.Value Then
                    m_daFragabe_am = SqlTypes.SqlDateTime.Null
                Else
                    m_daFragabe_am = CDate(dataTabResult.Rows(0).Item("fragabe_am"))
                End If
                If dataTabResult.Rows(0).Item("freigabe_durch") Is DBNull.Value Then
                    m_iFreigabe_durch = SqlTypes.SqlInt32.Null
                Else
                    m_iFreigabe_durch = CInt(dataTabResult.Rows(0).Item("freigabe_durch"))
                End If
                If dataTabResult.Rows(0).Item("uebernahme_produktion") Is DBNull.Value Then
                    m_daUebernahme_produktion = SqlTypes.SqlDateTime.Null
                Else
                    m_daUebernahme_produktion = CDate(dataTabResult.Rows(0).Item("uebernahme_produktion"))
                End If
                If dataTabResult.Rows(0).Item("dateiname") Is DBNull.Value Then
                    m_sDateiname = SqlTypes.SqlString.Null
                Else
                    m_sDateiname = CStr(dataTabResult.Rows(0).Item("dateiname"))
                End If
            End If

            ' The returned table holds every column of the result, including any the fields do not
            ' cover.
            Return dataTabResult
        Catch ex As Exception
            Throw New Exception("clsOffice_Vorlage_Datei::SelectOne::Error occured.", ex)
        Finally
            If m_bMainConnectionIsCreatedLocal Then
                m_scoMainConnection.Close()
            End If
            sqlCmdEx.Dispose()
            ' The adapter is disposed together with the command. The returned DataTable does not
            ' depend on either of them.
            sqlDataAdapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns all rows of the table. No key is sent, and no field of this object is read or
    ''' changed apart from the inherited error code.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim sqlCmdEx As SqlClient.SqlCommand = New SqlClient.SqlCommand
        sqlCmdEx.CommandText = "dbo.[pr_Office_Vorlage_Datei_SelectAll]"
        sqlCmdEx.CommandType = CommandType.StoredProcedure
        Dim dataTabResult As DataTable
        dataTabResult = New DataTable("Office_Vorlage_Datei")
        Dim sqlDataAdapter As SqlClient.SqlDataAdapter
        sqlDataAdapter = New SqlClient.SqlDataAdapter(sqlCmdEx)
        sqlCmdEx.Connection = m_scoMainConnection

        Try
            sqlCmdEx.Parameters.Add(New SqlClient.SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))
            If m_bMainConnectionIsCreatedLocal Then
                m_scoMainConnection.Open()
            Else
                If m_cpMainConnectionProvider.bIsTransactionPending Then
                    sqlCmdEx.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If
            ' Same ordering as SelectOne: Fill has to finish before the output error code can be
            ' read.
            sqlDataAdapter.Fill(dataTabResult)
            m_iErrorCode = CType(sqlCmdEx.Parameters.Item("@iErrorCode").Value, SqlTypes.SqlInt32)
            If m_iErrorCode.Equals(New SqlTypes.SqlInt32(0)) = False Then
                Throw New Exception("Stored Procedure 'pr_Office_Vorlage_Datei_SelectAll' reported the ErrorCode: " & m_iErrorCode.ToString)
            End If

            ' An empty table is a valid result and does not raise an error.
            Return dataTabResult
        Catch ex As Exception
            Throw New Exception("clsOffice_Vorlage_Datei::SelectAll::Error occured.", ex)
        Finally
            If m_bMainConnectionIsCreatedLocal Then
                m_scoMainConnection.Close()
            End If
            sqlCmdEx.Dispose()
            sqlDataAdapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Only property whose setter checks its input. It keeps the key non-NULL when it is assigned
    ''' here, but a key that is never assigned stays NULL.
    ''' </summary>
    Public Property iOffice_vorlage_dateinr() As SqlTypes.SqlInt32
        Get
            Return m_iOffice_vorlage_dateinr
        End Get
        Set(ByVal Value As SqlTypes.SqlInt32)
            If Value.IsNull Then
                ' A NULL key is rejected with ArgumentOutOfRangeException, and the previous value
                ' is kept.
                Throw New ArgumentOutOfRangeException("iOffice_vorlage_dateinr", "iOffice_vorlage_dateinr can't be NULL")
            Else
                m_iOffice_vorlage_dateinr = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' From here on the setters accept any value, including NULL. A NULL is sent to the procedures
    ''' as-is by Insert and Update.
    ''' </summary>
    Public Property iOffice_vorlagenr() As SqlTypes.SqlInt32
        Get
            Return m_iOffice_vorlagenr
        End Get
        Set(ByVal Value As SqlTypes.SqlInt32)
            m_iOffice_vorlagenr = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds the stored template document as raw bytes. Its length decides the Image parameter size
    ''' in Insert and Update.
    ''' </summary>
    Public Property blobVorlage() As SqlTypes.SqlBinary
        Get
            Return m_blobVorlage
        End Get
        Set(ByVal Value As SqlTypes.SqlBinary)
            m_blobVorlage = Value
        End Set
    End Property

    Public Property bAktiv() As SqlTypes.SqlBoolean
        Get
            Return m_bAktiv
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            m_bAktiv = Value
        End Set
    End Property

    Public Property daMutiert_am() As SqlTypes.SqlDateTime
        Get
            Return m_daMutiert_am
        End Get
        Set(ByVal Value As SqlTypes.SqlDateTime)
            m_daMutiert_am = Value
        End Set
    End Property

    Public Property iMutierer() As SqlTypes.SqlInt32
        Get
            Return m_iMutierer
        End Get
        Set(ByVal Value As SqlTypes.SqlInt32)
            m_iMutierer = Value
        End Set
    End Property

    Public Property bFreigegeben() As SqlTypes.SqlBoolean
        Get
            Return m_bFreigegeben
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            m_bFreigegeben = Value
        End Set
    End Property

    Public Property daFragabe_am() As SqlTypes.SqlDateTime
        Get
            Return m_daFragabe_am
        End Get
        Set(ByVal Value As SqlTypes.SqlDateTime)
            m_daFragabe_am = Value
        End Set
    End Property

    Public Property iFreigabe_durch() As SqlTypes.SqlInt32
        Get
            Return m_iFreigabe_durch
        End Get
        Set(ByVal Value As SqlTypes.SqlInt32)
            m_iFreigabe_durch = Value
        End Set
    End Property

    Public Property daUebernahme_produktion() As SqlTypes.SqlDateTime
        Get
            Return m_daUebernahme_produktion
        End Get
        Set(ByVal Value As SqlTypes.SqlDateTime)
            m_daUebernahme_produktion = Value
        End Set
    End Property

    ''' <summary>
    ''' Passed to the procedures as VarChar with a declared size of 255.
    ''' </summary>
    Public Property sDateiname() As SqlTypes.SqlString
        Get
            Return m_sDateiname
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            m_sDateiname = Value
        End Set
    End Property
End Class
End Namespace
