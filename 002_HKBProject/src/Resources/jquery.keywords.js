// Keyword report: folders open and close; a chosen keyword is marked.
function hkb_toggle_folder(panelSuffix, labelSuffix) {
    var panel = $("[id$='" + panelSuffix + "']");
    var open = panel.is(':visible');
    panel.toggle(!open);
    $("[id$='" + labelSuffix + "']").text(open ? 'Open' : 'Close');
}
function expand_KWLJ_RawData_FolderContainer(panelId, labelId, index) { hkb_toggle_folder(panelId, labelId); }
function expand_KWLJ_7DAY_FolderContainer(panelId, labelId, index) { hkb_toggle_folder(panelId, labelId); }
function select_keywordField(leftId, field, rightId) {
    $('.hkb_keyword_selected').removeClass('hkb_keyword_selected').css('font-weight', '');
    $("[id$='" + leftId + "'], [id$='" + rightId + "']").add(field).addClass('hkb_keyword_selected').css('font-weight', 'bold');
}
