Imports System
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Cylaza.Sysatro.CAS.Core
Imports Cylaza.Sysatro.CAS.Domain

Imports System.Collections.Generic
Imports System.Text
Imports System.IO
Imports System.Web
Imports System.Web.Services
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class Collection_BillAutomation
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' One page instance serves one request, so these fields live only for the current postback.
    ''' The import handler fills them, and _dtData holds the sheet it just read. The save methods
    ''' read cell text from grvExcelData, not from these fields.
    ''' </summary>
    Dim _dtData As New DataTable
    ''' <summary>
    ''' Points at the Documents\Temp folder one level above this page and ends with a backslash, so
    ''' appending a bare file name gives the full path.
    ''' </summary>
    Dim sSourceFilePath As String
    Dim strFileType As String
    Dim Filename As String
    Protected Sub BtnShow_ServerClick(sender As Object, e As EventArgs) Handles BtnShow.ServerClick
        ' Only the file-name part of the path stored in hdnpath is kept, and it is joined again to
        ' the Temp folder. The sheet is therefore always read from the folder the import handler
        ' saved it to.
        Loaddata(Server.MapPath(".") + "\..\Documents\Temp\" & Path.GetFileName(hdnpath.Value), hdnFileType.Value)

    End Sub

    ''' <summary>
    ''' Reloads the uploaded workbook for the sheet held in hdnSheetName and rebinds the grid. The
    ''' Filename and strFileType parameters hide the page fields of the same names, so the path and
    ''' type always come from the caller.
    ''' </summary>
    Public Sub Loaddata(ByVal Filename As String, ByVal strFileType As String)
        Dim GenF As New GenFunction

        Try
            Dim dtData As DataTable
            Dim dtData1 As New DataTable
            Dim strSQL As String
            Dim iRow As Integer
            dtData = New DataTable
            strSQL = ""
            Dim oCollectionBLL As New CollectionBLL
            ' Passes the current sheet name and an empty query string to GetSheetData. The column
            ' headers come back as the sheet's first-row text.
            dtData = oCollectionBLL.GetSheetData(Filename, strFileType, hdnSheetName.Value, strSQL)
            If dtData.Rows.Count > 0 Then
                ' Upper-cases and trims every column name. The save methods compare the grid
                ' header text against template names in upper case, so this makes that matching
                ' case-insensitive.
                For iRow = 0 To dtData.Columns.Count - 1
                    dtData.Columns(iRow).ColumnName = dtData.Columns(iRow).ColumnName.ToUpper().Trim()
                Next
                ' CopyToDataTable throws on an empty sequence. The Rows.Count check above keeps
                ' that call from ever seeing zero rows.
                dtData1 = dtData.AsEnumerable().CopyToDataTable()
                grvExcelData.DataSource = dtData1
                grvExcelData.DataBind()
                RunScript("setHeightWithData();", True)
            Else
                grvExcelData.DataSource = Nothing
                grvExcelData.DataBind()
            End If
            ' This call runs on both branches, so the client height script runs after an empty
            ' result as well. With data present it is registered twice; each call gets its own
            ' script key.
            RunScript("setHeightWithData();", True)

        Catch ex As Exception
            ' Only the exception message is logged and nothing is shown to the user.
            GenF.AddToLogFile("Loaddata: " & ex.Message, Nothing, "", "")
        End Try
    End Sub
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim GenF As New GenFunction
        Try
            ' CheckSession runs on every request, postbacks included, before any session value is
            ' read.
            GenF.CheckSession()
            If Not IsPostBack Then
                ' On first load with no counter stored, the page emits a client call to
                ' SelectCounter with the hospital code. The shared SelectCounter and
                ' SetSessionValues methods below build the counter list and store InsCounter and
                ' InsCounterCode.
                If Session("InsCounter") = Nothing Then
                    RunScript("SelectCounter('" & Session("HoCode") & "');")
                Else
                    hdnCounterCode.Value = Session("InsCounterCode")
                End If
                ' The customer list is bound only on the first load and again from btnClear. Other
                ' postbacks keep whatever the dropdown already holds.
                LoadCustomer()
            End If
        Catch ex As Exception
            GenF.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try


    End Sub
    ''' <summary>
    ''' Registers a script on the page. When addScriptTag is true, the script is wrapped in a jQuery
    ''' document-ready handler so it runs after the DOM is built.
    ''' </summary>
    Private Sub RunScript(ByVal Script As String, Optional ByVal addScriptTag As Boolean = False)
        If addScriptTag Then
            Script = "$(document).ready(function() {   " & Script & "});"
        End If

        ' The key is a second-resolution timestamp plus Rnd(1500), which returns the next random
        ' Single. Two registrations in the same request therefore get different keys, and the
        ' second is not dropped as a duplicate.
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType, DateTime.Now.ToString("yyyyMMddHHmmss") & Rnd(1500), Script, True)
    End Sub
    Sub LoadCustomer()
        Dim GenF As New GenFunction
        Try
            Dim oInsuranceBLL As New InsuranceBLL
            Dim dtData As New DataTable
            ' Customers are filtered by the hospital code in session. The dropdown shows CUC_NAME
            ' and posts CU_CODE.
            dtData = oInsuranceBLL.GetCustomer("", Session("HoCode"), "")
            If dtData.Rows.Count > 0 Then
                cmbCustomer.DataTextField = "CUC_NAME"
                cmbCustomer.DataValueField = "CU_CODE"
                cmbCustomer.DataSource = dtData
                cmbCustomer.DataBind()
                ' A "--Select--" item with value "0" is added at the top after binding, and only
                ' when customers were found.
                cmbCustomer.Items.Insert(0, New ListItem("--Select--", "0"))
            End If
        Catch ex As Exception
            GenF.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Saves the uploaded Excel file to the Temp folder and records its path and type in hidden
    ''' fields. It lists the workbook's sheets as clickable items and binds the first sheet to the
    ''' grid.
    ''' </summary>
    Protected Sub btnImportFile_Click(sender As Object, e As EventArgs) Handles btnImportFile.Click
        Dim featureDt As New DataTable
        Dim dtData As New DataTable
        Dim oCollectionBLL As New CollectionBLL
        Dim strSheet As String = ""
        Dim SbSheets As New StringBuilder()
        Dim sRow As New Integer
        Dim strSearchcode As String = ""
        Dim GenFun As New GenFunction

        Try
            'checking file is available or not
            Filename = System.IO.Path.GetFileName(fileuploadExcel.FileName)

            ' With no file chosen, the page shows a warning, empties the sheet list and grid, and
            ' stops before touching the disk.
            If Filename.Trim = "" Then
                GenFun.RunScript(Me, "ShowError('Warning', 'Select File');", True)
                divSheets.InnerHtml = ""
                grvExcelData.DataSource = Nothing
                grvExcelData.DataBind()
                Exit Sub
            End If

            'checking files with extension xls and xlsx
            sSourceFilePath = Server.MapPath(".") + "\..\Documents\Temp\"
            ' The extension is lower-cased, so ".XLSX" passes the check below. Any other
            ' extension, or none, clears the view and exits.
            strFileType = System.IO.Path.GetExtension(Filename).ToLower()

            If strFileType.Trim = ".xls" Or strFileType.Trim = ".xlsx" Then
            Else
                GenFun.RunScript(Me, "ShowError('Warning', 'Select Excel File.');", True)
                divSheets.InnerHtml = ""
                grvExcelData.DataSource = Nothing
                grvExcelData.DataBind()
                Exit Sub
            End If

            ' The file is stored under its own name, so a later upload with the same name replaces
            ' the earlier one in Temp.
            fileuploadExcel.SaveAs(sSourceFilePath & Filename)

            ' The full path and extension go into hidden fields so BtnShow can reload a different
            ' sheet on a later postback without uploading again.
            hdnpath.Value = sSourceFilePath & Filename
            hdnFileType.Value = strFileType

            dtData = oCollectionBLL.GetSheetName(sSourceFilePath & Filename, strFileType)
            'sheets creation

            If dtData.Rows.Count > 0 Then
                ' Only the first sheet is wrapped in brackets for the initial read. A row named
                ' Sheet1$ gives strSheet "[Sheet1$]" and the list text "Sheet1".
                strSheet = strSheet & "[" & dtData.Rows(0)("Table_Name") & "]"
                Dim iRow As Integer = 0
                SbSheets.AppendLine("<b style='float:left;margin-left:4.7%;margin-top: 9px;'>Select Sheet Name: </b>")

                ' Each sheet gets its own ul with one li. data-Name keeps the raw name with "$",
                ' the text drops it, and the first item alone carries the SelectedSheet class.
                For Each dr As DataRow In dtData.Rows
                    SbSheets.AppendLine("<ul>")

                    If iRow = 0 Then
                        SbSheets.AppendLine("<li class='SelectedSheet' data-Name='" & dr("Table_Name") & "'>" & dr("Table_Name").Replace("$", "") & "</li>")
                    Else
                        SbSheets.AppendLine("<li data-Name='" & dr("Table_Name") & "'>" & dr("Table_Name").Replace("$", "") & "</li>")
                    End If
                    SbSheets.AppendLine("</ul>")
                    iRow = iRow + 1
                Next
                divSheets.InnerHtml = SbSheets.ToString()

            End If

            ' The table is emptied and its schema dropped before the field is pointed at the newly
            ' read sheet.
            _dtData.Clear()
            _dtData.Reset()

            ' strSearchcode is always empty here and fills GetSheetData's query argument. When no
            ' sheets were listed, strSheet is still empty.
            _dtData = oCollectionBLL.GetSheetData(sSourceFilePath & Filename, strFileType, strSheet, strSearchcode)

            If _dtData.Rows.Count > 0 Then
                Dim iRow As Integer = 0
                For iRow = 0 To _dtData.Columns.Count - 1
                    _dtData.Columns(iRow).ColumnName = _dtData.Columns(iRow).ColumnName.ToUpper().Trim()

                Next

                grvExcelData.DataSource = _dtData
                grvExcelData.DataBind()

            End If

        Catch ex As Exception
            GenFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try

    End Sub

    ''' <summary>
    ''' Builds receipt detail rows from the grid using the customer's automation template and saves
    ''' them with InsertAllRecieptDetails. Unlike SaveCollectionData, it sets no receipt header or
    ''' receipt number and matches columns by position rather than by name.
    ''' </summary>
    Sub SaveCollectionDetails()
        Dim oCollectionBLL As CollectionBLL
        Dim oCollectionDTO As CollectionDTO
        Dim dtAutoTemplate As DataTable
        Dim oDTO As DTO

        Dim oInsuranceBLL As New InsuranceBLL()
        Dim listRecDtlDTO As List(Of ReceiptDetailsDto)
        Dim oRecpdtl As ReceiptDetailsDto
        Dim oInsDto As New InsuranceDto
        Dim oInsDtoTotal As New InsuranceDto
        Dim alAmount As New ArrayList
        Dim alSlno As New ArrayList


        listRecDtlDTO = New List(Of ReceiptDetailsDto)
        Dim Ogen As New GenFunction


        Dim amount As Double = 0

        Dim i, iFormat As Integer




        Dim dBillAmt As Double
        Dim dpendingAmt As Double
        Dim dtotalAmt As Double = 0
        Dim dtotal As Double = 0
        Dim dDiscount As Double
        Dim dExtra As Double
        Dim dWriteOff As Double
        Dim dpTDS As Double

        oDTO = New DTO
        oCollectionDTO = New CollectionDTO
        Dim BillEmptyCount As Integer = 0

        ' The number 3 is passed as the Format style for every amount in this method.
        ' SaveCollectionData uses the pattern from FormatDecimal instead.
        iFormat = 3

        oCollectionBLL = New CollectionBLL
        dtAutoTemplate = New DataTable


        ' Each template row maps a sheet header ("Name") to a target field code ("Field"). With no
        ' rows for the selected customer, the method warns and returns before reading the grid.
        dtAutoTemplate = oCollectionBLL.LoadAutomationTemplate(cmbCustomer.SelectedValue)
        If dtAutoTemplate.Rows.Count = 0 Then
            RunScript("ShowError('Warning','Automation Template not found for the selected Customer')")
            cmbCustomer.Focus()
            Exit Sub
        Else
            Try
                If (grvExcelData.Rows.Count > 0) Then

                    Dim orderNo As Integer

                    For j As Integer = 0 To grvExcelData.Rows.Count - 1

                        Dim patientno As String = ""
                        Dim ptNo As String = ""
                        Dim BillNo As String = ""
                        Dim Disc As String = ""
                        Dim Remarks As String = ""
                        Dim RejAmt As String = ""
                        Dim PatName As String = ""
                        Dim billAmount As String = ""
                        Dim ExtraAmt As String = ""
                        Dim remark As String = ""
                        Dim Tds As String = ""
                        Dim Pendingamount As String = ""
                        Dim billnoforcollection As String = ""
                        Dim claimno As String = ""
                        Dim modules As String = ""
                        Dim moduleslno As String = ""
                        ' Template row index1 is compared only with header cell index1. The
                        ' template order must therefore follow the sheet's column order, and the
                        ' header needs at least as many cells as the template has rows.
                        For index1 As Integer = 0 To dtAutoTemplate.Rows.Count - 1

                            Dim HeaderText As String
                            HeaderText = grvExcelData.HeaderRow.Cells(index1).Text.ToString.ToUpper().Trim()

                            If HeaderText = dtAutoTemplate.Rows(index1)("Name").ToString.Trim.ToUpper Then

                                If dtAutoTemplate.Rows(index1)("Field").ToString.Trim.ToUpper = "RCN_AMOUNT" Then
                                    billAmount = grvExcelData.Rows(j).Cells(index1).Text.ToString.Trim
                                End If
                                If dtAutoTemplate.Rows(index1)("Field").ToString.Trim.ToUpper = "RCN_PENDAMT" Then
                                    Pendingamount = grvExcelData.Rows(j).Cells(index1).Text.ToString.Trim
                                End If
                                If dtAutoTemplate.Rows(index1)("Field").ToString.Trim.ToUpper = "RCC_REMARKS" Then

                                    remark = grvExcelData.Rows(j).Cells(index1).Text.ToString.Trim
                                End If
                                If dtAutoTemplate.Rows(index1)("Field").ToString.Trim.ToUpper = "RDN_DISCOUNT" Then
                                    Disc = grvExcelData.Rows(j).Cells(index1).Text.ToString.Trim
                                End If
                                If dtAutoTemplate.Rows(index1)("Field").ToString.Trim.ToUpper = "RCN_DISPUT" Then
                                    RejAmt = grvExcelData.Rows(j).Cells(index1).Text.ToString.Trim
                                End If
                                If dtAutoTemplate.Rows(index1)("Field").ToString.Trim.ToUpper = "RCN_EXTAMT" Then
                                    ExtraAmt = grvExcelData.Rows(j).Cells(index1).Text.ToString.Trim
                                End If
                                If dtAutoTemplate.Rows(index1)("Field").ToString.Trim.ToUpper = "PTC_PTNAME" Then
                                    PatName = grvExcelData.Rows(j).Cells(index1).Text.ToString.Trim
                                End If
                                If dtAutoTemplate.Rows(index1)("Field").ToString.Trim.ToUpper = "RSN_TDS" Then
                                    Tds = grvExcelData.Rows(j).Cells(index1).Text.ToString.Trim
                                End If
                                If dtAutoTemplate.Rows(index1)("Field").ToString.Trim.ToUpper = "PT_NO" Then
                                    ptNo = grvExcelData.Rows(j).Cells(index1).Text.ToString.Trim
                                End If
                                If dtAutoTemplate.Rows(index1)("Field").ToString.Trim.ToUpper = "BILLNO" Then
                                    BillNo = grvExcelData.Rows(j).Cells(index1).Text.ToString.Trim
                                End If
                                ' The BILLNO column fills both BillNo and billnoforcollection. The
                                ' second value becomes the row's ClaimNo.
                                If dtAutoTemplate.Rows(index1)("Field").ToString.Trim.ToUpper = "BILLNO" Then
                                    billnoforcollection = grvExcelData.Rows(j).Cells(index1).Text.ToString.Trim
                                End If

                                ' The bill date is parsed only to validate it; the parsed value is
                                ' scoped to this block and never stored. One failure aborts the
                                ' whole save.
                                If dtAutoTemplate.Rows(index1)("Field").ToString.Trim.ToUpper = "BILLDATE" Then
                                    Dim dtBillDate As DateTime
                                    If Not Ogen.ConvertToDate(grvExcelData.Rows(j).Cells(index1).Text.ToString.Trim, dtBillDate, "dd/MM/yyyy hh:mm:ss tt") Then
                                        RunScript("ShowError('Warning','Date conversion failed')")
                                        Exit Sub
                                    End If
                                End If

                                ' The order number is fetched once, on the first matched column.
                                ' There is no BillNo <> "" guard, so it uses whatever BillNo holds
                                ' at that moment.
                                If orderNo = 0 Then
                                    orderNo = oInsuranceBLL.receiptorder(BillNo)
                                End If

                            End If
                        Next
                        Dim objRecepdto As New ReceiptDetailsDto

                        ' A row counts only when its bill amount or disputed amount parses to
                        ' non-zero. Other rows just increase BillEmptyCount.
                        If (Val(billAmount) <> 0 Or Val(RejAmt) <> 0) Then
                            ' Accepted rows after the first take consecutive numbers: with 5
                            ' fetched, row 0 gets 5 and row 1 gets 6. A skipped row still moves
                            ' the index, because the test is on j rather than on rows kept.
                            If j <> 0 Then orderNo = orderNo + 1
                            objRecepdto.Order = orderNo
                            ' CDec throws on an empty or non-numeric cell, which sends control to
                            ' the Catch below. There the error is only logged.
                            dBillAmt = CDec(billAmount) + CDec(Disc) + CDec(RejAmt) + CDec(Pendingamount)
                            ' With billAmount 1000 and all other amounts 0, dBillAmt is 1000 and
                            ' the row passes. A discount of 50 makes dBillAmt 1050, which exceeds
                            ' 1000 and stops the save with a warning.
                            If CDec(dBillAmt) > CDec(billAmount) Then
                                RunScript("ShowError('Warning','Billed amount cannot greater than <br> amount due')")
                                Exit Sub
                            End If
                            dtotal = dtotal + CDec(billAmount)


                            objRecepdto.BillNo = BillNo
                            objRecepdto.BillSLNO = ""
                            objRecepdto.CancelStatus = "N"
                            objRecepdto.ClaimNo = billnoforcollection

                            objRecepdto.EnterDate = Date.Now()
                            objRecepdto.UserCode = Session("UserCode")

                            objRecepdto.IPNo = "" 'Not there in excel
                            objRecepdto.Modules = ""
                            objRecepdto.MultiHospitalCode = Session("HoCode")
                            objRecepdto.NetAmount = Format(Val(billAmount.Trim), iFormat)
                            objRecepdto.TDSAmount = Format(CDec(Val(Tds.Trim())), iFormat)
                            objRecepdto.TDSPerc = Format(0, iFormat)
                            objRecepdto.PatientName = PatName
                            objRecepdto.PatientNo = ptNo
                            objRecepdto.ReciepNo = ""
                            objRecepdto.Oucode = ""
                            objRecepdto.RecieptSlno = ""
                            ' The pending-amount column is stored as RejectedAmount, while the
                            ' disputed column (RCN_DISPUT) is stored as WriteOff below.
                            If Pendingamount.Trim.Length <> 0 Then
                                objRecepdto.RejectedAmount = Format(Val(Pendingamount), iFormat)

                            Else
                                objRecepdto.RejectedAmount = 0
                            End If
                            objRecepdto.Discount = Format(Val(Disc), iFormat)

                            objRecepdto.ExtraAmount = Format(Val(ExtraAmt), iFormat)
                            objRecepdto.WriteOff = Format(Val(RejAmt), iFormat)
                            Dim hocode As String
                            hocode = ""
                            hocode = oInsuranceBLL.GetHospitalHOC()

                            ' The write-off limit applies only when GetHospitalHOC returns "Y" and
                            ' the user's menu data lacks a WRITEOFF_LIMIT entry. The limit is
                            ' MHN_WRTOFFLIMIT from the first row GetMultiHospital returns.
                            If hocode = "Y" Then

                                Dim WriteOffLimit As New DataTable
                                WriteOffLimit = New MenuBLL().GetUserMenuData(Session("HoCode"), Session("UserCode"), Session("UserName"), "IN", "S", "")

                                If WriteOffLimit.Select("CMENU_UNIQUEID='WRITEOFF_LIMIT'").Length = 0 Then
                                    Dim oHosBLL As New HospitalBLL
                                    Dim drWriteOffLimit As DataTable = oHosBLL.GetMultiHospital(Session("UserCode"), Session("HoCode"))
                                    If drWriteOffLimit.Rows.Count > 0 Then
                                        Dim WriteOffAmountLimit = drWriteOffLimit.Rows(0)("MHN_WRTOFFLIMIT")
                                        If objRecepdto.WriteOff > WriteOffAmountLimit Then
                                            RunScript("ShowError('Warning','WriteOff exceeded');")
                                            Exit Sub
                                        End If
                                    End If
                                End If

                            End If

                            objRecepdto.Remarks = remark

                            objRecepdto.PtNo = ptNo

                            listRecDtlDTO.Add(objRecepdto)
                        Else
                            BillEmptyCount = BillEmptyCount + 1

                        End If
                    Next

                    ' Rows are collected first and saved in one call, so any Exit Sub in the loop
                    ' above leaves nothing saved.
                    oInsDto.ReceiptItemsList = listRecDtlDTO

                    Dim blnInsSaved As Boolean
                    blnInsSaved = oInsuranceBLL.InsertAllRecieptDetails(oInsDto, "T")

                    If blnInsSaved = True Then
                        Ogen.RunScript(Me, "ShowSuccess();", False)
                    Else
                        RunScript("ShowError('Warning','Error occured cannot save')")
                    End If

                End If
            Catch ex As Exception
                ' This Catch only logs the error and shows the user no message.
                Ogen.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
            End Try


        End If

    End Sub


    ''' <summary>
    ''' The Save button goes through SaveCollectionData only.
    ''' </summary>
    Protected Sub btSave_ServerClick(sender As Object, e As EventArgs) Handles btSave.ServerClick
        SaveCollectionData()
    End Sub
    ''' <summary>
    ''' Turns every grid row into a receipt detail under one new receipt header and saves both
    ''' together through InsertAllReciept. Columns are matched by header name against the customer's
    ''' automation template. Discount, dispute and pending totals are kept for the header. Any
    ''' failed check exits before the insert, so one bad row saves nothing.
    ''' </summary>
    Sub SaveCollectionData()
        Dim oCollectionBLL As CollectionBLL
        Dim oCollectionDTO As CollectionDTO
        Dim dtAutoTemplate As DataTable
        Dim oDTO As DTO

        Dim oInsuranceBLL As New InsuranceBLL()
        Dim listRecDtlDTO As List(Of ReceiptDetailsDto)
        Dim oRecpdtl As ReceiptDetailsDto
        Dim oInsDto As New InsuranceDto
        Dim oInsDtoTotal As New InsuranceDto
        Dim alAmount As New ArrayList
        Dim alSlno As New ArrayList


        listRecDtlDTO = New List(Of ReceiptDetailsDto)
        Dim Ogen As New GenFunction


        Dim amount As Double = 0

        Dim i As Integer


        Dim strFormat As String = ""
        Dim dBillAmt As Double
        Dim dpendingAmt As Double
        Dim dtotalAmt As Double = 0
        Dim dtotal As Double = 0
        Dim dDiscount As Double
        Dim dExtra As Double
        Dim dWriteOff As Double
        Dim dpTDS As Double

        oDTO = New DTO
        oCollectionDTO = New CollectionDTO
        Dim BillEmptyCount As Integer = 0
        Dim strdispute As String
        Dim strDiscount As String
        Dim strPending As String
        ' The running totals are kept as strings that start at "0". They are reparsed with Val on
        ' each accepted row and converted to Decimal at the end.
        strDiscount = "0"
        strdispute = "0"
        strPending = "0"

        oCollectionBLL = New CollectionBLL
        dtAutoTemplate = New DataTable


        dtAutoTemplate = oCollectionBLL.LoadAutomationTemplate(cmbCustomer.SelectedValue)
        If dtAutoTemplate.Rows.Count = 0 Then
            RunScript("ShowError('Warning','Automation Template not found for the selected Customer')")
            cmbCustomer.Focus()
            Exit Sub
        Else
            Try
                If (grvExcelData.Rows.Count > 0) Then

                    ' FormatDecimal supplies the pattern passed to Format for every amount on the
                    ' detail rows.
                    strFormat = oInsuranceBLL.FormatDecimal
                    oDTO.MultiHospitalCode = Session("HoCode")
                    ' The list is attached before any rows are added. It is the same List object,
                    ' so the rows added later in the loop are what oInsDto carries to the insert.
                    oInsDto.ReceiptItemsList = listRecDtlDTO
                    ' The receipt number is generated once per save, so every detail row shares it
                    ' as both ReciepNo and RecieptSlno.
                    Dim strReceiptNo As String = oInsuranceBLL.GenerateReceiptNo(oDTO)
                    oCollectionDTO.RecieptNo = strReceiptNo
                    oCollectionDTO.FinYear = oInsuranceBLL.GetFinantialYear()
                    ' The header's counter comes from Session("CnCode"). Each detail row uses
                    ' Session("InsCounterCode"), which SetSessionValues sets.
                    oCollectionDTO.CounterCode = Session("CnCode")
                    oCollectionDTO.MultiHospitalCode = Session("HoCode")
                    oCollectionDTO.UserCode = Session("UserCode")
                    oCollectionDTO.DiscountAuthority = ""
                    oCollectionDTO.receiptDate = Date.Now
                    oCollectionDTO.CustomerCode = cmbCustomer.SelectedValue
                    Dim orderNo As Integer
                    ' dtBillDate is declared outside the row loop. A row with no BILLDATE match
                    ' keeps the date parsed for the row before it.
                    Dim dtBillDate As DateTime
                    Dim HeaderText As String

                    For j As Integer = 0 To grvExcelData.Rows.Count - 1

                        Dim patientno As String = ""
                        Dim ptNo As String = ""
                        Dim BillNo As String = ""
                        Dim Disc As String = ""
                        Dim Remarks As String = ""
                        Dim RejAmt As String = ""
                        Dim PatName As String = ""
                        Dim billAmount As String = ""
                        Dim ExtraAmt As String = ""
                        Dim remark As String = ""
                        Dim Tds As String = ""
                        Dim Pendingamount As String = ""
                        Dim billnoforcollection As String = ""
                        Dim claimno As String = ""
                        Dim modules As String = ""
                        Dim moduleslno As String = ""
                        ' Each template row is checked against every header cell. A column is
                        ' found by its upper-cased header text wherever it sits in the sheet, and
                        ' a template name matching two headers takes the last one.
                        For index1 As Integer = 0 To dtAutoTemplate.Rows.Count - 1

                            For index2 As Integer = 0 To grvExcelData.HeaderRow.Cells.Count - 1
                                HeaderText = grvExcelData.HeaderRow.Cells(index2).Text.ToString.ToUpper().Trim()

                                If HeaderText = dtAutoTemplate.Rows(index1)("Name").ToString.Trim.ToUpper Then

                                    If dtAutoTemplate.Rows(index1)("Field").ToString.Trim.ToUpper = "RCN_AMOUNT" Then
                                        billAmount = grvExcelData.Rows(j).Cells(index2).Text.ToString.Trim
                                    End If
                                    If dtAutoTemplate.Rows(index1)("Field").ToString.Trim.ToUpper = "RCN_PENDAMT" Then
                                        Pendingamount = grvExcelData.Rows(j).Cells(index2).Text.ToString.Trim
                                    End If
                                    If dtAutoTemplate.Rows(index1)("Field").ToString.Trim.ToUpper = "RCC_REMARKS" Then

                                        remark = grvExcelData.Rows(j).Cells(index2).Text.ToString.Trim
                                    End If
                                    If dtAutoTemplate.Rows(index1)("Field").ToString.Trim.ToUpper = "RDN_DISCOUNT" Then
                                        Disc = grvExcelData.Rows(j).Cells(index2).Text.ToString.Trim
                                    End If
                                    If dtAutoTemplate.Rows(index1)("Field").ToString.Trim.ToUpper = "RCN_DISPUT" Then
                                        RejAmt = grvExcelData.Rows(j).Cells(index2).Text.ToString.Trim
                                    End If
                                    If dtAutoTemplate.Rows(index1)("Field").ToString.Trim.ToUpper = "RCN_EXTAMT" Then
                                        ExtraAmt = grvExcelData.Rows(j).Cells(index2).Text.ToString.Trim
                                    End If
                                    If dtAutoTemplate.Rows(index1)("Field").ToString.Trim.ToUpper = "PTC_PTNAME" Then
                                        PatName = grvExcelData.Rows(j).Cells(index2).Text.ToString.Trim
                                    End If
                                    If dtAutoTemplate.Rows(index1)("Field").ToString.Trim.ToUpper = "RSN_TDS" Then
                                        Tds = grvExcelData.Rows(j).Cells(index2).Text.ToString.Trim
                                    End If
                                    If dtAutoTemplate.Rows(index1)("Field").ToString.Trim.ToUpper = "PT_NO" Then
                                        ptNo = grvExcelData.Rows(j).Cells(index2).Text.ToString.Trim
                                    End If
                                    If dtAutoTemplate.Rows(index1)("Field").ToString.Trim.ToUpper = "BILLNO" Then
                                        BillNo = grvExcelData.Rows(j).Cells(index2).Text.ToString.Trim
                                    End If
                                    If dtAutoTemplate.Rows(index1)("Field").ToString.Trim.ToUpper = "RCC_CLAIMNO" Then
                                        claimno = grvExcelData.Rows(j).Cells(index2).Text.ToString.Trim
                                    End If
                                    If dtAutoTemplate.Rows(index1)("Field").ToString.Trim.ToUpper = "MODULES" Then
                                        modules = grvExcelData.Rows(j).Cells(index2).Text.ToString.Trim
                                    End If
                                    If dtAutoTemplate.Rows(index1)("Field").ToString.Trim.ToUpper = "MODULESLNO" Then
                                        moduleslno = grvExcelData.Rows(j).Cells(index2).Text.ToString.Trim
                                    End If

                                    If dtAutoTemplate.Rows(index1)("Field").ToString.Trim.ToUpper = "BILLDATE" Then
                                        If Not Ogen.ConvertToDate(grvExcelData.Rows(j).Cells(index2).Text.ToString.Trim, dtBillDate, "dd/MM/yyyy hh:mm:ss tt") Then
                                            RunScript("ShowError('Warning','Invalid Bill Date')")
                                            Exit Sub
                                        End If
                                    End If
                                    ' The order number is fetched once, as soon as a non-empty
                                    ' BillNo has been read. That happens as early as row 0 when
                                    ' the template lists BILLNO.
                                    If orderNo = 0 And BillNo <> "" Then
                                        orderNo = oInsuranceBLL.receiptorder(BillNo)
                                    End If

                                End If
                            Next

                        Next
                        Dim objRecepdto As New ReceiptDetailsDto

                        If (Val(billAmount) <> 0 Or Val(RejAmt) <> 0) Then
                            ' Accepted rows after the first take consecutive numbers. An empty
                            ' first row still causes the next accepted row to get the fetched
                            ' number plus one.
                            If j <> 0 Then orderNo = orderNo + 1
                            objRecepdto.Order = orderNo
                            dBillAmt = Val(billAmount) + Val(Disc) + Val(RejAmt) + Val(Pendingamount)
                            ' With billAmount 1000, Disc 50, RejAmt 0 and pending 200, dBillAmt is
                            ' 1250 and 1000 <= 1250, so the row is kept. The else branch is
                            ' reached only when the other three amounts total below zero.
                            If Val(billAmount) <= Val(dBillAmt) Then
                                dtotal = dtotal + Val(billAmount)


                                objRecepdto.BillNo = BillNo
                                objRecepdto.BillSLNO = moduleslno
                                objRecepdto.CancelStatus = "N"
                                objRecepdto.ClaimNo = claimno
                                objRecepdto.CounterCode = Session("InsCounterCode")
                                objRecepdto.EnterDate = Date.Now()
                                objRecepdto.UserCode = Session("UserCode")
                                objRecepdto.BillDate = dtBillDate
                                objRecepdto.IPNo = "" 'Not there in excel
                                objRecepdto.Modules = modules
                                objRecepdto.MultiHospitalCode = Session("HoCode")
                                objRecepdto.NetAmount = Format(Val(billAmount.Trim), strFormat)
                                objRecepdto.TDSAmount = Format(CDec(Val(Tds.Trim())), strFormat)
                                objRecepdto.TDSPerc = Format(0, strFormat)
                                objRecepdto.PatientName = PatName
                                objRecepdto.PatientNo = ptNo
                                objRecepdto.ReciepNo = strReceiptNo
                                objRecepdto.Oucode = Session("OuCode")
                                objRecepdto.RecieptDate = DateTime.Now()
                                objRecepdto.RecieptSlno = strReceiptNo
                                If Pendingamount.Trim.Length <> 0 Then
                                    objRecepdto.RejectedAmount = Format(Val(Pendingamount), strFormat)

                                Else
                                    objRecepdto.RejectedAmount = 0
                                End If
                                objRecepdto.Discount = Format(Val(Disc), strFormat)

                                objRecepdto.ExtraAmount = Format(Val(ExtraAmt), strFormat)
                                objRecepdto.WriteOff = Format(Val(RejAmt), strFormat)
                                ' These are running totals over accepted rows. Pending values of
                                ' 200 and 150.5 leave strPending as "350.5".
                                strPending = Val(strPending) + Val(Pendingamount)
                                strdispute = Val(strdispute) + Val(RejAmt)
                                strDiscount = Val(strDiscount) + Val(Disc)
                                Dim hocode As String
                                hocode = ""
                                hocode = oInsuranceBLL.GetHospitalHOC()

                                If hocode = "Y" Then

                                    Dim WriteOffLimit As New DataTable
                                    WriteOffLimit = New MenuBLL().GetUserMenuData(Session("HoCode"), Session("UserCode"), Session("UserName"), "IN", "S", "")

                                    If WriteOffLimit.Select("CMENU_UNIQUEID='WRITEOFF_LIMIT'").Length = 0 Then
                                        Dim oHosBLL As New HospitalBLL
                                        Dim drWriteOffLimit As DataTable = oHosBLL.GetMultiHospital(Session("UserCode"), Session("HoCode"))
                                        If drWriteOffLimit.Rows.Count > 0 Then
                                            Dim WriteOffAmountLimit = drWriteOffLimit.Rows(0)("MHN_WRTOFFLIMIT")
                                            ' WriteOff holds the formatted disputed amount and is
                                            ' compared with the limit. Exceeding it on any row
                                            ' aborts the whole save before the insert.
                                            If objRecepdto.WriteOff > WriteOffAmountLimit Then
                                                RunScript("ShowError('Warning','WriteOff exceeded');")
                                                Exit Sub
                                            End If
                                        End If
                                    End If

                                End If

                                objRecepdto.Remarks = remark

                                objRecepdto.PtNo = ptNo

                                listRecDtlDTO.Add(objRecepdto)
                            Else
                                RunScript("ShowError('Warning','Collected amount cannot be greater than  <br> pending amount ')")
                                Exit Sub
                            End If

                        Else
                            BillEmptyCount = BillEmptyCount + 1

                        End If
                    Next
                    ' The totals are rounded to two decimals with no digit grouping: "350.5"
                    ' becomes "350.50".
                    oCollectionDTO.Discount = FormatNumber(Convert.ToDecimal(strDiscount), 2, TriState.UseDefault, TriState.UseDefault, TriState.False)
                    oCollectionDTO.DisputAmount = FormatNumber(Convert.ToDecimal(strdispute), 2, TriState.UseDefault, TriState.UseDefault, TriState.False)
                    oCollectionDTO.PendingAmt = FormatNumber(Convert.ToDecimal(strPending), 2, TriState.UseDefault, TriState.UseDefault, TriState.False)
                    ' If every row was skipped as empty, the user is asked to enter details and
                    ' nothing is saved.
                    If BillEmptyCount = grvExcelData.Rows.Count Then
                        RunScript("ShowError('Warning','Enter Details')")
                        Exit Sub
                    End If

                    Dim blnInsSaved As Boolean
                    ' The header and all detail rows go in a single InsertAllReciept call; its
                    ' Boolean result picks the success or error script.
                    blnInsSaved = oInsuranceBLL.InsertAllReciept(oCollectionDTO, oInsDto, "T", Nothing)

                    If blnInsSaved = True Then
                        Ogen.RunScript(Me, "ShowSuccess();", False)
                    Else
                        RunScript("ShowError('Warning','Error occured cannot save')")
                    End If

                End If
            Catch ex As Exception
                Ogen.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
                ' Unlike SaveCollectionDetails, a failure here is both logged and reported to the
                ' user.
                RunScript("ShowError('Warning','Error occured cannot save')")
            End Try
        End If

    End Sub
    ''' <summary>
    ''' A page method called from the client. It returns HTML for the counter-selection dialog:
    ''' counters for sMhCode as a select, plus a hospital select when GetMultihosp returns "Y".
    ''' </summary>
    <WebMethod()> _
    Public Shared Function SelectCounter(sMhCode As String) As String
        Dim dtCounter As New DataTable
        Dim dtHospital As DataTable = New IndentBLL().GetMultiHospitalList("", "", "")
        Dim sbdetails As New StringBuilder("")
        Try
            Dim oInsuranceBLL As New InsuranceBLL
            Dim oEclaimBLL As New EClaimBLL
            dtCounter = oInsuranceBLL.GetCounters("" & sMhCode & "")
            Dim strval = ""
            Dim j As Integer = 0

            ' In the multi-hospital branch, the close button is rendered hidden and the hospital
            ' matching sMhCode is preselected. If no hospitals are found, only the closing div tag
            ' is returned.
            If oEclaimBLL.GetMultihosp() = "Y" Then
                If dtHospital.Rows.Count > 0 Then
                    sbdetails.AppendLine("  <div id='DivRightCloseButton' style='display:none;top: 0px;right: 4px;width: 15px;z-index: 1000;padding: 5px;cursor: pointer;height: 20px;border-bottom-color: white;border-bottom-width: 1px;background-color: rgb(211, 71, 27);'>")
                    sbdetails.AppendLine("    <img src='../Img/whiteclose.png' id='btnDialogClose' style='margin-left: -3px;' title='Close'>")
                    sbdetails.AppendLine("  </div>")
                    sbdetails.AppendLine("<div style='margin-top:15px'>")
                    sbdetails.AppendLine("<table class='W100'>")
                    sbdetails.AppendLine("<tr>")
                    sbdetails.AppendLine("<td>")
                    sbdetails.AppendLine("  <label class=''>Hospital</label></td>")
                    sbdetails.AppendLine(" <td>")
                    sbdetails.AppendLine("<select id='ddlclinic' style='width:100%'>")
                    For i As Integer = 0 To dtHospital.Rows.Count - 1
                        If sMhCode = dtHospital.Rows(i)("MH_CODE") Then
                            sbdetails.AppendLine(" <option  value='" & dtHospital.Rows(i)("MH_CODE") & "' selected >" & dtHospital.Rows(i)("MHC_DESC") & "  </option>")
                        Else
                            sbdetails.AppendLine(" <option  value='" & dtHospital.Rows(i)("MH_CODE") & "'>" & dtHospital.Rows(i)("MHC_DESC") & "</option>")
                        End If
                    Next
                    sbdetails.AppendLine("  </select>")
                    sbdetails.AppendLine(" </td>")
                    sbdetails.AppendLine(" </tr>")
                    sbdetails.AppendLine("<tr>")
                    sbdetails.AppendLine("<td>")
                    sbdetails.AppendLine("  <label class=''>Counter</label></td>")
                    sbdetails.AppendLine(" <td>")
                    sbdetails.AppendLine("<select id='ddlCounter' style='width:100%'>")
                    For j = 0 To dtCounter.Rows.Count - 1
                        sbdetails.AppendLine(" <option  value='" & dtCounter.Rows(j)("CN_CODE") & "'>" & dtCounter.Rows(j)("CNC_DESC") & "</option>")
                    Next
                    sbdetails.AppendLine("  </select>")
                    sbdetails.AppendLine(" </td>")
                    sbdetails.AppendLine(" </tr>")
                    sbdetails.AppendLine("  </table>")
                End If
            Else
                If dtCounter.Rows.Count > 0 Then
                    ' Here the close button is visible. When no counters exist, the dialog holds
                    ' only a "No Counter found" message.
                    sbdetails.AppendLine("  <div id='DivRightCloseButton' style='top: 0px;right: 4px;width: 15px;z-index: 1000;padding: 5px;cursor: pointer;height: 20px;border-bottom-color: white;border-bottom-width: 1px;background-color: rgb(211, 71, 27);'>")
                    sbdetails.AppendLine("    <img src='../Img/whiteclose.png' id='btnDialogClose' style='margin-left: -3px;' title='Close'>")
                    sbdetails.AppendLine("  </div>")
                    sbdetails.AppendLine("<div style='margin-top:15px'>")
                    sbdetails.AppendLine("<table class='W100'>")
                    sbdetails.AppendLine("<tr>")
                    sbdetails.AppendLine("<td>")
                    sbdetails.AppendLine("  <label class=''>Counter</label></td>")
                    sbdetails.AppendLine(" <td>")
                    sbdetails.AppendLine("<select id='ddlCounter' style='width:100%'>")
                    For j = 0 To dtCounter.Rows.Count - 1
                        sbdetails.AppendLine(" <option  value='" & dtCounter.Rows(j)("CN_CODE") & "'>" & dtCounter.Rows(j)("CNC_DESC") & "</option>")
                    Next
                    sbdetails.AppendLine("  </select>")
                    sbdetails.AppendLine(" </td>")
                    sbdetails.AppendLine(" </tr>")
                    sbdetails.AppendLine("  </table>")
                Else
                    sbdetails.AppendLine("<br /><div style='width: 68%;' >No Counter found .</div>")
                End If
            End If
            ' Closes the div opened with margin-top in whichever branch built a table.
            sbdetails.AppendLine("</div>")

            Return sbdetails.ToString()


        Catch ex As Exception
            Dim Ogen As New GenFunction
            ' After logging, the function ends without a Return, so the client receives Nothing.
            Ogen.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try

    End Function

    ''' <summary>
    ''' Stores the counter name, counter code and hospital code chosen in the dialog. Page_Load
    ''' checks InsCounter, and the save rows read InsCounterCode. No value is returned.
    ''' </summary>
    <WebMethod()> _
    Public Shared Function SetSessionValues(ByVal CCodetext As String, ByVal CCode As String, ByVal HCode As String) As String
        HttpContext.Current.Session("InsCounter") = CCodetext
        HttpContext.Current.Session("InsCounterCode") = CCode
        HttpContext.Current.Session("MHCode") = HCode

    End Function

    ''' <summary>
    ''' Empties the grid and rebinds the customer dropdown from the database.
    ''' </summary>
    Protected Sub btnClear_ServerClick(sender As Object, e As EventArgs) Handles btnClear.ServerClick
        Dim Ogen As New GenFunction
        Try
            grvExcelData.DataSource = Nothing
            grvExcelData.DataBind()
            LoadCustomer()
        Catch ex As Exception
            Ogen.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
End Class
