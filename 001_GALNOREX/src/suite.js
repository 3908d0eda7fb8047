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

// Invoice review: shows ('True') or hides the column chooser panel.
function ShowPan(show) {
    document.getElementById('pnlShowTaxes').style.visibility = show == 'True' ? 'visible' : 'hidden';
}
