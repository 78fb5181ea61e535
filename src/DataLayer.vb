' The page's data layer: its queries on the database of the connection string that
' GetUsersNetBIOSDomain reads.

Namespace Passwordstate

    Friend Module Database

        ''' <summary>
        ''' Runs SelectCommand with Values as its parameters @p0, @p1, ...
        ''' </summary>
        Friend Function Query(ByVal SelectCommand As String, ByVal ParamArray Values() As Object) As DataTable
            Dim ResultTable As New DataTable
            Using objConnection As New MySqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString)
                Using objCommand As New MySqlCommand(SelectCommand, objConnection)
                    For i As Integer = 0 To Values.Length - 1
                        objCommand.Parameters.AddWithValue("@p" + i.ToString, Values(i))
                    Next
                    Using objAdapter As New MySqlDataAdapter(objCommand)
                        objAdapter.Fill(ResultTable)
                    End Using
                End Using
            End Using
            Return ResultTable
        End Function

    End Module

    Public Module Common

        ''' <summary>
        ''' The style markup every page's head gets.
        ''' </summary>
        Public Function ReturnCSSStyling() As String
            Return "<style type=""text/css"">body { font-family: Segoe UI, Arial, sans-serif; font-size: 13px; color: #333333; background-color: #ffffff; }</style>"
        End Function

    End Module

    Public Module SecurityAdmin

        ''' <summary>
        ''' True when the signed-in user holds the security administrator role RoleName.
        ''' </summary>
        Public Function QueryIfSecurityAdminRole(ByVal RoleName As String) As Boolean
            Return Query("SELECT 1 FROM SecurityAdminRoles WHERE UserName = @p0 AND RoleName = @p1", HttpContext.Current.User.Identity.Name, RoleName).Rows.Count > 0
        End Function

    End Module

    Public Module PrivilegedAccount

        ''' <summary>
        ''' The privileged account with that ID; an empty UserName matches any. The password is
        ''' returned only when ReturnPassword is True.
        ''' </summary>
        Public Function QueryPrivilegedAccount(ByVal PrivilegedAccountID As String, ByVal UserName As String, ByVal ReturnPassword As Boolean) As DataTable
            Return Query("SELECT PrivilegedAccountID, UserName, IF(@p2, Password, '') AS Password FROM PrivilegedAccounts WHERE PrivilegedAccountID = @p0 AND (@p1 = '' OR UserName = @p1)", PrivilegedAccountID, UserName, ReturnPassword)
        End Function

    End Module

    Public Module ActiveDirectory

        ''' <summary>
        ''' The AD domains in table order, LDAP and DefaultDomain as "True" or "False". An empty
        ''' ADDomainID or ADDomainNetBIOS matches any; IncludeLDAPS "True" keeps the domains reached
        ''' over LDAPS (LDAP False).
        ''' </summary>
        Public Function QueryADDomains(ByVal ADDomainID As String, ByVal ADDomainNetBIOS As String, ByVal IncludeLDAPS As String) As DataTable
            Return Query("SELECT ADDomainID, ADDomainNetBIOS, FQDN, ADDomainLDAP, IF(LDAP, 'True', 'False') AS LDAP, PAReadID, IF(DefaultDomain, 'True', 'False') AS DefaultDomain FROM ADDomains WHERE (@p0 = '' OR ADDomainID = @p0) AND (@p1 = '' OR ADDomainNetBIOS = @p1) AND (@p2 = 'True' OR LDAP) ORDER BY ADDomainID", ADDomainID, ADDomainNetBIOS, IncludeLDAPS)
        End Function

        ''' <summary>
        ''' Every AD domain, the longest FQDN first, so that a child domain comes before its parent.
        ''' </summary>
        Public Function QueryAllDomainsSortedByFQDNLength() As DataTable
            Return Query("SELECT * FROM ADDomains ORDER BY CHAR_LENGTH(FQDN) DESC, ADDomainID")
        End Function

        ''' <summary>
        ''' "netbios\sam" in lower case, from the first row of ADDomainsTable whose FQDN the DC= parts
        ''' of DistinguishedName end with; "" when none does.
        ''' </summary>
        Public Function GetUsersDomainNetBIOSFromDistinguishedName(ByVal ADDomainsTable As DataTable, ByVal SamAccountName As String, ByVal DistinguishedName As String, ByVal UserName As String, ByVal Password As String) As String
            Dim DomainParts As New List(Of String)
            For Each Part As String In DistinguishedName.Split(","c)
                If Part.Trim.StartsWith("DC=", StringComparison.OrdinalIgnoreCase) Then DomainParts.Add(Part.Trim.Substring(3))
            Next
            Dim Domain As String = String.Join(".", DomainParts)

            For Each ADDomainRow As DataRow In ADDomainsTable.Rows
                If Domain.EndsWith(ADDomainRow.Item("FQDN").ToString, StringComparison.OrdinalIgnoreCase) Then Return LCase(ADDomainRow.Item("ADDomainNetBIOS").ToString + "\" + SamAccountName)
            Next
            Return ""
        End Function

    End Module

End Namespace
