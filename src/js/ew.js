// Client-side functions of the site's pages

// Page object
function ew_Page(name) {
	this.Name = name;
	this.ValidateRequired = true;
}

// Whether an input has a value: a text or list that is not empty, a checked box, or a
// group (of radios or checkboxes) with one checked
function ew_HasValue(elm) {
	if (elm.type === undefined && elm.length) {
		for (var i = 0; i < elm.length; i++)
			if (elm[i].checked)
				return true;
		return false;
	}
	if (elm.type == "checkbox" || elm.type == "radio")
		return elm.checked;
	return elm.value != "";
}

// Tell the user, go to the input and keep the form from posting
function ew_OnError(page, elm, msg) {
	alert(msg);
	if (elm.focus)
		elm.focus();
	return false;
}

// An empty value or an integer
function ew_CheckInteger(value) {
	return value == "" || /^[+-]?\d+$/.test(value);
}

// Phrases of the client-side messages
var ewLanguage = {
	phrases: { EnterRequiredField: "Please enter required field" },
	Phrase: function(id) {
		return this.phrases[id] || id;
	}
};
