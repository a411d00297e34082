// Landing report: folders and keyword lists open and close.
function hkb_toggle_folder(panelSuffix, labelSuffix) {
    var panel = $("[id$='" + panelSuffix + "']");
    var open = panel.is(':visible');
    panel.toggle(!open);
    $("[id$='" + labelSuffix + "']").text(open ? 'Open' : 'Close');
}
function expand_Keywords_Container(panelId, index) { $("[id$='" + panelId + "']").show(); }
function collapse_Keywords_Container(panelId, index) { $("[id$='" + panelId + "']").hide(); }
function expand_LJR_FolderContainer(panelId, labelId, index) { hkb_toggle_folder(panelId, labelId); }
function expand_LJR_PPCR_FolderContainer(panelId, labelId, index) { hkb_toggle_folder(panelId, labelId); }
function expand_LJR_BLR_FolderContainer(panelId, labelId, index) { hkb_toggle_folder(panelId, labelId); }
