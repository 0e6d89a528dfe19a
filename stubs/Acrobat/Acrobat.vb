' Stand-in for Adobe Acrobat's COM class AcroExch.PDDoc, which can't be had here. Mono's
' CreateObject finds AcroPDDoc by its ProgId; the pages are read and written with PDFsharp.
' As in Acrobat, a call returns -1 on success and 0 on failure.
Option Explicit On

Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports PdfSharp.Pdf
Imports PdfSharp.Pdf.IO

Namespace Acrobat

    Public Interface CAcroPDDoc
        Function Open(ByVal szFullPath As String) As Integer
        Function GetNumPages() As Integer
        Function InsertPages(ByVal nInsertPageAfter As Integer, ByVal iPDDocSource As Object, ByVal nStartPage As Integer, ByVal nNumPages As Integer, ByVal bBookmarks As Integer) As Integer
        Function Save(ByVal nType As Short, ByVal szFullPath As String) As Integer
        Function Close() As Integer
    End Interface

    <ProgId("AcroExch.PDDoc")>
    Public Class AcroPDDoc
        Implements CAcroPDDoc
        ''' <summary>Die Seiten des Dokuments, jede aus einer im Import-Modus gelesenen Datei.</summary>
        Private m_seiten As List(Of PdfPage)

        Public Function Open(ByVal szFullPath As String) As Integer Implements CAcroPDDoc.Open
            Try
                ' Im Speicher gelesen, damit Save auch die geoeffnete Datei ueberschreiben kann
                Dim quelle As PdfDocument = PdfReader.Open(New System.IO.MemoryStream(System.IO.File.ReadAllBytes(szFullPath)), PdfDocumentOpenMode.Import)
                m_seiten = New List(Of PdfPage)(quelle.Pages)
                Return -1
            Catch
                m_seiten = Nothing
                Return 0
            End Try
        End Function

        Public Function GetNumPages() As Integer Implements CAcroPDDoc.GetNumPages
            If m_seiten Is Nothing Then Return -1
            Return m_seiten.Count
        End Function

        ''' <summary>
        ''' Fuegt nNumPages Seiten der Quelle ab nStartPage hinter Seite nInsertPageAfter ein
        ''' (0-basiert; -1 heisst vor der ersten Seite).
        ''' </summary>
        Public Function InsertPages(ByVal nInsertPageAfter As Integer, ByVal iPDDocSource As Object, ByVal nStartPage As Integer, ByVal nNumPages As Integer, ByVal bBookmarks As Integer) As Integer Implements CAcroPDDoc.InsertPages
            Dim quelle As AcroPDDoc = TryCast(iPDDocSource, AcroPDDoc)
            If m_seiten Is Nothing OrElse quelle Is Nothing OrElse quelle.m_seiten Is Nothing Then Return 0
            If nInsertPageAfter < -1 OrElse nInsertPageAfter >= m_seiten.Count Then Return 0
            If nStartPage < 0 OrElse nNumPages < 0 OrElse nStartPage + nNumPages > quelle.m_seiten.Count Then Return 0
            m_seiten.InsertRange(nInsertPageAfter + 1, quelle.m_seiten.GetRange(nStartPage, nNumPages))
            Return -1
        End Function

        Public Function Save(ByVal nType As Short, ByVal szFullPath As String) As Integer Implements CAcroPDDoc.Save
            If m_seiten Is Nothing Then Return 0
            Try
                Dim ziel As New PdfDocument
                For Each seite As PdfPage In m_seiten
                    ziel.AddPage(seite)
                Next
                ziel.Save(szFullPath)
                Return -1
            Catch
                Return 0
            End Try
        End Function

        Public Function Close() As Integer Implements CAcroPDDoc.Close
            If m_seiten Is Nothing Then Return 0
            m_seiten = Nothing
            Return -1
        End Function
    End Class

End Namespace
