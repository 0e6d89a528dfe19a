' Runs two stored-procedure reads keyed by a document type number and returns each result as a
' DataTable named "vorlagenfeld". Both methods follow the same sequence: build the command, bind
' the input number and an @iErrorCode output, open the inherited main connection only when it was
' created locally or else enlist in the provider's pending transaction, fill the table, then turn
' a nonzero error code into an exception. Connection, provider and error code come from the
' inherited base class, and the error code field is overwritten by each call.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Namespace edokadb
Public Class clsMyDokumentDaten
    Inherits EDKB14WS.edokadb.clsVorlagenfeld

    Public Sub New()

    End Sub
    Public Function SelectTestdata(ByVal dokumenttypnr As Int64) As DataTable


        Dim cmdObj As New SqlCommand
        cmdObj.CommandText = "dbo.[temp_sp_vorlagenfeld_Select]"
        cmdObj.CommandType = CommandType.StoredProcedure

        Dim oDataTable As New DataTable("vorlagenfeld")
        Dim oAdapter As New SqlDataAdapter(cmdObj)

        cmdObj.Connection = m_scoMainConnection

        Try

            ' The Int64 argument is sent as a 4-byte SQL int, so only values within the Int32
            ' range can be passed.
            cmdObj.Parameters.Add(New SqlParameter("@dokumenttypnr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, dokumenttypnr))
            cmdObj.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

            If m_bMainConnectionIsCreatedLocal Then
                m_scoMainConnection.Open()
            Else
                ' SqlCommand refuses to run on a connection with a pending local transaction
                ' unless that transaction is set on the command, so it is copied from the provider
                ' here.
                If m_cpMainConnectionProvider.bIsTransactionPending Then
                    cmdObj.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If

            ' Fill reads every row and closes its reader, and output parameters only hold their
            ' values after that, so @iErrorCode is read afterwards.
            oAdapter.Fill(oDataTable)

            m_iErrorCode = CType(cmdObj.Parameters("@iErrorCode").Value, SqlInt32)

            ' Any value other than 0 counts as failure, and the table already filled is then
            ' discarded.
            If Not m_iErrorCode.Equals(New SqlInt32(0)) Then
                Throw New System.Exception("Stored Procedure 'pr_vorlagenfeld_SelectAll' reported the ErrorCode: " _
                    & m_iErrorCode.ToString)
            End If

            Return oDataTable


        Catch objException As System.Exception
            ' Every failure, including the error-code exception above, leaves as a new exception
            ' with the original kept as its inner exception.
            Throw New System.Exception("clsVorlagenfeld::SelectAll::Error occured.", objException)
        Finally

            ' A provider-owned connection is left open for its owner, while command and adapter
            ' are disposed in every case.
            If m_bMainConnectionIsCreatedLocal Then
                m_scoMainConnection.Close()
            End If
            cmdObj.Dispose()
            oAdapter.Dispose()

        End Try
    End Function

    ''' <summary>
    ''' Same flow as SelectTestdata against the macro procedure; the returned table carries the same
    ''' name and the wrapped error message appends the inner message.
    ''' </summary>
    Public Function Select_IDVMakros(ByVal dokumenttypnr As Int64) As DataTable


        Dim cmdObj As New SqlCommand
        cmdObj.CommandText = "dbo.[sp_idvmakros_Select]"
        cmdObj.CommandType = CommandType.StoredProcedure

        Dim oDataTable As New DataTable("vorlagenfeld")
        Dim oAdapter As New SqlDataAdapter(cmdObj)

        cmdObj.Connection = m_scoMainConnection

        Try

            cmdObj.Parameters.Add(New SqlParameter("@dokumenttypnr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, dokumenttypnr))
            cmdObj.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

            If m_bMainConnectionIsCreatedLocal Then
                m_scoMainConnection.Open()
            Else
                If m_cpMainConnectionProvider.bIsTransactionPending Then
                    cmdObj.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If

            oAdapter.Fill(oDataTable)

            m_iErrorCode = CType(cmdObj.Parameters("@iErrorCode").Value, SqlInt32)

            If Not m_iErrorCode.Equals(New SqlInt32(0)) Then
                Throw New System.Exception("Stored Procedure 'sp_idvmakros_select' reported the ErrorCode: " _
                    & m_iErrorCode.ToString)
            End If

            Return oDataTable


        Catch objException As System.Exception
            Throw New System.Exception("sp_idvmakros_select::SelectAll::Error occured." & objException.Message, objException)
        Finally

            If m_bMainConnectionIsCreatedLocal Then
                m_scoMainConnection.Close()
            End If
            cmdObj.Dispose()
            oAdapter.Dispose()

        End Try
    End Function
End Class
End Namespace
