' Prepares this popup master page so that every page using it gets jQuery, shared styles, dialog
' and loading boxes, Telerik styling and a client script that restarts the top window's countdown.
' Both the master's Init and the RadWindowManager's Init call InitPage, and gPageInitialized makes
' sure only the first call does the registration. LoadJS runs last in InitPage, after jQuery is
' registered. Page_Load then styles the loading panels and combo boxes. The manager's Init also
' adds one modal window to the manager and registers the script that opens it.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Text
Imports System.Web.Script.Serialization
Imports Telerik.Web.UI
Imports HelpersObnorelTelerik


Partial Class editor_builder_mp_popup2
    Inherits System.Web.UI.MasterPage


#Region "Declaration"

    ''' <summary>
    ''' False on each new master instance, so InitPage registers its scripts once per request.
    ''' </summary>
    Private gPageInitialized As Boolean

#End Region


#Region "Page Event"

    ''' <summary>
    ''' Initializzazione della pagina
    ''' </summary>
    Protected Sub InitPage()

        ' A child control's Init fires before its container's Init, so rWinManager_Init normally
        ' reaches this first and the later Page_Init call skips it.
        If Not gPageInitialized Then
            gPageInitialized = True

            ' jQuery is registered before jquery-ui and the plugins, which extend it.
            HelpersObnorelPublic.Scripts.RegisterFileHeader(Me.Page, "~/js/jquery.js", False)
            HelpersObnorelPublic.Scripts.RegisterFileHeader(Me.Page, "~/js/jquery-ui.js", False)
            HelpersObnorelPublic.Scripts.RegisterFileHeader(Me.Page, "~/js/jquery.ak.js", False)
            HelpersObnorelPublic.Scripts.RegisterFileHeader(Me.Page, "~/js/jquery.clipboard.js", False)

            HelpersObnorelPublic.Styles.RegisterStyleFile(Me.Page, Consts.URLs.CSS.Common, False)
            HelpersObnorelPublic.Styles.RegisterStyleFile(Me.Page, Consts.URLs.CSS.jQueryUI, False)

            '-- Inizializzo il div della dialog box
            HelpersObnorelPublic.Notification.DialogBox.InitDialogBox()

            '--Inizializzo il div del loading
            HelpersObnorelPublic.Notification.LoadingBox.InitLoadingBox()

            LoadJS()

        End If

    End Sub

    Protected Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init

        InitPage()

    End Sub

    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        rAjaxLoadPanel.EnableEmbeddedSkins = True
        rAjaxLoadPanel.Skin = "Default"

        Dim img As New Image()
        img.ImageUrl = Consts.URLs.Images.Others.loading16

        rAjaxLoadPanelSmall.Skin = "Default"
        ' Clearing first leaves the 16-pixel loading image as the small panel's only content.
        rAjaxLoadPanelSmall.Controls.Clear()
        rAjaxLoadPanelSmall.Controls.Add(img)

        HelpersObnorelTelerik.Style.ComboBox.SkinFolder = "Default"
        HelpersObnorelTelerik.Style.ComboBox.SetStyle_HomeCockpit()

        HelpersObnorelTelerik.RadWindow.SetRadWindowScripts()

    End Sub

#End Region


#Region "Page Event - RadWindowManager"

    Protected Sub rWinManager_Init(sender As Object, e As EventArgs) Handles rWinManager.Init

        'inizializzo la pagina come quando partiva linitPage();
        InitPage()

        Dim win As New Telerik.Web.UI.RadWindow()
        With win
            ' Keeping the window and not reloading it means its loaded page survives between
            ' openings.
            .DestroyOnClose = False
            .ReloadOnShow = False
            .VisibleOnPageLoad = False
            .Modal = True
            .ShowContentDuringLoad = True
            .VisibleStatusbar = False
            .Animation = WindowAnimation.None
            ' Only close and reload buttons are shown.
            .Behaviors = Telerik.Web.UI.WindowBehaviors.Close Or Telerik.Web.UI.WindowBehaviors.Reload

            .EnableEmbeddedSkins = False
            .Skin = "Default"

        End With

        rWinManager.Windows.Add(win)
        HelpersObnorelTelerik.RadWindow.SetOpenWindowScript()

    End Sub

#End Region


#Region "Method - Common"

    ''' <summary>
    ''' Caricamento dello script Javascript
    ''' </summary>
    Private Sub LoadJS()

        Dim sb As New StringBuilder()
        Dim endLine As String = Environment.NewLine

        sb.Append(endLine & "function start_countdown() {")
        sb.Append(endLine & "  try {")
        ' The catch ignores the error when the top window has no start_countdown or cannot be
        ' reached, so the popup still works when opened on its own.
        sb.Append(endLine & "    top.start_countdown();")
        sb.Append(endLine & "  } catch (e1) {}")
        sb.Append(endLine & "}")

        sb.Append(endLine & "function rAjaxManager_OnResponseEnd() {")
        sb.Append(endLine & "    start_countdown();")
        sb.Append(endLine & "}")

        '--Manage approfondimenti
        sb.Append(endLine & "$(document).ready(function(){")
        ' The hidUpdate class lets client scripts find this field without knowing its generated
        ' ClientID.
        sb.AppendFormat(endLine & "  $('#{0}').addClass('{1}');", hid_update.ClientID, "hidUpdate")
        sb.Append(endLine & "        start_countdown();")
        sb.Append(endLine & "});")

        '--registro gli script
        HelpersObnorelPublic.Scripts.RegisterBlockHeader(sb.ToString, "js_editor_builder_mp_popup2")

    End Sub


#End Region

End Class
