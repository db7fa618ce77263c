''' <summary>
''' GUI's enumerations. Message numbers are the numbers of GUI's own message file (GMGUI.mdb,
''' schema GMessage.sql): its texts are not in the repository, so a text reads as domain.number.
''' Spellings that the parts use for the same member are listed in NAMES.md.
''' </summary>
Public Class GDeclaration
    ''' <summary>Texts shared by every program's buttons, labels and menus (domain 0).</summary>
    Public Enum EGGUIDglobalMessages
        EGGUIDMOK = 1
        GCancel = 2
        EGGUIDHelp = 3
        EGGUIDClose = 4
        EGGUIDSend = 5
        Abort = 6
        EGGUIDMAdd = 7
        EGGUIDMEdit = 8
        EGGUIDMDelete = 9
        EGUIDStartDateLabel = 10
        EGUIDEndDateLabel = 11
        EGMCompany = 12
        INF_IMPUTED = 13
        ESeferentielDisk = 14
        ESeferentielLocal = 15
        EWindowNetwork = 16
        EWindowsDirectory = 17
        EModem = 18
    End Enum

    ''' <summary>The questions GMessageBox.Display asks (domain 3).</summary>
    Public Enum ETypeMessageBox
        ''' <summary>Confirms a deletion (the default question).</summary>
        ConfirmDelete = 0
        ''' <summary>Confirms leaving the program.</summary>
        ETMBConfirmExit = 1
        ''' <summary>Confirms leaving a window and dropping its changes.</summary>
        EConfirmationUndoChange = 2
        ''' <summary>Asks the text the caller gives.</summary>
        eErrMsg = 3
    End Enum

    ''' <summary>Message domains of the programs' own message files.</summary>
    Public Enum ETYpeMessage
        EMEmission = 9
        EGSending = 10
    End Enum

    ''' <summary>Message numbers of the EMEmission domain.</summary>
    Public Enum EMEmission
        ETitle = 0
    End Enum

    ''' <summary>The answer of GGUI.ShowConfirm.</summary>
    Public Enum EButtonOutput
        EBOutCancel = 0
        EBOutYes = 1
        EBOutNo = 2
    End Enum

    ''' <summary>Day names (domain 1), Sunday first as Weekday numbers them.</summary>
    Public Enum EGUIDaylabel
        MSunday = 1
        Monday = 2
        Tuesday = 3
        Wednesday = 4
        Thursday = 5
        Friday = 6
        Saturday = 7
    End Enum

    ''' <summary>Month names (domain 2): January is MfirstMonthAS400, the others follow it.</summary>
    Public Enum EGUIMonthLabel
        MfirstMonthAS400 = 1
    End Enum
End Class
