// The script of a mega menu's page: it tells the menu where the mouse is and marks the current row.
var mouseInBody = true;
function enterHtmlBody() { mouseInBody = true; }
function leaveHtmlBody() { mouseInBody = false; }

// Marks the row as the current one (the one Enter chooses); scrolls it into view when asked.
function makeRowCurrent(row, scroll) {
	if (!row)
		return;
	var rows = document.querySelectorAll("tr[current='true']");
	for (var i = 0; i < rows.length; i++)
		rows[i].setAttribute("current", "false");
	row.setAttribute("current", "true");
	if (scroll)
		row.scrollIntoView(false);
}

// Makes the row of the accelerator key (or the first row) current when the page has loaded.
function selectMenuItem(acceleratorKey) {
	var row = acceleratorKey ? document.querySelector("tr[acc='" + acceleratorKey + "']") : null;
	makeRowCurrent(row || document.querySelector("tr[current]"), false);
}
