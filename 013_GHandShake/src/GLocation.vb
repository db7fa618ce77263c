''' <summary>
''' GLocation holds an integer id plus name and type strings, and converts them to and from a
''' "Location" node. All three are written as attributes, even though their constant names carry a
''' Node prefix. New sets Id to -1 as the unset mark; while it stays -1, ConvertToXMLNode returns
''' Nothing. ConvertFromXMLNode fails when the node has no Id attribute, so only a located, written
''' Location reads back.
''' </summary>
Public Class GLocation

    Private Const NodeName As String = "Location"

    Private Const NodeNameId As String = "Id"
    Private Const NodeNameName As String = "Name"
    Private Const NodeNameType As String = "Type"

    Private mvarId As Integer
    Private mvarName As String
    Private mvarType As String

    Public Property Id() As Integer
        Get
            Id = mvarId
        End Get
        Set(Id As Integer)
            mvarId = Id
        End Set
    End Property

    Public Property Name() As String
        Get
            Name = mvarName
        End Get
        Set(Name As String)
            mvarName = Name
        End Set
    End Property

    Public Property TType() As String
        Get
            TType = mvarType
        End Get
        Set(Type As String)
            mvarType = Type
        End Set
    End Property

    Public Function ConvertToXMLNode() As GBasic.GBXMLNode
        Dim XMLNode As New GBasic.GBXMLNode
        Dim XMLAttribute As GBasic.GBXMLNode

        XMLNode.Name = NodeName

        Dim success As Boolean

        ' -1 is the unset id from New; any other value, including 0 or other negatives, is
        ' written.
        success = (Id <> -1)

        If success Then
            XMLAttribute = New GBasic.GBXMLNode
            XMLAttribute.Name = NodeNameId
            XMLAttribute.Value = Id
            success = XMLNode.AddAttribute(XMLAttribute)
        End If

        ' An empty Name or Type attribute is left out. ConvertFromXMLNode reads a missing one as
        ' empty.
        If success And Name <> "" Then
            XMLAttribute = New GBasic.GBXMLNode
            XMLAttribute.Name = NodeNameName
            XMLAttribute.Value = Name
            success = XMLNode.AddAttribute(XMLAttribute)
        End If

        If success And TType <> "" Then
            XMLAttribute = New GBasic.GBXMLNode
            XMLAttribute.Name = NodeNameType
            XMLAttribute.Value = TType
            success = XMLNode.AddAttribute(XMLAttribute)
        End If

        If Not success Then
            XMLNode = Nothing
        End If

        ConvertToXMLNode = XMLNode
    End Function

    ''' <summary>
    ''' Id is required, and reading stops if it is missing. A missing Name or Type is read as empty.
    ''' Values read before a failure stay assigned.
    ''' </summary>
    Public Function ConvertFromXMLNode(ByRef XMLLocation As GBasic.GBXMLNode) As Boolean
        Dim success As Boolean
        Dim XMLAttribute As GBasic.GBXMLNode

        success = Not (XMLLocation Is Nothing)
        If success Then
            success = (XMLLocation.Name = NodeName)
        End If

        If success Then
            XMLAttribute = XMLLocation.GetAttribute(NodeNameId)
            success = Not (XMLAttribute Is Nothing)
            If success Then
                ' CInt throws on non-numeric text instead of setting success to False.
                Id = CInt(XMLAttribute.Value)
            End If
        End If

        If success Then
            XMLAttribute = XMLLocation.GetAttribute(NodeNameName)
            If XMLAttribute Is Nothing Then
                Name = ""
            Else
                Name = XMLAttribute.Value
            End If
        End If

        If success Then
            XMLAttribute = XMLLocation.GetAttribute(NodeNameType)
            If XMLAttribute Is Nothing Then
                TType = ""
            Else
                TType = XMLAttribute.Value
            End If
        End If

        ConvertFromXMLNode = success
    End Function

    ''' <summary>
    ''' Id -1 marks a location with no id, which ConvertToXMLNode refuses to write; empty Name and
    ''' Type are simply left out.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        'just setting up variables 
        Id = -1
        Name = ""
        TType = ""
    End Sub

    Public Sub New()
        Class_Initialize_Renamed()
    End Sub

End Class
