''' <summary>
''' A cash desk (table CashDesk): its company and code, its model, calendar and type, and the
''' settings of a ticket machine (Automat*). GMCashDesk reads and writes it; the methods here hand
''' on to GMCashDesk as the other business classes do.
''' </summary>
Public Class GCashDesk
    Public CompanyCode As New GBasic.GBString
    Public Code As New GBasic.GBString
    Public Label As New GBasic.GBString
    Public InsertDate As New GBasic.GBDate
    Public UpdateDate As New GBasic.GBDate
    Public Sale As New GBasic.GBBoolean
    Public TicketMachine As New GBasic.GBBoolean
    Public lockKey As New GBasic.GBString
    ''' <summary>
    ''' The calendar is referenced by three parts together: company, type and code.
    ''' </summary>
    Public Calendar_CompanyCode As New GBasic.GBString
    Public Calendar_Type As New GBasic.GBEnum
    Public Calendar_Code As New GBasic.GBString
    Public CashDeskModel_CompanyCode As New GBasic.GBString
    Public CashDeskModel_Code As New GBasic.GBString
    Public CashDeskType_Code As New GBasic.GBString
    Public Order As New GBasic.GBBoolean
    Public KeepPermissionData As New GBasic.GBBoolean
    Public ExternalRef As New GBasic.GBString
    Public NetworkPath As New GBasic.GBString
    Public SiteProfileCode As New GBasic.GBString
    ''' <summary>
    ''' Unlike the GBasic wrappers around them, these are plain Booleans, so they start as False.
    ''' </summary>
    Public AutoReceiveInventory As Boolean
    Public AutoSendShift As Boolean
    Public UseFtp As Boolean

    ' Ticket machine
    Public AutomatUserCode As New GBasic.GBString
    ''' <summary>
    ''' Each Automat reference to a payment type, price group or filter pairs a company-code field
    ''' with its code field.
    ''' </summary>
    Public AutomatCaskDeskModelCode As New GBasic.GBString
    Public APaymentType_CompanyCode As New GBasic.GBString
    Public AutomatPaymentType As New GBasic.GBString
    Public ACashPaymentType_CompanyCode As New GBasic.GBString
    Public AutomatCashPaymentType As New GBasic.GBString
    Public AutomatStopCashDeskHour As New GBasic.GBDate
    Public AutomatChangeValidityHour As New GBasic.GBDate
    Public AutomatSendTransactionsHour As New GBasic.GBDate
    Public AutomatRestartHour As New GBasic.GBDate
    Public AutomatStartHour As New GBasic.GBDate
    Public AutomatMaxAmountPayment As New GBasic.GBDouble
    ''' <summary>
    ''' Six language slots held as plain Integers, which default to 0.
    ''' </summary>
    Public AutomatLanguage1 As Integer
    Public AutomatLanguage2 As Integer
    Public AutomatLanguage3 As Integer
    Public AutomatLanguage4 As Integer
    Public AutomatLanguage5 As Integer
    Public AutomatLanguage6 As Integer
    Public AutomatType As New GBasic.GBInteger
    Public AutomatReceiptRequired As New GBasic.GBBoolean
    Public AutomatForceDeposit As New GBasic.GBBoolean
    ''' <summary>
    ''' An enum field starts at 0, which is ThreeScreen, the only member.
    ''' </summary>
    Public AutomatDisplayMode As GDeclaration.EAutomatDisplayMode
    Public AutomatDisplayTermAmount As New GBasic.GBBoolean
    Public AutomatSendOnDisk As New GBasic.GBBoolean
    Public AReloadPGroup_CompanyCode As New GBasic.GBString
    Public AutomatReloadPriceGroupCode As New GBasic.GBString
    Public AExtensionPGroup_CompanyCode As New GBasic.GBString
    Public AutomatExtensionPriceGroupCode As New GBasic.GBString
    Public AReloadEnabled As New GBasic.GBBoolean
    Public AExtensionEnabled As New GBasic.GBBoolean
    Public APayLaterEnabled As New GBasic.GBBoolean
    Public APayLaterFilter_CompanyCode As New GBasic.GBString
    Public APayLaterFilter_GroupType As New GBasic.GBString
    Public APayLaterFilter_Code As New GBasic.GBString

    ''' <summary>The cash desk of this workstation (found by its lock key), or Nothing.</summary>
    Public Shared Function GetCurrentCashDesk() As GCashDesk
        ' Returns Nothing in two cases: when GGlobal.GDI is not set, and when FindMyLocalCashDesk
        ' finds no desk. OrElse keeps the call from running on a missing GDI. A desk is returned
        ' only when the search succeeds.
        Dim cashDesk As New GCashDesk
        If GGlobal.GDI Is Nothing OrElse Not GGlobal.GDI.FindMyLocalCashDesk(Nothing, cashDesk) Then Return Nothing
        Return cashDesk
    End Function

    ''' <summary>
    ''' GCommit is passed unchanged to GMCashDesk, and the result is GMCashDesk's. Update and Delete
    ''' follow the same pattern.
    ''' </summary>
    Public Function AddNew(ByVal GCommit As Boolean) As Boolean
        Return GGlobal.MCashDesk.AddNewCashDesk(Me, GCommit)
    End Function

    Public Function Update(ByVal GCommit As Boolean) As Boolean
        Return GGlobal.MCashDesk.UpdateCashDesk(Me, GCommit)
    End Function

    Public Function Delete(ByVal GCommit As Boolean) As Boolean
        Return GGlobal.MCashDesk.DeleteCashDesk(Me, GCommit)
    End Function

    ''' <summary>The master of this desk for the direction (TFunction) into MasterCashDesk.</summary>
    Public Function FindMaster(ByRef MasterCashDesk As GCashDesk, ByVal Direction As GDeclaration.ETransmissionDirection) As Boolean
        ' MasterCashDesk is ByRef, so GMCashDesk may replace the caller's object as well as fill
        ' it.
        Return GGlobal.MCashDesk.FindMaster(Me, MasterCashDesk, Direction)
    End Function

    Public Function GetAuthorization() As Short
        Return GGlobal.MCashDesk.GetAuthorization(Me)
    End Function

    Public Function IsMasterCashDeskForAccounting() As Boolean
        Return GGlobal.MCashDesk.IsMasterCashDeskForAccounting(Me)
    End Function

    ''' <summary>Whether the type of this desk is one of the bit mask Types (1 central, 2 auxiliary...).</summary>
    Public Function TypeCodeIs(ByVal Types As Short) As Boolean
        ' Under the bit-mask reading of the summary, Types = 3 (1 Or 2) asks for a central or an
        ' auxiliary desk. The test itself is GMCashDesk.TypeCodeIs.
        Return GGlobal.MCashDesk.TypeCodeIs(Me, Types)
    End Function
End Class
