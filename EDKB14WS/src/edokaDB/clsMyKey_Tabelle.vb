' Fetches a key for a named table by calling a stored procedure that returns it through an @dbkey
' output parameter. The call reuses the inherited connection handling: a locally created
' connection is opened and closed here, while a provider's connection is enlisted in its pending
' transaction. A nonzero @iErrorCode becomes an exception whose message is wrapped with the inner
' message.
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports EDKB14WS.edokadb
Namespace edokadb
Public Class clsMyKey_Tabelle
    Inherits clsKey_tabelle


    Public Function get_dbkey(ByVal Tablename As String) As Long

        Dim cmdObj As New SqlCommand
        cmdObj.CommandText = "dbo.[sp_get_dbkey]"
        cmdObj.CommandType = CommandType.StoredProcedure

        Dim lRet As Long
 

        cmdObj.Connection = m_scoMainConnection

        Try
            cmdObj.Parameters.Add(New SqlParameter("@Tablename", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Tablename))
            ' @dbkey is a 4-byte SQL int, so the returned key always fits in Long, and its initial
            ' value is not sent because the direction is Output.
            cmdObj.Parameters.Add(New SqlParameter("@dbkey", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, lRet))
            cmdObj.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

            If m_bMainConnectionIsCreatedLocal Then
                m_scoMainConnection.Open()
            Else
                If m_cpMainConnectionProvider.bIsTransactionPending Then
                    cmdObj.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If

            Try
                ' Any exception from this second Open, such as one raised when the connection is
                ' already open, is discarded, so execution continues with the connection as it is.
                cmdObj.Connection.Open()
            Catch ex As Exception

            Finally

            End Try


            cmdObj.ExecuteNonQuery()

            ' The Object value is converted to Long on assignment, so a DBNull key raises an
            ' exception that the outer Catch wraps.
            lRet = cmdObj.Parameters("@dbkey").Value

            m_iErrorCode = CType(cmdObj.Parameters("@iErrorCode").Value, SqlInt32)
            ' The provider's connection, and its pending transaction, stay with the provider.
            If m_bMainConnectionIsCreatedLocal Then cmdObj.Connection.Close()

            If Not m_iErrorCode.Equals(New SqlInt32(0)) Then
                Throw New System.Exception("Stored Procedure 'sp_get_dbkey' reported the ErrorCode: " _
                    & m_iErrorCode.ToString)
            End If

            Return lRet


        Catch objException As System.Exception
            Throw New System.Exception("clsKey_tabelle::get_dbkey::Error occured." & objException.Message, objException)
        Finally

            ' Closing a SqlConnection that is already closed does nothing, so this second Close
            ' after the one above is harmless.
            If m_bMainConnectionIsCreatedLocal Then
                m_scoMainConnection.Close()
            End If

            cmdObj.Dispose()

        End Try

    End Function

End Class
End Namespace
