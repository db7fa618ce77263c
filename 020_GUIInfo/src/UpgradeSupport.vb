' DBInfo is Friend and nothing in the part creates it: the tests reach it.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("DallaBex.Tests")>

Module UpgradeSupport
    ''' <summary>The one GData instance, shared with every other part (GDGlobal.GD).</summary>
    Friend GD As GData.GGData = New GData.GDGlobal().GD
End Module
