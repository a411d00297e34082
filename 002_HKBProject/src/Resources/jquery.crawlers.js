// Crawler report: each folder opens and closes its panel, and its label reads Open or Close.
function hkb_toggle_folder(panelSuffix, labelSuffix) {
    var panel = $("[id$='" + panelSuffix + "']");
    var open = panel.is(':visible');
    panel.toggle(!open);
    $("[id$='" + labelSuffix + "']").text(open ? 'Open' : 'Close');
}
function expand_CS_SBN_All_FolderContainer(panelId, labelId, index) { hkb_toggle_folder(panelId, labelId); }
function expand_CS_SBN_Ask_FolderContainer(panelId, labelId, index) { hkb_toggle_folder(panelId, labelId); }
function expand_CS_SBN_Bing_FolderContainer(panelId, labelId, index) { hkb_toggle_folder(panelId, labelId); }
function expand_CS_SBN_Google_FolderContainer(panelId, labelId, index) { hkb_toggle_folder(panelId, labelId); }
function expand_CS_SBN_Yahoo_FolderContainer(panelId, labelId, index) { hkb_toggle_folder(panelId, labelId); }
function expand_CS_SBN_LJ7DAY_FolderContainer(panelId, labelId, index) { hkb_toggle_folder(panelId, labelId); }
