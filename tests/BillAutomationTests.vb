Imports System.IO
Imports System.Text.RegularExpressions
Imports Xunit

'The page's jobs, through the running site as a browser uses it (run.sh starts it)
Public Class BillAutomationTests

    ''' <summary>
    ''' The sample workbooks sit beside the test binaries, under data.
    ''' </summary>
    Private Shared ReadOnly Xlsx As String = Path.Combine(AppContext.BaseDirectory, "data", "bills.xlsx")
    Private Shared ReadOnly Xls As String = Path.Combine(AppContext.BaseDirectory, "data", "bills.xls")

    ''' <summary>
    ''' Signs in, then posts the workbook with btnImportFile and its button text, as a click sends
    ''' them. The default is the .xlsx sample.
    ''' </summary>
    Private Shared Function Imported(Optional file As String = Nothing) As Browser
        Dim b As Browser = Browser.SignedIn()
        b.Submit(If(file, Xlsx), "btnImportFile", "Show [Alt+R]")
        Return b
    End Function

    Private Shared Function GridRows(html As String) As Integer
        Dim grid As Match = Regex.Match(html, "<table[^>]*id=""grvExcelData""[\s\S]*?</table>")
        ' Counts the "<tr" tags inside grvExcelData and subtracts one for the header row, so three
        ' tags mean two bills. No grid counts as 0.
        Return If(grid.Success, Regex.Matches(grid.Value, "<tr").Count - 1, 0)
    End Function

    Private Shared Function Receipts() As Long
        ' Counting every receipt before and after shows whether a save stored one.
        Return CLng(Browser.Query("SELECT COUNT(*) FROM RECEIPT"))
    End Function

    <Fact>
    Sub OpenSignedInListsTheHospitalsCustomers()
        Dim b As Browser = Browser.SignedIn("H01")
        Assert.Contains(">Star Health</option>", b.Html)
        Assert.Contains(">Care Insurance</option>", b.Html)
        ' Only the H01 customers appear. Lake Assurance is not offered.
        Assert.DoesNotContain("Lake Assurance", b.Html)
    End Sub

    <Fact>
    Sub OpenNotSignedInGoesToTheSignIn()
        Dim response = New Browser(followRedirects:=False).Open()
        Assert.Equal(302, CInt(response.StatusCode))
        ' CheckSession's redirect URL-encodes the page path, and HttpUtility.UrlEncode writes
        ' lowercase hex, giving "%2f".
        Assert.Equal("/SignIn.aspx?ReturnUrl=%2fCollection%2fBillAutomation.aspx", response.Headers.Location.OriginalString)
    End Sub

    <Fact>
    Sub ChooseACounter()
        Dim b As Browser = Browser.SignedIn("H01")
        Assert.Contains("SelectCounter('H01');", b.Html)
        Dim dialog As String = b.PageMethod("SelectCounter", "{""sMhCode"":""H01""}")
        Assert.Contains("value=\u0027CN02\u0027\u003eInsurance Desk", dialog)
        Assert.DoesNotContain("CN03", dialog)
        Assert.Contains("value=\u0027H02\u0027\u003eLake Hospital", dialog)
        ' SetSessionValues returns no value. After it, reopening the page no longer calls
        ' SelectCounter and puts CN02 in hdnCounterCode.
        Assert.Equal("{""d"":null}", b.PageMethod("SetSessionValues", "{""CCodetext"":""Insurance Desk"",""CCode"":""CN02"",""HCode"":""H01""}"))
        b.Open()
        Assert.DoesNotContain("SelectCounter('H01');", b.Html)
        Assert.Equal("CN02", b.Fields("hdnCounterCode"))
    End Sub

    <Theory>
    <InlineData("bills.xlsx")>
    <InlineData("bills.xls")>
    Sub ImportAnExcelFile(name As String)
        Dim file As String = Path.Combine(AppContext.BaseDirectory, "data", name)
        Dim b As Browser = Imported(file)
        ' The upload is kept under its own name in src/Documents/Temp, four levels up from the
        ' test binaries.
        Assert.True(IO.File.Exists(Path.Combine(AppContext.BaseDirectory, "..", "..", "..", "..", "src", "Documents", "Temp", name)))
        ' Sheet names carry "$" in data-Name, and the first sheet is marked selected.
        Assert.Contains("<li class='SelectedSheet' data-Name='Bills$'>Bills</li>", b.Html)
        Assert.Contains("<li data-Name='Other$'>Other</li>", b.Html)
        Assert.Contains("<li data-Name='NoAmounts$'>NoAmounts</li>", b.Html)
        Assert.Contains(">REMARKS</th>", b.Html)
        Assert.Contains("<td>03/11/2026 10:30:00 AM</td><td>P501</td><td>Ravi Kumar</td>", b.Html)
        Assert.Equal(2, GridRows(b.Html))
    End Sub

    <Fact>
    Sub ShowAnotherSheet()
        Dim b As Browser = Imported()
        Dim uploaded As String = b.Fields("hdnpath")
        Dim elsewhere As String = Path.Combine(Path.GetTempPath(), "elsewhere.xlsx")
        IO.File.Copy(Xlsx, elsewhere, True)
        b.Fields("hdnpath") = elsewhere
        ' Pointing hdnpath at a copy of the same workbook elsewhere brings back none of the Other
        ' sheet's rows.
        Assert.DoesNotContain("<td>X3</td>", b.ShowSheet("[Other$]"))
        b.Fields("hdnpath") = uploaded
        Dim delta As String = b.ShowSheet("[Other$]")
        Assert.Contains(">CODE</th><th scope=""col"">NOTE</th>", delta)
        Assert.Contains("<td>X3</td><td>gamma</td>", delta)
        ' With the uploaded path restored, the delta holds the Other sheet's header and three data
        ' rows.
        Assert.Equal(3, GridRows(delta))
    End Sub

    <Fact>
    Sub SaveAReceipt()
        Dim b As Browser = Imported()
        Dim before As Long = Receipts()
        b.Submit(Nothing, "cmbCustomer", "C001", "__EVENTTARGET", "btSave")
        Assert.Contains("ShowSuccess();", b.Html)
        Assert.Equal(before + 1, Receipts())
        Dim receipt As String = "SELECT MAX(CAST(RC_NO AS UNSIGNED)) FROM RECEIPT WHERE RC_MHCODE = 'H01' AND RC_CUCODE = 'C001'"
        ' The query returns the count, the RD_NETAMT total, the sorted bill numbers and, through
        ' MySQL's SUM of a comparison, the number of empty RD_BILLSLNO values for the newest
        ' H01/C001 receipt.
        Dim details As String = "SELECT CONCAT(COUNT(*), ' ', SUM(RD_NETAMT), ' ', GROUP_CONCAT(RD_BILLNO ORDER BY RD_BILLNO), ' ', SUM(RD_BILLSLNO = '')) FROM RECEIPT_DETAIL WHERE RD_MHCODE = 'H01' AND RD_RCNO = (" & receipt & ")"
        ' Two detail rows total 4000.00, and both have an empty serial number.
        Assert.Equal("2 4000.00 B1001,B1002 2", "" & Browser.Query(details))
        b.ShowSheet("[Many$]")
        Assert.Contains("ShowSuccess();", b.Submit(Nothing, "cmbCustomer", "C001", "__EVENTTARGET", "btSave"))
        ' The Many sheet stores 101 rows totalling 1010.00. Only the start of the long bill list
        ' is checked.
        Assert.StartsWith("101 1010.00 B6001,", "" & Browser.Query(details))
    End Sub

    <Fact>
    Sub ClearEmptiesTheGrid()
        Dim b As Browser = Imported()
        Assert.Equal(2, GridRows(b.Html))
        b.Submit(Nothing, "__EVENTTARGET", "btnClear")
        ' Clear empties the grid, but the customer list is still rendered.
        Assert.Equal(0, GridRows(b.Html))
        Assert.Contains(">Star Health</option>", b.Html)
    End Sub

    <Fact>
    Sub ImportWarnsOfAMissingOrWrongFile()
        Dim b As Browser = Browser.SignedIn()
        Assert.Contains("ShowError('Warning', 'Select File');", b.Submit(Nothing, "btnImportFile", "Show [Alt+R]"))
        Dim text As String = Path.Combine(Path.GetTempPath(), "bills.txt")
        IO.File.WriteAllText(text, "not a workbook")
        ' A plain text file gets a different warning from having no file at all.
        Assert.Contains("ShowError('Warning', 'Select Excel File.');", b.Submit(text, "btnImportFile", "Show [Alt+R]"))
    End Sub

    <Theory>
    <InlineData("C002", "[Bills$]", "Automation Template not found for the selected Customer")>
    <InlineData("C001", "[BadDate$]", "Invalid Bill Date")>
    <InlineData("C001", "[OverPending$]", "Collected amount cannot be greater than  <br> pending amount ")>
    <InlineData("C001", "[WriteOff$]", "WriteOff exceeded")>
    <InlineData("C001", "[NoAmounts$]", "Enter Details")>
    Sub SaveWarnsAndStoresNothing(customer As String, sheet As String, message As String)
        Dim b As Browser = Imported()
        b.ShowSheet(sheet)
        Dim before As Long = Receipts()
        ' The message must match character for character, including the two spaces before "<br>".
        Assert.Contains("ShowError('Warning','" & message & "')", b.Submit(Nothing, "cmbCustomer", customer, "__EVENTTARGET", "btSave"))
        ' An unchanged receipt count shows each warning stops the save before anything is stored.
        Assert.Equal(before, Receipts())
    End Sub

End Class
