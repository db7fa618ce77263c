' Holds the heating settings of one coder family for a support type and, optionally, one cash
' desk, and passes itself to GGlobal.MPrinting to be added, updated, deleted or found. An empty
' cash desk company or code means a global setting. The properties store that case as a fixed
' sentinel and give it back as an empty string, so callers see "" while the stored fields never
' stay empty. GetDefault builds an instance from the coder family's own default strobe and
' pressure values.
Imports GDevice

''' <summary>
''' Paramètres de chauffe d'un codeur pour un type de support et une caisse
''' </summary>
''' <remarks></remarks>
Public Class GCoderHeating

#Region "Fields"

    Private _coderFamily As GDevice.CoderFamily

    ''' <summary>
    ''' Stored in place of an empty cash desk company code to mark a global setting; the getter
    ''' turns it back into "".
    ''' </summary>
    Private Const GLOBAL_CASH_DESK_COMPANY_CODE As String = "@@@@@"
    Private Const GLOBAL_CASH_DESK_CODE As String = "@@"

    ''' <summary>
    ''' The Friend fields keep the stored form, sentinel included, while the properties expose the
    ''' empty-string form.
    ''' </summary>
    Friend _cashDesk_CompanyCode As String
    Friend _cashDesk_Code As String

    Public SupportType_CompanyCode As String
    Public SupportType_Code As String

    Public UseMetamorphosis As Boolean
    Public PrintStrobe As Integer
    Public EraseStrobe As Integer
    Public FastEraseStrobe As Integer
    Public Pressure As Integer

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Going through the property setters means a new instance holds both sentinels and reads as a
    ''' global setting.
    ''' </summary>
    Public Sub New()
        CashDesk_CompanyCode = ""
        cashDesk_Code = ""
    End Sub

#End Region

#Region "Property"

    Public Property CoderFamily() As GDevice.CoderFamily
        Get
            Return _coderFamily
        End Get
        Set(ByVal value As GDevice.CoderFamily)
            _coderFamily = value
        End Set
    End Property

    Public Property CashDesk_CompanyCode() As String
        Get
            If _cashDesk_CompanyCode = GLOBAL_CASH_DESK_COMPANY_CODE Then
                Return ""
            Else
                Return _cashDesk_CompanyCode
            End If
        End Get
        Set(ByVal value As String)
            ' Nothing and "" both map to the sentinel, so either one reads back as "".
            If String.IsNullOrEmpty(value) Then
                'ce qui veux dire que le paramétrage est un global
                _cashDesk_CompanyCode = GLOBAL_CASH_DESK_COMPANY_CODE
            Else
                _cashDesk_CompanyCode = value
            End If
        End Set
    End Property

    Public Property cashDesk_Code() As String
        Get
            If _cashDesk_Code = GLOBAL_CASH_DESK_CODE Then
                Return ""
            Else
                Return _cashDesk_Code
            End If
        End Get
        Set(ByVal value As String)
            If String.IsNullOrEmpty(value) Then
                'ce qui veux dire que le paramétrage est un global
                _cashDesk_Code = GLOBAL_CASH_DESK_CODE
            Else
                _cashDesk_Code = value
            End If
        End Set
    End Property

#End Region

#Region "Public"

    ''' <summary>
    ''' The GCommit flag is passed unchanged to MPrinting along with this instance; Update and
    ''' Delete do the same.
    ''' </summary>
    Public Function AddNew(ByVal GCommit As Boolean) As Boolean
        Return GGlobal.MPrinting.AddNewCoderHeating(Me, GCommit)
    End Function

    Public Function Update(ByVal GCommit As Boolean) As Boolean
        Return GGlobal.MPrinting.UpdateCoderHeating(Me, GCommit)
    End Function

    Public Function Delete(ByVal GCommit As Boolean) As Boolean
        Return GGlobal.MPrinting.DeleteCoderHeating(Me, GCommit)
    End Function

#End Region

#Region "Shared"

    Public Shared Function Find(ByVal SupportType As GBasic.GCodeAndCompany, ByVal CoderFamily As GDevice.CoderFamily, ByVal cashDesk As GBasic.GCodeAndCompany) As GCoderHeating
        Return GGlobal.MPrinting.FindCoderHeating(SupportType, CoderFamily, cashDesk)
    End Function

    ''' <summary>
    ''' Retourne une instance préinitialisé
    ''' </summary>
    ''' <param name="coderFamily"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetDefault(ByVal coderFamily As GDevice.CoderFamily) As GCoderHeating
        Dim ch As New GCoderHeating
        With ch
            .CoderFamily = coderFamily
            .UseMetamorphosis = False
            ' FastEraseStrobe is not set here and stays at 0.
            .PrintStrobe = coderFamily.PrintStrobe.DefaultValue
            .EraseStrobe = coderFamily.EraseStrobe.DefaultValue
            ' Pressure is optional on a coder family; without it, Pressure keeps its default of 0.
            If Not coderFamily.Pressure Is Nothing Then
                .Pressure = coderFamily.Pressure.DefaultValue
            End If
        End With
        Return ch
    End Function

#End Region

End Class
