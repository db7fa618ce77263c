' Holds the header of an HSHData message, made of a version, issuer, receiver and numeric ID, and
' converts it to and from a Header XML node. A new instance has Version set to HSHIF25, empty
' Issuer and Receiver, and Id 0. Writing needs a non-empty Version and Issuer and adds Receiver
' and ID only when set. Reading mirrors that: Version and Issuer must be present, Receiver
' defaults to empty, and a missing ID leaves Id as it was.
Option Explicit On 
Option Strict On

Imports GBasic

Public Class GHeader
    Private Const NodeName = "Header"
    Private Const NodeNameVersion = "Version"
    Private Const NodeNameIssuer = "Issuer"
    Private Const NodeNameReceiver = "Receiver"
    Private Const NodeNameId = "ID"
    Private mvarVersion As String
    Private mvarIssuer As String
    Private mvarReceiver As String
    Private mvarId As Integer

    ''' <summary>
    ''' Returns Nothing when Version or Issuer is empty or an AddChild fails; for example Version
    ''' HSHIF25, Issuer set, empty Receiver and Id 0 give a Header node with only Version and Issuer
    ''' children.
    ''' </summary>
    Public Function ConvertToXMLNode() As GBasic.GBXMLNode
        Dim node As New GBasic.GBXMLNode
        Dim bOK As Boolean
        Dim newNode As GBasic.GBXMLNode

        node.Name = NodeName

        ' Version
        bOK = (Version <> "")
        If bOK Then
            newNode = New GBasic.GBXMLNode
            newNode.Name = NodeNameVersion
            newNode.Value = Version
            bOK = node.AddChild(newNode)
        End If

        ' Issuer
        If bOK Then
            bOK = (Issuer <> "")
        End If
        If bOK Then
            newNode = New GBasic.GBXMLNode
            newNode.Name = NodeNameIssuer
            newNode.Value = Issuer
            bOK = node.AddChild(newNode)
        End If

        ' Receiver
        If bOK And Receiver <> "" Then
            newNode = New GBasic.GBXMLNode
            newNode.Name = NodeNameReceiver
            newNode.Value = Receiver
            bOK = node.AddChild(newNode)
        End If

        ' Id
        If bOK And Id <> 0 Then
            newNode = New GBasic.GBXMLNode
            newNode.Name = NodeNameId
            newNode.Value = Id.ToString
            bOK = node.AddChild(newNode)
        End If

        If bOK = False Then
            node = Nothing
        End If

        Return node
    End Function


    ''' <summary>
    ''' Version and Issuer are required. An empty Receiver is left out on writing and a missing one
    ''' is read as empty.
    ''' </summary>
    Public Function ConvertFromXMLNode(ByRef XMLHeader As GBasic.GBXMLNode) As Boolean
        Dim bOK As Boolean
        Dim XMLNodeChild As GBasic.GBXMLNode

        ' Fields are assigned as they are read, so a missing Issuer still leaves the new Version
        ' in place while returning False.
        bOK = (Not (XMLHeader Is Nothing))
        If bOK Then
            bOK = (XMLHeader.Name = NodeName)
        End If

        ' Version
        If bOK Then
            XMLNodeChild = XMLHeader.GetChildFromName(NodeNameVersion)
            bOK = (Not (XMLNodeChild Is Nothing))
            If bOK Then
                Version = XMLNodeChild.Value
            End If
        End If

        ' Issuer
        If bOK Then
            XMLNodeChild = XMLHeader.GetChildFromName(NodeNameIssuer)
            bOK = (Not (XMLNodeChild Is Nothing))
            If bOK Then
                Issuer = XMLNodeChild.Value
            End If
        End If

        ' Receiver
        If bOK Then
            XMLNodeChild = XMLHeader.GetChildFromName(NodeNameReceiver)
            If XMLNodeChild Is Nothing Then
                Receiver = ""
            Else
                Receiver = XMLNodeChild.Value
            End If
        End If

        ' Id
        If bOK Then
            XMLNodeChild = XMLHeader.GetChildFromName(NodeNameId)
            If Not (XMLNodeChild Is Nothing) Then
                ' CInt throws, rather than returning False, when the ID text is not a valid
                ' integer.
                Id = CInt(XMLNodeChild.Value)
            End If
        End If

        ConvertFromXMLNode = bOK
    End Function

    ' Transaction Version
    Public Property Version() As String
        Get

            Version = mvarVersion

        End Get
        Set(ByVal Value As String)

            mvarVersion = Value

        End Set
    End Property

    ' Issuer
    Public Property Issuer() As String

        Get

            Issuer = mvarIssuer

        End Get
        Set(ByVal Value As String)

            mvarIssuer = Value

        End Set
    End Property

    ' Receiver
    Public Property Receiver() As String

        Get

            Receiver = mvarReceiver

        End Get
        Set(ByVal Value As String)

            mvarReceiver = Value

        End Set
    End Property

    ' Id
    Public Property Id() As Integer
        '% Id: Get the value from the object
        '
        Get

            Id = mvarId

        End Get
        Set(ByVal Value As Integer)
            '% Id: Assign a value to the object
            '
            mvarId = Value

        End Set
    End Property

    ''' <summary>
    ''' Defaults used by every new instance; with these, ConvertToXMLNode returns Nothing until
    ''' Issuer is given a non-empty value.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        Version = "HSHIF25"
        Issuer = ""
        Receiver = ""
        Id = 0
    End Sub

    Public Sub New()
        Class_Initialize_Renamed()
    End Sub

End Class
