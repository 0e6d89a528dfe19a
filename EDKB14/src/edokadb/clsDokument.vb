' Holds one record's values in private SqlTypes fields, each paired with a public property whose
' getter returns the field and whose setter overwrites it. The members here touch each field only
' inside its own getter and setter, so values go in through a setter and come out through the
' matching getter, and nothing is derived or cross-checked between fields. The fields have no
' initializers, so each starts as the default of its structure, which for SqlBoolean, SqlDateTime,
' SqlInt32 and SqlString is Null. The one rule enforced is that sDokumentid cannot be assigned
' Null. No setter checks range, format or consistency, and the members impose no order of calls.
Namespace edokadb
''' <summary>
''' Inherits clsDBInteractionBase, but none of the members below call into it. Instances are mutable
''' and no setter takes a lock, so an instance written from more than one thread needs outside
''' synchronization.
''' </summary>
Public Class clsDokument
    Inherits clsDBInteractionBase
    ''' <summary>
    ''' The SqlBoolean fields have three states: True, False and Null. Reading .Value on a Null one
    ''' throws SqlNullValueException. IsTrue and IsFalse both return False for Null, so a caller
    ''' that tests only IsTrue treats Null like False.
    ''' </summary>
    Private m_bBereit_zur_archivierung As SqlTypes.SqlBoolean
    Private m_bAusgangsarchiviert As SqlTypes.SqlBoolean
    Private m_bUnvollstaendig As SqlTypes.SqlBoolean
    Private m_bGesperrt As SqlTypes.SqlBoolean
    Private m_bAuserstuebernahme As SqlTypes.SqlBoolean
    Private m_bZu_retournieren As SqlTypes.SqlBoolean
    Private m_bAmsdokument As SqlTypes.SqlBoolean
    Private m_bAktiv As SqlTypes.SqlBoolean
    Private m_bZustaendig_kube As SqlTypes.SqlBoolean
    Private m_bEingangsarchiviert As SqlTypes.SqlBoolean
    Private m_bVertraulich As SqlTypes.SqlBoolean
    Private m_bFapartnerwechsel As SqlTypes.SqlBoolean
    Private m_bBl_scan As SqlTypes.SqlBoolean
    Private m_bOfficedokumentgeloescht As SqlTypes.SqlBoolean
    Private m_bFAStatuswechsel As SqlTypes.SqlBoolean
    Private m_bFAVerantwortlicherwechsel As SqlTypes.SqlBoolean
    Private m_bBldossier As SqlTypes.SqlBoolean
    Private m_bBedRRetourniert As SqlTypes.SqlBoolean
    ''' <summary>
    ''' SqlDateTime has a narrower range than DateTime and stores time in steps of about 3 ms.
    ''' Converting DateTime.MinValue into one of these fields therefore throws SqlTypeException
    ''' before any setter runs. A stored time can also read back slightly different from the
    ''' DateTime it came from.
    ''' </summary>
    Private m_daArchivierungsdatum As SqlTypes.SqlDateTime
    Private m_daTermin As SqlTypes.SqlDateTime
    Private m_daDatum_ausgangsarchivierung As SqlTypes.SqlDateTime
    Private m_daErstellungsdatum As SqlTypes.SqlDateTime
    Private m_daDatum_eingangsarchivierung As SqlTypes.SqlDateTime
    Private m_daGesperrtam As SqlTypes.SqlDateTime
    Private m_daErinnerungam As SqlTypes.SqlDateTime
    Private m_daMutiertam As SqlTypes.SqlDateTime
    Private m_daErstelltam As SqlTypes.SqlDateTime
    ''' <summary>
    ''' Arithmetic on SqlInt32 gives Null when either operand is Null. It throws OverflowException
    ''' instead of wrapping, so SqlInt32.MaxValue + 1 throws. No setter below checks the sign or
    ''' range of these numbers.
    ''' </summary>
    Private m_iUnterschriftrechts As SqlTypes.SqlInt32
    Private m_iAnzeigeStatus As SqlTypes.SqlInt32
    Private m_iPostzustellung As SqlTypes.SqlInt32
    Private m_iStatusnr As SqlTypes.SqlInt32
    Private m_iAufbewahrung_elektronisch As SqlTypes.SqlInt32
    Private m_iMonierung_in_tagen As SqlTypes.SqlInt32
    Private m_iAufbewahrung_phaysisch As SqlTypes.SqlInt32
    Private m_iBearbeitung_nach_abschluss As SqlTypes.SqlInt32
    Private m_iIn_edoka_datenbank As SqlTypes.SqlInt32
    Private m_iDokdurchkubeweitergegeben As SqlTypes.SqlInt32
    ''' <summary>
    ''' Kept apart from m_iMutierertieam below: each has its own property, and neither setter writes
    ''' the other field.
    ''' </summary>
    Private m_iMutiererteam As SqlTypes.SqlInt32
    Private m_iBRVernichtungnachTagen As SqlTypes.SqlInt32
    Private m_iBearbeitungszeit_in_minuten As SqlTypes.SqlInt32
    Private m_iBck As SqlTypes.SqlInt32
    Private m_iGesperrt_durch As SqlTypes.SqlInt32
    ''' <summary>
    ''' Written and read only through iMutierertieam. A value assigned there is not visible through
    ''' iMutiererteam, and the reverse is also true.
    ''' </summary>
    Private m_iMutierertieam As SqlTypes.SqlInt32
    Private m_iDokumenttypnr As SqlTypes.SqlInt32
    Private m_iMa_eingangsarchivierung As SqlTypes.SqlInt32
    Private m_iMa_ausgangsarchivierung As SqlTypes.SqlInt32
    Private m_iMutierer As SqlTypes.SqlInt32
    ''' <summary>
    ''' Independent of m_iMitarbeiternr on the next line: the two are set and read through separate
    ''' properties with no link between them.
    ''' </summary>
    Private m_iMitarbeiternr1 As SqlTypes.SqlInt32
    Private m_iMitarbeiternr As SqlTypes.SqlInt32
    Private m_iNrpar00 As SqlTypes.SqlInt32
    Private m_iErstellerteam As SqlTypes.SqlInt32
    Private m_iErsteller As SqlTypes.SqlInt32
    Private m_iZustaendiger As SqlTypes.SqlInt32
    Private m_iColdstatus As SqlTypes.SqlInt32
    Private m_iVerantwortlich As SqlTypes.SqlInt32
    Private m_iUnterschriftlinks As SqlTypes.SqlInt32
    Private m_iBarcodenr As SqlTypes.SqlInt32
    Private m_iStatus_edoka_batch_ausgang As SqlTypes.SqlInt32
    Private m_iStatus_edoka_batch_eingang As SqlTypes.SqlInt32
    ''' <summary>
    ''' By default, comparing two SqlStrings with = ignores case, kana type and width, and the
    ''' result is Null when either side is Null. An empty SqlString is not Null, and only
    ''' m_sDokumentid is guarded against Null.
    ''' </summary>
    Private m_sDokumentname As SqlTypes.SqlString
    Private m_sColddokumentid As SqlTypes.SqlString
    Private m_sBedRDokumentid As SqlTypes.SqlString
    Private m_sVvnr As SqlTypes.SqlString
    ''' <summary>
    ''' Starts as Null like every other field. The setter keeps it from being set back to Null, but
    ''' an instance whose sDokumentid was never assigned still returns Null from the getter.
    ''' </summary>
    Private m_sDokumentid As SqlTypes.SqlString
    ''' <summary>
    ''' Separate from m_sDokumentid and has no Null guard, so it can hold Null while m_sDokumentid
    ''' does not, or the reverse.
    ''' </summary>
    Private m_sDokumentidn As SqlTypes.SqlString
    ''' <summary>
    ''' m_sFanummer3, m_sFANummer1 and m_sFANummer2 are three unrelated stores despite their similar
    ''' names; setting one changes neither of the others.
    ''' </summary>
    Private m_sFanummer3 As SqlTypes.SqlString
    Private m_sZustelladresse As SqlTypes.SqlString
    Private m_sBemerkung As SqlTypes.SqlString
    Private m_sBezeichnung As SqlTypes.SqlString
    Private m_sLoeschgrund As SqlTypes.SqlString
    Private m_sAnredezustelladresse As SqlTypes.SqlString
    Private m_sBemerkunguvm As SqlTypes.SqlString
    Private m_sSpeicherort As SqlTypes.SqlString
    Private m_sFANummer1 As SqlTypes.SqlString
    Private m_sFANummer2 As SqlTypes.SqlString
    Private m_sVersandadresse As SqlTypes.SqlString
    Private m_sColdfolder As SqlTypes.SqlString
    Private m_sColdschema As SqlTypes.SqlString
    ''' <summary>
    ''' The guard rejects only SQL Null. SqlString.Empty, or a string of spaces, passes the IsNull
    ''' test and is stored as given.
    ''' </summary>
    Public Property sDokumentid() As SqlTypes.SqlString
        Get
            Return m_sDokumentid
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            ' The check runs before the assignment. Setting SqlString.Null therefore throws
            ' ArgumentOutOfRangeException with parameter name sDokumentid and leaves the previous
            ' value in m_sDokumentid unchanged.
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("sDokumentid", "sDokumentid can't be NULL")
            End If
            m_sDokumentid = Value
        End Set
    End Property
    ''' <summary>
    ''' This and every property after it is a plain pass-through. Assigning SqlInt32.Null clears the
    ''' stored value, and readers must check IsNull before using .Value.
    ''' </summary>
    Public Property iMitarbeiternr() As SqlTypes.SqlInt32
        Get
            Return m_iMitarbeiternr
        End Get
        Set(ByVal Value As SqlTypes.SqlInt32)
            m_iMitarbeiternr = Value
        End Set
    End Property
    Public Property iMitarbeiternr1() As SqlTypes.SqlInt32
        Get
            Return m_iMitarbeiternr1
        End Get
        Set(ByVal Value As SqlTypes.SqlInt32)
            m_iMitarbeiternr1 = Value
        End Set
    End Property
    Public Property iNrpar00() As SqlTypes.SqlInt32
        Get
            Return m_iNrpar00
        End Get
        Set(ByVal Value As SqlTypes.SqlInt32)
            m_iNrpar00 = Value
        End Set
    End Property
    Public Property sDokumentidn() As SqlTypes.SqlString
        Get
            Return m_sDokumentidn
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            m_sDokumentidn = Value
        End Set
    End Property
    Public Property sDokumentname() As SqlTypes.SqlString
        Get
            Return m_sDokumentname
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            m_sDokumentname = Value
        End Set
    End Property
    Public Property iErsteller() As SqlTypes.SqlInt32
        Get
            Return m_iErsteller
        End Get
        Set(ByVal Value As SqlTypes.SqlInt32)
            m_iErsteller = Value
        End Set
    End Property
    Public Property iErstellerteam() As SqlTypes.SqlInt32
        Get
            Return m_iErstellerteam
        End Get
        Set(ByVal Value As SqlTypes.SqlInt32)
            m_iErstellerteam = Value
        End Set
    End Property
    ''' <summary>
    ''' Has no link to daErstellungsdatum. Each reads and writes its own field, so the two can hold
    ''' different dates or one can be Null.
    ''' </summary>
    Public Property daErstelltam() As SqlTypes.SqlDateTime
        Get
            Return m_daErstelltam
        End Get
        Set(ByVal Value As SqlTypes.SqlDateTime)
            m_daErstelltam = Value
        End Set
    End Property
    ''' <summary>
    ''' iMutierer, iMutierertieam, iMutiererteam and daMutiertam are each set on their own; no
    ''' setter fills in or clears the others when one changes.
    ''' </summary>
    Public Property iMutierer() As SqlTypes.SqlInt32
        Get
            Return m_iMutierer
        End Get
        Set(ByVal Value As SqlTypes.SqlInt32)
            m_iMutierer = Value
        End Set
    End Property
    Public Property iMutierertieam() As SqlTypes.SqlInt32
        Get
            Return m_iMutierertieam
        End Get
        Set(ByVal Value As SqlTypes.SqlInt32)
            m_iMutierertieam = Value
        End Set
    End Property
    Public Property daMutiertam() As SqlTypes.SqlDateTime
        Get
            Return m_daMutiertam
        End Get
        Set(ByVal Value As SqlTypes.SqlDateTime)
            m_daMutiertam = Value
        End Set
    End Property
    Public Property sSpeicherort() As SqlTypes.SqlString
        Get
            Return m_sSpeicherort
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            m_sSpeicherort = Value
        End Set
    End Property
    ''' <summary>
    ''' bGesperrt, iGesperrt_durch and daGesperrtam are separate stores. Changing bGesperrt neither
    ''' fills nor clears the other two, so keeping the three consistent is the caller's job.
    ''' </summary>
    Public Property bGesperrt() As SqlTypes.SqlBoolean
        Get
            Return m_bGesperrt
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            m_bGesperrt = Value
        End Set
    End Property
    Public Property iGesperrt_durch() As SqlTypes.SqlInt32
        Get
            Return m_iGesperrt_durch
        End Get
        Set(ByVal Value As SqlTypes.SqlInt32)
            m_iGesperrt_durch = Value
        End Set
    End Property
    Public Property daGesperrtam() As SqlTypes.SqlDateTime
        Get
            Return m_daGesperrtam
        End Get
        Set(ByVal Value As SqlTypes.SqlDateTime)
            m_daGesperrtam = Value
        End Set
    End Property
    ''' <summary>
    ''' Accepts Null, empty or any length of text. Any length limit is not checked here, so an
    ''' overlong value passes through this setter unchanged.
    ''' </summary>
    Public Property sBezeichnung() As SqlTypes.SqlString
        Get
            Return m_sBezeichnung
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            m_sBezeichnung = Value
        End Set
    End Property
    Public Property sBemerkung() As SqlTypes.SqlString
        Get
            Return m_sBemerkung
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            m_sBemerkung = Value
        End Set
    End Property
    Public Property bAuserstuebernahme() As SqlTypes.SqlBoolean
        Get
            Return m_bAuserstuebernahme
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            m_bAuserstuebernahme = Value
        End Set
    End Property
    ''' <summary>
    ''' Any Int32 or Null is stored as given; the setter does not check that the number is in any
    ''' list or range.
    ''' </summary>
    Public Property iDokumenttypnr() As SqlTypes.SqlInt32
        Get
            Return m_iDokumenttypnr
        End Get
        Set(ByVal Value As SqlTypes.SqlInt32)
            m_iDokumenttypnr = Value
        End Set
    End Property
    Public Property bUnvollstaendig() As SqlTypes.SqlBoolean
        Get
            Return m_bUnvollstaendig
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            m_bUnvollstaendig = Value
        End Set
    End Property
    Public Property sBemerkunguvm() As SqlTypes.SqlString
        Get
            Return m_sBemerkunguvm
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            m_sBemerkunguvm = Value
        End Set
    End Property
    ''' <summary>
    ''' This flag and bAusgangsarchiviert are independent booleans. The setters enforce no order
    ''' between them, such as one having to be True before the other.
    ''' </summary>
    Public Property bBereit_zur_archivierung() As SqlTypes.SqlBoolean
        Get
            Return m_bBereit_zur_archivierung
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            m_bBereit_zur_archivierung = Value
        End Set
    End Property
    ''' <summary>
    ''' Setting this flag does not stamp daDatum_ausgangsarchivierung or iMa_ausgangsarchivierung.
    ''' Each of the three must be assigned separately.
    ''' </summary>
    Public Property bAusgangsarchiviert() As SqlTypes.SqlBoolean
        Get
            Return m_bAusgangsarchiviert
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            m_bAusgangsarchiviert = Value
        End Set
    End Property
    Public Property daDatum_ausgangsarchivierung() As SqlTypes.SqlDateTime
        Get
            Return m_daDatum_ausgangsarchivierung
        End Get
        Set(ByVal Value As SqlTypes.SqlDateTime)
            m_daDatum_ausgangsarchivierung = Value
        End Set
    End Property
    Public Property iMa_ausgangsarchivierung() As SqlTypes.SqlInt32
        Get
            Return m_iMa_ausgangsarchivierung
        End Get
        Set(ByVal Value As SqlTypes.SqlInt32)
            m_iMa_ausgangsarchivierung = Value
        End Set
    End Property
    Public Property bZu_retournieren() As SqlTypes.SqlBoolean
        Get
            Return m_bZu_retournieren
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            m_bZu_retournieren = Value
        End Set
    End Property
    ''' <summary>
    ''' Mirrors bAusgangsarchiviert: daDatum_eingangsarchivierung and iMa_eingangsarchivierung are
    ''' neither filled nor cleared when this flag changes.
    ''' </summary>
    Public Property bEingangsarchiviert() As SqlTypes.SqlBoolean
        Get
            Return m_bEingangsarchiviert
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            m_bEingangsarchiviert = Value
        End Set
    End Property
    Public Property daDatum_eingangsarchivierung() As SqlTypes.SqlDateTime
        Get
            Return m_daDatum_eingangsarchivierung
        End Get
        Set(ByVal Value As SqlTypes.SqlDateTime)
            m_daDatum_eingangsarchivierung = Value
        End Set
    End Property
    Public Property iMa_eingangsarchivierung() As SqlTypes.SqlInt32
        Get
            Return m_iMa_eingangsarchivierung
        End Get
        Set(ByVal Value As SqlTypes.SqlInt32)
            m_iMa_eingangsarchivierung = Value
        End Set
    End Property
    ''' <summary>
    ''' The two batch status integers are stored without a range check. They have no link to each
    ''' other or to the archiving flags above.
    ''' </summary>
    Public Property iStatus_edoka_batch_ausgang() As SqlTypes.SqlInt32
        Get
            Return m_iStatus_edoka_batch_ausgang
        End Get
        Set(ByVal Value As SqlTypes.SqlInt32)
            m_iStatus_edoka_batch_ausgang = Value
        End Set
    End Property
    Public Property iStatus_edoka_batch_eingang() As SqlTypes.SqlInt32
        Get
            Return m_iStatus_edoka_batch_eingang
        End Get
        Set(ByVal Value As SqlTypes.SqlInt32)
            m_iStatus_edoka_batch_eingang = Value
        End Set
    End Property
    Public Property sLoeschgrund() As SqlTypes.SqlString
        Get
            Return m_sLoeschgrund
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            m_sLoeschgrund = Value
        End Set
    End Property
    ''' <summary>
    ''' iColdstatus, sColddokumentid, sColdfolder and sColdschema are independent. The setters do
    ''' not require any one of them to be set before the others.
    ''' </summary>
    Public Property iColdstatus() As SqlTypes.SqlInt32
        Get
            Return m_iColdstatus
        End Get
        Set(ByVal Value As SqlTypes.SqlInt32)
            m_iColdstatus = Value
        End Set
    End Property
    Public Property sVersandadresse() As SqlTypes.SqlString
        Get
            Return m_sVersandadresse
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            m_sVersandadresse = Value
        End Set
    End Property
    Public Property iBarcodenr() As SqlTypes.SqlInt32
        Get
            Return m_iBarcodenr
        End Get
        Set(ByVal Value As SqlTypes.SqlInt32)
            m_iBarcodenr = Value
        End Set
    End Property
    Public Property sColddokumentid() As SqlTypes.SqlString
        Get
            Return m_sColddokumentid
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            m_sColddokumentid = Value
        End Set
    End Property
    ''' <summary>
    ''' Null, True and False are all accepted. A caller that maps this flag onto a plain Boolean has
    ''' to choose what Null becomes.
    ''' </summary>
    Public Property bAmsdokument() As SqlTypes.SqlBoolean
        Get
            Return m_bAmsdokument
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            m_bAmsdokument = Value
        End Set
    End Property
    Public Property iVerantwortlich() As SqlTypes.SqlInt32
        Get
            Return m_iVerantwortlich
        End Get
        Set(ByVal Value As SqlTypes.SqlInt32)
            m_iVerantwortlich = Value
        End Set
    End Property
    ''' <summary>
    ''' iVerantwortlich, iZustaendiger and bZustaendig_kube are unrelated fields here. Setting one
    ''' leaves the others as they were.
    ''' </summary>
    Public Property iZustaendiger() As SqlTypes.SqlInt32
        Get
            Return m_iZustaendiger
        End Get
        Set(ByVal Value As SqlTypes.SqlInt32)
            m_iZustaendiger = Value
        End Set
    End Property
    ''' <summary>
    ''' iUnterschriftlinks and iUnterschriftrechts are independent. Nothing stops the two from
    ''' holding the same number, or either from being Null.
    ''' </summary>
    Public Property iUnterschriftlinks() As SqlTypes.SqlInt32
        Get
            Return m_iUnterschriftlinks
        End Get
        Set(ByVal Value As SqlTypes.SqlInt32)
            m_iUnterschriftlinks = Value
        End Set
    End Property
    Public Property iUnterschriftrechts() As SqlTypes.SqlInt32
        Get
            Return m_iUnterschriftrechts
        End Get
        Set(ByVal Value As SqlTypes.SqlInt32)
            m_iUnterschriftrechts = Value
        End Set
    End Property
    Public Property iPostzustellung() As SqlTypes.SqlInt32
        Get
            Return m_iPostzustellung
        End Get
        Set(ByVal Value As SqlTypes.SqlInt32)
            m_iPostzustellung = Value
        End Set
    End Property
    ''' <summary>
    ''' A Null here makes both bAktiv.IsTrue and bAktiv.IsFalse return False. bAktiv.Value throws
    ''' SqlNullValueException.
    ''' </summary>
    Public Property bAktiv() As SqlTypes.SqlBoolean
        Get
            Return m_bAktiv
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            m_bAktiv = Value
        End Set
    End Property
    ''' <summary>
    ''' Stored as given, with no check against iAnzeigeStatus or any other status field.
    ''' </summary>
    Public Property iStatusnr() As SqlTypes.SqlInt32
        Get
            Return m_iStatusnr
        End Get
        Set(ByVal Value As SqlTypes.SqlInt32)
            m_iStatusnr = Value
        End Set
    End Property
    Public Property bZustaendig_kube() As SqlTypes.SqlBoolean
        Get
            Return m_bZustaendig_kube
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            m_bZustaendig_kube = Value
        End Set
    End Property
    ''' <summary>
    ''' sZustelladresse, sAnredezustelladresse and sVersandadresse are separate strings; none is
    ''' copied into another by these setters.
    ''' </summary>
    Public Property sZustelladresse() As SqlTypes.SqlString
        Get
            Return m_sZustelladresse
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            m_sZustelladresse = Value
        End Set
    End Property
    Public Property bVertraulich() As SqlTypes.SqlBoolean
        Get
            Return m_bVertraulich
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            m_bVertraulich = Value
        End Set
    End Property
    Public Property daErstellungsdatum() As SqlTypes.SqlDateTime
        Get
            Return m_daErstellungsdatum
        End Get
        Set(ByVal Value As SqlTypes.SqlDateTime)
            m_daErstellungsdatum = Value
        End Set
    End Property
    ''' <summary>
    ''' Comparing two SqlDateTime values with &lt; gives a SqlBoolean that is Null if either is
    ''' Null. An If on that result takes the Else branch, so compare daArchivierungsdatum or
    ''' daTermin only after checking IsNull when that branch matters.
    ''' </summary>
    Public Property daArchivierungsdatum() As SqlTypes.SqlDateTime
        Get
            Return m_daArchivierungsdatum
        End Get
        Set(ByVal Value As SqlTypes.SqlDateTime)
            m_daArchivierungsdatum = Value
        End Set
    End Property
    Public Property daTermin() As SqlTypes.SqlDateTime
        Get
            Return m_daTermin
        End Get
        Set(ByVal Value As SqlTypes.SqlDateTime)
            m_daTermin = Value
        End Set
    End Property
    ''' <summary>
    ''' Separate from iMutierertieam, whose field is a different store. Code that writes one and
    ''' reads the other sees stale or Null data.
    ''' </summary>
    Public Property iMutiererteam() As SqlTypes.SqlInt32
        Get
            Return m_iMutiererteam
        End Get
        Set(ByVal Value As SqlTypes.SqlInt32)
            m_iMutiererteam = Value
        End Set
    End Property
    Public Property sAnredezustelladresse() As SqlTypes.SqlString
        Get
            Return m_sAnredezustelladresse
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            m_sAnredezustelladresse = Value
        End Set
    End Property
    Public Property iDokdurchkubeweitergegeben() As SqlTypes.SqlInt32
        Get
            Return m_iDokdurchkubeweitergegeben
        End Get
        Set(ByVal Value As SqlTypes.SqlInt32)
            m_iDokdurchkubeweitergegeben = Value
        End Set
    End Property
    Public Property iBck() As SqlTypes.SqlInt32
        Get
            Return m_iBck
        End Get
        Set(ByVal Value As SqlTypes.SqlInt32)
            m_iBck = Value
        End Set
    End Property
    ''' <summary>
    ''' Like the other counts, it is kept as an SqlInt32 without conversion or bounds check. A
    ''' negative number or Null passes straight through.
    ''' </summary>
    Public Property iBearbeitungszeit_in_minuten() As SqlTypes.SqlInt32
        Get
            Return m_iBearbeitungszeit_in_minuten
        End Get
        Set(ByVal Value As SqlTypes.SqlInt32)
            m_iBearbeitungszeit_in_minuten = Value
        End Set
    End Property
    Public Property iMonierung_in_tagen() As SqlTypes.SqlInt32
        Get
            Return m_iMonierung_in_tagen
        End Get
        Set(ByVal Value As SqlTypes.SqlInt32)
            m_iMonierung_in_tagen = Value
        End Set
    End Property
    ''' <summary>
    ''' iAufbewahrung_elektronisch and iAufbewahrung_phaysisch are independent integers. Adding them
    ''' with + yields Null if either is Null and throws on overflow.
    ''' </summary>
    Public Property iAufbewahrung_elektronisch() As SqlTypes.SqlInt32
        Get
            Return m_iAufbewahrung_elektronisch
        End Get
        Set(ByVal Value As SqlTypes.SqlInt32)
            m_iAufbewahrung_elektronisch = Value
        End Set
    End Property
    Public Property iAufbewahrung_phaysisch() As SqlTypes.SqlInt32
        Get
            Return m_iAufbewahrung_phaysisch
        End Get
        Set(ByVal Value As SqlTypes.SqlInt32)
            m_iAufbewahrung_phaysisch = Value
        End Set
    End Property
    Public Property iIn_edoka_datenbank() As SqlTypes.SqlInt32
        Get
            Return m_iIn_edoka_datenbank
        End Get
        Set(ByVal Value As SqlTypes.SqlInt32)
            m_iIn_edoka_datenbank = Value
        End Set
    End Property
    Public Property iBearbeitung_nach_abschluss() As SqlTypes.SqlInt32
        Get
            Return m_iBearbeitung_nach_abschluss
        End Get
        Set(ByVal Value As SqlTypes.SqlInt32)
            m_iBearbeitung_nach_abschluss = Value
        End Set
    End Property
    Public Property sColdfolder() As SqlTypes.SqlString
        Get
            Return m_sColdfolder
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            m_sColdfolder = Value
        End Set
    End Property
    Public Property sColdschema() As SqlTypes.SqlString
        Get
            Return m_sColdschema
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            m_sColdschema = Value
        End Set
    End Property
    ''' <summary>
    ''' Stored without comparison to daTermin or any other date, so it may be earlier, later or Null
    ''' regardless of those.
    ''' </summary>
    Public Property daErinnerungam() As SqlTypes.SqlDateTime
        Get
            Return m_daErinnerungam
        End Get
        Set(ByVal Value As SqlTypes.SqlDateTime)
            m_daErinnerungam = Value
        End Set
    End Property
    Public Property sFANummer1() As SqlTypes.SqlString
        Get
            Return m_sFANummer1
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            m_sFANummer1 = Value
        End Set
    End Property
    Public Property sFANummer2() As SqlTypes.SqlString
        Get
            Return m_sFANummer2
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            m_sFANummer2 = Value
        End Set
    End Property
    ''' <summary>
    ''' bFapartnerwechsel, bFAStatuswechsel and bFAVerantwortlicherwechsel are three separate
    ''' three-state flags. Any combination, including all Null, can be stored.
    ''' </summary>
    Public Property bFapartnerwechsel() As SqlTypes.SqlBoolean
        Get
            Return m_bFapartnerwechsel
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            m_bFapartnerwechsel = Value
        End Set
    End Property
    Public Property bFAStatuswechsel() As SqlTypes.SqlBoolean
        Get
            Return m_bFAStatuswechsel
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            m_bFAStatuswechsel = Value
        End Set
    End Property
    Public Property bFAVerantwortlicherwechsel() As SqlTypes.SqlBoolean
        Get
            Return m_bFAVerantwortlicherwechsel
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            m_bFAVerantwortlicherwechsel = Value
        End Set
    End Property
    ''' <summary>
    ''' Unlike sDokumentid, this string has no Null guard and no link to sDokumentid.
    ''' </summary>
    Public Property sBedRDokumentid() As SqlTypes.SqlString
        Get
            Return m_sBedRDokumentid
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            m_sBedRDokumentid = Value
        End Set
    End Property
    ''' <summary>
    ''' Independent of sBedRDokumentid: it can be True while that string is Null.
    ''' </summary>
    Public Property bBedRRetourniert() As SqlTypes.SqlBoolean
        Get
            Return m_bBedRRetourniert
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            m_bBedRRetourniert = Value
        End Set
    End Property
    Public Property iBRVernichtungnachTagen() As SqlTypes.SqlInt32
        Get
            Return m_iBRVernichtungnachTagen
        End Get
        Set(ByVal Value As SqlTypes.SqlInt32)
            m_iBRVernichtungnachTagen = Value
        End Set
    End Property
    ''' <summary>
    ''' A plain three-state flag. Setting it does not clear sSpeicherort, sDokumentname or any other
    ''' field.
    ''' </summary>
    Public Property bOfficedokumentgeloescht() As SqlTypes.SqlBoolean
        Get
            Return m_bOfficedokumentgeloescht
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            m_bOfficedokumentgeloescht = Value
        End Set
    End Property
    Public Property sFanummer3() As SqlTypes.SqlString
        Get
            Return m_sFanummer3
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            m_sFanummer3 = Value
        End Set
    End Property
    ''' <summary>
    ''' Stored as given; SqlString equality on it ignores case by default, as with the other
    ''' strings.
    ''' </summary>
    Public Property sVvnr() As SqlTypes.SqlString
        Get
            Return m_sVvnr
        End Get
        Set(ByVal Value As SqlTypes.SqlString)
            m_sVvnr = Value
        End Set
    End Property
    ''' <summary>
    ''' Any Int32 or Null is accepted. The setter does not check this number against iStatusnr or
    ''' any fixed set of values.
    ''' </summary>
    Public Property iAnzeigeStatus() As SqlTypes.SqlInt32
        Get
            Return m_iAnzeigeStatus
        End Get
        Set(ByVal Value As SqlTypes.SqlInt32)
            m_iAnzeigeStatus = Value
        End Set
    End Property
    Public Property bBl_scan() As SqlTypes.SqlBoolean
        Get
            Return m_bBl_scan
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            m_bBl_scan = Value
        End Set
    End Property
    ''' <summary>
    ''' Last of the pass-through flags. Like bBl_scan, it starts as Null until assigned, so tests
    ''' should use IsTrue or check IsNull first.
    ''' </summary>
    Public Property bBldossier() As SqlTypes.SqlBoolean
        Get
            Return m_bBldossier
        End Get
        Set(ByVal Value As SqlTypes.SqlBoolean)
            m_bBldossier = Value
        End Set
    End Property
End Class
End Namespace
