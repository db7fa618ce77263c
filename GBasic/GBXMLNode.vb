Imports System.IO
Imports System.Text

''' <summary>
''' An XML element built and read piece by piece: a Name, a text Value, attributes (GBXMLNode
''' with Name and Value) and child elements. GetFirstChild/GetNextChild and
''' GetFirstAttribute/GetNextAttribute walk them in order and give Nothing at the end.
''' </summary>
Public Class GBXMLNode
    ''' <summary>
    ''' Holds children in the order they were added or read, which is also the order WriteTo writes
    ''' them; several children may share a name.
    ''' </summary>
    Private ReadOnly mvarChildren As New List(Of GBXMLNode)
    ''' <summary>
    ''' AddAttribute keeps names unique here; a replaced attribute moves to the end of the list.
    ''' </summary>
    Private ReadOnly mvarAttributes As New List(Of GBXMLNode)
    ''' <summary>
    ''' This is one cursor per node, so two walks over the same node's children move the same index.
    ''' </summary>
    Private mvarNextChild As Integer
    Private mvarNextAttribute As Integer

    Public Property Name As String = ""
    Public Property Value As String = ""

    Public Function AddChild(ByVal Child As GBXMLNode) As Boolean
        ' A nameless child is refused because it could not be written as an element.
        If Child Is Nothing OrElse String.IsNullOrEmpty(Child.Name) Then Return False
        mvarChildren.Add(Child)
        Return True
    End Function

    ''' <summary>Adds or replaces the attribute of that name.</summary>
    Public Function AddAttribute(ByVal Attribute As GBXMLNode) As Boolean
        If Attribute Is Nothing OrElse String.IsNullOrEmpty(Attribute.Name) Then Return False
        ' For example, adding id=1 and then id=2 leaves a single id whose value is 2, placed last.
        mvarAttributes.RemoveAll(Function(a) a.Name = Attribute.Name)
        mvarAttributes.Add(Attribute)
        Return True
    End Function

    ''' <summary>The first child of that name, Nothing when there is none.</summary>
    Public Function GetChildFromName(ByVal ChildName As String) As GBXMLNode
        ' Find gives Nothing when no child matches; with duplicate names, only the first is
        ' reachable here.
        Return mvarChildren.Find(Function(c) c.Name = ChildName)
    End Function

    Public Function GetAttribute(ByVal AttributeName As String) As GBXMLNode
        Return mvarAttributes.Find(Function(a) a.Name = AttributeName)
    End Function

    Public ReadOnly Property Attributes() As IEnumerable(Of GBXMLNode)
        Get
            ' Gives the list itself, not a copy.
            Return mvarAttributes
        End Get
    End Property

    Public Function GetFirstChild() As GBXMLNode
        mvarNextChild = 0
        Return GetNextChild()
    End Function

    Public Function GetNextChild() As GBXMLNode
        ' At the end, the index is left as it is, so further calls keep giving Nothing until
        ' GetFirstChild resets it.
        If mvarNextChild >= mvarChildren.Count Then Return Nothing
        mvarNextChild += 1
        ' The index moves past the child it returns: with two children, the calls give child 0,
        ' then child 1, then Nothing.
        Return mvarChildren(mvarNextChild - 1)
    End Function

    Public Function GetFirstAttribute() As GBXMLNode
        mvarNextAttribute = 0
        Return GetNextAttribute()
    End Function

    Public Function GetNextAttribute() As GBXMLNode
        If mvarNextAttribute >= mvarAttributes.Count Then Return Nothing
        mvarNextAttribute += 1
        Return mvarAttributes(mvarNextAttribute - 1)
    End Function

    ''' <summary>The element and everything under it as XML text.</summary>
    Public Function ConvertToXMLString() As String
        Dim text As New StringBuilder
        ' No declaration is written, so the text can be embedded in other XML; the writer is
        ' disposed before the builder is read so that all output is flushed.
        Using writer As Xml.XmlWriter = Xml.XmlWriter.Create(text, New Xml.XmlWriterSettings With {.OmitXmlDeclaration = True})
            WriteTo(writer)
        End Using
        Return text.ToString()
    End Function

    ''' <summary>Replaces this node by the element of the text; False when the text is not XML.</summary>
    Public Function ConvertFromXMLString(ByVal XMLText As String) As Boolean
        Dim document As New Xml.XmlDocument
        Try
            document.LoadXml(XMLText)
        Catch ex As Xml.XmlException
            ' On a parse error the node is left unchanged, because ReadFrom is not reached.
            Return False
        End Try
        ' The node is refilled in place, keeping its identity, and its earlier children and
        ' attributes are discarded.
        ReadFrom(document.DocumentElement)
        Return True
    End Function

    ''' <summary>Writes the element to a file (UTF-8 with an XML declaration).</summary>
    Public Function Save(ByVal FileName As String) As Boolean
        Try
            Dim path As String = GGBasic.LocalPath(FileName)
            ' UTF8Encoding(False) writes no byte-order mark.
            Using writer As Xml.XmlWriter = Xml.XmlWriter.Create(path, New Xml.XmlWriterSettings With {.Encoding = New UTF8Encoding(False), .Indent = True})
                WriteTo(writer)
            End Using
            Return True
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
            GBGlobal.GB.Error.InitWithString(ex.Message, GDeclaration.EErrorLevel.ELError, "GBXMLNode", "Save", FileName)
            Return False
        End Try
    End Function

    Public Function Load(ByVal FileName As String) As Boolean
        Try
            ' Text that is not XML gives False with no error recorded, unlike a file that cannot
            ' be read.
            Return ConvertFromXMLString(File.ReadAllText(GGBasic.LocalPath(FileName)))
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
            GBGlobal.GB.Error.InitWithString(ex.Message, GDeclaration.EErrorLevel.ELError, "GBXMLNode", "Load", FileName)
            Return False
        End Try
    End Function

    Private Sub WriteTo(ByVal writer As Xml.XmlWriter)
        writer.WriteStartElement(Name)
        For Each a As GBXMLNode In mvarAttributes
            ' An attribute whose Value is Nothing is written as empty.
            writer.WriteAttributeString(a.Name, If(a.Value, ""))
        Next
        ' Text is written before all children, so text that stood between children comes back
        ' first after a save and reload.
        If Not String.IsNullOrEmpty(Value) Then writer.WriteString(Value)
        For Each c As GBXMLNode In mvarChildren
            c.WriteTo(writer)
        Next
        writer.WriteEndElement()
    End Sub

    Private Sub ReadFrom(ByVal element As Xml.XmlElement)
        mvarChildren.Clear()
        mvarAttributes.Clear()
        ' The cursors are reset so that a walk starts over on the new content.
        mvarNextChild = 0
        mvarNextAttribute = 0
        Name = element.Name
        Value = ""
        For Each a As Xml.XmlAttribute In element.Attributes
            mvarAttributes.Add(New GBXMLNode With {.Name = a.Name, .Value = a.Value})
        Next
        For Each n As Xml.XmlNode In element.ChildNodes
            If TypeOf n Is Xml.XmlElement Then
                Dim child As New GBXMLNode
                child.ReadFrom(DirectCast(n, Xml.XmlElement))
                mvarChildren.Add(child)
            ElseIf n.NodeType = Xml.XmlNodeType.Text OrElse n.NodeType = Xml.XmlNodeType.CDATA Then
                ' Text and CDATA pieces directly under the element are joined in document order
                ' into one Value.
                Value &= n.Value
            End If
        Next
    End Sub
End Class
