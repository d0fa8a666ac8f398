Option Strict On
Option Explicit On

Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    ''' <summary>
    ''' Builds the full control tree for the backup page, from doctype, head and body down to a
    ''' Telerik AJAX panel, a progress log, status controls and several hidden link buttons.
    ''' FrameworkInitialize calls __BuildControlTree, which calls one builder method per element;
    ''' each builder creates its control, stores it in the page's field, and returns it so the
    ''' parent can add it in markup order. The client script drives the backup. The visible Start
    ''' Backup button clicks the hidden RestartServicesButton through its href, and the
    ''' RadAjaxManager settings make each hidden button's postback refresh StatusLabel and
    ''' BackupValid. Shared state is limited to the dependency cache and the reflected trace method,
    ''' both set once for all instances.
    ''' </summary>
    <CompilerGlobalScope()>
    Public Class admin_backups_backupnow_aspx
        Inherits Global.admin_backups_backupnow
        Implements System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' Shared across every instance of the page; it flips to True after the first constructor
        ''' has built the dependency list, so later instances skip that work.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Holds the wrapped dependency list built in the constructor; FrameworkInitialize
        ''' re-registers it on every request so edits to either listed file invalidate the page.
        ''' </summary>
        Private Shared __fileDependencies As Object
        ''' <summary>
        ''' Resolved once when the type initializes. It stays Nothing when the tracing assembly
        ''' can't be loaded, and then every __PageInspector_SetTraceData call does nothing.
        ''' </summary>
        Private Shared __PageInspector_SetTraceDataMethod As MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        <DebuggerNonUserCode()>
        Public Sub New()
            ' The base constructor runs first so the inherited page state exists before the path
            ' and server settings below are touched.
            MyBase.New()
            ' Gives the page its app-relative location, so "~/" URLs on the controls below resolve
            ' against the site root for this page.
            Me.AppRelativeVirtualPath = "~/admin/backups/backupnow.aspx"
            ' Only the first instance pays for building the dependencies; the flag is set only
            ' after the shared field is filled.
            If Not __initialized Then
                ' A VB upper bound of 1 gives a two-element array: the markup file and its code
                ' file.
                Dim dependencies(1) As String
                dependencies(0) = "~/admin/backups/backupnow.aspx"
                dependencies(1) = "~/admin/backups/backupnow.aspx.vb"
                ' The wrapped form is what AddWrappedFileDependencies expects later in
                ' FrameworkInitialize.
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' ScriptTimeout is in seconds, so 30,000,000 is about 347 days; a long backup request
            ' is effectively never cut off by the server's script timeout.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False means the page does not hook handlers such as Page_Load by method name;
        ''' any handler must be attached explicitly.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As LiteralControl
            ' Opens the output with two blank lines, the HTML5 doctype and the opening html tag;
            ' the closing tags come from __BuildControl__control52 at the end of the tree.
            Dim ctrl As New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf)
            ' Every builder ends with a call like this, passing the new control and fixed values
            ' to the trace helper; it has no effect on rendering and is skipped when the helper is
            ' absent.
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 205, 68, True})
            Return ctrl
        End Function

        Private Shared Function __PageInspector_LoadHelper(helperName As String) As MethodInfo
            ' With throwOnError False, a missing assembly or type yields Nothing instead of an
            ' exception, so the page still works where the tracing tools aren't installed.
            Dim helperType As Type = Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=16.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
            If helperType IsNot Nothing Then
                ' GetMethod also returns Nothing when no public method has that name, which again
                ' leaves tracing switched off.
                Return helperType.GetMethod(helperName)
            Else
                Return Nothing
            End If
        End Function

        Private Sub __PageInspector_SetTraceData(parameters As Object())
            ' Guards against the helper not being found; without this check every builder would
            ' fail with a null reference.
            If __PageInspector_SetTraceDataMethod IsNot Nothing Then
                ' The target is Nothing because the helper method is invoked as a static (Shared)
                ' method; the array is passed as its argument list.
                __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
            End If
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As HtmlLink
            ' The href is app-relative; HtmlLink resolves "~/" to the application root when it
            ' renders.
            Dim ctrl As New HtmlLink()
            ctrl.Href = "~/App_Themes/stylesheet-8000.css"
            ' IAttributeAccessor writes raw attributes that render as-is on the link tag, here
            ' marking it as a CSS stylesheet.
            DirectCast(ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            DirectCast(ctrl, IAttributeAccessor).SetAttribute("type", "text/css")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 309, 81, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As LiteralControl
            ' jQuery is listed before the second library and before the inline functions further
            ' down, since those functions call $(...) and must find it already loaded.
            Dim ctrl As New LiteralControl(vbCrLf &
                "<script type=""text/javascript"" src=""/App_JScript/jquery-3.4.1.min.js""></script>" & vbCrLf &
                "<script type=""text/javascript"" src=""/App_JScript/cs_library-8692.min.js""></script>" & vbCrLf &
                "    ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 390, 171, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As HtmlTitle
            ' The title element is added with no text, so the page title is empty unless page code
            ' sets it.
            Dim ctrl As New HtmlTitle()
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 561, 15, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllitHead() As Literal
            ' Assigning the page field lets the page's own code reach this literal to write extra
            ' head content at run time.
            Dim ctrl As New Literal()
            litHead = ctrl
            ctrl.ID = "litHead"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 578, 43, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As LiteralControl
            ' The html, body and form rules set overflow to auto, and the outer table in
            ' __BuildControl__control30 uses position absolute; together they let that content
            ' scroll with the page, as the embedded CSS comment describes.
            Dim ctrl As New LiteralControl(vbCrLf &
                "    <style type=""text/css"">" & vbCrLf &
                "        .style2" & vbCrLf &
                "        {" & vbCrLf &
                "            width: 120px;" & vbCrLf &
                "            height: 25px;" & vbCrLf &
                "        }" & vbCrLf &
                "        .style3" & vbCrLf &
                "        {" & vbCrLf &
                "            width: 10px;" & vbCrLf &
                "        }" & vbCrLf &
                "        .style5" & vbCrLf &
                "        {" & vbCrLf &
                "            width: 39px;" & vbCrLf &
                "        }" & vbCrLf &
                "        .style6" & vbCrLf &
                "        {" & vbCrLf &
                "            width: 350px;" & vbCrLf &
                "            vertical-align: top;" & vbCrLf &
                "        }" & vbCrLf &
                "        html,body,form " & vbCrLf &
                "        { " & vbCrLf &
                "        " & vbTab & "/* We need to change the autoflow here compare to stylesheet-7000.css as we are using a table to wrap all content so the Password Strength image will scroll with the page. " & vbCrLf &
                "               To ensure the image scrolls we need 'position: absolute' on the wrapping table */" & vbCrLf &
                vbTab & "        overflow: auto; " & vbCrLf &
                "        }" & vbCrLf &
                "        td {" & vbCrLf &
                "            vertical-align: top;" & vbCrLf &
                "            line-height: 25px;" & vbCrLf &
                "        }" & vbCrLf &
                "    </style>" & vbCrLf)
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 621, 815, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlHead1() As HtmlHead
            ' The "head" tag name plus the Head1 ID gives the page its server-side header, which
            ' the theme and link URL resolution depend on.
            Dim ctrl As New HtmlHead("head")
            Head1 = ctrl
            ctrl.ID = "Head1"
            ' Children are added in order: stylesheet link, script tags, title, the litHead slot,
            ' then the inline style block. AddParsedSubObject appends, so this order is the render
            ' order.
            Dim linkControl As HtmlLink = __BuildControl__control3()
            Dim scriptsLiteral As LiteralControl
            Dim titleControl As HtmlTitle
            Dim headLiteral As Literal
            Dim styleLiteral As LiteralControl
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(linkControl)
            scriptsLiteral = __BuildControl__control4()
            parser.AddParsedSubObject(scriptsLiteral)
            titleControl = __BuildControl__control5()
            parser.AddParsedSubObject(titleControl)
            headLiteral = __BuildControllitHead()
            parser.AddParsedSubObject(headLiteral)
            styleLiteral = __BuildControl__control6()
            parser.AddParsedSubObject(styleLiteral)
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 273, 1170, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As LiteralControl
            ' Opens body; the form built next holds every server control, and the closing body and
            ' html tags come last.
            Dim ctrl As New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1443, 14, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf & "     ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1489, 7, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlRadScriptManager1() As Telerik.Web.UI.RadScriptManager
            ' The script manager must exist in the form before the AJAX manager and panel that
            ' rely on it; __BuildControlform1 adds it first.
            Dim ctrl As New Telerik.Web.UI.RadScriptManager()
            RadScriptManager1 = ctrl
            DirectCast(ctrl, Control).ID = "RadScriptManager1"
            ' AsyncPostBackTimeout is in seconds: 3600 allows each asynchronous postback, such as
            ' one backup step, up to one hour before the client gives up.
            DirectCast(ctrl, ScriptManager).AsyncPostBackTimeout = 3600
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1496, 120, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf & "     ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1616, 7, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As LiteralControl
            ' startBackup runs only while BackupNowButton does not carry the disabled classes. It
            ' logs two lines to the BackupProgress textarea, shows the spinner, and then sets
            ' window.location to the hidden RestartServicesButton href. A LinkButton href is a
            ' javascript postback call, so this fires that button's postback. The other functions
            ' each log a step and fire the postback of their own hidden button. BackupComplete
            ' hides the spinner, shows a popup and sends the browser to default.aspx after 6000 ms
            ' (six seconds). BackupError shows the text held in the hidden BackupValid box and
            ' hides the start button.
            Dim ctrl As New LiteralControl(vbCrLf &
                "    <script type=""text/javascript"">" & vbCrLf &
                "        " & vbCrLf &
                "        function startBackup() {" & vbCrLf &
                "            if (document.getElementById('BackupNowButton').className != 'aspNetDisabled stLink2_Disabled') {" & vbCrLf &
                "                document.getElementById('BackupNowButton').innerHTML = ""Please Wait...""" & vbCrLf &
                "                $(""#BackupProgress"").append('- Backup started.....' + ""\n"");" & vbCrLf &
                "                $(""#BackupProgress"").append('- Restarting Windows Service.....' + ""\n"");" & vbCrLf &
                "                document.getElementById('loadingImage1').style.display = 'block';" & vbCrLf &
                "                document.getElementById('StatusLabel').innerText = 'Status: Please Wait...';" & vbCrLf &
                "                window.location.href = document.getElementById('RestartServicesButton').href;" & vbCrLf &
                "            }" & vbCrLf &
                "        }" & vbCrLf &
                vbCrLf &
                "        function startWebBackup() {" & vbCrLf &
                "            $(""#BackupProgress"").append('- Compressing web files.....' + ""\n"");" & vbCrLf &
                "            document.getElementById('StatusLabel').innerText = 'Status: Please Wait...';" & vbCrLf &
                "            window.location.href = document.getElementById('BackupWebButton').href" & vbCrLf &
                "        }" & vbCrLf &
                vbCrLf &
                "        function startDBBackup() {" & vbCrLf &
                "            $(""#BackupProgress"").append('- Backing up database.....' + ""\n"");" & vbCrLf &
                "            document.getElementById('StatusLabel').innerText = 'Status: Please Wait...';" & vbCrLf &
                "            window.location.href = document.getElementById('BackupDBButton').href" & vbCrLf &
                "        }" & vbCrLf &
                vbCrLf &
                "       function RemoveOldFilesButton() {" & vbCrLf &
                "           $(""#BackupProgress"").append('- Removing old backup files.....' + ""\n"");" & vbCrLf &
                "           document.getElementById('StatusLabel').innerText = 'Status: Please Wait...';" & vbCrLf &
                "           window.location.href = document.getElementById('RemoveOldFilesButton').href" & vbCrLf &
                "       }" & vbCrLf &
                vbCrLf &
                "       function BackupComplete() {" & vbCrLf &
                "           $(""#BackupProgress"").append('- Backup Complete.' + ""\n"");" & vbCrLf &
                "           document.getElementById('loadingImage1').style.display = 'none';" & vbCrLf &
                "           document.getElementById('StatusLabel').innerText = 'Status: ';" & vbCrLf &
                "           displayPopupMessage('Backup Successfully Completed - Redirecting....');" & vbCrLf &
                vbCrLf &
                "           setTimeout(function () {" & vbCrLf &
                "               document.location.href = 'default.aspx';" & vbCrLf &
                "            }, 6000);" & vbCrLf &
                "       }" & vbCrLf &
                vbCrLf &
                "       function BackupError() {" & vbCrLf &
                "           document.getElementById('loadingImage1').style.display = 'none';" & vbCrLf &
                "           document.getElementById('StatusLabel').innerText = 'Status: ';" & vbCrLf &
                "           $(""#BackupProgress"").append('- Backup error detected - ' + document.getElementById('BackupValid').value + ""\n"");" & vbCrLf &
                "           $(""#BackupProgress"").append('\nPlease check/test your settings on the screen Administration -> Backups and Upgrades -> Settings button. There is also full documentation and troubleshooting steps in the Security Administrators Manual under the Help menu - refer to the section ""Backups and Upgrades"".\n');" & vbCrLf &
                "           document.getElementById('BackupNowButton').innerHTML = 'Start Backup';" & vbCrLf &
                "           $(""#BackupNowButton"").hide();" & vbCrLf &
                "       }" & vbCrLf &
                "    </script>" & vbCrLf &
                "    ")
            ' Registers the script literal with the trace helper; the literal's text is exactly
            ' what the browser receives.
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1679, 2925, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlRadCodeBlock1() As Telerik.Web.UI.RadCodeBlock
            ' The code block's only child is the script literal, so the functions above render
            ' inside it within the form.
            Dim ctrl As New Telerik.Web.UI.RadCodeBlock()
            RadCodeBlock1 = ctrl
            DirectCast(ctrl, Control).ID = "RadCodeBlock1"
            ' Built before being attached so the literal is complete when it enters the code
            ' block's child list.
            Dim scriptLiteral As LiteralControl = __BuildControl__control10()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(scriptLiteral)
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1623, 3004, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf & "     ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4627, 7, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control15() As Telerik.Web.UI.AjaxUpdatedControl
            ' An updated-control entry names a control by ID; after the triggering control's AJAX
            ' postback, the manager re-renders that control on the client.
            Dim updated As New Telerik.Web.UI.AjaxUpdatedControl()
            ' StatusLabel is refreshed so the server can show the current step's status text.
            updated.ControlID = "StatusLabel"
            Return updated
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control16() As Telerik.Web.UI.AjaxUpdatedControl
            Dim updated As New Telerik.Web.UI.AjaxUpdatedControl()
            ' BackupValid is refreshed with the others because BackupError reads its value to
            ' report what failed.
            updated.ControlID = "BackupValid"
            Return updated
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control14(target As Telerik.Web.UI.AjaxUpdatedControlsCollection)
            ' Each trigger is given the same pair of targets: StatusLabel first, then BackupValid.
            Dim statusUpdate As Telerik.Web.UI.AjaxUpdatedControl = __BuildControl__control15()
            target.Add(statusUpdate)
            Dim validUpdate As Telerik.Web.UI.AjaxUpdatedControl = __BuildControl__control16()
            target.Add(validUpdate)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control13() As Telerik.Web.UI.AjaxSetting
            Dim setting As New Telerik.Web.UI.AjaxSetting()
            ' Ties the hidden restart button, which startBackup clicks through its href, to the
            ' StatusLabel and BackupValid refresh.
            setting.AjaxControlID = "RestartServicesButton"
            ' The collection is passed in and filled in place, so the setting already holds both
            ' targets when it is returned.
            __BuildControl__control14(setting.UpdatedControls)
            Return setting
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control19() As Telerik.Web.UI.AjaxUpdatedControl
            Dim updated As New Telerik.Web.UI.AjaxUpdatedControl()
            updated.ControlID = "StatusLabel"
            Return updated
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control20() As Telerik.Web.UI.AjaxUpdatedControl
            Dim updated As New Telerik.Web.UI.AjaxUpdatedControl()
            updated.ControlID = "BackupValid"
            Return updated
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control18(target As Telerik.Web.UI.AjaxUpdatedControlsCollection)
            Dim statusUpdate As Telerik.Web.UI.AjaxUpdatedControl = __BuildControl__control19()
            target.Add(statusUpdate)
            Dim validUpdate As Telerik.Web.UI.AjaxUpdatedControl = __BuildControl__control20()
            target.Add(validUpdate)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control17() As Telerik.Web.UI.AjaxSetting
            Dim setting As New Telerik.Web.UI.AjaxSetting()
            ' Same refresh pair for the web-files step triggered by startWebBackup.
            setting.AjaxControlID = "BackupWebButton"
            __BuildControl__control18(setting.UpdatedControls)
            Return setting
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control23() As Telerik.Web.UI.AjaxUpdatedControl
            Dim updated As New Telerik.Web.UI.AjaxUpdatedControl()
            updated.ControlID = "StatusLabel"
            Return updated
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control24() As Telerik.Web.UI.AjaxUpdatedControl
            Dim updated As New Telerik.Web.UI.AjaxUpdatedControl()
            updated.ControlID = "BackupValid"
            Return updated
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control22(target As Telerik.Web.UI.AjaxUpdatedControlsCollection)
            Dim statusUpdate As Telerik.Web.UI.AjaxUpdatedControl = __BuildControl__control23()
            target.Add(statusUpdate)
            Dim validUpdate As Telerik.Web.UI.AjaxUpdatedControl = __BuildControl__control24()
            target.Add(validUpdate)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control21() As Telerik.Web.UI.AjaxSetting
            Dim setting As New Telerik.Web.UI.AjaxSetting()
            ' Same refresh pair for the database step triggered by startDBBackup.
            setting.AjaxControlID = "BackupDBButton"
            __BuildControl__control22(setting.UpdatedControls)
            Return setting
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control27() As Telerik.Web.UI.AjaxUpdatedControl
            Dim updated As New Telerik.Web.UI.AjaxUpdatedControl()
            updated.ControlID = "StatusLabel"
            Return updated
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control28() As Telerik.Web.UI.AjaxUpdatedControl
            Dim updated As New Telerik.Web.UI.AjaxUpdatedControl()
            updated.ControlID = "BackupValid"
            Return updated
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control26(target As Telerik.Web.UI.AjaxUpdatedControlsCollection)
            Dim statusUpdate As Telerik.Web.UI.AjaxUpdatedControl = __BuildControl__control27()
            target.Add(statusUpdate)
            Dim validUpdate As Telerik.Web.UI.AjaxUpdatedControl = __BuildControl__control28()
            target.Add(validUpdate)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control25() As Telerik.Web.UI.AjaxSetting
            Dim setting As New Telerik.Web.UI.AjaxSetting()
            ' Same refresh pair for the old-file cleanup step triggered by the
            ' RemoveOldFilesButton script function.
            setting.AjaxControlID = "RemoveOldFilesButton"
            __BuildControl__control26(setting.UpdatedControls)
            Return setting
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control12(target As Telerik.Web.UI.AjaxSettingsCollection)
            ' Adds one setting per hidden step button: restart, web files, database, cleanup. A
            ' button not listed here would post back normally instead of through the AJAX manager.
            Dim restartSetting As Telerik.Web.UI.AjaxSetting = __BuildControl__control13()
            target.Add(restartSetting)
            Dim webSetting As Telerik.Web.UI.AjaxSetting = __BuildControl__control17()
            target.Add(webSetting)
            Dim dbSetting As Telerik.Web.UI.AjaxSetting = __BuildControl__control21()
            target.Add(dbSetting)
            Dim removeSetting As Telerik.Web.UI.AjaxSetting = __BuildControl__control25()
            target.Add(removeSetting)
        End Sub

        ''' <summary>
        ''' Adds nothing, so the manager keeps its default client events.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control29(target As Telerik.Web.UI.AjaxClientEvents)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlRadAjaxManager1() As Telerik.Web.UI.RadAjaxManager
            ' The manager is assigned to the page field before configuration so page code can
            ' reach it, for example to send script back after a step.
            Dim ctrl As New Telerik.Web.UI.RadAjaxManager()
            RadAjaxManager1 = ctrl
            ' The theme skin is applied before the ID and other properties are set, so the
            ' explicit values below win over skin defaults.
            DirectCast(ctrl, Control).ApplyStyleSheetSkin(Me)
            DirectCast(ctrl, Control).ID = "RadAjaxManager1"
            ' Set as a raw attribute rather than a typed property; the hour-long timeout that
            ' ASP.NET AJAX applies comes from the script manager above.
            DirectCast(ctrl, IAttributeAccessor).SetAttribute("AsyncPostBackTimeout", "3600")
            ' The four trigger settings are filled into the manager's own collection in place.
            __BuildControl__control12(ctrl.AjaxSettings)
            __BuildControl__control29(DirectCast(ctrl, Telerik.Web.UI.RadAjaxControl).ClientEvents)
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4634, 1505, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control30() As LiteralControl
            ' The 940px table with position absolute wraps all page content; the html, body and
            ' form overflow rules in the head depend on it to scroll.
            Dim ctrl As New LiteralControl(vbCrLf &
                "    <table cellpadding=""0"" cellspacing=""0"" border=""0"" style=""width: 940px; position: absolute;"">" & vbCrLf &
                "    <tr>" & vbCrLf &
                "        <td valign=""top"">" & vbCrLf &
                vbCrLf &
                "          <div id=""outerPageContainer"" class=""outerPageContainer"">" & vbCrLf &
                "          ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 6139, 217, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control31() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf &
                "            <div id=""innerPageContainer"" class=""innerPageContainer"" style=""overflow: visible;"">" & vbCrLf &
                "                <div id=""paddingContainer"" class=""paddingContainer"">" & vbCrLf &
                "             <div class=""title"">")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 6456, 201, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlImage2() As System.Web.UI.WebControls.Image
            ' Small icon shown before the "Backup Now" heading text in the title div.
            Dim ctrl As New System.Web.UI.WebControls.Image()
            Image2 = ctrl
            ' Skin first, then explicit values, matching every other themed control on the page.
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Image2"
            ctrl.ImageUrl = "~/images/black-backups-16.png"
            ' Baseline alignment keeps the 16px icon level with the heading text that follows it.
            ctrl.ImageAlign = ImageAlign.Baseline
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 6657, 103, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control32() As LiteralControl
            ' Closes the title div started in __BuildControl__control31 and adds the divider line
            ' and the instruction text above the tabs.
            Dim ctrl As New LiteralControl("&nbsp;Backup Now</div> " & vbCrLf &
                "        <div class=""line"" style=""width: 320px;""></div>  " & vbCrLf &
                vbCrLf &
                "            To perform a manual backup, please click on the 'Start Backup' button below.<br /><br />" & vbCrLf &
                vbCrLf &
                "            ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 6760, 201, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control34() As Telerik.Web.UI.RadTab
            ' The single tab in the strip; its text matches the heading.
            Dim ctrl As New Telerik.Web.UI.RadTab()
            DirectCast(ctrl, Control).ApplyStyleSheetSkin(Me)
            ' Tab text is the only property set; it has no value or page view link of its own, so
            ' the strip pairs it with RadMultiPage1's views by position.
            ctrl.Text = "Backup Now"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7187, 51, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control33(target As Telerik.Web.UI.RadTabCollection)
            Dim backupTab As Telerik.Web.UI.RadTab = __BuildControl__control34()
            target.Add(backupTab)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlRadTabStrip1() As Telerik.Web.UI.RadTabStrip
            ' Horizontal tabstrip with the Metro skin, 822px wide, tied to RadMultiPage1 through
            ' MultiPageID.
            Dim ctrl As New Telerik.Web.UI.RadTabStrip()
            RadTabStrip1 = ctrl
            DirectCast(ctrl, Control).ApplyStyleSheetSkin(Me)
            DirectCast(ctrl, Control).ID = "RadTabStrip1"
            ctrl.Orientation = Telerik.Web.UI.TabStripOrientation.HorizontalTop
            ctrl.SelectedIndex = 1
            ' MultiPageID names the multipage by its ID, so renaming RadMultiPage1 requires
            ' changing this string too.
            ctrl.MultiPageID = "RadMultiPage1"
            DirectCast(ctrl, Telerik.Web.UI.RadDataBoundControl).Skin = "Metro"
            ' Switching tabs does not trigger validation.
            ctrl.CausesValidation = False
            DirectCast(ctrl, Telerik.Web.UI.RadDataBoundControl).Width = New Unit(822.0, UnitType.Pixel)
            __BuildControl__control33(ctrl.Tabs)
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 6961, 338, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control35() As LiteralControl
            ' Kept free of whitespace between tab strip and multipage so no gap appears between
            ' them.
            Dim ctrl As New LiteralControl(vbCrLf &
                "             <!-- no spaces between the tabstrip and multipage, in order to remove unnecessary whitespace -->" & vbCrLf &
                "            ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7299, 125, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control36() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf &
                "               " & vbCrLf &
                "                <!-- Beginning of Backup Now Tab -->" & vbCrLf &
                "                ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7548, 89, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control37() As LiteralControl
            ' Intro text and heading placed above the progress log inside the padded div of the
            ' Backup Now view.
            Dim ctrl As New LiteralControl(vbCrLf &
                "                    <div style=""padding: 10px;"">" & vbCrLf &
                vbCrLf &
                "                        Progress of the backup will be logged below.<br />" & vbCrLf &
                vbCrLf &
                "                        <strong>Backup Progress</strong><br />" & vbCrLf &
                "                        ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7749, 220, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlBackupProgress() As TextBox
            ' BackupProgress is the log that the client script appends lines to; it starts empty
            ' on each page load.
            Dim ctrl As New TextBox()
            BackupProgress = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "BackupProgress"
            ctrl.Width = New Unit(790.0, UnitType.Pixel)
            ctrl.Height = New Unit(295.0, UnitType.Pixel)
            ' MultiLine mode renders a textarea, so jQuery append adds text inside it and the "\n"
            ' in each message starts a new line.
            ctrl.TextMode = TextBoxMode.MultiLine
            ctrl.Rows = 14
            ' Raw style attribute for 20px line height; the size comes from Width and Height
            ' above.
            DirectCast(ctrl, IAttributeAccessor).SetAttribute("style", "line-height: 20px;")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7969, 180, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control38() As LiteralControl
            Dim ctrl As New LiteralControl("      " & vbCrLf & "                </div>" & vbCrLf & "                ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 8149, 48, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlPolicySettings() As Telerik.Web.UI.RadPageView
            ' The only page view in the multipage; it is marked selected and has a white
            ' background and a z-index of 100.
            Dim ctrl As New Telerik.Web.UI.RadPageView()
            PolicySettings = ctrl
            DirectCast(ctrl, Control).ApplyStyleSheetSkin(Me)
            DirectCast(ctrl, Control).ID = "PolicySettings"
            ctrl.Selected = True
            DirectCast(ctrl, WebControl).BackColor = System.Drawing.Color.White
            ' Raw style attribute, rendered as-is next to the styles produced by BackColor.
            DirectCast(ctrl, IAttributeAccessor).SetAttribute("style", "z-index: 100;")
            Dim introLiteral As LiteralControl = __BuildControl__control37()
            Dim progressBox As TextBox
            Dim closingLiteral As LiteralControl
            Dim parser As IParserAccessor = ctrl
            ' Child order: intro text, progress textarea, then the closing div.
            parser.AddParsedSubObject(introLiteral)
            progressBox = __BuildControlBackupProgress()
            parser.AddParsedSubObject(progressBox)
            closingLiteral = __BuildControl__control38()
            parser.AddParsedSubObject(closingLiteral)
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7637, 582, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control39() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf &
                "                <!-- End of Backup Now Tab -->" & vbCrLf &
                vbCrLf &
                "            ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 8219, 64, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlRadMultiPage1() As Telerik.Web.UI.RadMultiPage
            ' Fixed 820 by 380 pixel multipage holding the single backup view.
            Dim ctrl As New Telerik.Web.UI.RadMultiPage()
            RadMultiPage1 = ctrl
            DirectCast(ctrl, Control).ApplyStyleSheetSkin(Me)
            DirectCast(ctrl, Control).ID = "RadMultiPage1"
            ' Index 0 is the PolicySettings view, which is also marked Selected, so both agree on
            ' the visible view.
            ctrl.SelectedIndex = 0
            Dim beginLiteral As LiteralControl
            Dim pageView As Telerik.Web.UI.RadPageView
            Dim endLiteral As LiteralControl
            Dim parser As IParserAccessor
            DirectCast(ctrl, Telerik.Web.UI.RadWebControl).Width = New Unit(820.0, UnitType.Pixel)
            DirectCast(ctrl, Telerik.Web.UI.RadWebControl).Height = New Unit(380.0, UnitType.Pixel)
            DirectCast(ctrl, Telerik.Web.UI.RadWebControl).CssClass = "multiPage"
            ' Children: opening comment literal, the page view, closing comment literal.
            beginLiteral = __BuildControl__control36()
            parser = ctrl
            parser.AddParsedSubObject(beginLiteral)
            pageView = __BuildControlPolicySettings()
            parser.AddParsedSubObject(pageView)
            endLiteral = __BuildControl__control39()
            parser.AddParsedSubObject(endLiteral)
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7424, 882, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control40() As LiteralControl
            ' Opens the 822px footer table whose left cell holds the status text and spinner, and
            ' whose right cell holds the buttons.
            Dim ctrl As New LiteralControl(vbCrLf &
                "                      " & vbCrLf &
                "            <table cellpadding=""0"" cellspacing=""0"" border=""0"" style=""width: 822px; padding-top: 5px;"">" & vbCrLf &
                "                <tr>" & vbCrLf &
                "                    <td>" & vbCrLf &
                "                        ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 8306, 202, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlStatusLabel() As Label
            Dim ctrl As New Label()
            StatusLabel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "StatusLabel"
            ' ChrW(160) is a non-breaking space, so "Status:" keeps its trailing gap in HTML. The
            ' client script later replaces the whole text with "Status: Please Wait..." or
            ' "Status: ".
            ctrl.Text = "Status:" & ChrW(160)
            ' Floated left so the spinner image can sit beside the label in the same cell.
            DirectCast(ctrl, IAttributeAccessor).SetAttribute("style", "float: left;")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 8508, 97, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlloadingImage1() As System.Web.UI.WebControls.Image
            Dim ctrl As New System.Web.UI.WebControls.Image()
            ' The spinner is hidden by inline display none; startBackup sets it to block, and
            ' BackupComplete and BackupError hide it again.
            loadingImage1 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "loadingImage1"
            ctrl.ImageUrl = "~/images/loading.gif"
            ' An empty CssClass leaves the theme or skin without a class on the image.
            ctrl.CssClass = ""
            DirectCast(ctrl, IAttributeAccessor).SetAttribute("style", "display: none; padding-left: 10px; padding-top: 4px;")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 8605, 152, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control41() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf &
                "                    </td>" & vbCrLf &
                "                    <td align=""right"">" & vbCrLf &
                "                        ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 8757, 93, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control42() As LiteralControl
            ' Initial button text; startBackup changes it to "Please Wait..." and BackupError sets
            ' it back to "Start Backup".
            Dim ctrl As New LiteralControl("Start Backup")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 8966, 12, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlBackupNowButton() As LinkButton
            ' The Start Backup link. Its click runs only client script, never a direct postback of
            ' its own.
            Dim ctrl As New LinkButton()
            BackupNowButton = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "BackupNowButton"
            ctrl.CssClass = "stLink2"
            ' The "return false" cancels the LinkButton's default postback, so the backup begins
            ' only through startBackup firing the hidden restart button.
            ctrl.OnClientClick = "startBackup(); return false;"
            Dim textLiteral As LiteralControl = __BuildControl__control42()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(textLiteral)
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 8850, 145, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control43() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf & "                        ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 8995, 26, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control44() As LiteralControl
            Dim ctrl As New LiteralControl("Cancel")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 9114, 6, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlCancelButton() As LinkButton
            ' Cancel keeps its normal server postback; CausesValidation False lets it post even if
            ' validators on the page fail.
            Dim ctrl As New LinkButton()
            CancelButton = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "CancelButton"
            ctrl.CssClass = "stLink2"
            ctrl.CausesValidation = False
            Dim textLiteral As LiteralControl = __BuildControl__control44()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(textLiteral)
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 9021, 116, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control45() As LiteralControl
            ' Closes the footer table and the padding and inner container divs opened in
            ' __BuildControl__control31.
            Dim ctrl As New LiteralControl(vbCrLf &
                "                    </td>" & vbCrLf &
                "                </tr>" & vbCrLf &
                "            </table>" & vbCrLf &
                "            </div>" & vbCrLf &
                "                </div>" & vbCrLf &
                "            ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 9137, 130, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlMainPanel() As Telerik.Web.UI.RadAjaxPanel
            ' The AJAX panel wraps all visible content: heading, tabs, progress log, status and
            ' buttons.
            Dim ctrl As New Telerik.Web.UI.RadAjaxPanel()
            MainPanel = ctrl
            DirectCast(ctrl, Control).ApplyStyleSheetSkin(Me)
            DirectCast(ctrl, Control).ID = "MainPanel"
            Dim containerLiteral As LiteralControl
            Dim buttonCellLiteral As LiteralControl
            Dim startButton As LinkButton
            Dim spacerLiteral As LiteralControl
            Dim cancelLink As LinkButton
            Dim closingLiteral As LiteralControl
            Dim titleImage As System.Web.UI.WebControls.Image
            Dim titleLiteral As LiteralControl
            Dim tabStrip As Telerik.Web.UI.RadTabStrip
            Dim commentLiteral As LiteralControl
            Dim multiPage As Telerik.Web.UI.RadMultiPage
            Dim tableLiteral As LiteralControl
            Dim statusText As Label
            Dim loadingImage As System.Web.UI.WebControls.Image
            Dim parser As IParserAccessor
            ' Sized to 100% in both directions with the mainPanel class.
            DirectCast(ctrl, WebControl).Width = New Unit(100.0, UnitType.Percentage)
            DirectCast(ctrl, WebControl).Height = New Unit(100.0, UnitType.Percentage)
            DirectCast(ctrl, WebControl).CssClass = "mainPanel"
            ' The fourteen children are added in document order. Moving a line here moves that
            ' element in the rendered HTML and can break the div nesting carried by the literals.
            containerLiteral = __BuildControl__control31()
            parser = ctrl
            parser.AddParsedSubObject(containerLiteral)
            titleImage = __BuildControlImage2()
            parser.AddParsedSubObject(titleImage)
            titleLiteral = __BuildControl__control32()
            parser.AddParsedSubObject(titleLiteral)
            tabStrip = __BuildControlRadTabStrip1()
            parser.AddParsedSubObject(tabStrip)
            commentLiteral = __BuildControl__control35()
            parser.AddParsedSubObject(commentLiteral)
            multiPage = __BuildControlRadMultiPage1()
            parser.AddParsedSubObject(multiPage)
            tableLiteral = __BuildControl__control40()
            parser.AddParsedSubObject(tableLiteral)
            statusText = __BuildControlStatusLabel()
            parser.AddParsedSubObject(statusText)
            loadingImage = __BuildControlloadingImage1()
            parser.AddParsedSubObject(loadingImage)
            buttonCellLiteral = __BuildControl__control41()
            parser.AddParsedSubObject(buttonCellLiteral)
            startButton = __BuildControlBackupNowButton()
            parser.AddParsedSubObject(startButton)
            spacerLiteral = __BuildControl__control43()
            parser.AddParsedSubObject(spacerLiteral)
            cancelLink = __BuildControlCancelButton()
            parser.AddParsedSubObject(cancelLink)
            closingLiteral = __BuildControl__control45()
            parser.AddParsedSubObject(closingLiteral)
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 6356, 2934, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control46() As LiteralControl
            ' Closes the outer container div, cell, row and absolute table opened in
            ' __BuildControl__control30.
            Dim ctrl As New LiteralControl(vbCrLf &
                "            </div>" & vbCrLf &
                "        </td>" & vbCrLf &
                "    </tr>" & vbCrLf &
                "    </table>" & vbCrLf &
                "    ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 9290, 66, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlRestartServicesButton() As LinkButton
            ' Hidden trigger: display none keeps it invisible, but its rendered href is still what
            ' startBackup sends the browser to.
            Dim ctrl As New LinkButton()
            RestartServicesButton = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "RestartServicesButton"
            ' Must stay rendered, not Visible False; a control that isn't rendered has no element
            ' for getElementById to find.
            DirectCast(ctrl, IAttributeAccessor).SetAttribute("style", "display: none;")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 9356, 98, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control47() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf & "    ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 9454, 6, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlBackupWebButton() As LinkButton
            ' Hidden trigger for the web-file step, used by startWebBackup through its href.
            Dim ctrl As New LinkButton()
            BackupWebButton = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "BackupWebButton"
            DirectCast(ctrl, IAttributeAccessor).SetAttribute("style", "display: none;")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 9460, 92, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control48() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf & "    ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 9552, 6, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlBackupDBButton() As LinkButton
            ' Hidden trigger for the database step, used by startDBBackup through its href.
            Dim ctrl As New LinkButton()
            BackupDBButton = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "BackupDBButton"
            DirectCast(ctrl, IAttributeAccessor).SetAttribute("style", "display: none;")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 9558, 91, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control49() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf & "    ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 9649, 6, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlRemoveOldFilesButton() As LinkButton
            ' Hidden trigger for old-file cleanup. Its ID matches both the AJAX setting and the
            ' element the RemoveOldFilesButton script function reads.
            Dim ctrl As New LinkButton()
            RemoveOldFilesButton = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "RemoveOldFilesButton"
            DirectCast(ctrl, IAttributeAccessor).SetAttribute("style", "display: none;")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 9655, 97, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control50() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf & "    ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 9752, 6, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlBackupValid() As TextBox
            ' Hidden text box refreshed by every AJAX step. BackupError reads its value and writes
            ' it into the progress log.
            Dim ctrl As New TextBox()
            BackupValid = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "BackupValid"
            ' Hidden with CSS rather than made invisible, so it renders and its value reaches the
            ' client script.
            DirectCast(ctrl, IAttributeAccessor).SetAttribute("style", "display: none;")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 9758, 82, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control51() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf & "    " & vbCrLf & "    ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 9840, 12, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlform1() As HtmlForm
            ' The server form that holds every interactive control. The hidden buttons' postbacks
            ' and the AJAX settings depend on them being inside it.
            Dim ctrl As New HtmlForm()
            form1 = ctrl
            ctrl.ID = "form1"
            Dim openingLiteral As LiteralControl = __BuildControl__control8()
            Dim restartButton As LinkButton
            Dim afterRestartLiteral As LiteralControl
            Dim webButton As LinkButton
            Dim afterWebLiteral As LiteralControl
            Dim dbButton As LinkButton
            Dim afterDbLiteral As LiteralControl
            Dim removeButton As LinkButton
            Dim afterRemoveLiteral As LiteralControl
            Dim validBox As TextBox
            Dim closingLiteral As LiteralControl
            Dim scriptManager As Telerik.Web.UI.RadScriptManager
            Dim afterScriptManagerLiteral As LiteralControl
            Dim codeBlock As Telerik.Web.UI.RadCodeBlock
            Dim afterCodeBlockLiteral As LiteralControl
            Dim ajaxManager As Telerik.Web.UI.RadAjaxManager
            Dim tableLiteral As LiteralControl
            Dim panel As Telerik.Web.UI.RadAjaxPanel
            Dim afterPanelLiteral As LiteralControl
            Dim parser As IParserAccessor = ctrl
            ' Order matters: the script manager comes before the code block, the AJAX manager and
            ' the panel, and the hidden triggers and BackupValid follow the panel near the end of
            ' the form.
            parser.AddParsedSubObject(openingLiteral)
            ' Added right after the opening whitespace so it precedes every AJAX control in the
            ' form.
            scriptManager = __BuildControlRadScriptManager1()
            parser.AddParsedSubObject(scriptManager)
            afterScriptManagerLiteral = __BuildControl__control9()
            parser.AddParsedSubObject(afterScriptManagerLiteral)
            codeBlock = __BuildControlRadCodeBlock1()
            parser.AddParsedSubObject(codeBlock)
            afterCodeBlockLiteral = __BuildControl__control11()
            parser.AddParsedSubObject(afterCodeBlockLiteral)
            ajaxManager = __BuildControlRadAjaxManager1()
            parser.AddParsedSubObject(ajaxManager)
            tableLiteral = __BuildControl__control30()
            parser.AddParsedSubObject(tableLiteral)
            panel = __BuildControlMainPanel()
            parser.AddParsedSubObject(panel)
            afterPanelLiteral = __BuildControl__control46()
            parser.AddParsedSubObject(afterPanelLiteral)
            ' The hidden buttons sit outside MainPanel as direct children of the form, each
            ' followed by a whitespace literal.
            restartButton = __BuildControlRestartServicesButton()
            parser.AddParsedSubObject(restartButton)
            afterRestartLiteral = __BuildControl__control47()
            parser.AddParsedSubObject(afterRestartLiteral)
            webButton = __BuildControlBackupWebButton()
            parser.AddParsedSubObject(webButton)
            afterWebLiteral = __BuildControl__control48()
            parser.AddParsedSubObject(afterWebLiteral)
            dbButton = __BuildControlBackupDBButton()
            parser.AddParsedSubObject(dbButton)
            afterDbLiteral = __BuildControl__control49()
            parser.AddParsedSubObject(afterDbLiteral)
            removeButton = __BuildControlRemoveOldFilesButton()
            parser.AddParsedSubObject(removeButton)
            afterRemoveLiteral = __BuildControl__control50()
            parser.AddParsedSubObject(afterRemoveLiteral)
            validBox = __BuildControlBackupValid()
            parser.AddParsedSubObject(validBox)
            closingLiteral = __BuildControl__control51()
            parser.AddParsedSubObject(closingLiteral)
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1457, 8402, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control52() As LiteralControl
            ' Closes body and html, matching the doctype literal that starts the tree.
            Dim ctrl As New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 9859, 18, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(pageControl As admin_backups_backupnow_aspx)
            ' View state is always encrypted for this page, whether or not a control asks for it.
            pageControl.ViewStateEncryptionMode = ViewStateEncryptionMode.Always
            ' Culture is set before any control is built, so values formatted during construction
            ' use the request's culture.
            Me.InitializeCulture()
            Dim doctypeLiteral As LiteralControl = __BuildControl__control2()
            Dim head As HtmlHead
            Dim bodyLiteral As LiteralControl
            Dim mainForm As HtmlForm
            Dim endLiteral As LiteralControl
            ' The page itself is the root parser: doctype literal, head, body-opening literal,
            ' form, then the closing literal, in render order.
            Dim parser As IParserAccessor = pageControl
            parser.AddParsedSubObject(doctypeLiteral)
            head = __BuildControlHead1()
            parser.AddParsedSubObject(head)
            bodyLiteral = __BuildControl__control7()
            parser.AddParsedSubObject(bodyLiteral)
            mainForm = __BuildControlform1()
            parser.AddParsedSubObject(mainForm)
            endLiteral = __BuildControl__control52()
            parser.AddParsedSubObject(endLiteral)
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            ' The base initialization runs first so the page is ready before the control tree is
            ' attached to it.
            MyBase.FrameworkInitialize()
            ' The whole tree is built on every request, since each request gets a fresh page
            ' instance.
            __BuildControlTree(Me)
            ' Registers the dependency list cached by the first constructor.
            Me.AddWrappedFileDependencies(__fileDependencies)
            ' Turns on request validation, so form, query and cookie values are checked for
            ' dangerous markup when they are read, and a request validation error is raised if
            ' they contain it.
            Me.Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            ' Returns a fixed value that identifies this page type's control layout.
            Return 313961506
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(context As HttpContext)
            ' Passes straight to the base page, which runs the page life cycle, including
            ' FrameworkInitialize above.
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
