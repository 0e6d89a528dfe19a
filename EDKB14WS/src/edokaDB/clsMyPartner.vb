Imports System.Data.SqlClient
Imports System.Data.SqlTypes

Namespace edokadb
''' <summary>
''' Customer queries over Globals.conn.scoDBConnection. Each method opens that connection itself and
''' closes it in Finally, so it must not already be open when a method is entered.
''' </summary>
Public Class clsMyPartner

    ''' <summary>
    ''' Runs sp_partner_search against dbo.partner with the caller's search text, count and function
    ''' code, and returns whatever rows the procedure yields. anzahl is passed through as text of at
    ''' most 10 characters; the method does no parsing or checking of it.
    ''' </summary>
    Public Function search_partner(ByVal query As String, ByVal anzahl As String, ByVal fnkt As Integer) As DataTable

        Dim cmdObj As New SqlCommand
        ' @table tells the procedure which table to search. Here it is always dbo.partner.
        Dim Tablename As String = "dbo.partner"
        cmdObj.CommandText = "dbo.[sp_partner_search]"
        cmdObj.CommandType = CommandType.StoredProcedure

        Dim oDataTable As New DataTable("partner")
        Dim oAdapter As New SqlDataAdapter(cmdObj)

        ' Every method in this class points its command at the one shared
        ' Globals.conn.scoDBConnection, so two of these calls must not overlap on that object.
        cmdObj.Connection = Globals.conn.scoDBConnection

        Try

            cmdObj.Parameters.Add(New SqlParameter("@query", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, query))
            cmdObj.Parameters.Add(New SqlParameter("@table", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, Tablename))
            ' The parameter Size cuts longer values: @anz keeps at most 10 characters, and @query
            ' and @table keep at most 255.
            cmdObj.Parameters.Add(New SqlParameter("@anz", SqlDbType.VarChar, 10, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, anzahl))
            ' fnkt is an Integer but is sent as VarChar of size 1, so it goes as its text cut to
            ' one character: 3 arrives as '3', while 12 arrives as '1' and -1 as '-'.
            cmdObj.Parameters.Add(New SqlParameter("@fnkt", SqlDbType.VarChar, 1, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, fnkt))

            cmdObj.Connection.Open()
            ' Because the connection was opened explicitly, Fill leaves it open after reading, and
            ' the Finally block is what closes it.
            oAdapter.Fill(oDataTable)
            ' Finally runs before the table reaches the caller; the table itself is not disposed
            ' and stays usable.
            Return oDataTable

        Catch objException As System.Exception
            Throw New System.Exception("clsMyPartner::sp_partner_search::Error occured." & objException.Message, objException)
        Finally
            ' Close also runs when Open or Fill failed; on a connection that is not open it has no
            ' effect.
            cmdObj.Connection.Close()
            cmdObj.Dispose()
            oAdapter.Dispose()

        End Try
    End Function
    Public Function search_doppelte_partner(ByVal query As String, ByVal table As String, ByVal fnkt As Integer) As DataTable
        Dim cmdObj As New SqlCommand
        cmdObj.CommandText = "dbo.[sp_partner_search]"
        cmdObj.CommandType = CommandType.StoredProcedure

        Dim oDataTable As New DataTable("partner")
        Dim oAdapter As New SqlDataAdapter(cmdObj)
        cmdObj.Connection = Globals.conn.scoDBConnection
        Try
            cmdObj.Parameters.Add(New SqlParameter("@query", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, query))
            cmdObj.Parameters.Add(New SqlParameter("@table", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, table))
            ' The constants 0 and 4 are converted to the text '0' and '4' because the parameters
            ' are VarChar; both fit within their sizes.
            cmdObj.Parameters.Add(New SqlParameter("@anz", SqlDbType.VarChar, 10, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, 0))
            cmdObj.Parameters.Add(New SqlParameter("@fnkt", SqlDbType.VarChar, 1, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, 4))

            cmdObj.Connection.Open()
            oAdapter.Fill(oDataTable)
            Return oDataTable

        Catch objException As System.Exception
            Throw New System.Exception("clsMyPartner::sp_partner_search::Error occured." & objException.Message, objException)
        Finally
            cmdObj.Connection.Close()
            cmdObj.Dispose()
            oAdapter.Dispose()

        End Try
    End Function
    ''' <summary>
    ''' Returns the detail rows for one customer number. nrpar00 is a string converted to Int when
    ''' the command runs, so non-numeric text fails there and surfaces as the wrapped exception.
    ''' </summary>
    Public Function Partner_Detail(ByVal nrpar00 As String) As DataTable

        Dim cmdObj As New SqlCommand
        Dim Tablename As String = "dbo.partner"
        cmdObj.CommandText = "dbo.[sp_partner_detail]"
        cmdObj.CommandType = CommandType.StoredProcedure

        Dim oDataTable As New DataTable("partner")
        Dim oAdapter As New SqlDataAdapter(cmdObj)

        cmdObj.Connection = Globals.conn.scoDBConnection

        Try

            cmdObj.Parameters.Add(New SqlParameter("@nrpar00", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, nrpar00))

            cmdObj.Connection.Open()
            oAdapter.Fill(oDataTable)
            Return oDataTable

        Catch objException As System.Exception
            Throw New System.Exception("clsMyPartner::sp_partner_detail::Error occured." & objException.Message, objException)
        Finally
            cmdObj.Connection.Close()
            cmdObj.Dispose()
            oAdapter.Dispose()

        End Try

    End Function
    ''' <summary>
    ''' Returns the sp_partner_vv rows for one customer number. It uses the same string-to-Int
    ''' conversion as Partner_Detail.
    ''' </summary>
    Public Function Partner_VV(ByVal nrpar00 As String) As DataTable

        Dim cmdObj As New SqlCommand
        Dim Tablename As String = "dbo.partner"
        cmdObj.CommandText = "dbo.[sp_partner_vv]"
        cmdObj.CommandType = CommandType.StoredProcedure

        Dim oDataTable As New DataTable("partner")
        Dim oAdapter As New SqlDataAdapter(cmdObj)

        cmdObj.Connection = Globals.conn.scoDBConnection

        Try

            cmdObj.Parameters.Add(New SqlParameter("@nrpar00", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, nrpar00))

            cmdObj.Connection.Open()
            oAdapter.Fill(oDataTable)
            Return oDataTable

        Catch objException As System.Exception
            Throw New System.Exception("clsMyPartner::sp_partner_vv::Error occured." & objException.Message, objException)
        Finally
            cmdObj.Connection.Close()
            cmdObj.Dispose()
            oAdapter.Dispose()

        End Try

    End Function
    Public Function Partner_Gebdat(ByVal nrpar00 As String) As String

        Dim cmdObj As New SqlCommand
        Dim Tablename As String = "dbo.partner"
        cmdObj.CommandText = "dbo.[sp_partner_gebdat]"
        cmdObj.CommandType = CommandType.StoredProcedure

        Dim oDataTable As New DataTable("partner")
        Dim oAdapter As New SqlDataAdapter(cmdObj)

        cmdObj.Connection = Globals.conn.scoDBConnection

        Try

            cmdObj.Parameters.Add(New SqlParameter("@nrpar00", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, nrpar00))
            ' As a pure output parameter its initial empty value is not sent; the result is
            ' limited to 255 characters by Size.
            cmdObj.Parameters.Add(New SqlParameter("@gebdat", SqlDbType.VarChar, 255, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, ""))

            cmdObj.Connection.Open()
            ' Fill only serves to execute the procedure. The rows are not used; the result comes
            ' from the output parameter.
            oAdapter.Fill(oDataTable)
            ' Output values are available only after the adapter has read and closed the result
            ' set, so this read must stay after Fill.
            Return cmdObj.Parameters("@gebdat").Value

        Catch objException As System.Exception
            Return ""
        Finally
            cmdObj.Connection.Close()
            cmdObj.Dispose()
            oAdapter.Dispose()
        End Try
    End Function
    Public Function Partner_Betreuer(ByVal nrpar00 As String) As String

        Dim cmdObj As New SqlCommand
        Dim Tablename As String = "dbo.partner"
        cmdObj.CommandText = "dbo.[sp_partner_betreuer]"
        cmdObj.CommandType = CommandType.StoredProcedure

        Dim oDataTable As New DataTable("partner")
        Dim oAdapter As New SqlDataAdapter(cmdObj)

        cmdObj.Connection = Globals.conn.scoDBConnection

        Try

            cmdObj.Parameters.Add(New SqlParameter("@nrpar00", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, nrpar00))
            cmdObj.Parameters.Add(New SqlParameter("@betreuer", SqlDbType.VarChar, 255, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, ""))

            cmdObj.Connection.Open()
            oAdapter.Fill(oDataTable)
            ' The Object value is converted to String on return; the Fill before it is what
            ' executes the procedure and makes the output available.
            Return cmdObj.Parameters("@betreuer").Value

        Catch objException As System.Exception
            Throw New System.Exception("clsMyPartner::sp_partner_vv::Error occured." & objException.Message, objException)
        Finally
            cmdObj.Connection.Close()
            cmdObj.Dispose()
            oAdapter.Dispose()
            ' Disposing the table does not affect the result, because only the output parameter's
            ' value is returned.
            oDataTable.Dispose()
        End Try
    End Function

End Class
End Namespace
