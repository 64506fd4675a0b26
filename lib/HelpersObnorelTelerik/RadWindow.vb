Namespace HelpersObnorelTelerik

    ''' <summary>
    ''' The maker's window scripts: opening a page in the window of the page's RadWindowManager, and fitting the window
    ''' a page is shown in to that page's height.
    ''' </summary>
    Public Class RadWindow

        ''' <summary>radWin_Open(url, title, width, height, element): opens url in the manager's window (width/height null = fit the browser).</summary>
        Public Shared Sub SetOpenWindowScript()
            PageResources.RegisterScript("radWin_Open", "
function radWin_Open(url, title, width, height, element) {
    var manager = (typeof GetRadWindowManager === 'function') ? GetRadWindowManager() : null;
    if (!manager) { window.open(url, '_blank'); return null; }
    var win = manager.open(url, null);
    win.set_title(title || '');
    var w = width || Math.max((window.innerWidth || 800) - 60, 300);
    var h = height || Math.max((window.innerHeight || 600) - 80, 200);
    win.setSize(w, h);
    win.center();
    return win;
}")
        End Sub

        ''' <summary>Registers nothing: a page shown in a window calls only the scripts of SetResizeFrameScript.</summary>
        Public Shared Sub SetRadWindowScripts()
        End Sub

        ''' <summary>radWin_ResizeFrame() / resizeFrame(): the window the page is shown in gets the page's height; radWin_ResizeFrameTo(height) a given one.</summary>
        Public Shared Sub SetResizeFrameScript()
            PageResources.RegisterScript("radWin_ResizeFrame", "
function radWin_ResizeFrameTo(height) {
    var win = (window.frameElement && window.frameElement.radWindow) ? window.frameElement.radWindow : null;
    if (!win) return;
    var max = 0;
    try { max = win.BrowserWindow.innerHeight - 20; } catch (e) { }
    var h = height + 30;
    if (max > 100 && h > max) h = max;
    win.set_height(h);
    win.center();
}
function radWin_ResizeFrame() {
    var body = document.body, html = document.documentElement;
    radWin_ResizeFrameTo(Math.max(body ? body.scrollHeight : 0, html ? html.offsetHeight : 0));
}
function resizeFrame() { radWin_ResizeFrame(); }")
        End Sub

    End Class

End Namespace
