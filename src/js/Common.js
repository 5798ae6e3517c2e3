// Messages of the program's pages: GenFunction's scripts call them
function ShowMessage(title, message) {
    $('<div>').html(message).dialog({
        modal: true, minWidth: 300,
        buttons: { OK: function () { $(this).dialog('close'); } },
        close: function () { $(this).remove(); }
    }).dialog('widget').find('.ui-dialog-title').html(title);
}

function ShowError(title, message) {
    ShowMessage(title, message);
}

function ShowSuccess() {
    ShowMessage('Success', 'Saved Successfully');
}
