// Stand-in for the TinyMCE 3 editor that the generated document loads: tinyMCE.init for mode
// "textareas" turns each textarea into an editable box with a Save button, which calls the
// function named by save_onsavecallback with the editor (id, getContent).
var tinyMCE = {
    settings: null,
    editors: {},

    init: function (settings) {
        tinyMCE.settings = settings;
        if (settings.mode != "textareas") return;
        if (document.readyState == "loading")
            document.addEventListener("DOMContentLoaded", tinyMCE.attachAll);
        else
            tinyMCE.attachAll();
    },

    attachAll: function () {
        var areas = document.getElementsByTagName("textarea");
        for (var i = 0; i < areas.length; i++)
            if (!tinyMCE.editors[areas[i].id]) tinyMCE.attach(areas[i]);
    },

    attach: function (area) {
        var box = document.createElement("div"), save = document.createElement("button");
        box.contentEditable = "true";
        box.style.border = "1px solid gray";
        box.style.minHeight = "4em";
        box.innerHTML = area.value;
        save.textContent = "Save";
        var editor = {
            id: area.id,
            getContent: function () { return box.innerHTML; }
        };
        save.onclick = function () { window[tinyMCE.settings.save_onsavecallback](editor); };
        area.style.display = "none";
        area.parentNode.insertBefore(save, area);
        area.parentNode.insertBefore(box, save);
        tinyMCE.editors[area.id] = editor;
    }
};
