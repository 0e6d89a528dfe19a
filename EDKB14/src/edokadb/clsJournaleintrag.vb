' Maps one journal entry row to stored procedures: the four fields carry the row's values as
' SqlTypes, Insert, Update and Delete send them to the matching dbo.pr_Journaleintrag_ procedure,
' and SelectAll fills a DataTable from the select procedure. All four methods take the same path:
' build a stored-procedure command on m_scoMainConnection and add parameters from the fields. They
' open the connection themselves when m_bMainConnectionIsCreatedLocal is set, or else join the
' provider's pending transaction, then execute and check the @iErrorCode output. Insert writes the
' generated key back into m_iJournaleintragnr, which Update and Delete use, so an entry must be
' inserted or its key set before it can be changed or removed.
Imports System.Data.SqlClient
Imports System.Data
Imports System.Data.SqlTypes

Namespace edokadb

#Region " Class clsJournaleintrag "

    Public Class clsJournaleintrag


        Inherits clsDBInteractionBase


#Region " Member variables "
        ''' <summary>
        ''' Every field starts as SQL Null, the default of each SqlTypes structure, and is passed to
        ''' the procedures exactly as it stands.
        ''' </summary>
        Private m_daDatumzeit As System.Data.SqlTypes.SqlDateTime
        Private m_iJournalnr As System.Data.SqlTypes.SqlInt32
        ''' <summary>
        ''' Key of the entry, filled by Insert from the procedure's output and used by Update and
        ''' Delete as the only identifying input.
        ''' </summary>
        Private m_iJournaleintragnr As System.Data.SqlTypes.SqlInt32
        Private m_sEintrag As System.Data.SqlTypes.SqlString
#End Region     ' Member variables

#Region " clsJournaleinträge -  Public functions "
        ''' <summary>
        ''' Returns True or throws, never False: every failure, including a nonzero error code, ends
        ''' in the wrapping exception of the Catch.
        ''' </summary>
        Public Overrides Function Insert() As Boolean

            Dim cmdInsert As New SqlCommand
            ' - Identify the stored procedure to execute
            cmdInsert.CommandText = "dbo.[pr_Journaleintrag_Insert]"
            cmdInsert.CommandType = CommandType.StoredProcedure

            ' - Specify the connection to use
            cmdInsert.Connection = m_scoMainConnection

            Try
                ' - Specify the Parameters expected by the Stored Procedure
                cmdInsert.Parameters.Add(New SqlParameter("@ijournalnr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iJournalnr))
                ' For variable-length types SqlClient sends at most Size characters, so entry text
                ' beyond 2048 characters is cut off.
                cmdInsert.Parameters.Add(New SqlParameter("@seintrag", SqlDbType.VarChar, 2048, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sEintrag))
                cmdInsert.Parameters.Add(New SqlParameter("@dadatumzeit", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daDatumzeit))
                ' Output parameter: it starts with the current key, normally Null for a new entry,
                ' and receives the key the procedure returns.
                cmdInsert.Parameters.Add(New SqlParameter("@ijournaleintragnr", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iJournaleintragnr))
                cmdInsert.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

                ' - Open the connection if neccessary and execute the command
                ' -- Case 1: Connection was created locally
                If m_bMainConnectionIsCreatedLocal = True Then
                    ' -- Open the connection
                    m_scoMainConnection.Open()
                Else
                    ' A shared connection is neither opened nor closed here, so its owner must
                    ' already have it open. When that owner has a transaction running, the command
                    ' must be given it, because SqlClient rejects a command on a connection with a
                    ' pending transaction unless its Transaction is set.
                    If m_cpMainConnectionProvider.bIsTransactionPending = True Then
                        cmdInsert.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                    End If
                End If

                cmdInsert.ExecuteNonQuery()

                ' Output values exist only after execution, so both are read back here and not
                ' earlier.
                m_iJournaleintragnr = cmdInsert.Parameters("@ijournaleintragnr").Value
                m_iErrorCode = cmdInsert.Parameters("@iErrorCode").Value

                ' SqlInt32.Equals treats Null as unequal to 0, so a Null error code counts as a
                ' failure too: 0 passes, while 5 or Null throws.
                If m_iErrorCode.Equals(New SqlInt32(0)) = False Then
                    ' This Throw lies inside the Try, so the Catch below wraps it again; callers
                    ' get the Insert error exception with this message as its InnerException.
                    Throw New Exception("Stored Procedure 'pr_Journaleintrag_Insert' reported the ErrorCode: " & m_iErrorCode.ToString)
                End If

                Return True

            Catch SQLexc As Exception
                ' Catches Exception rather than SqlException, so connection, SQL and error-code
                ' failures all leave with this one outer message and the cause kept inside.
                Throw New Exception("clsJournaleintrag" & "::Insert::Error occured.", SQLexc)
            Finally
                ' - Close the connection if it was created in this function
                If m_bMainConnectionIsCreatedLocal = True Then
                    ' Only a locally created connection is closed, so a shared connection stays
                    ' open for the owner's further work or transaction.
                    m_scoMainConnection.Close()
                End If

                ' Disposing the command leaves the connection as it is; only the command and its
                ' parameters are released.
                cmdInsert.Dispose()
            End Try

        End Function


        ''' <summary>
        ''' Writes the current field values to the row keyed by m_iJournaleintragnr and returns True
        ''' or throws like Insert; apart from the error code nothing is read back.
        ''' </summary>
        Public Overrides Function Update() As Boolean

            Dim cmdUpdate As New SqlCommand
            ' - Identify the stored procedure to execute
            cmdUpdate.CommandText = "dbo.[pr_Journaleintrag_Update]"
            cmdUpdate.CommandType = CommandType.StoredProcedure

            ' - Specify the connection to use
            cmdUpdate.Connection = m_scoMainConnection

            Try
                ' - Specify the Parameters expected by the Stored Procedure
                cmdUpdate.Parameters.Add(New SqlParameter("@ijournaleintragnr", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iJournaleintragnr))
                cmdUpdate.Parameters.Add(New SqlParameter("@ijournalnr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iJournalnr))
                cmdUpdate.Parameters.Add(New SqlParameter("@seintrag", SqlDbType.VarChar, 2048, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sEintrag))
                cmdUpdate.Parameters.Add(New SqlParameter("@dadatumzeit", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daDatumzeit))
                cmdUpdate.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

                ' - Open the connection if neccessary and execute the command
                ' -- Case 1: Connection was created locally
                If m_bMainConnectionIsCreatedLocal = True Then
                    ' --- Open the connection
                    m_scoMainConnection.Open()
                Else
                    ' --- Connection not created locally
                    If m_cpMainConnectionProvider.bIsTransactionPending = True Then
                        ' --- A transaction is pending
                        cmdUpdate.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                    End If
                End If

                cmdUpdate.ExecuteNonQuery()

                ' Same rule as Insert: a nonzero or Null code throws, and the Catch wraps it
                ' again.
                m_iErrorCode = cmdUpdate.Parameters("@iErrorCode").Value

                If m_iErrorCode.Equals(New SqlInt32(0)) = False Then
                    Throw New Exception("Stored Procedure 'pr_Journaleintrag_Update' reported the ErrorCode: " & m_iErrorCode.ToString)
                End If

                Return True

            Catch SQLexc As Exception
                Throw New Exception("clsJournaleintrag" & "::Update::Error occured.", SQLexc)
            Finally
                ' - Close the connection if it was created in this function
                If m_bMainConnectionIsCreatedLocal = True Then
                    m_scoMainConnection.Close()
                End If

                cmdUpdate.Dispose()
            End Try

        End Function


        ''' <summary>
        ''' Removes the row keyed by m_iJournaleintragnr; the fields are not cleared afterwards and
        ''' keep their last values.
        ''' </summary>
        Public Overrides Function Delete() As Boolean

            Dim cmdDelete As New SqlCommand
            ' - Identify the stored procedure to execute
            cmdDelete.CommandText = "dbo.[pr_Journaleintrag_Delete]"
            cmdDelete.CommandType = CommandType.StoredProcedure

            ' - Specify the connection to use
            cmdDelete.Connection = m_scoMainConnection

            Try
                ' - Specify the Parameters expected by the Stored Procedure
                cmdDelete.Parameters.Add(New SqlParameter("@ijournaleintragnr", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iJournaleintragnr))
                cmdDelete.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

                ' - Open the connection if neccessary and execute the command
                ' -- Case 1: Connection was created locally
                If m_bMainConnectionIsCreatedLocal = True Then
                    ' --- Open the connection
                    m_scoMainConnection.Open()
                Else
                    ' --- Connection not created locally
                    If m_cpMainConnectionProvider.bIsTransactionPending = True Then
                        ' --- A transaction is pending
                        cmdDelete.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                    End If
                End If

                cmdDelete.ExecuteNonQuery()

                m_iErrorCode = cmdDelete.Parameters("@iErrorCode").Value

                If m_iErrorCode.Equals(New SqlInt32(0)) = False Then
                    Throw New Exception("Stored Procedure 'pr_Journaleintrag_Delete' reported the ErrorCode: " & m_iErrorCode.ToString)
                End If

                Return True

            Catch SQLexc As Exception
                Throw New Exception("clsJournaleintrag" & "::Delete::Error occured.", SQLexc)
            Finally
                ' - Close the connection if it was created in this function
                If m_bMainConnectionIsCreatedLocal = True Then
                    m_scoMainConnection.Close()
                End If

                cmdDelete.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Returns the procedure's result set as a new DataTable named Journaleintrag; of the
        ''' fields it writes only m_iErrorCode and leaves the rest unchanged.
        ''' </summary>
        Public Overrides Function SelectAll() As System.Data.DataTable

            Dim cmdSelectAll As New SqlCommand
            ' - Identify the stored procedure to execute
            cmdSelectAll.CommandText = "dbo.[pr_Journaleintrag_SelectAll]"
            cmdSelectAll.CommandType = CommandType.StoredProcedure

            Dim dtResults As New DataTable("Journaleintrag")
            ' The adapter wraps this same command object, so the Connection and Transaction
            ' assigned to cmdSelectAll below are the ones Fill uses.
            Dim daDataAdapter As New SqlDataAdapter(cmdSelectAll)

            ' - Specify the connection to use
            cmdSelectAll.Connection = m_scoMainConnection

            Try

                cmdSelectAll.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

                ' - Open the connection if neccessary and execute the command
                ' -- Case 1: Connection was created locally
                If m_bMainConnectionIsCreatedLocal = True Then
                    ' --- Open the connection
                    m_scoMainConnection.Open()
                Else
                    ' --- Connection not created locally
                    If m_cpMainConnectionProvider.bIsTransactionPending = True Then
                        ' --- A transaction is pending
                        cmdSelectAll.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                    End If

                End If


                ' Fill reads the whole result set and closes its reader before returning, which is
                ' what makes the @iErrorCode output readable on the next line.
                daDataAdapter.Fill(dtResults)


                m_iErrorCode = cmdSelectAll.Parameters("@iErrorCode").Value

                If m_iErrorCode.Equals(New SqlInt32(0)) = False Then
                    Throw New Exception("Stored Procedure 'pr_Journaleintrag_SelectAll' reported the ErrorCode: " & m_iErrorCode.ToString)
                End If

                Return dtResults

            Catch SQLexc As Exception
                Throw New Exception("clsJournaleintrag" & "::SelectAll::Error occured.", SQLexc)
            Finally
                ' - Close the connection if it was created in this function
                If m_bMainConnectionIsCreatedLocal = True Then
                    m_scoMainConnection.Close()
                End If

                cmdSelectAll.Dispose()
                ' Only the command and the adapter are disposed; the returned DataTable belongs to
                ' the caller.
                daDataAdapter.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' The only setter in this class that refuses Null, raising ArgumentOutOfRangeException;
        ''' the field can still be Null before it is set or Insert runs.
        ''' </summary>
        Public Property iJournaleintragnr() As System.Data.SqlTypes.SqlInt32
            Get
                Return m_iJournaleintragnr
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlInt32)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("iJournaleintragnr", "iJournaleintragnr can't be NULL")
                Else
                    m_iJournaleintragnr = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Accepts any value including Null, which the procedures then receive unchanged.
        ''' </summary>
        Public Property iJournalnr() As System.Data.SqlTypes.SqlInt32
            Get
                Return m_iJournalnr
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlInt32)
                m_iJournalnr = Value
            End Set
        End Property

        Public Property sEintrag() As System.Data.SqlTypes.SqlString
            Get
                Return m_sEintrag
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                m_sEintrag = Value
            End Set
        End Property

        Public Property daDatumzeit() As System.Data.SqlTypes.SqlDateTime
            Get
                Return m_daDatumzeit
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlDateTime)
                m_daDatumzeit = Value
            End Set
        End Property

#End Region  ' clsJournaleinträge - Public functions

    End Class

#End Region ' clsJournaleinträge Class

End Namespace
