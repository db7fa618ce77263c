' Stores a purchased count and a used count, and maps them to and from a Points XML element that
' carries both as attributes. Both counts start at -1 until they are set or parsed.
Imports GBasic

Public Class GPoints

		' **********************************************************************************************************
		' ** XML Node
		' **   <Points Purchased = "345" Used = "10"></Points>
		' **
		' ***********************************************************************************************************
	Private Const NodeName = "Points"
	Private Const AttrNamePurchased = "Purchased"
	Private Const AttrNameUsed = "Used"

	Dim mvarPurchased As Integer
	Dim mvarUsed As Integer

	Private Sub Class_Initialize_Renamed()
		' -1 is the starting value for both counts, so a count that is never set or parsed is
		' written out as "-1".
		mvarPurchased = -1
		mvarUsed = -1
	End Sub
	Sub New()
		Class_Initialize_Renamed()
	End Sub

	Public Property Purchased() As Integer
		Get
			Purchased = mvarPurchased
		End Get
		Set(ByVal Value As Integer)
			mvarPurchased = Value
		End Set
	End Property

	Public Property Used() As Integer
		Get
			Used = mvarUsed
		End Get
		Set(ByVal Value As Integer)
			mvarUsed = Value
		End Set
	End Property

	''' <summary>
	''' Both attributes are always written. The result is Nothing only when AddAttribute refuses one
	''' of them.
	''' </summary>
	Public Function ConvertToXMLNode() As GBasic.GBXMLNode

		Dim XMLPoints As GBasic.GBXMLNode
		Dim XMLAttribute As GBasic.GBXMLNode
        Dim bResult As Boolean

        XMLPoints = New GBasic.GBXMLNode
		XMLPoints.Name = NodeName

        XMLAttribute = New GBasic.GBXMLNode
        XMLAttribute.Name = AttrNamePurchased
        XMLAttribute.Value = Me.Purchased.ToString
        bResult = XMLPoints.AddAttribute(XMLAttribute)

        If (bResult = True) Then
			XMLAttribute = New GBasic.GBXMLNode
			XMLAttribute.Name = AttrNameUsed
			XMLAttribute.Value = Me.Used.ToString
            bResult = XMLPoints.AddAttribute(XMLAttribute)

        End If

        If bResult = False Then
            XMLPoints = Nothing
        End If
        Return XMLPoints
    End Function

	Public Function ConvertFromXMLNode(ByVal XMLPoints As GBasic.GBXMLNode) As Boolean
		Dim XMLattribute As GBasic.GBXMLNode
		Dim bResult As Boolean

		' A Nothing node or one not named Points returns False and leaves both counts unchanged.
		bResult = Not (XMLPoints Is Nothing)
		If (bResult = True) Then
			bResult = (XMLPoints.Name = NodeName)
		End If

		If (bResult = True) Then
            XMLattribute = XMLPoints.GetAttribute(AttrNamePurchased)
            If (Not XMLattribute Is Nothing) Then
                ' The attribute text is implicitly converted to Integer, so a non-numeric value
                ' throws here. A missing attribute keeps the previous count.
                Me.Purchased = XMLattribute.Value
            End If

        End If

		If (bResult = True) Then
			XMLattribute = XMLPoints.GetAttribute(AttrNameUsed)
			If (Not XMLattribute Is Nothing) Then
				Me.Used = XMLattribute.Value
			End If
		End If

        ConvertFromXMLNode = bResult
    End Function

End Class
