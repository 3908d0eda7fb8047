// Client functions that the suite's server code registers or links to.
var suiteRoot = (function () {
    var scripts = document.getElementsByTagName('script');
    var src = scripts[scripts.length - 1].src;
    return src.substring(0, src.lastIndexOf('/') + 1);
})();

// A page's Close: back to the main menu.
function LogoutNavigator() {
    window.location.href = suiteRoot + 'wbFrmMain.aspx';
}

// The lookup list's pick: puts the picked ID (the value up to its first ';.', which goes before the
// name) into the opener's box and lets the box post back as a typed change does.
function updateWin(value, txtBx, viewBy, boxName, link) {
    var opener = window.opener;
    if (opener) {
        var box = opener.document.getElementById(boxName) || opener.document.getElementsByName(boxName)[0];
        if (box) {
            box.value = value.split(';.')[0];
            if (box.onchange) box.onchange();
        }
    }
    window.close();
}

// Time card, simple time card and expense log: their List links open the lookup list this way.
function OpenCustomizedPage(url, name, features) {
    var wnd = window.open(url, name, features);
    if (wnd) wnd.focus();
}

// Expense log's Record Time Entry and the Last 50 links: open the page in a window of that name.
function OpenPage(url, name) {
    OpenCustomizedPage(url, name);
}

// Time card: the employee/project box's change; the post-back that follows it does the work.
function cmbEmpProj_onchange() {
}

// Called by a popup that changed what this page shows: posts the page back.
function RefreshOpener() {
    if (window.__doPostBack) __doPostBack('', ''); else window.location.reload();
}

function PrintReport() {
    window.print();
}

// Projects page, Update with another client in the box: asks whether the project's transactions
// and payments move to the new client too; yes sets HiddenField1 to "1", which the server reads.
function chkclient() {
    var flag = document.getElementById('HiddenField1');
    if (flag) flag.value = confirm('The client of this project has changed. Move its transactions and payments to the new client too?') ? '1' : '';
}
// Payments: the unused part of the amount (txtrem) is the amount less what the invoices' boxes apply.
function calculate() {
    var applied = 0, inputs = document.getElementsByTagName('input');
    for (var i = 0; i < inputs.length; i++) {
        if (/txtAmntApp/.test(inputs[i].id)) applied += parseFloat(inputs[i].value) || 0;
    }
    document.getElementById('txtrem').value = ((parseFloat(document.getElementById('txtAmount').value) || 0) - applied).toFixed(2);
}

function fillRemainder() {
    calculate();
}

// Payments: a checked invoice takes its balance, at most what is still unused; unchecked, nothing.
function CheckApplyPayment(chkId, balance, remainder, amtId, lateFeeId) {
    var rem = Math.max(parseFloat(remainder) || 0, 0);
    document.getElementById(amtId).value = document.getElementById(chkId).checked ? Math.min(parseFloat(balance), rem).toFixed(2) : '0';
    calculate();
}
// Invoice review: shows ('True') or hides the column chooser panel.
function ShowPan(show) {
    document.getElementById('pnlShowTaxes').style.visibility = show == 'True' ? 'visible' : 'hidden';
}
// Payments: the Previous payments image shows the previous payments grid, as its page change does.
function ShowPreviousPayments() {
    var grid = document.getElementById('gridPreviousPayments');
    if (grid) grid.style.visibility = 'visible';
    return false;
}
// Today / < / > beside a date: the day, month and year lists show today, or the day after or before
// the date they show (a month's or year's end rolls over).
function ChangeDate2(dayId, monthId, yearId, change) {
    var day = document.getElementById(dayId), month = document.getElementById(monthId), year = document.getElementById(yearId);
    var date = change == 'today' ? new Date() : new Date(year.value, month.value - 1, parseInt(day.value) + (change == 'next' ? 1 : -1));
    day.value = date.getDate();
    month.value = date.getMonth() + 1;
    year.value = date.getFullYear();
}

// Time card and simple time card: Print prints the page as shown.
function PrintTEReport(view, page) {
    PrintReport();
}

// Expense log: Print prints the page as shown; false keeps its links from posting back.
function PrintELReport() {
    PrintReport();
    return false;
}

// Expense log: the header box ticks or unticks every row's box in the grid.
function selectAllChk(headerId, boxId, gridId) {
    var checked = document.getElementById(headerId).checked, inputs = document.getElementById(gridId).getElementsByTagName('input');
    for (var i = 0; i < inputs.length; i++) {
        if (inputs[i].type == 'checkbox' && inputs[i].id.indexOf('_' + boxId) >= 0) inputs[i].checked = checked;
    }
}

// Payments: Auto apply ticked applies the amount to the listed invoices in the grid's order, each its
// balance while some is left, by ticking their boxes; unticked, every invoice box goes back to 0.
function AutoApply() {
    var auto = document.getElementById('chkAutoApply').checked, inputs = document.getElementsByTagName('input');
    for (var i = 0; i < inputs.length; i++) {
        if (/chkSelInv/.test(inputs[i].id)) inputs[i].checked = false;
        if (/txtAmntApp/.test(inputs[i].id)) inputs[i].value = '0';
    }
    calculate();
    for (i = 0; auto && i < inputs.length; i++) {
        if (/chkSelInv/.test(inputs[i].id) && parseFloat(document.getElementById('txtrem').value) > 0) inputs[i].click();
    }
}
