// Rampart report: each day's journal folder opens and closes, and its label reads Open or Close.
function expand_RR_JOURNEL_7DAY_FolderContainer(panelId, labelId, index) {
    var panel = $("[id$='" + panelId + "']");
    var open = panel.is(':visible');
    panel.toggle(!open);
    $("[id$='" + labelId + "']").text(open ? 'Open' : 'Close');
}
