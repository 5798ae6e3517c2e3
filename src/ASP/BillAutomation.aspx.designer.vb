Option Strict On
Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
Public Class collection_billautomation_aspx
    Inherits Global.Collection_BillAutomation
    Implements System.Web.SessionState.IRequiresSessionState

    Private Shared __initialized As Boolean
    Private Shared __stringResource As Object
    Private Shared __fileDependencies As Object

    <DebuggerNonUserCode()>
    Public Sub New()
        Me.AppRelativeVirtualPath = "~/Collection/BillAutomation.aspx"
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            Dim dependencies(1) As String
            dependencies(0) = "~/Collection/BillAutomation.aspx"
            dependencies(1) = "~/Collection/BillAutomation.aspx.vb"
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
    End Sub

    Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
        Get
            Return False
        End Get
    End Property

    <DebuggerNonUserCode()>
    Private Function __BuildControlHeadTitle() As HtmlTitle
        Dim title As New HtmlTitle()
        Dim parser As IParserAccessor = title
        parser.AddParsedSubObject(New LiteralControl("Bill Automation"))
        Return title
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlStyleLink() As HtmlLink
        Dim link As New HtmlLink()
        link.Href = "../css/EMRStyle.css"
        CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
        CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
        Return link
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlJQueryUILink() As HtmlLink
        Dim link As New HtmlLink()
        link.Href = "../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css"
        CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
        Return link
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlPatientRecordLink() As HtmlLink
        Dim link As New HtmlLink()
        link.Href = "../css/EMRPatientRecord.css"
        CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
        CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
        Return link
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlPaginationLink() As HtmlLink
        Dim link As New HtmlLink()
        link.Href = "../CSS/jquery-DT-pagination.css"
        CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
        CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
        Return link
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlHead() As HtmlHead
        Dim head As New HtmlHead("head")
        Dim title As HtmlTitle = __BuildControlHeadTitle()
        Dim parser As IParserAccessor = head
        parser.AddParsedSubObject(title)
        Dim styleLink As HtmlLink = __BuildControlStyleLink()
        parser.AddParsedSubObject(styleLink)
        Dim jqueryUILink As HtmlLink = __BuildControlJQueryUILink()
        parser.AddParsedSubObject(jqueryUILink)
        Dim patientRecordLink As HtmlLink = __BuildControlPatientRecordLink()
        parser.AddParsedSubObject(patientRecordLink)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 695, True))
        Dim paginationLink As HtmlLink = __BuildControlPaginationLink()
        parser.AddParsedSubObject(paginationLink)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(695, 2843, True))
        Return head
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlScriptManager1() As ScriptManager
        Dim manager As New ScriptManager()
        ScriptManager1 = manager
        manager.ID = "ScriptManager1"
        Return manager
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControlProgressTemplate(ByVal __ctrl As Control)
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            <div class=""divLoadStatus"" style=""top: 40px"">" & vbCrLf & "                Working...Please Wait...</div>" & vbCrLf & "        "))
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlupdateProgress1() As UpdateProgress
        Dim progress As New UpdateProgress()
        updateProgress1 = progress
        progress.ProgressTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlProgressTemplate))
        progress.ID = "updateProgress1"
        Return progress
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControldivTitle() As HtmlGenericControl
        Dim div As New HtmlGenericControl("div")
        divTitle = div
        CType(div, IAttributeAccessor).SetAttribute("class", "TitleDisplay")
        div.ID = "divTitle"
        CType(div, IAttributeAccessor).SetAttribute("style", "display: none;")
        Dim parser As IParserAccessor = div
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        Bill Automation"))
        Return div
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlSelectItem() As ListItem
        Dim item As New ListItem()
        item.Value = ""
        item.Text = "--Select--"
        Return item
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControlCustomerItems(ByVal __ctrl As ListItemCollection)
        Dim item As ListItem = __BuildControlSelectItem()
        __ctrl.Add(item)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlcmbCustomer() As DropDownList
        Dim list As New DropDownList()
        cmbCustomer = list
        list.ApplyStyleSheetSkin(Me)
        list.ID = "cmbCustomer"
        CType(list, IAttributeAccessor).SetAttribute("Style", "min-width: 14%;" & vbCrLf & "                            width: 80%;")
        list.CssClass = "Mandatory"
        __BuildControlCustomerItems(list.Items)
        Return list
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlfileuploadExcel() As FileUpload
        Dim upload As New FileUpload()
        fileuploadExcel = upload
        upload.ApplyStyleSheetSkin(Me)
        upload.ID = "fileuploadExcel"
        CType(upload, IAttributeAccessor).SetAttribute("Style", "margin-left: 5px; width: 93%;")
        Return upload
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnImportFile() As Button
        Dim button As New Button()
        btnImportFile = button
        button.ApplyStyleSheetSkin(Me)
        button.ID = "btnImportFile"
        CType(button, IAttributeAccessor).SetAttribute("class", "NewButton")
        button.AccessKey = "r"
        button.Text = "Show [Alt+R]"
        Return button
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhdnCounterCode() As HtmlInputHidden
        Dim hidden As New HtmlInputHidden()
        hdnCounterCode = hidden
        hidden.TemplateControl = Me
        CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
        hidden.ID = "hdnCounterCode"
        Return hidden
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControldivSheets() As HtmlGenericControl
        Dim div As New HtmlGenericControl("div")
        divSheets = div
        div.TemplateControl = Me
        div.ID = "divSheets"
        CType(div, IAttributeAccessor).SetAttribute("style", "margin-top: -11px;")
        Dim parser As IParserAccessor = div
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
        Return div
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblMessage() As Label
        Dim label As New Label()
        lblMessage = label
        label.TemplateControl = Me
        label.ApplyStyleSheetSkin(Me)
        label.ID = "lblMessage"
        label.Visible = False
        label.Font.Bold = True
        label.ForeColor = System.Drawing.Color.FromArgb(0, 153, 51)
        Return label
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControlGridHeaderStyle(ByVal __ctrl As TableItemStyle)
        __ctrl.Font.Bold = True
        __ctrl.ForeColor = System.Drawing.Color.White
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlgrvExcelData() As GridView
        Dim grid As New GridView()
        grvExcelData = grid
        grid.TemplateControl = Me
        grid.ApplyStyleSheetSkin(Me)
        grid.ID = "grvExcelData"
        Dim gridWidth As New Unit(100.0R, UnitType.Percentage)
        grid.Width = gridWidth
        CType(grid, IAttributeAccessor).SetAttribute("Style", "border: 1px solid #DDD9D9;" & vbCrLf & "                            color: #CCC; margin-top: 1px;")
        grid.CssClass = "CommonTable FS15"
        __BuildControlGridHeaderStyle(grid.HeaderStyle)
        Return grid
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlBtnShow() As HtmlInputButton
        Dim button As New HtmlInputButton()
        BtnShow = button
        button.TemplateControl = Me
        CType(button, IAttributeAccessor).SetAttribute("type", "button")
        button.ID = "BtnShow"
        CType(button, IAttributeAccessor).SetAttribute("style", "display: none;")
        Return button
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhdnSheetName() As HtmlInputHidden
        Dim hidden As New HtmlInputHidden()
        hdnSheetName = hidden
        hidden.TemplateControl = Me
        CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
        hidden.ID = "hdnSheetName"
        Return hidden
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhdnpath() As HtmlInputHidden
        Dim hidden As New HtmlInputHidden()
        hdnpath = hidden
        hidden.TemplateControl = Me
        CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
        hidden.ID = "hdnpath"
        Return hidden
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhdnFileType() As HtmlInputHidden
        Dim hidden As New HtmlInputHidden()
        hdnFileType = hidden
        hidden.TemplateControl = Me
        CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
        hidden.ID = "hdnFileType"
        Return hidden
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhdnImpType() As HtmlInputHidden
        Dim hidden As New HtmlInputHidden()
        hdnImpType = hidden
        hidden.TemplateControl = Me
        CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
        hidden.ID = "hdnImpType"
        Return hidden
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhdnFileName() As HtmlInputHidden
        Dim hidden As New HtmlInputHidden()
        hdnFileName = hidden
        hidden.TemplateControl = Me
        CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
        hidden.ID = "hdnFileName"
        Return hidden
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControlPanelContent(ByVal __ctrl As Control)
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
        Dim counterCode As HtmlInputHidden = __BuildControlhdnCounterCode()
        parser.AddParsedSubObject(counterCode)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
        Dim sheets As HtmlGenericControl = __BuildControldivSheets()
        parser.AddParsedSubObject(sheets)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                <div class=""Clear"">" & vbCrLf & "                </div>" & vbCrLf & "                <div id=""divData"" style=""overflow-y: hidden; overflow-x: auto; height: 80vh;"">" & vbCrLf & "                    <div>" & vbCrLf & "                        "))
        Dim message As Label = __BuildControllblMessage()
        parser.AddParsedSubObject(message)
        parser.AddParsedSubObject(New LiteralControl("<br />" & vbCrLf & "                        "))
        Dim excelData As GridView = __BuildControlgrvExcelData()
        parser.AddParsedSubObject(excelData)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    </div>" & vbCrLf & "                </div>" & vbCrLf & "                "))
        Dim showButton As HtmlInputButton = __BuildControlBtnShow()
        parser.AddParsedSubObject(showButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
        Dim sheetName As HtmlInputHidden = __BuildControlhdnSheetName()
        parser.AddParsedSubObject(sheetName)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
        Dim path As HtmlInputHidden = __BuildControlhdnpath()
        parser.AddParsedSubObject(path)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
        Dim fileType As HtmlInputHidden = __BuildControlhdnFileType()
        parser.AddParsedSubObject(fileType)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
        Dim impType As HtmlInputHidden = __BuildControlhdnImpType()
        parser.AddParsedSubObject(impType)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
        Dim fileName As HtmlInputHidden = __BuildControlhdnFileName()
        parser.AddParsedSubObject(fileName)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlShowTrigger() As AsyncPostBackTrigger
        Dim trigger As New AsyncPostBackTrigger()
        trigger.ControlID = "BtnShow"
        trigger.EventName = "ServerClick"
        Return trigger
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControlPanelTriggers(ByVal __ctrl As UpdatePanelTriggerCollection)
        Dim trigger As AsyncPostBackTrigger = __BuildControlShowTrigger()
        __ctrl.Add(trigger)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlpanel1() As UpdatePanel
        Dim panel As New UpdatePanel()
        panel1 = panel
        panel.ContentTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlPanelContent))
        panel.ID = "panel1"
        __BuildControlPanelTriggers(panel.Triggers)
        Return panel
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnClear() As HtmlButton
        Dim button As New HtmlButton()
        btnClear = button
        button.ID = "btnClear"
        CType(button, IAttributeAccessor).SetAttribute("class", "NewButton")
        CType(button, IAttributeAccessor).SetAttribute("accesskey", "c")
        CType(button, IAttributeAccessor).SetAttribute("style", "height: 30px; width: 100px;")
        Dim parser As IParserAccessor = button
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            Clear [Alt+C]"))
        Return button
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtSave() As HtmlButton
        Dim button As New HtmlButton()
        btSave = button
        button.ID = "btSave"
        CType(button, IAttributeAccessor).SetAttribute("class", "NewButton eventSave")
        CType(button, IAttributeAccessor).SetAttribute("style", "height: 30px;" & vbCrLf & "            width: 100px;")
        Dim parser As IParserAccessor = button
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            Save [Alt+S]"))
        Return button
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlform1() As HtmlForm
        Dim form As New HtmlForm()
        form1 = form
        form.ID = "form1"
        Dim parser As IParserAccessor = form
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
        Dim manager As ScriptManager = __BuildControlScriptManager1()
        parser.AddParsedSubObject(manager)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
        Dim progress As UpdateProgress = __BuildControlupdateProgress1()
        parser.AddParsedSubObject(progress)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
        Dim titleDiv As HtmlGenericControl = __BuildControldivTitle()
        parser.AddParsedSubObject(titleDiv)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3538, 503, True))
        Dim customer As DropDownList = __BuildControlcmbCustomer()
        parser.AddParsedSubObject(customer)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    </td>" & vbCrLf & "                    <td align=""right"" class=""ClsSelFile"">" & vbCrLf & "                        <b>Select Excel File: </b>" & vbCrLf & "                    </td>" & vbCrLf & "                    <td class=""ClsSelFile"">" & vbCrLf & "                        "))
        Dim upload As FileUpload = __BuildControlfileuploadExcel()
        parser.AddParsedSubObject(upload)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    </td>" & vbCrLf & "                    <td class=""ClsSelFile"">" & vbCrLf & "                        "))
        Dim importButton As Button = __BuildControlbtnImportFile()
        parser.AddParsedSubObject(importButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    </td>" & vbCrLf & "                </tr>" & vbCrLf & "            </table>" & vbCrLf & "        </div>" & vbCrLf & "        "))
        Dim panel As UpdatePanel = __BuildControlpanel1()
        parser.AddParsedSubObject(panel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    </div>" & vbCrLf & "    <div id=""divFooterTools"" class=""LGBorder LGShadow"" style=""position: fixed; bottom: -4px;" & vbCrLf & "        left: 0px; background-color: #f1f1f1; width: 100%; padding: 10px; text-align: right;" & vbCrLf & "        box-sizing: border-box;"">" & vbCrLf & "        "))
        Dim clearButton As HtmlButton = __BuildControlbtnClear()
        parser.AddParsedSubObject(clearButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
        Dim saveButton As HtmlButton = __BuildControlbtSave()
        parser.AddParsedSubObject(saveButton)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(4041, 277, True))
        Return form
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As collection_billautomation_aspx)
        InitializeCulture()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & "<html>" & vbCrLf))
        Dim head As HtmlHead = __BuildControlHead()
        parser.AddParsedSubObject(head)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
        Dim form As HtmlForm = __BuildControlform1()
        parser.AddParsedSubObject(form)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
    End Sub

    <DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.SetStringResourcePointer(__stringResource, 0)
        __BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
        Request.ValidateInput()
    End Sub

    <DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        Return -1363052038
    End Function

    <DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub

End Class
End Namespace
