Option Strict Off
Option Explicit On

''' <summary>
''' Public module members are reachable across the project without qualification, so these enum
''' names must stay unique in the namespace.
''' </summary>
Public Module GDeclaration

    ''' <summary>
    ''' Values are fixed explicitly, so reordering members keeps 0 as valid and 2 as blocked.
    ''' </summary>
    Public Enum EBlocking
        EBValid = 0
        EBCtrlBlock = 1
        EBBlock = 2
    End Enum

    Public Enum EButtonMode
        EBMBlocked = 0
        EBMUnblocked = 1
    End Enum

    ''' <summary>
    ''' Six comparison operators; the blank lines only group them, and the values stay consecutive
    ''' from 0 to 5.
    ''' </summary>
    Public Enum ECritereList
        ECLInf = 0
        ECLInfEgal = 1

        ECLSup = 2
        ECLSupEgal = 3

        ECLEgal = 4
        ECLDiff = 5
    End Enum

    ''' <summary>
    ''' Starts at 1 so each member equals its calendar month number, e.g. ELMMarch = 3 for any March
    ''' date.
    ''' </summary>
    Public Enum ELabelMonth
        ELMJanuary = 1
        ELMFebruary = 2
        ELMMarch = 3
        ELMApril = 4
        ELMMay = 5
        ELMJune = 6
        ELMJuly = 7
        ELMAugust = 8
        ELMSeptember = 9
        ELMOctober = 10
        ELMNovember = 11
        ELMDecember = 12
    End Enum

    'DOMAIN MULTILANGUES DES OBJETS ET DES FORMULAIRES
    Public Enum ESydeLorDomain
        ''' <summary>
        ''' No explicit values, so members count from 0 in declaration order; inserting one shifts
        ''' every later value.
        ''' </summary>
        EGWGCDfrmOrderList ' (Shell, Form, Objet...)
        EGWGCDCriteriaList '(Shell, Form, Objet...)

        EGWGCDOrderInternalStatus

        EGWGCDSendToHome

        EGWGCDmdiOrder

        EGWGCDfrmPaymentOrderList '(Shell, Form, Objet...)

        EGWGCDmdiPaymentOrder

        EGWGCDPayInternalStatus

        EGWGCDfrmCancelReason

        EGWGCDfrmDetail

        EGWGCDprintOrderList
        EGWGCDprintPaymentOrderList

        EGWGCDfrmArchiveOrder

        EGWGCDfrmNumberTicketList

        EGWGCDfrmConfigDB

        EGWGCDfrmManualMiles

        EGWGCDfrmFamilyList	'(Shell, Form, Objet...)
        EGWGCDmdiFamily	'(Shell, Form, Objet...)
        EGWGCDfrmMember	'(Shell, Form, Objet...)
        EGWGCDfrmClientList	'(Shell, Form, Objet...)
        EGWGCDPrintClientList	'(Shell, Form, Objet...)
        EGWGCDReportClientList	'(Shell, Form, Objet...)
        EGWGCDReportClient	'(Shell, Form, Objet...)
        EGWGCDmdiClient	'(Shell, Form, Objet...)
        EGWGCDCritereList	'(Shell, Form, Objet...)
        EGWGCDfrmChooseSupport	'(Shell, Form, Objet...)
        EGWGCDfrmBadgeUpdate	'(Shell, Form, Objet...)
        EGWGCDPrintFamilyList	'(Shell, Form, Objet...)
        EGWGCDReportFamilyList	'(Shell, Form, Objet...)
        EGWGCDSexe	'(Shell, Form, Objet...)
        EGWGCDfrmBadgeBlocked	'(Shell, Form, Objet...)
        EGWGCDfrmDay	'(Shell, Form, Objet...)
        EGWGCDfrmCommuteDB	'(Shell, Form, Objet...)
        EGWGCDfrmBadgeUpdateMulti	'(Shell, Form, Objet...)
        EGWGCDfrmLimitList	'(Shell, Form, Objet...)
        EGWGCDfrmLimit	'(Shell, Form, Objet...)
        EGWGCDfrmLimitCriteria	'(Shell, Form, Objet...)
        EGWGCDfrmValue	'(Shell, Form, Objet...)
        EGWGCDFormatDate
        EGWGCDLimitCriteriaLabelMonth

        EGWGCDLogin
    End Enum

    ''' <summary>
    ''' The report picked in a print list (GGUI.ShowPrintList answers the message's code): the list
    ''' of what the screen selects, or the selected record alone.
    ''' </summary>
    Public Enum EReportType
        LSTandFST = 1
        FST = 2
    End Enum

    Public Enum EWorkTable
        EWTOrder
        EWTPayment
    End Enum

End Module
