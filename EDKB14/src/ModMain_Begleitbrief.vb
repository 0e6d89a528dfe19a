Imports Word = Microsoft.Office.Interop.Word

Partial Module ModMain

    ''' <summary>
    ''' Textmarke der Briefvorlage, in die mit OracleAdresse die Avaloq-Adresse kommt.
    ''' </summary>
    Const TextmarkeAdresse As String = "TGEDKAdresseB"

    ''' <summary>
    ''' Erstellt den Begleitbrief aus der Vorlage DocBegleitbrief: Dokument-ID, Textmarken aus den
    ''' Vorlagendaten, Adresse, Kopfzeile und Barcodes. Danach direkt als PDF oder über den
    ''' PostScript-Drucker in den Distiller-Ordner. Bei einem Fehler False, das Dokument scheitert.
    ''' </summary>
    Private Function Generate_Begleitbrief() As Boolean
        LogEntry.Writelog(Log.Logtype.Debug, "Begleitbrief erstellen Start")
        Try
            dokumentid = Generate_Key()
            LogEntry.Writelog(Log.Logtype.Debug, "Dokumentid: " & dokumentid)
            objword.Documents.Open(DocBegleitbrief)
            docword = objword.ActiveDocument

            For Each row As DataRow In vorlagendaten.Rows
                Dim textmarke As String = row("beginntextmarke").ToString()
                If Param.AdresseAbOracle And textmarke = TextmarkeAdresse Then Continue For
                If docword.Bookmarks.Exists(textmarke) Then
                    objword.Selection.GoTo(What:=Word.WdGoToItem.wdGoToBookmark, Name:=textmarke)
                    objword.Selection.TypeText(row("Inhalt").ToString())
                End If
            Next
            If Param.AdresseAbOracle And docword.Bookmarks.Exists(TextmarkeAdresse) Then
                objword.Selection.GoTo(What:=Word.WdGoToItem.wdGoToBookmark, Name:=TextmarkeAdresse)
                objword.Selection.TypeText(String.Join(vbCr, OracleAdresse).Trim(vbCr))
            End If

            If Kopfzeile_generieren Then
                Insert_Kopfzeile()
            End If
            Generate_Barcodes()

            If Param.ConvertPDFDirect Then
                docword.ExportAsFixedFormat(PDFBegleitbrief, Word.WdExportFormat.wdExportFormatPDF)
            Else
                ' Only the covering letter goes through the PostScript folder.
                objword.ActivePrinter = Param.PSPrinter
                docword.PrintOut(OutputFileName:=PSBegleitbrief, PrintToFile:=True)
            End If
            docword.Close(False)
            LogEntry.Writelog(Log.Logtype.Debug, "Begleitbrief erstellen Ende")
            Return True
        Catch ex As Exception
            LogEntry.Writelog(Log.Logtype.Debug, "Begleitbrief erstellen fehlgeschlagen: " & ex.Message)
            LogEntry.Writelog(Log.Logtype.NOK, "Begleitbrief erstellen fehlgeschlagen: " & ex.Message)
            Try
                docword.Close(False)
            Catch
            End Try
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Setzt in der Kopfzeile der ersten Seite die Textmarke Kopfzeile und markiert
    ''' banklagernde Kunden mit "BL".
    ''' </summary>
    Private Sub set_headerbookmark()
        objword.ActiveDocument.Bookmarks.Add("Kopfzeile", objword.Selection.Range)
        If blkunde Then
            objword.Selection.TypeText("BL")
        End If
    End Sub

    ''' <summary>
    ''' Schreibt den Barcode der Seite dort, wo HeaderFooterAnzeigen die Markierung gelassen hat:
    ''' die Ziffern der Dokument-ID und die Seitennummer.
    ''' </summary>
    Private Sub insert_Barcode(ByVal seite As Integer)
        objword.Selection.TypeText(Bar25Ics(dokumentid & Format(seite, "00")))
    End Sub

End Module
