''' <summary>
''' The page's jobs, each through the running page of the README's start and its sample data.
''' </summary>
Public Class PageTests

    ''' <summary>
    ''' Each call builds a new PageSession with its own cookie jar, so a test starts with a fresh
    ''' session. Asserting 200 here makes a redirect fail at the open rather than later, when the
    ''' lists are parsed.
    ''' </summary>
    Private Shared Function OpenedPage(Optional ByVal Query As String = "") As PageSession
        Dim Page As New PageSession
        Page.Open(Query)
        Assert.Equal(HttpStatusCode.OK, Page.Response.StatusCode)
        Return Page
    End Function

    ''' <summary>
    ''' The session's handler does not follow redirects, so the 302 and its Location header are what
    ''' the page itself sent. OriginalString compares the path exactly as written, relative form
    ''' included.
    ''' </summary>
    Private Shared Sub AssertRedirectedTo(ByVal Location As String, ByVal Page As PageSession)
        Assert.Equal(HttpStatusCode.Redirect, Page.Response.StatusCode)
        Assert.Equal(Location, Page.Response.Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub Open_ListsEveryDomainInTableOrderWithTheDefaultSelectedAndItsAccountLoaded()
        Dim Page As PageSession = OpenedPage()

        ' The combo lists the default domain first and selected. The check on the head's markup
        ' only needs some inline style with a font-family inside it.
        Assert.Equal({("corp.example.test", True), ("ssl.corp.example.test", False)}, Page.Options("ADDomainComboBox").ConvertAll(Function(Item) (Item.Text, Item.Selected)))
        Assert.Contains("font-family", Regex.Match(Page.Html, "<head.*</head>", RegexOptions.Singleline).Value)

        ' A search straight after opening succeeds, so the first GET must already have loaded the
        ' default domain's account; no domain pick is needed first.
        Page.Search("finance")
        Assert.Equal("Status: Records found", Page.Status())
    End Sub

    <Fact>
    Public Sub Open_WithoutTheRole_RedirectsToNonSecurityAdmin()
        ' Emptying the role table removes the signed-in user's role. The Finally block puts back
        ' the secadmin row so the later tests, which run one at a time, pass the role check again.
        SampleDatabase.Execute("DELETE FROM SecurityAdminRoles")
        Try
            Dim Page As New PageSession
            Page.Open()
            AssertRedirectedTo("/error/nonsecurityadmin.aspx", Page)
        Finally
            ' The doubled backslash is MySQL string escaping, so the stored user name holds a
            ' single backslash.
            SampleDatabase.Execute("INSERT INTO SecurityAdminRoles (UserName, RoleName) VALUES ('CORP\\secadmin', 'PS Security Groups')")
        End Try
    End Sub

    <Fact>
    Public Sub Open_WithNoDomain_RedirectsToRecordNotFound()
        ' The domain rows are copied aside before the delete. The Finally block copies them back
        ' and drops the copy, so the table ends as it began.
        SampleDatabase.Execute("CREATE TABLE KeptADDomains AS SELECT * FROM ADDomains; DELETE FROM ADDomains")
        Try
            Dim Page As New PageSession
            Page.Open()
            AssertRedirectedTo("/error/recordnotfound.aspx", Page)
        Finally
            SampleDatabase.Execute("INSERT INTO ADDomains SELECT * FROM KeptADDomains; DROP TABLE KeptADDomains")
        End Try
    End Sub

    <Fact>
    Public Sub Search_ListsTheMatchingGroupsByNameWithTheirSids()
        Dim Page As PageSession = OpenedPage()
        ' The inline script that defines the search button's client handler closes each brace it opens.
        Dim InlineScript As String = Regex.Match(Page.Html, "//<!\[CDATA\[(.*?)//\]\]>", RegexOptions.Singleline).Groups(1).Value
        Assert.Contains("function searchButtonClicked()", InlineScript)
        Assert.Equal(InlineScript.Count(Function(C) C = "{"c), InlineScript.Count(Function(C) C = "}"c))

        ' The capitalised name still finds the groups, so the match ignores case. Results come
        ' back sorted by name, and each value is a distinct domain SID with four numeric parts
        ' after 21.
        Page.Search("Finance")

        Assert.Equal("Status: Records found", Page.Status())
        Dim Groups = Page.Options("SecurityGroupListBox")
        Assert.Equal({"Finance (Audit)", "Finance Managers", "Finance Staff"}, Groups.ConvertAll(Function(Item) Item.Text))
        Assert.All(Groups, Sub(Item) Assert.Matches("^S-1-5-21(-\d+){4}$", Item.Value))
        Assert.Equal(3, Groups.Select(Function(Item) Item.Value).Distinct.Count)
    End Sub

    <Fact>
    Public Sub Search_RefusesTheLoneWildcardFindsNothingAndTakesNamesAndFiltersLiterally()
        Dim Page As PageSession = OpenedPage()

        ' The lone asterisk is refused before any search, and its status is drawn in red.
        Page.Search("*")
        Assert.Equal("Status: Wildcard queries are not possible when searching your domain.", Page.Status())
        Assert.Contains("<span id=""StatusLabel"" style=""color:Red;"">", Page.Html)

        ' In the same session the not-found status carries no red, so the colour is set on each
        ' post rather than kept from the last one.
        Page.Search("no such group")
        Assert.Equal("Status: Security Group not found", Page.Status())
        Assert.DoesNotContain("color:Red", Page.Html)

        ' The parentheses, which LDAP filters use for grouping, match as plain text in the group
        ' name.
        Page.Search("(audit)")
        Assert.Equal({"Finance (Audit)"}, Page.Options("SecurityGroupListBox").ConvertAll(Function(Item) Item.Text))

        ' The filter's form is an FQDN, a slash, then a base DN. Here the base DN narrows the same
        ' search to the Audit OU, leaving one group.
        Page.Search("finance", "corp.example.test/OU=Audit,DC=corp,DC=example,DC=test")
        Assert.Equal({"Finance (Audit)"}, Page.Options("SecurityGroupListBox").ConvertAll(Function(Item) Item.Text))
    End Sub

    <Fact>
    Public Sub Members_ListsTheUsersOfTheGroupAndOfItsNestedGroups()
        Dim Page As PageSession = OpenedPage()
        Page.Search("finance")

        ' PickGroup posts the option's value with __EVENTTARGET naming the list, which triggers
        ' the member listing.
        Page.PickGroup("Finance Staff")

        Dim Output As String = Page.DebugOutput()
        Assert.StartsWith("Debug 1: ctx = New PrincipalContext", Output)
        Assert.Contains("ObjectSID = " + Page.Options("SecurityGroupListBox").Find(Function(Item) Item.Selected).Value + "<br>", Output)
        ' The members come from the group and its nested groups, yet no nested group name appears
        ' in the output. Carol's disabled account is still listed, and the status counts all three
        ' users.
        Assert.Contains("UserName=corp\alice, GivenName=Alice, Surname=Archer, EmailAddress=alice@corp.example.test, DisplayName = Alice Archer, SamAccountName = alice, Department = Finance, Office = London, Account Enabled = True", Output)
        Assert.Contains("UserName=corp\bob, GivenName=Bob, Surname=Baker, EmailAddress=bob@corp.example.test, DisplayName = Bob Baker, SamAccountName = bob, Department = Finance, Office = Paris, Account Enabled = True", Output)
        Assert.Contains("UserName=corp\carol, GivenName=Carol, Surname=Clark, EmailAddress=carol@corp.example.test, DisplayName = Carol Clark, SamAccountName = carol, Department = Finance, Office = Berlin, Account Enabled = False", Output)
        Assert.DoesNotContain("Finance Managers", Output)
        Assert.Equal("Status: 3 account(s) found.", Page.Status())
    End Sub

    <Fact>
    Public Sub Members_IgnoreSkipsReadingThatAttribute()
        ' The query string stays on the page's address, and later posts resolve the form action
        ' against it. EmailAddress therefore prints empty while the other attributes are still
        ' read.
        Dim Page As PageSession = OpenedPage("?Ignore=EmailAddress")
        Page.Search("audit")

        Page.PickGroup("Finance (Audit)")

        Assert.Contains("UserName=corp\dave, GivenName=Dave, Surname=Dunn, EmailAddress=, DisplayName = Dave Dunn", Page.DebugOutput())
    End Sub

    <Fact>
    Public Sub Members_UserNameTakesTheLongestDomainThatTheUserIsIn()
        ' The extra row's FQDN is also a suffix of dave's name, but the user name keeps corp, the
        ' longer match. It is inserted with id -1 so the Finally block deletes only this row.
        SampleDatabase.Execute("INSERT INTO ADDomains (ADDomainID, ADDomainNetBIOS, FQDN, LDAP, PAReadID, DefaultDomain) VALUES (-1, 'EXAMPLE', 'example.test', TRUE, 1, FALSE)")
        Try
            Dim Page As PageSession = OpenedPage()
            Page.Search("audit")
            Page.PickGroup("Finance (Audit)")
            Assert.Contains("UserName=corp\dave,", Page.DebugOutput())
        Finally
            SampleDatabase.Execute("DELETE FROM ADDomains WHERE ADDomainID = -1")
        End Try
    End Sub

    <Fact>
    Public Sub Ldaps_SearchesAndListsMembersOfTheDomainWhoseLdapFlagIsFalse()
        Dim Page As PageSession = OpenedPage()
        ' The ssl domain's LDAP column is false, and the test expects it to be reached over port
        ' 636.
        Page.PickDomain("ssl.corp.example.test")

        Page.Search("finance")
        Assert.Equal(3, Page.Options("SecurityGroupListBox").Count)
        Page.PickGroup("Finance Staff")

        Assert.Contains("FQDN = ssl.corp.example.test,", Page.DebugOutput())
        Assert.Equal("Status: 3 account(s) found.", Page.Status())
        ' The page keeps its directory connections open, and no other domain is reached on port 636.
        Assert.Contains(IO.File.ReadAllLines("/proc/net/tcp").Skip(1), Function(Line) Line.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)(2).EndsWith(":027C"))
    End Sub

    <Fact>
    Public Sub ChangeDomain_SearchesWithThatDomainsAccount()
        ' The test depends on account 2 being the one the ssl domain searches with, so breaking
        ' its password fails only that domain. The Finally block restores the sample password.
        SampleDatabase.Execute("UPDATE PrivilegedAccounts SET Password = 'wrong' WHERE PrivilegedAccountID = 2")
        Try
            Dim Page As PageSession = OpenedPage()

            Page.PickDomain("ssl.corp.example.test")
            Page.Search("finance")
            Assert.Contains("Error executing function 'QueryADGroup()'. Error Message = Invalid Credentials", Page.DebugOutput())
            Assert.Empty(Page.Options("SecurityGroupListBox"))

            ' Picking the default domain again swaps back to its own account, and the search works
            ' within the same session.
            Page.PickDomain("corp.example.test")
            Page.Search("finance")
            Assert.Equal(3, Page.Options("SecurityGroupListBox").Count)
        Finally
            SampleDatabase.Execute("UPDATE PrivilegedAccounts SET Password = 'Reader-Passw0rd-2' WHERE PrivilegedAccountID = 2")
        End Try
    End Sub

    <Fact>
    Public Sub Search_WithAnLdapFilterOnAHostThatCantBeReached_Alerts()
        Dim Page As PageSession = OpenedPage()

        ' Port 1 on localhost is not listening, so the connection fails. The page answers with a
        ' script alert and an empty group list rather than an error page.
        Page.Search("finance", "localhost:1/DC=corp,DC=example,DC=test")

        Assert.Contains("alert(""There is an issue communicating with your domain.", Page.Html)
        Assert.Empty(Page.Options("SecurityGroupListBox"))
    End Sub

    <Fact>
    Public Sub Clear_EmptiesTheDebugOutputAndTheSelection()
        Dim Page As PageSession = OpenedPage()
        Page.Search("finance")
        Page.PickGroup("Finance Managers")
        Assert.NotEqual("", Page.DebugOutput())

        ' Only __EVENTTARGET is posted, so the other fields keep their current values. Clear
        ' empties the debug text and the selection but keeps the three listed groups.
        Page.Post("__EVENTTARGET", "ClearButton")

        Assert.Equal("", Page.DebugOutput())
        Assert.Equal(3, Page.Options("SecurityGroupListBox").Count)
        Assert.DoesNotContain(Page.Options("SecurityGroupListBox"), Function(Item) Item.Selected)
    End Sub

    <Fact>
    Public Sub Cancel_RedirectsToTheSecurityGroupsPage()
        Dim Page As PageSession = OpenedPage()

        ' ReturnButton is triggered the same way, by name alone, and answers with a redirect.
        Page.Post("__EVENTTARGET", "ReturnButton")

        AssertRedirectedTo("/admin/securitygroups/default.aspx", Page)
    End Sub

    <Fact>
    Public Sub Help_CallsLDPAPHelpFromTheScriptThePageLoads()
        Dim Page As PageSession = OpenedPage()

        ' The onclick handler returns the function's result. The false it gets back cancels the
        ' image button's postback.
        Assert.Matches("<input type=""image"" name=""HelpButton""[^>]* onclick=""return LDPAPHelp\(\);""", Page.Html)
        ' The script's URL is resolved against the page address and fetched with a separate client
        ' that sends no session cookie.
        Dim Script As String = New HttpClient().GetStringAsync(New Uri(New Uri(PageSession.Address), Regex.Match(Page.Html, "src=""([^""]*cs_library[^""]*)""").Groups(1).Value)).Result
        Assert.Matches("function LDPAPHelp\(\)\{alert\(""LDAP Filter: [^""]+""\);return false\}", Script)
    End Sub

End Class
