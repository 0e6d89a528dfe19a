' Holds the values of one Vorlagenfeld record as SqlTypes fields on top of clsDBInteractionBase,
' each read and written through a property. iVorlagenfeldnr is the only property whose setter
' rejects Null; the rest store whatever they are given. The current and Old variants of
' iDokumenttypnr and iVorlagenfeldregelnr are separate fields that nothing here keeps in step.
Imports System
Imports System.Data.SqlTypes
Imports EDKB14.edokadb

Namespace edokadb

    ''' <summary>
    ''' DB-Class Vorlagenfeld
    ''' </summary>
    Public Class clsVorlagenfeld
        Inherits clsDBInteractionBase
        ''' <summary>
        ''' SqlBoolean fields default to Null, a third state besides True and False; reading .Value
        ''' while Null throws SqlNullValueException.
        ''' </summary>
        Private m_bEinstiegsmakro As SqlBoolean
        Private m_bAusstiegsmakro As SqlBoolean
        Private m_bAktiv As SqlBoolean
        ''' <summary>
        ''' SqlDateTime cannot hold dates below its minimum, so converting such a DateTime to
        ''' SqlDateTime throws before any setter here sees it.
        ''' </summary>
        Private m_daErstellt_am As SqlDateTime
        Private m_daMutiert_am As SqlDateTime
        Private m_iVorlagenfeldnr As SqlInt32
        Private m_iMandantnr As SqlInt32
        Private m_iDokumenttypnr As SqlInt32
        Private m_iDokumenttypnrOld As SqlInt32
        Private m_iMutierer As SqlInt32
        Private m_iVorlagenfeldregelnr As SqlInt32
        Private m_iVorlagenfeldregelnrOld As SqlInt32
        Private m_sBeginntextmarke As SqlString
        Private m_sFeldname As SqlString
        Private m_sTestdaten As SqlString
        Private m_sEndetextmarke As SqlString

#Region "C'tor"
        ''' <summary>
        ''' Sets no values, so every field stays Null until assigned.
        ''' </summary>
        Public Sub New()
        End Sub
#End Region

#Region "Property iVorlagenfeldnr"
        ''' <summary>
        ''' Assigning Null throws ArgumentOutOfRangeException, but a fresh instance still returns
        ''' Null here because the field is never initialised.
        ''' </summary>
        Public Property iVorlagenfeldnr() As SqlInt32
            Get
                Return m_iVorlagenfeldnr
            End Get
            Set(ByVal Value As SqlInt32)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("iVorlagenfeldnr", "iVorlagenfeldnr can't be NULL")
                End If
                m_iVorlagenfeldnr = Value
            End Set
        End Property
#End Region

#Region "Property iDokumenttypnr"
        Public Property iDokumenttypnr() As SqlInt32
            Get
                Return m_iDokumenttypnr
            End Get
            Set(ByVal Value As SqlInt32)
                m_iDokumenttypnr = Value
            End Set
        End Property
#End Region

#Region "Property iDokumenttypnrOld"
        ''' <summary>
        ''' Setting iDokumenttypnr does not touch this field; both must be assigned separately when
        ''' the old value is needed.
        ''' </summary>
        Public Property iDokumenttypnrOld() As SqlInt32
            Get
                Return m_iDokumenttypnrOld
            End Get
            Set(ByVal Value As SqlInt32)
                m_iDokumenttypnrOld = Value
            End Set
        End Property
#End Region

#Region "Property iVorlagenfeldregelnr"
        Public Property iVorlagenfeldregelnr() As SqlInt32
            Get
                Return m_iVorlagenfeldregelnr
            End Get
            Set(ByVal Value As SqlInt32)
                m_iVorlagenfeldregelnr = Value
            End Set
        End Property
#End Region

#Region "Property iVorlagenfeldregelnrOld"
        ''' <summary>
        ''' Independent of iVorlagenfeldregelnr in the same way: no property copies the current
        ''' value into the Old field.
        ''' </summary>
        Public Property iVorlagenfeldregelnrOld() As SqlInt32
            Get
                Return m_iVorlagenfeldregelnrOld
            End Get
            Set(ByVal Value As SqlInt32)
                m_iVorlagenfeldregelnrOld = Value
            End Set
        End Property
#End Region


#Region "Property sFeldname"
        ''' <summary>
        ''' Stored as given; Null and empty strings are both accepted without checks.
        ''' </summary>
        Public Property sFeldname() As SqlString
            Get
                Return m_sFeldname
            End Get
            Set(ByVal Value As SqlString)
                m_sFeldname = Value
            End Set
        End Property
#End Region

#Region "Property sBeginntextmarke"
        ''' <summary>
        ''' sBeginntextmarke and sEndetextmarke are stored independently; nothing here requires both
        ''' to be set together.
        ''' </summary>
        Public Property sBeginntextmarke() As SqlString
            Get
                Return m_sBeginntextmarke
            End Get
            Set(ByVal Value As SqlString)
                m_sBeginntextmarke = Value
            End Set
        End Property
#End Region

#Region "Property sEndetextmarke"
        Public Property sEndetextmarke() As SqlString
            Get
                Return m_sEndetextmarke
            End Get
            Set(ByVal Value As SqlString)
                m_sEndetextmarke = Value
            End Set
        End Property
#End Region

#Region "Property bEinstiegsmakro"
        ''' <summary>
        ''' Like bAusstiegsmakro below, this SqlBoolean may be True, False or Null, and IsTrue
        ''' reports False for Null.
        ''' </summary>
        Public Property bEinstiegsmakro() As SqlBoolean
            Get
                Return m_bEinstiegsmakro
            End Get
            Set(ByVal Value As SqlBoolean)
                m_bEinstiegsmakro = Value
            End Set
        End Property
#End Region

#Region "Property bAusstiegsmakro"
        Public Property bAusstiegsmakro() As SqlBoolean
            Get
                Return m_bAusstiegsmakro
            End Get
            Set(ByVal Value As SqlBoolean)
                m_bAusstiegsmakro = Value
            End Set
        End Property
#End Region

#Region "Property sTestdaten"
        ''' <summary>
        ''' Pass-through string property with no validation.
        ''' </summary>
        Public Property sTestdaten() As SqlString
            Get
                Return m_sTestdaten
            End Get
            Set(ByVal Value As SqlString)
                m_sTestdaten = Value
            End Set
        End Property
#End Region

#Region "Property iMandantnr"
        ''' <summary>
        ''' Accepts Null; unlike iVorlagenfeldnr there is no check.
        ''' </summary>
        Public Property iMandantnr() As SqlInt32
            Get
                Return m_iMandantnr
            End Get
            Set(ByVal Value As SqlInt32)
                m_iMandantnr = Value
            End Set
        End Property
#End Region

#Region "Property bAktiv"
        ''' <summary>
        ''' An unassigned bAktiv is Null, not False, so comparing it directly yields SqlBoolean.Null
        ''' rather than a plain result.
        ''' </summary>
        Public Property bAktiv() As SqlBoolean
            Get
                Return m_bAktiv
            End Get
            Set(ByVal Value As SqlBoolean)
                m_bAktiv = Value
            End Set
        End Property
#End Region

#Region "Property daErstellt_am"
        ''' <summary>
        ''' daErstellt_am and daMutiert_am are plain stores; this class does not stamp either with
        ''' the current time.
        ''' </summary>
        Public Property daErstellt_am() As SqlDateTime
            Get
                Return m_daErstellt_am
            End Get
            Set(ByVal Value As SqlDateTime)
                m_daErstellt_am = Value
            End Set
        End Property
#End Region

#Region "Property daMutiert_am"
        Public Property daMutiert_am() As SqlDateTime
            Get
                Return m_daMutiert_am
            End Get
            Set(ByVal Value As SqlDateTime)
                m_daMutiert_am = Value
            End Set
        End Property
#End Region

#Region "Property iMutierer"
        ''' <summary>
        ''' Stored as given; nothing ties iMutierer to daMutiert_am.
        ''' </summary>
        Public Property iMutierer() As SqlInt32
            Get
                Return m_iMutierer
            End Get
            Set(ByVal Value As SqlInt32)
                m_iMutierer = Value
            End Set
        End Property
#End Region

    End Class
End Namespace
