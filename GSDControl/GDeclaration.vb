''' <summary>The access control's codes, as its database stores them.</summary>
Public Class GDeclaration
    ''' <summary>How a validity is controlled (ACSkiValidity.SDLawControl); the credits have their row in ACSkiCredit.</summary>
    Public Enum ELawControl
        NONE = 0
        HOUR_CREDIT = 1
        TIME_CREDIT = 2
        NO_CONS_TIME_CREDIT = 3
        POINT_CREDIT = 4
        SECTION_CREDIT = 5
        MULTI_CREDIT = 6
    End Enum

    ''' <summary>The unit of a credit (ACSkiCredit.SDRefUnit); CYCLE runs to the season's end.</summary>
    Public Enum ESDRefUnit
        DAY = 0
        YEAR = 1
        CYCLE = 2
    End Enum
End Class
