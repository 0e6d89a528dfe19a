' Stand-in for Microsoft Word (Microsoft.Office.Interop.Word), which can't be had here: Word is a
' host program and renderer. It holds the text of a WordprocessingML file paragraph by paragraph,
' with its bookmarks and a header and footer per page, keeps the selection and view state that the
' programs' calls change, and writes the pages as a PDF (PDFsharp) or as PostScript.
Option Explicit On

Imports System.Collections.Generic
Imports System.IO
Imports System.Text
Imports System.Xml.Linq
Imports PdfSharp.Drawing
Imports PdfSharp.Fonts
Imports PdfSharp.Pdf

Namespace Microsoft.Office.Interop.Word

    Public Enum WdUnits
        wdStory = 6
    End Enum

    Public Enum WdGoToItem
        wdGoToBookmark = -1
        wdGoToPage = 1
    End Enum

    Public Enum WdSeekView
        wdSeekMainDocument = 0
        wdSeekCurrentPageHeader = 9
        wdSeekCurrentPageFooter = 10
    End Enum

    Public Enum WdViewType
        wdNormalView = 1
        wdOutlineView = 2
        wdPrintView = 3
    End Enum

    Public Enum WdSpecialPane
        wdPaneNone = 0
    End Enum

    Public Enum WdExportFormat
        wdExportFormatPDF = 17
    End Enum

    Public Enum WdExportOptimizeFor
        wdExportOptimizeForPrint = 0
    End Enum

    Public Enum WdExportRange
        wdExportAllDocument = 0
    End Enum

    Public Enum WdExportItem
        wdExportDocumentContent = 0
    End Enum

    Public Enum WdExportCreateBookmarks
        wdExportCreateNoBookmarks = 0
    End Enum

    Public Class Application
        Private m_documents As New Documents(Me)
        Private m_window As New Window(Me)
        Private m_selection As New Selection(Me)

        Public Property Visible As Boolean
        Public Property ActivePrinter As String = ""

        Public ReadOnly Property Documents As Documents
            Get
                Return m_documents
            End Get
        End Property

        Public ReadOnly Property ActiveDocument As Document
            Get
                If m_documents.Aktiv Is Nothing Then Throw New InvalidOperationException("Kein Dokument geöffnet.")
                Return m_documents.Aktiv
            End Get
        End Property

        Public ReadOnly Property ActiveWindow As Window
            Get
                Return m_window
            End Get
        End Property

        Public ReadOnly Property Selection As Selection
            Get
                Return m_selection
            End Get
        End Property

        ''' <summary>
        ''' Only the active document is cleared. All arguments, including SaveChanges, are ignored
        ''' and nothing is saved, whereas Word's Quit closes every document and the application and
        ''' saves if asked.
        ''' </summary>
        Public Sub Quit(Optional ByVal SaveChanges As Object = Nothing, Optional ByVal OriginalFormat As Object = Nothing, Optional ByVal RouteDocument As Object = Nothing)
            m_documents.Aktiv = Nothing
        End Sub
    End Class

    Public Class Documents
        Private m_app As Application
        Friend Aktiv As Document

        Friend Sub New(ByVal app As Application)
            m_app = app
        End Sub

        ''' <summary>
        ''' The file is read as XML, and only paragraph text, tabs and bookmarks are kept. Word's
        ''' Open also reads binary and other formats and keeps formatting. Opening here replaces the
        ''' single active document instead of adding one to the collection.
        ''' </summary>
        Public Function Open(ByVal FileName As Object) As Document
            Aktiv = New Document(m_app, CStr(FileName))
            m_app.Selection.HomeKey(WdUnits.wdStory)
            m_app.ActiveWindow.ActivePane.View.SeekView = WdSeekView.wdSeekMainDocument
            Return Aktiv
        End Function
    End Class

    Public Class DocumentProperty
        Public Property Value As Object
    End Class

    Public Class DocumentProperties
        Private m_doc As Document

        Friend Sub New(ByVal doc As Document)
            m_doc = doc
        End Sub

        Default Public ReadOnly Property Item(ByVal Name As Object) As DocumentProperty
            Get
                ' Only "Number of Pages" is supported here, and any other name throws
                ' ArgumentException. Word also returns built-in properties such as Title or
                ' Author.
                If UCase(CStr(Name)) <> "NUMBER OF PAGES" Then Throw New ArgumentException(CStr(Name))
                Return New DocumentProperty With {.Value = m_doc.Seitenzahl}
            End Get
        End Property
    End Class

    Public Class Bookmarks
        Private m_doc As Document

        Friend Sub New(ByVal doc As Document)
            m_doc = doc
        End Sub

        Public Function Exists(ByVal Name As String) As Boolean
            Return m_doc.Textmarken.ContainsKey(Name)
        End Function

        Public Sub Add(ByVal Name As String, Optional ByVal Range As Object = Nothing)
            Dim bereich As Range = If(TryCast(Range, Range), m_doc.App.Selection.Range)
            m_doc.Textmarken(Name) = bereich.Position
        End Sub
    End Class

    ''' <summary>
    ''' Eine Stelle im Dokument: Story (Haupttext, Kopf- oder Fusszeile), Seite, Absatz und Zeichen.
    ''' </summary>
    Public Class Position
        Public Story As WdSeekView
        Public Seite As Integer
        Public Absatz As Integer
        Public Zeichen As Integer

        Public Function Kopie() As Position
            Return CType(MemberwiseClone(), Position)
        End Function
    End Class

    Public Class Document
        ''' <summary>Feste Zeilenzahl je Seite; jeder Absatz ist eine Zeile.</summary>
        Public Const ZeilenJeSeite As Integer = 40

        Friend App As Application
        Friend Absaetze As New List(Of String)
        Friend Textmarken As New Dictionary(Of String, Position)
        Friend Kopfzeilen As New Dictionary(Of Integer, List(Of String))
        Friend Fusszeilen As New Dictionary(Of Integer, List(Of String))
        Private m_bookmarks As Bookmarks

        Friend Sub New(ByVal app As Application, ByVal datei As String)
            Me.App = app
            m_bookmarks = New Bookmarks(Me)
            Dim w As XNamespace = "http://schemas.microsoft.com/office/word/2003/wordml"
            Dim xdoc As XDocument = XDocument.Load(datei)
            Dim wurzel As XNamespace = xdoc.Root.Name.Namespace
            If wurzel <> XNamespace.None Then w = wurzel
            For Each p As XElement In xdoc.Descendants(w + "p")
                Dim text As New StringBuilder
                For Each el As XElement In p.Descendants()
                    If el.Name = w + "t" Then
                        text.Append(el.Value)
                    ElseIf el.Name = w + "tab" Then
                        text.Append(vbTab)
                    ElseIf el.Name = w + "bookmarkStart" OrElse (el.Name.LocalName = "annotation" AndAlso CStr(el.Attribute(w + "type")) = "Word.Bookmark.Start") Then
                        Dim name As String = CStr(el.Attribute(w + "name"))
                        If name IsNot Nothing Then
                            Textmarken(name) = New Position With {.Story = WdSeekView.wdSeekMainDocument, .Absatz = Absaetze.Count, .Zeichen = text.Length}
                        End If
                    End If
                Next
                Absaetze.Add(text.ToString())
            Next
            If Absaetze.Count = 0 Then Absaetze.Add("")
        End Sub

        ''' <summary>
        ''' The page count comes from a fixed 40 paragraphs per page, not from layout as in Word.
        ''' For example, 81 paragraphs give (81-1)\40+1 = 3 pages, and a long paragraph still counts
        ''' as one line.
        ''' </summary>
        Friend ReadOnly Property Seitenzahl As Integer
            Get
                Return (Absaetze.Count - 1) \ ZeilenJeSeite + 1
            End Get
        End Property

        Public ReadOnly Property BuiltInDocumentProperties As DocumentProperties
            Get
                Return New DocumentProperties(Me)
            End Get
        End Property

        Public ReadOnly Property Bookmarks As Bookmarks
            Get
                Return m_bookmarks
            End Get
        End Property

        ''' <summary>
        ''' Fuegt Text an einer Stelle ein; danach steht die Stelle hinter dem Text.
        ''' </summary>
        Friend Sub Einfuegen(ByVal pos As Position, ByVal text As String)
            Select Case pos.Story
                Case WdSeekView.wdSeekMainDocument
                    Dim zeilen() As String = text.Replace(vbCrLf, vbCr).Replace(vbLf, vbCr).Split(CChar(vbCr))
                    Dim absatzNr As Integer = pos.Absatz, zeichen As Integer = pos.Zeichen
                    Dim absatz As String = Absaetze(absatzNr)
                    Dim rest As String = absatz.Substring(zeichen)
                    Absaetze(absatzNr) = absatz.Substring(0, zeichen) & zeilen(0)
                    For i As Integer = 1 To zeilen.Length - 1
                        Absaetze.Insert(absatzNr + i, zeilen(i))
                    Next
                    pos.Absatz += zeilen.Length - 1
                    pos.Zeichen = Absaetze(pos.Absatz).Length
                    Absaetze(pos.Absatz) &= rest
                    ' Textmarken hinter der Einfuegestelle ruecken mit; eine an der Stelle selbst bleibt
                    For Each tm As Position In Textmarken.Values
                        If tm.Story <> WdSeekView.wdSeekMainDocument Then Continue For
                        If tm.Absatz > absatzNr Then
                            tm.Absatz += zeilen.Length - 1
                        ElseIf tm.Absatz = absatzNr AndAlso tm.Zeichen > zeichen Then
                            tm.Zeichen = pos.Zeichen + tm.Zeichen - zeichen
                            tm.Absatz = pos.Absatz
                        End If
                    Next
                Case Else
                    ' Header and footer text is kept per page number, so text typed on page 2
                    ' appears only on page 2. In Word a header belongs to a section and shows on
                    ' each of that section's pages.
                    Dim liste As Dictionary(Of Integer, List(Of String)) = If(pos.Story = WdSeekView.wdSeekCurrentPageHeader, Kopfzeilen, Fusszeilen)
                    If Not liste.ContainsKey(pos.Seite) Then liste(pos.Seite) = New List(Of String) From {""}
                    Dim zeilen() As String = text.Replace(vbCrLf, vbCr).Replace(vbLf, vbCr).Split(CChar(vbCr))
                    liste(pos.Seite)(liste(pos.Seite).Count - 1) &= zeilen(0)
                    For i As Integer = 1 To zeilen.Length - 1
                        liste(pos.Seite).Add(zeilen(i))
                    Next
            End Select
        End Sub

        ''' <summary>
        ''' Die Seiten als Zeilen: Kopfzeile, Text, Fusszeile.
        ''' </summary>
        Friend Function Seiten() As List(Of String()())
            Dim ergebnis As New List(Of String()())
            For s As Integer = 1 To Seitenzahl
                Dim kopf As List(Of String) = Nothing
                Dim fuss As List(Of String) = Nothing
                Kopfzeilen.TryGetValue(s, kopf)
                Fusszeilen.TryGetValue(s, fuss)
                Dim text As List(Of String) = Absaetze.GetRange((s - 1) * ZeilenJeSeite, Math.Min(ZeilenJeSeite, Absaetze.Count - (s - 1) * ZeilenJeSeite))
                ergebnis.Add({If(kopf, New List(Of String)).ToArray(), text.ToArray(), If(fuss, New List(Of String)).ToArray()})
            Next
            Return ergebnis
        End Function

        ''' <summary>
        ''' Only PDF is accepted and every other argument is ignored, so Range, From and To never
        ''' limit the pages and OpenAfterExport opens nothing. Word honours these arguments and also
        ''' exports XPS. Text is drawn in one 10-point font without formatting.
        ''' </summary>
        Public Sub ExportAsFixedFormat(ByVal OutputFileName As String, ByVal ExportFormat As WdExportFormat, Optional ByVal OpenAfterExport As Boolean = False, Optional ByVal OptimizeFor As WdExportOptimizeFor = WdExportOptimizeFor.wdExportOptimizeForPrint, Optional ByVal Range As WdExportRange = WdExportRange.wdExportAllDocument, Optional ByVal From As Integer = 1, Optional ByVal [To] As Integer = 1, Optional ByVal Item As WdExportItem = WdExportItem.wdExportDocumentContent, Optional ByVal IncludeDocProps As Boolean = False, Optional ByVal KeepIRM As Boolean = True, Optional ByVal CreateBookmarks As WdExportCreateBookmarks = WdExportCreateBookmarks.wdExportCreateNoBookmarks, Optional ByVal DocStructureTags As Boolean = True, Optional ByVal BitmapMissingFonts As Boolean = True, Optional ByVal UseISO19005_1 As Boolean = False)
            If ExportFormat <> WdExportFormat.wdExportFormatPDF Then Throw New ArgumentException("ExportFormat")
            Schrift.Einrichten()
            Dim pdf As New PdfDocument
            Dim font As New XFont(Schrift.Familie, 10)
            For Each seite As String()() In Seiten()
                Dim page As PdfPage = pdf.AddPage()
                Using gfx As XGraphics = XGraphics.FromPdfPage(page)
                    Dim y As Double = 40
                    For Each zeile As String In seite(0)
                        gfx.DrawString(zeile, font, XBrushes.Black, 50, y) : y += 13
                    Next
                    y = 90
                    For Each zeile As String In seite(1)
                        gfx.DrawString(zeile.Replace(vbTab, "    "), font, XBrushes.Black, 50, y) : y += 16
                    Next
                    y = page.Height.Point - 50
                    For Each zeile As String In seite(2)
                        gfx.DrawString(zeile, font, XBrushes.Black, 50, y) : y += 13
                    Next
                End Using
            Next
            pdf.Save(Pfad(OutputFileName))
        End Sub

        ''' <summary>
        ''' Druckt in eine Datei: die Seiten als PostScript (ISO-Latin-1).
        ''' </summary>
        Public Sub PrintOut(Optional ByVal OutputFileName As Object = Nothing, Optional ByVal PrintToFile As Object = Nothing)
            ' Only printing to a file works here, and without PrintToFile the call throws, whereas
            ' Word sends the job to ActivePrinter. ActivePrinter is never read, and the file is
            ' PostScript built here rather than the printer driver's output.
            If Not CBool(If(PrintToFile, False)) Then Throw New NotSupportedException("Nur Druck in Datei")
            Dim ps As New StringBuilder
            ps.Append("%!PS-Adobe-3.0" & vbLf)
            ps.Append("/F /Helvetica findfont dup length dict begin {1 index /FID ne {def} {pop pop} ifelse} forall /Encoding ISOLatin1Encoding 256 array copy dup 45 /hyphen put def currentdict end definefont pop" & vbLf)
            Dim nr As Integer = 0
            For Each seite As String()() In Seiten()
                nr += 1
                ps.Append("%%Page: " & nr & " " & nr & vbLf & "/F findfont 10 scalefont setfont" & vbLf)
                Dim y As Integer = 800
                For Each zeile As String In seite(0)
                    ps.Append("50 " & y & " moveto (" & PsText(zeile) & ") show" & vbLf) : y -= 13
                Next
                y = 750
                For Each zeile As String In seite(1)
                    ps.Append("50 " & y & " moveto (" & PsText(zeile.Replace(vbTab, "    ")) & ") show" & vbLf) : y -= 16
                Next
                y = 40
                For Each zeile As String In seite(2)
                    ps.Append("50 " & y & " moveto (" & PsText(zeile) & ") show" & vbLf) : y -= 13
                Next
                ps.Append("showpage" & vbLf)
            Next
            ps.Append("%%EOF" & vbLf)
            File.WriteAllBytes(Pfad(CStr(OutputFileName)), Encoding.GetEncoding(28591).GetBytes(ps.ToString()))
        End Sub

        ''' <summary>
        ''' Wie unter Windows: Gross- und Kleinschreibung der Ordner im Pfad zaehlen nicht.
        ''' </summary>
        Friend Shared Function Pfad(ByVal datei As String) As String
            Dim teile() As String = datei.Replace("\", "/").Split("/"c)
            If teile(0) <> "" Then Return datei
            Dim ordner As String = "/"
            For i As Integer = 1 To teile.Length - 2
                Dim gefunden As String = Nothing
                Dim teil As String = teile(i)
                If Directory.Exists(ordner) Then
                    gefunden = Directory.GetDirectories(ordner).FirstOrDefault(Function(d) String.Equals(System.IO.Path.GetFileName(d), teil, StringComparison.OrdinalIgnoreCase))
                End If
                ordner = If(gefunden, System.IO.Path.Combine(ordner, teile(i)))
            Next
            Return System.IO.Path.Combine(ordner, teile(teile.Length - 1))
        End Function

        Private Shared Function PsText(ByVal s As String) As String
            Return s.Replace("\", "\\").Replace("(", "\(").Replace(")", "\)")
        End Function

        ''' <summary>
        ''' SaveChanges is ignored, and edits are never written back to the source file, whereas
        ''' Word saves or prompts as asked.
        ''' </summary>
        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing, Optional ByVal OriginalFormat As Object = Nothing, Optional ByVal RouteDocument As Object = Nothing)
            If App.Documents.Aktiv Is Me Then App.Documents.Aktiv = Nothing
        End Sub
    End Class

    Public Class HeaderFooter
        Private m_isHeader As Boolean

        Friend Sub New(ByVal isHeader As Boolean)
            m_isHeader = isHeader
        End Sub

        Public ReadOnly Property IsHeader As Boolean
            Get
                Return m_isHeader
            End Get
        End Property
    End Class

    Public Class Range
        Friend Position As Position
    End Class

    Public Class Selection
        Private m_app As Application
        Friend Position As New Position With {.Seite = 1}

        Friend Sub New(ByVal app As Application)
            m_app = app
        End Sub

        ''' <summary>
        ''' Unit and Extend are ignored, so any call moves to the start of the current story on page
        ''' 1 and returns 0. Word moves by the given unit and returns the number of characters
        ''' moved.
        ''' </summary>
        Public Function HomeKey(Optional ByVal Unit As Object = Nothing, Optional ByVal Extend As Object = Nothing) As Integer
            Position = New Position With {.Story = Position.Story, .Seite = 1}
            Return 0
        End Function

        ''' <summary>
        ''' Which and Count are ignored, and the page number is taken from Name. Any What other than
        ''' page or bookmark leaves the selection where it is, while Word supports many more GoTo
        ''' items.
        ''' </summary>
        Public Function [GoTo](Optional ByVal What As Object = Nothing, Optional ByVal Which As Object = Nothing, Optional ByVal Count As Object = Nothing, Optional ByVal Name As Object = Nothing) As Range
            Select Case CType(What, WdGoToItem)
                Case WdGoToItem.wdGoToPage
                    Dim seite As Integer = Math.Max(1, Math.Min(CInt(Name), m_app.ActiveDocument.Seitenzahl))
                    Position = New Position With {.Story = WdSeekView.wdSeekMainDocument, .Seite = seite, .Absatz = (seite - 1) * Document.ZeilenJeSeite}
                Case WdGoToItem.wdGoToBookmark
                    Position = m_app.ActiveDocument.Textmarken(CStr(Name)).Kopie()
                    Position.Seite = Position.Absatz \ Document.ZeilenJeSeite + 1
            End Select
            Return Range
        End Function

        Public Sub TypeText(ByVal Text As String)
            m_app.ActiveDocument.Einfuegen(Position, Text)
        End Sub

        Public ReadOnly Property Range As Range
            Get
                Return New Range With {.Position = Position.Kopie()}
            End Get
        End Property

        Public ReadOnly Property HeaderFooter As HeaderFooter
            Get
                If Position.Story = WdSeekView.wdSeekMainDocument Then Throw New InvalidOperationException("Die Markierung steht nicht in einer Kopf- oder Fusszeile.")
                Return New HeaderFooter(Position.Story = WdSeekView.wdSeekCurrentPageHeader)
            End Get
        End Property

        Friend Sub Wechseln(ByVal story As WdSeekView)
            If story = WdSeekView.wdSeekMainDocument Then
                If Position.Story <> story Then Position = New Position With {.Seite = Position.Seite, .Absatz = (Position.Seite - 1) * Document.ZeilenJeSeite}
            Else
                Position = New Position With {.Story = story, .Seite = Position.Seite}
            End If
        End Sub
    End Class

    Public Class View
        Private m_app As Application
        Private m_seekView As WdSeekView = WdSeekView.wdSeekMainDocument

        Friend Sub New(ByVal app As Application)
            m_app = app
        End Sub

        Public Property Type As WdViewType = WdViewType.wdNormalView
        Public Property SplitSpecial As WdSpecialPane = WdSpecialPane.wdPaneNone

        Public Property SeekView As WdSeekView
            Get
                Return m_seekView
            End Get
            Set(ByVal value As WdSeekView)
                ' Kopf- und Fusszeilen gibt es nur in der Seitenlayout-Ansicht
                If value <> WdSeekView.wdSeekMainDocument AndAlso Type <> WdViewType.wdPrintView Then
                    Throw New InvalidOperationException("SeekView verlangt die Seitenlayout-Ansicht.")
                End If
                m_seekView = value
                m_app.Selection.Wechseln(value)
            End Set
        End Property
    End Class

    Public Class Pane
        Private m_view As View
        Private m_window As Window

        Friend Sub New(ByVal window As Window, ByVal view As View)
            m_window = window
            m_view = view
        End Sub

        Public ReadOnly Property View As View
            Get
                Return m_view
            End Get
        End Property

        Public Sub Close()
            m_window.View.SplitSpecial = WdSpecialPane.wdPaneNone
        End Sub
    End Class

    Public Class Window
        Private m_view As View
        Private m_pane As Pane

        Friend Sub New(ByVal app As Application)
            m_view = New View(app)
            m_pane = New Pane(Me, m_view)
        End Sub

        Public ReadOnly Property View As View
            Get
                Return m_view
            End Get
        End Property

        Public ReadOnly Property ActivePane As Pane
            Get
                Return m_pane
            End Get
        End Property

        ''' <summary>
        ''' Index is ignored and the one pane is always returned, even after a split, unlike Word.
        ''' </summary>
        Public ReadOnly Property Panes(ByVal Index As Integer) As Pane
            Get
                Return m_pane
            End Get
        End Property
    End Class

    ''' <summary>
    ''' PDFsharp braucht unter Linux eine Schriftquelle: DejaVu Sans aus Debian (fonts-dejavu-core).
    ''' </summary>
    Friend Class Schrift
        Implements IFontResolver

        Public Const Familie As String = "DejaVu Sans"
        Private Shared m_eingerichtet As Boolean

        Public Shared Sub Einrichten()
            If m_eingerichtet Then Return
            m_eingerichtet = True
            If GlobalFontSettings.FontResolver Is Nothing Then GlobalFontSettings.FontResolver = New Schrift
        End Sub

        Public Function ResolveTypeface(ByVal familyName As String, ByVal isBold As Boolean, ByVal isItalic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
            Return New FontResolverInfo("DejaVuSans")
        End Function

        Public Function GetFont(ByVal faceName As String) As Byte() Implements IFontResolver.GetFont
            Return File.ReadAllBytes("/usr/share/fonts/truetype/dejavu/DejaVuSans.ttf")
        End Function
    End Class

End Namespace
