<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The page as a browser sees it from the README's start: the session cookie is kept, and the form is
''' posted back to its action with its hidden fields, text boxes and selections.
''' </summary>
Public Class PageSession
    Public Const Address As String = "http://localhost:8080/admin/securitygroups/testad.aspx"

    Private ReadOnly Client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer, .AllowAutoRedirect = False})
    Private PageUri As Uri

    Public Property Response As HttpResponseMessage
    Public Property Html As String

    Public Sub Open(Optional ByVal Query As String = "")
        PageUri = New Uri(Address + Query)
        Read(Client.GetAsync(PageUri).Result)
    End Sub

    ''' <summary>
    ''' Posts the form back with the named fields set: Changes holds names and values in turn.
    ''' </summary>
    Public Sub Post(ByVal ParamArray Changes() As String)
        Dim Fields As New Dictionary(Of String, String)
        For Each Input As Match In Regex.Matches(Html, "<input [^>]*>")
            If Attribute(Input.Value, "type") = "hidden" OrElse Attribute(Input.Value, "type") = "text" Then Fields(Attribute(Input.Value, "name")) = If(Attribute(Input.Value, "value"), "")
        Next
        For Each List As Match In Regex.Matches(Html, "<select [^>]*name=""([^""]+)""[^>]*>(.*?)</select>", RegexOptions.Singleline)
            For Each Item In Options(List.Groups(1).Value).FindAll(Function(Found) Found.Selected)
                Fields(List.Groups(1).Value) = Item.Value
            Next
        Next
        For i As Integer = 0 To Changes.Length - 1 Step 2
            Fields(Changes(i)) = Changes(i + 1)
        Next
        PageUri = New Uri(PageUri, Attribute(Regex.Match(Html, "<form [^>]*>").Value, "action"))
        Read(Client.PostAsync(PageUri, New FormUrlEncodedContent(Fields)).Result)
    End Sub

    Private Sub Read(ByVal Answer As HttpResponseMessage)
        Response = Answer
        Html = Answer.Content.ReadAsStringAsync.Result
    End Sub

    Public Sub Search(ByVal SecurityGroupName As String, Optional ByVal LdapFilter As String = "")
        Post("SecurityGroupName", SecurityGroupName, "ADDomainLDAP", LdapFilter, "SearchButton.x", "8", "SearchButton.y", "8")
    End Sub

    Public Sub PickGroup(ByVal Name As String)
        Post("SecurityGroupListBox", Options("SecurityGroupListBox").Find(Function(Item) Item.Text = Name).Value, "__EVENTTARGET", "SecurityGroupListBox")
    End Sub

    Public Sub PickDomain(ByVal FQDN As String)
        Post("ADDomainComboBox", Options("ADDomainComboBox").Find(Function(Item) Item.Text = FQDN).Value, "__EVENTTARGET", "ADDomainComboBox")
    End Sub

    Public Function Status() As String
        Return Regex.Match(Html, "<span id=""StatusLabel""[^>]*>(.*?)</span>").Groups(1).Value
    End Function

    Public Function DebugOutput() As String
        Return Regex.Match(Html, "<span id=""DebugLabel""[^>]*>(.*?)</span>", RegexOptions.Singleline).Groups(1).Value
    End Function

    ''' <summary>
    ''' The options of a list as shown, each with its value, text and whether it is selected.
    ''' </summary>
    Public Function Options(ByVal ListName As String) As List(Of (Value As String, Text As String, Selected As Boolean))
        Dim Found As New List(Of (Value As String, Text As String, Selected As Boolean))
        Dim List As String = Regex.Match(Html, "<select [^>]*name=""" + ListName + """[^>]*>(.*?)</select>", RegexOptions.Singleline).Groups(1).Value
        For Each Item As Match In Regex.Matches(List, "<option ([^>]*)>\s*(.*?)\s*</option>", RegexOptions.Singleline)
            Found.Add((Attribute(Item.Value, "value"), WebUtility.HtmlDecode(Item.Groups(2).Value), Item.Groups(1).Value.Contains("selected=""selected""")))
        Next
        Return Found
    End Function

    Private Shared Function Attribute(ByVal Tag As String, ByVal Name As String) As String
        Dim Found As Match = Regex.Match(Tag, "\s" + Name + "=""([^""]*)""")
        Return If(Found.Success, WebUtility.HtmlDecode(Found.Groups(1).Value), Nothing)
    End Function
End Class

''' <summary>
''' Changes to the sample database, which each test that makes one puts back.
''' </summary>
Public Module SampleDatabase
    Public Sub Execute(ByVal Sql As String)
        Using Connection As New MySqlConnection("Server=127.0.0.1;Port=3306;Database=securitygroups;User ID=securitygroups;Password=Sample-Db-Passw0rd")
            Connection.Open()
            Using Command As New MySqlCommand(Sql, Connection)
                Command.ExecuteNonQuery()
            End Using
        End Using
    End Sub
End Module
