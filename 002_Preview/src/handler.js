// Browser side of the generated document: the numbered heading and anchor of each section, and
// the in-place editing of an editable section's description through HandleObject.ashx
// (headers action, UserID, ID, Version, Field, Fields, Field0).
var handlerUrl = "../../HandleObject.ashx";
var sections = {};

// The user id that Default.aspx keeps in the QPackUserID cookie.
function GetCookieID() {
    var m = document.cookie.match(/(?:^|;\s*)QPackUserID=([^;]*)/);
    return m ? decodeURIComponent(m[1]) : "";
}

// The document offers no context menu.
function DisableMouse() {
    document.oncontextmenu = function () { return false; };
}

// The bar on top: who edits, and what the last request answered.
function showToolbar() {
    document.write('<div style="font-family:Tahoma; font-size:smaller; background-color:whitesmoke; padding:2px">' +
        'User ' + GetCookieID() + ' &nbsp; <span id="status"></span></div>');
}

function setStatus(text) {
    document.getElementById("status").textContent = text;
}

// Sends one request to the object handler; the answer's text goes to done.
function callHandler(action, id, version, headers, done) {
    var xhr = new XMLHttpRequest();
    xhr.open("POST", handlerUrl, true);
    xhr.setRequestHeader("action", action);
    xhr.setRequestHeader("UserID", UserID);
    xhr.setRequestHeader("ID", id);
    xhr.setRequestHeader("Version", version);
    for (var h in headers) xhr.setRequestHeader(h, headers[h]);
    xhr.onload = function () { done(xhr.responseText); };
    xhr.onerror = function () { setStatus(action + " failed"); };
    xhr.send();
}

// Header values carry no line breaks and no characters past Latin-1: those become HTML entities.
function headerSafe(html) {
    return html.replace(/[\r\n]+/g, " ").replace(/[^\x20-\x7e]/g, function (c) { return "&#" + c.charCodeAt(0) + ";"; });
}

// Names and keys are text, not markup.
function escapeHtml(text) {
    return String(text).replace(/&/g, "&amp;").replace(/</g, "&lt;").replace(/>/g, "&gt;").replace(/"/g, "&quot;");
}

// Opens a section: its anchor, its numbered heading, an Edit link where it is editable, and the
// box that holds its description until closeSection.
function setSection(id, version, key, number, editable, name) {
    sections[id] = { version: version, name: name };
    document.write('<a name="' + escapeHtml(key) + '"></a><h3>' + escapeHtml(number + ' ' + name) + '</h3>');
    if (editable == "TRUE")
        document.write('<a href="javascript:editSection(' + id + ')" id="edit_' + id + '">Edit</a>');
    document.write('<div id="sec_' + id + '">');
}

function closeSection() {
    document.write('</div>');
}

// Locks the object, loads its description and opens it in the editor.
function editSection(id) {
    var s = sections[id];
    callHandler("Lock", id, s.version, {}, function (locked) {
        if (locked != "True") { setStatus("Lock refused: " + s.name); return; }
        callHandler("GetField", id, s.version, { Field: "obj_description" }, function (answer) {
            var box = document.getElementById("sec_" + id);
            box.innerHTML = '<textarea id="ta_' + id + '"></textarea>';
            document.getElementById("ta_" + id).value = answer.substring(answer.indexOf("|") + 1);
            document.getElementById("edit_" + id).style.display = "none";
            tinyMCE.init(tinyMCE.settings);
            setStatus("Editing: " + s.name);
        });
    });
}

// The editor's save callback: saves the description, then unlocks the object.
function MyVa(inst) {
    var id = inst.id.substring(3), s = sections[id], html = inst.getContent();
    callHandler("Save", id, s.version, { Fields: "0", Field0: "obj_description-+-+-" + headerSafe(html) }, function (saved) {
        if (saved != "True") { setStatus("Save refused: " + s.name); return; }
        callHandler("Unlock", id, s.version, { Fields: "-1" }, function (unlocked) {
            document.getElementById("sec_" + id).innerHTML = html;
            document.getElementById("edit_" + id).style.display = "";
            setStatus((unlocked == "True" ? "Saved: " : "Saved, still locked: ") + s.name);
        });
    });
    return true;
}
