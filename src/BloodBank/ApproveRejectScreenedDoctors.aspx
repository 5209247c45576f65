<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="ApproveRejectScreenedDoctors.aspx.vb" Inherits="BloodBank_ApproveRejectScreenedDoctors" enableSessionState="True" %>

<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>Blood Bank :: Donor Screened Approval - Dr. </title>
    <link rel="shortcut icon" href="../Img/favicon.ico" />
    <link href="../css/EMRStyle.css" rel="stylesheet" type="text/css" />
    <link href="../css/StatusMenuCss/StatusMenu.css" rel="stylesheet" type="text/css" />
    <link href="../CSS/EMRPatientRecord.css" rel="stylesheet" type="text/css" />
    <link href="../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css" rel="stylesheet" />
    <link href="../node_modules/jquery-ui/dist/themes/base/jquery-ui.min.css" rel="stylesheet" />
    <script src="../node_modules/jquery/dist/jquery.min.js" type="text/javascript"></script>
    <script src="../node_modules/jquery-ui/dist/jquery-ui.min.js" type="text/javascript"></script>
    <script src="ApproveRejectScreenedDoctors.js" type="text/javascript"></script>

    <style type="text/css">
        #pnlSearchPopup {
            display: block;
        }

        #divRegCaltxtInstallAdd {
            left: 1100px !important;
        }

        .imgClass {
            vertical-align: middle;
            cursor: pointer;
        }

        .imgClass1:hover {
            top: 0px !important;
        }

        .imgClass1 {
            left: 2px;
        }

        .MedicationSpan {
            font-family: verdana;
        }

        .style1 {
            width: 100%;
        }

        .RightPop {
            right: 390px;
        }

        .ui-spinner {
            border: 0;
            margin: 0;
        }

            .ui-spinner input {
                right: 0;
                width: 100%;
                -webkit-box-sizing: border-box;
                -moz-box-sizing: border-box;
                box-sizing: border-box;
            }

        AppsearchHead {
            font-family: Calibri;
            font-weight: bolder;
        }

        /* Chrome, Safari, Edge, Opera */
        input::-webkit-outer-spin-button,
        input::-webkit-inner-spin-button {
            display: none;
        }

        /* Firefox */
        input[type=Number] {
            -moz-appearance: textfield;
        }

        .SpanCbliststyle {
            box-sizing: border-box;
            transition: background-color 300ms, color 300ms;
            display: inline-block;
            width: 2rem;
            height: 2rem;
            line-height: 2;
            padding: 0 0.5rem;
            border-radius: 0.25rem;
            cursor: pointer;
            user-select: none;
            backface-visibility: hidden;
            vertical-align: middle;
            margin: auto;
            color: #697882;
            background-color: #f0f4f5;
        }

        .SpanCbliststyle1 {
            box-sizing: border-box;
            transition: background-color 300ms, color 300ms;
            display: inline-block;
            width: 2rem;
            height: 2rem;
            line-height: 2;
            padding: 0 0.5rem;
            border-radius: 0.25rem;
            cursor: pointer;
            user-select: none;
            backface-visibility: hidden;
            vertical-align: middle;
            margin: auto;
            color: white;
            background-color: rgb(37, 178, 188);
        }

        .Mandatory {
            background: rgba(35, 89, 163, 0.1);
        }

        .spanclass {
            background: green;
            padding: 2px;
            text-align: center;
            color: white;
            font-size: 11px;
            border-radius: 10px;
            position: fixed;
            margin-left: 25px;
        }
    </style>
</head>
<body>
    <div id="divPatientTitle" runat="server" class="TitleDisplay">
        Approve/Reject Screened Donors by Doctors
    </div>
    <form id="form1" runat="server">
        <asp:scriptmanager id="ScriptManager1" runat="server">
        </asp:scriptmanager>
        <div id="Main" style="width: 92%; margin-left: 5%;">
            <div class="Clear">
            </div>


            <div>
                <asp:UpdatePanel runat="server" ID="UPDpanel">
                    <ContentTemplate>
                        <div class="row">
                            <div class="col-12 p-1">
                                <div id="PateintDetailsBlock">
                                    <div id="Div4" class="C33 LayoutDivSmall" style="text-align: center;">
                                        <div class="LayoutDivImg" style="display: inline-block;">
                                            <asp:UpdatePanel ID="UpdPanel2" runat="server">
                                                <ContentTemplate>
                                                    <div class="LayoutDivImgNewSub">
                                                        <img runat="server" src="../Img/nophoto.png" id="imgPhoto" class="LGShadow LGBorder"
                                                            style="padding: 4px; border-color: rgb(168, 168, 168); height: 70px;" />
                                                </div>
                                            </ContentTemplate>
                                                <Triggers>
                                                    <asp:AsyncPostBackTrigger ControlID="btnCloseImgUpload" EventName="ServerClick" />
                                                </Triggers>
                                            </asp:UpdatePanel>
                                        
                                        <asp:Repeater runat="server" ID="rptScreenedDetailsPending">
                                            <HeaderTemplate>
                                                <table id="tblPending" style="z-index: 0; table-layout: fixed /*margin-left: 40px;
                                                    */" width="100%" border="0" cellspacing="0" cellpadding="5" class="TableData FS11 TableDataHover  ">
                                                    <thead>
                                                        <tr align="center" class="TableHead">
                                                            <th style="padding: 5px;">
                                                                Sl#
                                                            </th>
                                                            <th style="padding: 5px; width: 5%;" align="left">
                                                                Screening Code
                                                            </th>
                                                            <th style="padding: 5px; width: 5%;" align="left">
                                                                Donor Type
                                                            </th>
                                                            <th style="padding: 5px; width: 5%;" align="center">
                                                                Donor ID
                                                            </th>
                                                            <th style="padding: 5px; width: 8%;" align="left">
                                                                Donor Name
                                                            </th>
                                                            <th style="padding: 5px; width: 5%;" align="center">
                                                                Blood Group
                                                            </th>
                                                            <th align="left" style='<%#IIf(Request("Mode")="N","Display:none","padding: 5px; width: 5%;") %>'>
                                                                 Max. Blood Drawn
                                                            </th>
                                                            <th style="padding: 5px; width: 8%;" align="center">
                                                                Haemoglobin
                                                            </th>
                                                            <th style="padding: 5px; width: 8%;" align="left">
                                                                Back/Front types
                                                            </th>
                                                            <th style="padding: 5px; width: 8%;" align="left">
                                                                Diagonise
                                                            </th>
                                                            <th style="padding: 5px; width: 8%;" align="left">
                                                                Physical Examination
                                                            </th>
                                                            <th style="padding: 5px; width: 8%;" align="left">
                                                                Lab Technician
                                                            </th>
                                                            <th style="padding: 5px; width: 30%;" align="left">
                                                                Recommendation
                                                            </th>
                                                            <th align="left" style="padding: 5px; width: 10%;">
                                                                Reason
                                                            </th>
                                                        </tr>
                                                    </thead>
                                            </HeaderTemplate>
                                            <ItemTemplate>
                                                <tr id='<%#"SelectedRow" & Container.DataItem("ScreeningCode") %>' class="TableData"
                                                    style="height: 30px;">
                                                    <td style="width: 2%; padding: 5px;" align="center">
                                                        <%#Container.DataItem("SLNO") %>
                                                        <input type="hidden" id="hidSLno" runat="server" value='<%#Container.DataItem("SLNO")%>' />
                                                    </td>
                                                    <td style="width: 5%; padding: 5px;" align="center">
                                                        <%#Container.DataItem("ScreeningCode")%>
                                                        <input id="hidScreeningCode" type="hidden" runat="server" value='<%#Container.DataItem("ScreeningCode")%>' />
                                                    </td>
                                                    <td style="width: 5%; padding: 5px;" align="left">
                                                        <%#Container.DataItem("DonorType")%>
                                                    </td>
                                                    <td style="width: 5%; padding: 5px;" align="center">
                                                        <%#Container.DataItem("DonorID")%>
                                                    </td>
                                                    <td style="width: 8%; padding: 5px;" align="left">
                                                        <%#Container.DataItem("DonorName")%>
                                                    </td>
                                                    <td style="width: 5%; padding: 5px;" align="center">
                                                        <%#Container.DataItem("BloodGroup")%>
                                                    </td>
                                                    <td align="left" style='<%#IIf(Request("Mode")="N","Display:none","width: 5%; padding: 5px; padding-right: 2%;") %>'>
                                                        <%#Math.Round(Container.DataItem("MaxBloodDrawn"))%>
                                                    </td>
                                                    <td style="width: 8%; padding: 5px; padding-right: 2%;" align="center">
                                                        <%#Math.Round(Container.DataItem("Hemo"),0)%>
                                                    </td>
                                                    <td style="width: 8%; padding: 5px;" align="left">
                                                        <%#Container.DataItem("BFtypes")%>
                                                    </td>
                                                    <td style="width: 8%; padding: 5px;" align="left">
                                                        <%#Container.DataItem("Diagonise")%>
                                                    </td>
                                                    <td style="width: 10%; padding: 5px;" align="left">
                                                        <textarea rows="2" class="AppSearchText Mandatory" id="txtRemarks" style="width: 85%"
                                                            placeholder="" runat="server"></textarea>
                                                    </td>
                                                    <td style="width: 8%; padding: 5px;" align="left">
                                                        <%#Container.DataItem("LabTechnician")%>
                                                    </td>
                                                    <td style="width: 30%; padding: 5px;" align="left">
                                                        <div id="Div2" runat="server" class='<%# IIf(Container.DataItem("BST_RECSTATUS") <> "Y","spanclass","") %>' style='<%#IIf(Request("Mode")="N","Display:none","") %>'>
                                                            <%#Container.DataItem("BleedingRecommendation")%>
                                                        </div>
                                                        <asp:DropDownList ID="DRPstatus" CssClass="Mandatory"
                                                            runat="server" name="cmbDonorType" size="1" style='<%#IIf(Request("Mode")<>"N","Display:none","width:100%")%>'>
                                                            <asp:ListItem Value="P">Pending</asp:ListItem>
                                                            <asp:ListItem Value="A">Recommended</asp:ListItem>
                                                            <asp:ListItem Value="R">Not Recommended</asp:ListItem>
                                                        </asp:DropDownList>
                                                    </td>
                                                    <td>
                                                         <asp:DropDownList ID="DRPapprovalstatus" runat="server"
                                                            style='<%#IIf(Request("Mode")="N","Display:none","width:87%") %>'>
                                                            <asp:ListItem Value="" Text="--Select--" />
                                                            <asp:ListItem Value="Pending" Text="Pending" />
                                                            <asp:ListItem Value="Approved" Text="Approved" />
                                                            <asp:ListItem Value="Rejected" Text="Rejected" />
                                                        </asp:DropDownList>
                                                        <input type="text" id="txtReason" disabled="true" runat="server" name="txtReason"
                                                            placeholder="If not recommended, specify reason" autocomplete="off" maxlength="100"
                                                            class="NewText Mandatory"
                                                            style='<%#IIf(Request("Mode")<>"N","Display:none","width:87%")%>' />
                                                        <input id="hidSelectedStatus" type="hidden" runat="server" />
                                                    </td>
                                                </tr>
                                            </ItemTemplate>
                                            <FooterTemplate>
                                                </table>
                                            </FooterTemplate>
                                        </asp:Repeater>
                                        <asp:Repeater runat="server" ID="rptScreenedDetailsApproved">
                                            <HeaderTemplate>
                                                <table id="tblApprovedlist" style="z-index: 0; table-layout: fixed" width="100%"
                                                    border="0" cellspacing="0" cellpadding="5" class="TableData FS11 TableDataHover ">
                                                    <thead style="width: 100%;">
                                                        <tr align="center" class="TableHead">
                                                            <th align="left" style="padding: 5px; width: 2%;">
                                                                Sl#
                                                            </th>
                                                            <th style="padding: 5px; width: 8%;" align="center">
                                                                Screening Code
                                                            </th>
                                                            <th style="padding: 5px; width: 6%;" align="left">
                                                                Donor Type
                                                            </th>
                                                            <th style="padding: 5px; width: 8%;" align="center">
                                                                Donor ID
                                                            </th>
                                                            <th style="padding: 5px; width: 8%;" align="left">
                                                                Donor Name
                                                            </th>
                                                            <th style="padding: 5px; width: 8%;" align="center">
                                                                Blood Group
                                                            </th>
                                                            <th align="center" style='<%#IIf(Request("Mode")="N","Display:none","padding: 5px; width: 8%;") %>'>
                                                                 Max. Blood Drawn
                                                            </th>
                                                            <th style="padding: 5px; width: 8%;" align="center">
                                                                Haemoglobin
                                                            </th>
                                                            <th style="padding: 5px; width: 8%;" align="left">
                                                                Back/Front types
                                                            </th>
                                                            <th style="padding: 5px; width: 8%;" align="left">
                                                                Diagonise
                                                            </th>
                                                            <th style="padding: 5px; width: 8%;" align="left">
                                                                Physical Examination
                                                            </th>
                                                            <th style="padding: 5px; width: 8%;" align="left">
                                                                Lab Technician
                                                            </th>
                                                            <th style="padding: 5px; width: 10%; white-space: normal" align="left">
                                                                Technician Recommendation
                                                            </th>
                                                            <th align="left" style="padding: 5px; width: 10%;">
                                                                Status
                                                            </th>
                                                        </tr>
                                                    </thead>
                                            </HeaderTemplate>
                                            <ItemTemplate>
                                                <tr class="TableData" style="height: 30px;">
                                                    <td align="left" style="padding: 5px; width: 2%;">
                                                        <%#Container.DataItem("SLNO") %>
                                                        <input type="hidden" id="hidSLno" runat="server" value='<%#Container.DataItem("SLNO")%>' />
                                                    </td>
                                                    <td style="width: 8%; padding: 5px;" align="center">
                                                        <%#Container.DataItem("ScreeningCode")%>
                                                    </td>
                                                    <td style="width: 6%; padding: 5px;" align="left">
                                                        <%#Container.DataItem("DonorType")%>
                                                    </td>
                                                    <td style="width: 8%; padding: 5px;" align="center">
                                                        <%#Container.DataItem("DonorID")%>
                                                    </td>
                                                    <td style="width: 8%; padding: 5px;" align="left">
                                                        <%#Container.DataItem("DonorName")%>
                                                    </td>
                                                    <td style="width: 8%; padding: 5px;" align="center">
                                                        <%#Container.DataItem("BloodGroup")%>
                                                    </td>
                                                    <td align="center" style='<%#IIf(Request("Mode")="N","Display:none","width: 8%; padding: 5px;") %>'>
                                                        <%#Math.Round(Container.DataItem("MaxBloodDrawn"))%>
                                                    </td>
                                                    <td style="width: 8%; padding: 5px;" align="center">
                                                        <%#Math.Round(Container.DataItem("Hemo"),0)%>
                                                    </td>
                                                    <td style="width: 8%; padding: 5px;" align="left">
                                                        <%#Container.DataItem("BFtypes")%>
                                                    </td>
                                                    <td style="width: 8%; padding: 5px;" align="left">
                                                        <%#Container.DataItem("Diagonise")%>
                                                    </td>
                                                    <td style="width: 10%; padding: 5px;" align="left">
                                                        <textarea rows="2" class="AppSearchText" id="txtRemarks" style="width: 85%" placeholder=""
                                                            disabled="true" runat="server"><%#Container.DataItem("Bsc_Examremarks")%></textarea>
                                                    </td>
                                                    <td style="width: 8%; padding: 5px;" align="left">
                                                        <%#Container.DataItem("LabTechnician")%>
                                                    </td>
                                                    <td style="width: 10%; padding: 5px; white-space: normal" align="left">
                                                        <div runat="server" class='<%# IIf(Container.DataItem("BST_RECSTATUS") <> "Y","spanclass","") %>'>
                                                            <%#Container.DataItem("BleedingRecommendation")%>
                                                        </div>
                                                    </td>
                                                    <td style="width: 10%; padding: 5px;" align="left">
                                                        <label style="color: Green;" id="LBLstatus" runat="server">
                                                            <%#"Approved by " & Container.DataItem("DOC_NAME")%>,<%#Container.DataItem("DPC_DESC")%></label></td>
                                                </tr>
                                            </ItemTemplate>
                                            <FooterTemplate>
                                                </table>
                                            </FooterTemplate>
                                        </asp:Repeater>
                                        <asp:Repeater runat="server" ID="rptScreenedDetailsRejected">
                                            <HeaderTemplate>
                                                <table id="tblRejected" style="table-layout: fixed;" width="100%" border="0" cellspacing="0"
                                                    cellpadding="5" class="TableData FS11 TableDataHover  ">
                                                    <thead>
                                                        <tr align="center" class="TableHead">
                                                            <th align="left" style="padding: 5px; width: 2%;">
                                                                Sl#
                                                            </th>
                                                            <th style="padding: 5px; width: 8%;" align="left">
                                                                Screening Code
                                                            </th>
                                                            <th style="padding: 5px; width: 8%;" align="left">
                                                                Donor Type
                                                            </th>
                                                            <th style="padding: 5px; width: 8%;" align="center">
                                                                Donor ID
                                                            </th>
                                                            <th style="padding: 5px; width: 8%;" align="left">
                                                                Donor Name
                                                            </th>
                                                            <th style="padding: 5px; width: 8%;" align="center">
                                                                Blood Group
                                                            </th>
                                                            <th align="center" style='<%#IIf(Request("Mode")="N","Display:none","padding: 5px; width: 8%;") %>'>
                                                                Max. Blood Drawn
                                                            </th>
                                                            <th style="padding: 5px; width: 8%;" align="center">
                                                                Haemoglobin
                                                            </th>
                                                            <th style="padding: 5px; width: 8%;" align="left">
                                                                Back/Front types
                                                            </th>
                                                            <th style="padding: 5px; width: 8%;" align="left">
                                                                Diagonise
                                                            </th>
                                                            <th style="padding: 5px; width: 8%;" align="left">
                                                                Physical Examination
                                                            </th>
                                                            <th style="padding: 5px; width: 8%;" align="left">
                                                                Lab Technician
                                                            </th>
                                                            <th style="padding: 5px; width: 10%;" align="left">
                                                                Technician Recommendation
                                                            </th>
                                                            <th style="padding: 5px; width: 10%;" align="left">
                                                                Status
                                                            </th>
                                                        </tr>
                                                    </thead>
                                            </HeaderTemplate>
                                            <ItemTemplate>
                                                <tr class="TableData" style="height: 30px;">
                                                    <td style="padding: 5px; width: 2%;" align="left">
                                                        <%#Container.DataItem("SLNO") %>
                                                        <input type="hidden" id="hidSLno" runat="server" value='<%#Container.DataItem("SLNO")%>' />
                                                    </td>
                                                    <td style="width: 8%; padding: 5px;" align="center">
                                                        <%#Container.DataItem("ScreeningCode")%>
                                                    </td>
                                                    <td style="width: 8%; padding: 5px;" align="left">
                                                        <%#Container.DataItem("DonorType")%>
                                                    </td>
                                                    <td style="width: 8%; padding: 5px;" align="center">
                                                        <%#Container.DataItem("DonorID")%>
                                                    </td>
                                                    <td style="width: 8%; padding: 5px;" align="left">
                                                        <%#Container.DataItem("DonorName")%>
                                                    </td>
                                                    <td style="width: 8%; padding: 5px;" align="center">
                                                        <%#Container.DataItem("BloodGroup")%>
                                                    </td>
                                                    <td align="center" style='<%#IIf(Request("Mode")="N","Display:none","width: 8%; padding: 5px;") %>'>
                                                        <%#Math.Round(Container.DataItem("MaxBloodDrawn"))%>
                                                    </td>
                                                    <td style="width: 8%; padding: 5px;" align="center">
                                                        <%#Math.Round(Container.DataItem("Hemo"),0)%>
                                                    </td>
                                                    <td style="width: 8%; padding: 5px;" align="left">
                                                        <%#Container.DataItem("BFtypes")%>
                                                    </td>
                                                    <td style="width: 8%; padding: 5px;" align="left">
                                                        <%#Container.DataItem("Diagonise")%>
                                                    </td>
                                                    <td style="width: 10%; padding: 5px;" align="left">
                                                        <textarea rows="2" class="AppSearchText" id="txtRemarks" style="width: 85%" placeholder=""
                                                            disabled="true" runat="server"><%#Container.DataItem("Bsc_Examremarks")%></textarea>
                                                    </td>
                                                    <td style="width: 8%; padding: 5px;" align="left">
                                                        <%#Container.DataItem("LabTechnician")%>
                                                    </td>
                                                    <td style="width: 10%; padding: 5px;" align="left">
                                                        <div id="Div1" runat="server" class='<%# IIf(Container.DataItem("BST_RECSTATUS") <> "Y","spanclass","") %>'>
                                                            <%#Container.DataItem("BleedingRecommendation")%>
                                                        </div>
                                                    </td>
                                                    <td style="width: 10%; padding: 5px;" align="left">
                                                        <label style="color: Red;" id="LBLstatus" runat="server">
                                                            <%#"Rejected by " & Container.DataItem("DOC_NAME")%>,<%#Container.DataItem("DPC_DESC")%></label></td>
                                                </tr>
                                            </ItemTemplate>
                                            <FooterTemplate>
                                                </table>
                                            </FooterTemplate>
                                        </asp:Repeater>
                                                <div style="width: 100%; height: 100%; box-sizing: border-box;">
                                        <asp:Panel runat="server" ID="PNLdr">
                                            <asp:Label runat="server" ID="LBLdoctors" Style="margin-right: 1px;">Doctor</asp:Label>
                                            <asp:DropDownList runat="server" ID="DRPdoctors">
                                            </asp:DropDownList>
                                            <asp:LinkButton runat="server" ID="LNKapproveAll" Style="margin-left: 10px; text-decoration: underline;
                                                color: Green;">Approve All</asp:LinkButton>
                                            <asp:LinkButton runat="server" ID="LNKrejectAll" Style="margin-left: 10px; text-decoration: underline;
                                                color: Red;">Reject All</asp:LinkButton>
                                            <asp:LinkButton runat="server" ID="LNKresetAll" Style="margin-left: 10px; text-decoration: underline;
                                                color: Navy;">Reset All</asp:LinkButton>
                                        </asp:Panel>
                                                </div>
                                            </div>
                                        </div>
                                    </div>
                                    <div class="Clear">
                                    </div>
                                    <div class="paddingTop15">
                                        <div class="LayoutDiv9 Clear">
                                        </div>
                                        <div class="LayoutDiv2" style="text-align: center;">
                            <asp:Button ID="btnRegistration" runat="server" class="NewButton"
                                ToolTip="Click to save" AccessKey="S" OnClientClick="return(validateDr());" Style="height: 35px; width: 84px;"
                                Text="Save [Alt+S]" />
                            <input type="button" id="btnRegClose" runat="server" accesskey="O" title="Click to close"
                                class="NewButton" value="Close [Alt+O]" style="height: 35px; width: 92px;" />
                        </div>
                    </div>
                </ContentTemplate>
                </asp:UpdatePanel>
        </div>
    </div>
    <input type="submit" class="NewButton" id="btnCloseImgUpload" runat="server" value="Back" style="display: none; right: 3%; position: absolute; margin-top: 6px" />
    <iframe id="divPhotoCapture" style="padding: 0px 0px 0px 0px; display: none;"></iframe>
    </form>
</body>
</html>
