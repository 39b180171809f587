' Stores INI-style settings in an XML file. The root Settings element holds one element per entry;
' the element is named after the section and carries Key and Value attributes. The constructor
' loads the file, creating it first if it is missing. Edits change only the in-memory document
' until Update runs, either directly, through a bSaveNow argument, or through Close(True).
Imports System.IO
Imports System.Xml

Public Class IniReader

    Private m_sIniFile As String
    Private m_bLoaded As Boolean
    Private m_xIniDoc As XmlDocument

    Public Sub New(ByVal sFile As String)
        m_sIniFile = sFile
        ' A missing file is created with an empty Settings root. If that save fails, isLoaded
        ' reports False and the document is not reloaded.
        If Not System.IO.File.Exists(m_sIniFile) Then
            If Not Create_IniFile() Then
                m_bLoaded = False
                Exit Sub
            End If
        End If

        m_xIniDoc = New XmlDocument
        m_xIniDoc.Load(m_sIniFile)
        m_bLoaded = True

    End Sub

    Public Function isLoaded() As Boolean
        Return m_bLoaded
    End Function

    Public Function GetLocation() As String
        Return m_sIniFile
    End Function

    Public Function GetDirectory()
        Return System.IO.Path.GetDirectoryName(m_sIniFile)
    End Function

    Public Sub Close(ByVal bSave As Boolean)
        If bSave Then Update()
        ' Once the path is cleared, later saves have no file to write to.
        m_sIniFile = ""
    End Sub

    Public Function GetKeyValue(ByVal sSection As String, ByVal sKey As String, Optional ByVal sDefault As String = "") As String

        Dim xNode As XmlNode

        ' Both arguments are spliced into the XPath, so sSection must be a valid element name and
        ' sKey must not contain a double quote.
        xNode = m_xIniDoc.SelectSingleNode("/Settings/" & sSection & "[@Key=""" & sKey & """]")
        If xNode Is Nothing Then Return sDefault

        Return xNode.Attributes("Value").Value
    End Function

    Public Sub SetKeyValue(ByVal sSection As String, ByVal sKey As String, ByVal sValue As String, Optional ByVal bSaveNow As Boolean = False)

        Dim xNode As XmlNode
        Dim xAttr As XmlAttribute

        xNode = m_xIniDoc.SelectSingleNode("/Settings/" & sSection & "[@Key=""" & sKey & """]")

        If xNode Is Nothing Then
            xNode = m_xIniDoc.CreateElement(sSection)
            m_xIniDoc.DocumentElement.AppendChild(xNode)

            xAttr = m_xIniDoc.CreateAttribute("Key")
            xAttr.Value = sKey
            xNode.Attributes.Append(xAttr)
        End If

        ' When the node already exists, appending a new Value attribute replaces the old attribute
        ' of the same name rather than adding a second one.
        xAttr = m_xIniDoc.CreateAttribute("Value")
        xAttr.Value = sValue
        xNode.Attributes.Append(xAttr)

        If bSaveNow Then
            Update()
        End If

    End Sub

    Public Function GetSections(Optional ByVal sFile As String = "") As String()

        ' The array always keeps one spare slot at the end for the next name; it is trimmed off
        ' before returning.
        Dim asSections(0) As String
        Dim sList As String
        Dim xNode As XmlNode

        sList = ""

        For Each xNode In m_xIniDoc.DocumentElement.ChildNodes()
            ' Duplicates are detected by searching a running list of the names already seen, each
            ' closed by "|", which no element name contains.
            If ("|" & sList).IndexOf("|" & xNode.Name & "|") = -1 Then
                sList &= xNode.Name & "|"
                asSections(asSections.GetUpperBound(0)) = xNode.Name
                ReDim Preserve asSections(asSections.GetUpperBound(0) + 1)
            End If
        Next

        ' A bound of 0 means only the spare slot exists, so no sections were found. Otherwise,
        ' children Contacts, Options, Contacts give {"Contacts", "Options", ""}, which is trimmed
        ' to two entries.
        If asSections.GetUpperBound(0) = 0 Then
            Return Nothing
        Else
            ReDim Preserve asSections(asSections.GetUpperBound(0) - 1)
            Return asSections
        End If
    End Function

    Public Function GetKeys(ByVal sSection As String) As String()
        Dim asKeys(0) As String

        Dim xNode As XmlNode
        Dim xNodeList As XmlNodeList

        xNodeList = m_xIniDoc.SelectNodes("/Settings/" & sSection)

        If xNodeList Is Nothing Then Return Nothing

        For Each xNode In xNodeList
            ' Every element of the section contributes its Key, so keys that repeat also repeat in
            ' the result.
            asKeys(asKeys.GetUpperBound(0)) = xNode.Attributes("Key").Value
            ReDim Preserve asKeys(asKeys.GetUpperBound(0) + 1)
        Next

        ' Dropping the spare slot leaves a bound of -1, an empty array, when the section has no
        ' elements.
        ReDim Preserve asKeys(asKeys.GetUpperBound(0) - 1)

        Return asKeys
    End Function

    Public Sub DeleteSection(ByVal sSection As String, Optional ByVal bSaveNow As Boolean = False)

        Dim xNode As XmlNode
        Dim xNodeList As XmlNodeList

        xNodeList = m_xIniDoc.SelectNodes("/Settings/" & sSection)

        If Not xNodeList Is Nothing Then
            ' The matches are copied first, as removing a node would cut the lazy list short.
            For Each xNode In xNodeList.Cast(Of XmlNode).ToList
                m_xIniDoc.DocumentElement.RemoveChild(xNode)
            Next
        End If

        If bSaveNow = True Then Update()

    End Sub


    Public Sub DeleteKey(ByVal sSection As String, ByVal sKey As String, Optional ByVal bSaveNow As Boolean = False)
        Dim xNode As XmlNode

        xNode = m_xIniDoc.SelectSingleNode("/Settings/" & sSection & "[@Key=""" & sKey & """]")
        ' Only the first matching element is removed.
        If Not xNode Is Nothing Then m_xIniDoc.DocumentElement.RemoveChild(xNode)

        If bSaveNow Then Update()
    End Sub

    Public Function KeyExists(ByVal sSection As String, ByVal sKey As String) As Boolean
        Return Not IsNothing(m_xIniDoc.SelectSingleNode("/Settings/" & sSection & "[@Key=""" & sKey & """]"))
    End Function

    Public Function SectionExists(ByVal sSection As String) As Boolean
        Return Not IsNothing(m_xIniDoc.SelectSingleNode("/Settings/" & sSection))
    End Function

    ''' <summary>
    ''' Builds a document with an XML declaration and an empty Settings root, then saves it. The
    ''' constructor afterwards reloads this file from disk.
    ''' </summary>
    Private Function Create_IniFile() As Boolean
        Dim xRoot As XmlNode
        Dim xProcessing As XmlProcessingInstruction


        m_xIniDoc = New XmlDocument
        With m_xIniDoc
            xProcessing = .CreateProcessingInstruction("xml", "version='1.0'")
            .AppendChild(xProcessing)

            xRoot = .CreateElement("Settings")
            .AppendChild(xRoot)
        End With
        Return Update()

    End Function

    ''' <summary>
    ''' Any save error is caught and reported as False.
    ''' </summary>
    Public Function Update() As Boolean

        Try
            m_xIniDoc.Save(m_sIniFile)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
