''' <summary>
''' The customer module's SQL helpers, which GGlobal imports. No member of it is called by the
''' files here, so it holds none.
''' </summary>
Public Module GClientSQLFunction
End Module
