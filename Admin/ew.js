// Client script of the administration pages: the page object, form checks, sorting, row highlight
// and the search panel's lookup lists and calendars.

var ewLanguage = {
	Phrases: { EnterRequiredField: "Please enter required field", HideHighlight: "Hide highlight", ShowHighlight: "Show highlight" },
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

// Fills list id again from the lookup page with the rows of its lookup SQL (s_<id>) for the value
// of list parentId: "Please select" first, and the selected option stays selected
function ew_UpdateOpt(id, parentId, async) {
	var elm = document.getElementById(id), xhr = new XMLHttpRequest();
	xhr.open("GET", "ewlookup.aspx?s=" + encodeURIComponent(document.getElementById("s_" + id).value) + "&f=" + encodeURIComponent(document.getElementById(parentId).value), async);
	xhr.onload = function() {
		var value = elm.value, rows = JSON.parse(xhr.responseText);
		elm.options.length = 1;
		for (var i = 0; i < rows.length; i++)
			elm.options.add(new Option(rows[i][1], rows[i][0], false, rows[i][0] == value));
	};
	xhr.send();
}

// Lists of [id, parentId, async]
function ew_UpdateOpts(lists) {
	for (var i = 0; i < lists.length; i++)
		ew_UpdateOpt(lists[i][0], lists[i][1], lists[i][2]);
}

// Shows or hides the search highlight (the elements of class name)
function ew_ToggleHighlight(page, link, name) {
	var hide = link.innerHTML == ewLanguage.Phrase("HideHighlight"), elms = document.getElementsByClassName(name);
	for (var i = 0; i < elms.length; i++)
		elms[i].style.display = hide ? "none" : "";
	link.innerHTML = ewLanguage.Phrase(hide ? "ShowHighlight" : "HideHighlight");
}

// Binds a calendar to field id, with the image cal_<id> as its trigger; dates as dd/mm/yyyy
function ew_CreateCalendar(id) {
	new Pikaday({ field: document.getElementById(id), trigger: document.getElementById("cal_" + id),
		toString: function(d) { return ("0" + d.getDate()).slice(-2) + "/" + ("0" + (d.getMonth() + 1)).slice(-2) + "/" + d.getFullYear(); },
		parse: function(v) { var m = v.split("/"); return v != "" && ew_CheckEuroDate(v) ? new Date(m[2], m[1] - 1, m[0]) : null; } });
}
