''' <summary>
''' The page class's public calls and the data layer's rule for user names, called directly.
''' </summary>
Public Class PageClassTests

    <Fact>
    Public Sub PublicCalls_TurnBytesIntoSidGuidAndHexStrings()
        Dim SidBytes() As Byte = {1, 5, 0, 0, 0, 0, 0, 5, 21, 0, 0, 0, 1, 0, 0, 0, 2, 0, 0, 0, 3, 0, 0, 0, 80, 4, 0, 0}
        Dim GuidBytes() As Byte = {0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 255}

        Assert.Equal("S-1-5-21-1-2-3-1104", admin_securitygroups_testad.BuildSecString(SidBytes))
        Assert.Equal("03020100-0504-0706-0809-0a0b0c0d0eff", admin_securitygroups_testad.BuildSecString(GuidBytes))
        ' BuildOctString is expected to give two upper-case hex digits per byte: 10 becomes 0A, 11
        ' becomes 0B and 255 becomes FF.
        Assert.Equal("0A0BFF", admin_securitygroups_testad.BuildOctString({10, 11, 255}))
        ' The instance method must give the same text as BuildSecString for the same bytes.
        Assert.Equal("S-1-5-21-1-2-3-1104", New admin_securitygroups_testad().ReturnByteAsstribute(SidBytes))
    End Sub

    <Fact>
    Public Sub UserName_ComesFromTheFirstDomainRowThatTheDistinguishedNameEndsIn()
        Dim Domains As New DataTable
        Domains.Columns.Add("ADDomainNetBIOS")
        Domains.Columns.Add("FQDN")
        ' Table order matters here: a name under child.corp.example.test also ends with
        ' corp.example.test, so the child row must come first for the first-match rule to pick it.
        Domains.Rows.Add("CHILD", "child.corp.example.test")
        Domains.Rows.Add("CORP", "corp.example.test")

        ' The DC parts join to "child.corp.example.test", which ends with the first row's FQDN, so
        ' "CHILD" plus "\" plus "Ann" is lower-cased to "child\ann".
        Assert.Equal("child\ann", Passwordstate.ActiveDirectory.GetUsersDomainNetBIOSFromDistinguishedName(Domains, "Ann", "CN=Ann,CN=Users,DC=child,DC=corp,DC=example,DC=test", "", ""))
        Assert.Equal("corp\ann", Passwordstate.ActiveDirectory.GetUsersDomainNetBIOSFromDistinguishedName(Domains, "Ann", "CN=Ann,CN=Users,DC=corp,DC=example,DC=test", "", ""))
        ' "other.test" ends with neither FQDN, so no row matches and the result is "".
        Assert.Equal("", Passwordstate.ActiveDirectory.GetUsersDomainNetBIOSFromDistinguishedName(Domains, "Ann", "CN=Ann,CN=Users,DC=other,DC=test", "", ""))
    End Sub

End Class
