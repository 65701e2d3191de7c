// The script of the note editor's page (CommentHtmlBuilderUI writes the page): it reads what the user has
// typed and chosen in the interactive area of a thread.

// The new comment (the HTML of the thread's editable block), its language and the user it is assigned to.
function getInteractiveAreaValues(threadId) {
	var block = document.getElementById(threadId + "bp");
	var values = { commentHtml: "", commentLanguage: "", selectedUser: "" };
	if (!block)
		return values;
	values.commentHtml = block.innerHTML;
	values.commentLanguage = block.getAttribute("lang") || "";
	var row = block;
	while (row && row.tagName != "TR")
		row = row.parentNode;
	var select = row ? row.querySelector("select[name='assignTo']") : null;
	if (select && select.selectedIndex >= 0)
		values.selectedUser = select.options[select.selectedIndex].value;
	return values;
}
