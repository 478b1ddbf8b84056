/*
 * Stand-in for the outside date-picker script (NewCal) that the page calls and that no registry
 * serves. NewCal(id, format) opens the browser's own date picker beside the field and writes the
 * chosen date into it as dd/MM/yyyy, the form the code-behind parses ('ddmmyyyy' is the only
 * format the page asks for).
 */
function NewCal(id, format) {
    var field = document.getElementById(id);
    var picker = document.createElement('input');
    picker.type = 'date';
    picker.style.position = 'absolute';
    picker.style.zIndex = 1000;
    var parts = /^(\d{2})\/(\d{2})\/(\d{4})$/.exec(field.value);
    if (parts) picker.value = parts[3] + '-' + parts[2] + '-' + parts[1];
    picker.onchange = function () {
        var d = /^(\d{4})-(\d{2})-(\d{2})$/.exec(picker.value);
        if (d) field.value = d[3] + '/' + d[2] + '/' + d[1];
        picker.remove();
    };
    picker.onblur = function () { setTimeout(function () { picker.remove(); }, 200); };
    field.parentNode.insertBefore(picker, field.nextSibling);
    picker.focus();
    if (picker.showPicker) { try { picker.showPicker(); } catch (e) { } }
}
