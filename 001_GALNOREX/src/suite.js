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

// The lookup list's pick: puts the value into the opener's box and lets the box post back.
function updateWin(value, txtBx, viewBy, boxName, link) {
    var opener = window.opener;
    if (opener) {
        var box = opener.document.getElementById(boxName) || opener.document.getElementsByName(boxName)[0];
        if (box) {
            box.value = value;
            if (box.onchange) box.onchange();
        }
    }
    window.close();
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
