' Holds one ticket's identity, coding, raw data, permissions and blocked status, and converts it
' to and from a GBXMLNode. ConvertFromXMLNode accepts a node named Ticket or Whitelist. It
' requires UTID and Coding children, treats RawData, the Permission children and NumberOfUPID as
' optional, and reads the Blocked attribute. ConvertToXMLNode writes the same children back.
' Permissions are walked with GetFirstPermission and then GetNextPermission, which share one
' cursor. NumberOfUPID starts at -1, which marks it as absent in both directions.
Option Strict On

Imports GBasic
Imports GBasic.GDeclaration

Imports GBasic.GXMLUtils

Public Class GTicket
   Private Const AttrNameBlocked As String = "Blocked"


   Private Const NodeName As String = "Ticket"

   Private Const NodeNameUTID As String = "UTID"
   Private Const NodeNameCoding As String = "Coding"
   Private Const NodeNameRawData As String = "RawData"
   Private Const NodeNamePermission As String = "Permission"
   Private Const NodeNameNumberOfUPID As String = "NumberOfUPID"

   ''' <summary>
   ''' Set only by ConvertFromXMLNode: Blocked for "Yes", NotBlocked for "No" (either
   ''' case-insensitive), and Unknown when the attribute is missing or has any other value.
   ''' </summary>
   Public ReadOnly Property DataCarrierStatus As DataCarrierStatusEnum
      Get
         Return mvarDataCarrierStatus
      End Get
   End Property

   Public ReadOnly Property UTID() As String
      Get
         Return mvarUTID
      End Get
   End Property



   Public ReadOnly Property Coding As GGlobal.EACHS2Coding
      Get
         Return mvarCoding
      End Get
   End Property

   ''' <summary>
   ''' Stored untrimmed but always returned trimmed, so the XML written by ConvertToXMLNode carries
   ''' the trimmed value.
   ''' </summary>
   Public Property RawData() As String
      Get
         Return Trim(mvarRawData)
      End Get

      Set(ByVal Value As String)
         mvarRawData = Value
      End Set
   End Property
   ''' <summary>
   ''' -1, set in the constructor, means no value; ConvertToXMLNode then omits the element.
   ''' </summary>
   Public Property NumberOfUPID As Integer
      Get
         Return mvarNumberOfUPID
      End Get
      Set(ByVal value As Integer)
         mvarNumberOfUPID = value
      End Set
   End Property

   Public Sub AddPermission(ByVal Permission As GPermission)
      mcolPermissions.Add(Permission)
   End Sub
   ''' <summary>
   ''' Resets the shared cursor, so GetNextPermission must only be called after this. It returns
   ''' Nothing when the list is empty.
   ''' </summary>
   Public Function GetFirstPermission() As GPermission
      CurrentPermission = 0
      If CurrentPermission < GetNumberOfPermission() Then
         Return mcolPermissions(CurrentPermission)
      End If

      Return Nothing
   End Function

   ''' <summary>
   ''' Past the end it keeps returning Nothing while the cursor keeps growing; only
   ''' GetFirstPermission resets it.
   ''' </summary>
   Public Function GetNextPermission() As GPermission
      CurrentPermission += 1

      If CurrentPermission < GetNumberOfPermission() Then
         Return mcolPermissions(CurrentPermission)
      End If

      Return Nothing
   End Function
   Public Function GetNumberOfPermission() As Integer
      Return mcolPermissions.Count()
   End Function

#Region " Méthodes XML"

   ''' <summary>
   ''' Returns Nothing if adding a child fails. Permissions whose own conversion returns Nothing are
   ''' skipped, not treated as errors.
   ''' </summary>
   Public Function ConvertToXMLNode() As GBXMLNode
      Dim ok As Boolean
      Dim node As New GBXMLNode
      Dim childNode, rawDataNode As GBXMLNode
      Dim tPermission As GPermission

      node.Name = NodeName

      childNode = New GBXMLNode : childNode.Name = NodeNameUTID : childNode.Value = UTID
      ok = node.AddChild(childNode)

      If ok Then
         ' The coding enum is written as its integer value, which ConvertFromXMLNode parses back
         ' with CInt.
         childNode = New GBXMLNode : childNode.Name = NodeNameCoding : childNode.Value = CStr(CInt(Coding))
         ok = node.AddChild(childNode)
      End If

      If ok Then
         childNode = New GBXMLNode : childNode.Name = NodeNameRawData : childNode.Value = RawData
         node.AddChild(childNode)
      End If

      If ok Then
         For Each tPermission In mcolPermissions
            childNode = tPermission.ConvertToXMLNode()
            If childNode IsNot Nothing Then
               ok = node.AddChild(childNode)
            End If
            If Not ok Then
               Exit For
            End If
         Next
      End If


      If ok AndAlso NumberOfUPID <> -1 Then
         childNode = New GBXMLNode : childNode.Name = NodeNameNumberOfUPID : childNode.Value = CStr(NumberOfUPID)
         ok = node.AddChild(childNode)
      End If

      If Not ok Then
         Return Nothing
      End If

      Return node
   End Function
#End Region

   ''' <summary>
   ''' Fails, returning False, on a Nothing node, a different name, a missing UTID or Coding, or a
   ''' failing permission. Permissions already added before that failure stay in the list, and
   ''' parsed permissions are appended to any existing ones.
   ''' </summary>
   Public Function ConvertFromXMLNode(ByRef XMLTicket As GBXMLNode) As Boolean
      'Dans le cas Whitelist
      Dim check As Boolean = Not XMLTicket Is Nothing
      If check Then check = (XMLTicket.Name = NodeName) Or (XMLTicket.Name = "Whitelist")
      If check Then
         Dim AttributeBlocked As GBXMLNode = XMLTicket.GetAttribute(AttrNameBlocked)
         If AttributeBlocked Is Nothing Then
            mvarDataCarrierStatus = DataCarrierStatusEnum.Unknown
         Else
            If String.Equals(AttributeBlocked.Value, "Yes", StringComparison.InvariantCultureIgnoreCase) Then
               mvarDataCarrierStatus = DataCarrierStatusEnum.Blocked
            ElseIf String.Equals(AttributeBlocked.Value, "No", StringComparison.InvariantCultureIgnoreCase) Then
               mvarDataCarrierStatus = DataCarrierStatusEnum.NotBlocked
            Else
               mvarDataCarrierStatus = DataCarrierStatusEnum.Unknown
            End If
         End If
      End If

      If check Then
         Dim node As GBXMLNode = XMLTicket.GetChildFromName(NodeNameUTID)
         check = Not node Is Nothing
         If check Then mvarUTID = node.Value
      End If

      If check Then
         Dim node As GBXMLNode = XMLTicket.GetChildFromName(NodeNameCoding)
         check = Not node Is Nothing
         ' A non-numeric Coding value makes CInt throw instead of returning False.
         If check Then mvarCoding = CType(CInt(node.Value), GGlobal.EACHS2Coding)
      End If

      If check Then
         Dim node As GBXMLNode = XMLTicket.GetChildFromName(NodeNameRawData)

         If Not node Is Nothing Then
            RawData = node.Value
         End If
      End If

      ' Walks all children with the node's own child cursor and picks those named Permission, in
      ' document order.
      If check Then
         Dim subNode As GBXMLNode = XMLTicket.GetFirstChild
         While Not subNode Is Nothing
            If subNode.Name = NodeNamePermission Then
               Dim Permission As New GPermission

               check = Permission.ConvertFromXMLNode(subNode)
               If Not check Then
                  Exit While
               End If

               AddPermission(Permission)
            End If

            subNode = XMLTicket.GetNextChild
         End While
      End If

      If check Then
         Dim node As GBXMLNode = XMLTicket.GetChildFromName(NodeNameNumberOfUPID)

         If Not node Is Nothing Then
            ' Like Coding, a non-numeric value throws rather than failing the check.
            NumberOfUPID = CType(node.Value, Integer)
         End If
      End If

      Return check
   End Function

   '--- DECLARATION OF INSTANCE VARIABLES ---
   Private mvarUTID As String
   Private mvarCoding As GGlobal.EACHS2Coding
   Private mvarRawData As String
   Private mcolPermissions As New List(Of GPermission)
   Private mvarNumberOfUPID As Integer

   '--- DECLARATION OF LOCAL VARIABLES ---
   Dim mvarDataCarrierStatus As DataCarrierStatusEnum
   Dim CurrentPermission As Integer

   Private Sub Class_Initialize_Renamed()
      mvarNumberOfUPID = -1
   End Sub

   Public Sub New()
      MyBase.New()
      Class_Initialize_Renamed()
   End Sub


End Class
