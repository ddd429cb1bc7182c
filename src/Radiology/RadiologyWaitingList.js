/* Browser side of the radiology waiting list: the scripts that the page's code file registers and its markup calls. */

function Ctl(id) { return $('[id$=_' + id + ']'); }

function RowValue(el, id) { return $(el).closest('tr').find('[id*=_' + id + ']').val(); }

function Refresh() { Ctl('btnrefreshs').click(); }

function PageMethod(name, data, success) {
    $.ajax({
        type: 'POST', url: 'RadiologyWaitingList.aspx/' + name, data: JSON.stringify(data),
        contentType: 'application/json; charset=utf-8', dataType: 'json',
        success: function (r) { success(r.d); },
        error: function () { alert('The server did not answer.'); }
    });
}

function SetButtons() {
    Ctl('AppointmentButton').off('click').on('click', function () { Ctl('hidMode').val('A'); Refresh(); });
    Ctl('BilledButton').off('click').on('click', function () { Ctl('hidMode').val('B'); Refresh(); });
    Ctl('btnSearch').off('click').on('click', Refresh);
    $('#btnNextDate').off('click').on('click', function () {
        var day = $.datepicker.parseDate('dd/mm/yy', Ctl('txtSelectedDates').val());
        day.setDate(day.getDate() + 1);
        Ctl('txtSelectedDates').val($.datepicker.formatDate('dd/mm/yy', day));
        Refresh();
    });
    ChanegActive();
    SetDatepickers();
    SetMainHeight();
}

function ChanegActive() {
    Ctl('AppointmentButton').toggleClass('ActiveButton', Ctl('hidMode').val() != 'B');
    Ctl('BilledButton').toggleClass('ActiveButton', Ctl('hidMode').val() == 'B');
}

function SetDatepickers() {
    var btn = Ctl('btnShowDates');
    if (btn.hasClass('hasDatepicker')) return;
    btn.datepicker({ dateFormat: 'dd M yy', altField: Ctl('txtSelectedDates'), altFormat: 'dd/mm/yy', onSelect: Refresh })
        .on('click', function () { btn.datepicker('show'); });
}

function SetMainHeight() {
    var list = $('.DivResultSet');
    if (list.length) list.height($(window).height() - list.offset().top - 10);
}

function SetDatatable() {
    $('.GridStyle').each(function () {
        if (!$.fn.dataTable.isDataTable(this)) $(this).DataTable({ paging: false, info: false, order: [], autoWidth: false });
    });
}

function CheckScan(chk) {
    if (!chk.checked) { chk.checked = true; return; }
    MarkResultReady(chk, 'S', '', '', '', '');
}

function MarkResultReady(chk, src, doCode, docName, nurCode, nurName) {
    PageMethod('MarkResultReady', {
        data: {
            BookingSlno: RowValue(chk, 'hidAbkslno'), BookingCount: RowValue(chk, 'hidAbmccnt'), Src: src,
            DoCode: doCode, DocName: docName, NurCode: nurCode, NurName: nurName
        }
    }, function (result) {
        if (result == 'Success') Refresh();
        else { chk.checked = false; alert('Not saved: ' + result); }
    });
}

function CheckResultReady(chk) {
    if (!chk.checked) { chk.checked = true; return; }
    chk.checked = false;
    Ctl('txtEntDoctor').val(RowValue(chk, 'hidDocname')).off('input').on('input', function () { LookUp(this, 'EntDoctor', 'hidEntDocode'); });
    Ctl('hidEntDocode').val(RowValue(chk, 'hidRaddocode'));
    Ctl('txtEntNurse').val(RowValue(chk, 'hidNurname')).off('input').on('input', function () { LookUp(this, 'EntNurse', 'hidEntNurcode'); });
    Ctl('hidEntNurcode').val(RowValue(chk, 'hidRadnurcode'));
    $('#divConfirmation .Lookup').remove();
    $('#divConfirmation').dialog({
        modal: true, width: 450,
        close: function () { $(this).dialog('destroy'); },
        buttons: {
            Yes: function () {
                var empty = $('#divConfirmation .Mandatory').filter(function () { return $.trim($(this).val()) == ''; });
                if (empty.length) { alert('Please enter the radiologist and the nurse.'); empty.first().focus(); return; }
                chk.checked = true;
                MarkResultReady(chk, 'R', Ctl('hidEntDocode').val(), Ctl('txtEntDoctor').val(), Ctl('hidEntNurcode').val(), Ctl('txtEntNurse').val());
                $(this).dialog('close');
            },
            No: function () { $(this).dialog('close'); }
        }
    });
}

function LookUp(txt, type, hidCode) {
    Ctl(hidCode).val('');
    var list = $(txt).siblings('.Lookup');
    if (!list.length) list = $('<div class="Lookup"></div>').appendTo($(txt).parent());
    var asked = $(txt).val();
    PageMethod('LoadAjax', { paramData: { Type: type, sFilter: asked } }, function (html) {
        if ($(txt).val() == asked) list.html(html).show();
    });
}

function InsertRadiologist(name, code) {
    Ctl('txtEntDoctor').val(name);
    Ctl('hidEntDocode').val(code);
    $('#divConfirmation .Lookup').hide();
}

function InsertNurse(name, code) {
    Ctl('txtEntNurse').val(name);
    Ctl('hidEntNurcode').val(code);
    $('#divConfirmation .Lookup').hide();
}

function CallPatient(btn) {
    var ptno = RowValue(btn, 'hidPtno'), token = RowValue(btn, 'hidtoken');
    if (Ctl('hidcallpatient').val() != 'E') { CallToRoom(ptno, RowValue(btn, 'HidEqCode'), token); return; }
    PageMethod('Drawfillequipment', { paramData: { pdCode: RowValue(btn, 'hidpdcode'), ptid: ptno } }, function (r) {
        if (r.RetString == 'No') { alert('No machine is mapped to this procedure.'); return; }
        if (r.RetString == 'F') { alert('The machines could not be loaded.'); return; }
        $('<div title="Call Patient"></div>').html(r.RetString).dialog({
            modal: true, width: 400,
            close: function () { $(this).dialog('destroy').remove(); },
            buttons: {
                Call: function () { CallToRoom($('#txtptid').val(), $('#cmbequipment').val(), token); $(this).dialog('close'); },
                Cancel: function () { $(this).dialog('close'); }
            }
        });
    });
}

function CallToRoom(ptno, eqCode, token) {
    PageMethod('CallPatient', { Ptid: ptno, EqCode: eqCode, token: token }, function (r) {
        alert({ S: 'The patient is called.', F: 'The call failed.', NO: 'The machine has no room.', E: 'The session has expired.' }[r] || r);
        if (r == 'E') location.href = '../Login.aspx';
    });
}
