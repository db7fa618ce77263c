''' <summary>Entry point of the suite's sales library (its callers construct it; later parts add its members).</summary>
Public Class GSLGlobal
End Class
