Option Strict Off
Option Explicit On

Imports GBasic.GDeclaration
Imports GBasic

Public Class GInfoList

    Private Enum Error_Renamed
        EMandatoryCompanyCode = 0      ' Champs obligatoires sans valeur
        EMandatoryCode
        EMandatoryInfo
        EValidateDelete
    End Enum

    Private mvarCompanyCode As New GBString
    Private mvarCode As New GBString
    Private mvarStatus As Byte
    Private mvarLabel As New GBString
    Private mvarType As EInfoListType
    Private mvarExternalRef As New GBString

    Public Shared Function MakeSystemItemList(ByVal Company As GCompany, ByVal InfoListType As EInfoListType) As GBasic.GItemList

        Dim Query As String

        '--> Lecture sur les fournisseurs

        Query = " SELECT Code, CompanyCode, Label"
        Query = Query & " FROM InfoListItem "
        Query = Query & " WHERE CompanyCode " & Company.ConfigCodeToSQLEgal(True)
        Query = Query & " AND InfoList_Code " & (New GBasic.GBString(GGlobal.GDI.GetSystemInfoList(InfoListType).Code)).VBtoSQLEgal
        Query = Query & " ORDER BY Code,CompanyCode"

        MakeSystemItemList = GGData.MakeItemList(True, Company.IsOtherConfigSuppliers, Query, "Code", _
                                                  "CompanyCode", "Label")

    End Function

    Public Shared Function MakeItemList(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GBasic.GItemList

        MakeItemList = GGData.MakeDefaultItemList("InfoList", Company, WithSuppliers)

    End Function
    Public Property ExternalRef() As GBasic.GBString
        Get
            ExternalRef = mvarExternalRef
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarExternalRef = Value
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


    Public Property Status() As Byte
        Get
            Status = mvarStatus
        End Get
        Set(ByVal Value As Byte)
            mvarStatus = Value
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

    Public Property CompanyCode() As GBasic.GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCompanyCode = Value
        End Set
    End Property


    '------------------------------------------------------------------------------------------------------------------------
    ' Fonction : AddNew
    ' But : Ajouter un nouvel enregistrement dans la table "InfoList"
    ' Entrée : GInfoList : l'enregistrement à créer
    '
    ' Sortie : True : enregistrement créé
    '
    ' Fonctions appelées : GInfoList::ValidateAddNew
    '                      GMMoreInfo::AddNewInfoList
    '------------------------------------------------------------------------------------------------------------------------
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean

        AddNew = ValidateAddNew()
        If AddNew Then AddNew = GGlobal.MMoreInfo.AddNewInfoList(Me, GCommit)

    End Function

    '------------------------------------------------------------------------------------------------------------------------
    ' Fonction : Delete
    ' But : Supprimer un enregistrement dans la table "InfoList"
    ' Entrée : GInfoList : l'enregistrement à supprimer
    '
    ' Sortie : True : enregistrement supprimé
    '
    ' Fonctions appelées : GInfoList::ValidateDelete
    '                      GMMoreInfo::DeleteInfoList
    '------------------------------------------------------------------------------------------------------------------------
    Public Function Delete(ByRef GCommit As Boolean) As Boolean

        Delete = ValidateDelete()
        If Delete Then Delete = GGlobal.MMoreInfo.DeleteInfoList(Me, GCommit)

    End Function

    '------------------------------------------------------------------------------------------------------------------------
    ' Fonction : Update
    ' But : Mettre à jour un enregistrement dans la table "InfoList"
    ' Entrée : GInfoList : l'enregistrement avec les nouvelles valeurs
    '
    ' Sortie : True : enregistrement mis à jour
    '
    ' Fonctions appelées : GInfoList::ValidateUpdate
    '                      GMMoreInfo::UpdateInfoList
    '------------------------------------------------------------------------------------------------------------------------
    Public Function Update(ByRef GCommit As Boolean) As Boolean

        Update = ValidateUpdate()
        If Update Then
            Update = GGlobal.MMoreInfo.UpdateInfoList(Me, GCommit)
        End If

    End Function

    Public Function FindFirstInfoListItem(ByRef InfoListItem As GInfoListItem) As Boolean

        FindFirstInfoListItem = GGlobal.MMoreInfo.FindFirstInfoListItem(Me, InfoListItem)

    End Function

    Public Function FindNextInfoListItem(ByRef InfoListItem As GInfoListItem) As Boolean

        FindNextInfoListItem = GGlobal.MMoreInfo.FindNextInfoListItem(InfoListItem)

    End Function

    Public Shared Function FindByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GInfoList)

        Return GGlobal.MMoreInfo.FindInfoListByExternalRef(ExternalRef)

    End Function

    Public Property [Type]() As EInfoListType
        Get
            [Type] = mvarType
        End Get
        Set(ByVal Value As EInfoListType)
            mvarType = Value
        End Set
    End Property

    '------------------------------------------------------------------------------------------------------------------------
    ' Fonction : Mandatory
    ' But : Vérifier si toutes les informations obligatoires sont remplies
    '
    ' Sortie : True : tous les champs obligatoires sont remplis
    '          False : au moins un champ obligatoire n'est pas rempli
    '------------------------------------------------------------------------------------------------------------------------
    Private Function Mandatory() As Boolean

        Mandatory = True

        If mvarCompanyCode.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 39, Error_Renamed.EMandatoryCompanyCode, EErrorLevel.ELError, "GInfoList", "Mandatory", "", "", 0, "")
            Mandatory = False
        End If

        If Mandatory And mvarCode.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 39, Error_Renamed.EMandatoryCode, EErrorLevel.ELError, "GInfoList", "Mandatory", "", "", 0, "")
            Mandatory = False
        End If

        If Mandatory And mvarLabel.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 39, Error_Renamed.EMandatoryInfo, EErrorLevel.ELError, "GInfoList", "Mandatory", "", "", 0, "")
            Mandatory = False
        End If

    End Function


    '------------------------------------------------------------------------------------------------------------------------
    ' Fonction : CheckUniqueness
    ' But : Check the uniqueness of the type
    ' Sortie : True : Unique type
    '          False : There is an error
    ' Fonctions appelées : GGlobal.MDB.ExecuteQueryWithResult
    '------------------------------------------------------------------------------------------------------------------------
    Private Function CheckUniqueness() As Boolean

        Dim Query As String
        Dim Result As GBasic.GMDBResultSet = Nothing
        Dim NumberRows As Integer

        If mvarType <> EInfoListType.EDefault Then
            '--> Only default can be multiple
            Query = " SELECT CompanyCode, Code"
            Query = Query & " FROM InfoList"
            Query = Query & " WHERE Type=" & mvarType
            If Not GGlobal.MDB.ExecuteQueryWithResult(Query, Result, NumberRows) Then
                Return False ' False = FAIL
            End If

            If NumberRows > 0 Then
                GGlobal.GDI.Error.InitWithString("Invalid InfoList type (" & mvarType & ")", EErrorLevel.ELError, "GInfoList", "Mandatory", mvarCode.Value, "", 0, "")
                Return False ' False = FAIL
            End If
        End If

        Return True  ' True = OK

    End Function


    '------------------------------------------------------------------------------------------------------------------------
    ' Fonction : ValidateDelete
    ' But : Vérifier si toutes les informations nécessaires à la suppression sont valides
    '
    ' Sortie : True : Validité confirmée
    '          False : Erreur lors de la validation
    '------------------------------------------------------------------------------------------------------------------------
    Private Function ValidateDelete() As Boolean

        ValidateDelete = True

        If mvarType <> EInfoListType.EDefault Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 39, Error_Renamed.EValidateDelete, EErrorLevel.ELError, "GInfoList", "ValidateDelete", "", "", 0, "")
            ValidateDelete = False
        End If
    End Function

    '------------------------------------------------------------------------------------------------------------------------
    ' Fonction : ValidateUpdate
    ' But : Vérifier si toutes les informations nécessaires à la mise à jour sont valides
    '
    ' Sortie : True : Validité confirmée
    '          False : Erreur lors de la validation

    ' Fonctions appelées : GInfoList::Mandatory
    '------------------------------------------------------------------------------------------------------------------------
    Private Function ValidateUpdate() As Boolean

        ValidateUpdate = Mandatory()

    End Function

    '------------------------------------------------------------------------------------------------------------------------
    ' Fonction : ValidateAddNew
    ' But : Vérifier si toutes les informations nécessaires pour l'ajout sont valides
    '
    ' Sortie : True : Validité confirmée
    '          False : Erreur lors de la validation
    '
    ' Fonctions appelées : GInfoList::Mandatory
    '                      GInfoList::CheckUniqueness
    '------------------------------------------------------------------------------------------------------------------------
    Private Function ValidateAddNew() As Boolean

        Dim Valid As Boolean

        Valid = Mandatory()
        If Not Valid Then Return False

        Valid = CheckUniqueness()
        If Not Valid Then Return False

        Return True

    End Function


    '------------------------------------------------------------------------------------------------------------------------
    ' Fonction : ControlLink
    ' But : Vérifier la validité du lien liste/infos
    ' Entrée : list : codes d'information à contrôler pour la liste courante
    '
    ' Fonctions appelées : GMMoreInfo::ControlLink
    '------------------------------------------------------------------------------------------------------------------------
    Public Sub ControlLink(ByRef list As GBasic.GCollectionString)
        GGlobal.MMoreInfo.ControlLink(Me, list)
    End Sub

    Private Sub Class_Initialize_Renamed()

        mvarCompanyCode.Value = ""
        mvarCode.Value = ""
        mvarLabel.Value = ""
        mvarStatus = 1

    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

End Class
