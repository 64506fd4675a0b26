' Stand-in for Telerik UI for ASP.NET AJAX: the small client-side part the pages' own scripts call
' ($find(id) objects of the ajax manager, combo box, calendar, tree view and tab strip; GetRadWindowManager()
' and the windows, shown as a plain positioned iframe). Pages post back in full; there is no AJAX.
Imports System.Web
Imports System.Web.UI
Imports System.Web.Script.Serialization

Friend Module ClientScripts

    Private ReadOnly LibraryKey As String = "TelerikStandInClient"

    ''' <summary>Registers the client library (once per page) and then the given start-up script of a control.</summary>
    Friend Sub RegisterComponent(control As Control, script As String)
        Dim page As Page = control.Page
        If page Is Nothing Then Return
        page.ClientScript.GetPostBackEventReference(control, "")
        page.ClientScript.RegisterStartupScript(GetType(ClientScripts), LibraryKey, Library, True)
        page.ClientScript.RegisterStartupScript(GetType(ClientScripts), "TSI_" & control.ClientID, script & vbLf, True)
    End Sub

    ''' <summary>A value as a JavaScript literal (string, number, boolean, null, arrays and dictionaries).</summary>
    Friend Function Js(value As Object) As String
        Return New JavaScriptSerializer().Serialize(value)
    End Function

    ''' <summary>
    ''' Unlike Telerik's RadWindow, whose close(argument) passes the argument to the OnClientClose
    ''' handlers, close here hands it only to the before-close handler and raises no close event.
    ''' The calendar also always starts its weeks on Monday and uses English month names, whereas
    ''' RadCalendar takes both from its culture settings.
    ''' </summary>
    Private ReadOnly Library As String = "
(function () {
  if (window.TelerikStandIn) return;
  var reg = {};
  var T = window.TelerikStandIn = {};
  T.add = function (id, o) { reg[id] = o; return o; };
  T.fn = function (name) {
    if (!name) return null;
    if (typeof name === 'function') return name;
    var f = window[name];
    return (typeof f === 'function') ? f : null;
  };
  T.args = function (extra) {
    var c = false;
    var a = { set_cancel: function (v) { c = !!v; }, get_cancel: function () { return c; } };
    for (var k in extra) a[k] = extra[k];
    return a;
  };
  var baseFind = window.$find;
  window.$find = function (id) {
    if (reg[id]) return reg[id];
    return baseFind ? baseFind.apply(window, arguments) : null;
  };
  function post(target, arg) { __doPostBack(target, arg == null ? '' : String(arg)); }

  /* ajax manager: a full postback that raises its AjaxRequest event */
  T.ajaxManager = function (id, uniqueId) {
    return T.add(id, {
      ajaxRequest: function (arg) { post(uniqueId, arg); }
    });
  };

  /* windows: a positioned box with a title bar and an iframe */
  var managers = [];
  function Win(cfg, manager) {
    this.cfg = cfg; this._manager = manager;
    this._w = cfg.width || 600; this._h = cfg.height || 400;
    this._title = cfg.title || ''; this._url = '';
    this.BrowserWindow = window; this.arguments = null;
  }
  Win.prototype._build = function () {
    if (this._box) return;
    var self = this, d = document;
    if (this.cfg.modal) {
      var ov = d.createElement('div');
      ov.className = 'rwOverlay';
      ov.style.cssText = 'position:fixed;left:0;top:0;width:100%;height:100%;background:#000;opacity:0.3;z-index:3000;display:none';
      d.body.appendChild(ov);
      this._overlay = ov;
    }
    var box = d.createElement('div');
    box.id = this.cfg.id; box.className = 'RadWindow';
    box.style.cssText = 'position:fixed;z-index:3001;background:#fff;border:1px solid #888;box-shadow:0 2px 8px rgba(0,0,0,.4);display:none';
    var bar = d.createElement('div');
    bar.className = 'rwTitlebar';
    bar.style.cssText = 'height:24px;line-height:24px;padding:0 6px;background:#e6e6e6;border-bottom:1px solid #ccc;font:12px sans-serif;overflow:hidden';
    var btns = d.createElement('span');
    btns.style.cssText = 'float:right';
    if (this.cfg.reload) {
      var r = d.createElement('a');
      r.href = '#'; r.className = 'rwReloadButton'; r.title = 'Reload'; r.innerHTML = '&#8635;';
      r.style.cssText = 'margin-left:8px;text-decoration:none';
      r.onclick = function () { self.reload(); return false; };
      btns.appendChild(r);
    }
    if (this.cfg.close) {
      var c = d.createElement('a');
      c.href = '#'; c.className = 'rwCloseButton'; c.title = 'Close'; c.innerHTML = '&#215;';
      c.style.cssText = 'margin-left:8px;text-decoration:none';
      c.onclick = function () { self.close(); return false; };
      btns.appendChild(c);
    }
    var title = d.createElement('span');
    title.className = 'rwTitle';
    bar.appendChild(btns); bar.appendChild(title);
    var frame = d.createElement('iframe');
    frame.name = this.cfg.id; frame.frameBorder = '0';
    frame.style.cssText = 'border:0;width:100%;display:block';
    frame.radWindow = this;
    box.appendChild(bar); box.appendChild(frame); d.body.appendChild(box);
    this._box = box; this._frame = frame; this._titleEl = title;
    title.innerHTML = this._title;
    this._size();
  };
  Win.prototype._size = function () {
    if (!this._box) return;
    this._box.style.width = this._w + 'px';
    this._frame.style.height = Math.max(this._h - 25, 40) + 'px';
  };
  Win.prototype.show = function () {
    this._build();
    if (this._overlay) this._overlay.style.display = '';
    this._box.style.display = '';
    if (this._manager) this._manager._active = this;
    this.center();
    return this;
  };
  Win.prototype.setUrl = function (u) { this._url = u; this._build(); this._frame.src = u; };
  Win.prototype.reload = function () {
    if (!this._frame) return;
    try { this._frame.contentWindow.location.reload(); } catch (e) { this._frame.src = this._url; }
  };
  Win.prototype.get_contentFrame = function () { this._build(); return this._frame; };
  Win.prototype.setSize = function (w, h) { if (w) this._w = w; if (h) this._h = h; this._size(); };
  Win.prototype.set_width = function (w) { this._w = w; this._size(); };
  Win.prototype.set_height = function (h) { this._h = h; this._size(); };
  Win.prototype.get_height = function () { return this._h; };
  Win.prototype.set_title = function (t) { this._title = t || ''; if (this._titleEl) this._titleEl.innerHTML = this._title; };
  Win.prototype.center = function () {
    if (!this._box) return;
    var vw = window.innerWidth || document.documentElement.clientWidth;
    var vh = window.innerHeight || document.documentElement.clientHeight;
    this._box.style.left = Math.max(0, Math.round((vw - this._w) / 2)) + 'px';
    this._box.style.top = Math.max(0, Math.round((vh - this._h) / 2)) + 'px';
  };
  Win.prototype.close = function (arg) {
    var self = this;
    var before = T.fn(this.cfg.onBeforeClose);
    if (before) {
      var a = T.args({ get_argument: function () { return arg; } });
      before(this, a);
      if (a.get_cancel()) return;
    }
    if (this._box) this._box.style.display = 'none';
    if (this._overlay) this._overlay.style.display = 'none';
    if (this.cfg.destroyOnClose && this._box) {
      this._box.parentNode.removeChild(this._box);
      if (this._overlay) this._overlay.parentNode.removeChild(this._overlay);
      this._box = null; this._overlay = null; this._frame = null;
    }
  };
  function Manager(cfg) {
    this.cfg = cfg; this._windows = [];
    for (var i = 0; i < cfg.windows.length; i++) this._windows.push(new Win(cfg.windows[i], this));
    managers.push(this);
  }
  Manager.prototype.getActiveWindow = function () { return this._active || null; };
  Manager.prototype.getWindowById = function (id) {
    for (var i = 0; i < this._windows.length; i++) {
      var w = this._windows[i];
      if (w.cfg.id === id || w.cfg.name === id) return w;
    }
    return null;
  };
  Manager.prototype.open = function (url, name) {
    var w = name ? this.getWindowById(name) : null;
    if (!w) w = this._windows[0];
    if (!w) {
      w = new Win({ id: this.cfg.id + '_w' + this._windows.length, name: '', modal: true, close: true }, this);
      this._windows.push(w);
    }
    if (url) w.setUrl(url);
    w.show();
    return w;
  };
  T.windowManager = function (cfg) {
    var m = new Manager(cfg);
    T.add(cfg.id, m);
    for (var i = 0; i < m._windows.length; i++) T.add(m._windows[i].cfg.id, m._windows[i]);
    return m;
  };
  window.GetRadWindowManager = function () { return managers.length ? managers[managers.length - 1] : null; };

  /* combo box: a select element */
  T.combo = function (cfg) {
    var sel = document.getElementById(cfg.selectId);
    function item(o) {
      return o ? { get_value: function () { return o.value; }, get_text: function () { return o.text; } } : null;
    }
    var obj = {
      get_value: function () { return sel ? sel.value : ''; },
      get_text: function () { var o = sel ? sel.options[sel.selectedIndex] : null; return o ? o.text : ''; },
      get_selectedItem: function () { return sel ? item(sel.options[sel.selectedIndex]) : null; },
      findItemByValue: function (v) {
        if (!sel) return null;
        for (var i = 0; i < sel.options.length; i++) if (sel.options[i].value == v) return item(sel.options[i]);
        return null;
      }
    };
    if (sel) {
      var last = sel.selectedIndex;
      sel.onchange = function () {
        var it = item(sel.options[sel.selectedIndex]);
        var changing = T.fn(cfg.changing);
        if (changing) {
          var a = T.args({ get_item: function () { return it; } });
          changing(obj, a);
          if (a.get_cancel()) { sel.selectedIndex = last; return; }
        }
        last = sel.selectedIndex;
        var changed = T.fn(cfg.changed);
        if (changed) changed(obj, T.args({ get_item: function () { return it; } }));
        if (cfg.autoPostBack) post(cfg.uniqueId, '');
      };
    }
    return T.add(cfg.id, obj);
  };

  /* calendar: a month table drawn on the client; a day click can post back */
  T.calendar = function (cfg) {
    var host = document.getElementById(cfg.id);
    var auto = !!cfg.autoPostBack, sel = cfg.selected, view = cfg.view;
    var names = ['January','February','March','April','May','June','July','August','September','October','November','December'];
    var obj = {
      set_autoPostBack: function (b) { auto = !!b; },
      selectDates: function (list) { if (list && list.length) { sel = list[0]; view = [sel[0], sel[1]]; } draw(); }
    };
    function pick(y, m, d) {
      var t = [y, m, d];
      var click = T.fn(cfg.onDateClick);
      if (click) {
        var a = T.args({});
        click(obj, a);
        if (a.get_cancel()) return;
      }
      sel = t; draw();
      if (auto) post(cfg.uniqueId, 'd:' + y + '-' + m + '-' + d);
    }
    function move(n) { var m = view[1] + n, y = view[0]; if (m < 1) { m = 12; y--; } if (m > 12) { m = 1; y++; } view = [y, m]; draw(); }
    function draw() {
      if (!host) return;
      var y = view[0], m = view[1];
      var first = new Date(y, m - 1, 1), days = new Date(y, m, 0).getDate();
      var shift = (first.getDay() + 6) % 7;
      var h = '<table class=""rcMainTable""><tr class=""rcTitlebar""><td><a href=""#"" class=""rcPrev"">&lsaquo;</a></td>' +
              '<td colspan=""5"" class=""rcTitle"">' + names[m - 1] + ' ' + y + '</td><td><a href=""#"" class=""rcNext"">&rsaquo;</a></td></tr>' +
              '<tr class=""rcWeek""><th>Mo</th><th>Tu</th><th>We</th><th>Th</th><th>Fr</th><th>Sa</th><th>Su</th></tr><tr>';
      var c = 0;
      for (var i = 0; i < shift; i++, c++) h += '<td></td>';
      for (var d = 1; d <= days; d++, c++) {
        if (c > 0 && c % 7 === 0) h += '</tr><tr>';
        var s = sel && sel[0] === y && sel[1] === m && sel[2] === d;
        h += '<td' + (s ? ' class=""rcSelected""' : '') + '><a href=""#"" data-day=""' + d + '"">' + d + '</a></td>';
      }
      h += '</tr></table>';
      host.innerHTML = h;
      var links = host.getElementsByTagName('a');
      for (var j = 0; j < links.length; j++) {
        (function (a) {
          a.onclick = function () {
            if (a.className === 'rcPrev') move(-1);
            else if (a.className === 'rcNext') move(1);
            else pick(view[0], view[1], parseInt(a.getAttribute('data-day'), 10));
            return false;
          };
        })(links[j]);
      }
    }
    draw();
    return T.add(cfg.id, obj);
  };

  /* tree view: nested lists; node values and custom attributes live on the list items */
  T.tree = function (cfg) {
    var host = document.getElementById(cfg.id);
    function node(li) {
      return li ? {
        get_value: function () { return li.hasAttribute('data-value') ? li.getAttribute('data-value') : null; },
        set_value: function (v) { li.setAttribute('data-value', v == null ? '' : String(v)); },
        get_attributes: function () {
          return { getAttribute: function (n) { return li.getAttribute('data-a-' + String(n).toLowerCase()); },
                   setAttribute: function (n, v) { li.setAttribute('data-a-' + String(n).toLowerCase(), v); } };
        }
      } : null;
    }
    function child(li) { for (var i = 0; i < li.childNodes.length; i++) if (li.childNodes[i].tagName === 'UL') return li.childNodes[i]; return null; }
    function all() { return host ? host.getElementsByTagName('li') : []; }
    var obj = {
      findNodeByAttribute: function (n, v) {
        var l = all();
        for (var i = 0; i < l.length; i++) if (l[i].getAttribute('data-a-' + String(n).toLowerCase()) == v) return node(l[i]);
        return null;
      }
    };
    if (host) host.onclick = function (e) {
      e = e || window.event;
      var t = e.target || e.srcElement;
      var li = t.parentNode;
      if (!li || li.tagName !== 'LI') return;
      if (/rtPlusMinus/.test(t.className)) {
        var u = child(li);
        if (u) { var open = u.style.display === 'none'; u.style.display = open ? '' : 'none'; t.innerHTML = open ? '&minus;' : '+'; }
        return;
      }
      if (!/rtIn/.test(t.className)) return;
      var n = node(li);
      var clicking = T.fn(cfg.clicking);
      if (clicking) {
        var a = T.args({ get_node: function () { return n; } });
        clicking(obj, a);
        if (a.get_cancel()) return;
      }
      var l = all();
      for (var i = 0; i < l.length; i++) l[i].className = l[i].className.replace(/ ?rtSelected/g, '');
      li.className += ' rtSelected';
    };
    return T.add(cfg.id, obj);
  };

  /* tab strip: links that show one page view of a multi page and remember the index in a hidden field */
  T.tabStrip = function (cfg) {
    var host = document.getElementById(cfg.id), hid = document.getElementById(cfg.hiddenId);
    var links = [];
    if (host) { var a = host.getElementsByTagName('a'); for (var i = 0; i < a.length; i++) if (/rtsLink/.test(a[i].className)) links.push(a[i]); }
    var obj = {};
    function select(i) {
      if (hid) hid.value = i;
      for (var j = 0; j < links.length; j++) {
        var li = links[j].parentNode;
        li.className = li.className.replace(/ ?rtsSelected/g, '') + (j === i ? ' rtsSelected' : '');
      }
      for (var k = 0; k < cfg.views.length; k++) {
        var v = cfg.views[k] ? document.getElementById(cfg.views[k]) : null;
        if (v) v.style.display = (k === i) ? '' : 'none';
      }
      var f = T.fn(cfg.onSelected);
      if (f) f(obj, T.args({}));
    }
    for (var n = 0; n < links.length; n++) (function (i) { links[i].onclick = function () { select(i); return false; }; })(n);
    return T.add(cfg.id, obj);
  };
})();
"

End Module
