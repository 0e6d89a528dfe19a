' Stand-in for Syncfusion.Pdf (its merge), which needs a paid licence key. The documents are read
' and written with PDFsharp.
Option Explicit On

Imports PdfSharp.Pdf.IO

Namespace Syncfusion.Pdf

    Public MustInherit Class PdfDocumentBase
        Protected m_doc As New PdfSharp.Pdf.PdfDocument

        ''' <summary>
        ''' Alle Seiten der Dateien in ihrer Reihenfolge in einem neuen Dokument.
        ''' </summary>
        Public Shared Function Merge(ByVal paths As String()) As PdfDocument
            Dim ergebnis As New PdfDocument
            For Each pfad As String In paths
                ' Im Speicher gelesen, damit Save eine der Quelldateien ueberschreiben kann
                Dim quelle As PdfSharp.Pdf.PdfDocument = PdfReader.Open(New IO.MemoryStream(IO.File.ReadAllBytes(pfad)), PdfDocumentOpenMode.Import)
                For Each seite As PdfSharp.Pdf.PdfPage In quelle.Pages
                    ergebnis.m_doc.AddPage(seite)
                Next
            Next
            Return ergebnis
        End Function

        Public Sub Save(ByVal filename As String)
            m_doc.Save(filename)
        End Sub

        Public Sub Close()
            m_doc.Close()
        End Sub
    End Class

    Public Class PdfDocument
        Inherits PdfDocumentBase
    End Class

End Namespace
