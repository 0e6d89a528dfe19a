Imports System.Data.SqlClient
Imports System.Data.SqlTypes

Namespace edokadb

#Region " Class clsMitarbeiter"

    ''' <summary>
    ''' Holds one employee record as SqlTypes values. Every field starts as Null. Only
    ''' iMitarbeiternr, iFuermandant, bShowtip and iPartnernr refuse Null when set.
    ''' </summary>
    Public Class clsMitarbeiter
        Inherits clsDBInteractionBase

#Region " Member variables "
        'Member variables
        Private m_bMailempfang As SqlBoolean
        Private m_bEdokaMesasge As SqlBoolean
        Private m_bShowtip As SqlBoolean
        Private m_bAktiv As SqlBoolean
        Private m_bMailDirektVersenden As SqlBoolean
        Private m_bEdoka_mail As SqlBoolean
        Private m_bJournalisierung As SqlBoolean
        Private m_bMailDokumentrueckgang As SqlBoolean
        Private m_daErstellt_am As SqlDateTime
        Private m_daMutiert_am As SqlDateTime
        Private m_iPartnernr As SqlInt32
        Private m_iKlassifizierung As SqlInt32
        Private m_iMutierer As SqlInt32
        Private m_iMandantnr As SqlInt32
        Private m_iFunktionnr As SqlInt32
        Private m_iMitarbeiternr As SqlInt32
        Private m_iFuermandant As SqlInt32
        Private m_iSprache As SqlInt32
        Private m_sRang As SqlString
        Private m_sAnrede As SqlString
        Private m_sKurzzeichen As SqlString
        Private m_sVorname As SqlString
        Private m_sName As SqlString
        Private m_sFax As SqlString
        Private m_sTelefon As SqlString
        Private m_sUnterschrift_text As SqlString
        Private m_sFunktion As SqlString
        Private m_sTgnummer As SqlString
        Private m_sEmail As SqlString

#End Region 'Member variables

#Region " clsMitarbeiter - Public functions "

        ''' <summary>
        ''' Throws ArgumentOutOfRangeException for Null. An unassigned record still reports Null
        ''' here, because the check runs only in the setter.
        ''' </summary>
        Public Property iMitarbeiternr() As SqlInt32
            Get
                ' Returns the stored SqlInt32 as it is. On a record whose number was never
                ' assigned, reading .Value throws SqlNullValueException, so callers should test
                ' IsNull before taking the number out.
                Return m_iMitarbeiternr
            End Get
            Set(ByVal Value As SqlInt32)
                ' Only the Null state is refused here. Zero, negative and very large numbers all
                ' pass, even though the exception type is ArgumentOutOfRangeException.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("iMitarbeiternr", "iMitarbeiternr can't be NULL")
                Else
                    ' The field is overwritten only after the check passes, so a rejected
                    ' assignment keeps the earlier number. For example, after setting 42,
                    ' assigning SqlInt32.Null throws and the getter still returns 42.
                    m_iMitarbeiternr = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Name, contact and text properties accept Null. An empty string is stored as a value, not
        ''' as Null.
        ''' </summary>
        Public Property sVorname() As SqlString
            Get
                Return m_sVorname
            End Get
            Set(ByVal Value As SqlString)
                ' Stored exactly as passed. There is no trimming, case change or length check, so
                ' leading spaces or an overlong name reach the field unchanged.
                m_sVorname = Value
            End Set
        End Property

        Public Property sName() As SqlString
            Get
                Return m_sName
            End Get
            Set(ByVal Value As SqlString)
                ' sName and sVorname are independent fields. Setting one never fills in, clears or
                ' checks the other.
                m_sName = Value
            End Set
        End Property

        Public Property sKurzzeichen() As SqlString
            Get
                Return m_sKurzzeichen
            End Get
            Set(ByVal Value As SqlString)
                ' Any SqlString is stored, including Null. Nothing in this class checks that the
                ' short sign is unique or follows a pattern.
                m_sKurzzeichen = Value
            End Set
        End Property

        Public Property sAnrede() As SqlString
            Get
                Return m_sAnrede
            End Get
            Set(ByVal Value As SqlString)
                m_sAnrede = Value
            End Set
        End Property

        ''' <summary>
        ''' Independent of xtgnummer in clsMyMitarbeiter. Setting one never changes the other.
        ''' </summary>
        Public Property sTgnummer() As SqlString
            Get
                Return m_sTgnummer
            End Get
            Set(ByVal Value As SqlString)
                m_sTgnummer = Value
            End Set
        End Property

        Public Property sEmail() As SqlString
            Get
                Return m_sEmail
            End Get
            Set(ByVal Value As SqlString)
                ' No address format is checked. A value with no at sign is stored just like a
                ' valid one.
                m_sEmail = Value
            End Set
        End Property

        Public Property sFax() As System.Data.SqlTypes.SqlString
            Get
                Return m_sFax
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                ' Free text with no digit or format rule. sFax and sTelefon are set separately and
                ' never compared.
                m_sFax = Value
            End Set
        End Property

        Public Property sTelefon() As System.Data.SqlTypes.SqlString
            Get
                Return m_sTelefon
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                m_sTelefon = Value
            End Set
        End Property

        Public Property sUnterschrift_text() As System.Data.SqlTypes.SqlString
            Get
                Return m_sUnterschrift_text
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                ' The signature text is kept as one SqlString. Since the setter does not edit the
                ' value, any line breaks or trailing spaces inside it survive.
                m_sUnterschrift_text = Value
            End Set
        End Property

        Public Property iFunktionnr() As System.Data.SqlTypes.SqlInt32
            Get
                Return m_iFunktionnr
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlInt32)
                ' iFunktionnr and the text property sFunktion are separate fields. Assigning one
                ' neither sets nor clears the other, so they can disagree.
                m_iFunktionnr = Value
            End Set
        End Property

        Public Property iSprache() As System.Data.SqlTypes.SqlInt32
            Get
                Return m_iSprache
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlInt32)
                ' No range check applies. Any integer, or Null, is stored as the language value.
                m_iSprache = Value
            End Set
        End Property

        Public Property iFuermandant() As System.Data.SqlTypes.SqlInt32
            Get
                Return m_iFuermandant
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlInt32)
                ' Must not be Null, although iMandantnr below may be. The two are checked
                ' differently.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("iFuermandant", "iFuermandant can't be NULL")
                Else
                    ' Reached only for a non-Null value. m_iFuermandant therefore stays Null only
                    ' if the property was never assigned.
                    m_iFuermandant = Value
                End If
            End Set
        End Property

        Public Property bShowtip() As System.Data.SqlTypes.SqlBoolean
            Get
                Return m_bShowtip
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlBoolean)
                ' Refuses Null while every other boolean here accepts it, so bShowtip is always
                ' True or False once set.
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("bShowtip", "bShowtip can't be NULL")
                Else
                    m_bShowtip = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Required like iMitarbeiternr. Assigning SqlInt32.Null throws instead of clearing the
        ''' value.
        ''' </summary>
        Public Property iPartnernr() As System.Data.SqlTypes.SqlInt32
            Get
                Return m_iPartnernr
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlInt32)
                ' The Null test runs on a local copy. SqlInt32 is a structure, so ipn holds the
                ' same value and ipn.IsNull gives the same answer as Value.IsNull.
                Dim ipn As New System.Data.SqlTypes.SqlInt32
                ipn = Value
                If ipn.IsNull Then
                    Throw New ArgumentOutOfRangeException("iPartnernr", "iPartnernr can't be NULL")
                Else
                    ' Assigns Value rather than ipn. Both hold identical contents because the copy
                    ' was made by value.
                    m_iPartnernr = Value
                End If
            End Set
        End Property

        Public Property iMandantnr() As System.Data.SqlTypes.SqlInt32
            Get
                ' Returns Null both when the number was never set and when Null was assigned
                ' explicitly. A reader cannot tell these two cases apart.
                Return m_iMandantnr
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlInt32)
                ' Accepts Null with no check.
                m_iMandantnr = Value
            End Set
        End Property

        ''' <summary>
        ''' Null is kept as a third state besides True and False. Callers testing the value must
        ''' check IsNull first.
        ''' </summary>
        Public Property bAktiv() As System.Data.SqlTypes.SqlBoolean
            Get
                ' A Null result means the flag was never set or was set to Null. Code that
                ' converts it straight to Boolean throws instead of treating it as False.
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
                ' Any SqlDateTime, Null included, replaces the creation stamp. SqlDateTime itself
                ' limits non-Null values to its supported range, and nothing here ties this value
                ' to daMutiert_am.
                m_daErstellt_am = Value
            End Set
        End Property

        Public Property daMutiert_am() As System.Data.SqlTypes.SqlDateTime
            Get
                Return m_daMutiert_am
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlDateTime)
                ' The change stamp is not updated when other properties are set. It moves only
                ' when a caller assigns it, so an edited record keeps its old stamp otherwise.
                m_daMutiert_am = Value
            End Set
        End Property

        Public Property iMutierer() As System.Data.SqlTypes.SqlInt32
            Get
                Return m_iMutierer
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlInt32)
                ' iMutierer and daMutiert_am are stored side by side but set independently.
                ' Setting one leaves the other untouched.
                m_iMutierer = Value
            End Set
        End Property

        Public Property bMailempfang() As System.Data.SqlTypes.SqlBoolean
            Get
                Return m_bMailempfang
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlBoolean)
                ' The mail flags bMailempfang, bMailDirektVersenden, bMailDokumentrueckgang and
                ' bEdoka_mail are separate fields. Setting one never changes another, so any
                ' combination, including Null in some of them, can be stored.
                m_bMailempfang = Value
            End Set
        End Property

        ''' <summary>
        ''' The property name is public as spelled. Renaming it breaks every caller that uses it.
        ''' </summary>
        Public Property bEdokaMesasge() As System.Data.SqlTypes.SqlBoolean
            Get
                Return m_bEdokaMesasge
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlBoolean)
                ' Reads and writes a field with the same spelling. Renaming the property means
                ' updating this field name too, or the two names drift apart.
                m_bEdokaMesasge = Value
            End Set
        End Property

        Public Property sFunktion() As System.Data.SqlTypes.SqlString
            Get
                Return m_sFunktion
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                m_sFunktion = Value
            End Set
        End Property

        Public Property bMailDirektVersenden() As System.Data.SqlTypes.SqlBoolean
            Get
                Return m_bMailDirektVersenden
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlBoolean)
                m_bMailDirektVersenden = Value
            End Set
        End Property

        Public Property sRang() As System.Data.SqlTypes.SqlString
            Get
                Return m_sRang
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlString)
                ' The rank text accepts Null, an empty string or any other text without checks.
                m_sRang = Value
            End Set
        End Property

        Public Property bMailDokumentrueckgang() As System.Data.SqlTypes.SqlBoolean
            Get
                Return m_bMailDokumentrueckgang
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlBoolean)
                m_bMailDokumentrueckgang = Value
            End Set
        End Property

        Public Property iKlassifizierung() As System.Data.SqlTypes.SqlInt32
            Get
                Return m_iKlassifizierung
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlInt32)
                ' Unchecked like iSprache and iFunktionnr. Any integer or Null is stored
                ' unchanged.
                m_iKlassifizierung = Value
            End Set
        End Property

        Public Property bEdoka_mail() As System.Data.SqlTypes.SqlBoolean
            Get
                Return m_bEdoka_mail
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlBoolean)
                ' Stored as given. Null, True and False are all kept, so this flag does not
                ' default to False.
                m_bEdoka_mail = Value
            End Set
        End Property

        Public Property bJournalisierung() As System.Data.SqlTypes.SqlBoolean
            Get
                Return m_bJournalisierung
            End Get
            Set(ByVal Value As System.Data.SqlTypes.SqlBoolean)
                ' The last flag follows the same pattern as the others except bShowtip. Null is
                ' accepted and replaces whatever was stored before.
                m_bJournalisierung = Value
            End Set
        End Property

#End Region ' clsMitarbeiter - Public functions

    End Class

#End Region 'clsMitarbeiter Class

End Namespace
