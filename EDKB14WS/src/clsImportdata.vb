''' <summary>
''' Builds one index record for a PDF from a structure file, writes it as an XML index file, and
''' then moves the PDF and the index file into a target directory. Importdaten_erstellen copies its
''' arguments into the m_ fields and calls generate_indexdata, which reads those fields and the
''' Importdata schema. The files are moved only after the index was written. Any failure is returned
''' as False, not thrown.
''' </summary>
Public Class clsImportdata

    ''' <summary>
    ''' Reused on every call; its tables are cleared and reloaded at the start of each import.
    ''' </summary>
    Dim Importdata As New DataSet

    Dim m_partnernr As Integer
    Dim m_dokumenttypnr As Integer
    Dim m_dsrfilename As String
    Dim m_indexfilename As String
	Dim m_dokumentid As String
    Dim m_blkunde As Integer


    Public Function Importdaten_erstellen(ByVal partnernr As Integer, ByVal dokumenttypnr As Integer, ByVal DSRFilename As String, ByVal indexfilename As String, ByVal edkb08dir As String, ByVal dokumentid As String, ByVal blkunde As Boolean) As Boolean

        Globals.LogEntry.Writelog(Log.Logtype.Debug, "Importdaten:")
        Globals.LogEntry.Writelog(Log.Logtype.Debug, "Partner:" & partnernr.ToString)
        Globals.LogEntry.Writelog(Log.Logtype.Debug, "Doktype:" & dokumenttypnr.ToString)
        Globals.LogEntry.Writelog(Log.Logtype.Debug, "DSRFile:" & DSRFilename)
        Globals.LogEntry.Writelog(Log.Logtype.Debug, "Indexfile:" & indexfilename)
        Globals.LogEntry.Writelog(Log.Logtype.Debug, "EDKB08Dir" & edkb08dir)
		Globals.LogEntry.Writelog(Log.Logtype.Debug, "Dokumentid:" & dokumentid)
        Globals.LogEntry.Writelog(Log.Logtype.Debug, "BLKunde:" & blkunde.ToString)

        Try
            'Indexdaten generieren und als XML Datei speichern
            Importdata.Tables.Clear()
            ' The structure file sits beside the entry assembly and supplies the columns of table
            ' 0.
            Importdata.ReadXml(Globals.ApplicationPath & "edkb08struktur.xml")
            Importdata.Tables(0).Columns.Add("dokumentid")
            Importdata.Tables(0).Columns.Add("blkunde")

            m_partnernr = partnernr
            m_dokumenttypnr = dokumenttypnr
            m_dsrfilename = DSRFilename
			Me.m_indexfilename = indexfilename
			Me.m_dokumentid = dokumentid

            ' The flag is stored as 1 or 0 so that generate_indexdata can write it as the text "1"
            ' or "0".
            If blkunde Then
                m_blkunde = 1
            Else
                m_blkunde = 0
            End If

            If Me.generate_indexdata Then
                'DSR und Indexdatei ist in DMS gelange und kann an EDKB08 übergebern werden
                Dim pfad As String
                Dim pos As Integer
                Dim dateiname As String


                ' The name after the last backslash is taken, e.g. "C:\out\a.pdf" gives "a.pdf",
                ' and it is appended directly to edkb08dir, so that directory string must end with
                ' a separator.
                pfad = DSRFilename
                pos = pfad.LastIndexOf("\")
                dateiname = pfad.Substring(pos + 1)
                System.IO.File.Move(DSRFilename, edkb08dir & dateiname)

                pfad = indexfilename
                pos = pfad.LastIndexOf("\")
                dateiname = pfad.Substring(pos + 1)
                System.IO.File.Move(indexfilename, edkb08dir & dateiname)

                Return True
            Else
                Return False
            End If


        Catch ex As Exception
            ' Errors from reading, indexing or moving are only logged at Debug level, and the
            ' caller sees only False.
            Globals.LogEntry.Writelog(Log.Logtype.Debug, "Importdaten generieren Fehler: " & ex.Message)
            Return False
        End Try

    End Function

    Public Function generate_indexdata()
        Try

            Dim col As Integer
            col = 0
            Dim dr As DataRow

            dr = Importdata.Tables(0).NewRow

            Try
                ' Blanks the first 40 columns; if the table has fewer, the exception is swallowed
                ' and the remaining fields are still set below.
                Do While col < 40
                    dr(col) = ""
                    col = col + 1
                Loop
            Catch
            End Try

            dr("Funktion") = "ADD"
            dr("PARTNERNR") = m_partnernr.ToString
            dr("Dokumenttypnr") = m_dokumenttypnr.ToString

            Dim pfad As String
            Dim pos As Integer
            Dim dateiname As String

            pfad = m_dsrfilename
            pos = pfad.LastIndexOf("\")
            dateiname = pfad.Substring(pos + 1)

            dr("dateiname") = dateiname

            dr("Dateiformat") = "PDF"
            dr("Archivdatum") = Now.ToString
            dr("Ersteller") = "EDKB14"
			dr("HERKUNFTSAPPLIKATION") = "EDKB14"
            dr("Dokumentid") = m_dokumentid

            If m_blkunde = 1 Then
                dr("BLKunde") = "1"
            Else
                dr("BLKunde") = "0"
            End If

            Importdata.Tables(0).Rows.Add(dr)
            ' Row 0 is deleted, so the new row survives only if the loaded structure already held
            ' a row in position 0.
            Importdata.Tables(0).Rows(0).Delete()
            ' AcceptChanges physically removes the deleted row, so it is not written to the index
            ' file.
            Importdata.Tables(0).AcceptChanges()

            Importdata.WriteXml(m_indexfilename)

            Return True
        Catch ex As Exception
            ' Any exception, such as a missing column name, yields False and nothing is moved.
            Return False
        End Try
    End Function

End Class
