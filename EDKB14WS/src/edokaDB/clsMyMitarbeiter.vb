' Looks up employee rows by the number held in the xtgnummer property and publishes the result to
' shared global state. The caller sets xtgnummer first, and SelectWithTGNummer then binds it as
' @stgnummer, runs the stored procedure through the inherited connection handling, checks
' @iErrorCode, and stores the filled table in Globals.CurrentMitarbeiterdata before returning it.
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports EDKB14WS.edokadb

Namespace edokaDB
Public Class clsMyMitarbeiter
    Inherits EDKB14WS.edokadb.clsMitarbeiter

    ''' <summary>
    ''' Search value for SelectWithTGNummer, Nothing until the property is set.
    ''' </summary>
    Private m_xtgnummer As String

    Public Property xtgnummer() As String
        Get
            Return Me.m_xtgnummer
        End Get
        Set(ByVal Value As String)
            Me.m_xtgnummer = Value
        End Set
    End Property

    Public Function SelectWithTGNummer() As DataTable

        Dim cmdObj As New SqlCommand
        cmdObj.CommandText = "dbo.[sp_mitarbeiter_SelectWithTGNummer]"
        cmdObj.CommandType = CommandType.StoredProcedure

        Dim oDataTable As New DataTable("mitarbeiter")
        Dim oAdapter As New SqlDataAdapter(cmdObj)

        cmdObj.Connection = m_scoMainConnection

        Try

            ' The property value is sent as VarChar of up to 255 characters.
            cmdObj.Parameters.Add(New SqlParameter("@stgnummer", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_xtgnummer))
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
                Throw New System.Exception("Stored Procedure 'pr_mitarbeiter_SelectAllWithTGNummer' reported the ErrorCode: " _
                    & m_iErrorCode.ToString)
            End If
            ' The global is replaced only on success, so after any error it keeps the table from
            ' the previous successful call.
            Globals.CurrentMitarbeiterdata = oDataTable
            Return oDataTable


        Catch objException As System.Exception
            ' The error is shown in a message box, which waits for the user, before the wrapped
            ' exception is thrown.
            MsgBox(objException.Message)
            Throw New System.Exception("clsMitarbeiter::SelectWithTGNummer::Error occured." & objException.Message, objException)

        Finally

            ' Only a locally created connection is closed, and command and adapter are disposed
            ' whether the lookup succeeded or not.
            If m_bMainConnectionIsCreatedLocal Then
                m_scoMainConnection.Close()
            End If

            cmdObj.Dispose()
            oAdapter.Dispose()

        End Try

    End Function

End Class

End Namespace
