// Shows the modal overlay and the splash panel above it; a click on either closes both.
function modalShowSplashPanel(modalId, splashId) {
    var both = $('#' + modalId + ", [id$='" + splashId + "']");
    both.show().css('visibility', 'visible').click(function () { both.hide(); });
}
