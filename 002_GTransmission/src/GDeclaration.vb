''' <summary>
''' The enums of GTransmission that the parts reach as GTransmission.GDeclaration.X. Each meaning
''' has one name (NAMES.md lists the spellings it replaces). Values come from the code that stores
''' or compares them.
''' </summary>
Public Module GDeclaration

    ''' <summary>How a transmission travels: removable disk, network (folder, FTP or mail), local folder, or validation of a package.</summary>
    Public Enum ETransMode
        ETransModeDisk = 0
        ETransModeNetwork = 1
        ETModeLocImport = 2
        EtransModeValidate = 3
    End Enum

    ''' <summary>Direction of a transmission seen from this site (SendFilesToMultipleCD sets 0 for a send).</summary>
    Public Enum ETransDir
        ETransDirSend = 0
        ETransDirReception = 1
        ETDirValidate = 2
    End Enum

    ''' <summary>The means of a transmission configuration (TransmissionConfig.CurrentTransmission).</summary>
    Public Enum ECurrentTransmission
        CTNone = 0
        CTModem = 1
        ENetworkPath = 2
        EMessageExchange = 3
    End Enum

    ''' <summary>Results of the partial exports and imports.</summary>
    Public Enum EFunctionReturn
        eOK = 0
        eExceptionReturn = 1
        EInternalError = 2
        EBreak = 3
        EUserCancel = 4
        ENoFile = 5
        EWrongCompagnyCode = 6
        EWrongSeasonCode = 7
        EWrongG7VersionNumber = 8
        eExceptionInvoicingMissing = 9
    End Enum

    ''' <summary>
    ''' Where a file goes on the destination: its data folder itself, its WorkTrans folder, its
    ''' package folder (WorkTrans\Package), or a folder relative to the data folder.
    ''' </summary>
    Public Enum EPathType
        ETWork = 0
        EPTWorkTrans = 1
        PTPackage = 2
        EPTRelative = 3
    End Enum

    ''' <summary>PartialTransDate.TFunction: what a partial transmission exported (005 passes 4 and 5 for #COMP and #FACT).</summary>
    Public Enum ETypeOfTransmission
        TPClient = 3
        ETAccountingExport = 4
        INVOICE_DETAIL = 5
    End Enum

    ''' <summary>Bits of CashState.Status in the accounting database.</summary>
    Public Enum ECashStateState
        ECSTS_SEND = 1
        ECSTS_CANCEL_MANUAL = 2
        ECSTS_CLOSED = 4
        ECSTS_SIGNED = 8
    End Enum

End Module
