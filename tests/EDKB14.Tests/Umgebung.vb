' Hilfen der Tests: Ordner in Backslash-Form, wie die Einstellungen sie schreiben (MONO_IOMAP=all).
Public Module Umgebung

    Public ReadOnly Basis As String = "/tmp/edkb14-test/"

    ''' <summary>Ein leerer Ordner, als Backslash-Pfad mit Backslash am Ende.</summary>
    Public Function NeuerOrdner(ByVal name As String) As String
        Dim lokal As String = Basis & name & "/"
        If Directory.Exists(lokal) Then Directory.Delete(lokal, True)
        Directory.CreateDirectory(lokal)
        Return lokal.Replace("/", "\")
    End Function

    Public Function Lokal(ByVal pfad As String) As String
        Return pfad.Replace("\", "/")
    End Function

End Module
