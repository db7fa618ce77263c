''' <summary>The global object of GInvoicing: every part reaches the same GGInvoicing through GIGlobal.GI.</summary>
Public Class GIGlobal
    Private Shared ReadOnly mvarGI As New GGInvoicing

    Public Shared ReadOnly Property GI() As GGInvoicing
        Get
            Return mvarGI
        End Get
    End Property
End Class

''' <summary>
''' The invoicing database of a company (invoices and their lines). GInvoicing reads
''' GPath\INI\GInvoicing.ini ([Database] GInvoicing = the start of the DSN name, default GInvoicing);
''' the company's DSN is that name followed by the company code. A DSN that does not exist becomes
''' an Access DSN to GPath\DB\&lt;company&gt;\GInvoicing.MDB (schema GInvoicing.sql).
''' </summary>
Public Class GGInvoicing
    Inherits GAccount.GDatabaseLibrary

    Public Sub New()
        MyBase.New("GInvoicing")
    End Sub
End Class
