' Turns Word XML tax reports found in a drop folder into archived PDF documents, one per file,
' while a configured time window is open. Main rescans the folder and calls Check_Files for each
' pass. A pass starts Word, handles up to a configured number of files, then quits Word and writes
' one journal row. For each file, the customer number is read from the text and resolved to a
' partner, the name placeholder is filled in, and the letter template is fetched. The report is
' then exported to PDF, merged with the letter through Acrobat and handed to clsImportdata, and
' the source is renamed to .done or .failed. File paths, the partner, the bank-held flag and the
' counters live in module fields that later steps read, so the steps must run in this order.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Data
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop.Word
Imports Word = Microsoft.Office.Interop.Word
Imports Microsoft.Office
Imports System.Reflection
Imports System.Data.OleDb

Partial Module ModMain

    ''' <summary>
    ''' Single Word instance, created at the start of each Check_Files pass and quit by Close_Word;
    ''' docword holds the report currently being exported.
    ''' </summary>
    Dim objword As Word.Application
    Dim docword As Word.Document
    ''' <summary>
    ''' Twelve-digit customer number cut out of the XML by open_xml_as_textfile; DepotNr keeps the
    ''' raw 15-character piece it was cut from, and the Oracle lookup uses that piece.
    ''' </summary>
    Dim Kundennr As String = ""
    Dim kundenname As String = ""
    Dim DepotNr As String = ""
    ''' <summary>
    ''' Four characters read after the reporting-period marker; stays empty when that marker comes
    ''' after the customer number, because reading stops at the number.
    ''' </summary>
    Dim Steuerjahr As String = ""

    ''' <summary>
    ''' Working paths for one document, rebuilt in Check_Files from the partner number and a
    ''' timestamp with one-second resolution before any step uses them; the .doc letter path also
    ''' receives the template bytes.
    ''' </summary>
    Dim DocBegleitbrief As String = ""
    Dim PSBegleitbrief As String = ""
    Dim PDFBegleitbrief As String = ""
    ''' <summary>
    ''' Bank-held stack PDF for one pass. Check_Files gives it a new timestamped name per pass,
    ''' Merge_Doc grows it and Save_Journal stores it; unlike the per-document files it is not
    ''' deleted here.
    ''' </summary>
    Dim BLStapel As String = ""
    Dim DocDSR As String = ""
    Dim PSDSR As String = ""
    Dim PDFMergeddoc As String = ""
    Dim IndMergeDoc As String = ""
    Dim PDFDSR As String = ""
    ''' <summary>
    ''' Counts files whose customer was resolved, whether or not the document later succeeds; reset
    ''' only in Main, so it spans all passes.
    ''' </summary>
    Dim doccount As Integer = 0
    Dim dokumentid As String = ""
    ''' <summary>
    ''' Set by Check_Partner for the current partner; read by Merge_Doc to extend the stack and by
    ''' Check_Files to count and journal bank-held documents.
    ''' </summary>
    Dim blkunde As Boolean = False
    Dim LogFileOK As String = ""
    Dim LogFileNOK As String = ""
    Dim LogFileDebug As String = ""
    Dim TimeStamp As String = ""
    Dim partner As New edokadb.clsPartner
    Dim Dokumenttyp As New edokadb.clsDokumenttyp

    Dim OfficeVorlage As New edokadb.clsOffice_vorlage

    Dim OfficeVorlageDatei As New edokaDB.clsOffice_Vorlage_Datei


    Dim Kopfzeile_generieren As Boolean = False

    Dim vv As New edokadb.clsVV()
    Dim edkb08sst As New clsImportdata
    Dim vorlagendaten As New DataTable
    Dim args() As String = Environment.GetCommandLineArgs()

    ''' <summary>
    ''' Mail text; Main rebuilds it with the final counts before send_mail posts it.
    ''' </summary>
    Dim meldung As String = "Durch EDOKA wurden für das deutsche Steuerreporting Dokumente generiert" & vbCrLf
    ''' <summary>
    ''' Run-wide totals for the mail: reset once in Main and increased by Check_Files in every pass;
    ''' MeldungBL counts only successful documents that were bank-held.
    ''' </summary>
    Dim MeldungFehler As Integer = 0
    Dim MeldungOK As Integer = 0
    Dim MeldungBL As Integer = 0

    ''' <summary>
    ''' Files taken in the current pass, compared against Param.AnzDokumente.
    ''' </summary>
    Dim counter As Integer = 0
    Dim Textboxes(100) As String

    Public Sub Main()

        ' Param is created first because the time window, every directory and every limit below
        ' come from it.
        Param = New Parameters
        ' The run time window of In_Runtime: from Startzeit for RunTimeInStd hours.
        Startzeit = CDate(Param.Startzeit)
        ' For example, Startzeit 20:00 with Laufzeit 10 gives an Endzeit of 06:00 the next
        ' morning.
        Endzeit = Startzeit.AddHours(CDbl(Param.Laufzeit))
        ' The columns are added only once; their order (Zeit, Partnernr, Kundennr, BLKunde)
        ' matches row(0) to row(3) in Check_Files.
        If LogData.Columns.Count = 0 Then LogData.Columns.AddRange({New DataColumn("Zeit"), New DataColumn("Partnernr"), New DataColumn("Kundennr"), New DataColumn("BLKunde")})
        ' LogData is cleared here and by Save_Journal, so every journal CSV holds its own pass.
        LogData.Rows.Clear()
        LogData.AcceptChanges()


        ' Log names are built before the runtime check so that even a run outside the window
        ' leaves a debug entry; Check_Files later renames the OK and NOK files per pass, while the
        ' debug file stays.
        LogFileOK = Param.LogDir & Format(Now(), "ddMMyyyy hhmmss") & "_OK.txt"
        LogFileNOK = Param.LogDir & Format(Now(), "ddMMyyyy hhmmss") & "_NOK.txt"
        LogFileDebug = Param.LogDir & Format(Now(), "ddMMyyyy hhmmss") & "_Debug.txt"
        LogEntry = New Log(LogFileOK, LogFileNOK, LogFileDebug, Param.DebugMode)

        If Not In_Runtime() Then
            LogEntry.Writelog(Log.Logtype.Debug, "Not in RunTime:")
            Return
        End If

        ' Write  Generic Journal Event
        DivFnkt.InsertJournale("Start EDKB14", clsDivFnkt.Enum_InfoTyp.Information)

        LogEntry.Writelog(Log.Logtype.Debug, "Start CheckFiles")

        ' Only top-level *.xml files are scanned; renamed files (.done, .failed, .ori) no longer
        ' match, so each pass sees only unhandled reports.
        Dim di As New IO.DirectoryInfo(Param.DSRDir)
        Dim aryFi As IO.FileInfo() = di.GetFiles("*.xml")

        ' Counters are reset once here, so the mail sums every pass of this run.
        doccount = 0
        MeldungFehler = 0
        MeldungOK = 0
        MeldungBL = 0

        ' Repeats passes until no .xml remains or the window closes; a pass ends after
        ' AnzDokumente files, or at the first file whose customer cannot be resolved.
        Do While aryFi.Length > 0

            LogEntry.Writelog(Log.Logtype.Debug, "Checkfiles: " & aryFi.Length.ToString())
            Check_Files()
            aryFi = di.GetFiles("*.xml", IO.SearchOption.TopDirectoryOnly)

            ' The window is checked after each pass as well as before each file inside
            ' Check_Files.
            If Not In_Runtime() Then Exit Do
        Loop

        ' Send  Mail If Needed
        If MeldungOK > 0 Or MeldungFehler > 0 Then

            meldung = "Durch EDOKA wurden für das deutsche Steuerreporting Dokumente generiert" & vbCrLf & vbCrLf
            meldung &= "Dokumente generiert: " & MeldungOK.ToString() & vbCrLf & vbCrLf _
                    & "Davon banklagernd: " & MeldungBL.ToString() & vbCrLf & vbCrLf _
                    & "Fehlerhaft: " & MeldungFehler.ToString()
            Call send_mail()
        End If

        ' Write  Generic Journal Event
        DivFnkt.InsertJournale("Ende EDKB14", clsDivFnkt.Enum_InfoTyp.Information)

    End Sub

    ''' <summary>
    ''' Stores one journal row per pass. It writes LogData as a CSV beside the OK log and clears it,
    ''' then reads the CSV, the NOK log and the bank-held stack as byte arrays (DBNull when the file
    ''' is absent) and inserts them with the current time.
    ''' </summary>
    Private Function Save_Journal()

        Dim logokc As Object
        Dim logfehlk As Object
        Dim BlATTC As Object
        Try
            ' The filter eintragnr = -1 fetches the table's columns with no rows, so the Fill
            ' below yields an empty table, and the command builder derives the INSERT that
            ' da.Update runs.
            Dim sql_query As String = "Select * from EDKB14_Protokoll where eintragnr = -1"
            Dim conn As New SqlConnection()
            Dim da As New SqlDataAdapter(sql_query, Param.connectionstring_Journale)
            Dim cb As New SqlCommandBuilder(da)
            ' The CSV must be written before the byte read below; clearing LogData afterwards
            ' makes the next pass start empty.
            Extract_CSV(LogData, LogFileOK & ".CSV")
            LogData.Rows.Clear()

            Dim ds As New DataSet
            Try
                If File.Exists(LogFileOK) Then

                    Dim fsOK As New FileStream(LogFileOK & ".CSV", FileMode.Open, FileAccess.Read)
                    ' VB arrays are sized by upper bound, hence Length - 1; an empty file gives
                    ' bound -1, which is a zero-length array.
                    Dim bytOK(fsOK.Length - 1) As [Byte]
                    fsOK.Read(bytOK, 0, fsOK.Length)
                    fsOK.Close()

                    logokc = bytOK
                    LogEntry.Writelog(Log.Logtype.Debug, "Logfile in omydata")
                Else
                    logokc = DBNull.Value
                End If
            Catch ex As Exception
                LogEntry.Writelog(Log.Logtype.Debug, ex.Message)
            End Try
            If File.Exists(LogFileNOK) Then


                Dim fsNOK As New FileStream(LogFileNOK, FileMode.Open, FileAccess.Read)
                Dim bytNOK(fsNOK.Length - 1) As [Byte]
                fsNOK.Read(bytNOK, 0, fsNOK.Length)
                fsNOK.Close()

                logfehlk = bytNOK

            Else
                logfehlk = DBNull.Value
            End If

            If File.Exists(BLStapel) Then


                Dim fsBL As New FileStream(BLStapel, FileMode.Open, FileAccess.Read)
                Dim bytBL(fsBL.Length - 1) As [Byte]
                fsBL.Read(bytBL, 0, fsBL.Length)
                fsBL.Close()

                BlATTC = bytBL

            Else
                BlATTC = DBNull.Value
            End If

            Try
                conn.ConnectionString = Param.connectionstring_Journale
                conn.Open()
                da.Fill(ds, "docs")
                ' The row is added only when the fill returned nothing, which the filter ensures.
                ' Columns 1 to 4 are set by position, so this depends on the table's column order;
                ' column 0 is not set here.
                If ds.Tables(0).Rows.Count() = 0 Then


                    Dim row As DataRow = ds.Tables(0).NewRow
                    row(1) = Now()
                    row(2) = logokc
                    row(3) = logfehlk
                    row(4) = BlATTC
                    ds.Tables(0).Rows.Add(row)
                    da.Update(ds, "docs")
                End If
            Catch ex As Exception
                LogEntry.Writelog(Log.Logtype.Debug, ex.Message)

            End Try

            cb = Nothing
            ds = Nothing
            da = Nothing
            ' The adapter was built from the connection string and opens its own connection for
            ' Fill and Update; conn is opened and closed separately from it.
            conn.Close()
            conn = Nothing
        Catch ex As Exception
            LogEntry.Writelog(Log.Logtype.Debug, ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Writes a header line of column names, then one line per row, with each field followed by
    ''' ';'. There is no quoting, so a value containing ';' adds a column.
    ''' </summary>
    Private Sub Extract_CSV(ByVal dt As DataTable, ByVal filename As String)
        Dim i As Integer
        Dim j As Integer

        Dim tw As TextWriter

        ' FileMode.Create overwrites any existing file of the same name.
        tw = New StreamWriter(New FileStream(filename, FileMode.Create))
        Dim ListCsv As String = ""


        'For each column in the DataTable 
        For i = 0 To dt.Columns.Count - 1
            'Write the name of each column 
            ListCsv += dt.Columns(i).ColumnName + ";"
        Next i
        'Write the Column line using a WriteLine method 
        tw.WriteLine(ListCsv)

        ListCsv = ""
        'For each row in the DataTable 
        For i = 0 To dt.Rows.Count - 1
            'For each column in the row 
            For j = 0 To dt.Columns.Count - 1
                'Write the value of each column
                Try
                    ' CStr throws on DBNull; the catch then appends nothing, not even the
                    ' separator. So a row of (t, 12, DBNull, Ja) becomes "t;12;Ja;", and later
                    ' fields shift one column left.
                    ListCsv += CStr(dt.Rows(i)(j)) + ";"
                Catch
                    ListCsv += ""

                End Try
            Next j

            'Write the Row line using a WriteLine method 
            tw.WriteLine(ListCsv)
            ListCsv = ""
        Next i

        tw.Flush()
        tw.Close()
    End Sub

    ''' <summary>
    ''' Runs one pass over the current *.xml files with a single Word instance, taking each file
    ''' through lookup, letter, PDF export, merge and export data, and counting and journaling the
    ''' outcome.
    ''' </summary>
    Private Function Check_Files()
        Dim di As New IO.DirectoryInfo(Param.DSRDir)
        Dim aryFi As IO.FileInfo() = di.GetFiles("*.xml")
        Dim fi As IO.FileInfo


        ' A fresh timestamp per pass gives the pass its own stack file, and LogEntry switches to
        ' new OK and NOK names so that Save_Journal stores each pass's logs separately.
        TimeStamp = Format(Now(), "ddMMyyyy hhmmss")
        BLStapel = Param.WorkDir & TimeStamp & "_BLStapel.pdf"

        LogFileOK = Param.LogDir & Format(Now(), "ddMMyyyy hhmmss") & "_OK.txt"
        LogFileNOK = Param.LogDir & Format(Now(), "ddMMyyyy hhmmss") & "_NOK.txt"


        LogEntry.set_file_names(LogFileOK, LogFileNOK)

        LogEntry.Writelog(Log.Logtype.Debug, "Vor Word")
        Try
            ' A failure to start Word is only logged; the later steps that use objword then fail
            ' for each document.
            objword = New Microsoft.Office.Interop.Word.Application
            If Param.DebugMode Then
                objword.Visible = True
            End If
        Catch ex As Exception
            LogEntry.Writelog(Log.Logtype.Debug, "Nach Word: " & ex.Message)
        End Try
        LogEntry.Writelog(Log.Logtype.Debug, "Nach Word")

        counter = 0
        For Each fi In aryFi

            counter += 1
            ' counter is incremented before the test, so with AnzDokumente 3 the fourth file
            ' leaves the loop after three were handled.
            If counter > Param.AnzDokumente Then
                LogEntry.Writelog(Log.Logtype.Debug, "Exit for: " & IndMergeDoc)

                Exit For
            End If
            If Not In_Runtime() Then
                LogEntry.Writelog(Log.Logtype.Debug, "Exit for - Zeit abgelaufen: " & IndMergeDoc)

                Exit For
            End If
            
            LogEntry.Writelog(Log.Logtype.Debug, "--------->" & fi.FullName)
            ' If the customer cannot be resolved, Word is closed and the whole pass ends after
            ' Save_Journal. The .failed rename keeps the file out of the next scan, and Main
            ' starts a new pass.
            If Not open_xml_as_textfile(fi.FullName) Then
                ' kundennummer wurde nicht gefunden
                Call Close_Word()
                Try
                    File.Move(fi.FullName, fi.FullName & ".failed")
                    MeldungFehler += 1
                    wait(3)
                Catch
                End Try
                Save_Journal()
                Exit Function

            End If
            doccount = doccount + 1
            ' neue Dateinamen generieren
            TimeStamp = Format(Now(), "ddMMyyyy hhmmss")
            ' Names combine the partner number with this timestamp, e.g. WorkDir & "4711_" &
            ' TimeStamp & "_Doc.doc"; every later step and both cleanup blocks use these same
            ' paths.
            DocBegleitbrief = Param.WorkDir & partner.iNRPAR00.ToString() & "_" & TimeStamp & "_Doc.doc"
            DocDSR = Param.WorkDir & partner.iNRPAR00.ToString() & "_" & TimeStamp & "_DSR.doc"

            ' With Use_PDFInOutDir, PostScript names go into an in\ subfolder and PDF names into
            ' an out\ subfolder; otherwise both sit directly in PSDir and PDFDir. PDFExists looks
            ' for the PDFs at exactly these paths.
            If Param.Use_PDFInOutDir Then

                PSBegleitbrief = Param.PSDir & "in\" & partner.iNRPAR00.ToString() & "_" & TimeStamp & "_Doc.ps"
                PDFBegleitbrief = Param.PDFDir & "out\" & partner.iNRPAR00.ToString() & "_" & TimeStamp & "_Doc.PDF"

                PSDSR = Param.PSDir & "in\" & partner.iNRPAR00.ToString() & "_" & TimeStamp & "_DSR.ps"
                PDFDSR = Param.PDFDir & "out\" & partner.iNRPAR00.ToString() & "_" & TimeStamp & "_DSR.PDF"

                PDFMergeddoc = Param.PDFDir & "out\" & partner.iNRPAR00.ToString() & "_" & TimeStamp & "_Merged.pdf"
                IndMergeDoc = Param.PDFDir & "out\" & partner.iNRPAR00.ToString() & "_" & TimeStamp & "_merged.IND"
            Else
                PSBegleitbrief = Param.PSDir & partner.iNRPAR00.ToString() & "_" & TimeStamp & "_Doc.ps"
                PDFBegleitbrief = Param.PDFDir & partner.iNRPAR00.ToString() & "_" & TimeStamp & "_Doc.PDF"

                PSDSR = Param.PSDir & partner.iNRPAR00.ToString() & "_" & TimeStamp & "_DSR.ps"
                PDFDSR = Param.PDFDir & partner.iNRPAR00.ToString() & "_" & TimeStamp & "_DSR.PDF"

                PDFMergeddoc = Param.PDFDir & partner.iNRPAR00.ToString() & "_" & TimeStamp & "_Merged.pdf"
                IndMergeDoc = Param.PDFDir & partner.iNRPAR00.ToString() & "_" & TimeStamp & "_merged.ind"
            End If
            LogEntry.Writelog(Log.Logtype.Debug, "--> " & Now.ToString() & " <---------------------------------------------------------------")
            LogEntry.Writelog(Log.Logtype.Debug, "Word Begleitbrief: " & DocBegleitbrief)
            LogEntry.Writelog(Log.Logtype.Debug, "PS Begleitbrief: " & PSBegleitbrief)
            LogEntry.Writelog(Log.Logtype.Debug, "PDF Begleitbrief: " & PDFBegleitbrief)
            LogEntry.Writelog(Log.Logtype.Debug, "DOC DSR-Dokument: " & DocDSR)
            LogEntry.Writelog(Log.Logtype.Debug, "PS DSR-Dokument: " & PSDSR)
            LogEntry.Writelog(Log.Logtype.Debug, "PDF DSR-Dokument: " & PDFDSR)
            LogEntry.Writelog(Log.Logtype.Debug, "PDF Merged: " & PDFMergeddoc)
            LogEntry.Writelog(Log.Logtype.Debug, "Index Merged: " & IndMergeDoc)
            ' dokok becomes True only when every nested step succeeds; any False leaves it False
            ' and sends the file to .failed.
            Dim dokok As Boolean = False

            ' Each step runs only if the previous one returned True. The result of
            ' Generate_XML_Dokument is not tested; a failed export leaves PDFDSR missing, and
            ' PDFExists then waits until its time runs out.
            If Get_Office_Vorlage() Then

                ' Cleared so that an id from the previous file is not passed to
                ' Importdaten_erstellen.
                dokumentid = ""
                If Generate_Begleitbrief() Then
                    Call Generate_XML_Dokument(fi.FullName)
                    If PDFExists() Then
                        If Merge_Doc() Then

                            ' edkb08.exec
                            LogEntry.Writelog(Log.Logtype.Debug, "Export-Daten erstellen")
                            If edkb08sst.Importdaten_erstellen(partner.iNRPAR00.ToString(), Param.DokTypeBriefvorlage.ToString(), PDFMergeddoc, IndMergeDoc, Param.EDKB08Dir, dokumentid, blkunde) Then
                                LogEntry.Writelog(Log.Logtype.Debug, "Export-Daten erstellen ende")
                                dokok = True
                                Try
                                    LogEntry.Writelog(Log.Logtype.Debug, "Rename Start")
                                    File.Move(fi.FullName, fi.FullName & ".done")
                                    LogEntry.Writelog(Log.Logtype.Debug, "Rename Ende")
                                Catch
                                End Try
                                ' Intermediate files are removed only after the export data
                                ' exists; BLStapel is kept, because Save_Journal reads it at the
                                ' end of the pass.
                                deletefile(DocBegleitbrief)
                                deletefile(PDFDSR)
                                deletefile(PSBegleitbrief)
                                deletefile(PSDSR)
                                deletefile(PDFBegleitbrief)
                                deletefile(PDFMergeddoc)
                                deletefile(IndMergeDoc)

                            End If

                        End If
                    End If
                End If
            End If
            ' Success is logged and a journal row is added, with values in the LogData column
            ' order.
            If dokok Then
                MeldungOK += 1
                LogEntry.Writelog(Log.Logtype.OK, "Dokument für Partner " & partner.iNRPAR00.ToString() & " /  erstellt")
                Dim row As DataRow = LogData.NewRow
                row(0) = Now().ToString
                row(1) = partner.iNRPAR00.ToString()
                row(2) = Kundennr
                If blkunde Then
                    MeldungBL += 1
                    row(3) = "Ja"
                Else
                    row(3) = "Nein"

                End If
                LogData.Rows.Add(row)
            Else
                ' Every failure after the customer lookup lands here: the counter goes up, the
                ' file is renamed, and the same intermediate files are removed, ignoring any that
                ' were never created.
                MeldungFehler += 1
                LogEntry.Writelog(Log.Logtype.OK, "Dokument für Partner " & partner.iNRPAR00.ToString() & " /  nicht erstellt - vgl. Fehlerprotokoll")
                Try
                    File.Move(fi.FullName, fi.FullName & ".failed")
                Catch
                End Try
                deletefile(DocBegleitbrief)
                deletefile(PDFDSR)
                deletefile(PSBegleitbrief)
                deletefile(PSDSR)
                deletefile(PDFBegleitbrief)
                deletefile(PDFMergeddoc)
                deletefile(IndMergeDoc)

            End If

            ' Fixed two-second pause between files.
            Threading.Thread.Sleep(2000)

        Next
        LogEntry.Writelog(Log.Logtype.OK, "Close Word: ")
        ' Word is quit and the journal saved once per pass, also when the count or time limit
        ' ended the loop early.
        Call Close_Word()
        LogEntry.Writelog(Log.Logtype.OK, "Anzahl generierte Dokumente: " & doccount.ToString())
        Save_Journal()
    End Function

    ''' <summary>
    ''' Errors are ignored, including a missing file, since several of these paths may never have
    ''' been created.
    ''' </summary>
    Private Sub deletefile(ByVal filename As String)

        Try
            File.Delete(filename)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Quit(False) discards unsaved changes; errors are ignored, for example when Word never
    ''' started and objword is Nothing.
    ''' </summary>
    Private Sub Close_Word()
        Try
            objword.Quit(False)
            objword = Nothing
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Follows doctype (from Param.DokTypeBriefvorlage) to its template number, loads that template
    ''' record and its header flag, then writes the template bytes to DocBegleitbrief. Any exception
    ''' or an empty result makes it False.
    ''' </summary>
    Private Function Get_Office_Vorlage() As Boolean
        Try

            LogEntry.Writelog(Log.Logtype.Debug, "Office Vorlage auslesen Start")
            Dokumenttyp.iDokumenttypnr = New SqlTypes.SqlInt32(Param.DokTypeBriefvorlage)

            Dokumenttyp.cpMainConnectionProvider = conn

            Dokumenttyp.SelectOne()
            OfficeVorlage.cpMainConnectionProvider = conn
            conn.OpenConnection()

            ' The template number comes from the doctype record loaded just above.
            OfficeVorlage.iOffice_vorlagenr = New SqlTypes.SqlInt32(Dokumenttyp.iOffice_vorlagenr.Value)
            OfficeVorlage.SelectOne()
            conn.CloseConnection(True)
            Kopfzeile_generieren = OfficeVorlage.bKopfzeile_generieren.Value


            ' The template file is written to DocBegleitbrief, so Check_Files must build the file
            ' names before calling this; "" signals that the read or the write failed.
            If Office_Vorlage_Get_From_DB(OfficeVorlage.iOffice_vorlagenr.Value, DocBegleitbrief) = "" Then
                Return False
            End If
            OfficeVorlage.Dispose()
            LogEntry.Writelog(Log.Logtype.Debug, "Office Vorlage auslesen Ende")
            Return True
        Catch ex As Exception
            LogEntry.Writelog(Log.Logtype.Debug, "Office Vorlage auslesen fehlgeschlagen: " & ex.Message)
            LogEntry.Writelog(Log.Logtype.NOK, "Office Vorlage auslesen fehlgeschlagen: " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Opens the report in the shared Word instance (with the name already filled in by
    ''' change_XML_Document), exports it as PDF to PDFDSR and closes it.
    ''' </summary>
    Private Function Generate_XML_Dokument(ByVal Dokumentname As String)
        LogEntry.Writelog(Log.Logtype.Debug, "DSR Dokument öffnen und drucken Start")

        Try
            objword.Documents.Open(Dokumentname)
            docword = objword.ActiveDocument

            Dim sDestPath As String
            ' The path is upper-cased; Windows paths are case-insensitive, so File.Exists(PDFDSR)
            ' in PDFExists still finds the file.
            sDestPath = UCase(PDFDSR)

            ' Exports the whole document (the 1, 1 page range applies only to wdExportFromTo),
            ' optimized for print, with no bookmarks.
            docword.ExportAsFixedFormat(sDestPath, Word.WdExportFormat.wdExportFormatPDF, False, Word.WdExportOptimizeFor.wdExportOptimizeForPrint, Word.WdExportRange.wdExportAllDocument, 1, 1, Word.WdExportItem.wdExportDocumentContent, False, True, Word.WdExportCreateBookmarks.wdExportCreateNoBookmarks, True, True, False)


            ' Close(False) leaves the source file as it was.
            docword.Close(False)
            Return True
        Catch ex As Exception
            LogEntry.Writelog(Log.Logtype.Debug, "DSR Dokument öffnen und drucken fehlgeschlagen: " & ex.Message)
            LogEntry.Writelog(Log.Logtype.NOK, "DSR Dokument öffnen und drucken fehlgeschlagen: " & ex.Message)
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Builds PDFMergeddoc from the report and letter PDFs and, for a bank-held customer, adds it
    ''' to the pass's stack. The same two PDDoc objects are reused for every open.
    ''' </summary>
    Private Function Merge_Doc() As Boolean
        Dim StObjBL As Acrobat.CAcroPDDoc
        Dim StObjMerge As Acrobat.CAcroPDDoc

        LogEntry.Writelog(Log.Logtype.Debug, "PDF-Dokumente zusammenführen start")
        Try

            StObjBL = CType(CreateObject("AcroExch.PDDoc"), Acrobat.CAcroPDDoc)
            StObjMerge = CType(CreateObject("AcroExch.PDDoc"), Acrobat.CAcroPDDoc)

            Dim resultok As Integer
            resultok = StObjBL.Open(PDFDSR)
            ' Each result code is only logged; nothing here stops the merge, and only an exception
            ' makes the function return False.
            If Not resultok = 0 Then LogEntry.Writelog(Log.Logtype.Debug, "MergeDoc: 1")
            ' Inserting after page -1 places the source pages before the first page, so the merged
            ' file holds the letter pages followed by the report pages.
            resultok = StObjMerge.Open(PDFBegleitbrief)
            If Not resultok = 0 Then LogEntry.Writelog(Log.Logtype.Debug, "MergeDoc: 2")
            ' Dateien zusammenfügen.
            resultok = StObjBL.InsertPages(-1, StObjMerge, 0, StObjMerge.GetNumPages(), 1)
            If Not resultok = 0 Then LogEntry.Writelog(Log.Logtype.Debug, "MergeDoc: 3")
            resultok = StObjBL.Save(1, PDFMergeddoc)
            If Not resultok = 0 Then LogEntry.Writelog(Log.Logtype.Debug, "MergeDoc: 4")
            StObjBL.Close()
            StObjMerge.Close()
            LogEntry.Writelog(Log.Logtype.Debug, "PDF-Dokumente zusammenführen Ende")

            If blkunde Then
                LogEntry.Writelog(Log.Logtype.Debug, "BL-Trennblatt hinzufügen Start")
                ' For an existing stack, the separator and then this merged document are each
                ' inserted at the front, giving merged, separator, older content, so the newest
                ' document comes first.
                If File.Exists(BLStapel) Then

                    ' Dateien zusammenfügen.
                    resultok = StObjBL.Open(BLStapel)
                    If Not resultok = 0 Then LogEntry.Writelog(Log.Logtype.Debug, "MergeDoc: 5")
                    ' The separator page is read from WorkDir.
                    resultok = StObjMerge.Open(Param.WorkDir & "\Trennblatt.pdf")
                    If Not resultok = 0 Then LogEntry.Writelog(Log.Logtype.Debug, "MergeDoc: 6")
                    ' Dateien zusammenfügen.
                    resultok = StObjBL.InsertPages(-1, StObjMerge, 0, StObjMerge.GetNumPages(), 1)
                    If Not resultok = 0 Then LogEntry.Writelog(Log.Logtype.Debug, "MergeDoc: 7")
                    StObjMerge.Close()
                    resultok = StObjMerge.Open(PDFMergeddoc)
                    If Not resultok = 0 Then LogEntry.Writelog(Log.Logtype.Debug, "MergeDoc: 8")

                    resultok = StObjBL.InsertPages(-1, StObjMerge, 0, StObjMerge.GetNumPages(), 1)
                    If Not resultok = 0 Then LogEntry.Writelog(Log.Logtype.Debug, "MergeDoc: 9")
                    resultok = StObjBL.Save(1, BLStapel)
                    If Not resultok = 0 Then LogEntry.Writelog(Log.Logtype.Debug, "MergeDoc: 10")
                    StObjBL.Close()
                    StObjMerge.Close()
                Else
                    ' The first bank-held document of a pass starts the stack as a plain copy,
                    ' with no separator in front.
                    File.Copy(PDFMergeddoc, BLStapel)
                End If
                LogEntry.Writelog(Log.Logtype.Debug, "BL-Trennblatt hinzufügen Ende")
            End If
            Return True
        Catch ex As Exception
            LogEntry.Writelog(Log.Logtype.Debug, "PDF-Dokumente konnten nicht zusammengeführr werden: " & ex.Message)
            Return False

        Finally
            StObjBL = Nothing
            StObjMerge = Nothing

        End Try

    End Function

    ''' <summary>
    ''' Polls every two seconds for both PDFs until Param.WaitLoop minutes have passed; with
    ''' WaitLoop 5 that is about 150 checks.
    ''' </summary>
    Private Function PDFExists() As Boolean
        Dim dt As DateTime = Now()
        LogEntry.Writelog(Log.Logtype.Debug, "Wait-Loop initialisiert - " & Param.WaitLoop.ToString() & " Minuten -" & TimeStamp)
        dt = dt.AddMinutes(Param.WaitLoop)
        Do While Now() < dt

            Call wait(2)
            If File.Exists(PDFBegleitbrief) And File.Exists(PDFDSR) Then
                LogEntry.Writelog(Log.Logtype.Debug, "PDFs erstellt - " & Now.ToString)
                ' Zum absichern warten wir noch 5 sekunden
                Call wait(5)
                Return True
            End If
        Loop
        LogEntry.Writelog(Log.Logtype.Debug, "PDFs wurden nicht erstellt.")

        Return False
    End Function


    ''' <summary>
    ''' Reads the report as plain text, not as parsed XML, looking for the period and
    ''' customer-number markers. It returns at the first customer-number match, after the partner,
    ''' optional Oracle address, template fields and name replacement have been handled.
    ''' </summary>
    Private Function open_xml_as_textfile(ByVal filename As String) As Boolean

        Dim strLine As String

        Try
            LogEntry.Writelog(Log.Logtype.Debug, "XML-Dokument öffenen und Kundenummer auslesen start")
            ' File number 1 is fixed, so no other file may be open under number 1 while this runs.
            FileOpen(1, filename, OpenMode.Input, OpenAccess.Default)
            Kundennr = ""
            kundenname = ""
            Steuerjahr = ""
            DepotNr = ""

            Do While Not EOF(1)
                ' Input reads one field, ending at a comma or a line end, so a line with commas
                ' arrives in pieces, and each marker must lie within a single piece.
                Input(1, strLine)

                ' IndexOf > 0 means a marker at the very start of a piece is not detected.
                If strLine.IndexOf("Berichtszeitraum:") > 0 Then

                    ' The offset 24 is the marker's 17 characters plus 7 more; four characters are
                    ' taken from there.
                    Steuerjahr = strLine.Substring(strLine.IndexOf("Berichtszeitraum:") + 24, 4)
                    LogEntry.Writelog(Log.Logtype.Debug, "Steuerjahr: " & Steuerjahr)

                End If

                If strLine.IndexOf("<w:t>Nr.") > 0 Then
                    ' Takes the 15 characters right after the 8-character "<w:t>Nr.". A piece that
                    ' is too short throws, and the catch below handles it.
                    Kundennr = strLine.Substring(strLine.IndexOf("<w:t>Nr.") + 8, 15)
                    DepotNr = Kundennr
                    ' Keeps characters 1-4, 6-9 and 11-14, so " 1234 5678 9012" becomes
                    ' "123456789012".
                    Kundennr = Kundennr.Substring(1, 4) & Kundennr.Substring(6, 4) & Kundennr.Substring(11, 4)
                    LogEntry.Writelog(Log.Logtype.Debug, "Kundennummer: " & Kundennr)
                    If Not Check_Partner(Kundennr) Then
                        LogEntry.Writelog(Log.Logtype.NOK, "Partner: " & Kundennr & " nicht vorhanden")
                        FileClose(1)
                        Return False
                    End If
                    ' The file is closed before change_XML_Document renames it, which an open
                    ' handle would block.
                    FileClose(1)
                    ' The Oracle address is required only when AdresseAbOracle is set; the raw
                    ' depot piece is passed trimmed.
                    If Param.AdresseAbOracle = True Then

                        LogEntry.Writelog(Log.Logtype.Debug, "DepotNr für Oracladresse: " & DepotNr)
                        If get_oracle_adresse(Trim(DepotNr)) = False Then
                            LogEntry.Writelog(Log.Logtype.NOK, "Oracle-Adresse: " & DepotNr & " nicht vorhanden")

                            FileClose(1)
                            Return False
                        End If
                    End If
                    LogEntry.Writelog(Log.Logtype.Debug, "-->Partner<--")
                    LogEntry.Writelog(Log.Logtype.Debug, "Kundenummer: " & partner.iNRPAR00.ToString())
                    LogEntry.Writelog(Log.Logtype.Debug, "Depot-Nummer: " & DepotNr)
                    LogEntry.Writelog(Log.Logtype.Debug, "Steuerjahr: " & Steuerjahr)


                    '' hier Vorlagendaten lesen 
                    vorlagendaten.Rows.Clear()
                    ' Fields for this partner and doctype; kundenname comes from the matching row,
                    ' and if no row matches it stays empty and the placeholder is replaced by
                    ' nothing.
                    vorlagendaten = Get_Vorlagendaten()

                    For Each row As DataRow In vorlagendaten.Rows
                        If row("beginntextmarke") = "TGEDKVornameNameInhaberB" Then
                            kundenname = row("Inhalt").ToString()
                        End If
                    Next

                    ' kundenname soweit vorhanden ersetzen
                    Return change_XML_Document(filename)

                End If

            Loop

            ' End of file was reached with no customer number.
            LogEntry.Writelog(Log.Logtype.Debug, "Kundennummer konnte nicht gefunden werden.")
            LogEntry.Writelog(Log.Logtype.NOK, filename & " Kundennummer nicht gefunden.")
            Try

                FileClose(1)
            Catch ex As Exception
            End Try
            Return False
        Catch ex As Exception
            LogEntry.Writelog(Log.Logtype.Debug, "XML-Dokument öffenen und Kundenummer auslesen Fehler: " & ex.Message)
            LogEntry.Writelog(Log.Logtype.NOK, "XML-Dokument öffenen und Kundenummer auslesen Fehler: " & ex.Message)
        Finally
            Try

                FileClose(1)
            Catch ex As Exception
            End Try
        End Try
        ' After a caught error, execution reaches the end without a Return, so the function yields
        ' False.
        LogEntry.Writelog(Log.Logtype.Debug, "XML-Dokument öffenen und Kundenummer auslesen ende")
    End Function

    ''' <summary>
    ''' A failed check, or no value back, throws: the document then fails instead of treating the
    ''' customer as not held at the bank.
    ''' </summary>
    Private Function check_blkunde(ByVal nrpar00 As Integer) As Boolean


        ' The output parameter is read after Fill, which opens a closed connection itself. Zero
        ' means not bank-held; any other value means bank-held.
        Dim cmd As New SqlCommand()
        cmd.CommandText = "dbo.sp_edex_bl_check_blkunde"
        cmd.CommandType = CommandType.StoredProcedure

        Dim dt As New DataTable
        Dim adapter As New SqlDataAdapter(cmd)
        Try
            cmd.Connection = conn.scoDBConnection
            cmd.Parameters.Add(New SqlParameter("@nrpar00", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, nrpar00))
            cmd.Parameters.Add(New SqlParameter("@blkunde", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, 0))

            adapter.Fill(dt)

            If cmd.Parameters("@blkunde").Value = 0 Then
                Return False
            Else
                Return True
            End If


        Catch ex As Exception
            Throw New Exception("check_blkunde::" & cmd.CommandText & "::Error occured." & ex.Message, ex)
        Finally
            cmd.Dispose()
            adapter.Dispose()
            dt.Dispose()
        End Try


    End Function


    ''' <summary>
    ''' Reads the whole file, replaces every "#Vorname# #Name#" with kundenname and writes the
    ''' result to a .tmp file beside the original.
    ''' </summary>
    Public Function change_XML_Document(ByVal filename As String)
        Try
            Dim strline As String
            Dim objwriter As New StreamWriter(filename & ".tmp")
            Dim objreader As New StreamReader(filename)

            strline = objreader.ReadToEnd()
            strline = strline.Replace("#Vorname# #Name#", kundenname)

            objwriter.Write(strline)

            objwriter.Flush()
            objreader.Close()
            objwriter.Close()
            ' The original moves to a ".ori" name and the .tmp file takes its place, so Word later
            ' opens the version with the name filled in. If this fails, the error is logged and
            ' the document fails.
            File.Move(filename, filename & "_" & TimeStamp & ".ori")
            File.Move(filename & ".tmp", filename)
            Return True
        Catch ex As Exception
            LogEntry.Writelog(Log.Logtype.Debug, "XML ersetzen Fehlgeschlagen")
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Maps the twelve-digit number to a partner through the VV lookup, loads that partner into the
    ''' module object that the later steps read, and sets blkunde.
    ''' </summary>
    Private Function Check_Partner(ByVal Kundennr As String) As Boolean
        ' The "0000" prefix makes 16 characters, matching the VarChar(16) parameter, e.g.
        ' "0000123456789012".
        Dim Partnernr As Integer = Get_VVPartner("0000" & Kundennr)
        If Partnernr = -1 Then
            LogEntry.Writelog(Log.Logtype.Debug, "Parnter aus VV " & Kundennr & " nicht gefunden")
            LogEntry.Writelog(Log.Logtype.NOK, "Parnter aus VV " & Kundennr & " nicht gefunden")
            Return False
        End If

        partner.cpMainConnectionProvider = conn
        partner.iNRPAR00 = New SqlTypes.SqlInt32(Partnernr)
        Dim dt As New DataTable
        dt = partner.SelectOne()
        If dt.Rows.Count = 0 Then
            Return False
        End If
        ' An exception from check_blkunde leaves this function and is caught in
        ' open_xml_as_textfile, which then yields False.
        If check_blkunde(partner.iNRPAR00.Value) Then
            blkunde = True
        Else
            blkunde = False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Loads the template file row and writes its bytes to Filename, returning the name, or "" on
    ''' any error.
    ''' </summary>
    Public Function Office_Vorlage_Get_From_DB(ByVal office_vorlagenr As Integer, ByVal Filename As String) As String

        LogEntry.Writelog(Log.Logtype.Debug, "Start Office_Vorlage_Get_From_DB")

        Dim connection As New SqlConnection()
        Dim sql_query As String = "Select * From office_vorlage_datei where office_vorlage_Dateinr=@office_vorlagenr"

        Dim data_adapter As New SqlDataAdapter(sql_query, connection)
        data_adapter.SelectCommand.Parameters.AddWithValue("@office_vorlagenr", office_vorlagenr)
        Dim command_builder As New SqlCommandBuilder(data_adapter)
        Dim ds As New DataSet
        Try
            connection.ConnectionString = Param.connectionstring
            connection.Open()

            data_adapter.Fill(ds, "docs")

            Dim rowData As DataRow
            ' Rows(0) throws when no row matches, which ends in the catch and the "" result.
            rowData = ds.Tables(0).Rows(0)

            Dim vorlagedatei() As Byte

            ' Column index 2 is taken as the file bytes, so this depends on the table's column
            ' order.
            vorlagedatei = rowData(2)
            Dim docsize As Long = UBound(vorlagedatei) + 1

            ' OpenOrCreate does not truncate, so writing over an existing longer file would leave
            ' its trailing bytes.
            Dim fs As New FileStream(Filename, FileMode.OpenOrCreate, FileAccess.Write)

            fs.Write(vorlagedatei, 0, docsize)
            fs.Close()
            fs = Nothing

            LogEntry.Writelog(Log.Logtype.Debug, "Ende GOffice_Vorlage_Get_From_DB (true):" & Filename)
            Return Filename
        Catch ex As Exception
            LogEntry.Writelog(Log.Logtype.NOK, "Fehler:: Office_Vorlage_Get_From_DB::" & ex.Message)
            LogEntry.Writelog(Log.Logtype.Debug, "Fehler:: Office_Vorlage_Get_From_DB::" & ex.Message)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Builds "OFFEDK000", the four-digit year, the next "dokument" key padded to eight digits and
    ''' one check digit. Key 42 gives the part "00000042", and the check digit is computed over the
    ''' last 15 characters: "000", the year and those eight digits.
    ''' </summary>
    Public Function Generate_Key() As String
        Dim MyKey As New edokadb.clsMyKey_Tabelle
        MyKey.cpMainConnectionProvider = conn
        conn.OpenConnection()
        Dim MeinKey As Long = MyKey.get_dbkey("dokument")
        conn.CloseConnection(False)
        Dim StrKey As String = "OFFEDK000"
        Dim StrKey_Teil As String
        ' Str puts a leading space before a non-negative number; the loops strip it.
        StrKey_Teil = Str(Year(Now))
        While Left(StrKey_Teil, 1) = " "
            StrKey_Teil = Right(StrKey_Teil, Len(StrKey_Teil) - 1)
        End While
        StrKey += StrKey_Teil
        StrKey_Teil = Str(MeinKey)
        While Left(StrKey_Teil, 1) = " "
            StrKey_Teil = Right(StrKey_Teil, Len(StrKey_Teil) - 1)
        End While
        ' Keys shorter than eight digits are zero-padded; longer keys are neither padded nor cut.
        While Len(StrKey_Teil) < 8
            StrKey_Teil = "0" & StrKey_Teil
        End While

        StrKey += StrKey_Teil
        StrKey_Teil = Pruefziffer(Right(StrKey, 15))
        While Left(StrKey_Teil, 1) = " "
            StrKey_Teil = Right(StrKey_Teil, Len(StrKey_Teil) - 1)
        End While
        StrKey += StrKey_Teil

        Return StrKey

    End Function

    ''' <summary>
    ''' Vorlagendaten für Brief-Vorlagen aus DB lesen
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Get_Vorlagendaten() As DataTable

        ' Returns the template fields for the configured doctype and the partner already loaded by
        ' Check_Partner; any failure is rethrown with the procedure name prepended.
        Dim cmd As New SqlCommand()
        Dim dt As New DataTable
        Dim adapter As New SqlDataAdapter(cmd)
        cmd.CommandText = "dbo.edkb14_vorlagenfelder"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = conn.scoDBConnection

        Try
            cmd.Parameters.Add(New SqlParameter("@dokumenttypnr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, Param.DokTypeBriefvorlage))
            cmd.Parameters.Add(New SqlParameter("@partnernr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, partner.iNRPAR00.Value))

            adapter.Fill(dt)
            Return dt
        Catch ex As Exception
            Throw New Exception("sp_check_dokumentreaktivierung::" & cmd.CommandText & "::Error occured." & ex.Message, ex)
        Finally
            cmd.Dispose()
            adapter.Dispose()
        End Try
    End Function


    ''' <summary>
    ''' Returns the partner number from the procedure's output parameter, or -1 when the call
    ''' throws.
    ''' </summary>
    Private Function Get_VVPartner(ByVal nevvg00 As String) As Integer
        Dim cmd As New SqlCommand()
        Dim dt As New DataTable
        Dim adapter As New SqlDataAdapter(cmd)
        cmd.CommandText = "dbo.SP_Edoka_Import_get_vvPartner"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = conn.scoDBConnection

        cmd.Parameters.Add(New SqlParameter("@nevvg00", SqlDbType.VarChar, 16, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, nevvg00))

        cmd.Parameters.Add(New SqlParameter("@nrpar00", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, 0))
        Try
            conn.OpenConnection()
            cmd.ExecuteNonQuery()
            Return cmd.Parameters("@nrpar00").Value
        Catch ex As Exception
            LogEntry.Writelog(Log.Logtype.Debug, "Fehler bei Partner aus VV: " & nevvg00 & " " & ex.Message)
            LogEntry.Writelog(Log.Logtype.NOK, "Fehler bei Partner aus VV: " & nevvg00 & " " & ex.Message)
            Return -1
        Finally
            conn.CloseConnection(True)
            cmd.Dispose()
            adapter.Dispose()
            dt.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Posts meldung to Param.Mailadresse through a stored procedure. It returns True only when
    ''' sending threw, and Main does not use the result.
    ''' </summary>
    Private Function send_mail() As Boolean
        Dim cmd As New SqlCommand()
        Dim dt As New DataTable
        cmd.CommandText = "dbo.sp_sendmail"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = conn.scoDBConnection

        cmd.Parameters.Add(New SqlParameter("@email", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, Param.Mailadresse))
        cmd.Parameters.Add(New SqlParameter("@betreff", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, "EDOKA Deutsches Steuerreporting"))
        cmd.Parameters.Add(New SqlParameter("@meldung", SqlDbType.VarChar, 1024, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, meldung))

        Try
            conn.OpenConnection()
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            LogEntry.Writelog(Log.Logtype.Debug, "Fehler beim Mailversand: " & ex.Message)
            LogEntry.Writelog(Log.Logtype.NOK, "Fehler beim Mailversand: " & ex.Message)
            Return True
        Finally
            conn.CloseConnection(True)
            cmd.Dispose()
            dt.Dispose()
        End Try

    End Function


    ''' <summary>
    ''' Sleeps in whole-second steps until at least sec seconds have passed, so the delay is rounded
    ''' up to the next full second.
    ''' </summary>
    Private Function wait(ByVal sec As Integer)

        Dim dt As DateTime = Now()
        dt = dt.AddSeconds(sec)
        Do While Now() < dt

            Threading.Thread.Sleep(1000)


        Loop

    End Function



    ''' <summary>
    ''' fügt Kopfzeilen in alle Dokumente ein
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ins_Barcode()
        ' Walks every page of the active document, opens its header or footer and calls
        ' insert_Barcode with the page number; Textboxesi starts at 1 and advances with the page.
        Dim i As Integer
        Dim seite As Object
        With objword.ActiveDocument.BuiltInDocumentProperties
            Dim seitenzahl As Long = CLng(.Item("NUMBER OF PAGES").Value)

            'Kopfzeile einfügen
            ' Zum Dokumentenanfang springen
            objword.Selection.HomeKey(Word.WdUnits.wdStory)

            Textboxesi = 1
            For i = 1 To seitenzahl
                ' Die einzelnen Seiten durchgehen
                seite = Str(i)

                ' Str(i) has a leading space, which is removed before the page number is used as a
                ' GoTo name.
                If Left(seite, 1) = " " Then
                    seite = Right(seite, Len(seite) - 1)
                End If
                objword.Selection.GoTo(What:=Word.WdGoToItem.wdGoToPage, Name:=seite)

                HeaderFooterAnzeigen()
                insert_Barcode(i)

                Textboxesi += 1

                objword.ActiveWindow.ActivePane.View.SeekView = Word.WdSeekView.wdSeekMainDocument
            Next i
        End With
    End Sub

    ''' <summary>
    ''' Closes a split pane and switches to print layout, where headers are shown, then opens the
    ''' current page's header.
    ''' </summary>
    Private Sub HeaderFooterAnzeigen()

        ' Splitfenster deaktivieren
        If objword.ActiveWindow.View.SplitSpecial <> Word.WdSpecialPane.wdPaneNone Then
            objword.ActiveWindow.Panes(2).Close()
        End If

        ' Drucklayout-Ansicht aktivieren
        If objword.ActiveWindow.ActivePane.View.Type = Word.WdViewType.wdNormalView _
            Or objword.ActiveWindow.ActivePane.View.Type = Word.WdViewType.wdOutlineView Then
            objword.ActiveWindow.ActivePane.View.Type = Word.WdViewType.wdPrintView
        End If

        ' Kopfzeile aktivieren
        objword.ActiveWindow.ActivePane.View.SeekView = Word.WdSeekView.wdSeekCurrentPageHeader

        ' If the header was reached, the view moves on to the footer, so the selection normally
        ' ends up in the footer.
        If objword.Selection.HeaderFooter.IsHeader = True Then
            objword.ActiveWindow.ActivePane.View.SeekView = Word.WdSeekView.wdSeekCurrentPageFooter
        Else
            objword.ActiveWindow.ActivePane.View.SeekView = Word.WdSeekView.wdSeekCurrentPageHeader
        End If

    End Sub

    Private Sub insert_Textfield()
    End Sub

    ''' <summary>
    ''' Runs the text-field pass over all pages, then the barcode pass; each pass resets Textboxesi
    ''' to 1.
    ''' </summary>
    Private Sub Generate_Barcodes()
        Insert_TextFelder()
        ins_Barcode()
    End Sub

    Private Sub Insert_TextFelder()
        Dim i As Integer
        Dim seite As Object
        With objword.ActiveDocument.BuiltInDocumentProperties

            Dim seitenzahl As Long = CLng(.Item("NUMBER OF PAGES").Value)

            'Kopfzeile einfügen
            ' Zum Dokumentenanfang springen
            Textboxesi = 1
            objword.Selection.HomeKey(Word.WdUnits.wdStory)

            For i = 1 To seitenzahl
                ' Die einzelnen Seiten durchgehen
                seite = Str(i)

                If Left(seite, 1) = " " Then
                    seite = Right(seite, Len(seite) - 1)
                End If
                objword.Selection.GoTo(What:=Word.WdGoToItem.wdGoToPage, Name:=seite)
                insert_Textfield()

                objword.ActiveWindow.ActivePane.View.SeekView = Word.WdSeekView.wdSeekMainDocument
            Next i
        End With
    End Sub

    ''' <summary>
    ''' Prepares the same view as HeaderFooterAnzeigen, calls set_headerbookmark inside the header,
    ''' then returns to the main text.
    ''' </summary>
    Private Sub Insert_Kopfzeile()
        '' Zum Dokumentenanfang springen
        objword.Selection.HomeKey(Word.WdUnits.wdStory)

        ' Splitfenster deaktivieren
        If objword.ActiveWindow.View.SplitSpecial <> Word.WdSpecialPane.wdPaneNone Then
            objword.ActiveWindow.Panes(2).Close()
        End If

        ' Drucklayout-Ansicht aktivieren
        If objword.ActiveWindow.ActivePane.View.Type = Word.WdViewType.wdNormalView _
            Or objword.ActiveWindow.ActivePane.View.Type = Word.WdViewType.wdOutlineView Then
            objword.ActiveWindow.ActivePane.View.Type = Word.WdViewType.wdPrintView
        End If


        ' Kopfzeile aktivieren
        objword.ActiveWindow.ActivePane.View.SeekView = Word.WdSeekView.wdSeekCurrentPageHeader

        set_headerbookmark()

        objword.ActiveWindow.ActivePane.View.SeekView = Word.WdSeekView.wdSeekMainDocument

    End Sub

    ''' <summary>
    ''' Working fields shared by Bar25I and Bar25Ics; both functions overwrite them, so one call
    ''' must finish before the other starts.
    ''' </summary>
    Dim BarTextOut As String
    Dim BarTextIn As String
    Dim DoCheckSum As Integer
    Dim TempString As String
    Dim CharValue As Long
    Dim II As Integer

    ''' <summary>
    ''' Keeps only the digits, pads an odd count with a leading zero and maps each pair of digits to
    ''' one character between braces. For "12345" the pairs are 01, 23 and 45, giving Chr(34),
    ''' Chr(56) and Chr(78), so the result is {"8N} .
    ''' </summary>
    Public Function Bar25I(ByVal BarTextIn As String) As String

        BarTextOut = ""
        BarTextIn = RTrim(LTrim(BarTextIn))
        TempString = ""

        For II = 1 To Len(BarTextIn)
            If IsNumeric(Mid(BarTextIn, II, 1)) Then
                TempString = TempString & Mid(BarTextIn, II, 1)
            End If
        Next II
        If Len(TempString) Mod 2 = 1 Then
            TempString = "0" & TempString
        End If
        For II = 1 To Len(TempString) Step 2
            CharValue = CLng(Mid(TempString, II, 2))
            ' Pairs 00 to 89 map to Chr(33) through Chr(122), and pairs 90 to 99 map to Chr(161)
            ' through Chr(170).
            If CharValue < 90 Then
                BarTextOut = BarTextOut & Chr(CharValue + 33)
            Else
                BarTextOut = BarTextOut & Chr(CharValue + 71)
            End If
        Next II
        barcodeout = "{" & BarTextOut & "} "
        Return barcodeout
    End Function

    Dim barcodeout As String
    Dim CheckSum As Integer

    Dim Sum As Long

    ''' <summary>
    ''' Like Bar25I but appends a check digit first. For "123": 1×3 + 2 + 3×3 = 14, so the check
    ''' digit is 10 − 4 = 6, the pairs 12 and 36 give Chr(45) and Chr(69), and the result is {-E} .
    ''' </summary>
    Public Function Bar25Ics(ByVal BarTextIn As String) As String

        BarTextOut = ""
        BarTextIn = RTrim(LTrim(BarTextIn))
        TempString = ""

        For II = 1 To Len(BarTextIn)
            If IsNumeric(Mid(BarTextIn, II, 1)) Then
                TempString = TempString & Mid(BarTextIn, II, 1)
            End If
        Next II
        ' An even count gets a leading zero so that, with the check digit added, the total is even
        ' and splits into pairs.
        If Len(TempString) Mod 2 = 0 Then
            TempString = "0" & TempString
        End If
        Sum = 0
        For II = 1 To Len(TempString)
            CharValue = CLng(Mid(TempString, II, 1))
            If II Mod 2 = 1 Then
                Sum = Sum + 3 * CharValue
            Else
                Sum = Sum + CharValue
            End If
        Next II
        ' Mod binds tighter than the subtraction, so this is 10 minus the last digit of Sum; a
        ' last digit of 0 gives 10, which becomes 0.
        CheckSum = CInt(10 - Sum Mod 10)
        If CheckSum = 10 Then
            CheckSum = 0
        End If
        TempString = TempString & Chr(CheckSum + 48)
        For II = 1 To Len(TempString) Step 2
            CharValue = CLng(Mid(TempString, II, 2))
            If CharValue < 90 Then
                BarTextOut = BarTextOut & Chr(CharValue + 33)
            Else
                BarTextOut = BarTextOut & Chr(CharValue + 71)
            End If
        Next II
        barcodeout = "{" & BarTextOut & "} "
        Return (barcodeout)

    End Function

    ''' <summary>
    ''' Builds a 10×10 table whose rows are successive left rotations of one digit row, then feeds
    ''' each digit through it as j = MZ(digit, j) and maps the final j through PZ. For "1", MZ(1,0)
    ''' is 9 and PZ(9) is 1, so the result is " 1", with Str's leading space.
    ''' </summary>
    Public Function Pruefziffer(ByVal zahl As String) As String
        Dim i, j As Integer
        Dim m, n As Long
        Dim MZ(0 To 9, 0 To 9) As Integer ' Mistral-Zahl, 100 Zeichen
        Dim PZ(0 To 9) As Integer ' Rückgabefeld Prüfziffer-Tabelle
        Dim zeile As String
        Dim mem As String
        zeile = "0,9,4,6,8,2,7,1,3,5"
        Dim alt As String


        alt = zeile

        For m = 0 To 9
            For n = 0 To 9
                MZ(m, n) = Mid(alt, (2 * n) + 1, 1)
            Next n
            mem = Left(zeile, 1)
            ' Moves the first entry to the end, so each row is the previous row rotated left by
            ' one.
            zeile = Right(zeile, Len(zeile) - 2) & "," & mem
            alt = zeile
        Next m

        PZ(0) = 0
        PZ(1) = 9
        PZ(2) = 8
        PZ(3) = 7
        PZ(4) = 6
        PZ(5) = 5
        PZ(6) = 4
        PZ(7) = 3
        PZ(8) = 2
        PZ(9) = 1

        j = 0
        For i = 1 To Len(zahl)
            n = Val(Mid(zahl, i, 1))
            j = MZ(n, j)
        Next i
        Return (Str(PZ(j)))

    End Function


    Dim OracleAdresse() As String
    Dim OracleReturn As String
    Dim Textboxesi As Integer

    ''' <summary>
    ''' Runs two procedures in order on one open connection, the first with the depot number and the
    ''' second returning the address text, and succeeds only if that text splits into at least two
    ''' lines.
    ''' </summary>
    Private Function get_oracle_adresse(ByVal depotnr As String)

        Try
            Dim objConn As New OleDbConnection(Param.OracleConnectionString)

            Dim objCmd As New OleDbCommand("k.S#quavarel$tax_de_mail_addr.GET_MAIL_ADDR", objConn)
            Dim objCmd2 As New OleDbCommand("k.quavarel$get_addr", objConn)

            objCmd2.Parameters.Add("l_out", OleDbType.VarChar, 1000)
            objCmd2.Parameters(0).Direction = ParameterDirection.Output
            objCmd2.CommandType = CommandType.StoredProcedure

            objCmd.Parameters.Add("i_cont_id", OleDbType.VarChar, 1000)
            objCmd.CommandType = CommandType.StoredProcedure
            LogEntry.Writelog(Log.Logtype.Debug, "DepotNr: " & depotnr)
            objCmd.Parameters(0).Value = depotnr
            objCmd.Parameters(0).Direction = ParameterDirection.Input

            objConn.Open()
            objCmd.ExecuteScalar()
            objCmd2.ExecuteScalar()
            ' The address is split at each line feed; the result is kept in OracleAdresse, and its
            ' line count decides the return value.
            OracleAdresse = objCmd2.Parameters(0).Value.ToString.Split(vbLf)

            LogEntry.Writelog(Log.Logtype.Debug, "Oracleadresse: " & objCmd2.Parameters(0).Value.ToString)
            LogEntry.Writelog(Log.Logtype.Debug, "Len Oracleadresse: " & OracleAdresse.Length.ToString)
            objConn.Close()
            If OracleAdresse.Length < 2 Then
                LogEntry.Writelog(Log.Logtype.Debug, "Oracle-Adresse fehlt: " & OracleReturn)
                Return False
            End If
            Return True
        Catch ex As Exception
            LogEntry.Writelog(Log.Logtype.NOK, "Fehler beim Auslesen der Oracle-Adresse: " & ex.Message)
            Return False
        End Try


    End Function
End Module
