// Client behaviour of SmartLabel: the same input menu as DigitalCtl (DigitalCtl.js), on a label.
Type.registerNamespace('WebClasses');
WebClasses.SmartLabel = function (element) { WebClasses.SmartLabel.initializeBase(this, [element]); };
WebClasses.SmartLabel.prototype = {
    initialize: function () { WebClasses.SmartLabel.callBaseMethod(this, 'initialize'); WebClasses.MenuBehavior.initialize.call(this); },
    item: function (id, f) { WebClasses.MenuBehavior.item.call(this, id, f); },
    file: function (n, m) { WebClasses.MenuBehavior.file.call(this, n, m); },
    cam: function (k, i, m, u) { WebClasses.MenuBehavior.cam.call(this, k, i, m, u); }
};
WebClasses.AddProps(WebClasses.SmartLabel, WebClasses.MenuProps);
WebClasses.SmartLabel.registerClass('WebClasses.SmartLabel', Sys.UI.Behavior);
if (typeof (Sys) !== 'undefined') Sys.Application.notifyScriptLoaded();
