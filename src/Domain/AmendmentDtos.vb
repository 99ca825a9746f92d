Namespace Cylaza.Sysatro.CAS.Domain

    'The consumed items of an amendment: damage entries taken off the live stock.
    Public Class LLDamageEntryDto
        Public Property ItemList As List(Of LLDamageEntrylist)
    End Class

    Public Class LLDamageEntrylist
        Public Property MHCode As String
        Public Property UserCode As String
        Public Property Itemcode As String
        Public Property Qty As Decimal
        Public Property Remark As String
        Public Property LDCCancel As String
        Public Property oldslno As Integer
    End Class

    'The generated items of an amendment: a receipt into the live stock.
    Public Class LLissueReceiptDto
        Public Property Remarks As String
        Public Property UserCode As String
        Public Property MhCode As String
        Public Property ItemList As List(Of LLissueReceiptITEMdto)
    End Class

    Public Class LLissueReceiptITEMdto
        Public Property ItemCode As String
        Public Property ReceivedQty As Decimal
        Public Property MhCode As String
    End Class

End Namespace
