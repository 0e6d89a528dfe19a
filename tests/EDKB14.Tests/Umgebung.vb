' Hilfen der Tests: Ordner in Backslash-Form wie in den Einstellungen (MONO_IOMAP=all), die
' Datenbank hinter dem SQL-Server-Stand-in, und die Programme als eigene Prozesse.
Imports System.Data.SqlClient
Imports System.Xml

Public Module Umgebung

    ''' <summary>
    ''' Root of every test folder. NeuerOrdner creates each folder anew below it, so earlier runs
    ''' leave nothing behind.
    ''' </summary>
    Public ReadOnly Basis As String = "/tmp/edkb14-test/"
    ''' <summary>
    ''' Used both by the test helpers and, through the connection providers and the Parameters.xml
    ''' of each run, by the programs themselves.
    ''' </summary>
    Public ReadOnly Verbindung As String = "Data Source=127.0.0.1,14330;Initial Catalog=edoka;User ID=edkb14;Password=edkb14;Encrypt=False"
    ''' <summary>
    ''' Module-level flag, so testdaten.sql is executed at most once per test process.
    ''' </summary>
    Private m_testdaten As Boolean

    ''' <summary>Ein leerer Ordner, als Backslash-Pfad mit Backslash am Ende.</summary>
    Public Function NeuerOrdner(ByVal name As String) As String
        ' For example "log" becomes /tmp/edkb14-test/log/ here and is returned as
        ' \tmp\edkb14-test\log\.
        Dim lokal As String = Basis & name & "/"
        ' Deleting recursively first guarantees the returned folder is empty, even when a previous
        ' run used the same name.
        If Directory.Exists(lokal) Then Directory.Delete(lokal, True)
        Directory.CreateDirectory(lokal)
        ' Callers must pass the result through Lokal before using it with file APIs in the test
        ' process.
        Return lokal.Replace("/", "\")
    End Function

    Public Function Lokal(ByVal pfad As String) As String
        ' Inverse of the conversion in NeuerOrdner: every backslash becomes a slash.
        Return pfad.Replace("\", "/")
    End Function

    Public Function Wurzel() As String
        Dim d As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        ' Walks up from the test assembly's folder until it finds the one holding test.sh. Source,
        ' build output and stub paths are all taken relative to that folder.
        While Not File.Exists(Path.Combine(d.FullName, "test.sh"))
            d = d.Parent
        End While
        Return d.FullName & "/"
    End Function

    ''' <summary>Die Testdaten einmal je Lauf laden.</summary>
    Public Sub Testdaten()
        ' Later calls return at once, so both DatenbankTests and every Lauf can call this freely.
        If m_testdaten Then Return
        ' The whole script is sent as one command batch.
        Ausfuehren(File.ReadAllText(Wurzel() & "tests/EDKB14.Tests/testdaten.sql"))
        m_testdaten = True
    End Sub

    Public Sub Ausfuehren(ByVal sql As String)
        Using c As New SqlConnection(Verbindung)
            c.Open()
            ' Using closes the connection even when the command fails.
            Call New SqlCommand(sql, c).ExecuteNonQuery()
        End Using
    End Sub

    Public Function Tabelle(ByVal sql As String, ParamArray werte() As Object) As DataTable
        Dim dt As New DataTable
        Using c As New SqlConnection(Verbindung)
            Dim cmd As New SqlCommand(sql, c)
            For i As Integer = 0 To werte.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, werte(i))
            Next
            ' Fill opens and closes the connection itself, so no explicit Open is needed.
            Call New SqlDataAdapter(cmd).Fill(dt)
        End Using
        Return dt
    End Function

    ''' <summary>Die Seiten eines PDF als Text (pdftotext, Poppler).</summary>
    Public Function PdfSeiten(ByVal pdf As String) As String()
        ' The quotes keep paths with blanks together. The trailing - makes pdftotext write the
        ' text to standard output.
        Dim p As Process = Process.Start(New ProcessStartInfo("pdftotext", """" & Lokal(pdf) & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = Text.Encoding.UTF8})
        ' Reading all output before WaitForExit keeps a full output pipe from blocking the child.
        Dim inhalt As String = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        ' pdftotext ends each page with a form feed, so a three-page file splits into four parts
        ' with an empty last one, which Take drops.
        Return inhalt.Split(ChrW(12)).Take(inhalt.Split(ChrW(12)).Length - 1).ToArray()
    End Function

End Module

''' <summary>
''' Ein Lauf eines Programms in eigenen Ordnern: das Programm wird samt Parameters.xml in einen
''' eigenen Ordner kopiert und dort gestartet, wie es auch sonst läuft.
''' </summary>
Public Class Lauf
    ''' <summary>
    ''' "001" for the EDKB14WS service, "002" for EDKB14.exe; it chooses the build output and the
    ''' path replaced in Parameters.xml.
    ''' </summary>
    Public ReadOnly Teil As String
    ''' <summary>
    ''' The run folder in backslash form, as written into Parameters.xml.
    ''' </summary>
    Public ReadOnly Ordner As String
    ''' <summary>
    ''' The bin folder in slash form, with a trailing slash, usable directly by the test process.
    ''' </summary>
    Public ReadOnly Bin As String
    ''' <summary>
    ''' Set when the Lauf is built. Database queries filter on it to see only rows written by this
    ''' run.
    ''' </summary>
    Public ReadOnly Start As DateTime = Now
    ''' <summary>
    ''' Standard output of EDKB14.exe, filled by Starten002 only.
    ''' </summary>
    Public Ausgabe As String = ""
    ''' <summary>
    ''' Set only by Distiller; DistillerStoppen does nothing while it is Nothing.
    ''' </summary>
    Private m_distiller As Process

    ''' <summary>
    ''' The einstellungen come in pairs of a Parameters.xml element name and its new value.
    ''' </summary>
    Public Sub New(ByVal name As String, ByVal teil As String, ParamArray einstellungen() As String)
        Umgebung.Testdaten()
        Me.Teil = teil
        Ordner = NeuerOrdner(name)
        ' PS\in and PDF\out become nested folders through Lokal, for runs with DistillerInOutDirs
        ' on.
        For Each unter As String In {"DSR", "Work", "PS", "PS\in", "PDF", "PDF\out", "EDKB08", "Log", "bin"}
            Directory.CreateDirectory(Lokal(Ordner & unter))
        Next
        File.Copy(Wurzel() & "EDKB14/src/Trennblatt.pdf", Lokal(Ordner & "Work\Trennblatt.pdf"))
        ' The program and its Parameters.xml are copied into this folder, so every run edits its
        ' own copy of the settings.
        Bin = Lokal(Ordner & "bin\")
        Dim quelle As String = Wurzel() & If(teil = "002", "EDKB14/src/bin/Debug/net48/", "EDKB14WS/src/bin/Debug/net48/")
        For Each datei As String In Directory.GetFiles(quelle)
            File.Copy(datei, Bin & Path.GetFileName(datei))
        Next
        ' Die ausgelieferten Einstellungen, mit den Ordnern dieses Laufs und den Werten des Tests
        Dim xml As New XmlDocument
        xml.Load(Bin & "Parameters.xml")
        For Each knoten As XmlNode In xml.DocumentElement.ChildNodes
            ' Every top-level setting that names the shipped folder for this part now points to
            ' this run's folders instead.
            knoten.InnerText = knoten.InnerText.Replace("\tmp\edkb14\" & teil & "\", Ordner)
        Next
        ' Das Zeitfenster von In_Runtime um die Zeit des Laufs
        xml.DocumentElement.Item("Startzeit").InnerText = Now.AddHours(-1).ToString("HH:mm")
        xml.DocumentElement.Item("RunTimeInStd").InnerText = "2"
        For i As Integer = 0 To einstellungen.Length - 1 Step 2
            ' A name missing from Parameters.xml yields Nothing here, and the assignment throws.
            xml.DocumentElement.Item(einstellungen(i)).InnerText = einstellungen(i + 1)
        Next
        xml.Save(Bin & "Parameters.xml")
    End Sub

    ''' <summary>Eine DSR-Datei mit Depotnummer (Form "5001.0000.0001") und Text.</summary>
    Public Sub DSR(ByVal datei As String, ByVal depot As String, ByVal text As String)
        ' An empty depot leaves out the whole paragraph. The word Depot and the number sit in
        ' separate runs of that paragraph.
        Dim nummer As String = If(depot = "", "", "<w:p><w:r><w:t>Depot</w:t></w:r><w:r><w:t>Nr. " & depot & "</w:t></w:r></w:p>")
        File.WriteAllText(Lokal(Ordner & "DSR\" & datei),
            "<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?>" & vbLf &
            "<w:wordDocument xmlns:w=""http://schemas.microsoft.com/office/word/2003/wordml""><w:body>" & vbLf &
            "<w:p><w:r><w:t>Steuerreport für #Vorname# #Name#</w:t></w:r></w:p>" & vbLf &
            "<w:p><w:r><w:t>Berichtszeitraum: 01.01.2025 - 31.12.2025</w:t></w:r></w:p>" & vbLf &
            nummer & vbLf &
            "<w:p><w:r><w:t>" & text & "</w:t></w:r></w:p>" & vbLf &
            "</w:body></w:wordDocument>" & vbLf)
    End Sub

    ''' <summary>Distillers überwachte Ordner, wie start.sh sie startet.</summary>
    Public Sub Distiller(ByVal ps As String, ByVal pdf As String)
        ' The distiller script watches the PostScript folder and writes into the PDF folder, both
        ' passed in slash form.
        m_distiller = Process.Start(New ProcessStartInfo("bash", Wurzel() & "stubs/Distiller/distiller.sh " & Lokal(Ordner & ps) & " " & Lokal(Ordner & pdf)) With {.UseShellExecute = False})
    End Sub

    ''' <summary>002: ein Lauf von EDKB14.exe bis zu seinem Ende.</summary>
    Public Sub Starten002()
        ' MONO_IOMAP=all lets the program use the backslash paths of Parameters.xml.
        Dim psi As New ProcessStartInfo("mono", "EDKB14.exe") With {.WorkingDirectory = Bin, .UseShellExecute = False, .RedirectStandardOutput = True}
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Dim p As Process = Process.Start(psi)
        Ausgabe = p.StandardOutput.ReadToEnd()
        ' Waits at most ten minutes. A run that does not end in that time fails the test.
        Assert.True(p.WaitForExit(600000))
        ' Stops the distiller only after the program has ended, because the program waits for the
        ' distiller's output.
        DistillerStoppen()
    End Sub

    ''' <summary>
    ''' 001: startet den Dienst mit mono-service, wartet auf das Ende des ersten Laufs (Journal
    ''' "Ende EDKB14") und stoppt ihn. Gibt zurück, ob der Dienst danach beendet ist.
    ''' </summary>
    Public Function Starten001() As Boolean
        ' mono-service writes the service's process ID into the lock file and runs the service
        ' with bin as its folder.
        Dim psi As New ProcessStartInfo("mono-service", "-l:" & Lokal(Ordner & "service.lock") & " -d:" & Bin & " " & Bin & "EDKB14WS.exe") With {.UseShellExecute = False}
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        ' The launcher returns before the service ends, so completion is detected through the lock
        ' file and the journal.
        Process.Start(psi).WaitForExit()
        ' One five-minute deadline covers both the wait for the lock file and the wait for the
        ' journal entry.
        Dim bis As DateTime = Now.AddMinutes(5)
        While Not File.Exists(Lokal(Ordner & "service.lock")) AndAlso Now < bis
            Threading.Thread.Sleep(200)
        End While
        ' If the lock file never appeared, this read throws and the run fails.
        Dim pid As Integer = CInt(File.ReadAllText(Lokal(Ordner & "service.lock")).Trim())
        Try
            ' The end of the first run is the Ende EDKB14 entry written since Start, polled once a
            ' second.
            While Tabelle("select count(*) from journaleintrag where eintrag = 'Ende EDKB14' and datumzeit >= @p0", Start).Rows(0)(0) = 0 AndAlso Now < bis
                Threading.Thread.Sleep(1000)
            End While
        Finally
            DistillerStoppen()
            ' The Finally block stops the service and the distiller even when the wait fails.
            Process.Start("kill", "-TERM " & pid).WaitForExit()
        End Try
        Dim ende As DateTime = Now.AddSeconds(20)
        ' The process counts as ended once its /proc entry is gone; the wait allows up to twenty
        ' seconds.
        While Directory.Exists("/proc/" & pid) AndAlso Now < ende
            Threading.Thread.Sleep(200)
        End While
        Return Not Directory.Exists("/proc/" & pid)
    End Function

    Private Sub DistillerStoppen()
        If m_distiller Is Nothing Then Return
        ' Matches the distiller by its command line, which contains the PS path. Lokal(Ordner &
        ' "PS") also prefixes the PS/in folder.
        Process.Start("pkill", "-f " & Lokal(Ordner & "PS")).WaitForExit()
    End Sub

    Public Function Dateien(ByVal unter As String, ByVal muster As String) As String()
        ' Sorting makes the order independent of the file system, so Single and index access give
        ' the same results every time.
        Return Directory.GetFiles(Lokal(Ordner & unter), muster).OrderBy(Function(f) f).ToArray()
    End Function

    Public Function Log(ByVal art As String) As String
        ' Art is OK, NOK or Debug. All matching log files of the run are joined with line feeds.
        Return String.Join(vbLf, Dateien("Log", "*_" & art & ".txt").Select(Function(f) File.ReadAllText(f)))
    End Function

    ''' <summary>Die Zeile im Protokoll und die Mail dieses Laufs.</summary>
    Public Function Protokoll() As DataRow
        ' Throws if the run wrote no protocol row.
        Return Tabelle("select * from edkb14_protokoll where zeit >= @p0 order by eintragnr", Start).Rows(0)
    End Function

    ''' <summary>Die NOK-Logs aller Protokollzeilen dieses Laufs, aneinandergehängt.</summary>
    Public Function ProtokollNOK() As String
        ' Each noklog blob is decoded as UTF-8; rows without a NOK log are skipped by the query.
        Return String.Concat(Tabelle("select noklog from edkb14_protokoll where zeit >= @p0 and noklog is not null", Start).Rows.Cast(Of DataRow)().Select(Function(r) Text.Encoding.UTF8.GetString(CType(r(0), Byte()))))
    End Function

    Public Function Mail() As String
        ' Takes the mail with the highest mail number since Start, that is the newest one of this
        ' run.
        Return CStr(Tabelle("select meldung from mail_ausgang where erstellt_am >= @p0 order by mailnr desc", Start).Rows(0)(0))
    End Function
End Class
