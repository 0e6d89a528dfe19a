' Extends clsMitarbeiter with one unchecked String property; VB namespace names ignore case, so
' edokaDB is the same namespace as edokadb.
Namespace edokaDB
	Public Class clsMyMitarbeiter

		Inherits EDKB14.edokadb.clsMitarbeiter


#Region " Member variables "
		''' <summary>
		''' A plain String rather than a SqlTypes value, so it is Nothing until set.
		''' </summary>
		Private m_xtgnummer As String
#End Region     ' Member variables

#Region " clsMyMitarbeiter -  Public functions "
		Public Property xtgnummer() As String
			Get
				Return m_xtgnummer
			End Get
			Set(ByVal Value As String)
				m_xtgnummer = Value
			End Set
		End Property
#End Region  ' clsMyMitarbeiter - Public functions

	End Class
End Namespace
