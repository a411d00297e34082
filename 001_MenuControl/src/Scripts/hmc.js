// hmc.js: client script of the hmc horizontal menu (embedded as MenuControl.hmc.js).
// A group panel opens under its item and closes when the pointer leaves item and panel.

function hmcShowGroupPanel(itemId, panelId, fontColor, backgroundColor, itemWidth, offSetX, offSetY) {
    var item = document.getElementById(itemId);
    var panel = document.getElementById(panelId);
    if (!item || !panel) return;
    var box = item.getBoundingClientRect();
    var scrollX = window.pageXOffset || document.documentElement.scrollLeft;
    var scrollY = window.pageYOffset || document.documentElement.scrollTop;
    panel.style.left = (box.left + scrollX + (offSetX || 0)) + "px";
    panel.style.top = (box.bottom + scrollY + (offSetY || 0)) + "px";
    panel.style.display = "block";
    panel.style.visibility = "visible";
}

function hmcHideGroupPanel(itemId, panelId) {
    var panel = document.getElementById(panelId);
    if (panel) panel.style.display = "none";
}

function hmcChangeColors(id, fontColor, backgroundColor) {
    var element = document.getElementById(id);
    if (!element) return;
    if (fontColor) element.style.color = fontColor;
    if (backgroundColor) element.style.backgroundColor = backgroundColor;
}

function hmcRestoreColors(id, fontColor, backgroundColor) {
    hmcChangeColors(id, fontColor, backgroundColor);
}
