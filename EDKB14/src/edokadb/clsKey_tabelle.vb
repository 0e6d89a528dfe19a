' Holds one row of a key table as SqlTypes properties, each backed by a private field that starts
' as SQL Null. The setters of iKeynr, sBeschreibung and iKey_wert throw
' ArgumentOutOfRangeException on Null, so once assigned through them those values are always
' present. The remaining five setters store whatever they receive, Null included, and nothing in
' the class relates the fields to one another.
Imports System.Data.SqlClient
Imports System.Data.SqlTypes

Namespace edokadb

#Region " Class clsKey_tabelle "

    Public Class clsKey_tabelle


        Inherits clsDBInteractionBase

#Region " Member variables "
        ''' <summary>
        ''' Each field below stays Null, the default of SqlTypes structures, until its property is
        ''' assigned.
        ''' </summary>
        Private m_bAktiv As System.Data.SqlTypes.SqlBoolean
        Private m_daErstellt_am As System.Data.SqlTypes.SqlDateTime
        Private m_daMutiert_am As System.Data.SqlTypes.SqlDateTime
        Private m_iMutierer As System.Data.SqlTypes.SqlInt32
        ''' <summary>
        ''' This key field and the description and key value can only be replaced by non-Null
        ''' values, but stay Null if never assigned.
        ''' </summary>
        Private m_iKeynr As System.Data.SqlTypes.SqlInt32
        Private m_iKey_wert As System.Data.SqlTypes.SqlInt32
        Private m_iMandantnr As System.Data.SqlTypes.SqlInt32
        Private m_sBeschreibung As System.Data.SqlTypes.SqlString
#End Region     ' Member variables

#Region " clsKey_tabellen -  Public functions "

        ''' <summary>
        ''' Rejects Null so that a key number, once set, cannot be cleared; the exception's
        ''' ParamName is the property name.
        ''' </summary>
        Public Property iKeynr() As System.Data.SqlTypes.SqlInt32
            Get
                Return m_iKeynr
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlInt32)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("iKeynr", "iKeynr can't be NULL")
                Else
                    m_iKeynr = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same Null check; an empty string is not Null and is accepted.
        ''' </summary>
        Public Property sBeschreibung() As System.Data.SqlTypes.SqlString
            Get
                Return m_sBeschreibung
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("sBeschreibung", "sBeschreibung can't be NULL")
                Else
                    m_sBeschreibung = Value
                End If
            End Set
        End Property

        Public Property iKey_wert() As System.Data.SqlTypes.SqlInt32
            Get
                Return m_iKey_wert
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlInt32)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("iKey_wert", "iKey_wert can't be NULL")
                Else
                    m_iKey_wert = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Unlike the three checked properties, this setter and all the ones after it accept Null
        ''' without complaint.
        ''' </summary>
        Public Property iMandantnr() As System.Data.SqlTypes.SqlInt32
            Get
                Return m_iMandantnr
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlInt32)
                m_iMandantnr = Value
            End Set
        End Property

        ''' <summary>
        ''' SqlBoolean has three states, True, False and Null, and all three are stored as given.
        ''' </summary>
        Public Property bAktiv() As System.Data.SqlTypes.SqlBoolean
            Get
                Return m_bAktiv
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlBoolean)
                m_bAktiv = Value
            End Set
        End Property

        Public Property daErstellt_am() As System.Data.SqlTypes.SqlDateTime
            Get
                Return m_daErstellt_am
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlDateTime)
                m_daErstellt_am = Value
            End Set
        End Property

        Public Property daMutiert_am() As System.Data.SqlTypes.SqlDateTime
            Get
                Return m_daMutiert_am
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlDateTime)
                m_daMutiert_am = Value
            End Set
        End Property

        Public Property iMutierer() As System.Data.SqlTypes.SqlInt32
            Get
                Return m_iMutierer
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlInt32)
                m_iMutierer = Value
            End Set
        End Property

#End Region  ' clsKey_tabellen - Public functions

    End Class

#End Region ' clsKey_tabellen Class

End Namespace
