Namespace Cylaza.Sysatro.CAS.Domain

    ''' <summary>
    ''' Carries only the hospital code that GenerateReceiptNo filters by.
    ''' </summary>
    Public Class DTO
        Public Property MultiHospitalCode As String
    End Class

    'Receipt header
    Public Class CollectionDTO
        ''' <summary>
        ''' Stored as RC_NO, which GenerateReceiptNo casts to an unsigned number when it picks the
        ''' next number.
        ''' </summary>
        Public Property RecieptNo As String
        Public Property FinYear As String
        Public Property CounterCode As String
        Public Property MultiHospitalCode As String
        Public Property UserCode As String
        Public Property DiscountAuthority As String
        ''' <summary>
        ''' Stored as RC_DATE.
        ''' </summary>
        Public Property receiptDate As DateTime
        Public Property CustomerCode As String
        ''' <summary>
        ''' Discount, DisputAmount and PendingAmt go to RC_DISCOUNT, RC_DISPUTE and RC_PENDAMT.
        ''' </summary>
        Public Property Discount As Decimal
        Public Property DisputAmount As Decimal
        Public Property PendingAmt As Decimal
    End Class

    Public Class InsuranceDto
        ''' <summary>
        ''' InsertDetails writes one RECEIPT_DETAIL row per item. The list is Nothing until it is
        ''' set.
        ''' </summary>
        Public Property ReceiptItemsList As List(Of ReceiptDetailsDto)
    End Class

    'Receipt detail: one bill collected
    Public Class ReceiptDetailsDto
        ''' <summary>
        ''' Stored as RD_ORDER, the column receiptorder takes its next number from.
        ''' </summary>
        Public Property Order As Integer
        Public Property BillNo As String
        Public Property BillSLNO As String
        Public Property CancelStatus As String
        Public Property ClaimNo As String
        Public Property CounterCode As String
        Public Property EnterDate As DateTime
        Public Property UserCode As String
        Public Property BillDate As DateTime
        Public Property IPNo As String
        Public Property Modules As String
        Public Property MultiHospitalCode As String
        Public Property NetAmount As Decimal
        Public Property TDSAmount As Decimal
        Public Property TDSPerc As Decimal
        Public Property PatientName As String
        Public Property PatientNo As String
        ''' <summary>
        ''' Stored as RD_RCNO, the header's receipt number.
        ''' </summary>
        Public Property ReciepNo As String
        Public Property Oucode As String
        Public Property RecieptDate As DateTime
        Public Property RecieptSlno As String
        Public Property RejectedAmount As Decimal
        Public Property Discount As Decimal
        Public Property ExtraAmount As Decimal
        Public Property WriteOff As Decimal
        Public Property Remarks As String
        ''' <summary>
        ''' All 28 properties map one-to-one onto the RECEIPT_DETAIL columns in InsertDetails'
        ''' order.
        ''' </summary>
        Public Property PtNo As String
    End Class

End Namespace
