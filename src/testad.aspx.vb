' Searches Active Directory for security groups and traces the members of a chosen group into a
' numbered debug label. On first load it checks the security-admin role, fills the domain combo
' box and stores the default domain's privileged-account credentials in session. Picking another
' domain replaces those credentials. A search fills the group list box with group names keyed by
' SID string, and selecting a group resolves its members recursively and writes each user's
' attributes as debug lines. Every directory query reads the session credentials, so they must be
' set before any search or membership lookup.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Collections.Generic
Imports System.DirectoryServices
Imports System.ComponentModel
Imports System.Reflection
Imports System.Security.Principal
Imports System.Text
Imports System.Data.OleDb
Imports System.Net.Mail
Imports System.Web.UI

Partial Class admin_securitygroups_testad
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Numbers each debug line, incremented just before the line is written. It is a page field, so
    ''' it starts at 0 on every request, and selecting a group resets it again.
    ''' </summary>
    Dim DebugCounter As Int32 = 0

    Dim WindowsSyncUserID As String = ""
    Dim WindowsSyncPassword As String = ""

    ''' <summary>
    ''' Page fields do not survive between requests, so Page_Load adds the single ObjectSID column
    ''' on both first load and postback.
    ''' </summary>
    Public SecurityGroupProcessed As New DataTable

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Page.IsPostBack = False Then

            litHead.Text = System.Environment.NewLine + Passwordstate.Common.ReturnCSSStyling

            ' The role check runs only on first load. Redirect with True ends the response, so a
            ' non-admin never reaches the domain query.
            If Not Passwordstate.SecurityAdmin.QueryIfSecurityAdminRole("PS Security Groups") Then _
                Response.Redirect("/error/nonsecurityadmin.aspx", True)

            SecurityGroupProcessed.Columns.Add("ObjectSID")
            QueryADDomains()
        Else

            SecurityGroupProcessed.Columns.Add("ObjectSID")

        End If

    End Sub

    ''' <summary>
    ''' Copies the privileged account's user name and password into session, where QueryADGroup and
    ''' QuerySecurityGroupMembership read them. If several rows come back, the last one wins. If
    ''' none come back, any values already in session stay as they were.
    ''' </summary>
    Sub QueryPrivilegedAccountCredentials(PrivilegedAccountID As String)

        Dim PrivilegedAccountTable As DataTable = Passwordstate.PrivilegedAccount.QueryPrivilegedAccount(PrivilegedAccountID, "", True)

        For Each PrivilegedAccountRow As DataRow In PrivilegedAccountTable.Rows

            Session("PrivilegedAccountUserName") = PrivilegedAccountRow.Item("UserName").ToString
            Session("PrivilegedAccountPassword") = PrivilegedAccountRow.Item("Password").ToString

        Next

        PrivilegedAccountTable.Dispose()

    End Sub


    ''' <summary>
    ''' Builds one combo item per domain row. The FQDN is the text and the NetBIOS name is the
    ''' value, and the PAReadID, ADDomainLDAP and LDAP attributes are kept for later credential
    ''' loading and connection choice.
    ''' </summary>
    Sub QueryADDomains()

        Dim Counter As Int32 = 0
        Dim DefaultDomain As String = ""

        Dim ReadADDomains As DataTable = Passwordstate.ActiveDirectory.QueryADDomains("", "", "True")

        If ReadADDomains.Rows.Count = 0 Then

            HttpContext.Current.Session("FunctionCall") = "Page = " + Page.Request.Url.AbsolutePath + ", Method = " + System.Reflection.MethodBase.GetCurrentMethod().Name
            ' Redirect with False lets the method carry on, so the empty table is still disposed
            ' and the selection line still runs.
            Response.Redirect("/error/recordnotfound.aspx", False)

        Else

            For Each RowItem As DataRow In ReadADDomains.Rows

                Dim NewComboItem As New Telerik.Web.UI.RadComboBoxItem
                NewComboItem.Text = CStr(RowItem("FQDN"))
                NewComboItem.Value = CStr(RowItem("ADDomainNetBIOS"))
                NewComboItem.Attributes.Add("PAReadID", RowItem("PAReadID"))
                NewComboItem.Attributes.Add("ADDomainLDAP", RowItem("ADDomainLDAP"))
                NewComboItem.Attributes.Add("LDAP", RowItem("LDAP"))

                ADDomainComboBox.Items.Insert(Counter, NewComboItem)
                Counter += 1

                ' If more than one row is flagged as default, the last one sets both DefaultDomain
                ' and the session credentials.
                If RowItem("DefaultDomain") = "True" Then

                    DefaultDomain = RowItem("ADDomainNetBIOS")
                    QueryPrivilegedAccountCredentials(RowItem("PAReadID"))

                End If

            Next

        End If

        ReadADDomains.Dispose()

        ' When no row is the default, DefaultDomain stays empty and the value lookup finds no item
        ' to select.
        ADDomainComboBox.SelectedIndex = ADDomainComboBox.Items.IndexOf(ADDomainComboBox.Items.FindItemByValue(DefaultDomain))

    End Sub

    ''' <summary>
    ''' Lists the groups in the selected domain whose cn contains the typed text, then reports in
    ''' the status label whether any matched. An empty text box does nothing and leaves the status
    ''' unchanged.
    ''' </summary>
    Sub QueryADGroup()

        If SecurityGroupName.Text <> "" Then

            Try

                Dim SecurityGroupFound As Boolean = False
                Dim AuthType As AuthenticationTypes = AuthenticationTypes.Secure
                Dim ADDomainFQDN As String = ADDomainComboBox.SelectedItem.Text

                Dim LDAP As String = ADDomainComboBox.SelectedItem.Attributes("LDAP").ToString
                If LDAP = "False" Then
                    AuthType = AuthenticationTypes.SecureSocketsLayer
                    ADDomainFQDN += ":636"
                End If


                ' AuthType SecureSocketsLayer is paired
                ' with port 636 when the domain's LDAP attribute is "False". The session
                ' credentials come from the default domain at first load or from the last domain
                ' change.
                Using de As New DirectoryEntry("LDAP://" + ADDomainFQDN, Session("PrivilegedAccountUserName").ToString, Session("PrivilegedAccountPassword").ToString, AuthType)

                    ' A non-empty LDAP path replaces the whole path, including any ":636" suffix
                    ' added above, so the search starts from that path. The authentication type
                    ' chosen earlier still applies.
                    If Me.ADDomainLDAP.Text <> "" Then
                        de.Path = "LDAP://" + Me.ADDomainLDAP.Text
                    End If

                    Using deSearch As New DirectorySearcher(de)

                        ' Setting a page size makes the searcher request paged results, so matches
                        ' beyond a server size limit still arrive, 1000 per page.
                        deSearch.PageSize = 1000
                        deSearch.SearchScope = SearchScope.Subtree
                        ' The text is lowercased, then backslash, parentheses and NUL are escaped
                        ' as LDAP filter hex codes. For example, "IT(Ops)" becomes "it\28ops\29",
                        ' giving the filter "(&(objectClass=group)(cn=*it\28ops\29*))". An
                        ' asterisk in the text is left as is and acts like the surrounding
                        ' wildcards.
                        Dim SecurityGroupWildcard As String = LCase(SecurityGroupName.Text)
                        SecurityGroupWildcard = SecurityGroupWildcard.Replace("\", "\5c").Replace("(", "\28").Replace(")", "\29").Replace(ChrW(0), "\00")
                        deSearch.Filter = "(&(objectClass=group)(cn=*" + SecurityGroupWildcard + "*))"

                        Using Results As SearchResultCollection = deSearch.FindAll
                            For Each Result As System.DirectoryServices.SearchResult In Results

                                SecurityGroupFound = True

                                ' The first objectSID value is the binary SID, read from offset 0
                                ' and rendered as an "S-1-..." string. That string becomes the
                                ' list item's value and is later passed to FindByIdentity.
                                Dim ObjectSIDString As String = New System.Security.Principal.SecurityIdentifier(CType(Result.Properties("objectSID")(0), Byte()), 0).ToString


                                Using ResultEntry As DirectoryEntry = Result.GetDirectoryEntry
                                    Dim SecurityGroupRadListBoxItem As New Telerik.Web.UI.RadListBoxItem(ResultEntry.Properties("name").Value.ToString, ObjectSIDString)
                                    SecurityGroupRadListBoxItem.ImageUrl = "~/images/securitygroups_12x12.png"
                                    SecurityGroupListBox.Items.Add(SecurityGroupRadListBoxItem)
                                End Using

                            Next
                        End Using

                    End Using
                End Using

                If SecurityGroupFound = False Then
                    StatusLabel.Text = "Status: Security Group not found"
                Else
                    StatusLabel.Text = "Status: Records found"
                End If

            Catch ex As Exception

                ' Two known messages get targeted feedback: a domain failure while an LDAP path is
                ' set raises an alert, and a missing attribute gets a permission note. Any other
                ' error writes its HTML-encoded message and stack trace. None of these branches
                ' advances DebugCounter.
                If Me.ADDomainLDAP.Text <> "" And ex.Message.Contains("specified domain either does not exist") Then
                    RadAjaxManager1.Alert("There is an issue communicating with your domain. If you are trying to query a non-trusted domain, please remove the LDAP Filter.")
                ElseIf ex.Message.Contains("attribute or value does not exist") Then

                    DebugLabel.Text += "<strong>Debug " + DebugCounter.ToString + ": Error executing function 'QueryADGroup()'. There appears to be a permission issue which is raising the exception 'The specified directory service attribute or value does not exist'.</strong><br><br>"

                Else
                    DebugLabel.Text += "<strong>Debug " + DebugCounter.ToString + ": Error executing function 'QueryADGroup()'. Error Message = " + HttpUtility.HtmlEncode(ex.Message) + ", Stack trace = " + HttpUtility.HtmlEncode(ex.StackTrace) + "</strong><br><br>"
                End If

            End Try

        End If

    End Sub

    Protected Sub SearchButton_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles SearchButton.Click

        ' Earlier results are cleared first. Only the exact text "*" is refused, so partial text
        ' containing an asterisk still searches.
        SecurityGroupListBox.Items.Clear()
        If SecurityGroupName.Text <> "*" Then
            QueryADGroup()
            ' The color reset comes after QueryADGroup has set the status text, so a successful
            ' search drops the red left by an earlier refused wildcard.
            StatusLabel.ForeColor = Nothing
        Else
            StatusLabel.Text = "Status: Wildcard queries are not possible when searching your domain."
            StatusLabel.ForeColor = Drawing.Color.Red
        End If

    End Sub


    ''' <summary>
    ''' Finds the group by SID string in a domain context on the FQDN. When LDAP is not "True", it
    ''' connects on port 636 with Negotiate and SSL options. GetMembers(True) expands nested groups,
    ''' so entries of class group are skipped and only leaf principals are examined.
    ''' </summary>
    Sub QuerySecurityGroupMembership(ByVal strSecurityGroup As String, ByVal FQDN As String, ByVal ObjectSID As String, ByVal LDAP As String)

        ' Declared once for the whole member loop. An attribute skipped through "Ignore" stays
        ' empty.
        Dim strDisplayName As String = ""
        Dim strDepartment As String = ""
        Dim strUserName As String = ""
        Dim strSamAccountName As String = ""
        Dim strEmailAddress As String = ""
        Dim strGivenName As String = ""
        Dim strSurname As String = ""
        Dim strPhysicalDeliveryOfficeName As String = ""

        Dim AccountCount As Int32 = 0
        Dim ReadADDomains As DataTable = Passwordstate.ActiveDirectory.QueryAllDomainsSortedByFQDNLength()

        DebugCounter += 1
        ' These lines record which step is about to run, not values returned by the calls.
        DebugLabel.Text += "Debug " + DebugCounter.ToString + ": ctx = New PrincipalContext(ContextType.Domain, FQDN, ADUserName, Password)<br><br>"
        DebugCounter += 1
        DebugLabel.Text += "Debug " + DebugCounter.ToString + ": FQDN = " + HttpUtility.HtmlEncode(FQDN) + ", ObjectSID = " + HttpUtility.HtmlEncode(ObjectSID) + "<br><br>"

        Dim ctx As System.DirectoryServices.AccountManagement.PrincipalContext

        If LDAP = "True" Then
            ctx = New System.DirectoryServices.AccountManagement.PrincipalContext(System.DirectoryServices.AccountManagement.ContextType.Domain, FQDN, Session("PrivilegedAccountUserName").ToString, Session("PrivilegedAccountPassword").ToString)
        Else
            ctx = New System.DirectoryServices.AccountManagement.PrincipalContext(System.DirectoryServices.AccountManagement.ContextType.Domain, FQDN + ":636", Nothing, System.DirectoryServices.AccountManagement.ContextOptions.Negotiate Or System.DirectoryServices.AccountManagement.ContextOptions.SecureSocketLayer, Session("PrivilegedAccountUserName").ToString, Session("PrivilegedAccountPassword").ToString)
        End If

        Dim oGroup As System.DirectoryServices.AccountManagement.GroupPrincipal = System.DirectoryServices.AccountManagement.GroupPrincipal.FindByIdentity(ctx, ObjectSID)

        If oGroup IsNot Nothing Then

            DebugCounter += 1
            DebugLabel.Text += "Debug " + DebugCounter.ToString + ": Using members As PrincipalSearchResult(Of Principal) = GroupPrincipal.GetMembers(True)<br><br>"
            Using members As System.DirectoryServices.AccountManagement.PrincipalSearchResult(Of System.DirectoryServices.AccountManagement.Principal) = oGroup.GetMembers(True)

                For Each member As System.DirectoryServices.AccountManagement.Principal In members

                    If member.StructuralObjectClass <> "group" Then

                        ' Each non-group member is looked up again by distinguished name to get
                        ' user properties. When that lookup returns Nothing, a debug line notes it
                        ' and the member is not counted.
                        Dim user As System.DirectoryServices.AccountManagement.UserPrincipal = System.DirectoryServices.AccountManagement.UserPrincipal.FindByIdentity(member.Context, System.DirectoryServices.AccountManagement.IdentityType.DistinguishedName, member.DistinguishedName)

                        If user IsNot Nothing Then

                            AccountCount += 1

                            ' Each line compares the single Ignore value with one attribute name,
                            ' so only one attribute can be skipped per request.
                            If Request.QueryString("Ignore") <> "DisplayName" Then strDisplayName = user.DisplayName
                            If Request.QueryString("Ignore") <> "GivenName" Then strGivenName = user.GivenName
                            If Request.QueryString("Ignore") <> "Surname" Then strSurname = user.Surname
                            If Request.QueryString("Ignore") <> "EmailAddress" Then strEmailAddress = user.EmailAddress

                            Dim underlyingObject As DirectoryEntry = TryCast(user.GetUnderlyingObject, DirectoryEntry)
                            ' Department and office are read from the underlying DirectoryEntry.
                            ' When an attribute is absent the variable is reset to "", so the
                            ' previous user's value does not carry over.
                            If underlyingObject.Properties.Contains("department") Then strDepartment = underlyingObject.Properties("department").Value.ToString Else strDepartment = ""
                            If underlyingObject.Properties.Contains("physicalDeliveryOfficeName") Then strPhysicalDeliveryOfficeName = underlyingObject.Properties("physicalDeliveryOfficeName").Value.ToString Else strPhysicalDeliveryOfficeName = ""

                            Dim UserAccountEnabled As Boolean = True

                            ' Enabled is a nullable Boolean, and an empty value turns into "".
                            ' Only a true value counts as enabled; false and unknown both give
                            ' False.
                            If LCase(user.Enabled.ToString) = "true" Then
                                UserAccountEnabled = True
                            Else
                                UserAccountEnabled = False
                            End If

                            ' When SamAccountName is the ignored attribute, the account name and
                            ' user name are never assigned and stay empty for every user.
                            If Request.QueryString("Ignore") <> "SamAccountName" Then

                                DebugCounter += 1
                                DebugLabel.Text += "Debug " + DebugCounter.ToString + ": Dim strUserID As String =  Passwordstate.ActiveDirectory.GetUsersDomainNetBIOSFromDistinguishedName(ADDomainsTable, strSamAccountName, p.DistinguishedName.ToString(), ....., ......)<br><br>"

                                strSamAccountName = user.SamAccountName

                                ' The domain-table lookup returns "" when it cannot place the
                                ' distinguished name. The fallback then joins the FQDN's NetBIOS
                                ' name and the account name in lowercase: NetBIOS "CORP" and
                                ' account "JSmith" give "corp\jsmith". If no domain row matches
                                ' the FQDN, the result is "\jsmith".
                                strUserName = Passwordstate.ActiveDirectory.GetUsersDomainNetBIOSFromDistinguishedName(ReadADDomains, strSamAccountName, member.DistinguishedName.ToString, Session("PrivilegedAccountUserName").ToString, Session("PrivilegedAccountPassword").ToString)

                                If strUserName = "" Then
                                    strUserName = LCase(GetUsersNetBIOSDomain(FQDN) + "\" + strSamAccountName)
                                End If

                            End If

                            DebugCounter += 1
                            DebugLabel.Text += "<strong>Debug " + DebugCounter.ToString + ": UserName=" + HttpUtility.HtmlEncode(strUserName) + ", GivenName=" + HttpUtility.HtmlEncode(strGivenName) + ", Surname=" + HttpUtility.HtmlEncode(strSurname) + ", EmailAddress=" + HttpUtility.HtmlEncode(strEmailAddress) + ", DisplayName = " + HttpUtility.HtmlEncode(strDisplayName) + ", SamAccountName = " + HttpUtility.HtmlEncode(strSamAccountName) + ", Department = " + HttpUtility.HtmlEncode(strDepartment) + ", Office = " + HttpUtility.HtmlEncode(strPhysicalDeliveryOfficeName) + ", Account Enabled = " + UserAccountEnabled.ToString + "</strong><br><br>"
                            user.Dispose()

                        Else

                            DebugCounter += 1
                            DebugLabel.Text = DebugLabel.Text & DebugCounter & ": Else : If user IsNot Nothing Then <br><br>"

                        End If

                    End If

                    member.Dispose()

                Next

            End Using
            oGroup.Dispose()

        Else

            DebugCounter += 1
            DebugLabel.Text += "Debug " + DebugCounter.ToString & ": Else : If GroupPrincipal IsNot Nothing Then<br><br>"

        End If

        ' The count covers only members that resolved to a user by distinguished name, across all
        ' nesting levels.
        StatusLabel.Text = "Status: " & AccountCount & " account(s) found."
        ReadADDomains.Dispose()
        ctx.Dispose()

    End Sub

    Public Shared Function BuildSecString(ByVal bytes As Byte()) As String
        ' Binary to SID
        ' BuildSecString(objUser.Properties("objectSID")(0))
        ' Will return SID in form S-1-5-21-3234623423-35320495-1165678606-5916
        Try
            ' If the bytes are not a valid SID, they are read as a GUID instead. The Guid
            ' constructor needs exactly 16 bytes and otherwise throws out of this function.
            Return New SecurityIdentifier(bytes, 0).ToString()
        Catch ex As Exception
            Return New Guid(bytes).ToString()
        End Try
    End Function


    ''' <summary>
    ''' Writes each byte as two uppercase hex digits in array order. For example, bytes 0x0A, 0xFF
    ''' give "0AFF".
    ''' </summary>
    Public Shared Function BuildOctString(ByVal bytes As Byte()) As String
        ' Binary to Octet
        ' BuildOctString(objUser.Properties("objectGUID")(0))
        Dim sb As New StringBuilder()

        For i As Integer = 0 To bytes.Length - 1
            sb.Append(bytes(i).ToString("X2"))
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Performs the same SID conversion as BuildSecString but without the GUID fallback, so invalid
    ''' bytes throw to the caller.
    ''' </summary>
    Function ReturnByteAsstribute(ByVal bArr As Byte()) As String
        ' Take Bytearray from Attribute (Byte) and format as string
        Return New SecurityIdentifier(bArr, 0).ToString()
    End Function

    ''' <summary>
    ''' Returns the ADDomainNetBIOS of the ADDomains row matching the FQDN, or "" when no row
    ''' matches. If several rows match, the last one read wins. The "?" placeholder is bound by
    ''' position, not by the name given to AddWithValue.
    ''' </summary>
    Public Function GetUsersNetBIOSDomain(ByVal FQDN As String) As String
        Dim NetBIOS As String = ""

        ' The provider keyword is prepended to the configured connection string to form an OLE DB
        ' connection.
        Dim objConnection As New OleDb.OleDbConnection("Provider=SQLNCLI11;" + System.Configuration.ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString)
        objConnection.Open()

        Dim SelectCommand As String = "SELECT * FROM [ADDomains] WHERE (FQDN = ?)"
        Dim objCommand As New OleDb.OleDbCommand(SelectCommand, objConnection)

        objCommand.Parameters.AddWithValue("FQDN", FQDN)
        Dim objReader As OleDbDataReader = objCommand.ExecuteReader()

        If objReader.HasRows Then
            While objReader.Read
                NetBIOS = objReader.Item("ADDomainNetBIOS").ToString
            End While
        End If

        objReader.Dispose()
        objCommand.Dispose()
        objConnection.Dispose()

        Return NetBIOS

    End Function

    Protected Sub SecurityGroupListBox_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles SecurityGroupListBox.SelectedIndexChanged

        ' Debug output is cleared on every selection change, so an empty selection leaves a blank
        ' debug area.
        DebugLabel.Text = ""

        If SecurityGroupListBox.SelectedItems.Count = 0 Then

        Else

            ' Numbering restarts for each group, so its trace begins at 1.
            DebugCounter = 0

            Session("SecurityGroupName") = SecurityGroupName.Text

            ' Passes the selected item's value, which is the group's SID string, together with the
            ' domain FQDN and its LDAP flag.
            QuerySecurityGroupMembership(Session("SecurityGroupName"), ADDomainComboBox.SelectedItem.Text, SecurityGroupListBox.SelectedValue, ADDomainComboBox.SelectedItem.Attributes("LDAP").ToString)

        End If

    End Sub

    Protected Sub ClearButton_Click(sender As Object, e As System.EventArgs) Handles ClearButton.Click
        ' Only the debug text and the selection are cleared; the listed groups stay.
        DebugLabel.Text = ""
        SecurityGroupListBox.ClearSelection()
    End Sub

    Protected Sub ReturnButton_Click(sender As Object, e As System.EventArgs) Handles ReturnButton.Click
        Response.Redirect("/admin/securitygroups/default.aspx")
    End Sub

    Protected Sub ADDomainComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As Telerik.Web.UI.RadComboBoxSelectedIndexChangedEventArgs) Handles ADDomainComboBox.SelectedIndexChanged
        ' Switching domains reloads the session credentials from that domain's PAReadID, so later
        ' searches and membership lookups authenticate against it.
        QueryPrivilegedAccountCredentials(ADDomainComboBox.SelectedItem.Attributes("PAReadID"))
    End Sub

End Class
