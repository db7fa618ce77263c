' Order item that groups other order items; its sub-item array is typed as OrderItem, so it
' accepts any subclass, including TicketOrderItem or another PackageOrderItem, nested to any
' depth.
Imports System.Xml.Serialization
Imports WelbeLor.FENDEVOCommon

Namespace FENDEVOCommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/sales")> _
Public Class PackageOrderItem
    Inherits OrderItem

    Private packageOrderSubItemsField() As OrderItem

    ''' <summary>
    ''' Null entries are skipped on write, and a null array omits the element.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)> _
    Public Property PackageOrderSubItems() As OrderItem()
        Get
            Return Me.packageOrderSubItemsField
        End Get
        Set(ByVal value As OrderItem())
            Me.packageOrderSubItemsField = value
        End Set
    End Property
End Class
End Namespace
