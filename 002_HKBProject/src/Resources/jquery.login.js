// Login form: the submit goes on only when both fields hold a value.
function validate_HKB_login(btn) {
    var empty = $(btn).closest('table').find('input[type=text], input[type=password]').filter(function () { return $.trim(this.value) === ''; });
    return empty.length === 0;
}
