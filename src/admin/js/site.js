// Client script of the admin pages: the page and form objects their scripts create, column
// sorting, row highlighting, and the required-field checks of the edit forms.

// Phrases for messages; a page may set ewLanguage.Phrases[id]. An unknown id stands for itself.
var ewLanguage = {
	Phrases: {},
	Phrase: function (id) {
		var p = this.Phrases[id];
		return (p === undefined || p === null) ? id : p;
	}
};

// Page object; pages set PageID, ValidateForm, FormCustomError and ValidateRequired.
function ew_Page(name) {
	this.Name = name;
	this.PageID = "";
	this.ValidateRequired = true;
}
ew_Page.prototype.ValidateForm = function (fobj) { return true; };
ew_Page.prototype.FormCustomError = function (fobj) { return true; };

// Form object; Form is the form element of that id, once the page has it.
function ew_Form(id) {
	this.ID = id;
	this.ValidateRequired = true;
	this.Form = ew_GetForm(id);
}
ew_Form.prototype.Validate = function () { return true; };

function ew_GetForm(id) {
	return document.getElementById(id) || document.forms[id] || null;
}

// Column header click: go to the sort URL (not on a right click).
function ew_Sort(e, url, type) {
	if (e && e.button == 2)
		return;
	window.location.href = url;
}

// Row highlight and selection, with the class names from the table's data-row*class attributes.
function ew_RowClass(row, name) {
	var t = row;
	while (t && t.nodeName != "TABLE")
		t = t.parentNode;
	return (t && t.getAttribute("data-" + name)) || "";
}

function ew_HasClass(el, c) {
	return (" " + el.className + " ").indexOf(" " + c + " ") >= 0;
}

function ew_SetClass(el, c, on) {
	if (!c || ew_HasClass(el, c) == on)
		return;
	if (on)
		el.className = el.className ? el.className + " " + c : c;
	else
		el.className = (" " + el.className + " ").split(" " + c + " ").join(" ").replace(/^\s+|\s+$/g, "");
}

function ew_MouseOver(e, row, page) {
	ew_SetClass(row, ew_RowClass(row, "rowhighlightclass"), true);
}

function ew_MouseOut(e, row, page) {
	ew_SetClass(row, ew_RowClass(row, "rowhighlightclass"), false);
}

function ew_Click(e, row, page) {
	var target = e && (e.target || e.srcElement);
	if (target && /^(A|IMG|INPUT|SELECT|TEXTAREA|BUTTON|LABEL)$/.test(target.nodeName))
		return; // links and inputs in the row work as usual
	var c = ew_RowClass(row, "rowselectclass");
	if (c)
		ew_SetClass(row, c, !ew_HasClass(row, c));
}

// Does an input, a select or a group of same-named check boxes / radio buttons have a value?
function ew_HasValue(el) {
	var i;
	if (!el)
		return false;
	if (!el.type && el.length !== undefined) { // group of same-named inputs
		for (i = 0; i < el.length; i++)
			if (ew_HasValue(el[i]))
				return true;
		return false;
	}
	if (el.type == "checkbox" || el.type == "radio")
		return el.checked;
	if (el.type == "select-multiple") {
		for (i = 0; i < el.options.length; i++)
			if (el.options[i].selected && el.options[i].value != "")
				return true;
		return false;
	}
	return !/^\s*$/.test(el.value || "");
}

// Shows a validation message and puts the focus on the field; the check then fails.
function ew_OnError(page, el, msg) {
	alert(msg);
	if (el && !el.type && el.length)
		el = el[el.length - 1];
	try {
		if (el && el.focus)
			el.focus();
	} catch (ex) {}
	return false;
}

// The e-mail export is not offered on these pages; the link does nothing.
function ew_EmailDialogShow(opts) {
	return false;
}
