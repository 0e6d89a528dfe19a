Namespace edokadb
	''' <summary>
	''' Adds no members. Instances behave exactly like clsKey_tabelle.
	''' </summary>
	Public Class clsMyKey_Tabelle
		Inherits clsKey_tabelle

	End Class
End Namespace
