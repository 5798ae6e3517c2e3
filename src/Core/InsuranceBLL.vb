Imports MySqlConnector
Imports Cylaza.Sysatro.CAS.Domain

Namespace Cylaza.Sysatro.CAS.Core

    'Insurance customers, counters and their receipts
    Public Class InsuranceBLL

        'The hospital's customers (CU_CODE, CUC_NAME); an empty code or name means any
        Public Function GetCustomer(ByVal customerCode As String, ByVal hospitalCode As String, ByVal customerName As String) As DataTable
            ' Values bind in call order: customer code is @p0, hospital @p1, name @p2. The
            ' hospital test has no empty-value escape, so it always applies.
            Return Db.Table("SELECT CU_CODE, CUC_NAME FROM CUSTOMER WHERE CU_MHCODE = @p1 AND (@p0 = '' OR CU_CODE = @p0) AND (@p2 = '' OR CUC_NAME LIKE CONCAT(@p2, '%')) ORDER BY CUC_NAME", customerCode, hospitalCode, customerName)
        End Function

        Public Function GetCounters(ByVal hospitalCode As String) As DataTable
            Return Db.Table("SELECT CN_CODE, CNC_DESC FROM COUNTER WHERE CN_MHCODE = @p0 ORDER BY CN_CODE", hospitalCode)
        End Function

        'The amounts' number format
        Public Function FormatDecimal() As String
            Return Db.Setting("DECIMAL_FORMAT")
        End Function

        Public Function GenerateReceiptNo(ByVal dto As DTO) As String
            ' This takes the hospital's highest RC_NO read as an unsigned number, plus one,
            ' returned as text. The cast makes "10" rank above "9". A hospital with no receipts
            ' gets "1".
            Return "" & Db.Value("SELECT COALESCE(MAX(CAST(RC_NO AS UNSIGNED)), 0) + 1 FROM RECEIPT WHERE RC_MHCODE = @p0", dto.MultiHospitalCode)
        End Function

        'The financial year that holds today, as 2026-2027; it starts in the month the settings give
        Public Function GetFinantialYear() As String
            ' With a start month of 4, March 2026 gives 3 < 4, so first is 2025 and the result is
            ' "2025-2026". April 2026 gives "2026-2027". An empty setting makes CInt throw.
            Dim first As Integer = Today.Year - If(Today.Month < CInt(Db.Setting("FINYEAR_START_MONTH")), 1, 0)
            Return first & "-" & (first + 1)
        End Function

        'The next order number of receipts against the bill
        Public Function receiptorder(ByVal billNo As String) As Integer
            ' The bill is matched in every hospital, because there is no hospital filter. A bill
            ' with no receipts gets 1.
            Return CInt(Db.Value("SELECT COALESCE(MAX(RD_ORDER), 0) + 1 FROM RECEIPT_DETAIL WHERE RD_BILLNO = @p0", billNo))
        End Function

        '"Y" turns the write-off limit check on
        Public Function GetHospitalHOC() As String
            Return Db.Setting("HOC")
        End Function

        'Stores the header and its detail rows in one transaction, the given one or its own
        Public Function InsertAllReciept(ByVal collection As CollectionDTO, ByVal insurance As InsuranceDto, ByVal type As String, ByVal transaction As MySqlTransaction) As Boolean
            ' A given transaction supplies the connection, and the caller keeps the commit,
            ' rollback and disposal. Without one, this method opens a connection and begins its
            ' own transaction.
            Dim con As MySqlConnection = If(transaction Is Nothing, Db.Open(), transaction.Connection)
            Dim tran As MySqlTransaction = If(transaction, con.BeginTransaction())
            Try
                Db.Command(con, tran, "INSERT INTO RECEIPT (RC_MHCODE, RC_NO, RC_TYPE, RC_FINYEAR, RC_CNCODE, RC_USCODE, RC_DISCAUTH, RC_DATE, RC_CUCODE, RC_DISCOUNT, RC_DISPUTE, RC_PENDAMT) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11)",
                           {collection.MultiHospitalCode, collection.RecieptNo, type, collection.FinYear, collection.CounterCode, collection.UserCode, collection.DiscountAuthority, collection.receiptDate, collection.CustomerCode, collection.Discount, collection.DisputAmount, collection.PendingAmt}).ExecuteNonQuery()
                ' The details run inside the header's transaction, so the header and its details
                ' are stored together or not at all.
                InsertDetails(con, tran, insurance, type)
                If transaction Is Nothing Then tran.Commit()
                Return True
            Catch ex As Exception
                ' On any failure, only an owned transaction is rolled back. The error is logged
                ' and False is returned instead of throwing.
                If transaction Is Nothing Then tran.Rollback()
                Call New GenFunction().AddToLogFile("InsertAllReciept: " & ex.Message, ex, collection.UserCode, "")
                Return False
            Finally
                ' Only a connection this method opened is disposed. A caller's connection stays
                ' open.
                If transaction Is Nothing Then con.Dispose()
            End Try
        End Function

        'Stores the detail rows alone
        Public Function InsertAllRecieptDetails(ByVal insurance As InsuranceDto, ByVal type As String) As Boolean
            ' Unlike InsertAllReciept, nothing is caught here, so a failure propagates. The
            ' transaction is then disposed without a commit, which rolls it back.
            Using con As MySqlConnection = Db.Open(), tran As MySqlTransaction = con.BeginTransaction()
                InsertDetails(con, tran, insurance, type)
                tran.Commit()
            End Using
            Return True
        End Function

        Private Sub InsertDetails(ByVal con As MySqlConnection, ByVal tran As MySqlTransaction, ByVal insurance As InsuranceDto, ByVal type As String)
            ' An empty list inserts nothing. A list left as Nothing throws.
            For Each d As ReceiptDetailsDto In insurance.ReceiptItemsList
                ' The 28 values bind as @p0 to @p27 in array order, so the array must follow the
                ' column list exactly.
                Db.Command(con, tran, "INSERT INTO RECEIPT_DETAIL (RD_MHCODE, RD_RCNO, RD_TYPE, RD_ORDER, RD_BILLNO, RD_BILLSLNO, RD_CANCEL, RD_CLAIMNO, RD_CNCODE, RD_ENTERDATE, RD_USCODE, RD_BILLDATE, RD_IPNO, RD_MODULES, RD_NETAMT, RD_TDSAMT, RD_TDSPERC, RD_PTNAME, RD_PATIENTNO, RD_OUCODE, RD_RCDATE, RD_RCSLNO, RD_REJAMT, RD_DISCOUNT, RD_EXTAMT, RD_WRITEOFF, RD_REMARKS, RD_PTNO) " &
                           "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13, @p14, @p15, @p16, @p17, @p18, @p19, @p20, @p21, @p22, @p23, @p24, @p25, @p26, @p27)",
                           {d.MultiHospitalCode, d.ReciepNo, type, d.Order, d.BillNo, d.BillSLNO, d.CancelStatus, d.ClaimNo, d.CounterCode, d.EnterDate, d.UserCode, d.BillDate, d.IPNo, d.Modules,
                            d.NetAmount, d.TDSAmount, d.TDSPerc, d.PatientName, d.PatientNo, d.Oucode, d.RecieptDate, d.RecieptSlno, d.RejectedAmount, d.Discount, d.ExtraAmount, d.WriteOff, d.Remarks, d.PtNo}).ExecuteNonQuery()
            Next
        End Sub

    End Class

End Namespace
