// The consultation list's own script: the date pickers, warnings, the scrolling grid, the doctor
// picker, chart tracking and Close. The page is redrawn by partial postbacks, so its events are
// bound on document.

function Showdatepicker() {
    $('#txtReqFrom, #txtReqTo').datetimepicker({ format: 'd/m/Y h:i A' });
}

function ShowError(title, message) {
    alert(message);
}

function datehide() {
    $('#lbldate, #txtReqFrom, #Label1, #txtReqTo').hide();
}

function scrolltbl() {
    if ($('#' + gridid + ' td').length > 0) {
        $('#' + gridid).dataTable({ scrollY: '400px', scrollCollapse: true, paging: false, info: false });
    }
}

$(document).ready(scrolltbl);

// Typing in Doctor offers the matching doctors; picking one puts its code into hidDocCode.
$(document).on('input', '#txtDoctor', function () {
    var text = $(this).val();
    $('#hidDocCode').val('');
    $('#doctorlist').remove();
    if (text == '') {
        return;
    }
    $.ajax({
        type: 'POST',
        url: 'DoctorService.asmx/GetDoctors',
        contentType: 'application/json; charset=utf-8',
        dataType: 'json',
        data: JSON.stringify({ name: text }),
        success: function (result) {
            var box = $('#txtDoctor');
            if (box.val() != text) {
                return;
            }
            var list = $('<ul id="doctorlist" class="LGBorder" style="position: absolute; background: white; list-style: none; margin: 0; padding: 2px; z-index: 2000;"></ul>');
            $.each(result.d, function (i, doctor) {
                $('<li style="cursor: pointer;"></li>').text(doctor[1]).data('code', doctor[0]).appendTo(list);
            });
            list.css({ left: box.offset().left, top: box.offset().top + box.outerHeight() }).appendTo('body');
        }
    });
});

$(document).on('click', '#doctorlist li', function () {
    $('#txtDoctor').val($(this).text());
    $('#hidDocCode').val($(this).data('code'));
    $('#doctorlist').remove();
});

// A row's track icon shows the movements of its chart check-in in the Chart Movement overlay.
$(document).on('click', '.track', function () {
    var row = $(this).closest('tr');
    $('#hdnslno').val(row.find('[id*=hdnchkinslno]').val());
    $('#hdnptid').val(row.find('[id*=hidPtNODup]').val());
    $('#btngrph').click();
});

$(document).on('click', '#btnwindowClose', function () {
    window.close();
});
