// The duty view's own script: the functions that the server's script blocks call, and the handlers of the page's fields.
// The npm build of jquery-ui.js opens with require('jquery'): in the browser that is the jQuery loaded before it.
var require = function () { return jQuery; };

function calender() {
    $(function () {
        $('#txtExDate').datepicker({ dateFormat: 'dd/mm/yy', onSelect: function () { $('#tempDate').click(); } });
    });
}

function showTrasferDiv() {
    $(function () { $('#divTransfer, #divOverlaymsg').show(); });
}

function shoExchangeDiv() {
    $(function () { $('#divExchange, #divOverlaymsg').show(); });
}

function ShowError(type, message) {
    $(function () { $('<div/>').text(message).dialog({ title: type, modal: true }); });
}
var showError = ShowError;

// Shows only the rows of the employee chosen in cmbEmpInSchedule; "All Employee" (no value) shows them all.
function filterRows() {
    var emp = $('#cmbEmpInSchedule').val();
    $('#DivGrid input[name$="hdnEmpId"]').each(function () {
        $(this).closest('tr').toggle(!emp || this.value === emp);
    });
}

// Called by ASP.NET AJAX after the first load and after each partial postback, which rebuilds the rows.
function pageLoad() {
    var rights = $('#hdnRights').val() === 'Y';
    // the fields lie above the overlay that shows with them (both are ui-front; the later one is on top)
    $('.modaldialog-main').addClass('ui-front').css('position', 'relative');
    $('#divLeaveContent').hide();
    // the rebuilt fields start hidden: the overlay stays only where the server's answer showed them again
    $('#divOverlaymsg').toggle($('#divTransfer, #divExchange').is(':visible'));
    $('.ComplRights').toggle(rights);
    $('.lblCompleted').toggle(!rights);
    filterRows();
}

$(document).on('change', '#cmbEmpInSchedule', filterRows);

$(document).on('click', '.DivRightCloseButton', function () {
    $(this).closest('.modaldialog-main').hide();
    $('#divOverlaymsg').hide();
});

$(document).on('click', '#btnLeaveclose', function () {
    $('#divLeaveContent, #divOverlaymsg').hide();
});

$(document).on('click', '.BtnLeave', function () {
    var img = $(this);
    $('#lblLeaveEmp').text(img.attr('data-empname'));
    $('#lblLeaveDate').text(img.attr('data-sheduledate'));
    $('#lblLeaveShift').text(img.attr('data-shift'));
    $('#hidDpSlnoLeave').val(img.attr('data-dpslno'));
    $('#hidLeaveEmpCode').val(img.attr('data_empcode'));
    $('#hidleaveShiftCode').val(img.attr('data-shiftcode'));
    $('#hidLeaveDate').val(img.attr('data-sheduledate'));
    $('#divLeaveContent, #divOverlaymsg').show();
});

$(document).on('click', '#chkExDuty', function () {
    $('#cmbExtrDutyEmp').toggle(this.checked);
    $('#CmpEmp').toggle(!this.checked);
    $(this).attr('data-chkstatus', this.checked ? 'C' : 'U');
});
