<%@ Page Language="VB" AutoEventWireup="false" CodeFile="testad.aspx.vb" Inherits="admin_securitygroups_testad" ViewStateEncryptionMode="Always" %>
<%@ Register Assembly="Telerik.Web.UI" Namespace="Telerik.Web.UI" TagPrefix="telerik" %>

<!DOCTYPE html>

<html xmlns="http://www.w3.org/1999/xhtml">
<head id="Head1" runat="server">
    <link href="~/App_Themes/stylesheet-8000.css" rel="stylesheet" type="text/css" />
<script type="text/javascript" src="/App_JScript/jquery-3.4.1.min.js"></script>
<script type="text/javascript" src="/App_JScript/cs_library-8806.min.js"></script>
    <title></title>
    <asp:Literal ID="litHead" runat="server"></asp:Literal>
    <telerik:RadCodeBlock ID="RadCodeBlock1" runat="server">

    <script type="text/javascript">
        
        //<![CDATA[
    function searchButtonClicked() {
        var list = $find("<%= SecurityGroupListBox.ClientID %>");
            var items = list.get_items();
            items.clear();
            return true;
        }
    
    function doSomething() {
        listBox1 = $find("<%= SecurityGroupListBox.ClientID %>");
        }

    //]]>
    </script>
                
        </telerik:RadCodeBlock>
</head>
<body>
<form id="form1" runat="server">
    <telerik:RadScriptManager ID="RadScriptManager1" AsyncPostBackTimeout="3600" runat="server">
    </telerik:RadScriptManager>
    <telerik:RadAjaxManager ID="RadAjaxManager1" AsyncPostBackTimeout="3600" runat="server">
        <AjaxSettings>
            <telerik:AjaxSetting AjaxControlID="SearchButton">
                <UpdatedControls>
                    <telerik:AjaxUpdatedControl ControlID="MainPanel" LoadingPanelID="RadAjaxLoadingPanel1" />
                </UpdatedControls>
            </telerik:AjaxSetting>
            <telerik:AjaxSetting AjaxControlID="EnumerateButton">
                <UpdatedControls>
                    <telerik:AjaxUpdatedControl ControlID="RadAjaxPanel1" 
                        LoadingPanelID="RadAjaxLoadingPanel1" />
                    <telerik:AjaxUpdatedControl ControlID="RadAjaxPanel2"/>
                    <telerik:AjaxUpdatedControl ControlID="Password" UpdatePanelRenderMode="Inline" />
                </UpdatedControls>
            </telerik:AjaxSetting>
            <telerik:AjaxSetting AjaxControlID="ClearButton">
                <UpdatedControls>
                    <telerik:AjaxUpdatedControl ControlID="MainPanel" />
                </UpdatedControls>
            </telerik:AjaxSetting>
           <telerik:AjaxSetting AjaxControlID="SecurityGroupListBox">
                <UpdatedControls>
                    <telerik:AjaxUpdatedControl ControlID="StatusLabel" />
                    <telerik:AjaxUpdatedControl ControlID="DebugLabel" />
                    <telerik:AjaxUpdatedControl ControlID="RadAjaxPanel1" LoadingPanelID="RadAjaxLoadingPanel1" />
                </UpdatedControls>
            </telerik:AjaxSetting>
        </AjaxSettings>
    </telerik:RadAjaxManager>
<div id="outerPageContainer" class="outerPageContainer">
        <telerik:RadAjaxPanel ID="MainPanel" runat="server" Width="100%" Height="100%" CssClass="mainPanel">
        <div id="innerPageContainer" class="innerPageContainer" style="overflow: visible;">
            <div id="paddingContainer" class="paddingContainer">
            <!-- Beginning of page content -->

            <div id="pageContainer" class="pageContainer" >
			    <div class="title"><asp:Image 
                        ID="Image2" runat="server" 
                        ImageUrl="~/images/black-active-directory-16.png" ImageAlign="Baseline" />&nbsp;Active Directory Security Groups Debug Screen</div> 
                <div class="line" style="width: 400px;"></div>
                This page will allow you test querying the membership of An Active Directory Security Group, and provide additional debug information during the process.
                <br /><br />
                To use this feature you will need to first search for the appropriate Security Group. When you click on a Security Group in the search results, it will attempt to enumerate all the members for you.<br /><br />

        <telerik:RadTabStrip ID="RadTabStrip1" runat="server" 
                    Orientation="HorizontalTop" Width="1042px" SelectedIndex="0" 
                    MultiPageID="RadMultiPage1" Skin="Metro" CausesValidation="False">
        <Tabs>
            <telerik:RadTab Text="Security Group Details">
            </telerik:RadTab>
        </Tabs>
    </telerik:RadTabStrip>
        <!-- no spaces between the tab strip and multipage, in order to remove unnecessary whitespace -->
        <telerik:RadMultiPage ID="RadMultiPage1" runat="server" 
                    SelectedIndex="0" Width="1040px" CssClass="multiPage">

            <!-- Beginning of Security Group Tab -->
            <telerik:RadPageView ID="SecurityGroupDetailsPage" 
                runat="server">
            <div style="padding: 15px;">
            
                Please use the search feature below to search for an Active Directory Security Group.
                <br /><br />
                     <table cellpadding="0" cellspacing="0" style="position: relative;">
                    <tr><td>
                    <table cellpadding="0" cellspacing="0" style="position: relative;">
                            <tr>
                                <td style="height: 25px; width: 150px;"><asp:Label ID="SecurityGroupLabel" 
                                        runat="server" Text="Security Group Name"></asp:Label><span class="requiredField">*</span></td>
                                <td style="height: 25px;">
                                <asp:TextBox ID="SecurityGroupName" runat="server" Width="450px" MaxLength="255" onkeydown="if (event.keyCode == 13) { document.getElementById('SearchButton').click(); return false; }"></asp:TextBox>
                                <asp:ImageButton ID="SearchButton" runat="server" 
                                        ImageUrl="/images/search.gif" ImageAlign="AbsMiddle" 
                                        OnClientClick="return searchButtonClicked();" CausesValidation="False" 
                                        style="margin-top: -3px;" />
                                </td>
                            </tr>
                            <tr>
                                <td>AD Domain <span class="requiredField">*</span></td>
                                <td><telerik:RadComboBox ID="ADDomainComboBox" 
                                        runat="server" Skin="Metro" Width="453px" AutoPostBack="True" 
                                        CausesValidation="False">
                                    </telerik:RadComboBox></td>
                            </tr>
                            <tr>
                                <td style="vertical-align: top; height: 30px; width: 150px;">LDAP Filter :</td>
                                <td>
                                    <asp:TextBox ID="ADDomainLDAP" runat="server" 
                                        Width="450px" MaxLength="100"></asp:TextBox> <asp:ImageButton ID="HelpButton" 
                                        runat="server" ImageUrl="~/images/black-information-16.png" 
                                        ImageAlign="TextTop" Width="16px" Height="16px" CausesValidation="False" 
                                        OnClientClick="return LDPAPHelp();" />
                                </td>
                            </tr>
                        </table>
                    </td>
                    </tr>
                    <tr><td>
                    <div style="float: left; padding-bottom: 5px;">Security Groups Search Results</div>
                    <div style="float: left; width: 16px; margin-left: 8px;"><telerik:RadAjaxLoadingPanel ID="RadAjaxLoadingPanel1" runat="server" IsSticky="True"><asp:Image 
                            ID="loadingImage1" runat="server" 
                            ImageUrl="~/images/loading.gif" /></telerik:RadAjaxLoadingPanel></div>
                    <div style="padding-left: 410px; padding-bottom: 5px;">Debug Information</div>
                    </td></tr>
                    <tr><td>
                        <table cellpadding="0" cellspacing="0" style="position: relative; width: 100%; height: 100%;">
                            <tr>
                                <td valign="top">
                                    <telerik:RadAjaxPanel ID="RadAjaxPanel1" 
                                        runat="server">
                                        <telerik:RadListBox ID="SecurityGroupListBox" 
                                            runat="server" Height="300px" 
                                            Width="400px" Skin="Metro" SelectionMode="Single" Sort="Ascending" 
                                            AutoPostBack="true" OnClientSelectedIndexChanged="doSomething">
                                        </telerik:RadListBox> 
                                    </telerik:RadAjaxPanel>
                                </td>
                                <td><img src="/images/spacer.gif" alt="" style="width: 10px; height: 10px;" /></td>
                                <td valign="top" style="width: 100%;">
                                    <telerik:RadAjaxPanel ID="RadAjaxPanel2" 
                                        runat="server" Width="600px" Height="298px" BorderStyle="Solid" 
                                        BorderWidth="1px" BorderColor="#C1DBFC">
                                        <asp:Label ID="DebugLabel" runat="server" Width="100%" 
                                            Height="298px" style="max-height: 298px; overflow: auto;"></asp:Label>
                                    </telerik:RadAjaxPanel>
                                </td>
                            </tr>
                        </table>
                    </td></tr>
                </table>         
            </div>
            </telerik:RadPageView>
            <!-- End of Security Group Tab -->

        </telerik:RadMultiPage>
                <table style="width: 1044px; padding-top: 5px;">
                    <tr>
                        <td>
                            <div style="text-align: left">
                                <asp:Label ID="StatusLabel" runat="server" 
                                    Text="Status: "></asp:Label></div>
                        </td>
                        <td>
                            <div style="text-align: right">
                                <asp:LinkButton ID="ClearButton" runat="server" 
                                    CssClass="stLink2" Text="Clear Results"></asp:LinkButton>
                                <asp:LinkButton ID="ReturnButton" runat="server" 
                                    CssClass="stLink2" Text="Cancel"></asp:LinkButton>
                            </div>
                        </td>
                    </tr>
                </table>

            </div>
            
            <!-- End of page content -->

                
            </div>
            </div>
            </telerik:RadAjaxPanel>
     </div>
</form>            
</body>
</html>
