' Die Jobs von 002 (EDKB14.exe), jeder Lauf als eigener Prozess gegen die Stand-ins.

''' <summary>Ein Lauf mit drei Kunden, zwei davon banklagernd, Begleitbrief direkt als PDF.</summary>
Public Class Lauf002Stapel
    ''' <summary>
    ''' There is no OracleAdresse setting, so the letter carries the database address
    ''' (Datenbankweg).
    ''' </summary>
    Public ReadOnly Lauf As New Lauf("002-stapel", "002", "DoktypeBriefvorlage", "52", "ConvertPDFDirect", "True", "DistillerInOutDirs", "False")

    ''' <summary>
    ''' This runs once, before all tests of Lauf002Tests. Starten002 returns only after EDKB14.exe
    ''' has ended.
    ''' </summary>
    Public Sub New()
        Lauf.DSR("a_5001.xml", "5001.0000.0001", "Ertrag DSR-5001")
        Lauf.DSR("b_5002.xml", "5002.0000.0002", "Ertrag DSR-5002")
        Lauf.DSR("c_5003.xml", "5003.0000.0003", "Ertrag DSR-5003")
        Lauf.Starten002()
    End Sub
End Class

Public Class Lauf002Tests
    Implements IClassFixture(Of Lauf002Stapel)
    Private ReadOnly l As Lauf

    Public Sub New(ByVal f As Lauf002Stapel)
        l = f.Lauf
    End Sub

    ''' <summary>Die Reihenfolge, in der der Lauf die Kunden erstellt hat.</summary>
    Private Function Reihenfolge() As String()
        ' Collects every partner number from the OK log lines of the form "Partner n /  erstellt",
        ' in log order. The two blanks must stay exactly as the program writes them.
        Return Text.RegularExpressions.Regex.Matches(l.Log("OK"), "Partner (\d+) /  erstellt").Cast(Of Text.RegularExpressions.Match)().Select(Function(m) m.Groups(1).Value).ToArray()
    End Function

    <Fact>
    Public Sub Jede_DSR_wird_Brief_plus_DSR_mit_Index_im_EDKB08()
        ' All three DSR files were finished and renamed with the .done suffix.
        Assert.Equal(3, l.Dateien("DSR", "*.xml.done").Length)
        Dim pdf As String = l.Dateien("EDKB08", "5001_*_Merged.pdf").Single()
        Dim seiten() As String = PdfSeiten(pdf)
        ' Brief (zwei Seiten: Textmarken und Adresse gefüllt), dann die DSR mit eingesetztem Namen
        Assert.Equal(3, seiten.Length)
        Assert.Contains("Testbrief für Anna Eins", seiten(0))
        Assert.Contains("Datenbankweg 5001", seiten(0))
        Assert.Contains("Ertrag DSR-5001", seiten(2))
        ' The #Vorname# #Name# placeholders written by Lauf.DSR are replaced with the partner's
        ' name.
        Assert.Contains("Steuerreport für Anna Eins", seiten(2))
        ' Index: Partner, Datei, Dokument-ID; der Barcode jeder Briefseite trägt diese ID
        Dim index As New DataSet
        index.ReadXml(l.Dateien("EDKB08", "5001_*_merged.ind").Single())
        Dim zeile As DataRow = index.Tables(0).Rows(0)
        ' Index values are compared as strings because ReadXml without a schema infers every
        ' column as String.
        Assert.Equal("5001", zeile("PARTNERNR"))
        Assert.Equal("52", zeile("Dokumenttypnr"))
        Assert.Equal(IO.Path.GetFileName(pdf), zeile("dateiname"))
        Dim id As String = CStr(zeile("dokumentid"))
        ' The ID has the Generate_Key shape: OFFEDK000, the year, an eight-digit counter and one
        ' check digit.
        Assert.Matches("^OFFEDK000" & Now.Year & "\d{8}\d$", id)
        ' Page numbers 01 and 02 are appended before encoding, so each letter page carries a
        ' different barcode.
        Assert.Contains(EDKB14.ModMain.Bar25Ics(id & "01").Trim(), seiten(0))
        Assert.Contains(EDKB14.ModMain.Bar25Ics(id & "02").Trim(), seiten(1))
        ' The only year in the file written by Lauf.DSR is 2025, in its Berichtszeitraum line.
        Assert.Contains("Steuerjahr: 2025", l.Log("Debug"))
        ' Nur das Original bleibt neben der erledigten Datei; die Arbeitsdateien sind weg
        Assert.Equal(3, l.Dateien("DSR", "*.ori").Length)
        Assert.Empty(l.Dateien("PDF", "*.*"))
    End Sub

    <Fact>
    Public Sub Banklagernde_Kunden_im_Stapel_neueste_zuerst_mit_Trennblatt()
        ' Takes the creation order without the non-banklagernd 5001, so bl(0) is the customer
        ' created first.
        Dim bl() As String = Reihenfolge().Where(Function(p) p <> "5001").ToArray()
        Assert.Equal(2, bl.Length)
        Dim stapel() As String = PdfSeiten(l.Dateien("Work", "*_BLStapel.pdf").Single())
        ' neuester Kunde (3 Seiten), Trennblatt, der erste Kunde als Anfang des Stapels
        Assert.Equal(7, stapel.Length)
        ' Page 3 holds the later customer bl(1) and page 7 the first one bl(0). This is the
        ' opposite order to Lauf001Tests.
        Assert.Contains("Ertrag DSR-" & bl(1), stapel(2))
        Assert.Equal("", stapel(3).Trim())
        Assert.Contains("Ertrag DSR-" & bl(0), stapel(6))
        Dim index As New DataSet
        index.ReadXml(l.Dateien("EDKB08", "5002_*_merged.ind").Single())
        Assert.Equal("1", index.Tables(0).Rows(0)("blkunde"))
        ' Kopfzeile: "BL" nur bei banklagernden Kunden
        Assert.StartsWith("BL", PdfSeiten(l.Dateien("EDKB08", "5002_*_Merged.pdf").Single())(0))
        Assert.DoesNotContain("BL", PdfSeiten(l.Dateien("EDKB08", "5001_*_Merged.pdf").Single())(0))
    End Sub

    <Fact>
    Public Sub Journal_Start_und_Ende()
        ' Journal number -3 is the journal InsertJournale writes to, as DatenbankTests checks.
        Dim journal As DataTable = Tabelle("select eintrag from journaleintrag where datumzeit >= @p0 and journalnr = -3 order by journaleintragnr", l.Start)
        Assert.Equal("Start EDKB14", journal.Rows(0)(0))
        Assert.Equal("Ende EDKB14", journal.Rows(journal.Rows.Count - 1)(0))
        ' The start message also reaches standard output, which Starten002 captured in Ausgabe.
        Assert.Contains("Start EDKB14", l.Ausgabe)
    End Sub

    <Fact>
    Public Sub Protokollzeile_mit_OK_CSV_und_BL_Stapel()
        ' The first protocol row written since the run started.
        Dim zeile As DataRow = l.Protokoll()
        Dim csv As String = Text.Encoding.UTF8.GetString(CType(zeile("okcsv"), Byte()))
        Assert.StartsWith("Zeit;Partnernr;Kundennr;BLKunde;", csv)
        Assert.Contains(";5001;500100000001;Nein;", csv)
        Assert.Contains(";5002;500200000002;Ja;", csv)
        Assert.Equal("%PDF", Text.Encoding.ASCII.GetString(CType(zeile("blstapel"), Byte()), 0, 4))
        ' With no failed input, the NOK log column stays NULL.
        Assert.True(IsDBNull(zeile("noklog")))
    End Sub

    <Fact>
    Public Sub Mail_mit_den_Zahlen()
        Dim mail As String = l.Mail()
        Assert.Contains("Dokumente generiert: 3", mail)
        Assert.Contains("Davon banklagernd: 2", mail)
        ' No input failed in this run.
        Assert.Contains("Fehlerhaft: 0", mail)
    End Sub
End Class

''' <summary>
''' Each test builds its own Lauf because they need different settings.
''' </summary>
Public Class Lauf002EinzelTests

    <Fact>
    Public Sub Begleitbrief_über_PostScript_und_Distiller_mit_in_out_Ordnern()
        ' With DistillerInOutDirs on, the program uses the PS\in and PDF\out subfolders, which the
        ' distiller is started on below.
        Dim l As New Lauf("002-distiller", "002", "DoktypeBriefvorlage", "52", "ConvertPDFDirect", "False", "DistillerInOutDirs", "True")
        l.DSR("a_5001.xml", "5001.0000.0001", "Ertrag DSR-5001")
        l.Distiller("PS\in", "PDF\out")
        l.Starten002()
        Dim seiten() As String = PdfSeiten(l.Dateien("EDKB08", "5001_*_Merged.pdf").Single())
        Assert.Contains("Testbrief für Anna Eins", seiten(0))
        Assert.Contains("Ertrag DSR-5001", seiten(2))
        ' No PostScript file is left in the in folder once the distiller has converted it.
        Assert.Empty(l.Dateien("PS\in", "*.ps"))
    End Sub

    <Fact>
    Public Sub Abgelehnte_Eingaben_werden_failed_und_der_Lauf_geht_weiter()
        ' Only the document type is set; every other setting keeps the value shipped in
        ' Parameters.xml.
        Dim l As New Lauf("002-abgelehnt", "002", "DoktypeBriefvorlage", "52")
        l.DSR("a_unbekannt.xml", "9999.9999.9999", "unbekannt")
        ' An empty depot leaves out the depot paragraph, so the file holds no customer number.
        l.DSR("b_ohne.xml", "", "ohne Nummer")
        l.DSR("c_5001.xml", "5001.0000.0001", "Ertrag DSR-5001")
        l.Starten002()
        Assert.Single(l.Dateien("DSR", "a_unbekannt.xml.failed"))
        Assert.Single(l.Dateien("DSR", "b_ohne.xml.failed"))
        ' The valid file is still finished, even though two other inputs of the same run were
        ' rejected.
        Assert.Single(l.Dateien("DSR", "c_5001.xml.done"))
        Dim nok As String = l.Log("NOK")
        Assert.Contains("Partner: 999999999999 nicht vorhanden", nok)
        Assert.Contains("b_ohne.xml Kundennummer nicht gefunden.", nok)
        Assert.Contains("Fehlerhaft: 2", l.Mail())
        ' Auch der Durchgang, den eine abgelehnte Datei beendet, speichert seine Protokollzeile
        Dim gespeichert As String = l.ProtokollNOK()
        Assert.Contains("Partner: 999999999999 nicht vorhanden", gespeichert)
        Assert.Contains("b_ohne.xml Kundennummer nicht gefunden.", gespeichert)
    End Sub

    <Fact>
    Public Sub Fehlende_Vorlagendatei_lässt_das_Dokument_scheitern()
        ' Document type 50 leads to a template whose file is missing, so the error comes from
        ' Office_Vorlage_Get_From_DB.
        Dim l As New Lauf("002-vorlage", "002", "DoktypeBriefvorlage", "50")
        l.DSR("a_5001.xml", "5001.0000.0001", "Ertrag DSR-5001")
        l.Starten002()
        Assert.Single(l.Dateien("DSR", "a_5001.xml.failed"))
        Assert.Contains("Fehler:: Office_Vorlage_Get_From_DB::", l.Log("NOK"))
        ' Nothing reaches EDKB08, and no letter document is left in Work.
        Assert.Empty(l.Dateien("EDKB08", "*"))
        Assert.Empty(l.Dateien("Work", "*_Doc.doc"))
    End Sub
End Class
