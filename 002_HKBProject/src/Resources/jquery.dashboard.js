// Dashboard: the menu bar shows one of its three panels; each of today's reports opens and closes
// from its expand image, whose URLs the control leaves in two hidden fields.
function hkb_dashboard_show(suffix) {
    $.each(['_panel_Dashboard_Container', '_panel_Dashboard_Settings_Container', '_panel_Dashboard_Admin_Container'], function (i, name) {
        $("[id$='" + name + "']").toggle(name === suffix);
    });
}
function panel_Dashboard(btn) { hkb_dashboard_show('_panel_Dashboard_Container'); }
function panel_Settings(btn) { hkb_dashboard_show('_panel_Dashboard_Settings_Container'); }
function panel_Administrator(btn) { hkb_dashboard_show('_panel_Dashboard_Admin_Container'); }
$(function () {
    $.each(['LJR', 'PPC', 'BL'], function (i, name) {
        $("[id$='_img_DB_C_Row2_" + name + "_ReportName_Right_Expand']").css('cursor', 'pointer').click(function () {
            var panel = $("[id$='_panel_DB_C_" + name + "_Container']");
            var open = panel.is(':visible');
            panel.toggle(!open);
            $(this).attr('src', $("[id$='_txt_Dashboard_JQuery_" + (open ? 'Expand32' : 'Collapse32') + "_Field']").val());
        });
    });
});
