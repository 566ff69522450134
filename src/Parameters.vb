' Loads a Parameters.xml file from the folder of the running program and exposes five settings
' from it, four database connection strings and a script path, as read-write string properties.
' All values are read once, in the constructor, so each Parameters object holds a snapshot. Later
' changes to the file are not seen, and the setters change only the in-memory copy.
Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Serialization

Public Class Parameters

    'Private variables
    Private sconnectionstringEDOKA As String
    Private sconnectionstringEDOKA_HOST As String
    Private sconnectionstringEDOKA_ZV As String
    Private sconnectionstringColdabgleich As String
    Private sscriptpath As String
    Private xmldoc As XmlDocument

    Public Property ConnectionStringEDOKA() As String
        Get
            Return sconnectionstringEDOKA
        End Get
        Set(ByVal Value As String)
            sconnectionstringEDOKA = Value
        End Set
    End Property
    Public Property ConnectionStringEDOKA_HOST() As String
        Get
            Return sconnectionstringEDOKA_HOST
        End Get
        Set(ByVal Value As String)
            sconnectionstringEDOKA_HOST = Value
        End Set
    End Property
    Public Property ConnectionStringEDOKA_ZV() As String
        Get
            Return sconnectionstringEDOKA_ZV
        End Get
        Set(ByVal Value As String)
            sconnectionstringEDOKA_ZV = Value
        End Set
    End Property
    Public Property ConnectionStringColdabgleich() As String
        Get
            Return sconnectionstringColdabgleich
        End Get
        Set(ByVal Value As String)
            sconnectionstringColdabgleich = Value
        End Set
    End Property
    Public Property ScriptPath() As String
        Get
            Return sscriptpath
        End Get
        Set(ByVal Value As String)
            sscriptpath = Value
        End Set
    End Property

    Sub New()
        xmldoc = New XmlDocument
        ' With no resolver, loading does not fetch external DTDs or entities that the file
        ' references.
        xmldoc.XmlResolver = Nothing
        xmldoc.Load(ApplicationPath() & "Parameters.xml")

        ' Each of these element paths must exist. SelectSingleNode returns Nothing for a missing
        ' element, so reading InnerText then throws and construction fails.
        ConnectionStringEDOKA = xmldoc.SelectSingleNode("/Configuration/SQLConnEDOKA").InnerText
        ConnectionStringEDOKA_HOST = xmldoc.SelectSingleNode("/Configuration/SQLConnHOST").InnerText
        ConnectionStringEDOKA_ZV = xmldoc.SelectSingleNode("/Configuration/SQLConnZV").InnerText
        ConnectionStringColdabgleich = xmldoc.SelectSingleNode("/Configuration/SQLConnColdabgleich").InnerText
        ScriptPath = xmldoc.SelectSingleNode("/Configuration/Scriptpath").InnerText

    End Sub
    Function ApplicationPath() As String
        ' The file is found in the entry assembly's folder, not the current working directory. The
        ' trailing backslash lets a file name be appended directly.
        Return Path.GetDirectoryName(System.Reflection.Assembly.GetEntryAssembly().Location) & "\"
    End Function
End Class
