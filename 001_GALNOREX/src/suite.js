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
