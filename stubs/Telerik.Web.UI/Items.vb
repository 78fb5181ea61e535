' Stand-in for the item types of Telerik UI for ASP.NET AJAX (Telerik.Web.UI), which no registry here
' serves: only the members the page uses. Items are serializable so that they, their attributes and
' their selection live in the view state of the list that holds them.

<Serializable>
Public Class ControlItem
    Public Property Text As String = ""
    Public Property Value As String = ""
    Public Property Selected As Boolean
    ' A missing key reads as Nothing.
    Public ReadOnly Property Attributes As New NameValueCollection
End Class

<Serializable>
Public Class RadComboBoxItem
    Inherits ControlItem
End Class

<Serializable>
Public Class RadListBoxItem
    Inherits ControlItem

    Public Property ImageUrl As String = ""

    Public Sub New(ByVal text As String, ByVal value As String)
        Me.Text = text
        Me.Value = value
    End Sub
End Class

<Serializable>
Public Class ControlItemCollection(Of T As ControlItem)
    Inherits List(Of T)

    ''' <summary>
    ''' Nothing when no item has the value.
    ''' </summary>
    Public Function FindItemByValue(ByVal value As String) As T
        Return Find(Function(Item) Item.Value = value)
    End Function
End Class

Public Class AjaxSetting
    Public Property AjaxControlID As String
    Public ReadOnly Property UpdatedControls As New List(Of AjaxUpdatedControl)
End Class

Public Class AjaxUpdatedControl
    Public Property ControlID As String
    Public Property LoadingPanelID As String
    Public Property UpdatePanelRenderMode As UpdatePanelRenderMode
End Class

Public Class RadComboBoxSelectedIndexChangedEventArgs
    Inherits EventArgs
End Class

Public Enum TabStripOrientation
    HorizontalTop
End Enum

Public Enum ListBoxSelectionMode
    [Single]
End Enum

Public Enum RadListBoxSort
    None
    Ascending
End Enum
