Option Strict On
Option Explicit On


Partial Public Class editor_builder_mp_popup2

    '''<summary>
    '''Controllo sm.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo nel file code-behind dal file di progettazione.
    '''</remarks>
    Protected WithEvents sm As Global.System.Web.UI.ScriptManager

    '''<summary>
    '''Controllo hid_update.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo nel file code-behind dal file di progettazione.
    '''</remarks>
    Protected WithEvents hid_update As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''Controllo hid_AjaxRequestArgs.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo nel file code-behind dal file di progettazione.
    '''</remarks>
    Protected WithEvents hid_AjaxRequestArgs As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''Controllo rAjaxManager.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo nel file code-behind dal file di progettazione.
    '''</remarks>
    Protected WithEvents rAjaxManager As Global.Telerik.Web.UI.RadAjaxManager

    '''<summary>
    '''Controllo rAjaxLoadPanel.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo nel file code-behind dal file di progettazione.
    '''</remarks>
    Protected WithEvents rAjaxLoadPanel As Global.Telerik.Web.UI.RadAjaxLoadingPanel

    '''<summary>
    '''Controllo rAjaxLoadPanelSmall.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo nel file code-behind dal file di progettazione.
    '''</remarks>
    Protected WithEvents rAjaxLoadPanelSmall As Global.Telerik.Web.UI.RadAjaxLoadingPanel

    '''<summary>
    '''Controllo rWinManager.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo nel file code-behind dal file di progettazione.
    '''</remarks>
    Protected WithEvents rWinManager As Global.Telerik.Web.UI.RadWindowManager

    '''<summary>
    '''Controllo cph_01.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo nel file code-behind dal file di progettazione.
    '''</remarks>
    Protected WithEvents cph_01 As Global.System.Web.UI.WebControls.ContentPlaceHolder

    '''<summary>
    '''Controllo form1.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo nel file code-behind dal file di progettazione.
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
