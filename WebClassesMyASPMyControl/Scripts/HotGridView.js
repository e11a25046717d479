// Client side of cMyGridView: the header check box ticks or clears the row check boxes of its grid.
function CheckAll(header) {
    var grid = header;
    while (grid && grid.tagName !== 'TABLE') grid = grid.parentNode;
    var boxes = grid.getElementsByTagName('input');
    for (var i = 0; i < boxes.length; i++)
        if (boxes[i].type === 'checkbox' && boxes[i] !== header) boxes[i].checked = header.checked;
}
