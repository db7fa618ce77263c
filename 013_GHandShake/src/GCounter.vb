' Holds one counter's settings and totals and converts them to and from a GBXMLNode tree named
' Counter. The constructor marks every numeric field as unset with -1 and the type as None.
' ConvertToXMLNode then leaves out the unset optional children, but Id, Name and Type must all be
' set or it drops the whole node. ConvertFromXMLNode reads the same layout back into this instance
' and passes the Location child to the owned GLocation, so a node written by one method can be
' read by the other.
Imports GBasic

Public Class GCounter

    Private Const NodeName As String = "Counter"

    Private Const AttrNameId As String = "Id"
    Private Const AttrNameName As String = "Name"
    Private Const AttrNameType As String = "Type"

    Private Const NodeNameLocation As String = "Location"
    Private Const NodeNameEntries As String = "Entries"
    Private Const NodeNameExits As String = "Exits"
    Private Const NodeNameUpperLimit As String = "UpperLimit"
    Private Const NodeNameLowerLimit As String = "LowerLimit"
    Private Const NodeNameLocked As String = "Locked"

    ''' <summary>
    ''' A value of -1 here, and in the four count and limit fields below, means not set; see the
    ''' constructor and ConvertToXMLNode.
    ''' </summary>
    Private mvarId As Integer
    Private mvarName As String
    Private mvarType As EACHS2CounterType
    ''' <summary>
    ''' The constructor creates this object and ConvertFromXMLNode fills it in place; if it is set
    ''' to Nothing, both conversions raise when they call into it.
    ''' </summary>
    Private mvarLocation As GLocation
    Private mvarEntries As Integer
    Private mvarExits As Integer
    Private mvarUpperLimit As Integer
    Private mvarLowerLimit As Integer
    Private mvarLocked As Boolean

    Public Property Id() As Integer
        Get
            Id = mvarId
        End Get
        Set(ByVal Value As Integer)
            mvarId = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Name = mvarName
        End Get
        Set(ByVal Value As String)
            mvarName = Value
        End Set
    End Property

    Public Property TType() As EACHS2CounterType
        Get
            TType = mvarType
        End Get
        Set(ByVal Value As EACHS2CounterType)
            mvarType = Value
        End Set
    End Property

    Public Property Location() As GLocation
        Get
            Location = mvarLocation
        End Get
        Set(ByVal Value As GLocation)
            mvarLocation = Value
        End Set
    End Property

    Public Property Entries() As Integer
        Get
            Entries = mvarEntries
        End Get
        Set(ByVal Value As Integer)
            mvarEntries = Value
        End Set
    End Property

    Public Property Exits() As Integer
        Get
            Exits = mvarExits
        End Get
        Set(ByVal Value As Integer)
            mvarExits = Value
        End Set
    End Property

    Public Property UpperLimit() As Integer
        Get
            UpperLimit = mvarUpperLimit
        End Get
        Set(ByVal Value As Integer)
            mvarUpperLimit = Value
        End Set
    End Property

    Public Property LowerLimit() As Integer
        Get
            LowerLimit = mvarLowerLimit
        End Get
        Set(ByVal Value As Integer)
            mvarLowerLimit = Value
        End Set
    End Property

    Public Property Locked() As Boolean
        Get
            Locked = mvarLocked
        End Get
        Set(ByVal Value As Boolean)
            mvarLocked = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds the Counter node; returns Nothing if a required attribute is unset or any
    ''' AddAttribute or AddChild call reports failure.
    ''' </summary>
    Public Function ConvertToXMLNode() As GBXMLNode

        Dim bAddedOK As Boolean
        Dim XMLCounter As GBXMLNode
        Dim XMLAttr As GBXMLNode
        Dim XMLChild As GBXMLNode

        XMLCounter = New GBXMLNode
        XMLCounter.Name = NodeName

        ' bAddedOK is carried through every later step, so once Id is -1, Name is empty or Type is
        ' None, nothing more is added and the result is Nothing.
        bAddedOK = Id <> -1
        If bAddedOK Then
            XMLAttr = New GBXMLNode
            XMLAttr.Name = AttrNameId
            XMLAttr.Value = CStr(Id)
            bAddedOK = XMLCounter.AddAttribute(XMLAttr)
        End If

        bAddedOK = bAddedOK And Name <> ""
        If bAddedOK Then
            XMLAttr = New GBXMLNode
            XMLAttr.Name = AttrNameName
            XMLAttr.Value = Name
            bAddedOK = XMLCounter.AddAttribute(XMLAttr)
        End If

        bAddedOK = bAddedOK And TType <> EACHS2CounterType.EACHS2CTNone
        If bAddedOK Then
            XMLAttr = New GBXMLNode
            XMLAttr.Name = AttrNameType
            ' CStr of the enum writes its numeric value; ConvertFromXMLNode accepts only "0" and
            ' "1" when reading it back.
            XMLAttr.Value = CStr(TType)
            bAddedOK = XMLCounter.AddAttribute(XMLAttr)
        End If

        If bAddedOK Then
            XMLChild = Location.ConvertToXMLNode
            ' A Location that yields no node is left out; that does not fail the counter.
            If Not XMLChild Is Nothing Then
                bAddedOK = XMLCounter.AddChild(XMLChild)
            End If
        End If

        ' Optional children: a value of -1 counts as unset and is skipped, e.g. Entries = 5 with
        ' Exits = -1 produces an Entries child only.
        If bAddedOK And Entries <> -1 Then
            XMLChild = New GBXMLNode
            XMLChild.Name = NodeNameEntries
            XMLChild.Value = CStr(Entries)
            bAddedOK = XMLCounter.AddChild(XMLChild)
        End If

        If bAddedOK And Exits <> -1 Then
            XMLChild = New GBXMLNode
            XMLChild.Name = NodeNameExits
            XMLChild.Value = CStr(Exits)
            bAddedOK = XMLCounter.AddChild(XMLChild)
        End If

        If bAddedOK And UpperLimit <> -1 Then
            XMLChild = New GBXMLNode
            XMLChild.Name = NodeNameUpperLimit
            XMLChild.Value = CStr(UpperLimit)
            bAddedOK = XMLCounter.AddChild(XMLChild)
        End If

        If bAddedOK And LowerLimit <> -1 Then
            XMLChild = New GBXMLNode
            XMLChild.Name = NodeNameLowerLimit
            XMLChild.Value = CStr(LowerLimit)
            bAddedOK = XMLCounter.AddChild(XMLChild)
        End If

        If bAddedOK Then
            XMLChild = New GBXMLNode
            XMLChild.Name = NodeNameLocked
            ' Locked has no unset state, so it is always written, as "1" or "0".
            XMLChild.Value = CStr(IIf(Locked, "1", "0"))
            bAddedOK = XMLCounter.AddChild(XMLChild)
        End If

        If Not bAddedOK Then XMLCounter = Nothing

        Return XMLCounter

    End Function

    ''' <summary>
    ''' Reads a Counter node into this instance and returns True on success. Fields are assigned as
    ''' they are read, so a False result can leave some of them already changed. For non-numeric
    ''' text, CInt raises an exception instead of returning False.
    ''' </summary>
    Public Function ConvertFromXMLNode(ByRef XMLCounter As GBXMLNode) As Boolean

        Dim XMLChild As GBXMLNode
        Dim XMLAttr As GBXMLNode
        Dim bReadOK As Boolean

        bReadOK = Not XMLCounter Is Nothing
        ' Id, Name and Type attributes are mandatory; a missing one stops all further reading.
        If bReadOK Then bReadOK = XMLCounter.Name = NodeName
        If bReadOK Then
            XMLAttr = XMLCounter.GetAttribute(AttrNameId)
            bReadOK = Not XMLAttr Is Nothing
            If bReadOK Then Id = CInt(XMLAttr.Value)
        End If

        If bReadOK Then
            XMLAttr = XMLCounter.GetAttribute(AttrNameName)
            bReadOK = Not XMLAttr Is Nothing
            If bReadOK Then Name = XMLAttr.Value
        End If

        If bReadOK Then
            XMLAttr = XMLCounter.GetAttribute(AttrNameType)
            bReadOK = Not XMLAttr Is Nothing
            If bReadOK Then
                ' Only "0" and "1" are accepted; any other value, including an empty one, fails
                ' the read.
                Select Case XMLAttr.Value
                    Case "0"
                        TType = EACHS2CounterType.EACHS2CTSystemCounter
                    Case "1"
                        TType = EACHS2CounterType.EACHS2CTUserCounter
                    Case Else
                        bReadOK = False
                End Select
            End If
        End If

        If bReadOK Then
            XMLChild = XMLCounter.GetChildFromName(NodeNameLocation)
            ' Location is optional; when present, its own parser decides success and fills the
            ' existing mvarLocation.
            If Not XMLChild Is Nothing Then
                bReadOK = Location.ConvertFromXMLNode(XMLChild)
            End If
        End If

        If bReadOK Then
            XMLChild = XMLCounter.GetChildFromName(NodeNameEntries)
            ' A missing count or limit child leaves the current value unchanged, which is -1 on a
            ' fresh instance.
            If Not XMLChild Is Nothing Then Entries = CInt(XMLChild.Value)
        End If

        If bReadOK Then
            XMLChild = XMLCounter.GetChildFromName(NodeNameExits)
            If Not XMLChild Is Nothing Then Exits = CInt(XMLChild.Value)
        End If

        If bReadOK Then
            XMLChild = XMLCounter.GetChildFromName(NodeNameUpperLimit)
            If Not XMLChild Is Nothing Then UpperLimit = CInt(XMLChild.Value)
        End If

        If bReadOK Then
            XMLChild = XMLCounter.GetChildFromName(NodeNameLowerLimit)
            If Not XMLChild Is Nothing Then LowerLimit = CInt(XMLChild.Value)
        End If

        If bReadOK Then
            XMLChild = XMLCounter.GetChildFromName(NodeNameLocked)
            ' Unlike the counts, Locked is required and must be exactly "0" or "1".
            bReadOK = Not XMLChild Is Nothing
            If bReadOK Then
                Select Case XMLChild.Value
                    Case "0"
                        mvarLocked = False
                    Case "1"
                        mvarLocked = True
                    Case Else
                        bReadOK = False
                End Select
            End If
        End If

        ConvertFromXMLNode = bReadOK

    End Function

    '--------------------------------------------------------------------------------
    ' class, constructor part
    '--------------------------------------------------------------------------------
    Private Sub Class_Initialize_Renamed()

        ' These sentinels match the checks in ConvertToXMLNode, so a fresh counter converts to
        ' Nothing until Id, Name and Type are set; Locked keeps its default of False.
        mvarId = -1
        Name = ""
        mvarType = EACHS2CounterType.EACHS2CTNone

        mvarLocation = New GLocation
        Entries = -1
        Exits = -1
        UpperLimit = -1
        LowerLimit = -1

    End Sub
    Public Sub New()
        Class_Initialize_Renamed()
    End Sub

End Class
