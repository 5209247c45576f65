// The browser functions of ApproveRejectScreenedDoctors.aspx and its server code.
function ShowError(title, message) {
    $(function () {
        $('<div></div>').attr('title', title).text(message).dialog();
    });
}

function ShowSuccess() {
    ShowError('Success', 'The status is saved');
}

// Save posts back only with a doctor chosen.
function validateDr() {
    if ($('#DRPdoctors').prop('selectedIndex') > 0) return true;
    ShowError('Warning', 'Please select a doctor');
    return false;
}

// Runs on every request, after the update panel's new content is in place.
function loadTabs() {
    var tabs = $('<div id="tabs"><ul></ul></div>').insertAfter('#UpdPanel2');
    $.each({ Pending: '#tblPending', Approved: '#tblApprovedlist', Rejected: '#tblRejected' }, function (name, table) {
        tabs.children('ul').append('<li><a href="#tab' + name + '">' + name + '</a></li>');
        $('<div id="tab' + name + '"></div>').append($(table)).appendTo(tabs);
    });
    tabs.tabs();
    $('select[name$="DRPstatus"]').change();
}

// In Mode N a Not Recommended row takes a reason.
$(document).on('change', 'select[name$="DRPstatus"]', function () {
    $(this).closest('tr').find('input[name$="txtReason"]').prop('disabled', this.value != 'R');
});

$(document).on('click', '#btnRegClose', function () {
    window.close();
});
