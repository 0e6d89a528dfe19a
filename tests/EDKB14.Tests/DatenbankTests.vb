' Die Datenbankaufrufe, auf denen die Jobs ruhen, durch die Klassen der Programme gegen den
' SQL-Server-Stand-in.
Imports System.Data.SqlTypes
Imports System.Reflection

Public Class DatenbankTests

    ''' <summary>
    ''' xUnit builds a new instance for every test, so this runs before each one. The test data are
    ''' loaded only once per process. Both EDKB14 connection providers are pointed at Verbindung. A
    ''' freshly emptied log folder gets the Log, with debug output off.
    ''' </summary>
    Public Sub New()
        Umgebung.Testdaten()
        EDKB14.Globals.conn.sConnectionString = Verbindung
        EDKB14.Globals.connJournale.sConnectionString = Verbindung
        Dim ordner As String = NeuerOrdner("datenbank")
        EDKB14.Globals.LogEntry = New EDKB14.Log(ordner & "ok.txt", ordner & "nok.txt", ordner & "debug.txt", False)
    End Sub

    <Fact>
    Public Sub SelectOne_von_Partner_Dokumenttyp_und_Vorlage()
        ' Partner 5001 comes from testdaten.sql. SelectOne returns a DataTable whose first row
        ' carries the name.
        Dim partner As New EDKB14.edokadb.clsPartner With {.cpMainConnectionProvider = EDKB14.Globals.conn, .iNRPAR00 = New SqlInt32(5001)}
        Assert.Equal("Eins", partner.SelectOne().Rows(0)("name"))

        Dim typ As New EDKB14.edokadb.clsDokumenttyp With {.cpMainConnectionProvider = EDKB14.Globals.conn, .iDokumenttypnr = New SqlInt32(52)}
        typ.SelectOne()
        Assert.Equal(52, typ.iOffice_vorlagenr.Value)

        ' The template number read from document type 52 goes straight into the template lookup,
        ' so the chain from document type to template is tested as one sequence.
        Dim vorlage As New EDKB14.edokadb.clsOffice_vorlage With {.cpMainConnectionProvider = EDKB14.Globals.conn, .iOffice_vorlagenr = typ.iOffice_vorlagenr}
        vorlage.SelectOne()
        Assert.True(vorlage.bKopfzeile_generieren.Value)
        Assert.Equal("Testbrief", vorlage.sBezeichnung.Value)
    End Sub

    <Fact>
    Public Sub VV_Nummer_findet_den_Partner_oder_gibt_minus_1()
        ' Get_VVPartner is a non-public static member of the module, so it is reached by
        ' reflection. EDKB14 takes the 16-digit form: 0000500100000001 yields 5001, and an unknown
        ' number yields -1.
        Dim suche As MethodInfo = GetType(EDKB14.ModMain).GetMethod("Get_VVPartner", BindingFlags.NonPublic Or BindingFlags.Static)
        Assert.Equal(5001, suche.Invoke(Nothing, {"0000500100000001"}))
        Assert.Equal(-1, suche.Invoke(Nothing, {"0000999999999999"}))
        Dim suche001 As MethodInfo = GetType(EDKB14WS.ModMain).GetMethod("Get_VVPartner", BindingFlags.NonPublic Or BindingFlags.Static)
        ' The constructor only sets the EDKB14 providers, so the EDKB14WS provider is pointed at
        ' the database here. Its variant is then called with the 12-digit form.
        EDKB14WS.Globals.conn.sConnectionString = Verbindung
        Assert.Equal(5002, suche001.Invoke(Nothing, {"500200000002"}))
    End Sub

    <Fact>
    Public Sub Generate_Key_zählt_weiter_und_hängt_die_Prüfziffer_an()
        Dim erster As String = EDKB14.ModMain.Generate_Key()
        Dim zweiter As String = EDKB14.ModMain.Generate_Key()
        Assert.Equal(22, erster.Length)
        Assert.StartsWith("OFFEDK000" & Now.Year, erster)
        ' Characters 13 to 20 hold the eight-digit counter, after OFFEDK000 and the four-digit
        ' year. Two calls in a row therefore differ there by exactly one.
        Assert.Equal(CLng(erster.Substring(13, 8)) + 1, CLng(zweiter.Substring(13, 8)))
        ' The last character is Pruefziffer over the 15 digits from position 6, that is 000, the
        ' year and the counter. Its leading blank is trimmed before the comparison.
        Assert.Equal(EDKB14.ModMain.Pruefziffer(zweiter.Substring(6, 15)).Trim(), zweiter.Substring(21))
        ' Die Verbindung des Providers bleibt für die folgenden Befehle offen
        Dim schluessel As New EDKB14.edokadb.clsMyKey_Tabelle With {.cpMainConnectionProvider = EDKB14.Globals.conn}
        EDKB14.Globals.conn.OpenConnection()
        schluessel.get_dbkey("dokument")
        Assert.Equal(ConnectionState.Open, EDKB14.Globals.conn.scoDBConnection.State)
        EDKB14.Globals.conn.CloseConnection(False)
    End Sub

    <Fact>
    Public Sub BL_Prüfung_die_scheitert_lässt_den_Kunden_nicht_als_nicht_banklagernd_durch()
        Dim pruefung As MethodInfo = GetType(EDKB14.ModMain).GetMethod("check_blkunde", BindingFlags.NonPublic Or BindingFlags.Static)
        Dim pruefung001 As MethodInfo = GetType(EDKB14WS.ModMain).GetMethod("check_blkunde", BindingFlags.NonPublic Or BindingFlags.Static)
        EDKB14WS.Globals.conn.sConnectionString = Verbindung
        Assert.True(pruefung.Invoke(Nothing, {5002}))
        ' With the database function renamed, both programs must raise an error rather than answer
        ' False. Invoke wraps that error in TargetInvocationException. The Finally block restores
        ' the name for later tests and fixtures.
        Ausfuehren("ALTER FUNCTION sp_edex_bl_check_blkunde(int) RENAME TO sp_edex_bl_check_blkunde_weg")
        Try
            Assert.Throws(Of TargetInvocationException)(Function() pruefung.Invoke(Nothing, {5002}))
            Assert.Throws(Of TargetInvocationException)(Function() pruefung001.Invoke(Nothing, {5002}))
        Finally
            Ausfuehren("ALTER FUNCTION sp_edex_bl_check_blkunde_weg(int) RENAME TO sp_edex_bl_check_blkunde")
        End Try
    End Sub

    <Fact>
    Public Sub Journaleintrag_wird_geschrieben()
        ' The Guid makes the text unique, so exactly one journal row can match it.
        Dim text As String = "Journaltest " & Guid.NewGuid().ToString()
        EDKB14.Globals.DivFnkt.InsertJournale(text, EDKB14.clsDivFnkt.Enum_InfoTyp.Information)
        Dim zeilen As DataTable = Tabelle("select journalnr from journaleintrag where eintrag = @p0", text)
        Assert.Equal(1, zeilen.Rows.Count)
        Assert.Equal(-3, zeilen.Rows(0)(0))
    End Sub

End Class
