' Stand-in for System.DirectoryServices, which Mono can't run against Active Directory: only the
' members the page calls, doing their work over LDAP through Novell.Directory.Ldap.
Namespace System.DirectoryServices

    Public Enum AuthenticationTypes
        Secure = 1
        SecureSocketsLayer = 2
    End Enum

    Public Enum SearchScope
        Base = 0
        OneLevel = 1
        Subtree = 2
    End Enum

    ''' <summary>
    ''' An object of the directory at Path, "LDAP://host[:port]" for the domain's default naming
    ''' context or "LDAP://host[:port]/DN". Each call binds anew.
    ''' </summary>
    Public Class DirectoryEntry
        Implements IDisposable

        Private ReadOnly UserName As String
        Private ReadOnly Password As String
        Private ReadOnly AuthenticationType As AuthenticationTypes
        Private LoadedProperties As PropertyCollection

        Public Property Path As String

        Public Sub New(ByVal path As String, ByVal username As String, ByVal password As String, ByVal authenticationType As AuthenticationTypes)
            Me.Path = path
            Me.UserName = username
            Me.Password = password
            Me.AuthenticationType = authenticationType
        End Sub

        ''' <summary>
        ''' The object's attributes, read once.
        ''' </summary>
        Public ReadOnly Property Properties As PropertyCollection
            Get
                If LoadedProperties Is Nothing Then LoadedProperties = New PropertyCollection(Search("(objectClass=*)", SearchScope.Base, 0)(0))
                Return LoadedProperties
            End Get
        End Property

        Private ReadOnly Property Host As String
            Get
                Return Path.Substring("LDAP://".Length).Split("/"c)(0)
            End Get
        End Property

        ''' <summary>
        ''' The entry of another object of the same directory, with the same credentials.
        ''' </summary>
        Friend Function Relative(ByVal DistinguishedName As String) As DirectoryEntry
            Return New DirectoryEntry("LDAP://" + Host + "/" + DistinguishedName, UserName, Password, AuthenticationType)
        End Function

        ''' <summary>
        ''' The entry of an object that a search found, holding the attributes read with it.
        ''' </summary>
        Friend Function Relative(ByVal Found As LdapEntry) As DirectoryEntry
            Dim FoundEntry As DirectoryEntry = Relative(Found.DN)
            FoundEntry.LoadedProperties = New PropertyCollection(Found)
            Return FoundEntry
        End Function

        Friend Function Search(ByVal Filter As String, ByVal Scope As SearchScope, ByVal PageSize As Integer) As List(Of LdapEntry)
            Return Ldap.Search(Host, (AuthenticationType And AuthenticationTypes.SecureSocketsLayer) <> 0, UserName, Password, Path.Substring("LDAP://".Length + Host.Length).TrimStart("/"c), Scope, Filter, PageSize)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class DirectorySearcher
        Implements IDisposable

        Private ReadOnly SearchRoot As DirectoryEntry

        Public Property Filter As String = "(objectClass=*)"
        Public Property SearchScope As SearchScope = SearchScope.Subtree
        ''' <summary>
        ''' Above 0, the search is paged.
        ''' </summary>
        Public Property PageSize As Integer

        Public Sub New(ByVal searchRoot As DirectoryEntry)
            Me.SearchRoot = searchRoot
        End Sub

        Public Function FindAll() As SearchResultCollection
            Dim Results As New SearchResultCollection
            Results.AddRange(SearchRoot.Search(Filter, SearchScope, PageSize).ConvertAll(Function(Found) New SearchResult(SearchRoot.Relative(Found))))
            Return Results
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class SearchResultCollection
        Inherits List(Of SearchResult)
        Implements IDisposable

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class SearchResult
        Private ReadOnly Entry As DirectoryEntry

        Friend Sub New(ByVal Entry As DirectoryEntry)
            Me.Entry = Entry
        End Sub

        Public ReadOnly Property Properties As PropertyCollection
            Get
                Return Entry.Properties
            End Get
        End Property

        Public Function GetDirectoryEntry() As DirectoryEntry
            Return Entry
        End Function
    End Class

    ''' <summary>
    ''' An object's attributes by name, in any case. Binary ones hold Byte() values, the others
    ''' strings.
    ''' </summary>
    Public Class PropertyCollection
        Inherits Dictionary(Of String, PropertyValueCollection)

        Private Shared ReadOnly BinaryAttributes As New HashSet(Of String)({"objectSid", "objectGUID"}, StringComparer.OrdinalIgnoreCase)

        Friend Sub New(ByVal Entry As LdapEntry)
            MyBase.New(StringComparer.OrdinalIgnoreCase)
            For Each Attribute As LdapAttribute In Entry.getAttributeSet
                Dim Values As New PropertyValueCollection
                If BinaryAttributes.Contains(Attribute.Name) Then
                    For Each Value As SByte() In Attribute.ByteValueArray
                        Dim Bytes(Value.Length - 1) As Byte
                        Buffer.BlockCopy(Value, 0, Bytes, 0, Value.Length)
                        Values.Add(Bytes)
                    Next
                Else
                    Values.AddRange(Attribute.StringValueArray)
                End If
                Add(Attribute.Name, Values)
            Next
        End Sub

        Public Function Contains(ByVal propertyName As String) As Boolean
            Return ContainsKey(propertyName)
        End Function

        ''' <summary>
        ''' The first value as text; Nothing when the object has no such attribute.
        ''' </summary>
        Friend Function Text(ByVal Name As String) As String
            Return If(Contains(Name), CStr(Me(Name).Value), Nothing)
        End Function
    End Class

    Public Class PropertyValueCollection
        Inherits List(Of Object)

        ''' <summary>
        ''' The first value; Nothing when there is none.
        ''' </summary>
        Public ReadOnly Property Value As Object
            Get
                Return If(Count = 0, Nothing, Me(0))
            End Get
        End Property
    End Class

End Namespace
