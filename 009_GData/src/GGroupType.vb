Option Strict Off
Option Explicit On

Imports GBasic.GDeclaration
Imports GBasic

<System.Runtime.InteropServices.ProgId("GGroupType_NET.GGroupType")> Public Class GGroupType

    Private Enum Error_Renamed
        EMandatoryCode = 0      ' Champs obligatoires sans valeur
        EMandatoryLabel
    End Enum

    Private Const MyDomain As EGDDomain = EGDDomain.EGDDGGroupType

    Private mvarCode As New GBasic.GBString
    Private mvarLabel As New GBasic.GBString
    Private mvarExclusive As New GBasic.GBBoolean
    Private mvarStatus As Byte

    Public Property Exclusive() As GBasic.GBBoolean
        Get
            Exclusive = mvarExclusive
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarExclusive = Value
        End Set
    End Property

    Public Property Label() As GBasic.GBString
        Get
            Label = mvarLabel
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarLabel = Value
        End Set
    End Property

    Public Property Code() As GBasic.GBString
        Get
            Code = mvarCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCode = Value
        End Set
    End Property


    Public Property Status() As Byte
        Get
            Status = mvarStatus
        End Get
        Set(ByVal Value As Byte)
            mvarStatus = Value
        End Set
    End Property

    '|-----------------------------------------------------------------------------------------------|
    '| Method : AddNew                                                                               |
    '| Goal : Add a new group type element into database                                             |
    '| Return : A boolean value which specifies the result of the operation                          |
    '| In : Group type element to create                                                             |
    '| Out : boolean                                                                                 |
    '| Procedures which call this one : none                                                         |
    '| Procedures which are called by this one :                                                     |
    '           - GGroupType.ValidateAddNew                                                         |
    '           - GMTicketGroup.AddNewGroupType                                                     |
    '|-----------------------------------------------------------------------------------------------|
    Public Function AddNew(ByVal GCommit As Boolean) As Boolean

        AddNew = ValidateAddNew()
        If AddNew Then AddNew = GGlobal.MTicketGroup.AddNewGroupType(Me, GCommit)

    End Function

    '|-----------------------------------------------------------------------------------------------|
    '| Method : Update                                                                               |
    '| Goal : Put up to dat the Group type element into the database                                 |
    '| Return : A boolean value which specifies the result of the operation                          |
    '| In : Group type element to up to date                                                         |
    '| Out : boolean                                                                                 |
    '| Procedures which call this one : none                                                         |
    '| Procedures which are called by this one :                                                     |
    '           - GGroupType.ValidateUpdate                                                         |
    '           - GMTicketGroup.UpdateGroupType                                                     |
    '|-----------------------------------------------------------------------------------------------|
    Public Function Update(ByVal GCommit As Boolean) As Boolean

        Update = ValidateUpdate()
        If Update Then Update = GGlobal.MTicketGroup.UpdateGroupType(Me, GCommit)

    End Function

    Private Function Mandatory() As Boolean

        '------------------------------------------------------------------------------------------
        '| Method : Mandatory                                                                            |
        '| Goal : Verify the mandatory input data                                                        |
        '| Return : A boolean value which specifies the result of the operation                          |
        '| In : object empty                                                                             |
        '| Out : boolean                                                                                 |
        '| Procedures which call this function : none                                                    |
        '| Procedures which are called by this one as function: none                                     |
        '------------------------------------------------------------------------------------------

        Mandatory = True

        If mvarCode.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 37, Error_Renamed.EMandatoryCode, EErrorLevel.ELError, "GGroupType", "Mandatory", "", "", 0, "")
            Mandatory = False
        End If

        If Mandatory And mvarLabel.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 37, Error_Renamed.EMandatoryLabel, EErrorLevel.ELError, "GGroupType", "Mandatory", "", "", 0, "")
            Mandatory = False
        End If

    End Function

    Private Function ValidateDelete() As Boolean

        '------------------------------------------------------------------------------------------------
        '| Method : ValidateDelete                                                                       |
        '| Goal : Check if all information which allow to delete the actual instance have been provided |
        '| Return : A boolean value which specifies the result of the operation                          |
        '| In : the actual instance of GGroupType                                                        |
        '| Out : boolean                                                                                 |
        '| Procedures which call this function : none                                                    |
        '| Procedures which are called by this one as function: none                                     |
        '------------------------------------------------------------------------------------------------

        ValidateDelete = True
        ValidateDelete = False

    End Function

    Private Function ValidateUpdate() As Boolean

        ValidateUpdate = Mandatory()

    End Function


    Private Function ValidateAddNew() As Boolean

        ValidateAddNew = True

    End Function

    Private Sub Class_Initialize_Renamed()

        mvarCode.Value = ""
        mvarLabel.Value = ""
        mvarExclusive.Value = False
        mvarStatus = 1

    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub


End Class
