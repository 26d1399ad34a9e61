// Browser side of OverlayCanvasWidget: a canvas over the whole widget, a message line and a hidden,
// keyboard-safe paste target. A pasted or loaded image is drawn fitted to the canvas.
var el = this.element, useClientMenu = false;
var hidden = "position:absolute;left:0;top:0;width:1px;height:1px;opacity:0;border:0;padding:0;resize:none";
el.innerHTML = "";
el.style.overflow = "hidden";

function add(tag, css) {
    var e = el.appendChild(document.createElement(tag));
    e.style.cssText = css;
    return e;
}
var canvas = add("canvas", "position:absolute;left:0;top:0;width:100%;height:100%");
var message = add("div", "position:absolute;left:0;right:0;top:0;padding:8px;background:rgba(255,255,255,.85);pointer-events:none");
var pasteCatcher = add("textarea", hidden);
var chooser = add("input", hidden);
chooser.type = "file";
chooser.accept = "image/*";

function showMessage(text) {
    message.textContent = text;
    message.style.display = text ? "" : "none";
}

function firstImage(files) {
    return Array.prototype.filter.call(files || [], function (f) { return /^image\//.test(f.type); })[0];
}

// What is no image fails to decode and changes nothing.
function draw(blob) {
    createImageBitmap(blob).then(function (image) {
        var w = canvas.width = el.clientWidth, h = canvas.height = el.clientHeight;
        var k = Math.min(w / image.width, h / image.height), iw = image.width * k, ih = image.height * k;
        var context = canvas.getContext("2d");
        context.clearRect(0, 0, w, h);
        context.drawImage(image, (w - iw) / 2, (h - ih) / 2, iw, ih);
        showMessage("");
    }, function () { });
}

pasteCatcher.addEventListener("paste", function (e) {
    e.preventDefault();
    var image = firstImage(e.clipboardData && e.clipboardData.files);
    if (image) draw(image);
});
pasteCatcher.addEventListener("input", function () { pasteCatcher.value = ""; });
chooser.addEventListener("change", function () {
    if (chooser.files[0]) draw(chooser.files[0]);
});
// Without the browser's own menu, a right-click goes on to the page (the overlay's context menu).
canvas.addEventListener("contextmenu", function (e) {
    if (useClientMenu) e.stopPropagation(); else e.preventDefault();
});

this.getApiVersion = function () { return "1.0"; };
this.setUseClientMenu = function (flag) { useClientMenu = !!flag; };
this.setVisible = function (flag) { el.style.visibility = flag ? "" : "hidden"; };
this.setPointerEvents = function (flag) { el.style.pointerEvents = flag ? "auto" : "none"; };
this.clearUiMessage = function () { showMessage(""); };
this.setUiMessage = showMessage;
this.focusPasteCatcher = function () { pasteCatcher.focus(); };
this.pasteFromClipboard = function () {
    navigator.clipboard.read().then(function (items) {
        items.forEach(function (item) {
            var type = item.types.filter(function (t) { return /^image\//.test(t); })[0];
            if (type) item.getType(type).then(draw);
        });
    }, function () { });
};
this.loadImageFile = function () {
    chooser.value = "";
    chooser.click();
};

this.fireWidgetEvent("clientReady");
