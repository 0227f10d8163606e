// Browser side of theatredisplay.aspx: full screen, the list's height, paging and errors.
var pageTimer = null;

// Browsers grant full screen only to a user's own click; a scripted click is refused quietly.
$(document).on('click', '#btnFullscreen', function () {
    var page = document.documentElement;
    if (page.requestFullscreen && !document.fullscreenElement) page.requestFullscreen().catch(function () { });
});

// Sizes the list to the window's height below the heading.
function setpageheight() {
    var list = $('#divTHDisplayList');
    if (list.length) list.height($(window).height() - list.offset().top - $('#btnrefreshs').outerHeight(true));
}

// Shows the rows a page at a time, as many as fit, moving on every few seconds; after the last page
// it clicks btnrefreshs to reload the list. A new call replaces the running timer.
function setPageNationTVdisplay() {
    clearInterval(pageTimer);
    var rows = $('#tblThDisplay tbody tr').show();
    var list = $('#divTHDisplayList');
    var bottom = list.length ? list.offset().top + list.height() : 0;
    var perPage = Math.max(1, rows.filter(function () { return $(this).offset().top + $(this).outerHeight() <= bottom; }).length);
    var page = 0;
    var show = function () { rows.hide().slice(page * perPage, (page + 1) * perPage).show(); };
    show();
    pageTimer = setInterval(function () {
        page++;
        if (page * perPage < rows.length) return show();
        clearInterval(pageTimer);
        $('#btnrefreshs').click();
    }, 8000);
}

// Shows the title and the message in infodiv.
function ShowError(title, message) {
    $('#infodiv').show().empty().append($('<b>').text(title + ': '), $('<span>').text(message));
}
