' Loads the service settings once from Parameters.xml beside the entry executable and exposes them
' as read/write properties. The constructor reads each element under /Configuration and converts
' numeric and flag values. Its last step hands both SQL connection strings to conn and
' connJournale, so creating an instance also sets up those connections. Nothing is re-read after
' construction. Values changed later through the setters are not passed on to conn or
' connJournale.
Imports System.io
Imports System.Xml
Imports System.Configuration

Public Class Parameters


    Public Property connectionstring() As String
        Get
            Return sconnectionstring
        End Get
        Set(ByVal value As String)
            sconnectionstring = value
        End Set
    End Property

    Public Property connectionstring_Journale() As String
        Get
            Return sconnectionstring_Journale
        End Get
        Set(ByVal value As String)
            sconnectionstring_Journale = value
        End Set
    End Property

    Public Property DebugMode() As Boolean
        Get
            Return bDebugmode
        End Get
        Set(ByVal value As Boolean)
            bDebugmode = value
        End Set
    End Property

    Public Property WorkDir() As String
        Get
            Return sworkdir
        End Get
        Set(ByVal value As String)
            sworkdir = value
        End Set
    End Property

    Public Property DSRDir() As String
        Get
            Return sDsrDir
        End Get
        Set(ByVal value As String)
            sDsrDir = value
        End Set
    End Property

    Public Property AnzDokumente() As Integer
        Get
            Return iAnzDokumente
        End Get
        Set(ByVal value As Integer)
            iAnzDokumente = value
        End Set
    End Property

    Public Property DokTypeBriefvorlage() As Integer
        Get
            Return iDokTypeBriefvorlage
        End Get
        Set(ByVal value As Integer)
            iDokTypeBriefvorlage = value
        End Set
    End Property

    Public Property PSDir() As String
        Get
            Return sPSDir
        End Get
        Set(ByVal value As String)
            sPSDir = value
        End Set
    End Property

    Public Property PDFDir() As String
        Get
            Return sPDFDir
        End Get
        Set(ByVal value As String)
            sPDFDir = value
        End Set
    End Property

    Public Property PSPrinter() As String
        Get
            Return sPSPrinter
        End Get
        Set(ByVal value As String)
            sPSPrinter = value
        End Set
    End Property


    Public Property EDKB08Dir() As String
        Get
            Return m_edkb08dir
        End Get
        Set(ByVal value As String)
            m_edkb08dir = value
        End Set
    End Property

    Public Property LogDir() As String
        Get
            Return m_logdir
        End Get
        Set(ByVal value As String)
            m_logdir = value
        End Set
    End Property

    Public Property WaitLoop() As Integer
        Get
            Return m_waitloop
        End Get
        Set(ByVal value As Integer)
            m_waitloop = value
        End Set
    End Property

    Public Property ConvertPDFDirect() As Boolean
        Get
            Return m_covertpdfdirect
        End Get
        Set(ByVal value As Boolean)
            m_covertpdfdirect = value
        End Set
    End Property

    Public Property OracleConnectionString() As String
        Get
            Return m_oracleconnectionstring
        End Get
        Set(ByVal value As String)
            m_oracleconnectionstring = value
        End Set
    End Property

    Public Property AdresseAbOracle() As Boolean
        Get
            Return m_AdresseAbOracle
        End Get
        Set(ByVal value As Boolean)
            m_AdresseAbOracle = value
        End Set
    End Property

    Public Property Use_PDFInOutDir() As Boolean
        Get
            Return m_UsePDFInOutDir
        End Get
        Set(ByVal value As Boolean)
            m_UsePDFInOutDir = value
        End Set
    End Property

    Public Property Startzeit() As String
        Get
            Return m_Startzeit
        End Get
        Set(ByVal value As String)
            m_Startzeit = value
        End Set
    End Property

    Public Property Laufzeit() As String
        Get
            Return m_Laufzeit
        End Get
        Set(ByVal value As String)
            m_Laufzeit = value
        End Set
    End Property

    Public Property Mailadresse() As String
        Get
            Return m_mailadresse
        End Get
        Set(ByVal value As String)
            m_mailadresse = value
        End Set
    End Property

    ''' <summary>
    ''' Stored in minutes but read back in milliseconds for use as a timer interval: a setting of 5
    ''' gives 5 * 60 * 1000 = 300000. Because the setter stores the raw value, assigning the
    ''' getter's result back would multiply it again. Settings above 35791 minutes overflow Integer
    ''' in the getter.
    ''' </summary>
    Public Property TimerIntevall() As Integer
        Get
            Return (m_timerintervall * 60 * 1000)
        End Get
        Set(ByVal value As Integer)
            m_timerintervall = value
        End Set
    End Property

    Public Property CheckOffice2010() As Boolean
        Get
            Return m_CheckOffice2010
        End Get
        Set(ByVal value As Boolean)
            m_CheckOffice2010 = value
        End Set
    End Property

    ''' <summary>
    ''' A missing element makes SelectSingleNode return Nothing, so the following InnerText access
    ''' throws. A non-numeric value makes CInt throw. Either way the constructor fails as a whole
    ''' instead of falling back to defaults.
    ''' </summary>
    Public Sub New()
        ' ApplicationPath ends in a backslash, so the file name is appended directly. The xmldoc
        ' field initializer has already run before this body, so the document object exists here.
        xmldoc.Load(ApplicationPath() & "Parameters.xml")


        connectionstring = xmldoc.SelectSingleNode("/Configuration/SQLConnectionString").InnerText
        connectionstring_Journale = xmldoc.SelectSingleNode("/Configuration/SQLConnectionStringJournale").InnerText

        WorkDir = xmldoc.SelectSingleNode("/Configuration/WorkDir").InnerText
        ' DebugMode and CheckOffice2010 accept TRUE in any letter case and treat every other text
        ' as False. The CBool flags below instead throw on text that is neither a Boolean nor a
        ' number.
        DebugMode = (UCase(xmldoc.SelectSingleNode("/Configuration/DebugMode").InnerText) = "TRUE")
        DSRDir = xmldoc.SelectSingleNode("/Configuration/DSRDir").InnerText
        AnzDokumente = CInt(xmldoc.SelectSingleNode("/Configuration/AnzDokumente").InnerText)
        DokTypeBriefvorlage = CInt(xmldoc.SelectSingleNode("/Configuration/DoktypeBriefvorlage").InnerText)
        ' These three are assigned to their backing fields directly, which has the same effect as
        ' going through the properties.
        sPSDir = xmldoc.SelectSingleNode("/Configuration/PSDir").InnerText
        sPDFDir = xmldoc.SelectSingleNode("/Configuration/PDFDir").InnerText
        sPSPrinter = xmldoc.SelectSingleNode("/Configuration/PSPrinter").InnerText
        Use_PDFInOutDir = CBool(xmldoc.SelectSingleNode("/Configuration/DistillerInOutDirs").InnerText)
        ConvertPDFDirect = CBool(xmldoc.SelectSingleNode("/Configuration/ConvertPDFDirect").InnerText)

        EDKB08Dir = xmldoc.SelectSingleNode("/Configuration/EDKB08Dir").InnerText
        LogDir = xmldoc.SelectSingleNode("/Configuration/LogDir").InnerText
        WaitLoop = CInt(xmldoc.SelectSingleNode("/Configuration/WaitLoop").InnerText)
        OracleConnectionString = xmldoc.SelectSingleNode("/Configuration/OraConnectionstring").InnerText
        AdresseAbOracle = CBool(xmldoc.SelectSingleNode("/Configuration/OracleAdresse").InnerText)
        ' Startzeit and Laufzeit are kept as raw text; no time or number check is done here.
        Startzeit = xmldoc.SelectSingleNode("/Configuration/Startzeit").InnerText
        Laufzeit = xmldoc.SelectSingleNode("/Configuration/RunTimeInStd").InnerText
        Mailadresse = xmldoc.SelectSingleNode("/Configuration/Mail").InnerText
        ' The element holds minutes; the TimerIntevall getter converts them to milliseconds on
        ' every read.
        TimerIntevall = CInt(xmldoc.SelectSingleNode("/Configuration/TimerIntervallInMinuten").InnerText)
        CheckOffice2010 = (UCase(xmldoc.SelectSingleNode("/Configuration/CheckOffice2010").InnerText) = "TRUE")
        ' This runs only after every element above has been read without error, so conn and
        ' connJournale are configured only when the whole file loaded.
        conn.sConnectionString = connectionstring
        connJournale.sConnectionString = connectionstring_Journale
    End Sub
    Private sconnectionstring As String
    Private sconnectionstring_Journale As String
    Private bDebugmode As Boolean
    Private sworkdir As String
    Private sDsrDir As String
    Private iAnzDokumente As Integer
    Private iDokTypeBriefvorlage As Integer
    Private sPSDir, sPDFDir, sPSPrinter As String
    Private m_edkb08dir As String
    Private m_logdir As String
    Private m_waitloop As Integer
    Private m_covertpdfdirect As Boolean
    Private m_oracleconnectionstring As String
    Private m_AdresseAbOracle As Boolean
    Private m_UsePDFInOutDir As Boolean
    Private m_Startzeit As String
    Private m_Laufzeit As String
    Private m_mailadresse As String
    Private m_timerintervall As Integer
    Private m_CheckOffice2010 As Boolean
    ''' <summary>
    ''' Holds the parsed Parameters.xml. Within this class it is read only by the constructor.
    ''' </summary>
    Private xmldoc As New XmlDocument
    ''' <summary>
    ''' Uses the directory of the entry assembly's file, not the current working directory, and adds
    ''' a trailing backslash.
    ''' </summary>
    Public Function ApplicationPath() As String
        Return IO.Path.GetDirectoryName(Reflection.Assembly.GetEntryAssembly.Location) + "\"
    End Function
End Class
