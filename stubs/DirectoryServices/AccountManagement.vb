' Stand-in for System.DirectoryServices.AccountManagement, which Mono lacks: only the members the
' page calls, doing their work over LDAP through the stand-in for System.DirectoryServices.
Namespace System.DirectoryServices.AccountManagement

    Public Enum ContextType
        Domain = 1
    End Enum

    <Flags>
    Public Enum ContextOptions
        Negotiate = 1
        SecureSocketLayer = 2
    End Enum

    Public Enum IdentityType
        DistinguishedName
    End Enum

    ''' <summary>
    ''' A domain reached at "host[:port]", under its default naming context or under container.
    ''' </summary>
    Public Class PrincipalContext
        Implements IDisposable

        Friend ReadOnly Root As DirectoryEntry

        Public Sub New(ByVal contextType As ContextType, ByVal name As String, ByVal userName As String, ByVal password As String)
            Me.New(contextType, name, Nothing, ContextOptions.Negotiate, userName, password)
        End Sub

        Public Sub New(ByVal contextType As ContextType, ByVal name As String, ByVal container As String, ByVal options As ContextOptions, ByVal userName As String, ByVal password As String)
            Root = New DirectoryEntry("LDAP://" + name + "/" + container, userName, password, If((options And ContextOptions.SecureSocketLayer) <> 0, AuthenticationTypes.SecureSocketsLayer, AuthenticationTypes.Secure))
        End Sub

        ''' <summary>
        ''' The object at DistinguishedName if it matches Filter, else Nothing.
        ''' </summary>
        Friend Function Read(ByVal DistinguishedName As String, ByVal Filter As String) As DirectoryEntry
            Dim Found As List(Of LdapEntry) = Root.Relative(DistinguishedName).Search(Filter, SearchScope.Base, 0)
            Return If(Found.Count = 0, Nothing, Root.Relative(Found(0)))
        End Function

        ''' <summary>
        ''' Does nothing, while the real PrincipalContext.Dispose releases the context's
        ''' connections; here the Ldap module keeps each host's connection open.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public MustInherit Class Principal
        Implements IDisposable

        Private ReadOnly Entry As DirectoryEntry

        Public ReadOnly Property Context As PrincipalContext

        Friend Sub New(ByVal Context As PrincipalContext, ByVal Entry As DirectoryEntry)
            Me.Context = Context
            Me.Entry = Entry
        End Sub

        Friend ReadOnly Property Properties As PropertyCollection
            Get
                Return Entry.Properties
            End Get
        End Property

        Public ReadOnly Property DistinguishedName As String
            Get
                Return Properties.Text("distinguishedName")
            End Get
        End Property

        ''' <summary>
        ''' The most specific of the object's classes, such as "user" or "group".
        ''' </summary>
        Public ReadOnly Property StructuralObjectClass As String
            Get
                Return CStr(Properties("objectClass").Last)
            End Get
        End Property

        Public ReadOnly Property SamAccountName As String
            Get
                Return Properties.Text("sAMAccountName")
            End Get
        End Property

        Public ReadOnly Property DisplayName As String
            Get
                Return Properties.Text("displayName")
            End Get
        End Property

        Public Function GetUnderlyingObject() As Object
            Return Entry
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class GroupPrincipal
        Inherits Principal

        Friend Sub New(ByVal Context As PrincipalContext, ByVal Entry As DirectoryEntry)
            MyBase.New(Context, Entry)
        End Sub

        ''' <summary>
        ''' The group whose SID is identityValue ("S-1-5-..."); Nothing when none has it.
        ''' </summary>
        Public Shared Function FindByIdentity(ByVal context As PrincipalContext, ByVal identityValue As String) As GroupPrincipal
            ' Matches identityValue only as a SID string and takes the first hit, while the real
            ' FindByIdentity also accepts a SAM account name, name, GUID or distinguished name and
            ' throws MultipleMatchesException when several principals match.
            Dim Found As List(Of LdapEntry) = context.Root.Search("(&(objectClass=group)(objectSid=" + identityValue + "))", SearchScope.Subtree, 0)
            Return If(Found.Count = 0, Nothing, New GroupPrincipal(context, context.Root.Relative(Found(0))))
        End Function

        ''' <summary>
        ''' With recursive True, the members of nested groups take the place of those groups, each
        ''' member once.
        ''' </summary>
        Public Function GetMembers(ByVal recursive As Boolean) As PrincipalSearchResult(Of Principal)
            Dim Members As New PrincipalSearchResult(Of Principal)
            AddMembers(Me, recursive, Members, New HashSet(Of String)({DistinguishedName}, StringComparer.OrdinalIgnoreCase))
            Return Members
        End Function

        Private Sub AddMembers(ByVal Group As GroupPrincipal, ByVal Recursive As Boolean, ByVal Members As PrincipalSearchResult(Of Principal), ByVal Seen As HashSet(Of String))
            If Not Group.Properties.Contains("member") Then Return
            For Each MemberDN As String In Group.Properties("member")
                If Seen.Add(MemberDN) Then
                    Dim Member As DirectoryEntry = Context.Read(MemberDN, "(objectClass=*)")
                    If Member.Properties("objectClass").Contains("group") Then
                        Dim NestedGroup As New GroupPrincipal(Context, Member)
                        If Recursive Then AddMembers(NestedGroup, True, Members, Seen) Else Members.Add(NestedGroup)
                    Else
                        Members.Add(New UserPrincipal(Context, Member))
                    End If
                End If
            Next
        End Sub
    End Class

    Public Class UserPrincipal
        Inherits Principal

        Friend Sub New(ByVal Context As PrincipalContext, ByVal Entry As DirectoryEntry)
            MyBase.New(Context, Entry)
        End Sub

        ''' <summary>
        ''' The user at the distinguished name identityValue; Nothing when that object is no user.
        ''' </summary>
        Public Shared Function FindByIdentity(ByVal context As PrincipalContext, ByVal identityType As IdentityType, ByVal identityValue As String) As UserPrincipal
            ' Ignores identityType and always reads identityValue as a distinguished name, while
            ' the real method looks the value up by the identity type given.
            Dim Found As DirectoryEntry = context.Read(identityValue, "(objectClass=user)")
            Return If(Found Is Nothing, Nothing, New UserPrincipal(context, Found))
        End Function

        Public ReadOnly Property GivenName As String
            Get
                Return Properties.Text("givenName")
            End Get
        End Property

        Public ReadOnly Property Surname As String
            Get
                Return Properties.Text("sn")
            End Get
        End Property

        Public ReadOnly Property EmailAddress As String
            Get
                Return Properties.Text("mail")
            End Get
        End Property

        ''' <summary>
        ''' From userAccountControl's ACCOUNTDISABLE flag; Nothing when the attribute can't be read.
        ''' </summary>
        Public ReadOnly Property Enabled As Boolean?
            Get
                If Not Properties.Contains("userAccountControl") Then Return Nothing
                Return (CInt(Properties.Text("userAccountControl")) And 2) = 0
            End Get
        End Property
    End Class

    Public Class PrincipalSearchResult(Of T)
        Inherits List(Of T)
        Implements IDisposable

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
