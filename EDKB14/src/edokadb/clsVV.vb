' Holds one record's values as SqlTypes fields on top of clsDBInteractionBase, each exposed
' through a get/set property. Only iNRVVG00 validates its input; every other setter stores the
' value as given, Null included.
Imports System
Imports System.Data.SqlTypes
Imports EDKB14.edokadb

Namespace edokadb

    ''' <summary>
    ''' DB-Class VV
    ''' </summary>
    Public Class clsVV
        Inherits clsDBInteractionBase
        ''' <summary>
        ''' Fields start at the SqlTypes default, which is Null, so an unset property reads as Null
        ''' rather than 0 or an empty string.
        ''' </summary>
        Private m_iNRPRD00 As SqlInt32
        Private m_iNRVBS00 As SqlInt32
        Private m_iNRSPR00 As SqlInt32
        Private m_iNRVVG00 As SqlInt32
        Private m_iNRPAR00 As SqlInt32
        Private m_sNAVVG00 As SqlString
        Private m_sSAREC00 As SqlString
        Private m_sBEPRDLG As SqlString
        Private m_sTXRBK00 As SqlString
        Private m_sNEVVG00 As SqlString

#Region "C'tor"
        ''' <summary>
        ''' The constructor sets nothing, leaving every field Null.
        ''' </summary>
        Public Sub New()
        End Sub
#End Region

#Region "Property iNRVVG00"
        ''' <summary>
        ''' The setter rejects Null with ArgumentOutOfRangeException, yet the getter can still
        ''' return Null when the property was never assigned, because the field keeps its default.
        ''' </summary>
        Public Property iNRVVG00() As SqlInt32
            Get
                Return m_iNRVVG00
            End Get
            Set(ByVal Value As SqlInt32)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("iNRVVG00", "iNRVVG00 can't be NULL")
                End If
                m_iNRVVG00 = Value
            End Set
        End Property
#End Region

#Region "Property iNRPAR00"
        ''' <summary>
        ''' Accepts Null without complaint, unlike iNRVVG00.
        ''' </summary>
        Public Property iNRPAR00() As SqlInt32
            Get
                Return m_iNRPAR00
            End Get
            Set(ByVal Value As SqlInt32)
                m_iNRPAR00 = Value
            End Set
        End Property
#End Region

#Region "Property iNRSPR00"
        Public Property iNRSPR00() As SqlInt32
            Get
                Return m_iNRSPR00
            End Get
            Set(ByVal Value As SqlInt32)
                m_iNRSPR00 = Value
            End Set
        End Property
#End Region

#Region "Property sBEPRDLG"
        ''' <summary>
        ''' SqlString values pass through unchanged; no length or content check is made here.
        ''' </summary>
        Public Property sBEPRDLG() As SqlString
            Get
                Return m_sBEPRDLG
            End Get
            Set(ByVal Value As SqlString)
                m_sBEPRDLG = Value
            End Set
        End Property
#End Region

#Region "Property iNRPRD00"
        Public Property iNRPRD00() As SqlInt32
            Get
                Return m_iNRPRD00
            End Get
            Set(ByVal Value As SqlInt32)
                m_iNRPRD00 = Value
            End Set
        End Property
#End Region

#Region "Property sTXRBK00"
        ''' <summary>
        ''' Same pass-through as the other string properties; a Null here is kept as Null.
        ''' </summary>
        Public Property sTXRBK00() As SqlString
            Get
                Return m_sTXRBK00
            End Get
            Set(ByVal Value As SqlString)
                m_sTXRBK00 = Value
            End Set
        End Property
#End Region

#Region "Property sNEVVG00"
        Public Property sNEVVG00() As SqlString
            Get
                Return m_sNEVVG00
            End Get
            Set(ByVal Value As SqlString)
                m_sNEVVG00 = Value
            End Set
        End Property
#End Region

#Region "Property sNAVVG00"
        Public Property sNAVVG00() As SqlString
            Get
                Return m_sNAVVG00
            End Get
            Set(ByVal Value As SqlString)
                m_sNAVVG00 = Value
            End Set
        End Property
#End Region

#Region "Property iNRVBS00"
        ''' <summary>
        ''' Reading .Value from a Null SqlInt32 throws SqlNullValueException, so IsNull has to be
        ''' checked first when this was not set.
        ''' </summary>
        Public Property iNRVBS00() As SqlInt32
            Get
                Return m_iNRVBS00
            End Get
            Set(ByVal Value As SqlInt32)
                m_iNRVBS00 = Value
            End Set
        End Property
#End Region

#Region "Property sSAREC00"
        ''' <summary>
        ''' Last field in the class; like the others it starts as Null and has no validation.
        ''' </summary>
        Public Property sSAREC00() As SqlString
            Get
                Return m_sSAREC00
            End Get
            Set(ByVal Value As SqlString)
                m_sSAREC00 = Value
            End Set
        End Property
#End Region
    End Class
End Namespace
