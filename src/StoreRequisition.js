// Client scripts of the Store Requisition page: dialogs, date pickers, paging, the priority counters and the requisition view.
function ShowError(title, message) {
    $('<div></div>').text(message).dialog({ title: title, modal: true, buttons: { OK: function () { $(this).dialog('close'); } } });
}

function DrawPicker() {
    $('#txtFromDate, #txtToDate').datepicker({ dateFormat: 'dd/mm/yy' });
}

function setPageNation() {
    var rows = $('#tblPending tbody tr'), nav = $('<div id="divPages"></div>');
    $('#divPages').remove();
    if (rows.length <= 10) return;
    for (var i = 0; i * 10 < rows.length; i++) {
        $('<a href="#"></a>').text(i + 1).data('page', i).appendTo(nav).after(' ');
    }
    nav.insertAfter('#tblPending').on('click', 'a', function () {
        rows.hide().slice($(this).data('page') * 10).slice(0, 10).show();
        return false;
    });
    nav.children('a:first').click();
}

$(document).on('click', '.counters a', function () {
    $('#hdnFilter').val($(this).data('filter'));
    $('#ctl00_DoctorContentPlaceHolder_btnLoadSumm').click();
    return false;
});

$(document).on('click', '#DoctorContentPlaceHolder_btSave', function () {
    var srNo = $('#hdnView').val(), view = $('<table></table>').append($('#tblPending thead tr:last').clone());
    $('#tblPending tbody tr').each(function () {
        if ($(this).children('td:first').text() === srNo) view.append($(this).clone().show());
    });
    view.find('th:last-child, td:last-child').remove();
    view.dialog({ title: 'Requisition ' + srNo, modal: true, width: 600 });
});
