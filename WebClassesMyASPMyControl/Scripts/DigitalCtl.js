// Client behaviour of DigitalCtl: a click on the tile opens its menu (alarm info, location,
// procedure, notes, webcams of the input); a click outside closes it.
Type.registerNamespace('WebClasses');
WebClasses.MenuProps = ['PanelID', 'DropID', 'LocID', 'ProcID', 'VarieID', 'AlarmInfoID', 'WebCam1ID', 'WebCam2ID', 'Localizzazione', 'Procedura', 'Varie',
    'InputID', 'WebCam1', 'WebCam2', 'Path', 'LocNonConf', 'ProcNonConf', 'VarieNonConf', 'WebCam1NonConf', 'WebCam2NonConf', 'WebCam1NonDisp', 'WebCam2NonDisp'];
WebClasses.AddProps = function (type, names) {
    for (var i = 0; i < names.length; i++) (function (n) {
        type.prototype['get_' + n] = function () { return this['_' + n]; };
        type.prototype['set_' + n] = function (v) { this['_' + n] = v; };
    })(names[i]);
};
WebClasses.MenuBehavior = {
    initialize: function () {
        var self = this, drop = $get(this._DropID);
        drop.style.display = 'none';
        drop.style.position = 'absolute';
        $addHandler($get(this._PanelID), 'click', function (e) {
            drop.style.left = e.clientX + 'px'; drop.style.top = e.clientY + 'px';
            drop.style.display = drop.style.display == 'none' ? 'block' : 'none';
            e.stopPropagation();
        });
        $addHandler(document, 'click', function () { drop.style.display = 'none'; });
        this.item(this._AlarmInfoID, function () { OpenAlarmInfo(self._InputID); });
        this.item(this._LocID, function () { self.file(self._Localizzazione, self._LocNonConf); });
        this.item(this._ProcID, function () { self.file(self._Procedura, self._ProcNonConf); });
        this.item(this._VarieID, function () { alert(self._Varie ? self._Varie : self._VarieNonConf); });
        this.item(this._WebCam1ID, function () { self.cam(self._WebCam1, 0, self._WebCam1NonConf, self._WebCam1NonDisp); });
        this.item(this._WebCam2ID, function () { self.cam(self._WebCam2, 1, self._WebCam2NonConf, self._WebCam2NonDisp); });
    },
    item: function (id, f) { var el = $get(id); if (el) { el.style.cursor = 'pointer'; $addHandler(el, 'click', f); } },
    file: function (name, missing) {
        if (!name) alert(missing);
        else window.open('Handlers/ImageHandler.ashx?Type=Image&Image=' + encodeURIComponent(name), '_blank');
    },
    // Only network cameras can be shown in a browser; a local camera is on the server's machine.
    cam: function (kind, index, missing, unavailable) {
        if (kind == 'Network') OpenWebCam(this._InputID, index);
        else alert(kind == 'Local' ? unavailable : missing);
    }
};
WebClasses.DigitalCtl = function (element) { WebClasses.DigitalCtl.initializeBase(this, [element]); };
WebClasses.DigitalCtl.prototype = {
    initialize: function () { WebClasses.DigitalCtl.callBaseMethod(this, 'initialize'); WebClasses.MenuBehavior.initialize.call(this); },
    item: WebClasses.MenuBehavior.item, file: WebClasses.MenuBehavior.file, cam: WebClasses.MenuBehavior.cam
};
WebClasses.AddProps(WebClasses.DigitalCtl, WebClasses.MenuProps);
WebClasses.DigitalCtl.registerClass('WebClasses.DigitalCtl', Sys.UI.Behavior);
if (typeof (OpenAlarmInfo) == 'undefined') {
    window.OpenAlarmInfo = function (input) { window.open('AlarmInfo.aspx?Input=' + encodeURIComponent(input), '_blank', 'width=500,height=500'); };
    window.OpenWebCam = function (input, webcam) { window.open('WebCamImage.aspx?Input=' + encodeURIComponent(input) + '&WebCam=' + webcam, '_blank', 'width=680,height=560'); };
}
if (typeof (Sys) !== 'undefined') Sys.Application.notifyScriptLoaded();
