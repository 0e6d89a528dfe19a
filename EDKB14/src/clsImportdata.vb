''' <summary>
''' Writes a one-row XML index file for a PDF, using edkb08struktur.xml as the table layout, then
''' moves the PDF and the index file into the target directory. Importdaten_erstellen stores its
''' arguments in fields that generate_indexdata reads, so those fields must be set before the index
''' is built.
''' </summary>
Public Class clsImportdata

    Private Importdata As New DataSet
    Private m_partnernr As Integer
    Private m_dokumenttypnr As Integer
    Private m_dsrfilename As String
    Private m_indexfilename As String
    Private m_dokumentid As String
    Private m_blkunde As Int32


    Public Function Importdaten_erstellen(ByVal partnernr As Integer, ByVal dokumenttypnr As Integer, ByVal DSRFilename As String, ByVal indexfilename As String, ByVal edkb08dir As String, ByVal dokumentid As String, ByVal blkunde As Int32) As Boolean

        ' Clearing first keeps tables from earlier calls from piling up, since the same DataSet is
        ' reused.
        Importdata.Tables.Clear()
        Importdata.ReadXml(ApplicationPath() & "edkb08struktur.xml")
        Importdata.Tables(0).Columns.Add("dokumentid")
        Importdata.Tables(0).Columns.Add("blkunde")


        m_partnernr = partnernr
        m_dokumenttypnr = dokumenttypnr
        m_dsrfilename = DSRFilename
        m_indexfilename = indexfilename
        m_dokumentid = dokumentid
        m_blkunde = blkunde

        If generate_indexdata() Then
            Dim Pos As Integer
            Dim pfad As String
            pfad = DSRFilename
            ' LastIndexOf gives -1 when there is no backslash, so Substring(0) keeps the whole
            ' string; e.g. C:\in\a.pdf gives a.pdf. That name is appended directly to edkb08dir,
            ' which therefore needs its own trailing separator.
            Pos = pfad.LastIndexOf("\")
            Dim filename As String
            filename = pfad.Substring(Pos + 1)
            System.IO.File.Move(DSRFilename, edkb08dir & filename)
            pfad = indexfilename
            Pos = pfad.LastIndexOf("\")
            filename = pfad.Substring(Pos + 1)
            System.IO.File.Move(indexfilename, edkb08dir & filename)
            Return True
        End If
        Return False
    End Function


    ''' <summary>
    ''' Any exception yields False, which keeps Importdaten_erstellen from moving either file.
    ''' </summary>
    Public Function generate_indexdata() As Object

        Try
            Dim dr As DataRow
            Dim didx As Integer = 0

            dr = Importdata.Tables(0).NewRow

            Try
                ' Blanks the first 40 columns; the empty Catch stops the loop silently if the
                ' template has fewer.
                Do Until didx >= 40
                    dr(didx) = ""
                    didx += 1
                Loop
            Catch ex As Exception
            End Try

            dr("Funktion") = "ADD"
            dr("PARTNERNR") = m_partnernr.ToString
            dr("Dokumenttypnr") = m_dokumenttypnr.ToString

            Dim Pos As Integer
            Dim pfad As String
            pfad = m_dsrfilename
            Pos = pfad.LastIndexOf("\")

            Dim filename As String = pfad.Substring(Pos + 1)
            dr("dateiname") = filename
            dr("Dateiformat") = "PDF"
            dr("Archivdatum") = Now.ToString
            dr("Ersteller") = "9998"
            dr("HERKUNFTSAPPLIKATION") = "EDKB14"
            dr("Dokumentid") = m_dokumentid
            ' Only -1 marks the row with 1; any other value, including 1, leaves BLKunde empty.
            If m_blkunde = -1 Then
                dr("BLKunde") = "1"
            Else
                dr("BLKunde") = ""
            End If
            Importdata.Tables(0).Rows.Add(dr)
            ' Removes whichever row is first, so the new row survives only if the template
            ' supplied a row ahead of it; AcceptChanges makes the deletion final before WriteXml.
            Importdata.Tables(0).Rows(0).Delete()
            Importdata.Tables(0).AcceptChanges()
            Importdata.WriteXml(m_indexfilename)

            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

End Class
