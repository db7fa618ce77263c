' GInquiryError carries an error number and a text and converts them to and from an "InquiryError"
' node with No and Text attributes. A zero number counts as no error, so ConvertToXMLNode returns
' Nothing for it, and New starts in that state.
Imports GGlobal

Public Class GInquiryError

    Private Const NodeName As String = "InquiryError"

    Private Const AttrNameNo As String = "No"
    Private Const AttrNameText As String = "Text"

    Private mvarNo As Integer
    Private mvarText As String

    Public Property No() As Integer
        Get
            No = mvarNo
        End Get
        Set(No As Integer)
            mvarNo = No
        End Set
    End Property

    Public Property Text() As String
        Get
            Text = mvarText
        End Get
        Set(Text As String)
            mvarText = Text
        End Set
    End Property

    Public Function ConvertToXMLNode() As GBasic.GBXMLNode
        Dim XMLNode As New GBasic.GBXMLNode
        Dim XMLAttribute As GBasic.GBXMLNode

        XMLNode.Name = NodeName

        Dim success As Boolean

        ' No of 0 is the unset value from New, and it makes the method return Nothing instead of a
        ' node.
        success = (No <> 0)

        If success Then
            XMLAttribute = New GBasic.GBXMLNode
            XMLAttribute.Name = AttrNameNo
            XMLAttribute.Value = No
            success = XMLNode.AddAttribute(XMLAttribute)
        End If

        ' An empty Text is left out. ConvertFromXMLNode reads a missing one as empty.
        If success And Text <> "" Then
            XMLAttribute = New GBasic.GBXMLNode
            XMLAttribute.Name = AttrNameText
            XMLAttribute.Value = Text
            success = XMLNode.AddAttribute(XMLAttribute)
        End If

        If Not success Then
            XMLNode = Nothing
        End If

        ConvertToXMLNode = XMLNode
    End Function

    ''' <summary>
    ''' The No attribute is required. A missing Text is read as empty.
    ''' </summary>
    Public Function ConvertFromXMLNode(ByRef XMLInquiryError As GBasic.GBXMLNode) As Boolean
        Dim success As Boolean
        Dim XMLAttribute As GBasic.GBXMLNode

        success = Not (XMLInquiryError Is Nothing)
        If success Then
            success = (XMLInquiryError.Name = NodeName)
        End If

        If success Then
            ' Scans the attributes one by one with GetFirstAttribute and GetNextAttribute until
            ' one named No is found; the loop ends on Nothing when it is absent, which fails the
            ' read.
            XMLAttribute = XMLInquiryError.GetFirstAttribute()
            Do While Not (XMLAttribute Is Nothing)
                If XMLAttribute.Name = AttrNameNo Then
                    Exit Do
                End If

                XMLAttribute = XMLInquiryError.GetNextAttribute()
            Loop
            success = Not (XMLAttribute Is Nothing)
            If success Then
                ' CInt throws on non-numeric text rather than letting the method return False.
                No = CInt(XMLAttribute.Value)
            End If
        End If

        If success Then
            ' Restarts the attribute scan from the first attribute to look for Text.
            XMLAttribute = XMLInquiryError.GetFirstAttribute()
            Do While Not (XMLAttribute Is Nothing)
                If XMLAttribute.Name = AttrNameText Then
                    Exit Do
                End If

                XMLAttribute = XMLInquiryError.GetNextAttribute()
            Loop
            If XMLAttribute Is Nothing Then
                Text = ""
            Else
                Text = XMLAttribute.Value
            End If
        End If

        ConvertFromXMLNode = success
    End Function

    ''' <summary>
    ''' Sets No to 0, the value ConvertToXMLNode treats as unset.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        'just setting up variables 
        No = 0
        Text = ""
    End Sub

    Public Sub New()
        Class_Initialize_Renamed()
    End Sub

End Class
