<%@ Page Language="VB" AutoEventWireup="false"
    CodeFile="BillAutomation.aspx.vb" Inherits="Collection_BillAutomation" %>

<!DOCTYPE html>
<html>
<head runat="server">
    <title>Bill Automation</title>
    <link href="../css/EMRStyle.css" rel="stylesheet" type="text/css" />
    <link href="../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css" rel="stylesheet" />
    <link href="../css/EMRPatientRecord.css" rel="stylesheet" type="text/css" />
    <script src="../jqueryui/js/jquery-1.12.4.min.js" type="text/javascript"></script>
    <script src="../jqueryui/js/jquery-ui-1.10.5.js" type="text/javascript"></script>
    <script src="../js/Common.js" type="text/javascript"></script>
    <link href="../CSS/jquery-DT-pagination.css" rel="stylesheet" type="text/css" />

    

    <style type="text/css">
        body
        {
            font-size: 12px;
        }
       
        .divheader
        {
            height: 30px;
            margin-bottom:1px;
        }
        tr
        {
            height: 1%;
        }
        input[type=text] , input[type=date]
        {
            height: 20px;
            padding-left:5px;
        }
        select
        {
            height: 25px;
            padding-left:5px;
            margin-left:5px;
        }
        label {
    font-family: Calibri;
    white-space: nowrap;
}

    </style>
    <script type="text/javascript">
        var sMhCode;
        function PostJson(method, data, done) {
            $.ajax({ type: 'POST', url: 'BillAutomation.aspx/' + method, data: JSON.stringify(data), contentType: 'application/json',
                success: function (r) { done(r.d); } });
        }
        // The counter dialog, when the session holds no counter
        function SelectCounter(sHospital) {
            sMhCode = sHospital;
            PostJson('SelectCounter', { sMhCode: sHospital }, function (html) {
                $('<div id="divCounter">').html(html).dialog({ title: 'Select Counter', modal: true, buttons: { OK: SetCounter } });
            });
        }
        function SetCounter() {
            var counter = $('#ddlCounter option:selected');
            PostJson('SetSessionValues', { CCodetext: counter.text(), CCode: counter.val(), HCode: $('#ddlclinic').val() || sMhCode }, function () {
                $('#hdnCounterCode').val(counter.val());
                $('#divCounter').dialog('close');
            });
        }
        $(document).on('change', '#ddlclinic', function () {
            PostJson('SelectCounter', { sMhCode: this.value }, function (html) {
                $('#ddlCounter').html($('<div>').html(html).find('#ddlCounter').html());
            });
        });
        $(document).on('click', '#btnDialogClose', function () { $('#divCounter').dialog('close'); });
        // A sheet tab loads its sheet through BtnShow and stays marked
        function MarkSheet(sheet) {
            $('#divSheets li').removeClass('SelectedSheet').filter('[data-Name="' + sheet + '"]').addClass('SelectedSheet');
        }
        $(document).on('click', '#divSheets li', function () {
            MarkSheet($(this).attr('data-Name'));
            $('#hdnSheetName').val('[' + $(this).attr('data-Name') + ']');
            $('#BtnShow').click();
        });
        $(function () { Sys.WebForms.PageRequestManager.getInstance().add_endRequest(function () { MarkSheet($('#hdnSheetName').val().slice(1, -1)); }); });
        function setHeightWithData() {
            $('#divData').height($(window).height() - $('#divData').offset().top - $('#divFooterTools').outerHeight());
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server">
    </asp:ScriptManager>
    <asp:UpdateProgress ID="updateProgress1" runat="server">
        <ProgressTemplate>
            <div class="divLoadStatus" style="top: 40px">
                Working...Please Wait...</div>
        </ProgressTemplate>
    </asp:UpdateProgress>
    <div id="divTitle" runat="server" class="TitleDisplay" style="display: none;">
        Bill Automation</div>
    <!--Start of New Screen Layout-->
    <div class="MainContent">
        <div id="divPragma">
            <table style="width: 98.6%">
                <tr>
                    <td class="gridsearchboxLeft">
                        <b>Customer:</b>
                    </td>
                    <td class="SearchBoxesMiddle">
                        <asp:DropDownList ID="cmbCustomer" runat="server" Style="min-width: 14%;
                            width: 80%;" CssClass="Mandatory">
                            <asp:ListItem Value="" Text="--Select--"></asp:ListItem>
                        </asp:DropDownList>
                    </td>
                    <td align="right" class="ClsSelFile">
                        <b>Select Excel File: </b>
                    </td>
                    <td class="ClsSelFile">
                        <asp:FileUpload ID="fileuploadExcel" runat="server" Style="margin-left: 5px; width: 93%;" />
                    </td>
                    <td class="ClsSelFile">
                        <asp:Button class="NewButton" ID="btnImportFile" runat="server" AccessKey="r" Text="Show [Alt+R]" />
                    </td>
                </tr>
            </table>
        </div>
        <asp:UpdatePanel ID="panel1" runat="server">
            <ContentTemplate>
                <input id="hdnCounterCode" type="hidden" runat="server" />
                <div id="divSheets" runat="server" style="margin-top: -11px;">
                </div>
                <div class="Clear">
                </div>
                <div id="divData" style="overflow-y: hidden; overflow-x: auto; height: 80vh;">
                    <div>
                        <asp:Label ID="lblMessage" runat="server" Visible="false" Font-Bold="true" ForeColor="#009933"></asp:Label><br />
                        <asp:GridView ID="grvExcelData" runat="server" Width="100%" Style="border: 1px solid #DDD9D9;
                            color: #CCC; margin-top: 1px;" CssClass="CommonTable FS15">
                            <HeaderStyle Font-Bold="true" ForeColor="White" />
                        </asp:GridView>
                    </div>
                </div>
                <input type="button" id="BtnShow" runat="server" style="display: none;" />
                <input type="hidden" id="hdnSheetName" runat="server" />
                <input type="hidden" id="hdnpath" runat="server" />
                <input type="hidden" id="hdnFileType" runat="server" />
                <input type="hidden" id="hdnImpType" runat="server" />
                <input type="hidden" id="hdnFileName" runat="server" />
            </ContentTemplate>
            <Triggers>
                <asp:AsyncPostBackTrigger ControlID="BtnShow" EventName="ServerClick"></asp:AsyncPostBackTrigger>
            </Triggers>
        </asp:UpdatePanel>
    </div>
    <div id="divFooterTools" class="LGBorder LGShadow" style="position: fixed; bottom: -4px;
        left: 0px; background-color: #f1f1f1; width: 100%; padding: 10px; text-align: right;
        box-sizing: border-box;">
        <button id="btnClear" runat="server" class="NewButton" accesskey="c" style="height: 30px; width: 100px;">
            Clear [Alt+C]</button>
        <button id="btSave" runat="server" class="NewButton eventSave" style="height: 30px;
            width: 100px;">
            Save [Alt+S]</button>
    </div>
    </form>
</body>
</html>
