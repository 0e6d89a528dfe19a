' Regeln ohne Datenbank: Barcode-Text, Pruefziffer und Logdateien, in beiden Teilen.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each rule is called in EDKB14 and in EDKB14WS with the same input, so the two programs must
''' agree. The assembly attribute above runs tests one at a time because they share Globals, log
''' folders and the database.
''' </summary>
Public Class RegelnTests

    <Fact>
    Public Sub Bar25I_kodiert_Ziffernpaare_und_fuellt_ungerade_Laenge_auf()
        Dim erwartet As String = "{" & Chr(34) & Chr(56) & Chr(78) & "} "
        ' 12345 has odd length and is padded with a leading 0 to 01 23 45. Each pair below 90
        ' becomes the character with code pair plus 33, so 34, 56 and 78. The result is wrapped in
        ' braces with a trailing blank.
        Assert.Equal(erwartet, EDKB14.ModMain.Bar25I("12345"))
        ' EDKB14WS gives the same result with a hyphen inside the digits, so the hyphen plays no
        ' part.
        Assert.Equal(erwartet, EDKB14WS.ModMain.Bar25I("1-2345"))
        ' Paare ab 90 springen auf die Zeichen ab 161
        Assert.Equal("{" & Chr(161) & "} ", EDKB14.ModMain.Bar25I("90"))
        ' 99 gives 170, so from 90 upward a pair maps to pair plus 71.
        Assert.Equal("{" & Chr(170) & "} ", EDKB14WS.ModMain.Bar25I("99"))
    End Sub

    <Fact>
    Public Sub Bar25Ics_haengt_Pruefziffer_an()
        ' "123": 3 + 2 + 9 = 14, Pruefziffer 6, "1236"
        Assert.Equal("{-E} ", EDKB14.ModMain.Bar25Ics("123"))
        Assert.Equal("{-E} ", EDKB14WS.ModMain.Bar25Ics("123"))
        ' Summe durch 10 teilbar gibt 0: "0" -> "00" + 0
        Assert.Equal("{" & Chr(33) & "} ", EDKB14.ModMain.Bar25Ics("0"))
        Assert.Equal("{" & Chr(33) & "} ", EDKB14WS.ModMain.Bar25Ics("0"))
    End Sub

    <Fact>
    Public Sub Pruefziffer_laeuft_durch_die_Tabelle()
        ' Pruefziffer returns two characters, a blank and the digit; callers elsewhere trim it.
        Assert.Equal(" 1", EDKB14.ModMain.Pruefziffer("12"))
        Assert.Equal(" 1", EDKB14WS.ModMain.Pruefziffer("12"))
        ' An empty string yields the digit 0.
        Assert.Equal(" 0", EDKB14.ModMain.Pruefziffer(""))
        ' A 15-digit key body shaped as Generate_Key builds it must give the same check digit in
        ' both programs.
        Assert.Equal(EDKB14.ModMain.Pruefziffer("000202600000001"), EDKB14WS.ModMain.Pruefziffer("000202600000001"))
    End Sub

    <Fact>
    Public Sub In_Runtime_nur_im_Zeitfenster()
        ' Ein Fenster, das vor einer Stunde endete, dann eines um die Zeit des Tests
        EDKB14.Globals.Startzeit = Now.AddHours(-3) : EDKB14.Globals.Endzeit = Now.AddHours(-1)
        EDKB14WS.Globals.Startzeit = EDKB14.Globals.Startzeit : EDKB14WS.Globals.Endzeit = EDKB14.Globals.Endzeit
        ' A window that ended an hour ago lies outside for both programs.
        Assert.False(EDKB14.Globals.In_Runtime())
        Assert.False(EDKB14WS.Globals.In_Runtime())
        EDKB14.Globals.Startzeit = Now.AddHours(-1) : EDKB14.Globals.Endzeit = Now.AddHours(1)
        EDKB14WS.Globals.Startzeit = EDKB14.Globals.Startzeit : EDKB14WS.Globals.Endzeit = EDKB14.Globals.Endzeit
        Assert.True(EDKB14.Globals.In_Runtime())
        Assert.True(EDKB14WS.Globals.In_Runtime())
    End Sub

    <Fact>
    Public Sub Log_schreibt_OK_und_NOK_immer_Debug_nur_im_Debugmodus()
        Dim ordner As String = Umgebung.NeuerOrdner("log")
        ' The last argument False switches debug output off.
        Dim log As New EDKB14.Log(ordner & "ok.txt", ordner & "nok.txt", ordner & "debug.txt", False)
        log.Writelog(EDKB14.Log.Logtype.OK, "gut")
        log.Writelog(EDKB14.Log.Logtype.NOK, "schlecht")
        log.Writelog(EDKB14.Log.Logtype.Debug, "leise")
        ' An OK entry holds a tab, then the text, then a closing double quote.
        Assert.Contains(vbTab & "gut""", File.ReadAllText(Umgebung.Lokal(ordner & "ok.txt")))
        Assert.Contains("schlecht", File.ReadAllText(Umgebung.Lokal(ordner & "nok.txt")))
        ' The debug file exists but stays empty, since ReadAllText would fail on a missing file.
        Assert.Equal("", File.ReadAllText(Umgebung.Lokal(ordner & "debug.txt")))
        Dim log2 As New EDKB14WS.Log(ordner & "ok2.txt", ordner & "nok2.txt", ordner & "debug2.txt", True)
        log2.Writelog(EDKB14WS.Log.Logtype.Debug, "laut")
        Assert.Contains("laut", File.ReadAllText(Umgebung.Lokal(ordner & "debug2.txt")))
        ' With debug on, the debug entry is written, and ok2.txt, never written to, does not
        ' exist.
        Assert.False(File.Exists(Umgebung.Lokal(ordner & "ok2.txt")))
    End Sub

End Class
