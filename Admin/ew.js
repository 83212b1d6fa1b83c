// Client script of the administration pages: the page object, form checks, sorting and row highlight.

var ewLanguage = {
	Phrases: { EnterRequiredField: "Please enter required field" },
	Phrase: function(id) { return this.Phrases[id] || id; }
};

// Page object; each page's script adds its ValidateForm
function ew_Page(name) {
	this.Name = name;
}

function ew_OnError(page, elm, msg) {
	alert(msg);
	if (elm.focus) elm.focus();
	return false;
}

function ew_HasValue(elm) {
	return String(elm.value).replace(/^\s+|\s+$/g, "") != "";
}

function ew_CheckInteger(v) {
	return v == "" || /^[+-]?\d+$/.test(v);
}

// dd/mm/yyyy
function ew_CheckEuroDate(v) {
	if (v == "") return true;
	var m = /^(\d{1,2})\/(\d{1,2})\/(\d{4})$/.exec(v);
	if (!m) return false;
	var d = new Date(m[3], m[2] - 1, m[1]);
	return d.getFullYear() == m[3] && d.getMonth() == m[2] - 1 && d.getDate() == m[1];
}

function ew_Sort(e, url, type) {
	window.location = url;
}

function ew_MouseOver(e, row) {
	row.className += " ewTableHighlightRow";
}

function ew_MouseOut(e, row) {
	row.className = row.className.replace(/ ewTableHighlightRow/g, "");
}

function ew_Click(e, row) {
}

// Called by the search panel on load; its selects are filled on the server
function ew_UpdateOpts(lists) {
}
