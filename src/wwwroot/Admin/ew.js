// Client script of the site's pages

var ewLanguage = {
	phrases: { EnterRequiredField: "Please enter required field" },
	Phrase: function(id) { return this.phrases[id] || id; }
};

// Page object
function ew_Page(name) {
	this.Name = name;
}

// Form object: ValidateForm is set by the page, Init finds the form
function ew_Form(id) {
	this.ID = id;
	this.Form = null;
	this.ValidateRequired = true;
	this.ValidateForm = function(fobj) { return true; };
	// The form's own name hides the page object in its onsubmit handler, so the form passes ValidateForm on
	this.Init = function() {
		var self = this;
		this.Form = document.getElementById(this.ID);
		this.Form.ValidateForm = function(fobj) { return self.ValidateForm(fobj); };
	};
}

// Has the element a value
function ew_HasValue(elm) {
	if (elm.type == "checkbox" || elm.type == "radio") return elm.checked;
	if (elm.tagName == "SELECT") return elm.selectedIndex > -1 && elm.options[elm.selectedIndex].value != "";
	return elm.value.replace(/^\s+|\s+$/g, "") != "";
}

// Show an error for an element and stop the submission
function ew_OnError(page, elm, msg) {
	alert(msg);
	if (elm.focus) elm.focus();
	return false;
}

// HTML editor (CKEditor) for a textarea
function ew_CreateEditor(formid, name, cols, rows) {
	if (window.CKEDITOR) CKEDITOR.replace(name, { width: cols * _width_multiplier, height: rows * _height_multiplier });
}

// Read-only text area sizes
var _width_multiplier = 16;
var _height_multiplier = 60;

function ew_ReadOnlyTextArea(id, w, h) {
	var elm = document.getElementById(id);
	if (elm) { elm.readOnly = true; elm.style.width = w + "px"; elm.style.height = h + "px"; }
}

// Sort by a column header
function ew_Sort(e, url, type) {
	window.location = url;
}

// Row highlight
function ew_MouseOver(e, row) {
	row.className += " " + row.parentNode.parentNode.getAttribute("data-rowhighlightclass");
}

function ew_MouseOut(e, row) {
	row.className = row.className.replace(" " + row.parentNode.parentNode.getAttribute("data-rowhighlightclass"), "");
}

function ew_Click(e, row) {
	var cls = row.parentNode.parentNode.getAttribute("data-rowselectclass");
	row.className = (row.className.indexOf(cls) > -1) ? row.className.replace(" " + cls, "") : row.className + " " + cls;
}
