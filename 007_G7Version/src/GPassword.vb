''' <summary>
''' Holds fixed login user name and password constants, visible only within the assembly.
''' </summary>
Module GPassword
    Friend Const G7LOGIN_USERNAME As String = "GAdmin"
    Friend Const G7LOGIN_PASSWORD As String = "CHANGE_ME"
End Module
