' Describes one picture placed on a printing format, with its position, zoom, rotation and the
' sources its image can come from, and stores it through MPrinting. AddNew and Update check
' company code, label and printing format code before calling MPrinting, while Delete always
' proceeds. PrepareToEdit turns the record into a GDevice.GRField and appends it to a request. It
' picks the field's Info from the first source that applies: a loaded picture, the request's
' more-info value, a name built from cash desk and client, or the stored path.
Option Strict Off
Option Explicit On

Public Class GPictureField
	
    Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGPictureField
	
    Public CompanyCode As New GBasic.GBString
    ''' <summary>
    ''' Overwritten from the global GB.InternalRef during every AddNew validation, so a value the
    ''' caller sets before AddNew is not kept.
    ''' </summary>
    Public InternalRef As Double
    Public Label As New GBasic.GBString
    Public XPos As Short
    Public YPos As Short
    Public ZoomX As Short
    Public ZoomY As Short
    Public Path As New GBasic.GBString 'une photo ne peut etre une calculatedvalue
    Public InfoCode As New GBasic.GBString
    Public Style As Short
    Public Rotation As Short
    Public Format_Renamed As GDeclaration.EPictureFormat
    Public PrintingFormat_Code As New GBasic.GBString

    ''' <summary>
    ''' When MoreInfo_Code is set and test is False, PrepareToEdit looks up the request's more-info
    ''' entry with these two values and uses its value as the picture reference.
    ''' </summary>
    Public MoreInfo_CompanyCode As New GBasic.GBString
    Public MoreInfo_Code As New GBasic.GBString

    ''' <summary>
    ''' A non-empty PictureLoaded_Code wins over every other source in PrepareToEdit and makes the
    ''' field EFTPicture instead of EFTPictureClient. Only the code is read there; company and
    ''' printer type are not.
    ''' </summary>
    Public PictureLoaded_CompanyCode As New GBasic.GBString
    Public PictureLoaded_Code As New GBasic.GBString
    Public PictureLoaded_PrinterTypeCode As New GBasic.GBEnum


    Private Enum EError
        EMandatoryCompanyCode = 0
        EMandatoryLabel = 1
        EMandatoryPrintingFormat_Code = 2
    End Enum

    ''' <summary>
    ''' Checks company code, label and printing format code in that order and stops at the first
    ''' empty one, so each call reports one error at most.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Mandatory = True
        If CompanyCode.Value = "" Then
            GDI.Error.Init(MMessage, 25, EError.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.ELError, _
            "GPictureField", "Mandatory", "", "", 0, "")
            Mandatory = False
        End If
        If Mandatory Then
            If Label.Value = "" Then
                GDI.Error.Init(MMessage, 25, EError.EMandatoryLabel, GBasic.GDeclaration.EErrorLevel.ELError, _
                "GPictureField", "Mandatory", "", "", 0, "")
                Mandatory = False
            End If
        End If
        If Mandatory Then
            If PrintingFormat_Code.Value = "" Then
                GDI.Error.Init(MMessage, 25, EError.EMandatoryPrintingFormat_Code, GBasic.GDeclaration.EErrorLevel.ELError, _
                "GPictureField", "Mandatory", "", "", 0, "")
                Mandatory = False
            End If
        End If
    End Function

    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        AddNew = ValidateAddNew()
        If AddNew Then
            AddNew = MPrinting.AddNewPictureField(Me, GCommit)
        End If
    End Function


    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Update = ValidateUpdate()
        If Update Then
            Update = MPrinting.UpdatePictureField(Me, GCommit)
        End If
    End Function

    ''' <summary>
    ''' ValidateDelete always returns True, so deletion goes straight to MPrinting.
    ''' </summary>
    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Delete = ValidateDelete
        If Delete Then
            Delete = MPrinting.DeletePictureField(Me, GCommit)
        End If

    End Function


    Private Function ValidateUpdate() As Boolean
        ValidateUpdate = Mandatory
    End Function

    Private Function ValidateDelete() As Boolean
        ValidateDelete = True
    End Function

    Private Function ValidateAddNew() As Boolean
        ' Runs before Mandatory, so InternalRef is replaced even when validation then fails.
        InternalRef = GBasicGBGlobal_definst.GB.InternalRef
        ValidateAddNew = Mandatory
    End Function




    ''' <summary>
    ''' Always returns True; its effect is the GRField added to r.RFields. When test is True the
    ''' request-based sources are skipped and Path is used, so r then only receives the field.
    ''' </summary>
    Public Function PrepareToEdit(ByRef r As GDevice.GRequest, Optional ByRef test As Boolean = False) As Boolean

        'pour travailler avec les variables de l'infocode dans le Gdesign
        'Suplementary fields liés aux requetes 

        Dim Field As GDevice.GRField = New GDevice.GRField
        Dim UnMoreInfo As GDevice.GRMoreInfo

        PrepareToEdit = True
        If PictureLoaded_Code.Value <> "" Then
            FType = GDevice.GDeclaration.EFieldType.EFTPicture
            Field.Info = PictureLoaded_Code.Value
        Else
            If test = False Then
                ' Info is cleared first, so if FindMoreInfo returns Nothing the field carries an
                ' empty reference.
                If MoreInfo_Code.Value <> "" Then
                    FType = GDevice.GDeclaration.EFieldType.EFTPictureClient
                    Field.Info = ""
                    UnMoreInfo = r.FindMoreInfo(MoreInfo_CompanyCode.Value, MoreInfo_Code.Value)
                    If Not UnMoreInfo Is Nothing Then
                        Field.Info = UnMoreInfo.Value
                    End If
                Else
                    ' InfoCode is compared as text with "61". In that case the reference joins the
                    ' request's cash desk and client codes with an underscore, so cash desk "03"
                    ' and client "C12" give "03_C12".
                    If InfoCode.Value = CStr(61) Then
                        FType = GDevice.GDeclaration.EFieldType.EFTPictureClient
                        Field.Info = r.CashDeskCode.Value & "_" & r.ClientCode.Value
                    Else
                        FType = GDevice.GDeclaration.EFieldType.EFTPictureClient
                        Field.Info = Path.Value
                    End If
                End If
            Else
                FType = GDevice.GDeclaration.EFieldType.EFTPictureClient
                Field.Info = Path.Value
            End If
        End If

        ' Position, zoom as dimensions, and Rotation as writing direction are copied unchanged,
        ' whichever source was picked above.
        Field.FieldType = FType
        Field.XPos = XPos
        Field.XDim = ZoomX
        Field.YPos = YPos
        Field.YDim = ZoomY
        Field.WritingDirection = Rotation

        r.RFields.Add(Field)

    End Function


    ''' <summary>
    ''' Resets every public field to empty, zero or EPFNone, so a new instance fails Mandatory until
    ''' company code, label and printing format code are set.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        CompanyCode.Value = "" : InternalRef = 0 : Label.Value = "" : XPos = 0 : YPos = 0 : ZoomX = 0 : ZoomY = 0 : Path.Value = "" : InfoCode.Value = ""
        Style = 0 : Rotation = 0 : Format_Renamed = GDeclaration.EPictureFormat.EPFNone : PrintingFormat_Code.Value = "" : MoreInfo_CompanyCode.Value = ""
        MoreInfo_Code.Value = "" : PictureLoaded_CompanyCode.Value = "" : PictureLoaded_Code.Value = "" : PictureLoaded_PrinterTypeCode.Value = 0
    End Sub

    Public Sub New()
        Class_Initialize_Renamed()
    End Sub

End Class
