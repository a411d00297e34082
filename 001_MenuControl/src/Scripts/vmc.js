// vmc.js: client script of vmc and vmc_MenuControl_142 (embedded as MenuControl.vmc.js).
// A group panel opens to the right of its item and closes when the pointer leaves item and panel.
// vmc passes (item, panel, fontColor, backgroundColor, itemWidth, offSetX, offSetY);
// vmc_MenuControl_142 passes (item, panel, itemHeight).

function vmcShowGroupPanel(itemId, panelId, fontColor, backgroundColor, itemWidth, offSetX, offSetY) {
    var item = document.getElementById(itemId);
    var panel = document.getElementById(panelId);
    if (!item || !panel) return;
    var box = item.getBoundingClientRect();
    var scrollX = window.pageXOffset || document.documentElement.scrollLeft;
    var scrollY = window.pageYOffset || document.documentElement.scrollTop;
    var width = arguments.length > 4 ? (parseInt(itemWidth, 10) || box.width) : box.width;
    panel.style.left = (box.left + scrollX + width + (offSetX || 0)) + "px";
    panel.style.top = (box.top + scrollY + (offSetY || 0)) + "px";
    panel.style.display = "block";
    panel.style.visibility = "visible";
}

function vmcHideGroupPanel(itemId, panelId) {
    var panel = document.getElementById(panelId);
    if (panel) panel.style.visibility = "hidden";
}

function vmcChangeColors(id, fontColor, backgroundColor) {
    var element = document.getElementById(id);
    if (!element) return;
    if (fontColor) element.style.color = fontColor;
    if (backgroundColor) element.style.backgroundColor = backgroundColor;
}

function vmcRestoreColors(id, fontColor, backgroundColor) {
    vmcChangeColors(id, fontColor, backgroundColor);
}

function vmcSwapImage(id, imageUrl) {
    var image = document.getElementById(id);
    if (image) image.src = imageUrl;
}

function vmcRestoreImage(id, imageUrl) {
    vmcSwapImage(id, imageUrl);
}
