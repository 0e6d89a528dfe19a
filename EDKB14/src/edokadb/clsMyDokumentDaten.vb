' Declares clsVorlagenfeld under a new name without adding or overriding any member.
Namespace edokadb
	Public Class clsMyDokumentDaten
		Inherits clsVorlagenfeld

	End Class
End Namespace
