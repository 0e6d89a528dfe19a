' Batch job that turns the DSR XML files in Param.DSRDir into merged PDF packets and hands them to
' the import step. Main keeps calling Check_Files while XML files remain and the run window is
' open. Each round uses one Word instance and handles each file in a fixed order:
' open_xml_as_textfile resolves the client and patches the XML, the template is fetched,
' Generate_Begleitbrief and Generate_XML_Dokument run, PDFExists waits for both PDFs, then
' Merge_Doc and Importdaten_erstellen follow. Per-file state lives in module fields such as
' partner, blkunde, Kundennr and the path fields, so the calls depend on that order. Processed
' files are renamed to .done or .failed so later scans skip them, and Save_Journal stores each
' round's logs.
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Imports EDKB14WS.edokadb
Imports System.data
Imports System.Data.SqlClient
Imports System.Math
Imports System.data.oracleclient
Imports System.Xml
Imports System.IO
Imports Syncfusion.Pdf
Imports Syncfusion.Pdf.Parsing
Partial Module ModMain
    ''' <summary>
    ''' Shared Word instance: created at the start of each Check_Files round and quit by Close_Word;
    ''' Generate_XML_Dokument and the page, header and barcode helpers all work through it, so they
    ''' only work between those two points.
    ''' </summary>
    Dim objword As Word.Application
    Dim docword As Word.Document
    ''' <summary>
    ''' Address lines from Get_Oracle_Adresse, split at LF; filled only when Param.AdresseAbOracle
    ''' is set.
    ''' </summary>
    Dim OracleAdresse() As String
    Dim OracleReturn As String
    Dim args() As String = System.Environment.GetCommandLineArgs
    ''' <summary>
    ''' Twelve-character client number cut from the XML by open_xml_as_textfile, e.g. a 15-character
    ''' field ' 1111 2222 3333' yields '111122223333'; DepotNr keeps the uncut 15 characters.
    ''' </summary>
    Dim Kundennr As String = ""
    Dim kundenname As String = ""
    Dim DepotNr As String = ""
    Dim Steuerjahr As String = ""
    ''' <summary>
    ''' Per-file output paths, rebuilt in Check_Files for each file from the partner number and a
    ''' fresh TimeStamp; the helpers read them instead of taking parameters, so they must be set
    ''' before Get_Office_Vorlage(False), Generate_XML_Dokument, PDFExists and Merge_Doc run.
    ''' </summary>
    Dim DocBegleitbrief As String = ""
    Dim PSBegleitbrief As String = ""
    Dim PDFBegleitbrief As String = ""
    ''' <summary>
    ''' Bank-held stack PDF for the current round; its name is fixed once per Check_Files call, so
    ''' every bank-held client of a round is appended to this one file, which Save_Journal then
    ''' stores.
    ''' </summary>
    Dim BLStapel As String = ""
    Dim DocDSR As String = ""
    Dim PSDSR As String = ""
    Dim PDFMergeddoc As String = ""
    Dim IndMergeDoc As String = ""
    Dim PDFDSR As String = ""
    Dim doccount As Integer = 0
    Dim dokumentid As String = ""
    ''' <summary>
    ''' Set by Check_Partner from the stored procedure result and read later by Merge_Doc, the
    ''' import call and the log row; it describes the most recently resolved client.
    ''' </summary>
    Dim blkunde As Boolean = False
    Dim LogFileOK As String = ""
    Dim LogFileNOK As String = ""
    Dim LogFileDebug As String = ""
    Dim TimeStamp As String = ""
    ''' <summary>
    ''' Data-access objects reused for every file; Check_Partner loads partner, and its iNRPAR00
    ''' then names the output files and goes into the import call.
    ''' </summary>
    Dim partner As New clsPartner
    Dim Dokumenttyp As New clsDokumenttyp
    Dim OfficeVorlage As New clsOffice_vorlage
    Dim OfficeVorlageDatei As New clsOffice_Vorlage_Datei
    Dim Kopfzeile_generieren As Boolean = False
    Dim vv As New clsVV
    Dim edkb08sst As New clsImportdata
    ''' <summary>
    ''' Template field values for the current partner; open_xml_as_textfile replaces the table and
    ''' takes the holder name from the row whose beginntextmarke is TGEDKVornameNameInhaberB.
    ''' </summary>
    Dim vorlagendaten As New DataTable
    Dim meldung As String = "Durch EDOKA wurden für das deutsche Steuerreporting Dokumente generiert" & vbCrLf
    ''' <summary>
    ''' Counters summed over all Check_Files rounds of one Main run and reported in the mail;
    ''' MeldungBL counts successes for bank-held clients, so it is part of MeldungOK.
    ''' </summary>
    Dim MeldungFehler As Integer = 0
    Dim MeldungOK As Integer = 0
    Dim MeldungBL As Integer = 0
    Dim counter As Integer = 0
    ''' <summary>
    ''' Extension of the template work file; Check_Files sets it before fetching the template, and
    ''' Office_Vorlage_Get_From_DB reads the newer template table whenever it is longer than four
    ''' characters.
    ''' </summary>
    Dim fileextension As String = ".doc"  ' Dateinamenerweiterung definieren
    Dim Vorlage_DateiNr As Integer = 0
    Dim Textboxes(100) As String
    Dim Textboxesi As Integer
    'Barcodes
    Dim BarTextOut As String
    ''' <summary>
    ''' Working fields of Bar25I and Bar25Ics; being module-level, each call overwrites the values
    ''' the previous call left.
    ''' </summary>
    Dim BarTextIn As String
    Dim DoCheckSum As Integer
    Dim TempString As String
    Dim CharValue As Long
    Dim II As Integer
    Dim Sum As Long
    Dim barcodeout As String
    Dim CheckSum As Integer


    ''' <summary>
    ''' Resets the log table and counters, then runs Check_Files rounds until no *.xml file is left
    ''' in Param.DSRDir or the run window closes. Renamed files drop out of the next scan, so each
    ''' iteration sees only unhandled files. A summary mail goes out only when at least one document
    ''' succeeded or failed.
    ''' </summary>
    Public Sub Main()
        Param = New Parameters()
        ' The run time window of In_Runtime: from Startzeit for RunTimeInStd hours.
        Startzeit = CDate(Param.Startzeit)
        Endzeit = Startzeit.AddHours(CDbl(Param.Laufzeit))
        ' Columns are added only when the table has none, so a second Main call in the same
        ' process keeps one schema; Extract_CSV writes these four names as the CSV header line.
        If LogData.Columns.Count = 0 Then LogData.Columns.AddRange({New DataColumn("Zeit"), New DataColumn("Partnernr"), New DataColumn("Kundennr"), New DataColumn("BLKunde")})
        LogData.Rows.Clear()
        LogData.AcceptChanges()
        If In_Runtime() = False Then Exit Sub

        DivFnkt.InsertJournale("Start EDKB14", clsDivFnkt.Enum_InfoTyp.Information)
        LogEntry.Writelog(Log.Logtype.Debug, "Start CheckFiles")
        Dim di As New IO.DirectoryInfo(Param.DSRDir)
        Dim diar1 As IO.FileInfo() = di.GetFiles("*.xml")

        doccount = 0
        MeldungFehler = 0
        MeldungOK = 0
        MeldungBL = 0

        ' A failed client lookup ends a round early and Param.AnzDokumente caps a round, so this
        ' outer loop is what carries the remaining files into fresh rounds.
        While diar1.Length > 0
            LogEntry.Writelog(Log.Logtype.Debug, "Checkfiles: " & diar1.Length.ToString)
            Check_Files()
            diar1 = di.GetFiles("*.xml", IO.SearchOption.TopDirectoryOnly)
            If In_Runtime() = False Then
                Exit While
            End If
        End While
        If MeldungOK > 0 Or MeldungFehler > 0 Then
            'Mail senden
            meldung = "Durch EDOKA wurden für das deutsche Steuerreporting Dokumente generiert" & vbCrLf & vbCrLf
            meldung &= "Dokumente generiert: " & MeldungOK.ToString & vbCrLf & vbCrLf
            meldung &= "Davon banklagernd: " & MeldungBL.ToString & vbCrLf & vbCrLf
            meldung &= "Fehlerhaft: " & MeldungFehler.ToString
            send_mail()
        End If
        DivFnkt.InsertJournale("Ende EDKB14", clsDivFnkt.Enum_InfoTyp.Information)
    End Sub
    ''' <summary>
    ''' Stores one round in EDKB14_Protokoll: the CSV of LogData, the NOK log and the bank-held
    ''' stack each go into a binary column, or DBNull when the file is missing. The select on
    ''' eintragnr = -1 returns the table schema with no rows, so the SqlCommandBuilder can generate
    ''' the insert for the one new row.
    ''' </summary>
    Private Function Save_Journal()
        Try
            'ProtokollTabelle
            Dim selectstring As String = "Select * from EDKB14_Protokoll where eintragnr = -1"

            Dim myconn As New SqlConnection
            Dim dataadapt1 As New SqlDataAdapter(selectstring, Param.connectionstring_Journale)
            Dim mycommandbuild As New SqlCommandBuilder(dataadapt1)
            ' LogData is written to a CSV beside the OK log before it is cleared, so the CSV and
            ' the journal row hold only rows added since the previous call.
            Extract_CSV(LogData, LogFileOK & ".CSV")
            ' Each round's CSV holds that round's rows only.
            LogData.Rows.Clear()
            Dim omydata As Object
            Dim onokdata As Object
            Dim obl As Object
            Dim ds As New DataSet
            Dim rw As DataRow
            Try
                If System.IO.File.Exists(LogFileOK) Then
                    Dim sr1 As New System.IO.FileStream(LogFileOK & ".CSV", IO.FileMode.Open, IO.FileAccess.Read)
                    ' The array is declared with Length - 1 because VB array bounds are upper
                    ' indexes; the whole file is then read with one Read call.
                    Dim myByteArray(sr1.Length - 1) As Byte
                    sr1.Read(myByteArray, 0, sr1.Length)
                    sr1.Close()
                    omydata = myByteArray
                    LogEntry.Writelog(Log.Logtype.Debug, "Logfile in omydata")
                Else
                    omydata = DBNull.Value
                End If
            Catch ex As Exception
                LogEntry.Writelog(Log.Logtype.Debug, ex.Message)
            End Try
            If System.IO.File.Exists(LogFileNOK) Then
                Dim sr1 As New System.IO.FileStream(LogFileNOK, IO.FileMode.Open, IO.FileAccess.Read)
                Dim myByteArray(sr1.Length - 1) As Byte
                sr1.Read(myByteArray, 0, sr1.Length)
                sr1.Close()
                onokdata = myByteArray
            Else
                onokdata = DBNull.Value
            End If
            If System.IO.File.Exists(BLStapel) Then
                Dim sr1 As New System.IO.FileStream(BLStapel, IO.FileMode.Open, IO.FileAccess.Read)
                Dim myByteArray(sr1.Length - 1) As Byte
                sr1.Read(myByteArray, 0, sr1.Length)
                sr1.Close()
                obl = myByteArray
            Else
                obl = DBNull.Value
            End If

            Try
                myconn.ConnectionString = Param.connectionstring_Journale
                myconn.Open()
                dataadapt1.Fill(ds, "docs")
                ' With the -1 filter the fill normally returns no rows; the new row gets time, OK
                ' data, NOK data and stack in columns 1 to 4, and column 0 is left to the
                ' database.
                If ds.Tables(0).Rows.Count = 0 Then
                    rw = ds.Tables(0).NewRow
                    rw(1) = Now()
                    rw(2) = omydata
                    rw(3) = onokdata
                    rw(4) = obl

                    ds.Tables(0).Rows.Add(rw)
                    dataadapt1.Update(ds, "docs")
                End If
            Catch ex As Exception
                LogEntry.Writelog(Log.Logtype.Debug, ex.Message)
            End Try
            mycommandbuild = Nothing
            ds = Nothing
            dataadapt1 = Nothing
            myconn.Close()
            myconn = Nothing
        Catch ex As Exception
            LogEntry.Writelog(Log.Logtype.Debug, ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Writes a semicolon-separated file: one header line of column names, then one line per row
    ''' with each field followed by ';'. A value that CStr rejects, such as DBNull, adds no text.
    ''' Example: a row (t, 42, 111122223333, Ja) becomes 't;42;111122223333;Ja;'. FileMode.Create
    ''' replaces an earlier file of the same name.
    ''' </summary>
    Private Sub Extract_CSV(ByVal dt As DataTable, ByVal filename As String)
        Dim columnstring As String
        Dim rowstring As String
        Dim i As Integer
        Dim j As Integer
        Dim tw As TextWriter = New StreamWriter(New FileStream(filename, FileMode.Create))
        columnstring = ""
        For i = 0 To dt.Columns.Count - 1
            columnstring &= dt.Columns(i).ColumnName & ";"
        Next
        tw.WriteLine(columnstring)
        rowstring = ""

        For i = 0 To dt.Rows.Count - 1
            For j = 0 To dt.Columns.Count - 1
                Try
                    rowstring &= CStr(dt.Rows(i)(j)) & ";"
                Catch
                    'NULL spalte
                    rowstring &= ""
                End Try
            Next
            tw.WriteLine(rowstring)
            rowstring = ""
        Next
        tw.Flush()
        tw.Close()
    End Sub
    ''' <summary>
    ''' Handles one batch in a single Word instance. The first file whose client can't be resolved
    ''' ends the batch at once: Word is closed, Save_Journal stores that round, and Main's next scan
    ''' goes on with the remaining files.
    ''' </summary>
    Private Function Check_Files()
        Dim di As New IO.DirectoryInfo(Param.DSRDir)
        Dim diar1 As IO.FileInfo() = di.GetFiles("*.xml")

        ' Round-level names: the stack in WorkDir and the OK and NOK logs in LogDir, all keyed to
        ' the time the round starts; LogEntry is pointed at both log files before any file is
        ' handled.
        TimeStamp = Format(Now(), "ddMMyyyy hhmmss")

        BLStapel = Param.WorkDir & TimeStamp & "_BLStapel.pdf"
        LogFileOK = Param.LogDir & Format(Now, "ddMMyyyy hhmmss") & "_OK.txt"
        LogFileNOK = Param.LogDir & Format(Now, "ddMMyyyy hhmmss") & "_NOK.txt"
        LogEntry.set_file_names(LogFileOK, LogFileNOK)
        ' One Word instance serves every file of the round; it is shown at start only when
        ' Param.DebugMode is set, although Generate_XML_Dokument makes it visible while exporting.
        objword = New Word.Application
        If Param.DebugMode = True Then objword.Visible = True
        counter = 0
        For Each dfile As IO.FileInfo In diar1

            counter += 1

            ' Example: with AnzDokumente = 20 the 21st file ends the round unprocessed; Main's
            ' next scan picks it up.
            If counter > Param.AnzDokumente Then
                LogEntry.Writelog(Log.Logtype.Debug, "Exit for: " & IndMergeDoc)
                Exit For
            End If

            If In_Runtime() = False Then
                LogEntry.Writelog(Log.Logtype.Debug, "Exit for - Zeit abgelaufen: " & IndMergeDoc)
                Exit For
            End If

            LogEntry.Writelog(Log.Logtype.Debug, "--------->" & dfile.FullName)
            ' open_xml_as_textfile fills partner, Kundennr, DepotNr, kundenname and blkunde and
            ' rewrites the XML; every later step for this file relies on those fields.
            If open_xml_as_textfile(dfile.FullName) = False Then
                Close_Word()
                Try
                    System.IO.File.Move(dfile.FullName, dfile.FullName & ".failed")
                    MeldungFehler += 1
                    wait(3)
                Catch
                End Try
                Save_Journal()
                Exit Function
            Else
                doccount += 1

                'Word Doc aufmachen
                Get_Office_Vorlage(True)

                ' The Get_Office_Vorlage(True) call above only reads the template number into
                ' Vorlage_DateiNr, which picks the extension here; the template bytes are fetched
                ' later by Get_Office_Vorlage(False), once DocBegleitbrief carries that extension.
                LogEntry.Writelog(Log.Logtype.Debug, "Check_FileExtension Start")
                If Param.CheckOffice2010 = False Then
                    fileextension = ".doc"
                Else
                    ' Maps the application number stored for the template: e.g. 4 gives '.docx', 7
                    ' gives '.dotm'; 0, a missing row and any other value fall back to '.doc'.
                    Select Case check_office_2010_appl(Vorlage_DateiNr)
                        Case 0
                            fileextension = ".doc"
                        Case 4
                            fileextension = ".docx"
                        Case 5
                            fileextension = ".docm"
                        Case 6
                            fileextension = ".dotx"
                        Case 7
                            fileextension = ".dotm"
                        Case Else
                            fileextension = ".doc"
                    End Select
                End If
                LogEntry.Writelog(Log.Logtype.Debug, "Check_FileExtension Ende: " & fileextension)

                ' A fresh timestamp per file keeps names apart across files of one round. Example
                ' for partner 4711: WorkDir & '4711_<timestamp>_Doc.docx' and '..._DSR.docx', and
                ' with Use_PDFInOutDir the PDFs and index go under PDFDir & 'out\'.
                TimeStamp = Format(Now(), "ddMMyyyy hhmmss")
                DocBegleitbrief = Param.WorkDir & partner.iNRPAR00.ToString & "_" & TimeStamp & "_Doc" & fileextension
                DocDSR = Param.WorkDir & partner.iNRPAR00.ToString & "_" & TimeStamp & "_DSR" & fileextension
                If Param.Use_PDFInOutDir = True Then
                    PSBegleitbrief = Param.PSDir & "in\" & partner.iNRPAR00.ToString & "_" & TimeStamp & "_Doc.ps"
                    PDFBegleitbrief = Param.PDFDir & "out\" & partner.iNRPAR00.ToString & "_" & TimeStamp & "_Doc.PDF"
                    PSDSR = Param.PSDir & "in\" & partner.iNRPAR00.ToString & "_" & TimeStamp & "_DSR.ps"
                    PDFDSR = Param.PDFDir & "out\" & partner.iNRPAR00.ToString & "_" & TimeStamp & "_DSR.PDF"
                    PDFMergeddoc = Param.PDFDir & "out\" & partner.iNRPAR00.ToString & "_" & TimeStamp & "_Merged.pdf"
                    IndMergeDoc = Param.PDFDir & "out\" & partner.iNRPAR00.ToString & "_" & TimeStamp & "_merged.IND"
                Else
                    PSBegleitbrief = Param.PSDir & partner.iNRPAR00.ToString & "_" & TimeStamp & "_Doc.ps"
                    PDFBegleitbrief = Param.PDFDir & partner.iNRPAR00.ToString & "_" & TimeStamp & "_Doc.PDF"
                    PSDSR = Param.PSDir & partner.iNRPAR00.ToString & "_" & TimeStamp & "_DSR.ps"
                    PDFDSR = Param.PDFDir & partner.iNRPAR00.ToString & "_" & TimeStamp & "_DSR.PDF"
                    PDFMergeddoc = Param.PDFDir & partner.iNRPAR00.ToString & "_" & TimeStamp & "_Merged.pdf"
                    IndMergeDoc = Param.PDFDir & partner.iNRPAR00.ToString & "_" & TimeStamp & "_merged.ind"
                End If
                LogEntry.Writelog(Log.Logtype.Debug, "--> " & Now.ToString & " <---------------------------------------------------------------")
                LogEntry.Writelog(Log.Logtype.Debug, "Word Begleitbrief: " & DocBegleitbrief)
                LogEntry.Writelog(Log.Logtype.Debug, "PS Begleitbrief: " & PSBegleitbrief)
                LogEntry.Writelog(Log.Logtype.Debug, "PDF Begleitbrief: " & PDFBegleitbrief)
                LogEntry.Writelog(Log.Logtype.Debug, "DOC DSR-Dokument: " & DocDSR)
                LogEntry.Writelog(Log.Logtype.Debug, "PS DSR-Dokument: " & PSDSR)
                LogEntry.Writelog(Log.Logtype.Debug, "PDF DSR-Dokument: " & PDFDSR)
                LogEntry.Writelog(Log.Logtype.Debug, "PDF Merged: " & PDFMergeddoc)
                LogEntry.Writelog(Log.Logtype.Debug, "Index Merged: " & IndMergeDoc)
                Dim OK As Boolean = False
                ' Each step runs only if the previous one succeeded; OK becomes True only once the
                ' import data are written, so any earlier failure leads to the failure branch
                ' below.
                If Get_Office_Vorlage(False) = True Then
                    dokumentid = ""
                    If Generate_Begleitbrief() Then
                        ' Its Boolean is not inspected here; PDFExists decides whether both PDFs
                        ' came into being.
                        Generate_XML_Dokument(dfile.FullName)
                        If PDFExists() = True Then
                            If Merge_Doc() = True Then
                                LogEntry.Writelog(Log.Logtype.Debug, "Export-Daten erstellen")
                                If edkb08sst.Importdaten_erstellen(partner.iNRPAR00.ToString, Param.DokTypeBriefvorlage.ToString, PDFMergeddoc, IndMergeDoc, Param.EDKB08Dir, dokumentid, blkunde) = True Then
                                    LogEntry.Writelog(Log.Logtype.Debug, "Export-Daten erstellen ende")
                                    OK = True
                                    Try
                                        LogEntry.Writelog(Log.Logtype.Debug, "Rename Start")
                                        ' Renaming to .done removes the file from later *.xml
                                        ' scans; a failed rename is ignored.
                                        System.IO.File.Move(dfile.FullName, dfile.FullName & ".done")
                                        LogEntry.Writelog(Log.Logtype.Debug, "Rename Ende")
                                    Catch
                                    End Try
                                    ' Intermediate files are removed in both branches; deletefile
                                    ' swallows errors, so paths that were never created are simply
                                    ' skipped.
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
                If OK = True Then
                    MeldungOK += 1
                    LogEntry.Writelog(Log.Logtype.OK, "Dokument für Partner " & partner.iNRPAR00.ToString & " /  erstellt")
                    Dim rw As DataRow
                    rw = LogData.NewRow
                    rw(0) = Now().ToString
                    rw(1) = partner.iNRPAR00.ToString
                    rw(2) = Kundennr
                    ' A success for a bank-held client counts in both MeldungOK and MeldungBL, and
                    ' the log row marks it 'Ja'.
                    If blkunde = True Then
                        MeldungBL += 1
                        rw(3) = "Ja"
                    Else
                        rw(3) = "Nein"
                    End If
                    LogData.Rows.Add(rw)
                Else
                    MeldungFehler += 1
                    LogEntry.Writelog(Log.Logtype.OK, "Dokument für Partner " & partner.iNRPAR00.ToString & " /  nicht erstellt - vgl. Fehlerprotokoll")
                    Try
                        System.IO.File.Move(dfile.FullName, dfile.FullName & ".failed")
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
                ' Two-second pause after each file before the next one of the round.
                System.Threading.Thread.Sleep(2000)
            End If
        Next
        LogEntry.Writelog(Log.Logtype.OK, "Close Word: ")
        Close_Word()
        LogEntry.Writelog(Log.Logtype.OK, "Anzahl generierte Dokumente: " & doccount.ToString)


        ' Runs once per round, as does the early end above, and stores that round's logs and
        ' bank-held stack.
        Save_Journal()
    End Function
    ''' <summary>
    ''' Deletes without reporting; File.Delete does nothing when the file is absent, and any other
    ''' error is swallowed.
    ''' </summary>
    Private Sub deletefile(ByVal filename As String)
        Try
            System.IO.File.Delete(filename)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Quits Word without saving; an error, e.g. when objword is already Nothing after an earlier
    ''' call, is swallowed, so both the early exit and the end of Check_Files can call it.
    ''' </summary>
    Private Sub Close_Word()
        Try
            objword.Quit(False, System.Reflection.Missing.Value, System.Reflection.Missing.Value)
            objword = Nothing
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Looks up the document type Param.DokTypeBriefvorlage, then its Office template, and copies
    ''' Kopfzeile_generieren and the template number into module fields. With OnlyNr it stops there;
    ''' otherwise it writes the template bytes to DocBegleitbrief and returns False if that fails.
    ''' Any exception is logged to both logs and yields False.
    ''' </summary>
    Private Function Get_Office_Vorlage(Optional ByVal OnlyNr As Boolean = False) As Boolean
        'Lokale Datei extrahieren.
        Try
            LogEntry.Writelog(Log.Logtype.Debug, "Office Vorlage auslesen Start")
            Dokumenttyp.iDokumenttypnr = Param.DokTypeBriefvorlage
            Dokumenttyp.cpMainConnectionProvider = conn
            Dokumenttyp.SelectOne()
            OfficeVorlage.cpMainConnectionProvider = conn
            conn.OpenConnection()
            ' .Value is read directly, so a null template number raises and ends in the catch with
            ' False.
            OfficeVorlage.iOffice_vorlagenr = Dokumenttyp.iOffice_vorlagenr.Value
            OfficeVorlage.SelectOne()
            conn.CloseConnection(True)
            Kopfzeile_generieren = OfficeVorlage.bKopfzeile_generieren.Value
            Vorlage_DateiNr = OfficeVorlage.iOffice_vorlagenr.Value
            If OnlyNr = True Then
                LogEntry.Writelog(Log.Logtype.Debug, "Office Vorlage auslesen Nr. Ende")
                OfficeVorlage.Dispose()

                Return True
            Else
                If Office_Vorlage_Get_From_DB(OfficeVorlage.iOffice_vorlagenr.Value, DocBegleitbrief) = "" Then
                    Return False
                End If

                OfficeVorlage.Dispose()
                LogEntry.Writelog(Log.Logtype.Debug, "Office Vorlage auslesen Ende")
                Return True
            End If
        Catch ex As Exception
            LogEntry.Writelog(Log.Logtype.Debug, "Office Vorlage auslesen fehlgeschlagen: " & ex.Message)
            LogEntry.Writelog(Log.Logtype.NOK, "Office Vorlage auslesen fehlgeschlagen: " & ex.Message)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Opens the patched XML file in the shared Word instance, waits half a second between the Word
    ''' calls, exports the whole document to PDFDSR and closes it unsaved. Export options: no
    ''' auto-open, print quality, document content only, no document properties, no bookmarks,
    ''' structure tags and bitmaps for missing fonts on, no PDF/A. Any Word error is logged and
    ''' returns False.
    ''' </summary>
    Private Function Generate_XML_Dokument(ByVal Dokumentname As String)
        LogEntry.Writelog(Log.Logtype.Debug, "DSR Dokument öffnen und drucken Start")
        Try

            objword.Visible = True
            objword.Documents.Open(Dokumentname)

            System.Threading.Thread.Sleep(500)
            docword = objword.ActiveDocument

            System.Threading.Thread.Sleep(500)
            objword.Visible = True

            System.Threading.Thread.Sleep(500)
            Dim pdfexportstring As String

            ' The path is upper-cased before export; Windows file names ignore case, so PDFExists
            ' still finds PDFDSR.
            pdfexportstring = UCase(PDFDSR)
            docword.ExportAsFixedFormat(pdfexportstring, Word.WdExportFormat.wdExportFormatPDF, False, Word.WdExportOptimizeFor.wdExportOptimizeForPrint, Word.WdExportRange.wdExportAllDocument, 1, 1, Word.WdExportItem.wdExportDocumentContent, False, True, Word.WdExportCreateBookmarks.wdExportCreateNoBookmarks, True, True, False)

            docword.Close(False, System.Reflection.Missing.Value, System.Reflection.Missing.Value)
            Return True
        Catch ex As Exception
            LogEntry.Writelog(Log.Logtype.Debug, "DSR Dokument öffnen und drucken fehlgeschlagen: " & ex.Message)
            LogEntry.Writelog(Log.Logtype.NOK, "DSR Dokument öffnen und drucken fehlgeschlagen: " & ex.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Cover letter first, then the DSR, into PDFMergeddoc. For bank-held clients the result is
    ''' also appended to the round's stack. Any exception, also while appending to the stack, makes
    ''' the function return False.
    ''' </summary>
    Private Function Merge_Doc() As Boolean
        Try

            LogEntry.Writelog(Log.Logtype.Debug, "PDF-Dokumente zusammenführen start")
            Dim filelist As String() = {PDFBegleitbrief, PDFDSR}
            Dim mergeddoc As PdfDocument = PdfDocumentBase.Merge(filelist)
            mergeddoc.Save(PDFMergeddoc)
            mergeddoc.Close()
            Try
                If blkunde = True Then
                    LogEntry.Writelog(Log.Logtype.Debug, "PDF-Dokumente zusammenführen BL start")
                    If System.IO.File.Exists(BLStapel) Then
                        Try
                            LogEntry.Writelog(Log.Logtype.Debug, "Trennblatt")
                            ' The separator page goes on before the new packet, so the stack reads
                            ' packet, separator, packet and so on; the first bank-held client of a
                            ' round is copied in without one.
                            filelist = {BLStapel, Param.WorkDir & "\Trennblatt.pdf"}
                            mergeddoc = PdfDocumentBase.Merge(filelist)
                            mergeddoc.Save(BLStapel)
                            mergeddoc.Close()
                            LogEntry.Writelog(Log.Logtype.Debug, "MergedDoc")
                            filelist = {BLStapel, PDFMergeddoc}
                            mergeddoc = PdfDocumentBase.Merge(filelist)
                            mergeddoc.Save(BLStapel)
                            mergeddoc.Close()
                            LogEntry.Writelog(Log.Logtype.Debug, "BL-Trennblatt hinzufügen Ende")
                        Catch ex As Exception
                            LogEntry.Writelog(Log.Logtype.Debug, "BL-Merge-Fehler:" & ex.Message)
                            Return False
                        End Try
                    Else
                        System.IO.File.Copy(PDFMergeddoc, BLStapel)
                    End If
                    LogEntry.Writelog(Log.Logtype.Debug, "PDF-Dokumente zusammenführen BL Ende ")
                End If
            Catch ex As Exception
                Return False
            End Try

            Return True
        Catch ex As Exception

            LogEntry.Writelog(Log.Logtype.Debug, "Fehler PDF-Merge" & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Polls every two seconds for up to Param.WaitLoop minutes until both PDFBegleitbrief and
    ''' PDFDSR exist, then waits five more seconds and returns True. Example: WaitLoop = 3 gives
    ''' about 90 checks before it returns False.
    ''' </summary>
    Private Function PDFExists() As Boolean
        Dim ablaufzeit As DateTime = Now()
        LogEntry.Writelog(Log.Logtype.Debug, "Wait-Loop initialisiert" & " - " & Param.WaitLoop.ToString & " Minuten -" & TimeStamp)
        ablaufzeit = ablaufzeit.AddMinutes(Param.WaitLoop)
        Do While Now() < ablaufzeit
            wait(2)
            If System.IO.File.Exists(PDFBegleitbrief) And System.IO.File.Exists(PDFDSR) Then
                LogEntry.Writelog(Log.Logtype.Debug, "PDFs erstellt - " & Now().ToString)
                wait(5)
                Return True
            End If
        Loop
        LogEntry.Writelog(Log.Logtype.Debug, "PDFs wurden nicht erstellt.")
        Return False
    End Function
    ''' <summary>
    ''' Scans the file with VB's Input, which reads comma-delimited fields, so a line may arrive in
    ''' several pieces. The first piece holding '&lt;w:t&gt;Nr.' decides the outcome: Check_Partner,
    ''' the optional Oracle address, the template data and the name replacement all run on it, and
    ''' the loop ends. Without such a piece it returns False; an exception is logged and the
    ''' function ends with the default False.
    ''' </summary>
    Private Function open_xml_as_textfile(ByVal filename As String) As Boolean
        Dim Lesetext As String
        Try
            LogEntry.Writelog(Log.Logtype.Debug, "XML-Dokument öffenen und Kundenummer auslesen start")
            FileOpen(1, filename, OpenMode.Input)
            Kundennr = ""
            kundenname = ""
            Steuerjahr = ""
            DepotNr = ""
            Do While Not EOF(1)
                Input(1, Lesetext)
                If Lesetext.IndexOf("Berichtszeitraum:") > 0 Then
                    ' The year is four characters starting 24 past the marker's start, i.e. 7
                    ' characters after its 17 letters; example: marker at index 10 gives the year
                    ' from index 34 to 37.
                    Steuerjahr = Lesetext.Substring(Lesetext.IndexOf("Berichtszeitraum:") + 24, 4)
                    LogEntry.Writelog(Log.Logtype.Debug, "Steuerjahr: " & Steuerjahr)
                End If
                If Lesetext.IndexOf("<w:t>Nr.") > 0 Then
                    Kundennr = Lesetext.Substring(Lesetext.IndexOf("<w:t>Nr.") + 8, 15)
                    DepotNr = Kundennr
                    ' Drops the separator characters at indexes 0, 5 and 10 of the 15-character
                    ' field, leaving three groups of four.
                    Kundennr = Kundennr.Substring(1, 4) & Kundennr.Substring(6, 4) & Kundennr.Substring(11, 4)
                    If Check_Partner(Kundennr) = False Then
                        LogEntry.Writelog(Log.Logtype.NOK, "Partner: " & Kundennr & " nicht vorhanden")
                        FileClose(1)

                        Return False
                    Else
                        ' File 1 is closed before change_XML_Document, which moves and replaces
                        ' this same file.
                        FileClose(1)
                        If Param.AdresseAbOracle = True Then
                            LogEntry.Writelog(Log.Logtype.Debug, "DepotNr für Oracladresse: " & DepotNr)
                            If Get_Oracle_Adresse(Trim(DepotNr)) = False Then
                                LogEntry.Writelog(Log.Logtype.NOK, "Oracle-Adresse1: " & DepotNr & " nicht vorhanden")
                                Return False
                            End If
                        End If
                        LogEntry.Writelog(Log.Logtype.Debug, "-->Partner<--")
                        LogEntry.Writelog(Log.Logtype.Debug, "Kundenummer: " & partner.iNRPAR00.ToString)
                        LogEntry.Writelog(Log.Logtype.Debug, "Depot-Nummer: " & DepotNr)
                        LogEntry.Writelog(Log.Logtype.Debug, "Steuerjahr: " & Steuerjahr)

                        LogEntry.Writelog(Log.Logtype.Debug, "Vorlagendaten.cleaer")
                        vorlagendaten.Rows.Clear()
                        LogEntry.Writelog(Log.Logtype.Debug, "Get Vorlagendaten")
                        vorlagendaten = Get_Vorlagendaten()
                        For Each rw As DataRow In vorlagendaten.Rows
                            ' kundenname replaces '#Vorname# #Name#' in change_XML_Document; with
                            ' no matching row it stays empty.
                            If rw("beginntextmarke") = "TGEDKVornameNameInhaberB" Then kundenname = rw("Inhalt").ToString
                        Next

                        open_xml_as_textfile = change_XML_Document(filename)
                        Exit Function
                    End If
                End If
            Loop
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
        LogEntry.Writelog(Log.Logtype.Debug, "XML-Dokument öffenen und Kundenummer auslesen ende")
    End Function
    Private Function check_blkunde(ByVal nrpar00 As Integer) As Boolean
        Dim mycommand As New SqlCommand
        mycommand.CommandText = "dbo.sp_edex_bl_check_blkunde"
        mycommand.CommandType = CommandType.StoredProcedure
        Dim datatable As New DataTable
        Dim dataadapt1 As New SqlDataAdapter(mycommand)
        Try

            mycommand.Connection = conn.scoDBConnection
            mycommand.Parameters.Add(New SqlParameter("@nrpar00", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, nrpar00))

            mycommand.Parameters.Add(New SqlParameter("@blkunde", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, 0))
            dataadapt1.Fill(datatable)

            If mycommand.Parameters("@blkunde").Value = 0 Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            Throw New Exception("check_blkunde::" & mycommand.CommandText & "::Error occured." & ex.Message, ex)
        Finally
            mycommand.Dispose()
            dataadapt1.Dispose()
            datatable.Dispose()
        End Try

    End Function
    ''' <summary>
    ''' Replaces '#Vorname# #Name#' with kundenname through a .tmp copy, then moves the original
    ''' aside as &lt;name&gt;_&lt;TimeStamp&gt;.ori and the .tmp into the original name. The .ori
    ''' name no longer ends in .xml, so later scans skip it. Any error is logged and returns False.
    ''' </summary>
    Public Function change_XML_Document(ByVal filename As String)
        Try
            Dim sw As New StreamWriter(filename & ".tmp")
            Dim sr As New StreamReader(filename)
            Dim text As String = sr.ReadToEnd
            text = text.Replace("#Vorname# #Name#", kundenname)

            sw.Write(text)
            sw.Flush()
            sr.Close()
            sw.Close()
            System.IO.File.Move(filename, filename & "_" & TimeStamp & ".ori")
            System.IO.File.Move(filename & ".tmp", filename)
            Return True
        Catch
            LogEntry.Writelog(Log.Logtype.Debug, "XML ersetzen Fehlgeschlagen")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Maps the client number to a partner through Get_VVPartner (-1 means not found or error),
    ''' loads it into the shared partner object and sets blkunde. An empty partner select returns
    ''' False; an exception from check_blkunde is not caught here and reaches open_xml_as_textfile's
    ''' handler.
    ''' </summary>
    Private Function Check_Partner(ByVal Kundennr As String) As Boolean

        Dim VV_partner As Integer
        VV_partner = Get_VVPartner(Kundennr & "")
        If VV_partner = -1 Then
            LogEntry.Writelog(Log.Logtype.Debug, "Parnter aus VV " & Kundennr & " nicht gefunden")
            LogEntry.Writelog(Log.Logtype.NOK, "Parnter aus VV " & Kundennr & " nicht gefunden")
            Return False
        End If

        partner.cpMainConnectionProvider = conn
        partner.iNRPAR00 = VV_partner
        Dim dt As New DataTable
        dt = partner.SelectOne

        If dt.Rows.Count = 0 Then
            Return False
        End If
        If check_blkunde(partner.iNRPAR00.Value) = True Then
            blkunde = True
        Else
            blkunde = False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Reads the template row and writes its binary column at index 2 to Filename, returning
    ''' Filename, or '' on any error, including no row, since Rows(0) then throws.
    ''' </summary>
    Public Function Office_Vorlage_Get_From_DB(ByVal office_vorlagenr As Integer, ByVal Filename As String) As String
        Dim selectstring As String = "Select * From office_vorlage_datei where office_vorlage_Dateinr=" & Trim(Str(office_vorlagenr))
        ' '.doc' has four characters and keeps office_vorlage_datei; '.docx', '.docm', '.dotx' and
        ' '.dotm' have five and switch to Office2010_Vorlage_datei.
        If fileextension.Length > 4 Then
            selectstring = "Select * From Office2010_Vorlage_datei where office_vorlage_Dateinr=" & Trim(Str(office_vorlagenr))
        End If
        LogEntry.Writelog(Log.Logtype.Debug, "Start Office_Vorlage_Get_From_DB")
        Dim myconn As New SqlConnection
        Dim dataadapt1 As New SqlDataAdapter(selectstring, myconn)
        Dim mycommandbuild As New SqlCommandBuilder(dataadapt1)
        Dim ds As New DataSet
        Dim rw As DataRow
        Try
            myconn.ConnectionString = Param.connectionstring
            myconn.Open()
            dataadapt1.Fill(ds, "docs")
            rw = ds.Tables(0).Rows(0)

            Dim mybytearray() As Byte
            mybytearray = rw(2)
            Dim anzahl As Long
            anzahl = UBound(mybytearray) + 1
            Dim mystream As New System.IO.FileStream(Filename, IO.FileMode.OpenOrCreate, IO.FileAccess.Write)
            mystream.Write(mybytearray, 0, anzahl)
            mystream.Close()
            mystream = Nothing

            LogEntry.Writelog(Log.Logtype.Debug, "Ende GOffice_Vorlage_Get_From_DB (true):" & Filename)
            Return Filename
        Catch ex As Exception
            LogEntry.Writelog(Log.Logtype.NOK, "Fehler:: Office_Vorlage_Get_From_DB::" & ex.Message)
            LogEntry.Writelog(Log.Logtype.Debug, "Fehler:: Office_Vorlage_Get_From_DB::" & ex.Message)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Builds 'OFFEDK000', the four-digit year, the next 'dokument' key padded to eight digits, and
    ''' one check digit from Pruefziffer. Str puts a leading space before non-negative numbers,
    ''' which each strip loop removes.
    ''' </summary>
    Public Function Generate_Key() As String
        Dim dbkey As New clsMyKey_Tabelle
        Dim dokkey As Long
        Dim strdokkey As String
        Dim gen_key As String
        dbkey.cpMainConnectionProvider = conn
        conn.OpenConnection()
        dokkey = dbkey.get_dbkey("dokument")
        conn.CloseConnection(False)
        gen_key = "OFFEDK000"
        strdokkey = Str(Year(Now()))
        Do While Left(strdokkey, 1) = " "
            strdokkey = Right(strdokkey, Len(strdokkey) - 1)
        Loop
        gen_key = gen_key & strdokkey
        strdokkey = Str(dokkey)
        Do While Left(strdokkey, 1) = " "
            strdokkey = Right(strdokkey, Len(strdokkey) - 1)
        Loop
        ' Example: key 42 becomes '00000042'; a key longer than eight digits is kept whole.
        Do While Len(strdokkey) < 8
            strdokkey = "0" & strdokkey
        Loop
        gen_key = gen_key & strdokkey
        ' The last 15 characters are '000', the year and the eight key digits, all numeric, as
        ' Pruefziffer expects.
        strdokkey = Pruefziffer(Right(gen_key, 15))
        Do While Left(strdokkey, 1) = " "
            strdokkey = Right(strdokkey, Len(strdokkey) - 1)
        Loop
        gen_key = gen_key & strdokkey
        Return gen_key
    End Function
    ''' <summary>
    ''' Loads the template fields for the document type and the current partner, so Check_Partner
    ''' must have set partner first; errors are rethrown with a prefix.
    ''' </summary>
    Public Function Get_Vorlagendaten() As DataTable
        Dim mycommand As New SqlCommand
        Dim datatable As New DataTable
        Dim dataadapt1 As New SqlDataAdapter(mycommand)
        mycommand.CommandText = "dbo.edkb14_vorlagenfelder"
        mycommand.CommandType = CommandType.StoredProcedure
        mycommand.Connection = conn.scoDBConnection
        Try
            mycommand.Parameters.Add(New SqlParameter("@dokumenttypnr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, Param.DokTypeBriefvorlage))
            mycommand.Parameters.Add(New SqlParameter("@partnernr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, partner.iNRPAR00.Value))
            dataadapt1.Fill(datatable)
            Return datatable
        Catch ex As Exception
            Throw New Exception("sp_check_dokumentreaktivierung::" & mycommand.CommandText & "::Error occured." & ex.Message, ex)
        Finally
            mycommand.Dispose()
            dataadapt1.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Returns the partner number from the output parameter, or -1 when the call fails; a DBNull
    ''' output cannot convert to Integer, so it also lands in the catch and gives -1.
    ''' </summary>
    Private Function Get_VVPartner(ByVal nevvg00 As String) As Integer
        Dim mycommand As New SqlCommand
        Dim datatable As New DataTable
        Dim dataadapt1 As New SqlDataAdapter(mycommand)

        mycommand.CommandText = "dbo.SP_Edoka_Import_get_vvPartner"
        mycommand.CommandType = CommandType.StoredProcedure
        mycommand.Connection = conn.scoDBConnection

        mycommand.Parameters.Add(New SqlParameter("@nevvg00", SqlDbType.VarChar, 16, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, nevvg00))
        mycommand.Parameters.Add(New SqlParameter("@nrpar00", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, 0))
        Try
            conn.OpenConnection()
            mycommand.ExecuteNonQuery()
            Return mycommand.Parameters("@nrpar00").Value
        Catch ex As Exception
            LogEntry.Writelog(Log.Logtype.Debug, "Fehler bei Partner aus VV: " & nevvg00 & " " & ex.Message)
            LogEntry.Writelog(Log.Logtype.NOK, "Fehler bei Partner aus VV: " & nevvg00 & " " & ex.Message)
            Return -1

        Finally
            conn.CloseConnection(True)
            mycommand.Dispose()
            dataadapt1.Dispose()
            datatable.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Sends the text in meldung through a database procedure to Param.Mailadresse; a failure is
    ''' only logged, and Main does not look at the result.
    ''' </summary>
    Private Function send_mail() As Boolean
        Dim mycommand As New SqlCommand
        Dim datatable As New DataTable
        mycommand.CommandText = "dbo.sp_sendmail"
        mycommand.CommandType = CommandType.StoredProcedure
        mycommand.Connection = conn.scoDBConnection
        mycommand.Parameters.Add(New SqlParameter("@email", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, Param.Mailadresse))  'Empfänger der Mail
        mycommand.Parameters.Add(New SqlParameter("@betreff", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, "EDOKA Deutsches Steuerreporting"))
        mycommand.Parameters.Add(New SqlParameter("@meldung", SqlDbType.VarChar, 1024, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, meldung))
        Try
            conn.OpenConnection()
            mycommand.ExecuteNonQuery()

        Catch ex As Exception
            LogEntry.Writelog(Log.Logtype.Debug, "Fehler beim Mailversand: " & ex.Message)
            LogEntry.Writelog(Log.Logtype.NOK, "Fehler beim Mailversand: " & ex.Message)
            Return True
        Finally
            conn.CloseConnection(True)
            mycommand.Dispose()
            datatable.Dispose()
        End Try
    End Function


    ''' <summary>
    ''' Blocks for about sec seconds, checking the deadline after each one-second sleep, so the wait
    ''' is rounded up to whole sleeps.
    ''' </summary>
    Private Function wait(ByVal sec As Integer)
        Dim ablaufzeit As DateTime = Now()
        ablaufzeit = ablaufzeit.AddSeconds(sec)
        Do While Now() < ablaufzeit
            System.Threading.Thread.Sleep(1000)
        Loop
    End Function
    ''' <summary>
    ''' Walks every page: for page i it jumps there, opens that page's header or footer through
    ''' HeaderFooterAnzeigen, calls insert_Barcode(i) and returns to the main text. Textboxesi runs
    ''' from 1 alongside i. Str(i) has a leading space that is removed before it serves as the GoTo
    ''' page name.
    ''' </summary>
    Private Sub ins_Barcode()
        Dim Nr As Object
        Dim i As Integer
        Dim bnummer As Long
        Dim myselection As Word.Selection
        Dim whatpar As Object
        bnummer = objword.ActiveDocument.BuiltInDocumentProperties("NUMBER OF PAGES").Value

        myselection = objword.Selection
        whatpar = Word.WdUnits.wdStory
        myselection.HomeKey(whatpar)
        Textboxesi = 1
        For i = 1 To bnummer

            Nr = Str(i)
            If Left(Nr, 1) = " " Then Nr = Right(Nr, Len(Nr) - 1)
            myselection = objword.Selection
            whatpar = Word.WdGoToItem.wdGoToPage
            myselection.GoTo(whatpar, , , Nr)
            HeaderFooterAnzeigen()
            insert_Barcode(i)
            Textboxesi += 1
            objword.ActiveWindow.ActivePane.View.SeekView = Word.WdSeekView.wdSeekMainDocument
        Next i
    End Sub
    ''' <summary>
    ''' Closes a split pane and switches normal or outline view to print layout, since header views
    ''' need it. It then opens the current page's header and, if the selection is in a header, moves
    ''' on to the footer, otherwise back to the header, so it normally ends in the footer.
    ''' </summary>
    Private Sub HeaderFooterAnzeigen()
        'Fußzeilen Kopfzeilen eingeblendet Screen Refresh (kein Securitypopup)
        ' Sicherstellen, dass alle Zusatzausschnitte geschlossen sind
        If objword.ActiveWindow.View.SplitSpecial <> Word.WdSpecialPane.wdPaneNone Then
            objword.ActiveWindow.Panes(2).Close()

        End If
        If objword.ActiveWindow.ActivePane.View.Type = Word.WdViewType.wdNormalView Or objword.ActiveWindow.ActivePane.View.Type = Word.WdViewType.wdOutlineView Then
            objword.ActiveWindow.ActivePane.View.Type = Word.WdViewType.wdPrintView
        End If
        objword.ActiveWindow.ActivePane.View.SeekView = Word.WdSeekView.wdSeekCurrentPageHeader

        If objword.Selection.HeaderFooter.IsHeader Then
            objword.ActiveWindow.ActivePane.View.SeekView = Word.WdSeekView.wdSeekCurrentPageFooter
        Else
            objword.ActiveWindow.ActivePane.View.SeekView = Word.WdSeekView.wdSeekCurrentPageHeader
        End If
    End Sub
    ''' <summary>
    ''' Runs the per-page text field pass before the barcode pass; both walk the pages the same way
    ''' and reset Textboxesi to 1.
    ''' </summary>
    Private Sub Generate_Barcodes()
        Insert_TextFelder()
        ins_Barcode()
    End Sub
    Private Sub Insert_TextFelder()
        Dim Nr As Object
        Dim i As Integer
        Dim bnummer As Long
        Dim myselection As Word.Selection
        Dim whatpar As Object
        bnummer = objword.ActiveDocument.BuiltInDocumentProperties("NUMBER OF PAGES").Value

        Textboxesi = 1
        myselection = objword.Selection
        whatpar = Word.WdUnits.wdStory
        myselection.HomeKey(whatpar)
        For i = 1 To bnummer

            Nr = Str(i)
            If Left(Nr, 1) = " " Then Nr = Right(Nr, Len(Nr) - 1)
            myselection = objword.Selection
            whatpar = Word.WdGoToItem.wdGoToPage
            myselection.GoTo(whatpar, , , Nr)
            insert_Textfield()
            objword.ActiveWindow.ActivePane.View.SeekView = Word.WdSeekView.wdSeekMainDocument
        Next i
    End Sub
    Private Sub insert_Textfield()
    End Sub


    ''' <summary>
    ''' Goes to the start of the document, opens that page's header with the same pane and view
    ''' handling as HeaderFooterAnzeigen, calls set_headerbookmark there and returns to the main
    ''' view.
    ''' </summary>
    Private Sub Insert_Kopfzeile()
        Dim myselection As Word.Selection
        'BL Markierung
        myselection = objword.Selection
        Dim whatpar As Object = Word.WdUnits.wdStory
        myselection.HomeKey(whatpar)
        If objword.ActiveWindow.View.SplitSpecial <> Word.WdSpecialPane.wdPaneNone Then
            objword.ActiveWindow.Panes(2).Close()
        End If
        If objword.ActiveWindow.ActivePane.View.Type = Word.WdViewType.wdNormalView Or objword.ActiveWindow.ActivePane.View.Type = Word.WdViewType.wdOutlineView Then
            objword.ActiveWindow.ActivePane.View.Type = Word.WdViewType.wdPrintView
        End If
        objword.ActiveWindow.ActivePane.View.SeekView = Word.WdSeekView.wdSeekCurrentPageHeader

        set_headerbookmark()

        'Ende BL Markierung
        objword.ActiveWindow.ActivePane.View.SeekView = Word.WdSeekView.wdSeekMainDocument

    End Sub
    ''' <summary>
    ''' Keeps only the digits, pads an odd count with a leading 0 and turns each pair 00-89 into
    ''' Chr(pair + 33) and 90-99 into Chr(pair + 71), wrapped as '{...} '. Example: '12345' becomes
    ''' '012345', and the pairs 01, 23, 45 give Chr(34), Chr(56), Chr(78).
    ''' </summary>
    Public Function Bar25I(ByVal BarTextIn As String) As String
        BarTextOut = ""                                 '25iner-Code ausgeben
        BarTextIn = RTrim(LTrim(BarTextIn))
        TempString = ""
        For II = 1 To Len(BarTextIn)                    'nur numerischen Input in TempString aufnehmen
            If IsNumeric(Mid(BarTextIn, II, 1)) Then
                TempString = TempString & Mid(BarTextIn, II, 1)
            End If
        Next II
        If Len(TempString) Mod 2 = 1 Then             'bei ungerader Anzahl von Ziffern um eine "0" erweitern
            TempString = "0" & TempString
        End If
        For II = 1 To Len(TempString)                'Blocks zu je 2 Ziffern
            CharValue = Mid(TempString, II, 2)               'Wert der beiden Ziffern
            If CharValue < 90 Then
                BarTextOut = BarTextOut & Chr(CharValue + 33)
            Else
                BarTextOut = BarTextOut & Chr(CharValue + 71)
            End If
            ' Together with Next this steps II by two, so Mid reads disjoint pairs.
            II = II + 1
        Next II
        barcodeout = "{" & BarTextOut & "} "
        Return barcodeout                             'fertigen 25iner-Code rausschreiben
    End Function
    ''' <summary>
    ''' Pads to an odd digit count so that adding the check digit gives an even count. Odd positions
    ''' weigh 3 and even ones 1; the check is (10 - sum mod 10) mod 10. Example '123': 3·1 + 2 + 3·3
    ''' = 14, check 6, so '1236' becomes the pairs 12 and 36, i.e. Chr(45) and Chr(69).
    ''' </summary>
    Public Function Bar25Ics(ByVal BarTextIn As String) As String
        'wie Bar25I, zusätzlich mit Prüfziffer
        BarTextOut = ""
        BarTextIn = RTrim(LTrim(BarTextIn))
        TempString = ""
        For II = 1 To Len(BarTextIn)                    'nur numerischen Input in TempString aufnehmen
            If IsNumeric(Mid(BarTextIn, II, 1)) Then
                TempString = TempString & Mid(BarTextIn, II, 1)
            End If
        Next II
        If Len(TempString) Mod 2 = 0 Then             'bei gerader Anzahl von Ziffern um eine "0" erweitern
            TempString = "0" & TempString
        End If
        Sum = 0
        For II = 1 To Len(TempString)
            CharValue = Mid(TempString, II, 1)
            If II Mod 2 = 1 Then
                Sum = Sum + 3 * CharValue
            Else
                Sum = Sum + CharValue
            End If
        Next II
        CheckSum = 10 - (Sum Mod 10)
        If CheckSum = 10 Then
            CheckSum = 0
        End If
        TempString = TempString & Chr(48 + CheckSum)

        For II = 1 To Len(TempString)                'Blocks zu je 2 Ziffern
            CharValue = Mid(TempString, II, 2)               'Wert der beiden Ziffern
            If CharValue < 90 Then
                BarTextOut = BarTextOut & Chr(CharValue + 33)
            Else
                BarTextOut = BarTextOut & Chr(CharValue + 71)
            End If
            II = II + 1
        Next II
        barcodeout = "{" & BarTextOut & "} "
        Return barcodeout
    End Function
    ''' <summary>
    ''' Check digit from a carry table: row r of addiere is the sequence 0,9,4,6,8,2,7,1,3,5 rotated
    ''' left by r, so addiere(d, c) is entry (d + c) mod 10 of it. Each digit updates the carry; the
    ''' result is (10 - carry) mod 10, returned by Str with a leading space. Example '12': digit 1
    ''' gives carry 9, digit 2 gives entry 1, which is 9, so the result is ' 1'.
    ''' </summary>
    Public Function Pruefziffer(ByVal zahl As String) As String
        Dim summanden As String = "0,9,4,6,8,2,7,1,3,5"
        Dim addiere(9, 9) As Integer, gegenzifferliste(9) As Integer
        Dim mustervorlage As String = summanden
        Dim aktuellermuster As String
        Dim zeile As Long, spalte As Long, iniziffer As Integer
        Dim position As Integer, ziffer As Integer
        'Gegenziffern-Matrix aufbauen
        For zeile = 0 To 9
            For spalte = 0 To 9
                addiere(zeile, spalte) = CInt(Mid(mustervorlage, spalte * 2 + 1, 1))
            Next
            aktuellermuster = Left(summanden, 1)
            summanden = Right(summanden, Len(summanden) - 2)
            summanden &= "," & aktuellermuster
            mustervorlage = summanden
        Next
        ' Liste der Gegenziffern erstellen
        gegenzifferliste(0) = 0 : gegenzifferliste(1) = 9
        gegenzifferliste(2) = 8 : gegenzifferliste(3) = 7
        gegenzifferliste(4) = 6 : gegenzifferliste(5) = 5
        gegenzifferliste(6) = 4 : gegenzifferliste(7) = 3
        gegenzifferliste(8) = 2 : gegenzifferliste(9) = 1

        ' iniziffer starts at 0 as a fresh Integer; Val turns a non-digit character into 0.
        For position = 1 To Len(zahl)
            ziffer = Val(Mid(zahl, position, 1))
            iniziffer = addiere(ziffer, iniziffer)
        Next
        Return Str(gegenzifferliste(iniziffer))
    End Function
    ''' <summary>
    ''' Reads the connection string from the first line of a config file in ApplicationPath(), opens
    ''' a session through one stored procedure, passes DepotNr to a second and reads the address
    ''' from the output of a third, all on one command object. Each later step still runs after an
    ''' earlier failure, but any failure leaves OK False.
    ''' </summary>
    Private Function Get_Oracle_Adresse(ByVal DepotNr As String)
        Dim connection As New OracleConnection
        Dim command As OracleCommand
        Dim dr As OracleDataReader
        Dim OK As Boolean = True

        LogEntry.Writelog(Log.Logtype.Debug, "Connection: " & ApplicationPath() & "avaloqconn.cfg")
        Dim FilInput As IO.StreamReader = IO.File.OpenText(ApplicationPath() & "avaloqconn.cfg")
        Dim sIn As String
        sIn = FilInput.ReadLine
        FilInput.Close()
        LogEntry.Writelog(Log.Logtype.Debug, "Connectionstring gelesen")

        connection.ConnectionString = sIn

        command = connection.CreateCommand

        Try


            command.Parameters.Clear()

            command.CommandText = "k.session#.open_session"
            command.CommandType = CommandType.StoredProcedure

            command.Parameters.Add(New OracleParameter("i_sec_user_id", OracleType.Int32)).Value = 113
            command.Parameters.Add(New OracleParameter("i_oracle_user", OracleType.VarChar)).Value = "quavarel$i_exsigno"
            command.Parameters.Add(New OracleParameter("i_bu_id", OracleType.Int32)).Value = 1

            LogEntry.Writelog(Log.Logtype.Debug, "Open Avaloq-Session")
            ' If the first open or call throws while the connection is still closed, it tries once
            ' more; a second failure goes to the outer catch.
            Try
                connection.Open()
                dr = command.ExecuteReader()

            Catch ex As Exception
                LogEntry.Writelog(Log.Logtype.Debug, "Open Avalo-Session fehler" & ex.Message)
                If connection.State = ConnectionState.Closed Then
                    connection.Open()
                    dr = command.ExecuteReader()
                End If

            End Try
        Catch ex As Exception
            LogEntry.Writelog(Log.Logtype.Debug, "Open Sesseion Fehler " & ex.Message)
            OK = False
        End Try


        '#quavarel$tax_de_mail_addr.GET_MAIL_ADDR

        command.Parameters.Clear()

        ' CommandType is still StoredProcedure from the session step; only the parameters and name
        ' change.
        command.CommandText = "k.S#quavarel$tax_de_mail_addr.GET_MAIL_ADDR"

        command.Parameters.Add(New OracleParameter("i_cont_id", OracleType.VarChar)).Value = DepotNr
        LogEntry.Writelog(Log.Logtype.Debug, "QueryStringSetValues k.S#quavarel$tax_de_mail_addr.GET_MAIL_ADDR")
        Try

            ' Later steps open the connection only when it is not already open, so the session
            ' from the first step is reused when the connection stayed open.
            If connection.State = ConnectionState.Open Then
            Else

                connection.Open()

            End If
            dr = command.ExecuteReader

        Catch ex As Exception
            LogEntry.Writelog(Log.Logtype.Debug, "Fehler QueryStringSetValues" & ex.Message)
            OK = False
        End Try


        '      k.quavarel$get_addr(o_addr OUT VARCHAR2);

        command.Parameters.Clear()
        command.CommandText = "k.quavarel$get_addr"
        command.Parameters.Add(New OracleParameter("o_addr", OracleType.VarChar, 2000)).Direction = ParameterDirection.Output

        LogEntry.Writelog(Log.Logtype.Debug, "QueryStringGetValues")
        Try
            If connection.State = ConnectionState.Open Then
            Else
                connection.Open()
            End If
            command.ExecuteNonQuery()
            ' The address comes back as lines split at LF. Fewer than two lines, like an exception
            ' in any step, is logged and returns False once the connection is closed.
            OracleAdresse = command.Parameters(0).Value.ToString.Split(vbLf)

            LogEntry.Writelog(Log.Logtype.Debug, "Oracleadresse: " & command.Parameters(0).Value.ToString)
            LogEntry.Writelog(Log.Logtype.Debug, "Len Oracleadresse: " & OracleAdresse.Length.ToString)
            If OracleAdresse.Length < 2 Then
                LogEntry.Writelog(Log.Logtype.Debug, "Oracle-Adresse fehlt: " & OracleReturn)
                OK = False
            End If
        Catch ex As Exception
            LogEntry.Writelog(Log.Logtype.Debug, "Fehler QueryStringGetValues " & ex.Message)
            OK = False
        End Try

        Try
            connection.Close()

        Catch ex As Exception

        End Try

        connection.Dispose()
        connection = Nothing
        command = Nothing
        LogEntry.Writelog(Log.Logtype.Debug, "Ende GetOracle_Adresse")
        Return OK


    End Function
    ''' <summary>
    ''' Returns the Anwendungsnr stored for the template file number, or 0 when it is null or no row
    ''' exists. The inner catch logs and rethrows; the outer catch logs again, and the function then
    ''' returns the default 0, so Check_Files falls back to '.doc'.
    ''' </summary>
    Public Function check_office_2010_appl(ByVal Vorlage_DateiNr As Integer) As Integer
        Try


            Dim mycommand As New SqlCommand
            Dim datatable As New DataTable
            Dim dataadapt1 As New SqlDataAdapter(mycommand)
            LogEntry.Writelog(Log.Logtype.Debug, "Timer-Intervall in Millisekunden: " & Param.TimerIntevall.ToString)
            mycommand.CommandText = "Select isnull(Anwendungsnr,0) from Office2010_Vorlage_datei where Office_Vorlage_Dateinr=" & Trim(Str(Vorlage_DateiNr))
            mycommand.CommandType = CommandType.Text

            mycommand.Connection = conn.scoDBConnection
            Try
                dataadapt1.Fill(datatable)
                If datatable.Rows.Count > 0 Then

                    Return CInt(datatable.Rows(0).Item(0))
                Else

                    Return 0
                End If
            Catch ex As Exception
                LogEntry.Writelog(Log.Logtype.NOK, "Fehler check_office_2010_appl: " & ex.Message)
                Throw New Exception("check_office_2010_appl::" & mycommand.CommandText & "::Error occured." & ex.Message, ex)
            Finally
                mycommand.Dispose()
                dataadapt1.Dispose()

            End Try
        Catch ex As Exception
            LogEntry.Writelog(Log.Logtype.NOK, "Fehler check_office_2010_appl: " & ex.Message)
        End Try
    End Function

End Module
