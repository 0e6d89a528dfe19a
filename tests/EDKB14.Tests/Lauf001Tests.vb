' Die Jobs von 001 (EDKB14WS.exe), gestartet als Dienst mit mono-service gegen die Stand-ins.

''' <summary>
''' Ein Dienstlauf mit drei Kunden, zwei davon banklagernd, Adressen aus Avaloq, Begleitbrief
''' direkt als PDF.
''' </summary>
Public Class Lauf001Stapel
    ''' <summary>
    ''' Settings come in name and value pairs: document type 52, the letter converted straight to
    ''' PDF, addresses read from avaloq_adressen.txt in the bin folder, and a one-minute timer
    ''' interval.
    ''' </summary>
    Public ReadOnly Lauf As New Lauf("001-stapel", "001", "DoktypeBriefvorlage", "52", "ConvertPDFDirect", "True", "OracleAdresse", "True", "TimerIntervallInMinuten", "1")
    ''' <summary>
    ''' True when the service process was gone after Starten001 stopped it.
    ''' </summary>
    Public ReadOnly Gestoppt As Boolean

    ''' <summary>
    ''' As a class fixture this runs once, before every test of Lauf001Tests. The tests only inspect
    ''' what this single service run left behind.
    ''' </summary>
    Public Sub New()
        ' Each line holds depot, name, street and town, separated by tabs. For 5001 the depot is
        ' 5001 plus .0000.000 plus its last digit 1, giving 5001.0000.0001, the same number the
        ' DSR files carry.
        File.WriteAllText(Lauf.Bin & "avaloq_adressen.txt", String.Join(vbLf, {"5001", "5002", "5003"}.Select(Function(p) p & ".0000.000" & p.Last() & vbTab & "Avaloq " & p & vbTab & "Avaloqstrasse " & p & vbTab & "8000 Zürich")))
        Lauf.DSR("a_5001.xml", "5001.0000.0001", "Ertrag DSR-5001")
        Lauf.DSR("b_5002.xml", "5002.0000.0002", "Ertrag DSR-5002")
        Lauf.DSR("c_5003.xml", "5003.0000.0003", "Ertrag DSR-5003")
        ' The whole service run, including its stop, finishes here, before any test reads the
        ' results.
        Gestoppt = Lauf.Starten001()
    End Sub
End Class

''' <summary>
''' All tests share one Lauf through the fixture, so they must leave its folders and its database
''' rows unchanged.
''' </summary>
Public Class Lauf001Tests
    Implements IClassFixture(Of Lauf001Stapel)
    Private ReadOnly f As Lauf001Stapel
    Private ReadOnly l As Lauf

    Public Sub New(ByVal f As Lauf001Stapel)
        Me.f = f
        l = f.Lauf
    End Sub

    <Fact>
    Public Sub Dienst_läuft_im_Intervall_und_stoppt()
        ' All three inputs got the .done suffix, the service stopped within the wait, and its
        ' mono-service lock file no longer exists.
        Assert.Equal(3, l.Dateien("DSR", "*.xml.done").Length)
        Assert.True(f.Gestoppt)
        Assert.False(File.Exists(Lokal(l.Ordner & "service.lock")))
    End Sub

    <Fact>
    Public Sub Brief_mit_Avaloq_Adresse_plus_DSR_mit_Index()
        Dim pdf As String = l.Dateien("EDKB08", "5001_*_Merged.pdf").Single()
        Dim seiten() As String = PdfSeiten(pdf)
        ' Three pages: the two-page letter, then the DSR.
        Assert.Equal(3, seiten.Length)
        Assert.Contains("Avaloqstrasse 5001", seiten(0))
        ' With OracleAdresse on, the address comes from the Avaloq file and not from the database
        ' street used in the 002 runs.
        Assert.DoesNotContain("Datenbankweg", seiten(0))
        Assert.Contains("Testbrief für Anna Eins", seiten(0))
        Assert.Contains("Ertrag DSR-5001", seiten(2))
        Dim index As New DataSet
        index.ReadXml(l.Dateien("EDKB08", "5001_*_merged.ind").Single())
        Dim zeile As DataRow = index.Tables(0).Rows(0)
        Assert.Equal(IO.Path.GetFileName(pdf), zeile("dateiname"))
        Assert.Equal("0", zeile("blkunde"))
        ' The second letter page carries the barcode text of the document ID followed by page
        ' number 02. Trim drops the trailing blank that Bar25Ics appends.
        Assert.Contains(EDKB14WS.ModMain.Bar25Ics(CStr(zeile("dokumentid")) & "02").Trim(), seiten(1))
    End Sub

    <Fact>
    Public Sub Banklagernde_Kunden_im_Stapel_neueste_zuletzt()
        ' Reads the creation order of the two banklagernd partners from the OK log. The pattern
        ' needs the two blanks after the slash exactly as the log writes them.
        Dim bl() As String = Text.RegularExpressions.Regex.Matches(l.Log("OK"), "Partner (500[23]) /  erstellt").Cast(Of Text.RegularExpressions.Match)().Select(Function(m) m.Groups(1).Value).ToArray()
        Dim stapel() As String = PdfSeiten(l.Dateien("Work", "*_BLStapel.pdf").Single())
        ' Seven pages: three for one customer, one blank separator page, three for the other.
        Assert.Equal(7, stapel.Length)
        ' Here the customer created first fills the first three pages and the later one the last
        ' three. This is the reverse of the 002 run.
        Assert.Contains("Ertrag DSR-" & bl(0), stapel(2))
        Assert.Equal("", stapel(3).Trim())
        Assert.Contains("Ertrag DSR-" & bl(1), stapel(6))
        Dim index As New DataSet
        index.ReadXml(l.Dateien("EDKB08", "5003_*_merged.ind").Single())
        Assert.Equal("1", index.Tables(0).Rows(0)("blkunde"))
    End Sub

    <Fact>
    Public Sub Journal_Protokoll_und_Mail()
        ' Selects rows since the run start, in insertion order. The run opens with Start EDKB14
        ' and closes with Ende EDKB14, the entry Starten001 waited for.
        Dim journal As DataTable = Tabelle("select eintrag from journaleintrag where datumzeit >= @p0 order by journaleintragnr", l.Start)
        Assert.Equal("Start EDKB14", journal.Rows(0)(0))
        Assert.Equal("Ende EDKB14", journal.Rows(journal.Rows.Count - 1)(0))
        Dim zeile As DataRow = l.Protokoll()
        Dim csv As String = Text.Encoding.UTF8.GetString(CType(zeile("okcsv"), Byte()))
        ' The OK CSV columns run Zeit;Partnernr;Kundennr;BLKunde. This line is therefore partner
        ' 5003, customer number 500300000003, marked banklagernd.
        Assert.Contains(";5003;500300000003;Ja;", csv)
        ' The stored BL stack must be a PDF, recognised by its first four bytes.
        Assert.Equal("%PDF", Text.Encoding.ASCII.GetString(CType(zeile("blstapel"), Byte()), 0, 4))
        Dim mail As String = l.Mail()
        Assert.Contains("Dokumente generiert: 3", mail)
        Assert.Contains("Davon banklagernd: 2", mail)
    End Sub
End Class

''' <summary>
''' Ein Dienstlauf mit Office-2010-Vorlage, Begleitbrief über PostScript und Distiller, und zwei
''' abgelehnten Eingaben: ein unbekannter Kunde und ein Depot ohne Avaloq-Adresse.
''' </summary>
Public Class Lauf001Abgelehnt
    ''' <summary>
    ''' Document type 51 with CheckOffice2010 on. ConvertPDFDirect off sends the letter through
    ''' PostScript. DistillerInOutDirs off makes the distiller watch the PS and PDF folders
    ''' themselves.
    ''' </summary>
    Public ReadOnly Lauf As New Lauf("001-abgelehnt", "001", "DoktypeBriefvorlage", "51", "CheckOffice2010", "True", "ConvertPDFDirect", "False", "DistillerInOutDirs", "False", "OracleAdresse", "True", "TimerIntervallInMinuten", "1")

    Public Sub New()
        ' Only 5001 gets an address, so 5004 has a known partner but no Avaloq address.
        File.WriteAllText(Lauf.Bin & "avaloq_adressen.txt", "5001.0000.0001" & vbTab & "Avaloq 5001" & vbTab & "Avaloqstrasse 5001" & vbLf)
        Lauf.DSR("a_5001.xml", "5001.0000.0001", "Ertrag DSR-5001")
        Lauf.DSR("b_5004.xml", "5004.0000.0004", "Ertrag DSR-5004")
        ' Depot 9999.9999.9999 becomes partner 999999999999, which the test data lack.
        Lauf.DSR("c_unbekannt.xml", "9999.9999.9999", "unbekannt")
        Lauf.Distiller("PS", "PDF")
        ' The stop result of Starten001 is not kept in this fixture.
        Lauf.Starten001()
    End Sub
End Class

Public Class Lauf001AbgelehntTests
    Implements IClassFixture(Of Lauf001Abgelehnt)
    Private ReadOnly l As Lauf

    Public Sub New(ByVal f As Lauf001Abgelehnt)
        l = f.Lauf
    End Sub

    <Fact>
    Public Sub Office_2010_Vorlage_über_PostScript_und_Distiller()
        Assert.Single(l.Dateien("DSR", "a_5001.xml.done"))
        Dim seiten() As String = PdfSeiten(l.Dateien("EDKB08", "5001_*_Merged.pdf").Single())
        Assert.Contains("Office-2010-Vorlage für Anna Eins", seiten(0))
        Assert.Contains("Ertrag DSR-5001", seiten(1))
        ' The debug log shows that the template file extension was .docx. No .ps file is left once
        ' the distiller has taken it.
        Assert.Contains("Check_FileExtension Ende: .docx", l.Log("Debug"))
        Assert.Empty(l.Dateien("PS", "*.ps"))
    End Sub

    <Fact>
    Public Sub Unbekannter_Kunde_und_Depot_ohne_Adresse_werden_failed()
        Assert.Single(l.Dateien("DSR", "b_5004.xml.failed"))
        Assert.Single(l.Dateien("DSR", "c_unbekannt.xml.failed"))
        Dim nok As String = l.Log("NOK")
        ' The message text, including the double blank after the colon, must match the log
        ' exactly.
        Assert.Contains("Oracle-Adresse1:  5004.0000.0004 nicht vorhanden", nok)
        Assert.Contains("Partner: 999999999999 nicht vorhanden", nok)
        Assert.Contains("Fehlerhaft: 2", l.Mail())
        ' Auch die Durchgänge, die eine abgelehnte Datei beendet, speichern ihre Protokollzeile
        Dim gespeichert As String = l.ProtokollNOK()
        Assert.Contains("Oracle-Adresse1:  5004.0000.0004 nicht vorhanden", gespeichert)
        Assert.Contains("Partner: 999999999999 nicht vorhanden", gespeichert)
    End Sub
End Class

''' <summary>
''' There is no fixture here, so the test builds and runs its own Lauf.
''' </summary>
Public Class Lauf001OhneAvaloqTests

    <Fact>
    Public Sub Avaloq_nicht_erreichbar_lässt_das_Dokument_scheitern()
        Dim l As New Lauf("001-ohne-avaloq", "001", "DoktypeBriefvorlage", "52", "OracleAdresse", "True", "TimerIntervallInMinuten", "1")
        ' Removing the address file makes every Avaloq lookup fail. File.Delete does not throw if
        ' the copied build output had no such file.
        File.Delete(l.Bin & "avaloq_adressen.txt")
        l.DSR("a_5001.xml", "5001.0000.0001", "Ertrag DSR-5001")
        l.Starten001()
        Assert.Single(l.Dateien("DSR", "a_5001.xml.failed"))
        Assert.Contains("Oracle-Adresse1:  5001.0000.0001 nicht vorhanden", l.Log("NOK"))
    End Sub
End Class
