// Client behaviour of GraphCtl: over the chart image, the cursor lines IndOr / IndVer follow the
// mouse and the labels show the time and each channel's value of the pixel under it (one value
// per pixel, ";"-separated; the time is Inizio (yyyyMMddHHmmss) plus Zoom seconds per pixel).
Type.registerNamespace('WebClasses');
WebClasses.GraphCtl = function (element) { WebClasses.GraphCtl.initializeBase(this, [element]); };
WebClasses.GraphCtl.prototype = {
    initialize: function () {
        WebClasses.GraphCtl.callBaseMethod(this, 'initialize');
        var g = $get(this._GraphID), self = this;
        if (g) $addHandler(g, 'mousemove', function (e) { self.move(e, g); });
    },
    move: function (e, g) {
        var r = g.getBoundingClientRect(), x = Math.round(e.clientX - r.left), y = Math.round(e.clientY - r.top);
        this.line(this._IndVer, r.left + x + window.pageXOffset, r.top + window.pageYOffset, 1, r.height);
        this.line(this._IndOr, r.left + window.pageXOffset, r.top + y + window.pageYOffset, r.width, 1);
        var s = this._Inizio || '', t = new Date(+s.substr(0, 4), +s.substr(4, 2) - 1, +s.substr(6, 2), +s.substr(8, 2), +s.substr(10, 2), +s.substr(12, 2));
        t = new Date(t.getTime() + x * (+this._Zoom || 1) * 1000);
        var p = function (n) { return (n < 10 ? '0' : '') + n; }, sep = this._TimeSeparator || ':';
        var d = (this._Format || 'dd/MM/yy').replace('dd', p(t.getDate())).replace('MM', p(t.getMonth() + 1)).replace('yy', p(t.getFullYear() % 100));
        this.text(this._lData, d + ' ' + p(t.getHours()) + sep + p(t.getMinutes()) + sep + p(t.getSeconds()));
        var ch = [[this._Ch1Id, this._Ch1Values], [this._Ch2Id, this._Ch2Values], [this._Ch3Id, this._Ch3Values]];
        for (var i = 0; i < ch.length; i++) if (ch[i][1]) this.text(ch[i][0], ch[i][1].split(';')[x] || '');
    },
    line: function (id, left, top, w, h) {
        var el = $get(id); if (!el) return;
        el.style.position = 'absolute'; el.style.left = left + 'px'; el.style.top = top + 'px';
        el.style.width = w + 'px'; el.style.height = h + 'px'; el.style.backgroundColor = 'red';
    },
    text: function (id, v) { var el = $get(id); if (el) el.innerHTML = v; }
};
WebClasses.AddProps = WebClasses.AddProps || function (type, names) {
    for (var i = 0; i < names.length; i++) (function (n) {
        type.prototype['get_' + n] = function () { return this['_' + n]; };
        type.prototype['set_' + n] = function (v) { this['_' + n] = v; };
    })(names[i]);
};
WebClasses.AddProps(WebClasses.GraphCtl, ['GraphID', 'Ch1Id', 'Ch2Id', 'Ch3Id', 'IndOr', 'IndVer', 'lData', 'height', 'width', 'backcolor',
    'Ch1Values', 'Ch2Values', 'Ch3Values', 'Zoom', 'Inizio', 'Format', 'TimeSeparator']);
WebClasses.GraphCtl.registerClass('WebClasses.GraphCtl', Sys.UI.Behavior);
if (typeof (Sys) !== 'undefined') Sys.Application.notifyScriptLoaded();
