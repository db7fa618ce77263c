' Holds a link between a company code and a supplier company code, with two flags saying whether
' configuration data and exploitation data are used. AddNew, Update and Delete each hand this
' instance to GGlobal.MCompany, pass GCommit through unchanged and return its Boolean result. No
' checks are made here, so any validation happens in MCompany. Find passes the two lookup codes
' and this instance to MCompany.FindCompanyLink and returns whether a link was found.
Imports System.Windows.Forms

Public Class GCompanyLink
#Region "Compagny Link Datas"
	Private mvarCompanyCode As New GBasic.GBString
	Public Property CompanyCode As GBasic.GBString
		Get
			CompanyCode = mvarCompanyCode
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarCompanyCode = Value
		End Set
	End Property
	Private mvarSupplierCompany_Code As New GBasic.GBString
	Public Property SupplierCompany_Code As GBasic.GBString
		Get
			SupplierCompany_Code = mvarSupplierCompany_Code
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarSupplierCompany_Code = Value
		End Set
	End Property
	Private mvarUseConfigData As New GBasic.GBBoolean
	Public Property UseConfigData As GBasic.GBBoolean
		Get
			UseConfigData = mvarUseConfigData
		End Get
		Set(ByVal Value As GBasic.GBBoolean)
			mvarUseConfigData = Value
		End Set
	End Property
	Private mvarUseExploitationData As New GBasic.GBBoolean
	Public Property UseExploitationData As GBasic.GBBoolean
		Get
			UseExploitationData = mvarUseExploitationData
		End Get
		Set(ByVal Value As GBasic.GBBoolean)
			mvarUseExploitationData = Value
		End Set
	End Property
#End Region
	Public Function AddNew(ByVal GCommit As Boolean) As Boolean
		AddNew = GGlobal.MCompany.AddNewCompanyLink(Me, GCommit)
	End Function

	Public Function Update(ByVal GCommit As Boolean) As Boolean
		Update = GGlobal.MCompany.UpdateCompanyLink(Me, GCommit)
	End Function

	Public Function Delete(ByVal GCommit As Boolean) As Boolean
		Delete = GGlobal.MCompany.DeleteCompanyLink(Me, GCommit)
	End Function

	''' <summary>
	''' O_companyCode and D_companyCode are only the search keys; the stored CompanyCode and
	''' SupplierCompany_Code properties are not read here.
	''' </summary>
	Public Function Find(ByVal O_companyCode As GBasic.GBString, ByVal D_companyCode As GBasic.GBString) As Boolean
		Find = GGlobal.MCompany.FindCompanyLink(O_companyCode, D_companyCode, Me)
	End Function
End Class
