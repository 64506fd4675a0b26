' Master page for popup pages that loads the shared scripts and styles and sets up a reusable
' modal child window whose closing can refresh this page through ajax. InitPage does its
' registrations and emits the client script block from LoadJS. When the child window closes, the
' client handler reads the child frame's hidden update field and the close argument. If either is
' set, it sends the value of hid_AjaxRequestArgs to rAjaxManager_AjaxRequest, which rebinds the
' RadGrid with that ID. Each ajax response end restarts the session countdown in the top window.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI
Imports HelpersObnorelPublic
Imports HelpersObnorelPublic.Scripts
Imports HelpersObnorelTelerik.Style
Imports System.Text
Imports HelpersObnorelPublic.Notification
Imports ObnorelLibrary
Imports ObnorelLibrary.BaseClasses

Public Class editor_builder_mp_popup
    Inherits System.Web.UI.MasterPage

    Protected WithEvents sm As Global.System.Web.UI.ScriptManager
    Protected WithEvents hid_update As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents hid_AjaxRequestArgs As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents rAjaxManager As Global.Telerik.Web.UI.RadAjaxManager
    Protected WithEvents rAjaxLoadPanel As Global.Telerik.Web.UI.RadAjaxLoadingPanel
    Protected WithEvents rAjaxLoadPanelSmall As Global.Telerik.Web.UI.RadAjaxLoadingPanel
    Protected WithEvents rWinManager As Global.Telerik.Web.UI.RadWindowManager
    Protected WithEvents cph_01 As Global.System.Web.UI.WebControls.ContentPlaceHolder
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Child controls raise Init before the master page does, so rWinManager_Init usually calls
    ''' InitPage first; this flag keeps Page_Init from registering everything a second time.
    ''' </summary>
    Private _pageInitialized As Boolean
    Protected Sub InitPage()
        If _pageInitialized Then Exit Sub
        _pageInitialized = True

        ' JQuery
        RegisterFileHeader(Page, "~/js/jquery.js", False)
        ' jQuery UI and the plugins come after jquery.js because they extend the jQuery object it
        ' defines.
        RegisterFileHeader(Page, "~/js/jquery-ui.js", False)
        RegisterFileHeader(Page, "~/js/jquery.ak.js", False)
        RegisterFileHeader(Page, "~/js/jquery.clipboard.js", False)

        ' CSS
        Styles.RegisterStyleFile(Page, Consts.URLs.CSS.Common, False)
        Styles.RegisterStyleFile(Page, Consts.URLs.CSS.Popup, False)
        Styles.RegisterStyleFile(Page, Consts.URLs.CSS.jQueryUI, False)

        ' DialogBox e LoadingBox
        DialogBox.InitDialogBox()
        LoadingBox.InitLoadingBox()

        ' Javascript
        LoadJS()
    End Sub

    Protected Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        InitPage()
    End Sub

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' rAjaxLoadPanel
        rAjaxLoadPanel.EnableEmbeddedSkins = True
        rAjaxLoadPanel.Skin = "Default"

        ' rAjaxLoadPanelSmall
        Dim img As New Image
        img.ImageUrl = Consts.URLs.Images.Others.loading16
        rAjaxLoadPanelSmall.Skin = "Default"
        ' Clearing first leaves the image as the panel's only content.
        rAjaxLoadPanelSmall.Controls.Clear()
        rAjaxLoadPanelSmall.Controls.Add(img)

        ' Gestione standard genrale del RadComboBox di Telerik
        ComboBox.SkinFolder = "Default"
        ComboBox.SetStyle_HomeCockpit()

        ' Script standard di gestione dei RadWindow
        HelpersObnorelTelerik.RadWindow.SetRadWindowScripts()

        ' RadWindow data la possibilità di resize
        HelpersObnorelTelerik.RadWindow.SetResizeFrameScript()

        ' Aggiunge un ajax request al resize del frame della popup (parte tipicamente dopo aggiornamento del size della window con window.resizeFrame())
        rAjaxManager.ResponseScripts.Add("radWin_ResizeFrame()")

        ' This name must match the function that LoadJS writes.
        rAjaxManager.ClientEvents.OnResponseEnd = "rAjaxManager_OnResponseEnd"
    End Sub

    Protected Sub rWinManager_Init(sender As Object, e As EventArgs) Handles rWinManager.Init
        InitPage()

        ' One window is reused for every popup: DestroyOnClose and ReloadOnShow are False, so its
        ' frame survives closing, which is why the close handler resets its URL.
        Dim RW As New Telerik.Web.UI.RadWindow
        With RW
            .DestroyOnClose = False
            .ReloadOnShow = False
            .VisibleOnPageLoad = False
            .Modal = True
            .ShowContentDuringLoad = True
            .VisibleStatusbar = False
            .Animation = WindowAnimation.None
            .Behaviors = WindowBehaviors.Close Or WindowBehaviors.Reload
            .EnableEmbeddedSkins = False
            .Skin = "Default"
            ' Refers to the client function written by LoadJS.
            .OnClientBeforeClose = "rWinManager_BeforeClose"
        End With

        rWinManager.Windows.Add(RW)

        ' Set script to manage OpenWindow
        HelpersObnorelTelerik.RadWindow.SetOpenWindowScript()
    End Sub

    Protected Sub rAjaxManager_AjaxRequest(sender As Object, e As AjaxRequestEventArgs) Handles rAjaxManager.AjaxRequest
        ' Ajax request su altro controllo della pagina 
        Dim ctrl_id As String = e.Argument
        ' VB string comparison treats Nothing as "", so a missing or empty argument skips the
        ' lookup.
        If (ctrl_id > "") Then
            ' Page.FindControl matches a plain ID only at the page level; a control inside a
            ' naming container needs its full unique ID.
            Dim ctrl As Object = cph_01.Page.FindControl(ctrl_id)
            ' If the control is not found (Nothing) or is not a grid, the type test is False and
            ' nothing is rebound.
            If (TypeOf ctrl Is Telerik.Web.UI.RadGrid) Then
                DirectCast(ctrl, Telerik.Web.UI.RadGrid).Rebind()
            End If
        End If

        ' Riavvio timer per controllo timeout sessione applicazione
        If (Consts.ConfigManager.SESSION_TIMEOUT_MINUTES > 0) Then
            Dim jsScript = New StringBuilder
            With jsScript
                .Append(Environment.NewLine & "$(document).ready(function(){")
                ' Stops the top window's countdown; rAjaxManager_OnResponseEnd then restarts it
                ' from zero once this response ends.
                .Append(Environment.NewLine & "    top.clearInterval(countdown_interval);")
                .Append(Environment.NewLine & "});")
            End With

            RegStartupScript(jsScript.ToString(), "")
        End If
    End Sub

    ''' <summary>
    ''' Writes the client functions that the server-side wiring refers to by name: the response-end
    ''' hook, the window close hook and the countdown starter.
    ''' </summary>
    Private Sub LoadJS()
        Dim jsScript = New StringBuilder
        With jsScript

            ' Richiede al livello superiore di iniziare il conteggio del timer di controllo tempo di sessione
            .Append(Environment.NewLine & "function start_countdown() {")
            .Append(Environment.NewLine & "  try {")
            .Append(Environment.NewLine & "    top.start_countdown();")
            ' Errors are ignored, so the call does nothing when the top window has no
            ' start_countdown function.
            .Append(Environment.NewLine & "  } catch (e1) {}")
            .Append(Environment.NewLine & "}")

            ' Al termine delle request Ajax (di qualunque tipo) avvia il countdown del timer per il controllo sessione
            .Append(Environment.NewLine & "function rAjaxManager_OnResponseEnd() {")
            .Append(Environment.NewLine & "    start_countdown();")
            .Append(Environment.NewLine & "}")

            .Append(Environment.NewLine & "$(document).ready(function(){")
            ' The class gives the field a fixed name that the parent page can find in the child
            ' frame, because ClientID varies from page to page.
            .AppendFormat(Environment.NewLine & "  $('#{0}').addClass('{1}');", hid_update.ClientID, "hidUpdate")
            .Append(Environment.NewLine & "        start_countdown();")
            .Append(Environment.NewLine & "});")

            .Append(Environment.NewLine & "function rWinManager_BeforeClose(sender, eventArgs) {")

            ' Resize del window
            .Append(Environment.NewLine & "  resizeFrame();")

            ' Recupera window e frame corrispondente
            .Append(Environment.NewLine & "  var radWin = GetRadWindowManager().getActiveWindow();")
            .Append(Environment.NewLine & "  var content = radWin.get_contentFrame().contentWindow;")

            ' Verifica la necessità di effettuare un update della pagina parent
            .Append(Environment.NewLine & "  try {")
            ' content.$ uses the child frame's own jQuery, so the lookup searches the child
            ' document.
            .AppendFormat(Environment.NewLine & "var hid_update = content.$('.{0}');", "hidUpdate")
            ' The result is true only if the field holds a non-empty value, for example "1"; an
            ' empty value with no close argument means no request is sent.
            .Append(Environment.NewLine & "      var update = (hid_update && hid_update.val() && hid_update.val().length>0);")
            .Append(Environment.NewLine & "      var arg = eventArgs.get_argument();")
            .Append(Environment.NewLine & "      if (arg || update) {")

            ' Invia i dati tramite ajax per posting data columns from child to parent
            .AppendFormat(Environment.NewLine & "    var ajaxRequestArgs = $('#{0}').val();", hid_AjaxRequestArgs.ClientID)
            .AppendFormat(Environment.NewLine & "    $find('{0}').ajaxRequest(ajaxRequestArgs);", rAjaxManager.ClientID)
            .Append(Environment.NewLine & "      }")

            .Append(Environment.NewLine & "  } catch (e2) {}")

            ' Reset del url del window per evitare situazioni di frame duplicati
            .AppendFormat(Environment.NewLine & "  radWin.setUrl('{0}');", "../../editor/builder/popupLoading.aspx")

            .Append(Environment.NewLine & "}")
        End With

        ' The fixed key registers the block only once under that name.
        RegisterBlockHeader(jsScript.ToString(), "js_popup_page")
    End Sub
End Class
