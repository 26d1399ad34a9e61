// Stand-in for Wisej's browser side (no Wisej code): draws the session's controls as the server
// describes them, sends clicks and widget events, and runs the server's widget calls.
(function () {
    var ws = new WebSocket(location.origin.replace(/^http/, "ws") + "/wisej?s=" + wisejSession);
    var els = {}, seen, menu;
    var style = document.createElement("style");
    style.textContent = "*{box-sizing:border-box}body{margin:0;font:13px sans-serif}" +
        ".w-groupbox{border:1px solid #aaa;border-radius:3px}.w-title{position:absolute;top:-9px;left:8px;background:#fff;padding:0 3px}" +
        ".w-head{height:28px;padding:5px;background:#446;color:#fff;font-weight:bold}.w-menu{position:fixed;z-index:99999;background:#fff;border:1px solid #888}" +
        ".w-menu div{padding:4px 16px;cursor:default}.w-menu div:hover{background:#ddd}";
    document.head.appendChild(style);

    function send(m) { ws.send(JSON.stringify(m)); }

    function create(c) {
        var el = document.createElement(c.k == "button" ? "button" : c.k == "radiobutton" ? "label" : "div");
        el.className = "w-" + c.k;
        el.body = el.txt = el;
        if (c.k == "radiobutton") {
            el.innerHTML = "<input type='radio'><span></span>";
            el.txt = el.lastChild;
        } else if (c.k == "groupbox") {
            el.txt = el.appendChild(document.createElement("span"));
            el.txt.className = "w-title";
        } else if (c.hd) {
            el.txt = el.appendChild(document.createElement("div"));
            el.txt.className = "w-head";
            el.body = el.appendChild(document.createElement("div"));
            el.body.style.cssText = "position:absolute;left:0;right:0;top:28px;bottom:0";
        } else if (c.k != "label" && c.k != "button") {
            el.txt = null;
        }
        el.body.id = "b" + c.i;
        el.onclick = function (e) {
            e.stopPropagation();
            if (c.k != "radiobutton" || e.target.tagName == "INPUT") send({ t: "e", i: c.i });
        };
        el.oncontextmenu = function (e) {
            if (!el.c.m) return;
            e.preventDefault();
            e.stopPropagation();
            showMenu(el.c.m, e.clientX, e.clientY);
        };
        return el;
    }

    function render(c, parent, z) {
        var el = els[c.i] || (els[c.i] = create(c)), s = el.style;
        seen[c.i] = el.c = c;
        el.dataset.name = c.n;
        s.position = "absolute";
        s.left = c.f ? "0" : c.x + "px";
        s.top = c.f ? "0" : c.y + "px";
        s.width = c.f ? "100%" : c.w + "px";
        s.height = c.f ? "100%" : c.h + "px";
        s.display = c.v ? "" : "none";
        s.background = c.b || "";
        if (c.bd) s.border = "1px solid #888";
        s.zIndex = z;
        el.title = c.tt;
        if (el.txt) el.txt.textContent = c.t;
        if (c.k == "radiobutton") el.firstChild.name = "r" + parent.id;
        if (el.parentNode != parent) parent.appendChild(el);
        c.c.forEach(function (child, i) { render(child, el.body, c.c.length - i); });
        if (c.k == "widget" && el.init !== c.init) {
            el.init = c.init;
            el.widget = el.widget || {
                element: el,
                fireWidgetEvent: function (type, data) { send({ t: "e", i: c.i, y: type, d: data }); }
            };
            try { new Function(c.init).call(el.widget); } catch (x) { console.error(x); }
        }
    }

    function showMenu(items, x, y) {
        if (menu) menu.remove();
        menu = document.body.appendChild(document.createElement("div"));
        menu.className = "w-menu";
        menu.style.left = x + "px";
        menu.style.top = y + "px";
        items.forEach(function (item) {
            var row = menu.appendChild(document.createElement("div"));
            row.textContent = item.t;
            row.onclick = function () { menu.remove(); menu = null; send({ t: "e", i: item.i }); };
        });
    }
    document.addEventListener("mousedown", function (e) {
        if (menu && !menu.contains(e.target)) { menu.remove(); menu = null; }
    });

    ws.onmessage = function (e) {
        var m = JSON.parse(e.data);
        if (m.t == "u") {
            seen = {};
            render(m.p, document.body, 0);
            for (var id in els) if (!seen[id]) { els[id].remove(); delete els[id]; }
        } else if (m.t == "c") {
            var w = els[m.i] && els[m.i].widget, v = null;
            try { if (w && typeof w[m.f] == "function") v = w[m.f].apply(w, m.a); } catch (x) { console.error(x); }
            send({ t: "r", n: m.n, v: v === undefined ? null : v });
        }
    };
})();
