' Holds a language as a dictionary of named sections, each mapping entry names to texts, loaded
' from an XML file with a language element and Component elements. Callers pick a section with
' SetSection, then ask CercaVoce for entries. CercaVoce falls back to the Generali section and
' then to a supplied default. GetLanguageList scans a folder and lists the available language
' files by their name attribute.
Imports System.Xml
Imports System.IO

<Serializable()> Public Class cLanguage
    Inherits Dictionary(Of String, cLangSection)

    ''' <summary>
    ''' Section chosen by the last SetSection; Nothing when that name was unknown.
    ''' </summary>
    Private mSec As cLangSection
    Private mExMessage As String
    Private mCulture As String
    Private mName As String

    Public ReadOnly Property ExMessage() As String
        Get
            ExMessage = mExMessage
        End Get
    End Property

    Public ReadOnly Property Culture() As String
        Get
            Culture = mCulture
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            Name = mName
        End Get
    End Property

    ''' <summary>
    ''' Adds one section per Component element, keyed by its name attribute, holding the name/text
    ''' pairs of its children. Any error returns False with the message in ExMessage, and sections
    ''' added before the error remain. Errors include a missing attribute, a child that is not an
    ''' element, or a duplicate section or entry name. Loading a second file into the same instance
    ''' therefore fails on the first repeated section name.
    ''' </summary>
    Public Function ReadLangFromXml(ByVal NomeFile As String) As Boolean
        ReadLangFromXml = True
        Try
            Dim oXmlDoc As New XmlDocument
            Using oXMLTextReader As New XmlTextReader(NomeFile)
                ' With no resolver, DTDs or entities that point to outside resources are not
                ' fetched during the load.
                oXMLTextReader.XmlResolver = Nothing
                oXmlDoc.Load(oXMLTextReader)
            End Using

            Dim language As XmlNode = oXmlDoc.GetElementsByTagName("language").Item(0)
            mName = language.Attributes.ItemOf("name").Value
            mCulture = language.Attributes.ItemOf("culture").Value

            Dim ComponentNodeList As XmlNodeList = oXmlDoc.GetElementsByTagName("Component")

            For Each ComponentNode As XmlNode In ComponentNodeList
                Dim cLSection As New cLangSection
                For Each EntryNode As XmlNode In ComponentNode.ChildNodes
                    Dim cLEntry As New cLangEntry
                    cLEntry.Nome = EntryNode.Attributes.ItemOf("name").Value
                    cLEntry.Valore = EntryNode.Attributes.ItemOf("text").Value
                    cLSection.Add(cLEntry.Nome, cLEntry)
                Next
                Me.Add(ComponentNode.Attributes.ItemOf("name").Value, cLSection)
            Next
        Catch ex As Exception
            ReadLangFromXml = False
            mExMessage = ex.Message
        End Try
    End Function

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Looks in the current section, then in Generali, then returns Def. Example: after
    ''' SetSection("X"), a Voice missing from X but present in Generali returns the Generali text,
    ''' and a Voice found nowhere returns Def.
    ''' </summary>
    Public Function CercaVoce(ByVal Voice As String, ByVal Def As String) As String
        Dim CercaInGenerali As Boolean = False
        CercaVoce = Def
        Try
            If Not mSec Is Nothing Then
                If mSec.ContainsKey(Voice) Then
                    CercaVoce = mSec.Item(Voice).Valore
                Else
                    CercaInGenerali = True
                End If
            Else
                CercaInGenerali = True
            End If

            If CercaInGenerali Then
                If Me.ContainsKey("Generali") Then
                    Dim csec As cLangSection = Me.Item("Generali")
                    If csec.ContainsKey(Voice) Then
                        CercaVoce = csec.Item(Voice).Valore
                    End If
                End If
            End If
        Catch ex As Exception
            CercaVoce = Def
        End Try
    End Function

    ''' <summary>
    ''' For an unknown name it returns False and clears the current section, so later lookups search
    ''' only Generali.
    ''' </summary>
    Public Function SetSection(ByVal SecName As String) As Boolean
        If Me.ContainsKey(SecName) Then
            mSec = Me.Item(SecName)
            SetSection = True
        Else
            mSec = Nothing
            SetSection = False
        End If
    End Function

    ''' <summary>
    ''' Maps each language name to its file name, without folder, for the .xml files directly in
    ''' path, matching the extension in any case. An error, such as a duplicate language name, ends
    ''' the scan and returns the entries gathered so far.
    ''' </summary>
    Public Function GetLanguageList(ByVal path As String) As Dictionary(Of String, String)
        Dim fname As String
        Dim sDCL As New Dictionary(Of String, String)
        Try
            For Each fname In My.Computer.FileSystem.GetFiles(path)
                Dim fi As System.IO.FileInfo = My.Computer.FileSystem.GetFileInfo(fname)
                If fi.Extension.ToLower = ".xml" Then
                    Dim oXMLNode As XmlNode
                    Dim oXmlDoc As New XmlDocument
                    Using oXMLTextReader As New XmlTextReader(fname)
                        oXMLTextReader.XmlResolver = Nothing
                        oXmlDoc.Load(oXMLTextReader)
                    End Using
                    oXMLNode = oXmlDoc.GetElementsByTagName("language").Item(0)
                    sDCL.Add(oXMLNode.Attributes.ItemOf("name").Value, fi.Name)
                End If
            Next
        Catch ex As Exception

        End Try
        GetLanguageList = sDCL
    End Function

End Class

<Serializable()> _
Public Class cLangSection
    Inherits Dictionary(Of String, cLangEntry)

End Class

<Serializable()> _
Public Class cLangEntry
    Private mNome As String
    Private mValore As String

    Public Property Nome() As String
        Get
            Nome = mNome
        End Get
        Set(ByVal Value As String)
            mNome = Value
        End Set
    End Property

    Public Property Valore() As String
        Get
            Valore = mValore
        End Get
        Set(ByVal Value As String)
            mValore = Value
        End Set
    End Property
End Class
