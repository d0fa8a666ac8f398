' Stand-in for the Telerik.Web.UI control library, which no registry serves: only the types and
' members that the Backup Now page uses. The controls render their children as plain HTML; the
' AJAX settings are held but every postback stays a full one.
Namespace Telerik.Web.UI

    ''' <summary>
    ''' Writes only each tab's encoded text, run together with no markup or links, unlike Telerik's
    ''' RadTabStrip, which renders each tab as a clickable list item.
    ''' </summary>
    Public Class RadScriptManager
        Inherits ScriptManager
    End Class

    Public Class RadCodeBlock
        Inherits Control
    End Class

    Public Class RadWebControl
        Inherits WebControl

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Div)
        End Sub
    End Class

    Public Class RadDataBoundControl
        Inherits RadWebControl

        Public Property Skin As String
    End Class

    Public Class AjaxClientEvents
    End Class

    Public Class RadAjaxControl
        Inherits RadWebControl

        Public ReadOnly Property ClientEvents As New AjaxClientEvents
    End Class

    Public Class RadAjaxPanel
        Inherits RadAjaxControl
    End Class

    Public Class RadAjaxManager
        Inherits RadAjaxControl

        Public ReadOnly Property AjaxSettings As New AjaxSettingsCollection

        ' Shows the text in the browser once the page has loaded.
        Public Sub Alert(text As String)
            ScriptManager.RegisterStartupScript(Page, GetType(RadAjaxManager), "radalert", "alert(" & HttpUtility.JavaScriptStringEncode(text, True) & ");", True)
        End Sub
    End Class

    Public Class AjaxUpdatedControl
        Public Property ControlID As String
    End Class

    Public Class AjaxUpdatedControlsCollection
        Inherits List(Of AjaxUpdatedControl)
    End Class

    Public Class AjaxSetting
        Public Property AjaxControlID As String
        Public ReadOnly Property UpdatedControls As New AjaxUpdatedControlsCollection
    End Class

    Public Class AjaxSettingsCollection
        Inherits List(Of AjaxSetting)
    End Class

    Public Enum TabStripOrientation
        HorizontalTop
    End Enum

    Public Class RadTab
        Inherits Control

        Public Property Text As String
    End Class

    Public Class RadTabCollection
        Inherits List(Of RadTab)
    End Class

    Public Class RadTabStrip
        Inherits RadDataBoundControl

        Public Property Orientation As TabStripOrientation
        Public Property SelectedIndex As Integer
        Public Property MultiPageID As String
        Public Property CausesValidation As Boolean
        Public ReadOnly Property Tabs As New RadTabCollection

        Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
            For Each tab As RadTab In Tabs
                writer.WriteEncodedText(tab.Text)
            Next
        End Sub
    End Class

    Public Class RadMultiPage
        Inherits RadWebControl

        Public Property SelectedIndex As Integer
    End Class

    Public Class RadPageView
        Inherits RadWebControl

        ''' <summary>
        ''' Selected is only held here and every page view renders its children; Telerik's
        ''' RadMultiPage displays only the selected view.
        ''' </summary>
        Public Property Selected As Boolean
    End Class

End Namespace
