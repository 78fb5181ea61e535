' Stand-in for the controls of Telerik UI for ASP.NET AJAX (Telerik.Web.UI), which no registry here
' serves: only the members the page uses, rendered as plain HTML with full postbacks (no partial-page
' updates). None of them is a naming container, so the page's script finds its controls by ID.

''' <summary>
''' A select element. Its items live in view state; each option posts its item's value, and the
''' selection comes from the posted form.
''' </summary>
Public MustInherit Class RadSelectControl(Of T As ControlItem)
    Inherits WebControl
    Implements IPostBackDataHandler

    ''' <summary>
    ''' Ignored in this stub, which renders no skin, unlike Telerik, where the skin sets the
    ''' control's look.
    ''' </summary>
    Public Property Skin As String
    Public Property AutoPostBack As Boolean
    Public Property Items As New ControlItemCollection(Of T)

    ''' <summary>
    ''' -1 when no item is selected.
    ''' </summary>
    Public Property SelectedIndex As Integer
        Get
            Return Items.FindIndex(Function(Item) Item.Selected)
        End Get
        Set(ByVal value As Integer)
            For i As Integer = 0 To Items.Count - 1
                Items(i).Selected = (i = value)
            Next
        End Set
    End Property

    Public ReadOnly Property SelectedItem As T
        Get
            Return Items.Find(Function(Item) Item.Selected)
        End Get
    End Property

    Protected Overrides ReadOnly Property TagKey As HtmlTextWriterTag
        Get
            Return HtmlTextWriterTag.Select
        End Get
    End Property

    Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
        MyBase.OnPreRender(e)
        Page.RegisterRequiresPostBack(Me)
    End Sub

    Protected Overrides Sub AddAttributesToRender(ByVal writer As HtmlTextWriter)
        writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
        If AutoPostBack Then writer.AddAttribute(HtmlTextWriterAttribute.Onchange, Page.ClientScript.GetPostBackEventReference(Me, ""))
        MyBase.AddAttributesToRender(writer)
    End Sub

    Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
        For Each Item As T In ShownItems()
            writer.AddAttribute(HtmlTextWriterAttribute.Value, Item.Value)
            If Item.Selected Then writer.AddAttribute(HtmlTextWriterAttribute.Selected, "selected")
            AddItemAttributesToRender(writer, Item)
            writer.RenderBeginTag(HtmlTextWriterTag.Option)
            writer.WriteEncodedText(Item.Text)
            writer.RenderEndTag()
        Next
    End Sub

    Protected Overridable Function ShownItems() As IEnumerable(Of T)
        Return Items
    End Function

    Protected Overridable Sub AddItemAttributesToRender(ByVal writer As HtmlTextWriter, ByVal Item As T)
    End Sub

    Protected Overrides Function SaveViewState() As Object
        Return New Pair(MyBase.SaveViewState(), Items)
    End Function

    Protected Overrides Sub LoadViewState(ByVal savedState As Object)
        Dim State As Pair = CType(savedState, Pair)
        MyBase.LoadViewState(State.First)
        Items = CType(State.Second, ControlItemCollection(Of T))
    End Sub

    Public Function LoadPostData(ByVal postDataKey As String, ByVal postCollection As NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
        Dim PostedValue As String = postCollection(postDataKey)
        Dim PostedIndex As Integer = If(PostedValue Is Nothing, -1, Items.FindIndex(Function(Item) Item.Value = PostedValue))
        If PostedIndex = SelectedIndex Then Return False
        SelectedIndex = PostedIndex
        Return True
    End Function

    Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
        OnSelectedIndexChanged()
    End Sub

    Protected MustOverride Sub OnSelectedIndexChanged()
End Class

Public Class RadComboBox
    Inherits RadSelectControl(Of RadComboBoxItem)

    Public Property CausesValidation As Boolean

    Public Event SelectedIndexChanged(ByVal sender As Object, ByVal e As RadComboBoxSelectedIndexChangedEventArgs)

    Protected Overrides Sub OnSelectedIndexChanged()
        RaiseEvent SelectedIndexChanged(Me, New RadComboBoxSelectedIndexChangedEventArgs)
    End Sub
End Class

Public Class RadListBox
    Inherits RadSelectControl(Of RadListBoxItem)

    ''' <summary>
    ''' Ignored: the select never renders as multiple and a postback selects at most one item, while
    ''' Telerik's Multiple mode lets several items be selected at once.
    ''' </summary>
    Public Property SelectionMode As ListBoxSelectionMode
    Public Property Sort As RadListBoxSort
    ''' <summary>
    ''' Never rendered or called here, while Telerik runs the named client-side function when the
    ''' selection changes.
    ''' </summary>
    Public Property OnClientSelectedIndexChanged As String

    Public Event SelectedIndexChanged As EventHandler

    Public ReadOnly Property SelectedItems As List(Of RadListBoxItem)
        Get
            Return Items.FindAll(Function(Item) Item.Selected)
        End Get
    End Property

    ''' <summary>
    ''' "" when no item is selected.
    ''' </summary>
    Public ReadOnly Property SelectedValue As String
        Get
            Return If(SelectedItem Is Nothing, "", SelectedItem.Value)
        End Get
    End Property

    Public Sub ClearSelection()
        SelectedIndex = -1
    End Sub

    Protected Overrides Sub AddAttributesToRender(ByVal writer As HtmlTextWriter)
        writer.AddAttribute(HtmlTextWriterAttribute.Size, "10")
        MyBase.AddAttributesToRender(writer)
    End Sub

    Protected Overrides Function ShownItems() As IEnumerable(Of RadListBoxItem)
        If Sort = RadListBoxSort.Ascending Then Return Items.OrderBy(Function(Item) Item.Text)
        Return Items
    End Function

    Protected Overrides Sub AddItemAttributesToRender(ByVal writer As HtmlTextWriter, ByVal Item As RadListBoxItem)
        If Item.ImageUrl <> "" Then writer.AddAttribute(HtmlTextWriterAttribute.Style, "background-image: url(" + ResolveClientUrl(Item.ImageUrl) + "); background-repeat: no-repeat; background-position: left center; padding-left: 16px;")
    End Sub

    Protected Overrides Sub OnSelectedIndexChanged()
        RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
    End Sub
End Class

Public Class RadTabStrip
    Inherits WebControl

    Public Property Skin As String
    Public Property Orientation As TabStripOrientation
    Public Property SelectedIndex As Integer
    ''' <summary>
    ''' Links nothing in this stub: the tabs render as plain spans that neither post back nor switch
    ''' the RadMultiPage. The real RadTabStrip selects the page view of the multi-page it names when
    ''' a tab is clicked.
    ''' </summary>
    Public Property MultiPageID As String
    Public Property CausesValidation As Boolean
    Public ReadOnly Property Tabs As New List(Of RadTab)

    Public Sub New()
        MyBase.New(HtmlTextWriterTag.Div)
    End Sub

    Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
        For Each Tab As RadTab In Tabs
            writer.AddAttribute(HtmlTextWriterAttribute.Class, If(Tabs.IndexOf(Tab) = SelectedIndex, "rtsSelected", "rtsTab"))
            writer.RenderBeginTag(HtmlTextWriterTag.Span)
            writer.WriteEncodedText(Tab.Text)
            writer.RenderEndTag()
        Next
    End Sub
End Class

Public Class RadTab
    Inherits Control

    Public Property Text As String
End Class

''' <summary>
''' Renders only its selected page view, and whatever else it holds.
''' </summary>
Public Class RadMultiPage
    Inherits Panel

    Public Property SelectedIndex As Integer

    Protected Overrides Sub RenderChildren(ByVal writer As HtmlTextWriter)
        Dim PageViews As List(Of RadPageView) = Controls.OfType(Of RadPageView).ToList
        For Each Child As Control In Controls
            ' Leaves unselected page views out of the markup, while Telerik's RadMultiPage renders
            ' them hidden unless RenderSelectedPageOnly is set.
            If Not TypeOf Child Is RadPageView OrElse PageViews.IndexOf(CType(Child, RadPageView)) = SelectedIndex Then Child.RenderControl(writer)
        Next
    End Sub
End Class

Public Class RadPageView
    Inherits Panel
End Class

Public Class RadAjaxPanel
    Inherits Panel
End Class

''' <summary>
''' Shown only during partial-page updates, which full postbacks never make: hidden.
''' </summary>
Public Class RadAjaxLoadingPanel
    Inherits Panel

    Public Property IsSticky As Boolean

    Protected Overrides Sub AddAttributesToRender(ByVal writer As HtmlTextWriter)
        writer.AddStyleAttribute(HtmlTextWriterStyle.Display, "none")
        MyBase.AddAttributesToRender(writer)
    End Sub
End Class

Public Class RadCodeBlock
    Inherits Control
End Class

Public Class RadScriptManager
    Inherits Control

    Public Property AsyncPostBackTimeout As Integer
End Class

''' <summary>
''' Keeps its AJAX settings as set; renders only the message of Alert, shown when the response has
''' loaded.
''' </summary>
Public Class RadAjaxManager
    Inherits WebControl

    Private AlertMessage As String

    Public ReadOnly Property AjaxSettings As New List(Of AjaxSetting)

    Public Sub Alert(ByVal message As String)
        AlertMessage = message
    End Sub

    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        If AlertMessage IsNot Nothing Then writer.Write("<script type=""text/javascript"">window.addEventListener('load', function () { alert(" + HttpUtility.JavaScriptStringEncode(AlertMessage, True) + "); });</script>")
    End Sub
End Class
