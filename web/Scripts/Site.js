// Client script of the site: the reply of the active alarms' acknowledge (fetched by callback,
// ";"-separated: alarm numbers to acknowledge with a note, or messages) and the pop-up links.
function ReceiveServerData(arg, context) {
    if (!arg) return;
    var parts = arg.split(';'), msg = [];
    for (var i = 0; i < parts.length; i++) {
        if (parts[i] === '') continue;
        if (/^\d+$/.test(parts[i])) OpenNote(parts[i]); else msg.push(parts[i]);
    }
    if (msg.length > 0) alert(msg.join('\n'));
}
function OpenNote(alarm) { window.open('Note.aspx?Alarm=' + encodeURIComponent(alarm), '_blank', 'width=500,height=400'); }
function OpenAlarmInfo(input) { window.open('AlarmInfo.aspx?Input=' + encodeURIComponent(input), '_blank', 'width=500,height=500'); }
function OpenWebCam(input, webcam) { window.open('WebCamImage.aspx?Input=' + encodeURIComponent(input) + '&WebCam=' + encodeURIComponent(webcam), '_blank', 'width=680,height=560'); }
