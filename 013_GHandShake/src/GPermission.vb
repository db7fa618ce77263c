' Holds one Permission record and converts it to and from a GBasic.GBXMLNode tree shaped like the
' layout in the header comment. The record has a UPId, an ordered list of GTSProperty entries, a
' list of transactions, a usage flag with its last date, an inquiry error and optional Points,
' Days and Time. The GetG7 helpers scan the property list and take the first entry whose TType
' matches a fixed string. Setters of the optional members raise per-member modified flags, and
' ConvertToXMLNode writes those elements only when the flag is set. Both lists also have a forward
' cursor for GetFirst and GetNext iteration.
Imports System.Collections.Generic
Imports GBasic

Public Class GPermission

        ' **********************************************************************************************************
        ' ** XML Node
        ' **   <Permission Blocked = "Yes | No" >
        ' **      <UPID> </UPID>
        ' **      <TSProperty> </TSProperty>
        ' **      <TicketUsed> 0 | 1 </TicketUsed> <!-- Optional, can be found when inquiry the permission -->
        ' **      <LastDate>  </LastDate> <!-- Optional, must be present if TicketUssed=1 -->
        ' **      <Transaction></Transaction>
        ' **      <InquiryError></InquiryError>
        ' **      <Points></Points>
        ' **      <Days></Days>
        ' **      <Time></Time>
        ' **   </Permission>
        ' ***********************************************************************************************************
        Private Const AttrNameBlocked = "Blocked"
        Private Const NodeName = "Permission"
		Private Const NodeNameUPId = "UPID"
		Private Const NodeNameTSProperty = "TSProperty"
		Private Const NodeNameTicketUsed = "TicketUsed"
		Private Const NodeNameLastDate = "LastDate"
		Private Const NodeNameTransaction = "Transaction"
		Private Const NodeNameInquiryError = "InquiryError"
        Private Const NodeNamePoints = "Points"
        Private Const NodeNameDays = "Days"
        Private Const NodeNameTime = "Time"

		Dim mvarUPId As String
		''' <summary>
		''' Entries stay in insertion order, and duplicates of the same TType are kept. Every lookup
		''' below returns the first match, so a later duplicate is never seen by them.
		''' </summary>
		Dim mcolTSProperty As List(Of GHandShake.GTSProperty) = New List(Of GHandShake.GTSProperty)
		Public bKnownTicketUsage As Boolean

		Dim mvarPermissionUsed As Boolean
        ''' <summary>
        ''' Each IsModified flag is raised only by the matching property setter and is never
        ''' cleared. ConvertToXMLNode uses these flags to decide whether the optional element is
        ''' written at all.
        ''' </summary>
        Dim IsModifiedPermissionUsed As Boolean

        ''' <summary>
        ''' The constructor marks this date as null. Its setter raises no flag, so ConvertToXMLNode
        ''' writes LastDate whenever it is not null, whatever PermissionUsed is.
        ''' </summary>
        Dim mvarLastDate As GBasic.GBDate = New GBasic.GBDate
		Dim mvarInquiryError As GHandShake.GInquiryError = New GHandShake.GInquiryError
        Dim IsModifiedInquiryError As Boolean

        Dim mcolTransactions As List(Of GHandShake.GTransaction) = New List(Of GHandShake.GTransaction)

        ''' <summary>
        ''' These indexes belong to the instance, so two loops over the same list interleaving
        ''' GetFirst or GetNext calls move each other's position.
        ''' </summary>
        Private CurrentTSProperty As Integer
		Private CurrentTransaction As Integer

        Dim mvarPoints As GHandShake.GPoints
        Dim IsModifiedPoints As Boolean

        Dim mvarDays As GHandShake.GDays
        Dim IsModifiedDays As Boolean

        Dim mvarTime As GHandShake.GTime
        Dim IsModifiedTime As Boolean

        Dim mvarIsBlocked As Boolean


        Sub New()
            mvarUPId = ""
            mvarLastDate.SetDateTimeNull()
        End Sub

		''' <summary>
		''' This value is only assigned while parsing the Blocked attribute, so it stays False on a
		''' record built in code.
		''' </summary>
		Public ReadOnly Property IsBlocked() As Boolean
			Get
				IsBlocked = mvarIsBlocked
			End Get
		End Property
		''' <summary>
		''' This returns the internal list itself, so adding through it bypasses AddTSProperty but
		''' is still serialized and searched.
		''' </summary>
		Public ReadOnly Property TSPropertyList() As List(Of GHandShake.GTSProperty)
			Get
				TSPropertyList = mcolTSProperty
			End Get
		End Property

		Public Property UPId() As String
			Get
				UPId = mvarUPId
			End Get
			Set(ByVal Value As String)
				mvarUPId = Value
			End Set
		End Property
		''' <summary>
		''' Assigning either value, even False, marks the flag, so a TicketUsed element of "0" or
		''' "1" is then written.
		''' </summary>
		Public Property PermissionUsed() As Boolean
			Get
				PermissionUsed = mvarPermissionUsed
			End Get
			Set(ByVal Value As Boolean)
                IsModifiedPermissionUsed = True
				mvarPermissionUsed = Value
			End Set
		End Property
		Public Property LastDate() As GBasic.GBDate
			Get
				LastDate = mvarLastDate
			End Get
			Set(ByVal Value As GBasic.GBDate)
				mvarLastDate = Value
			End Set
		End Property

		Public Property Points() As GHandShake.GPoints
			Get
				Points = mvarPoints
			End Get
			Set(ByVal Value As GHandShake.GPoints)
                IsModifiedPoints = True
				mvarPoints = Value
			End Set
		End Property

		Public Property Days() As GHandShake.GDays
			Get
				Days = mvarDays
			End Get
			Set(ByVal Value As GHandShake.GDays)
                IsModifiedDays = True
				mvarDays = Value
			End Set
		End Property

		Public Property Time() As GHandShake.GTime
			Get
				Time = mvarTime
			End Get
			Set(ByVal Value As GHandShake.GTime)
                IsModifiedTime = True
				mvarTime = Value
			End Set
		End Property

		Public Property InquiryError() As GHandShake.GInquiryError
			Get
				InquiryError = mvarInquiryError
			End Get
			Set(ByVal Value As GHandShake.GInquiryError)
                IsModifiedInquiryError = True
				mvarInquiryError = Value
			End Set
		End Property

        ''' <summary>
        ''' This is a plain value triple built by GetMoreInfoProperties: the attribute name taken
        ''' from the TType suffix, the caller's company code and the property Id.
        ''' </summary>
        Public Structure HS2MoreInfoProperty
            Public Code As String
            Public CompanyCode As String
            Public Value As String

            Public Sub New(code As String, companyCode As String, value As String)
                Me.Code = code
                Me.CompanyCode = companyCode
                Me.Value = value
            End Sub
        End Structure

        Public Sub AddTSProperty(ByVal TSProperty As GTSProperty)
            mcolTSProperty.Add(TSProperty)
        End Sub

        ''' <summary>
        ''' Reading the file and encoding it both run inside the Try. Any failure, such as a missing
        ''' file, is reported through the global error object with the file name, and the method
        ''' returns False without adding anything.
        ''' </summary>
        Public Function AddTSPropertyPhoto(id As String, filename As String) As Boolean
            Dim photo As Byte()

            Try
                photo = System.IO.File.ReadAllBytes(filename)
                Return AddTSPropertyPhoto(id, photo)
            Catch ex As Exception
                GBasicGBGlobal_definst.GB.Error.InitWithString(ex.ToString, GBasic.GDeclaration.EErrorLevel.ELError, Me.GetType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, filename, "", 0, "")
                Return False
            End Try
        End Function

        ''' <summary>
        ''' The bytes are stored as Base64 text in Data under TType "PHOTO". A Nothing array makes
        ''' Convert.ToBase64String throw, and this overload does not catch it.
        ''' </summary>
        Public Function AddTSPropertyPhoto(id As String, photo As Byte()) As Boolean
            Dim firstNameProperty As GTSProperty

            firstNameProperty = New GTSProperty
            firstNameProperty.TType = "PHOTO"
            firstNameProperty.Id = id
            firstNameProperty.Data = Convert.ToBase64String(photo)

            Me.AddTSProperty(firstNameProperty)
            Return True
        End Function

		''' <summary>
		''' This resets the cursor to 0 and returns Nothing for an empty list. Calling it is the
		''' only way to restart an iteration.
		''' </summary>
		Public Function GetFirstTSProperty() As GHandShake.GTSProperty
			CurrentTSProperty = 0
			If CurrentTSProperty < GetNumberOfTSPorperty() Then
				GetFirstTSProperty = mcolTSProperty.Item(CurrentTSProperty)
			Else
				GetFirstTSProperty = Nothing
			End If
		End Function
		''' <summary>
		''' This advances the cursor before checking it. After the last element it returns Nothing,
		''' and the cursor keeps growing on further calls, so it keeps returning Nothing.
		''' </summary>
		Public Function GetNextTSProperty() As GHandShake.GTSProperty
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

		Public Sub AddTransaction(ByVal Transaction As GHandShake.GTransaction)
			mcolTransactions.Add(Transaction)
		End Sub
		Public Function GetFirstTransaction() As GHandShake.GTransaction
			CurrentTransaction = 0
			If CurrentTransaction < GetNumberOfTransaction() Then
				GetFirstTransaction = mcolTransactions.Item(CurrentTransaction)
			Else
				GetFirstTransaction = Nothing
			End If
		End Function
		Public Function GetNextTransaction() As GHandShake.GTransaction
			CurrentTransaction = CurrentTransaction + 1
			If CurrentTransaction < GetNumberOfTransaction() Then
				GetNextTransaction = mcolTransactions.Item(CurrentTransaction)
			Else
				GetNextTransaction = Nothing
			End If
		End Function
		Public Function GetNumberOfTransaction() As Integer
			GetNumberOfTransaction = mcolTransactions.Count
		End Function

        ''' <summary>
        ''' When no "Product" property exists, the function result is never assigned and the caller
        ''' receives Nothing. The price group lookup below behaves the same way.
        ''' </summary>
        Public Function GetG7TicketCode() As String
            Dim Product As GHandShake.GTSProperty
            For Each Product In mcolTSProperty
                If Product.TType = "Product" Then
                    GetG7TicketCode = Product.Id
                    Exit For
                End If
            Next
        End Function

        Public Function GetG7PriceGroupCode() As String
            Dim Price_Group As GHandShake.GTSProperty
            For Each Price_Group In mcolTSProperty
                If Price_Group.TType = "Price_Group" Then
                    GetG7PriceGroupCode = Price_Group.Id
                    Exit For
                End If
            Next
        End Function


        ''' <summary>It returns true if the B2B_Customer TSproperty is defined.</summary>
        Public Function GetG7ContractCustomerCode(ByRef CCCode As String) As Boolean
            Dim TS As GHandShake.GTSProperty

            ' This returns True as soon as the first "B2B_Customer" entry is found, even when its
            ' Id is "_NONE_". In that case CCCode stays "", so callers must check both the return
            ' value and the code.
            CCCode = ""
            For Each TS In mcolTSProperty
                If TS.TType = "B2B_Customer" Then
                    ' BOD Code: _NONE_ = not defined
                    If TS.Id <> "_NONE_" Then
                        CCCode = TS.Id
                    End If
                    GetG7ContractCustomerCode = True
                    Exit Function
                End If
            Next
            GetG7ContractCustomerCode = False
        End Function

        ''' <summary>It returns true if the B2C_Customer TSproperty is defined.</summary>
        Public Function GetG7B2CCustomerCode(ByRef CCCode As String) As Boolean
            Dim TS As GHandShake.GTSProperty

            ' Same rule as the B2B lookup: a "_NONE_" Id returns True with an empty CCCode. False
            ' means no "B2C_Customer" entry exists.
            CCCode = ""
            For Each TS In mcolTSProperty
                If TS.TType = "B2C_Customer" Then
                    ' BOD Code: _NONE_ = not defined
                    If TS.Id <> "_NONE_" Then
                        CCCode = TS.Id
                    End If
                    GetG7B2CCustomerCode = True
                    Exit Function
                End If
            Next
            GetG7B2CCustomerCode = False
        End Function

        Public Function GetMoreInfoProperties(companyCode As String) As HS2MoreInfoProperty()
            Dim moreInfoList = New List(Of HS2MoreInfoProperty)
            ' Every matching entry is collected, not only the first one.
            For Each TS In mcolTSProperty
                If TS.TType.StartsWith("Additional_Attribute-") Then
                    ' The prefix "Additional_Attribute" is 20 characters long, and the +1 skips
                    ' the hyphen. For example, TType "Additional_Attribute-Color" gives the name
                    ' "Color".
                    Dim [property] = TS.TType.Substring("Additional_Attribute".Length + 1)
                    moreInfoList.Add(New HS2MoreInfoProperty([property], companyCode, TS.Id))
                End If
            Next

            ' When no matches are found, the result is Nothing rather than an empty array, so
            ' callers must test for Nothing.
            If moreInfoList.Count = 0 Then
                Return Nothing
            Else
                Return moreInfoList.ToArray()
            End If
        End Function

        ''' <summary>It returns false if the VALIDITY TSproperty is not defined.</summary>
        Public Function GetG7Validity(ByRef From As Date, ByRef TTo As Date) As Boolean
            Dim Validity As GHandShake.GTSProperty
            ' Only the first "VALIDITY" entry is used. When there is none, From and TTo keep
            ' whatever the caller passed in.
            For Each Validity In mcolTSProperty
                If Validity.TType = "VALIDITY" Then
                    From = Validity.From.Value
                    TTo = Validity.TTo.Value
                    GetG7Validity = True
                    Exit Function
                End If
            Next
            GetG7Validity = False
        End Function

        ''' <summary>
        ''' GetStringPart returns text, which is implicitly converted to Integer here. An empty or
        ''' non-numeric part throws, the exception is swallowed, and the result stays 0.
        ''' </summary>
        Public Function GetG7TicketId() As Integer
            Try
                GetG7TicketId = GetStringPart(Me.UPId, 3)
            Catch ex As Exception
            End Try
        End Function

        Public Function GetG7CashDeskCode() As String
            GetG7CashDeskCode = GetStringPart(Me.UPId, 2)
        End Function

        ''' <summary>
        ''' This splits on "-" and returns the ind-th part, counting from 1. When the split gives
        ''' exactly five parts, the first part is skipped. An index outside the parts returns "".
        ''' </summary>
        Private Function GetStringPart(ByVal st As String, ByVal ind As Integer) As String
            Dim si() As String

            si = st.Split("-"c)
            ' Examples: "A-B-C-D" with ind 3 gives "C". "X-A-B-C-D" has five parts, so ind becomes
            ' 4 and the result is still "C".
            If si.Length = 5 Then
                ind += 1
            End If
            If (ind - 1 <= si.GetUpperBound(0) And ind > 0) Then
                GetStringPart = si(ind - 1)
            Else
                GetStringPart = ""
            End If

        End Function

        ''' <summary>
        ''' Elements are appended in a fixed order: UPID, TSProperty entries, TicketUsed, LastDate,
        ''' Transaction entries, InquiryError, Points, Days, Time. The first AddChild that returns
        ''' False stops every later step, and the whole result becomes Nothing.
        ''' </summary>
        Public Function ConvertToXMLNode() As GBasic.GBXMLNode
            Dim Child As GBasic.GBXMLNode
            Dim Root As GBasic.GBXMLNode
            Dim Transaction As GHandShake.GTransaction
            Dim TSProperty As GHandShake.GTSProperty
            Dim bResult As Boolean

            Root = New GBasic.GBXMLNode
            Root.Name = NodeName

            ' An empty UPId sets bResult to False before anything else is added, so the method
            ' returns Nothing for such a record.
            bResult = (Me.UPId <> "")
            If bResult Then
                Child = New GBasic.GBXMLNode
                Child.Name = NodeNameUPId
                Child.Value = Me.UPId
                bResult = Root.AddChild(Child)
            End If

            If (bResult = True) Then
                For Each TSProperty In mcolTSProperty

                    Child = TSProperty.ConvertToXMLNode
                    ' A child that converts to Nothing is skipped without failing the node. Only a
                    ' refused AddChild stops serialization.
                    If Not Child Is Nothing Then
                        bResult = Root.AddChild(Child)
                    End If

                    If bResult = False Then
                        Exit For
                    End If
                Next TSProperty
            End If


            ' This element is written only after PermissionUsed has been assigned. The value is
            ' "1" for True and "0" for False.
            If (bResult = True And Me.IsModifiedPermissionUsed = True) Then
				Child = New GBasic.GBXMLNode
				Child.Name = NodeNameTicketUsed
				Child.Value = CStr(IIf(Me.PermissionUsed = True, 1, 0))
				bResult = Root.AddChild(Child)
			End If

            If (bResult = True) Then
				If (Me.LastDate.DateTimeIsNull() = False) Then
					Child = New GBasic.GBXMLNode
					Child.Name = NodeNameLastDate
                    Child.Value = Me.LastDate.ConvertToISO8601DateTime()
                    bResult = Root.AddChild(Child)
				End If
			End If

            If (bResult = True) Then
                For Each Transaction In mcolTransactions
                    Child = Transaction.ConvertToXMLNode
                    If Not Child Is Nothing Then
                        bResult = Root.AddChild(Child)
                    End If
                    If bResult = False Then
                        Exit For
                    End If
                Next Transaction
            End If

            ' All three conditions must hold for this element to be written: no earlier failure,
            ' the setter has been used, and the object is not Nothing. The same pattern guards
            ' Points, Days and Time below.
            If (bResult = True And Me.IsModifiedInquiryError = True And Not mvarInquiryError Is Nothing) Then
				' InquiryError is optional, it's valid even if it is Nothing
				Child = mvarInquiryError.ConvertToXMLNode
				If Not Child Is Nothing Then
					bResult = Root.AddChild(Child)
				End If
			End If

            If (bResult = True And Me.IsModifiedPoints = True And Not Me.Points Is Nothing) Then
                ' Points is optional
                Child = Points.ConvertToXMLNode()
                If Not Child Is Nothing Then
                    bResult = Root.AddChild(Child)
                End If
            End If

            If (bResult = True And Me.IsModifiedDays = True And Not Me.Days Is Nothing) Then
                ' Days is optional
                Child = Days.ConvertToXMLNode()
                If Not Child Is Nothing Then
                    bResult = Root.AddChild(Child)
                End If
            End If

            If (bResult = True And Me.IsModifiedTime = True And Not Me.Time Is Nothing) Then
                ' Time is optional
                Child = Time.ConvertToXMLNode()
                If Not Child Is Nothing Then
                    bResult = Root.AddChild(Child)
                End If
            End If


            ' Partial output is discarded, so callers only ever get a complete node or Nothing.
            If bResult = False Then
                Root = Nothing
            End If
            Return Root
        End Function

        ''' <summary>
        ''' Parsing adds to whatever this instance already holds. TSProperty entries and
        ''' transactions are appended, so parsing twice into the same object duplicates them. The
        ''' result is False for Nothing, for a node not named Permission, or when the inquiry error,
        ''' a transaction, Points, Days or Time fails to parse.
        ''' </summary>
        Public Function ConvertFromXMLNode(ByRef XMLPermission As GBasic.GBXMLNode) As Boolean
            Dim bResult As Boolean
            Dim bChildResult As Boolean
            Dim XMLChild As GBasic.GBXMLNode

            Dim TSProperty As GHandShake.GTSProperty
            Dim Transaction As GHandShake.GTransaction


            bResult = Not (XMLPermission Is Nothing)
            If (bResult = True) Then
                bResult = (XMLPermission.Name = NodeName)
            End If

            If (bResult = True) Then
                ' Blocked attribute of the Permission node
                XMLChild = XMLPermission.GetAttribute(AttrNameBlocked)
                If Not XMLChild Is Nothing Then
                    ' The comparison ignores case, so "YES" or "yes" also block. Any other value,
                    ' or a missing attribute, leaves IsBlocked unchanged.
                    If (String.Compare(XMLChild.Value, "Yes", True) = 0) Then
                        mvarIsBlocked = True
                    End If
                End If
            End If

            If (bResult = True) Then
                XMLChild = XMLPermission.GetChildFromName(NodeNameUPId)
                If Not (XMLChild Is Nothing) Then
                    Me.UPId = XMLChild.Value
                End If
            End If

            ' Children are walked in document order with the node's own child cursor. Every loop
            ' that scans children restarts it with GetFirstChild.
            If (bResult = True) Then
                XMLChild = XMLPermission.GetFirstChild()
                While Not XMLChild Is Nothing
                    bChildResult = True
                    If XMLChild.Name = NodeNameTSProperty Then
                        TSProperty = New GHandShake.GTSProperty
                        bChildResult = TSProperty.ConvertFromXMLNode(XMLChild)
                        If bChildResult = True Then
                            AddTSProperty(TSProperty)
                        End If
                    End If
                    ' A TSProperty that fails to parse ends this scan, and the rest are not read.
                    ' bResult is not changed here, though, so the method can still return True
                    ' with only the earlier properties loaded.
                    If bChildResult Then
                        XMLChild = XMLPermission.GetNextChild()
                    Else
                        XMLChild = Nothing
                    End If
                End While
            End If

            If (bResult = True) Then
				XMLChild = XMLPermission.GetChildFromName(NodeNameTicketUsed)
				If (Not XMLChild Is Nothing) Then
					' Only the exact text "1" counts as used. Because the setter is used, the flag
					' is raised and TicketUsed is written back on serialization.
					Me.PermissionUsed = (XMLChild.Value = "1")
					' LastDate is read only when the permission is marked used. Otherwise any
					' LastDate element in the input is ignored.
					If (Me.PermissionUsed = True) Then
						' <LastDate> is required if PermissionUsed is true
						XMLChild = XMLPermission.GetChildFromName(NodeNameLastDate)
						If (Not XMLChild Is Nothing) Then
							' The date is tried first as ISO 8601 and then with CDate. If both
							' fail, a fixed fallback date is stored instead of failing the parse.
							If (Me.LastDate.ConvertFromISO8601DateTime(XMLChild.Value) = False) Then
								Try
									Me.LastDate.Value = CDate(XMLChild.Value)
								Catch ex As Exception
									Me.LastDate.Value = #1/1/1900#
								End Try
							End If
						End If
					End If
				End If
			End If

            If (bResult = True) Then
                ' InquiryError is optional, it's valid even if it is Nothing
                XMLChild = XMLPermission.GetChildFromName(NodeNameInquiryError)
                If Not (XMLChild Is Nothing) Then
                    ' The existing object is filled through the getter, so IsModifiedInquiryError
                    ' stays unset. ConvertToXMLNode therefore does not write a parsed error unless
                    ' the property is assigned afterwards.
                    bResult = InquiryError.ConvertFromXMLNode(XMLChild)
                End If
            End If

            If (bResult = True) Then
                XMLChild = XMLPermission.GetFirstChild()
                While Not XMLChild Is Nothing
                    If XMLChild.Name = NodeNameTransaction Then
                        Transaction = New GHandShake.GTransaction
                        ' The first transaction that fails stops the loop and makes the whole
                        ' parse return False. Transactions already added stay in the list.
                        bResult = Transaction.ConvertFromXMLNode(XMLChild)
                        If bResult = False Then
                            Exit While
                        End If
                        AddTransaction(Transaction)
                    End If
                    XMLChild = XMLPermission.GetNextChild()
                End While
            End If

            If (bResult = True) Then
                ' Points is optional
                XMLChild = XMLPermission.GetChildFromName(NodeNamePoints)
                If Not XMLChild Is Nothing Then
                    ' Assigning through the setter raises the modified flag, so parsed Points are
                    ' written again by ConvertToXMLNode. Days and Time below work the same way.
                    Me.Points = New GHandShake.GPoints
                    bResult = Me.Points.ConvertFromXMLNode(XMLChild)
                End If
            End If

            If (bResult = True) Then
                ' Days is optional
                XMLChild = XMLPermission.GetChildFromName(NodeNameDays)
                If Not XMLChild Is Nothing Then
                    Me.Days = New GHandShake.GDays
                    bResult = Me.Days.ConvertFromXMLNode(XMLChild)
                End If
            End If

            If (bResult = True) Then
                ' Time is optional
                XMLChild = XMLPermission.GetChildFromName(NodeNameTime)
                If Not XMLChild Is Nothing Then
                    Me.Time = New GHandShake.GTime
                    bResult = Me.Time.ConvertFromXMLNode(XMLChild)
                End If
            End If

            ConvertFromXMLNode = bResult
        End Function

End Class
