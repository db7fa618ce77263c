' Represents one TS property: a type string, an optional validity range and an optional
' insert/delete/update action. It also carries optional id, name and data strings, an argument
' set, and any number of nested properties of the same kind. Both conversions recurse into the
' nested list, so a property can hold a tree of properties. Values that are empty or unset are
' left out of the XML. Parsing fills the existing From, TTo and Arguments objects rather than
' creating new ones.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports GBasic
Public Class GTSProperty

    Const NodeName As String = "TSProperty"
    Const AttrNameType As String = "Type"
    Const AttrNameFrom As String = "From"
    Const AttrNameTo As String = "To"
    Const NodeNameAction As String = "Action"
    Const NodeNameId As String = "ID"
    Const NodeNameName As String = "Name"
    Const NodeNameArguments As String = "Arguments"
    Const NodeNameData As String = "Data"
    Const NodeNameTSProperty As String = "TSProperty"

    ''' <summary>
    ''' Data is the one string field New leaves as Nothing; VB compares Nothing equal to "", so an
    ''' unset Data is still omitted from the XML.
    ''' </summary>
    Dim mvarType As String
    Dim mvarFrom As GBDate
    Dim mvarTo As GBDate
    Dim mvarAction As GGlobal.EACHS2Action
    Dim mvarId As String
    Dim mvarName As String
    Dim mvarArguments As GArguments
    Dim mvarData As String
    ''' <summary>
    ''' Nested properties with their own cursor, read through GetFirstTSProperty/GetNextTSProperty
    ''' and written as child TSProperty elements.
    ''' </summary>
    Dim mcolTSProperty As System.Collections.Generic.List(Of GTSProperty)

    Private CurrentTSProperty As Integer

    ''' <summary>
    ''' Starts with empty strings, null From/To dates and no action. A fresh instance therefore
    ''' serialises to a bare element with only an empty Type attribute plus whatever the Arguments
    ''' object emits.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        mvarArguments = New GArguments
        mcolTSProperty = New System.Collections.Generic.List(Of GTSProperty)

        Me.TType = ""
        mvarFrom = New GBDate
        mvarFrom.SetDateTimeNull()
        mvarTo = New GBDate
        mvarTo.SetDateTimeNull()
        Me.Action = GGlobal.EACHS2Action.EACHS2ANone
        Me.Id = ""
        Me.Name = ""
    End Sub

    ''' <summary>
    ''' Runs the default constructor first so the dates, arguments and nested list exist, then
    ''' overwrites type and id on the fields.
    ''' </summary>
    Public Sub New(ByVal ttype As String, ByVal id As String)
        Me.New()
        mvarType = ttype
        mvarId = id
    End Sub

    Public Property TType() As String
        Get
            TType = mvarType
        End Get
        Set(ByVal Value As String)
            mvarType = Value
        End Set
    End Property

    Public Property From() As GBDate
        Get
            From = mvarFrom
        End Get
        Set(ByVal Value As GBDate)
            mvarFrom = Value
        End Set
    End Property

    Public Property TTo() As GBDate
        Get
            TTo = mvarTo
        End Get
        Set(ByVal Value As GBDate)
            mvarTo = Value
        End Set
    End Property

    Public Property Action() As GGlobal.EACHS2Action
        Get
            Action = mvarAction
        End Get
        Set(ByVal Value As GGlobal.EACHS2Action)
            mvarAction = Value
        End Set
    End Property

    Public Property Id() As String
        Get
            Id = mvarId
        End Get
        Set(ByVal Value As String)
            mvarId = Value
        End Set
    End Property

    Public Property Data() As String
        Get
            Data = mvarData
        End Get
        Set(ByVal Value As String)
            mvarData = Value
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

    Public Property Arguments() As GArguments
        Get
            Arguments = mvarArguments
        End Get
        Set(ByVal Value As GArguments)
            mvarArguments = Value
        End Set
    End Property

    Public Sub AddTSProperty(ByVal TSProperty As GTSProperty)
        mcolTSProperty.Add(TSProperty)
    End Sub

    ''' <summary>
    ''' Same cursor scheme as in GTSData: GetFirst resets to 0, and GetNext increments and returns
    ''' Nothing past the end.
    ''' </summary>
    Public Function GetFirstTSProperty() As GTSProperty
        CurrentTSProperty = 0
        If CurrentTSProperty < GetNumberOfTSPorperty() Then
            GetFirstTSProperty = mcolTSProperty.Item(CurrentTSProperty)
        Else
            GetFirstTSProperty = Nothing
        End If
    End Function

    Public Function GetNextTSProperty() As GTSProperty
        CurrentTSProperty = CurrentTSProperty + 1
        If CurrentTSProperty < GetNumberOfTSPorperty() Then
            GetNextTSProperty = mcolTSProperty.Item(CurrentTSProperty)
        Else
            GetNextTSProperty = Nothing
        End If
    End Function

    Public Function GetNumberOfTSPorperty() As Integer
        GetNumberOfTSPorperty = mcolTSProperty.Count
    End Function

    ''' <summary>
    ''' Writes Type always, and From and To only when not null, in ISO 8601 form. Child elements
    ''' follow in this order: Action, ID, Name, Data, Arguments, nested properties. Any failure
    ''' yields Nothing rather than a partial node.
    ''' </summary>
    Public Function ConvertToXMLNode() As GBXMLNode
        Dim Res As Boolean
        Dim XMLTSProperty As GBXMLNode
        Dim XMLAttribute As GBXMLNode
        Dim XMLNode As GBXMLNode
        Dim TSProperty As GTSProperty

        XMLTSProperty = New GBXMLNode
        XMLTSProperty.Name = NodeName

        XMLAttribute = New GBXMLNode
        XMLAttribute.Name = AttrNameType
        XMLAttribute.Value = TType()
        Res = XMLTSProperty.AddAttribute(XMLAttribute)

        If Res Then
            If Not From.DateTimeIsNull() Then
                XMLAttribute = New GBXMLNode
                XMLAttribute.Name = AttrNameFrom
                XMLAttribute.Value = From.ConvertToISO8601DateTime()
                Res = XMLTSProperty.AddAttribute(XMLAttribute)
            End If
        End If

        If Res Then
            If Not TTo.DateTimeIsNull() Then
                XMLAttribute = New GBXMLNode
                XMLAttribute.Name = AttrNameTo
                XMLAttribute.Value = TTo.ConvertToISO8601DateTime()
                Res = XMLTSProperty.AddAttribute(XMLAttribute)
            End If
        End If

        If Res Then
            ' The action is coded as one letter, for example Update becomes an Action element with
            ' value "U". None omits the element, and any other enum value makes the whole
            ' conversion fail.
            If Not Action() = GGlobal.EACHS2Action.EACHS2ANone Then
                XMLNode = New GBXMLNode
                XMLNode.Name = NodeNameAction
                Select Case Action()
                    Case GGlobal.EACHS2Action.EACHS2AInsert
                        XMLNode.Value = "I"
                    Case GGlobal.EACHS2Action.EACHS2ADelete
                        XMLNode.Value = "D"
                    Case GGlobal.EACHS2Action.EACHS2AUpdate
                        XMLNode.Value = "U"
                    Case Else
                        Res = False
                End Select

                If Res Then
                    Res = XMLTSProperty.AddChild(XMLNode)
                End If
            End If
        End If

        If Res Then
            ' Empty strings are not written, so after parsing they keep their default empty value
            ' and cannot be told apart from absent ones.
            If Id <> "" Then
                XMLNode = New GBXMLNode
                XMLNode.Name = NodeNameId
                XMLNode.Value = Id
                Res = XMLTSProperty.AddChild(XMLNode)
            End If
        End If

        If Res Then
            If Name <> "" Then
                XMLNode = New GBXMLNode
                XMLNode.Name = NodeNameName
                XMLNode.Value = Name
                Res = XMLTSProperty.AddChild(XMLNode)
            End If
        End If

        If Res Then
            If Data <> "" Then
                XMLNode = New GBXMLNode
                XMLNode.Name = NodeNameData
                XMLNode.Value = Data
                Res = XMLTSProperty.AddChild(XMLNode)
            End If
        End If

        If Res Then
            If Not (Arguments Is Nothing) Then
                XMLNode = Arguments.ConvertToXMLNode()
                If Not XMLNode Is Nothing Then
                    Res = XMLTSProperty.AddChild(XMLNode)
                End If
            End If
        End If

        If Res Then
            ' A nested property that yields Nothing is dropped without failing the parent; an
            ' AddChild failure ends the loop.
            For Each TSProperty In mcolTSProperty
                XMLNode = TSProperty.ConvertToXMLNode()
                If Not XMLNode Is Nothing Then
                    Res = XMLTSProperty.AddChild(XMLNode)
                End If
                If Not Res Then
                    Exit For
                End If
            Next
        End If

        If Not Res Then
            XMLTSProperty = Nothing
        End If

        ConvertToXMLNode = XMLTSProperty
    End Function

    ''' <summary>
    ''' Requires a node named TSProperty with a Type attribute; every other attribute and child is
    ''' optional and leaves the current value when missing. Parsing returns False on an unreadable
    ''' From or To date, an unknown action letter, or arguments the Arguments object rejects.
    ''' </summary>
    Public Function ConvertFromXMLNode(ByRef XMLTSProperty As GBXMLNode) As Boolean
        Dim Res As Boolean
        Dim TSProperty As GTSProperty
        Dim GBXXMLAttribute As GBXMLNode
        Dim GBXXMLNode As GBXMLNode

        Res = Not (XMLTSProperty Is Nothing)
        If Res Then
            Res = (XMLTSProperty.Name = NodeName)
        End If

        If Res Then
            ' Finds Type by walking the attribute cursor until the name matches; if the loop runs
            ' off the end, the attribute is missing and parsing fails.
            GBXXMLAttribute = XMLTSProperty.GetFirstAttribute()
            Do While Not GBXXMLAttribute Is Nothing
                If GBXXMLAttribute.Name = AttrNameType Then Exit Do
                GBXXMLAttribute = XMLTSProperty.GetNextAttribute()
            Loop

            Res = Not (GBXXMLAttribute Is Nothing)
            If Res Then
                TType = GBXXMLAttribute.Value
            End If
        End If

        If Res Then
            GBXXMLAttribute = XMLTSProperty.GetAttribute(AttrNameFrom)
            If Not GBXXMLAttribute Is Nothing Then
                ' The date is parsed into the existing GBDate object, so From must not be Nothing
                ' here; New guarantees this unless a caller replaced it with Nothing.
                Res = From.ConvertFromISO8601DateTime(GBXXMLAttribute.Value)
            End If
        End If

        If Res Then
            GBXXMLAttribute = XMLTSProperty.GetAttribute(AttrNameTo)
            If Not GBXXMLAttribute Is Nothing Then
                Res = TTo.ConvertFromISO8601DateTime(GBXXMLAttribute.Value)
            End If
        End If

        If Res Then
            GBXXMLNode = XMLTSProperty.GetChildFromName(NodeNameAction)
            If Not GBXXMLNode Is Nothing Then
                ' Only I, D and U are accepted; for example "X" resets the action to None and
                ' fails the parse.
                Select Case GBXXMLNode.Value
                    Case "I"
                        mvarAction = GGlobal.EACHS2Action.EACHS2AInsert
                    Case "D"
                        mvarAction = GGlobal.EACHS2Action.EACHS2ADelete
                    Case "U"
                        mvarAction = GGlobal.EACHS2Action.EACHS2AUpdate
                    Case Else
                        mvarAction = GGlobal.EACHS2Action.EACHS2ANone
                        Res = False
                End Select
            End If
        End If

        If Res Then
            GBXXMLNode = XMLTSProperty.GetChildFromName(NodeNameId)
            If Not GBXXMLNode Is Nothing Then
                Id = GBXXMLNode.Value
            End If
        End If

        If Res Then
            GBXXMLNode = XMLTSProperty.GetChildFromName(NodeNameName)
            If Not GBXXMLNode Is Nothing Then
                Name = GBXXMLNode.Value
            End If
        End If

        If Res Then
            GBXXMLNode = XMLTSProperty.GetChildFromName(NodeNameArguments)
            If Not GBXXMLNode Is Nothing Then
                Res = Arguments.ConvertFromXMLNode(GBXXMLNode)
            End If
        End If

        If Res Then
            GBXXMLNode = XMLTSProperty.GetChildFromName(NodeNameData)
            If Not GBXXMLNode Is Nothing Then
                mvarData = GBXXMLNode.Value
            End If
        End If

        ' Nested elements share the parent's element name, so every TSProperty child is parsed
        ' recursively and appended to the existing nested list. A nested element that fails to
        ' parse is skipped without changing Res, unlike failures in the fields above.
        If Res Then
            GBXXMLNode = XMLTSProperty.GetFirstChild
            Do While Not GBXXMLNode Is Nothing
                If GBXXMLNode.Name = NodeName Then
                    TSProperty = New GTSProperty
                    If TSProperty.ConvertFromXMLNode(GBXXMLNode) Then
                        mcolTSProperty.Add(TSProperty)
                    End If
                End If
                GBXXMLNode = XMLTSProperty.GetNextChild
            Loop
        End If

        ConvertFromXMLNode = Res
    End Function

End Class
