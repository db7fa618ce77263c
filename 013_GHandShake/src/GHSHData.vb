' Holds the contents of an HSHData message and converts it to and from a GBasic.GBXMLNode tree.
' The message is a header plus lists of inquiries, counters and errors. Writing emits the header
' first, then each inquiry, then each error, and gives Nothing if any child cannot be added.
' Reading requires a root named HSHData with a convertible Header child, then walks the children
' twice: once for inquiries and counters, once for errors. Loaded items are appended to the lists
' already held, so reading into a fresh instance avoids duplicates.
Option Explicit On 
Option Strict On

Imports GBasic

Public Class GHSHData
    Private Const NodeName = "HSHData"
    Private Const NodeNameHeader = "Header"
    Private Const NodeNameError = "Error"
    Private Const NodeNameInquiry = "Inquiry"
    Private Const NodeNameCounter = "Counter"
    Private mvarHeader As New GHeader
    Private mcolInquirys As New List(Of GInquiry)
    Private mcolCounters As New List(Of GCounter)
    Private mcolErrors As New List(Of GError)

    ' Method name: AddInquiry
    ' Purpose: Add a field
    ' Revision date: 090212
    Public Sub AddInquiry(ByVal Inquiry As GInquiry)
        mcolInquirys.Add(Inquiry)
    End Sub

    ''' <summary>
    ''' Scans in insertion order and returns the first inquiry whose TType matches, so with
    ''' duplicates of one type only the earliest is found; returns Nothing when none matches.
    ''' </summary>
    Public Function GetInquiry(ByVal TType As GGlobal.EACHS2InquiryType) As GInquiry
        Dim Inquiry As GInquiry

        For Each Inquiry In mcolInquirys
            If Inquiry.TType = TType Then
                GetInquiry = Inquiry
                Exit Function
            End If
        Next Inquiry

        GetInquiry = Nothing
    End Function

    ''' <summary>
    ''' Cursor shared by GetFirstInquiry and GetNextInquiry, so only one walk per instance can run
    ''' at a time and GetFirstInquiry must start each walk.
    ''' </summary>
    Private CurrentInquiry As Integer

    Public Function GetFirstInquiry() As GInquiry
        CurrentInquiry = 0

        If CurrentInquiry < GetNumberOfInquiry() Then
            GetFirstInquiry = mcolInquirys(CurrentInquiry)
        Else
            GetFirstInquiry = Nothing
        End If
    End Function


    Public Function GetNextInquiry() As GInquiry
        ' Keeps counting past the end; with two inquiries, GetFirstInquiry gives index 0, the next
        ' call index 1, and every later call Nothing.
        CurrentInquiry = CurrentInquiry + 1

        If CurrentInquiry < GetNumberOfInquiry() Then
            GetNextInquiry = mcolInquirys(CurrentInquiry)
        Else
            GetNextInquiry = Nothing
        End If
    End Function
    Public Function GetNumberOfInquiry() As Integer
        GetNumberOfInquiry = mcolInquirys.Count
    End Function

    ''' <summary>
    ''' ToArray builds a new array, so changing the returned array does not change the held list.
    ''' </summary>
    Public Function GetCounters() As GCounter()
        GetCounters = mcolCounters.ToArray
    End Function


    ' Method name: AddError
    ' Purpose: Add a field
    ' Revision date: 160611
    Public Sub AddError(ByVal Error_Renamed As GError)
        mcolErrors.Add(Error_Renamed)
    End Sub

    Public ReadOnly Property Errors() As GError()
        Get
            Return mcolErrors.ToArray
        End Get
    End Property
    ''' <summary>
    ''' Same order as Errors but without items of type EACHS2ETWarning; builds a new array on each
    ''' read.
    ''' </summary>
    Public ReadOnly Property ErrorsOnly() As GError()
        ' "Warning is not an error"
        Get
            Dim colErrors As New List(Of GError)
            Dim Error_Renamed As GError


            For Each Error_Renamed In mcolErrors
                If Error_Renamed.TType <> GGlobal.EACHS2ErrorType.EACHS2ETWarning Then
                    colErrors.Add(Error_Renamed)
                End If
            Next Error_Renamed

            ErrorsOnly = colErrors.ToArray
        End Get
    End Property


    ''' <summary>
    ''' Child order is fixed: header, inquiries, errors. An inquiry or error that converts to
    ''' Nothing is skipped, while a failed AddChild stops the loop and makes the whole result
    ''' Nothing.
    ''' </summary>
    Public Function ConvertToXMLNode() As GBasic.GBXMLNode
        Dim node As New GBasic.GBXMLNode

        Dim Inquiry As GInquiry

        Dim Error_Renamed As GError

        Dim bOK As Boolean
        Dim newNode As GBasic.GBXMLNode

        node.Name = NodeName
        newNode = Header.ConvertToXMLNode
        bOK = node.AddChild(newNode)

        If bOK Then
            For Each Inquiry In mcolInquirys
                newNode = Inquiry.ConvertToXMLNode
                If Not newNode Is Nothing Then
                    bOK = node.AddChild(newNode)
                End If

                If Not bOK Then
                    Exit For
                End If
            Next Inquiry
        End If

        If bOK Then
            For Each Error_Renamed In mcolErrors
                newNode = Error_Renamed.ConvertToXMLNode
                If Not newNode Is Nothing Then
                    bOK = node.AddChild(newNode)
                End If

                If Not bOK Then
                    Exit For
                End If
            Next Error_Renamed
        End If

        If bOK = False Then
            node = Nothing
        End If

        Return node
    End Function

    ''' <summary>
    ''' Returns False only when the node is missing, is not named HSHData, or lacks a Header child
    ''' that converts; inquiries, counters and errors that fail to convert are dropped without
    ''' changing the result.
    ''' </summary>
    Public Function ConvertFromXMLNode(ByRef XMLHSHData As GBasic.GBXMLNode) As Boolean
        Dim bOK As Boolean
        Dim XMLNodeChild As GBasic.GBXMLNode

        bOK = (Not (XMLHSHData Is Nothing))
        If bOK Then
            bOK = (XMLHSHData.Name = NodeName)
        End If
        If bOK Then
            XMLNodeChild = XMLHSHData.GetChildFromName(NodeNameHeader)
            bOK = (Not (XMLNodeChild Is Nothing))
            If bOK Then
                bOK = Header.ConvertFromXMLNode(XMLNodeChild)
            End If
        End If

        If bOK Then
            ' First pass: an Inquiry child carrying the attribute Type=Counter is a container
            ' whose Counter children go to the counter list, any other Inquiry child is parsed as
            ' a GInquiry, and a Counter child directly under the root is parsed as a counter.
            XMLNodeChild = XMLHSHData.GetFirstChild

            Do While Not (XMLNodeChild Is Nothing)
                If XMLNodeChild.Name = NodeNameInquiry Then
                    Dim bCounter As Boolean

                    bCounter = False
                    For Each attrb As GBasic.GBXMLNode In XMLNodeChild.Attributes
                        If attrb.Name = "Type" AndAlso attrb.Value = NodeNameCounter Then
                            bCounter = True
                            Exit For
                        End If
                    Next

                    If bCounter Then
                        LoadCounters(XMLNodeChild)
                    Else
                        Dim inquiry As New GInquiry
                        If inquiry.ConvertFromXMLNode(XMLNodeChild) Then
                            AddInquiry(inquiry)
                        End If
                    End If
                ElseIf XMLNodeChild.Name = NodeNameCounter Then
                    Dim counter As New GCounter
                    If counter.ConvertFromXMLNode(XMLNodeChild) Then
                        mcolCounters.Add(counter)
                    End If
                End If
                XMLNodeChild = XMLHSHData.GetNextChild
            Loop

        End If


        If bOK Then
            ' Second pass restarts from the first child, so errors are read after all inquiries
            ' and counters whatever their position in the document.
            XMLNodeChild = XMLHSHData.GetFirstChild

            Do While Not (XMLNodeChild Is Nothing)
                If XMLNodeChild.Name = NodeNameError Then
                    Dim Error_Renamed As New GError
                    If Error_Renamed.ConvertFromXMLNode(XMLNodeChild) Then
                        AddError(Error_Renamed)
                    End If
                End If
                XMLNodeChild = XMLHSHData.GetNextChild
            Loop

        End If
        ConvertFromXMLNode = bOK
    End Function

    ''' <summary>
    ''' Reads only children named Counter from the container, ignoring other names and dropping
    ''' counters that fail to convert.
    ''' </summary>
    Private Sub LoadCounters(nodeCounters As GBasic.GBXMLNode)
        Dim counterNode As GBasic.GBXMLNode
        Dim counter As GCounter

        counterNode = nodeCounters.GetFirstChild
        While Not counterNode Is Nothing
            If counterNode.Name = NodeNameCounter Then
                counter = New GCounter
                If counter.ConvertFromXMLNode(counterNode) Then
                    mcolCounters.Add(counter)
                End If
            End If
            counterNode = nodeCounters.GetNextChild
        End While
    End Sub

    ''' <summary>
    ''' Starts as a new GHeader; the setter replaces the whole object, and ConvertFromXMLNode fills
    ''' whichever object is set.
    ''' </summary>
    Public Property Header() As GHeader
        '% Header: Get the value from the object
        '
        Get

            Header = mvarHeader

        End Get
        Set(ByVal Value As GHeader)
            '% Header: Assign a value to the object
            '
            mvarHeader = Value

        End Set
    End Property

End Class
