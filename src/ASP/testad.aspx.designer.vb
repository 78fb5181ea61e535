Option Strict On
Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI

Namespace ASP
    Public Class admin_securitygroups_testad_aspx
        Inherits Global.admin_securitygroups_testad

        Public Sub New()
            Me.AppRelativeVirtualPath = "~/admin/securitygroups/testad.aspx"
            Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            Request.ValidateInput()
        End Sub

        Public Overrides Function GetTypeHashCode() As Integer
            Return 1411330993
        End Function

        Private Sub BuildControlTree(ByVal page As admin_securitygroups_testad_aspx)
            page.ViewStateEncryptionMode = ViewStateEncryptionMode.Always
            InitializeCulture()
            Dim parser As IParserAccessor = page
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
            parser.AddParsedSubObject(BuildHead())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf))
            parser.AddParsedSubObject(BuildForm())
            parser.AddParsedSubObject(New LiteralControl("            " & vbCrLf & "</body>" & vbCrLf & "</html>"))
        End Sub

        Private Function BuildHead() As HtmlHead
            Dim head As New HtmlHead("head")
            Head1 = head
            head.ID = "Head1"
            Dim parser As IParserAccessor = head

            Dim link As New HtmlLink()
            link.Href = "~/App_Themes/stylesheet-8000.css"
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
            parser.AddParsedSubObject(link)

            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<script type=""text/javascript"" src=""/App_JScript/jquery-3.4.1.min.js""></script>" & vbCrLf & "<script type=""text/javascript"" src=""/App_JScript/cs_library-8806.min.js""></script>" & vbCrLf & "    "))
            parser.AddParsedSubObject(New HtmlTitle())

            Dim headLiteral As New Literal()
            litHead = headLiteral
            headLiteral.ID = "litHead"
            parser.AddParsedSubObject(headLiteral)

            Dim codeBlock As New RadCodeBlock()
            RadCodeBlock1 = codeBlock
            codeBlock.ID = "RadCodeBlock1"
            codeBlock.SetRenderMethodDelegate(AddressOf RenderRadCodeBlock1)
            parser.AddParsedSubObject(codeBlock)

            Return head
        End Function

        Private Sub RenderRadCodeBlock1(ByVal writer As HtmlTextWriter, ByVal container As Control)
            writer.Write(vbCrLf & vbCrLf & "    <script type=""text/javascript"">" & vbCrLf & "        " & vbCrLf & "        //<![CDATA[" & vbCrLf & "    function searchButtonClicked() {" & vbCrLf & "        var list = $find(""")
            writer.Write(SecurityGroupListBox.ClientID)
            writer.Write(""");" & vbCrLf & "            var items = list.get_items();" & vbCrLf & "            items.clear();" & vbCrLf & "            return true;" & vbCrLf & "        }" & vbCrLf & "    " & vbCrLf & "    function doSomething() {" & vbCrLf & "        listBox1 = $find(""")
            writer.Write(SecurityGroupListBox.ClientID)
            writer.Write(""");" & vbCrLf & "        }" & vbCrLf & vbCrLf & "    //]]>" & vbCrLf & "    </script>" & vbCrLf & "                " & vbCrLf & "        ")
        End Sub

        Private Function BuildForm() As HtmlForm
            Dim form As New HtmlForm()
            form1 = form
            form.ID = "form1"
            Dim parser As IParserAccessor = form
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))

            Dim scriptManager As New RadScriptManager()
            RadScriptManager1 = scriptManager
            scriptManager.ID = "RadScriptManager1"
            scriptManager.AsyncPostBackTimeout = 3600
            parser.AddParsedSubObject(scriptManager)

            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            parser.AddParsedSubObject(BuildAjaxManager())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<div id=""outerPageContainer"" class=""outerPageContainer"">" & vbCrLf & "        "))
            parser.AddParsedSubObject(BuildMainPanel())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "     </div>" & vbCrLf))
            Return form
        End Function

        Private Function NewUpdatedControl(ByVal controlId As String, ByVal loadingPanelId As String) As AjaxUpdatedControl
            Dim updated As New AjaxUpdatedControl()
            updated.ControlID = controlId
            If loadingPanelId IsNot Nothing Then
                updated.LoadingPanelID = loadingPanelId
            End If
            Return updated
        End Function

        Private Function BuildAjaxManager() As RadAjaxManager
            Dim manager As New RadAjaxManager()
            RadAjaxManager1 = manager
            manager.ApplyStyleSheetSkin(Me)
            manager.ID = "RadAjaxManager1"
            CType(manager, IAttributeAccessor).SetAttribute("AsyncPostBackTimeout", "3600")

            Dim searchSetting As New AjaxSetting()
            searchSetting.AjaxControlID = "SearchButton"
            searchSetting.UpdatedControls.Add(NewUpdatedControl("MainPanel", "RadAjaxLoadingPanel1"))
            manager.AjaxSettings.Add(searchSetting)

            Dim enumerateSetting As New AjaxSetting()
            enumerateSetting.AjaxControlID = "EnumerateButton"
            enumerateSetting.UpdatedControls.Add(NewUpdatedControl("RadAjaxPanel1", "RadAjaxLoadingPanel1"))
            enumerateSetting.UpdatedControls.Add(NewUpdatedControl("RadAjaxPanel2", Nothing))
            Dim passwordControl As AjaxUpdatedControl = NewUpdatedControl("Password", Nothing)
            passwordControl.UpdatePanelRenderMode = UpdatePanelRenderMode.Inline
            enumerateSetting.UpdatedControls.Add(passwordControl)
            manager.AjaxSettings.Add(enumerateSetting)

            Dim clearSetting As New AjaxSetting()
            clearSetting.AjaxControlID = "ClearButton"
            clearSetting.UpdatedControls.Add(NewUpdatedControl("MainPanel", Nothing))
            manager.AjaxSettings.Add(clearSetting)

            Dim listBoxSetting As New AjaxSetting()
            listBoxSetting.AjaxControlID = "SecurityGroupListBox"
            listBoxSetting.UpdatedControls.Add(NewUpdatedControl("StatusLabel", Nothing))
            listBoxSetting.UpdatedControls.Add(NewUpdatedControl("DebugLabel", Nothing))
            listBoxSetting.UpdatedControls.Add(NewUpdatedControl("RadAjaxPanel1", "RadAjaxLoadingPanel1"))
            manager.AjaxSettings.Add(listBoxSetting)

            Return manager
        End Function

        Private Function BuildMainPanel() As RadAjaxPanel
            Dim panel As New RadAjaxPanel()
            MainPanel = panel
            panel.ApplyStyleSheetSkin(Me)
            panel.ID = "MainPanel"
            panel.Width = New Unit(100.0, UnitType.Percentage)
            panel.Height = New Unit(100.0, UnitType.Percentage)
            panel.CssClass = "mainPanel"
            Dim parser As IParserAccessor = panel

            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        <div id=""innerPageContainer"" class=""innerPageContainer"" style=""overflow: visible;"">" & vbCrLf & "            <div id=""paddingContainer"" class=""paddingContainer"">" & vbCrLf & "            <!-- Beginning of page content -->" & vbCrLf & vbCrLf & "            <div id=""pageContainer"" class=""pageContainer"" >" & vbCrLf & vbTab & vbTab & vbTab & "    <div class=""title"">"))

            Dim titleImage As New System.Web.UI.WebControls.Image()
            Image2 = titleImage
            titleImage.ApplyStyleSheetSkin(Me)
            titleImage.ID = "Image2"
            titleImage.ImageUrl = "~/images/black-active-directory-16.png"
            titleImage.ImageAlign = ImageAlign.Baseline
            parser.AddParsedSubObject(titleImage)

            parser.AddParsedSubObject(New LiteralControl("&nbsp;Active Directory Security Groups Debug Screen</div> " & vbCrLf & "                <div class=""line"" style=""width: 400px;""></div>" & vbCrLf & "                This page will allow you test querying the membership of An Active Directory Security Group, and provide additional debug information during the process." & vbCrLf & "                <br /><br />" & vbCrLf & "                To use this feature you will need to first search for the appropriate Security Group. When you click on a Security Group in the search results, it will attempt to enumerate all the members for you.<br /><br />" & vbCrLf & vbCrLf & "        "))

            parser.AddParsedSubObject(BuildTabStrip())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        <!-- no spaces between the tab strip and multipage, in order to remove unnecessary whitespace -->" & vbCrLf & "        "))
            parser.AddParsedSubObject(BuildMultiPage())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                <table style=""width: 1044px; padding-top: 5px;"">" & vbCrLf & "                    <tr>" & vbCrLf & "                        <td>" & vbCrLf & "                            <div style=""text-align: left"">" & vbCrLf & "                                "))

            Dim status As New Label()
            StatusLabel = status
            status.ApplyStyleSheetSkin(Me)
            status.ID = "StatusLabel"
            status.Text = "Status: "
            parser.AddParsedSubObject(status)

            parser.AddParsedSubObject(New LiteralControl("</div>" & vbCrLf & "                        </td>" & vbCrLf & "                        <td>" & vbCrLf & "                            <div style=""text-align: right"">" & vbCrLf & "                                "))

            Dim clear As New LinkButton()
            ClearButton = clear
            clear.ApplyStyleSheetSkin(Me)
            clear.ID = "ClearButton"
            clear.CssClass = "stLink2"
            clear.Text = "Clear Results"
            parser.AddParsedSubObject(clear)

            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                "))

            Dim returnLink As New LinkButton()
            ReturnButton = returnLink
            returnLink.ApplyStyleSheetSkin(Me)
            returnLink.ID = "ReturnButton"
            returnLink.CssClass = "stLink2"
            returnLink.Text = "Cancel"
            parser.AddParsedSubObject(returnLink)

            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            </div>" & vbCrLf & "                        </td>" & vbCrLf & "                    </tr>" & vbCrLf & "                </table>" & vbCrLf & vbCrLf & "            </div>" & vbCrLf & "            " & vbCrLf & "            <!-- End of page content -->" & vbCrLf & vbCrLf & "                " & vbCrLf & "            </div>" & vbCrLf & "            </div>" & vbCrLf & "            "))

            Return panel
        End Function

        Private Function BuildTabStrip() As RadTabStrip
            Dim tabStrip As New RadTabStrip()
            RadTabStrip1 = tabStrip
            tabStrip.ApplyStyleSheetSkin(Me)
            tabStrip.ID = "RadTabStrip1"
            tabStrip.Orientation = TabStripOrientation.HorizontalTop
            tabStrip.Width = New Unit(1042.0, UnitType.Pixel)
            tabStrip.SelectedIndex = 0
            tabStrip.MultiPageID = "RadMultiPage1"
            tabStrip.Skin = "Metro"
            tabStrip.CausesValidation = False

            Dim detailsTab As New RadTab()
            detailsTab.ApplyStyleSheetSkin(Me)
            detailsTab.Text = "Security Group Details"
            tabStrip.Tabs.Add(detailsTab)

            Return tabStrip
        End Function

        Private Function BuildMultiPage() As RadMultiPage
            Dim multiPage As New RadMultiPage()
            RadMultiPage1 = multiPage
            multiPage.ApplyStyleSheetSkin(Me)
            multiPage.ID = "RadMultiPage1"
            multiPage.SelectedIndex = 0
            multiPage.Width = New Unit(1040.0, UnitType.Pixel)
            multiPage.CssClass = "multiPage"
            Dim parser As IParserAccessor = multiPage
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "            <!-- Beginning of Security Group Tab -->" & vbCrLf & "            "))
            parser.AddParsedSubObject(BuildSecurityGroupDetailsPage())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            <!-- End of Security Group Tab -->" & vbCrLf & vbCrLf & "        "))
            Return multiPage
        End Function

        Private Function BuildSecurityGroupDetailsPage() As RadPageView
            Dim pageView As New RadPageView()
            SecurityGroupDetailsPage = pageView
            pageView.ApplyStyleSheetSkin(Me)
            pageView.ID = "SecurityGroupDetailsPage"
            Dim parser As IParserAccessor = pageView

            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            <div style=""padding: 15px;"">" & vbCrLf & "            " & vbCrLf & "                Please use the search feature below to search for an Active Directory Security Group." & vbCrLf & "                <br /><br />" & vbCrLf & "                     <table cellpadding=""0"" cellspacing=""0"" style=""position: relative;"">" & vbCrLf & "                    <tr><td>" & vbCrLf & "                    <table cellpadding=""0"" cellspacing=""0"" style=""position: relative;"">" & vbCrLf & "                            <tr>" & vbCrLf & "                                <td style=""height: 25px; width: 150px;"">"))

            Dim groupLabel As New Label()
            SecurityGroupLabel = groupLabel
            groupLabel.ApplyStyleSheetSkin(Me)
            groupLabel.ID = "SecurityGroupLabel"
            groupLabel.Text = "Security Group Name"
            parser.AddParsedSubObject(groupLabel)

            parser.AddParsedSubObject(New LiteralControl("<span class=""requiredField"">*</span></td>" & vbCrLf & "                                <td style=""height: 25px;"">" & vbCrLf & "                                "))

            Dim groupName As New TextBox()
            SecurityGroupName = groupName
            groupName.ApplyStyleSheetSkin(Me)
            groupName.ID = "SecurityGroupName"
            groupName.Width = New Unit(450.0, UnitType.Pixel)
            groupName.MaxLength = 255
            CType(groupName, IAttributeAccessor).SetAttribute("onkeydown", "if (event.keyCode == 13) { document.getElementById('SearchButton').click(); return false; }")
            parser.AddParsedSubObject(groupName)

            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                "))

            Dim search As New ImageButton()
            SearchButton = search
            search.ApplyStyleSheetSkin(Me)
            search.ID = "SearchButton"
            search.ImageUrl = "/images/search.gif"
            search.ImageAlign = ImageAlign.AbsMiddle
            search.OnClientClick = "return searchButtonClicked();"
            search.CausesValidation = False
            CType(search, IAttributeAccessor).SetAttribute("style", "margin-top: -3px;")
            parser.AddParsedSubObject(search)

            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                </td>" & vbCrLf & "                            </tr>" & vbCrLf & "                            <tr>" & vbCrLf & "                                <td>AD Domain <span class=""requiredField"">*</span></td>" & vbCrLf & "                                <td>"))

            Dim domainCombo As New RadComboBox()
            ADDomainComboBox = domainCombo
            domainCombo.ApplyStyleSheetSkin(Me)
            domainCombo.ID = "ADDomainComboBox"
            domainCombo.Skin = "Metro"
            domainCombo.Width = New Unit(453.0, UnitType.Pixel)
            domainCombo.AutoPostBack = True
            domainCombo.CausesValidation = False
            parser.AddParsedSubObject(domainCombo)

            parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf & "                            </tr>" & vbCrLf & "                            <tr>" & vbCrLf & "                                <td style=""vertical-align: top; height: 30px; width: 150px;"">LDAP Filter :</td>" & vbCrLf & "                                <td>" & vbCrLf & "                                    "))

            Dim ldapFilter As New TextBox()
            ADDomainLDAP = ldapFilter
            ldapFilter.ApplyStyleSheetSkin(Me)
            ldapFilter.ID = "ADDomainLDAP"
            ldapFilter.Width = New Unit(450.0, UnitType.Pixel)
            ldapFilter.MaxLength = 100
            parser.AddParsedSubObject(ldapFilter)

            parser.AddParsedSubObject(New LiteralControl(" "))

            Dim help As New ImageButton()
            HelpButton = help
            help.ApplyStyleSheetSkin(Me)
            help.ID = "HelpButton"
            help.ImageUrl = "~/images/black-information-16.png"
            help.ImageAlign = ImageAlign.TextTop
            help.Width = New Unit(16.0, UnitType.Pixel)
            help.Height = New Unit(16.0, UnitType.Pixel)
            help.CausesValidation = False
            help.OnClientClick = "return LDPAPHelp();"
            parser.AddParsedSubObject(help)

            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                </td>" & vbCrLf & "                            </tr>" & vbCrLf & "                        </table>" & vbCrLf & "                    </td>" & vbCrLf & "                    </tr>" & vbCrLf & "                    <tr><td>" & vbCrLf & "                    <div style=""float: left; padding-bottom: 5px;"">Security Groups Search Results</div>" & vbCrLf & "                    <div style=""float: left; width: 16px; margin-left: 8px;"">"))

            parser.AddParsedSubObject(BuildLoadingPanel())

            parser.AddParsedSubObject(New LiteralControl("</div>" & vbCrLf & "                    <div style=""padding-left: 410px; padding-bottom: 5px;"">Debug Information</div>" & vbCrLf & "                    </td></tr>" & vbCrLf & "                    <tr><td>" & vbCrLf & "                        <table cellpadding=""0"" cellspacing=""0"" style=""position: relative; width: 100%; height: 100%;"">" & vbCrLf & "                            <tr>" & vbCrLf & "                                <td valign=""top"">" & vbCrLf & "                                    "))

            parser.AddParsedSubObject(BuildRadAjaxPanel1())

            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                </td>" & vbCrLf & "                                <td><img src=""/images/spacer.gif"" alt="""" style=""width: 10px; height: 10px;"" /></td>" & vbCrLf & "                                <td valign=""top"" style=""width: 100%;"">" & vbCrLf & "                                    "))

            parser.AddParsedSubObject(BuildRadAjaxPanel2())

            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                </td>" & vbCrLf & "                            </tr>" & vbCrLf & "                        </table>" & vbCrLf & "                    </td></tr>" & vbCrLf & "                </table>         " & vbCrLf & "            </div>" & vbCrLf & "            "))

            Return pageView
        End Function

        Private Function BuildLoadingPanel() As RadAjaxLoadingPanel
            Dim loadingPanel As New RadAjaxLoadingPanel()
            RadAjaxLoadingPanel1 = loadingPanel
            loadingPanel.ApplyStyleSheetSkin(Me)
            loadingPanel.ID = "RadAjaxLoadingPanel1"
            loadingPanel.IsSticky = True

            Dim loadingImage As New System.Web.UI.WebControls.Image()
            loadingImage1 = loadingImage
            loadingImage.ApplyStyleSheetSkin(Me)
            loadingImage.ID = "loadingImage1"
            loadingImage.ImageUrl = "~/images/loading.gif"

            Dim parser As IParserAccessor = loadingPanel
            parser.AddParsedSubObject(loadingImage)
            Return loadingPanel
        End Function

        Private Function BuildRadAjaxPanel1() As RadAjaxPanel
            Dim panel As New RadAjaxPanel()
            RadAjaxPanel1 = panel
            panel.ApplyStyleSheetSkin(Me)
            panel.ID = "RadAjaxPanel1"
            Dim parser As IParserAccessor = panel
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))

            Dim listBox As New RadListBox()
            SecurityGroupListBox = listBox
            listBox.ApplyStyleSheetSkin(Me)
            listBox.ID = "SecurityGroupListBox"
            listBox.Height = New Unit(300.0, UnitType.Pixel)
            listBox.Width = New Unit(400.0, UnitType.Pixel)
            listBox.Skin = "Metro"
            listBox.SelectionMode = ListBoxSelectionMode.Single
            listBox.Sort = RadListBoxSort.Ascending
            listBox.AutoPostBack = True
            listBox.OnClientSelectedIndexChanged = "doSomething"
            parser.AddParsedSubObject(listBox)

            parser.AddParsedSubObject(New LiteralControl(" " & vbCrLf & "                                    "))
            Return panel
        End Function

        Private Function BuildRadAjaxPanel2() As RadAjaxPanel
            Dim panel As New RadAjaxPanel()
            RadAjaxPanel2 = panel
            panel.ApplyStyleSheetSkin(Me)
            panel.ID = "RadAjaxPanel2"
            panel.Width = New Unit(600.0, UnitType.Pixel)
            panel.Height = New Unit(298.0, UnitType.Pixel)
            panel.BorderStyle = BorderStyle.Solid
            panel.BorderWidth = New Unit(1.0, UnitType.Pixel)
            panel.BorderColor = System.Drawing.Color.FromArgb(193, 219, 252)
            Dim parser As IParserAccessor = panel
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))

            Dim debugInfo As New Label()
            DebugLabel = debugInfo
            debugInfo.ApplyStyleSheetSkin(Me)
            debugInfo.ID = "DebugLabel"
            debugInfo.Width = New Unit(100.0, UnitType.Percentage)
            debugInfo.Height = New Unit(298.0, UnitType.Pixel)
            CType(debugInfo, IAttributeAccessor).SetAttribute("style", "max-height: 298px; overflow: auto;")
            parser.AddParsedSubObject(debugInfo)

            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
            Return panel
        End Function
    End Class
End Namespace
