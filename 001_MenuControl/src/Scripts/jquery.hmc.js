// jquery.hmc.js: client script of hmc_MenuControl_142 (embedded as MenuControl.jquery.hmc.js).
// Needs jQuery on the page. A group panel opens under its item and closes when the pointer leaves
// item and panel; colours and images roll over and back.

function hmc_Show_GroupPanel_JQuery(itemId, panelId, height) {
    var item = $("#" + itemId);
    if (item.length == 0) return;
    var offset = item.offset();
    var below = parseInt(height, 10) || item.outerHeight();
    $("#" + panelId).css({ left: offset.left + "px", top: (offset.top + below) + "px" }).show();
}

function hmc_Hide_GroupPanel_JQuery(itemId, panelId) {
    $("#" + panelId).hide();
}

function hmc_ChangeColors_JQuery(id, fontColor, backgroundColor) {
    var element = $("#" + id);
    if (fontColor) element.css("color", fontColor);
    if (backgroundColor) element.css("background-color", backgroundColor);
}

function hmc_RestoreColors_Jquery(id, fontColor, backgroundColor) {
    hmc_ChangeColors_JQuery(id, fontColor, backgroundColor);
}

function hmc_SwapImage_JQuery(id, imageUrl) {
    $("#" + id).attr("src", imageUrl);
}

function hmc_RestoreImage_JQuery(id, imageUrl) {
    $("#" + id).attr("src", imageUrl);
}
