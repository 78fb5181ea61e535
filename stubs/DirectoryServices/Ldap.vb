' Stand-in for the LDAP work of Active Directory Service Interfaces, under the stand-ins for
' System.DirectoryServices and System.DirectoryServices.AccountManagement: it hands that work on to
' Novell.Directory.Ldap.
Namespace System.DirectoryServices

    Friend Module Ldap

        Private Const PagedResultsControl As String = "1.2.840.113556.1.4.319"

        ' One connection for each host, kept open as ADSI keeps its own: disconnecting would close the
        ' TLS stream under Novell's reader thread, which then fails outside any handler and ends the
        ' process.
        Private ReadOnly Connections As New Dictionary(Of String, LdapConnection)

        ''' <summary>
        ''' Every entry that the search finds on "host[:port]" (389, or 636 with SSL), page by page when
        ''' PageSize is above 0, bound with the credentials given; referrals are skipped. An empty
        ''' BaseDN stands for the domain's default naming context.
        ''' </summary>
        Friend Function Search(ByVal Host As String, ByVal SecureSocketsLayer As Boolean, ByVal UserName As String, ByVal Password As String, ByVal BaseDN As String, ByVal Scope As Integer, ByVal Filter As String, ByVal PageSize As Integer) As List(Of LdapEntry)
            Dim Entries As New List(Of LdapEntry)
            Dim Constraints As New LdapSearchConstraints()
            Constraints.MaxResults = 0
            Dim Cookie() As SByte = {}
            Try
                SyncLock Connections
                    Dim Connection As LdapConnection = Nothing
                    If Not Connections.TryGetValue(Host + "/" + SecureSocketsLayer.ToString, Connection) OrElse Not Connection.Connected Then
                        Dim HostAndPort() As String = Host.Split(":"c)
                        Connection = New LdapConnection()
                        GC.SuppressFinalize(Connection)
                        Connection.SecureSocketLayer = SecureSocketsLayer
                        Connection.Connect(HostAndPort(0), If(HostAndPort.Length > 1, CInt(HostAndPort(1)), If(SecureSocketsLayer, LdapConnection.DEFAULT_SSL_PORT, LdapConnection.DEFAULT_PORT)))
                        Connections(Host + "/" + SecureSocketsLayer.ToString) = Connection
                    End If
                    Connection.Bind(UserName, Password)

                    If BaseDN = "" Then BaseDN = Connection.Read("", {"defaultNamingContext"}).getAttribute("defaultNamingContext").StringValue
                    Do
                        If PageSize > 0 Then
                            Dim PageRequest As New Asn1Sequence(2)
                            PageRequest.add(New Asn1Integer(PageSize))
                            PageRequest.add(New Asn1OctetString(Cookie))
                            Constraints.setControls(New LdapControl(PagedResultsControl, False, PageRequest.getEncoding(New LBEREncoder())))
                        End If
                        Dim Results As LdapSearchResults = Connection.Search(BaseDN, Scope, Filter, Nothing, False, Constraints)
                        While Results.hasMore
                            Try
                                Entries.Add(Results.next)
                            Catch ex As LdapReferralException
                            End Try
                        End While
                        Cookie = Nothing
                        For Each Control As LdapControl In If(Results.ResponseControls, {})
                            If Control.ID = PagedResultsControl Then Cookie = CType(CType(New LBERDecoder().decode(Control.getValue), Asn1Sequence).get_Renamed(1), Asn1OctetString).byteValue
                        Next
                    Loop While PageSize > 0 AndAlso Cookie IsNot Nothing AndAlso Cookie.Length > 0
                End SyncLock
            Catch ex As LdapException
                Throw Translate(ex)
            End Try
            Return Entries
        End Function

        ''' <summary>
        ''' The failures the page tells apart get the messages that Windows gives for them.
        ''' </summary>
        Private Function Translate(ByVal ex As LdapException) As Exception
            Select Case ex.ResultCode
                Case LdapException.CONNECT_ERROR, LdapException.SERVER_DOWN
                    Return New Exception("The specified domain either does not exist or could not be contacted.", ex)
                Case LdapException.NO_SUCH_ATTRIBUTE
                    Return New Exception("The specified directory service attribute or value does not exist.", ex)
            End Select
            Return ex
        End Function

    End Module

End Namespace
