' Loads settings from Parameters.xml in the executable's folder into typed properties when
' constructed. It then copies the two SQL connection strings into the shared providers in Globals,
' so creating a Parameters object also configures those connections. Most properties are plain
' field wrappers; TimerIntevall alone transforms its value, storing minutes and returning
' milliseconds. All elements are read eagerly in the constructor, so one missing element or one
' value that cannot be converted makes the whole construction fail.
Imports System.IO
Imports System.Xml
Imports System.Reflection
Public Class Parameters
    Private sconnectionstring As String
    Private sconnectionstring_Journale As String
    Private bDebugmode As Boolean
    Private sworkdir As String
    Private sDsrDir As String
    Private iAnzDokumente As Integer
    Private iDokTypeBriefvorlage As Integer
    Private sPSDir As String
    Private sPDFDir As String
    Private sPSPrinter As String
    Private m_edkb08dir As String
    Private m_logdir As String
    Private m_waitloop As Integer
    Private m_covertpdfdirect As Boolean
    Private m_oracleconnectionstring As String
    Private m_AdresseAbOracle As Boolean
    Private m_UsePDFInOutDir As Boolean
    ''' <summary>
    ''' Startzeit and Laufzeit are kept as raw text; nothing in this class parses or checks them.
    ''' </summary>
    Private m_Startzeit As String
    Private m_Laufzeit As String
    Private m_mailadresse As String
    ''' <summary>
    ''' Holds minutes as read from TimerIntervallInMinuten; the TimerIntevall getter converts them
    ''' to milliseconds.
    ''' </summary>
    Private m_timerintervall As Integer


    Public Property connectionstring() As String
        Get
            Return Me.sconnectionstring
        End Get
        Set(ByVal Value As String)
            Me.sconnectionstring = Value

        End Set
    End Property

    Public Property connectionstring_Journale() As String
        Get
            Return Me.sconnectionstring_Journale
        End Get
        Set(ByVal Value As String)
            Me.sconnectionstring_Journale = Value

        End Set
    End Property

    Public Property DebugMode() As Boolean
        Get
            Return Me.bDebugmode
        End Get
        Set(ByVal Value As Boolean)
            Me.bDebugmode = Value
        End Set
    End Property

    Public Property WorkDir() As String
        Get
            Return Me.sworkdir
        End Get
        Set(ByVal Value As String)
            Me.sworkdir = Value
        End Set
    End Property


    Public Property DSRDir() As String
        Get
            Return Me.sDsrDir
        End Get
        Set(ByVal Value As String)
            Me.sDsrDir = Value
        End Set
    End Property

    Public Property AnzDokumente() As Integer
        Get
            Return Me.iAnzDokumente
        End Get
        Set(ByVal Value As Integer)
            Me.iAnzDokumente = Value
        End Set
    End Property

    Public Property DokTypeBriefvorlage() As Integer
        Get
            Return Me.iDokTypeBriefvorlage
        End Get
        Set(ByVal Value As Integer)
            Me.iDokTypeBriefvorlage = Value
        End Set
    End Property

    Public Property PSDir() As String
        Get
            Return Me.sPSDir
        End Get
        Set(ByVal Value As String)
            Me.sPSDir = Value
        End Set
    End Property

    Public Property PDFDir() As String
        Get
            Return Me.sPDFDir
        End Get
        Set(ByVal Value As String)
            Me.sPDFDir = Value
        End Set
    End Property


    Public Property PSPrinter() As String
        Get
            Return Me.sPSPrinter
        End Get
        Set(ByVal Value As String)
            Me.sPSPrinter = Value
        End Set
    End Property

    Public Property EDKB08Dir() As String
        Get
            Return m_edkb08dir
        End Get
        Set(ByVal Value As String)
            m_edkb08dir = Value
        End Set
    End Property

    Public Property LogDir() As String
        Get
            Return m_logdir
        End Get
        Set(ByVal Value As String)
            m_logdir = Value
        End Set
    End Property


    Public Property WaitLoop() As Int32
        Get
            Return m_waitloop
        End Get
        Set(ByVal Value As Int32)
            m_waitloop = Value
        End Set
    End Property
    Public Property ConvertPDFDirect() As Boolean
        Get
            Return m_covertpdfdirect
        End Get
        Set(ByVal Value As Boolean)
            m_covertpdfdirect = Value
        End Set
    End Property

    Public Property OracleConnectionString() As String
        Get
            Return Me.m_oracleconnectionstring

        End Get
        Set(ByVal Value As String)
            Me.m_oracleconnectionstring = Value

        End Set
    End Property
    Public Property AdresseAbOracle() As Boolean
        Get
            Return Me.m_AdresseAbOracle

        End Get
        Set(ByVal Value As Boolean)
            Me.m_AdresseAbOracle = Value

        End Set
    End Property
    Public Property Use_PDFInOutDir() As Boolean
        Get
            Return Me.m_UsePDFInOutDir

        End Get
        Set(ByVal Value As Boolean)
            Me.m_UsePDFInOutDir = Value

        End Set
    End Property

    Public Property Startzeit() As String
        Get
            Return Me.m_Startzeit

        End Get
        Set(ByVal Value As String)
            Me.m_Startzeit = Value
        End Set
    End Property
    Public Property Laufzeit() As String
        Get
            Return Me.m_Laufzeit

        End Get
        Set(ByVal Value As String)
            Me.m_Laufzeit = Value
        End Set
    End Property
    Public Property Mailadresse() As String
        Get
            Return Me.m_mailadresse

        End Get
        Set(ByVal Value As String)
            Me.m_mailadresse = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores minutes and the getter returns milliseconds, so reading back a value just
    ''' set gives a different number, e.g. 5 becomes 5 * 60 * 1000 = 300000. The multiplication is
    ''' Int32 with VB overflow checking, so values above 35791 minutes raise an OverflowException on
    ''' read.
    ''' </summary>
    Public Property TimerIntevall() As Int32
        Get
            Return Me.m_timerintervall * 60 * 1000
        End Get
        Set(ByVal Value As Int32)
            m_timerintervall = Value
        End Set
    End Property

    ''' <summary>
    ''' The field initializer runs before the constructor body, so the document exists when New
    ''' loads it, and it stays referenced by the instance afterwards.
    ''' </summary>
    Dim xmldoc As New XmlDocument()


    Public Sub New()

        ' The path is built from the entry assembly's folder, not the working directory, so the
        ' file must sit beside the executable.
        xmldoc.Load(Me.ApplicationPath() & "Parameters.xml")
        ' SelectSingleNode returns Nothing for a missing element, and reading InnerText on it
        ' throws a NullReferenceException, aborting construction.
        connectionstring = xmldoc.SelectSingleNode("/Configuration/SQLConnectionString").InnerText
        connectionstring_Journale = xmldoc.SelectSingleNode("/Configuration/SQLConnectionStringJournale").InnerText
        WorkDir = xmldoc.SelectSingleNode("/Configuration/WorkDir").InnerText
        ' DebugMode compares case-insensitively with TRUE, so any other text, including an empty
        ' element, yields False instead of an error.
        DebugMode = UCase(xmldoc.SelectSingleNode("/Configuration/DebugMode").InnerText) = "TRUE"
        DSRDir = xmldoc.SelectSingleNode("/Configuration/DSRDir").InnerText
        ' Integer properties receive the raw text through implicit VB conversion, so non-numeric
        ' text here throws InvalidCastException.
        AnzDokumente = xmldoc.SelectSingleNode("/Configuration/AnzDokumente").InnerText
        DokTypeBriefvorlage = xmldoc.SelectSingleNode("/Configuration/DoktypeBriefvorlage").InnerText
        ' These three assign the backing fields directly instead of the properties; the setters do
        ' nothing extra, so the result is the same.
        sPSDir = xmldoc.SelectSingleNode("/Configuration/PSDir").InnerText
        sPDFDir = xmldoc.SelectSingleNode("/Configuration/PDFDir").InnerText
        sPSPrinter = xmldoc.SelectSingleNode("/Configuration/PSPrinter").InnerText
        ' Unlike DebugMode, these Boolean elements go through implicit conversion, which accepts
        ' True/False in any case or numeric text and throws on anything else.
        Use_PDFInOutDir = xmldoc.SelectSingleNode("/Configuration/DistillerInOutDirs").InnerText
        ConvertPDFDirect = xmldoc.SelectSingleNode("/Configuration/ConvertPDFDirect").InnerText
        EDKB08Dir = xmldoc.SelectSingleNode("/Configuration/EDKB08Dir").InnerText
        LogDir = xmldoc.SelectSingleNode("/Configuration/LogDir").InnerText
        WaitLoop = xmldoc.SelectSingleNode("/Configuration/WaitLoop").InnerText
        OracleConnectionString = xmldoc.SelectSingleNode("/Configuration/OraConnectionstring").InnerText
        AdresseAbOracle = xmldoc.SelectSingleNode("/Configuration/OracleAdresse").InnerText
        Startzeit = xmldoc.SelectSingleNode("/Configuration/Startzeit").InnerText
        ' Laufzeit is filled from RunTimeInStd, an element whose name differs from the property.
        Laufzeit = xmldoc.SelectSingleNode("/Configuration/RunTimeInStd").InnerText
        Mailadresse = xmldoc.SelectSingleNode("/Configuration/Mail").InnerText
        ' The text is converted to Int32 and stored as minutes by the setter.
        TimerIntevall = xmldoc.SelectSingleNode("/Configuration/TimerIntervallInMinuten").InnerText
        ' Pushing the strings into the Globals providers makes their configuration depend on this
        ' constructor having run.
        Globals.conn.sConnectionString = Me.connectionstring
        Globals.connJournale.sConnectionString = Me.connectionstring_Journale
    End Sub
    ''' <summary>
    ''' Gives the same result as Globals.ApplicationPath: the entry assembly's folder with a
    ''' trailing backslash.
    ''' </summary>
    Public Function ApplicationPath() As String
        Return Path.GetDirectoryName(Assembly.GetEntryAssembly.Location) & "\"
    End Function

End Class
