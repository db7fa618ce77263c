' Holds one shared GBasic.GBGlobal instance visible throughout this assembly.
Option Explicit On 

Friend Module GHS2Dec

    Friend GBasicGBGlobal_definst As New GBasic.GBGlobal

End Module
