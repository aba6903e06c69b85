''' <summary>
''' Collects the user-facing text of the application's dialogs as compile-time String constants:
''' confirmation questions, validation warnings, failure notices and window captions. As a Module,
''' its Public Const members can be used anywhere in the project without the module name. Each use
''' is compiled in as the literal, so another assembly keeps the old text until it is rebuilt.
''' Prefixes only loosely mark the role, and several ERR_ entries are questions. Some values are
''' fragments to join with other text, some end in a colon to head an appended list, and many hold
''' bracketed tokens that a caller must replace. The module holds no state and replaces nothing.
''' </summary>
Module mMessage

    ''' <summary>
    ''' Each MSG_DELETE_, MSG_REMOVE_ and MSG_DISCONNECT_ text declared before the template pair is
    ''' a single question ending in '?', with no token and no trailing space. Each can be shown as
    ''' it stands, and it makes sense only in a prompt that offers both a yes and a no answer.
    ''' </summary>
    Public Const MSG_DISCONNECT_USER As String = "Are you sure you want to disconnect the selected user?"
    Public Const MSG_DELETE_DIST_LIST As String = "Are you sure you want to delete the selected distribution list?"
    Public Const MSG_DELETE_GROUP As String = "Are you sure you want to delete the selected group and all it's users?"
    Public Const MSG_DELETE_NOTIFICATION As String = "Are you sure you want to delete the selected notification?"
    ''' <summary>
    ''' The three MSG_SIMILAR_..._NAME texts reject a duplicate name without naming it, so a caller
    ''' that wants the clashing name shown has to append it itself. Because none ends in a space, a
    ''' separator is needed first.
    ''' </summary>
    Public Const MSG_SIMILAR_PROJECT_NAME As String = "A project with the same name you specified already exists. Please specify a differant project name."
    ''' <summary>
    ''' VB string literals have no escape sequences, so the backslash in "solution\project" is shown
    ''' as a plain backslash. For the same reason, "\n" would print two characters rather than break
    ''' the line, which is why the multi-line texts further down join vbCrLf or vbNewLine instead.
    ''' </summary>
    Public Const MSG_SIMILAR_SOLUTION_NAME As String = "A solution\project with the same name you specified already exists. Please specify a differant solution name."
    Public Const MSG_SIMILAR_MRD_NAME As String = "A MRD with the same name you specified already exists. Please specify a differant MRD name."
    ''' <summary>
    ''' MSG_NO_USERS_GROUPS and MSG_CHANGE_USER_GROUP are statements ending in a full stop rather
    ''' than questions. Nothing in the text asks the user to choose, so a single-answer notice is
    ''' enough for them.
    ''' </summary>
    Public Const MSG_NO_USERS_GROUPS As String = "You must first add a group."
    Public Const MSG_CHANGE_USER_GROUP As String = "Please select a user."
    Public Const MSG_REMOVE_MRD_USER As String = "Are you sure you want to remove the selected user from the MRD Manager?"
    Public Const MSG_REMOVE_PROJECT_USER As String = "Are you sure you want to remove the selected user from the selected project?"
    Public Const MSG_DELETE_PROJECT As String = "Are you sure you want to delete the selected project?"
    Public Const MSG_REMOVE_SOLUTION_PROJECT As String = "Are you sure you want to remove the selected project from the selected solution?"
    Public Const MSG_DELETE_SOLUTION As String = "Are you sure you want to delete the selected solution?"
    Public Const MSG_DELETE_USER As String = "Are you sure you want to delete the selected user?"
    Public Const MSG_DELETE_CONNECTION As String = "Are you sure you want to delete the selected connection?"
    Public Const MSG_TYPE_PWD As String = "Type in the user password."
    Public Const MSG_RETYPE_PWD As String = "Retype the password."
    ''' <summary>
    ''' The validation texts from here to MSG_SIMILAR_USER_NAME quote field captions such as 'Group'
    ''' or 'Project Name' in single quotes. Nothing links those captions to the forms' labels, so
    ''' renaming a label leaves the quoted caption here stale until it is edited by hand.
    ''' </summary>
    Public Const MSG_VALID_EMAIL As String = "The Email field is not valid."
    Public Const MSG_NO_DIST_LIST_NAME As String = "The 'Distribution List Name' field may not be empty."
    Public Const MSG_NO_GROUP_NAME As String = "The 'Group' field may not be empty."
    Public Const MSG_SIMILAR_DIST_LIST As String = "The distribution list name you specified already exists. Please specify a different distribution list name."
    Public Const MSG_SIMILAR_GROUP As String = "The group name you specified already exists. Please specify a different group name."
    Public Const MSG_NO_PROJECT_NAME As String = "The 'Project Name' field may not be empty."
    Public Const MSG_NO_USER_NAME As String = "The 'User Name' field may not be empty."
    Public Const MSG_NO_SOLUTION_NAME As String = "The 'Solution Name' field may not be empty."
    Public Const MSG_SIMILAR_USER_NAME As String = "The user name you specified already exists. Please specify a different user name."
    Public Const MSG_STATUS_FLOW As String = "Please select all needed fields."
    Public Const MSG_REMOVE_STATUS_FLOW As String = "Are you sure you want to remove the Status Flow?"
    ''' <summary>
    ''' MSG_TEMPLATES_SAVE1 and MSG_TEMPLATES_SAVE2 are the two halves of one sentence, joined
    ''' around a name. The opening quote mark ends the first half and the closing quote mark starts
    ''' the second. For example, MSG_TEMPLATES_SAVE1 &amp; "Defect" &amp; MSG_TEMPLATES_SAVE2 gives
    ''' "The template for 'Defect' was saved successfully.", and leaving out the middle part gives
    ''' an empty pair of quotes.
    ''' </summary>
    Public Const MSG_TEMPLATES_SAVE1 As String = "The template for '"
    Public Const MSG_TEMPLATES_SAVE2 As String = "' was saved successfully."
    ''' <summary>
    ''' This second split pair puts the spaces inside the halves instead of quote marks: the first
    ''' half ends with a space and the second begins with one. So MSG_TEMPLATES_NOT_SAVED1 &amp;
    ''' "Defect" &amp; MSG_TEMPLATES_NOT_SAVED2 reads "The template Defect was modified but was not
    ''' saved. Are you sure...". The result ends in a question, so it needs a yes/no prompt.
    ''' </summary>
    Public Const MSG_TEMPLATES_NOT_SAVED1 As String = "The template "
    Public Const MSG_TEMPLATES_NOT_SAVED2 As String = " was modified but was not saved. Are you sure you want to continue without saving?"
    ''' <summary>
    ''' MSG_CANNOT_DEL_TYPE_LINK refuses an action, while MSG_RELATION_EXISTS and MSG_RELATION_SAVED
    ''' report an outcome. None of the three carries a token or a trailing space, so each is shown
    ''' whole.
    ''' </summary>
    Public Const MSG_CANNOT_DEL_TYPE_LINK As String = "Unable to delete the selected relation since it is being used in the application."
    Public Const MSG_RELATION_EXISTS As String = "The selected item is already related."
    Public Const MSG_RELATION_SAVED As String = "The selected relationship was saved."
    ''' <summary>
    ''' The ERR_MSG_ texts in this run all take the form "An error was encountered while/when ..."
    ''' and end with a full stop but no trailing space. A caller that appends exception detail
    ''' therefore has to add its own separator, such as a space or vbCrLf, or the detail runs
    ''' straight on from the full stop.
    ''' </summary>
    Public Const ERR_MSG_SHOW_SOLUTIONS As String = "An error was encountered while showing the solutions."
    Public Const ERR_MSG_SHOW_PROJECT As String = "An error was encountered while showing the project."
    Public Const ERR_MSG_SHOW_USER As String = "An error was encountered while showing the users."
    Public Const ERR_MSG_SHOW_CONNECTION As String = "An error was encountered while showing the connections."
    Public Const ERR_MSG_ADD_PROJ_DISTLISTS As String = "An error was encountered when adding the project's distribution list."
    Public Const ERR_MSG_DEL_DIST_LIST As String = "An error was encountered when deleting the distrabution list."
    Public Const ERR_MSG_EDIT_PROJECT_DISTLISTS As String = "An error was encountered when editing the project's distrabution list."
    Public Const ERR_MSG_ADD_PROJ_GROUPS As String = "An error was encountered when adding the project's group."
    Public Const ERR_MSG_DEL_GROUP As String = "An error was encountered when deleting the group."
    Public Const ERR_MSG_EDIT_PROJECT_GROUPS As String = "An error was encountered when editing the project's group."
    Public Const ERR_MSG_ADD_NOTIF As String = "An error was encountered when adding the project's notification."
    Public Const ERR_MSG_SAVE_PROJECT As String = "An error was encountered while saving the project."
    Public Const ERR_MSG_SAVE_SOLUTION As String = "An error was encountered while saving the solution."
    Public Const ERR_MSG_ADD_PROJ_USERS As String = "An error was encountered when adding the project's user."
    Public Const ERR_MSG_DEL_USER As String = "An error was encountered when removing the user."
    Public Const ERR_MSG_SAVE_USER As String = "An error was encountered while saving the user."
    Public Const ERR_MSG_SHOW_NOTIF As String = "An error was encountered while showing the notifications."
    Public Const ERR_MSG_ADD_MRD As String = "An error was encountered when adding the MRD."
    Public Const ERR_MSG_ADD_PROJECT As String = "An error was encountered when adding the project."
    Public Const ERR_MSG_ADD_SOLUTION As String = "An error was encountered when adding the solution."
    Public Const ERR_MSG_ADD_USER As String = "An error was encountered when adding the user."
    Public Const ERR_MSG_DEL_PROJECT As String = "An error was encountered when deleting the project."
    Public Const ERR_MSG_DEL_SOLUTION As String = "An error was encountered when deleting the solution."
    Public Const ERR_MSG_COPY_PROJECT As String = "An error was encountered while coping the project."
    Public Const ERR_MSG_COPY_USER As String = "An error was encountered while coping the user."
    ''' <summary>
    ''' The last few failure notices before the gap use the shorter "Unable to ..." wording instead
    ''' of the longer form. They play the same role as the ERR_MSG_ texts above and likewise carry
    ''' no token.
    ''' </summary>
    Public Const ERR_MSG_STATUS_FLOW As String = "Unable to update flow."
    Public Const ERR_MSG_STATUS_FLOW_ASSIGN As String = "Unable to assign user."
    Public Const ERR_MSG_TEMPLATE As String = "Unable to save the Template."
    ''' <summary>
    ''' The product name is written literally into this and many later texts, such as
    ''' MSG_ERR_OPEN_FILE, MSG_TIME_OUT and MSG_USED_HOST. No shared constant supplies it, so
    ''' renaming it means finding and editing every such string one by one.
    ''' </summary>
    Public Const ERR_MSG_CONN_SEND_MESSAGE As String = "QPack was unable to send the message to the selected user/s."


    ''' <summary>
    ''' &lt;Version&gt; is plain text inside the constant, and nothing here substitutes it. A caller
    ''' must replace it before display: MSG_SIMILAR_NAME.Replace("&lt;Version&gt;", "2.1") yields
    ''' "...already exists in version 2.1 . Please...", and the space before the full stop comes
    ''' from the constant itself. String.Replace matches case and brackets exactly, so searching for
    ''' "&lt;version&gt;" would change nothing.
    ''' </summary>
    Public Const MSG_SIMILAR_NAME As String = "An item with the same name you specified already exists in version <Version> . Please specify a different name."

    ''' <summary>
    ''' MSG_NO_NAME is the generic form of the field-specific "may not be empty" texts above and
    ''' quotes the caption 'Name' in the same single-quote style.
    ''' </summary>
    Public Const MSG_NO_NAME As String = "The 'Name' field may not be empty."
    ''' <summary>
    ''' The text refers to a suffix but does not name it, so the rejected suffix never appears in
    ''' the message. MSG_UNPERMITED_PROJECT_NAME further down is the variant whose wording is
    ''' limited to projects and solutions.
    ''' </summary>
    Public Const MSG_UNPERMITED_NAME As String = "This suffix may not be used."

    ''' <summary>
    ''' These two shortcut texts report opposite results of the same add action: success, and an
    ''' item that is already listed. Together with ERR_MSG_ADD_SHORTCUT below, which covers failure,
    ''' three separate constants cover the three possible outcomes.
    ''' </summary>
    Public Const MSG_ADD_SHORTCUT As String = "The selected item was inserted successfully to your shortcuts list."
    Public Const MSG_ADD_SHORTCUT_EXIST As String = "The selected item is already located in your shortcuts list."

    ''' <summary>
    ''' From here the failure notices open with either "An error was encountered" or "A problem was
    ''' encountered". Every one in this run ends with a full stop and carries no token, so either
    ''' kind can be shown directly or followed by separated detail.
    ''' </summary>
    Public Const ERR_MSG_DEL_ATTACH As String = "An error was encountered when deleting the attachment."
    Public Const ERR_MSG_LOGOUT As String = "An error was encountered while logging out of the application."
    Public Const ERR_MSG_RECONNECTED_DEFECT As String = "An error was encountered when relinking the defect."
    Public Const ERR_MSG_COPY As String = "An error was encountered while coping the item."
    Public Const ERR_MSG_DEL_OBJECT As String = "An error was encountered when deleting the item."
    Public Const ERR_MSG_ADD_OBJECT As String = "An error was encountered when adding the new item."
    Public Const ERR_MSG_SHOW_HELP As String = "An error was encountered while showing the help screen."
    Public Const ERR_MSG_TRVVIEW As String = "An error was encountered while getting the item."
    Public Const ERR_MSG_LOAD_FORM As String = "An error was encountered when loading the window."
    Public Const ERR_MSG_BROWSE As String = "An error was encountered while browsing the files."
    Public Const ERR_MSG_CHANGE_PERMISSION As String = "A Problem was encountered while trying to change the permission."
    Public Const ERR_MSG_CHANGE_STATUS As String = "A Problem was encountered while trying to change the status."
    Public Const ERR_MSG_HISTORY_SAVE As String = "A Problem was encountered while trying to save the Project's History."
    Public Const ERR_MSG_LOAD_GRID As String = "A problem was encountered when loading the grid."
    Public Const ERR_MSG_ADD_SHORTCUT As String = "A problem was encountered when trying to add shortcut."
    Public Const ERR_MSG_REMOVE_SHORTCUT As String = "A problem was encountered when trying to remove the shortcut."
    Public Const ERR_MSG_REMOVE_REPORT As String = "A problem was encountered when trying to remove the report."
    Public Const ERR_MSG_DEL_TYPE_LINK As String = "A problem was encountered when trying to delete the selected relationship."
    Public Const ERR_MSG_INS_TYPE_LINK As String = "A problem was encountered when trying to insert the selected relationship."

    ''' <summary>
    ''' The confirmations here are questions ending in '?'. MSG_SUCCEED and the MSG_NO_... "does not
    ''' exist!" texts that follow instead end with an exclamation mark and only report, so they need
    ''' no choice from the user.
    ''' </summary>
    Public Const MSG_DELETE_OBJECT As String = "Are you sure you want to delete the selected item?"
    Public Const MSG_DELETE_ATTACH As String = "Are you sure you want to delete the selected attachement?"
    Public Const MSG_DELETE_STEP As String = "Are you sure you want to delete the selected step?"
    Public Const MSG_EMPTY_RECYCLE_BIN As String = "Are you sure you want to empty the recycle bin?"
    Public Const MSG_SUCCEED As String = "Operation ended successfully!"
    Public Const MSG_NO_USER As String = "The user name does not exist!"
    Public Const MSG_NO_PROJECT As String = "The project name does not exist!"
    Public Const MSG_NO_OBJECT As String = "The item name does not exist!"
    Public Const MSG_NO_GROUP As String = "The group name does not exist!"
    Public Const MSG_NO_ATTACH As String = "The file name does not exist!"
    Public Const MSG_NO_URL As String = "The URL does not exist!"
    ''' <summary>
    ''' MSG_ONE_STEP, MSG_ONE_DEFECT and MSG_SELECT_ITEM state selection-count rules (exactly one,
    ''' or at least one) only as wording. No count is stored as a value in this module.
    ''' </summary>
    Public Const MSG_ONE_STEP As String = "Please select one step only."
    Public Const MSG_ONE_DEFECT As String = "Please select one defect only."
    Public Const MSG_SELECT_ITEM As String = "Please select an item."
    Public Const MSG_PWD_FAIL As String = "Wrong password entered."
    Public Const MSG_PROJECT_USER_FAIL As String = "This user is not authorised for the selected project."
    Public Const MSG_OBJ_LOCK_FAIL As String = "Failed to lock item."
    ''' <summary>
    ''' Unlike the failure notices around it, MSG_STEP_FAIL ends with a question about moving on to
    ''' the next test case. It reads correctly only in a prompt that offers both answers.
    ''' </summary>
    Public Const MSG_STEP_FAIL As String = "The test case failed. Would you like to continue with next test case?"
    Public Const MSG_MOVE_LOCKED_OBJ As String = "The item you are trying to move is locked by the system or by another user."
    Public Const MSG_NO_OBJECT_KEY As String = "The item you are trying reconnect to does not exist."
    Public Const MSG_MOVE_NO_PERMISSION As String = "User not allowed to perform this operation due group permission."
    ''' <summary>
    ''' This constant is declared without an As clause, so it takes the type of its initializer,
    ''' String, and can be used exactly like the typed constants around it.
    ''' </summary>
    Public Const MSG_REMOVE_RELATION = "Are you sure you want to remove the selected relationship?"

    ''' <summary>
    ''' The failure notices from here to ERR_MSG_RECYCLE_BIN share the "An error was encountered
    ''' when/while ..." form, end in a full stop and carry no token.
    ''' </summary>
    Public Const ERR_MSG_EXIT_FORM As String = "An error was encountered when exiting the window."
    Public Const ERR_MSG_ADD_STEP As String = "An error was encountered when adding the step."
    Public Const ERR_MSG_ADD_ATTACH As String = "An error was encountered when adding the attachment."
    Public Const ERR_MSG_ADD_DEFECT As String = "An error was encountered when adding the defect."
    Public Const ERR_MSG_ADD_FOLDER As String = "An error was encountered when adding the folder."
    Public Const ERR_MSG_ADD_TEST As String = "An error was encountered when adding the test to the selected test execution set."
    Public Const ERR_MSG_EDIT_DEFECT As String = "An error was encountered when editing the defect."
    Public Const ERR_MSG_EDIT_STEP As String = "An error was encountered when editing the step."
    Public Const ERR_MSG_DEL_STEPS As String = "An error was encountered when deleting the step."
    Public Const ERR_MSG_DEL_TEST As String = "An error was encountered when deleting the test from the test execution set."
    Public Const ERR_MSG_EXPORT As String = "An error was encountered when exporting the grid to excel."
    Public Const ERR_MSG_SEARCH As String = "An error was encountered while searching."
    Public Const ERR_MSG_FILTER As String = "An error was encountered while filtering."
    Public Const ERR_MSG_DATE_VALID As String = "An error was encountered in the date field."
    Public Const ERR_MSG_COMBO As String = "An error was encountered while filling the combo boxes."
    Public Const ERR_MSG_GRID As String = "An error was encountered while populating the grid."
    Public Const ERR_MSG_COPY_STEPS As String = "An error was encountered while coping the steps."
    Public Const ERR_MSG_MOVE_STEPS As String = "An error was encountered while moving the steps."
    Public Const ERR_MSG_MOVE_TEST As String = "An error was encountered while moving the test."
    Public Const ERR_MSG_PASTE_STEPS As String = "An error was encountered while pasting the steps."
    Public Const ERR_MSG_SHOW_STEP As String = "An error was encountered while showing the step."
    Public Const ERR_MSG_RESTORE As String = "An error was encountered while restoring the item."
    Public Const ERR_MSG_SHOW_ATTACH As String = "An error was encountered while showing the attachments."
    Public Const ERR_MSG_OPEN_ATTACH As String = "An error was encountered while opening the attachment."
    Public Const ERR_MSG_SHOW_EXEC As String = "An error was encountered while showing the execution set."
    Public Const ERR_MSG_SHOW_MR As String = "An error was encountered while showing the market requirements."
    Public Const ERR_MSG_SHOW_FILES As String = "An error was encountered while showing the files."
    Public Const ERR_MSG_SHOW_DEFECT As String = "An error was encountered while showing the defects."
    Public Const ERR_MSG_SHOW_PROP As String = "An error was encountered while showing the properties."
    Public Const ERR_MSG_SAVE_PROP As String = "An error was encountered while saving the properties."
    Public Const ERR_MSG_REFRESH As String = "An error was encountered while refreshing the tree."
    Public Const ERR_MSG_RUN_TEST As String = "An error was encountered while running the test case."
    Public Const ERR_MSG_STEP_FAIL As String = "An error was encountered while failing the step."
    Public Const ERR_MSG_STEP_PASS As String = "An error was encountered while passing the step."
    Public Const ERR_MSG_EMPTY_BIN As String = "An error was encountered while emptying the recycle bin."
    Public Const ERR_MSG_RECYCLE_BIN As String = "An error was encountered while opening the recycle bin."
    ''' <summary>
    ''' Despite its ERR_ prefix, this is a list heading. It ends with a colon and no space, so a
    ''' caller appending test names should add a separator first: &amp; vbCrLf &amp; "Login test"
    ''' puts the name on the line below the heading.
    ''' </summary>
    Public Const ERR_MSG_ADD_TEST_TO_SET As String = "The following tests have no steps, and will not be added:"

    ''' <summary>
    ''' ERR_FAIL_OPRATION is a bare two-word notice with no closing punctuation, unlike most texts
    ''' here, so appended detail needs its own separator.
    ''' </summary>
    Public Const ERR_FAIL_OPRATION As String = "Operation failed"
    ''' <summary>
    ''' ERR_FAIL_DEL_LOCKED and ERR_FAIL_MOVE_LOCKED end with a colon and no space, ready for a list
    ''' of locked sub-items or their users to be appended. They differ only in the verb, so a
    ''' wording change to one usually belongs in both.
    ''' </summary>
    Public Const ERR_FAIL_DEL_LOCKED As String = "You cannot delete this item. This item has sub-items that locked by other user/s:"
    Public Const ERR_FAIL_MOVE_LOCKED As String = "You cannot move this item. This item has sub-items that locked by other user/s:"
    Public Const MSG_EMPTY_DESCRIPTION As String = "Please enter description."
    ''' <summary>
    ''' ERR_FAIL_DEL_CONN_TEST follows the same colon-ended pattern as the locked-item texts above.
    ''' Whatever is appended after it names the execution sets involved, and needs a leading space
    ''' or line break.
    ''' </summary>
    Public Const ERR_FAIL_DEL_CONN_TEST As String = "An error was encountered when trying to delete the item. This item or it's sub-items have Test Cases that are connected to Execution Set:"
    Public Const ERR_MSG_SORT As String = "An error was encountered when trying to sort the grid."
    ''' <summary>
    ''' This text ends with " : ", including the trailing space, so a name can be appended without a
    ''' separator: &amp; "admin" yields "This item is already locked by : admin".
    ''' </summary>
    Public Const ERR_MSG_ALLREADY_LOCKED As String = "This item is already locked by : "

    ''' <summary>
    ''' MSG_UNPERMITED_USER_NAME rejects a user name without saying which names are barred. No list
    ''' of names is held here.
    ''' </summary>
    Public Const MSG_UNPERMITED_USER_NAME As String = "You cannot use this User Name."
    Public Const ERR_MSG_ALLREADY_MOVED As String = "This item is already moved by another user."
    Public Const ERR_MSG_RECURSIVE_MOVED As String = "The following operation causes recursive move."
    ''' <summary>
    ''' HEADER_ constants are short caption texts with no closing punctuation, unlike the
    ''' sentence-form messages. HEADER_EDIT_ATTACH and HEADER_EDIT_URL match ERR_MSG_EDIT_ATTACH and
    ''' ERR_MSG_EDIT_URL by subject.
    ''' </summary>
    Public Const HEADER_EDIT_ATTACH As String = "Edit Attachment"
    Public Const HEADER_EDIT_URL As String = "Edit Url"
    Public Const ERR_MSG_EDIT_URL As String = "An error was encountered when editing the url link."
    Public Const ERR_MSG_EDIT_ATTACH As String = "An error was encountered when editing the attachment."
    ''' <summary>
    ''' This constant is named ERR_FAIL_ but is worded as a confirmation ending in "Are you sure?",
    ''' so it needs a yes/no prompt. It has no As clause and takes the String type of its literal.
    ''' DEL_RUN_TEST further down gives nearly the same wording for a single test case.
    ''' </summary>
    Public Const ERR_FAIL_DEL_RUN_TEST = "This item has been executed before. This action will remove this item's history. Are you sure?"
    Public Const ERR_MSG_EDIT_USER_PWD As String = "An error was encountered when editing the password."
    Public Const HEADER_EDIT_USER_PWD As String = "Edit Password"
    Public Const ERR_MSG_SHOW_PWD As String = "An error was encountered while showing the Change Password screen."
    ''' <summary>
    ''' MSG_RETYPE_OLD_PWD follows the same short instruction form as MSG_TYPE_PWD and
    ''' MSG_RETYPE_PWD near the top, and asks for the old password rather than the new one.
    ''' </summary>
    Public Const MSG_RETYPE_OLD_PWD As String = "Please retype old password."
    Public Const ERR_MSG_GET_PATH As String = "An error was encountered when trying to get the defect's path."
    ''' <summary>
    ''' ERR_MSG_VALID_RANGE has no closing full stop, so anything appended directly after it runs on
    ''' from "range".
    ''' </summary>
    Public Const ERR_MSG_VALID_RANGE As String = "You must enter a valid version range"
    Public Const HEADER_DEFECT_T0_TEST As String = "Convert Defect To Test"
    Public Const ERR_MSG_DEFECT_T0_TEST As String = "An error was encountered when creating the test case."
    Public Const MSG_PROJECT_RECONNECTED As String = "The item you are trying relink to is a project. Please relink to another item."
    Public Const MSG_NOT_REQ As String = "The item you are trying relink to is not a requirement."
    Public Const MSG_CONN_TEST As String = "This test case is connected to a test execution, thus, steps may not be deleted."
    Public Const MSG_CONN_TEST_ADD_STEP As String = "This test case is connected to a test execution, thus, steps may not be added."
    Public Const MSG_NO_STEP As String = "The test case could not created: there aren't any steps connected to this defect. "
    Public Const ERR_FAIL_DEL_TEST_EXEC As String = "This item has one or more test cases that have been executed before. You must first remove them before deleting the test execution."
    ''' <summary>
    ''' The value is built from two literals joined by vbCrLf across a line continuation. Because
    ''' vbCrLf is itself a constant, the whole value stays a compile-time constant. It ends with ":
    ''' " so the parent's name can be appended directly: &amp; "Root" ends the second line with
    ''' "parent: Root".
    ''' </summary>
    Public Const ERR_FAIL_DEL_CONN_DEFECT As String = "The item you have selected to delete has defects linked to it and/or to its child items." & vbCrLf & _
    "Upon deletion, all the defects will be relinked to the item's parent: "
    ''' <summary>
    ''' The value shows as three lines: the opening statement, the relink warning, and the closing
    ''' question, with a vbCrLf between each. The first literal keeps a trailing space before its
    ''' line break, so trimming or comparing the text exactly must allow for it.
    ''' </summary>
    Public Const MSG_ARE_U_SURE_MOVE As String = "You have selected to move an item. " & vbCrLf & _
    "This action will relink the item and all it's descendants." & _
    vbCrLf & "Would you like to continue?"
    ''' <summary>
    ''' MSG_SIMILAR_ATTACH_NAME ends with a trailing space after its full stop, so a following
    ''' sentence can be appended without adding a separator.
    ''' </summary>
    Public Const MSG_SIMILAR_ATTACH_NAME As String = "An attachment with the same name you specified already exists for the selected item. "
    Public Const ERR_MSG_UPD_VER_SOURCE_FILE As String = "Fail to update version source file path."
    Public Const ERR_MSG_GET_VER_SOURCE_FILE As String = "Fail to get version source file path."
    ''' <summary>
    ''' HEADER_ABOUT is a caption, while MSG_ABOUT is a failure notice despite its MSG_ prefix.
    ''' Choose between them by their wording, not by the prefix.
    ''' </summary>
    Public Const HEADER_ABOUT As String = "About"
    Public Const MSG_ABOUT As String = "Unable to show the About screen."
    ''' <summary>
    ''' The value is two lines joined by vbCrLf, and the second line has no closing full stop. Text
    ''' appended directly would run on from its last word.
    ''' </summary>
    Public Const ERR_MSG_LARGE_TEXT_SIZE As String = "The data entered exceeds text limit. the last changes will be deleted." & _
    vbCrLf & "If you need to add pictures, please use the attachments module"
    ''' <summary>
    ''' ERR_FAIL_REMOVE_OBJECT and ERR_FAIL_RESTORED_OBJECT each end with ": " so that an item name
    ''' can be appended without a separator.
    ''' </summary>
    Public Const ERR_FAIL_REMOVE_OBJECT As String = "This items has already been restored by another user: "
    Public Const ERR_FAIL_RESTORED_OBJECT As String = "This items has already been removed by another user: "
    Public Const MSG_PROTECTED_NAME As String = "This object name is protected. Please specify a different name."
    ''' <summary>
    ''' MSG_CANT_LOCK states the locking rule only in words: the user must be the creator or the
    ''' assignee. No such check is expressed in this module.
    ''' </summary>
    Public Const MSG_CANT_LOCK As String = "This item cannot be locked by you. You have to be either the creator or assigned to."
    Public Const MSG_LOGGED_IN_FAIL As String = "This user is already logged in."
    Public Const ERR_MSG_DISCONNECT_USER As String = "An error was encountered while attempting to disconnect the user."
    Public Const ERR_MSG_SELECT_USER As String = "An error was encountered when selecting the user."

    ''' <summary>
    ''' ERR_CAPTURE_SETTINGS and the other failure texts in this group follow the usual full-stop
    ''' form, while ERR_EDIT_DEFECT_PERMISSION is a refusal rather than a failure notice.
    ''' </summary>
    Public Const ERR_CAPTURE_SETTINGS As String = "An error was encountered when modifying the capture settings."
    Public Const ERR_MSG_CAPTURE As String = "An error was encountered when trying to get the screen capture."
    Public Const ERR_MSG_FILTER_DEFECT As String = "An error was encountered when filtering defect by object."
    Public Const ERR_EDIT_DEFECT_PERMISSION As String = "You are not allowed to edit this defect."

    ''' <summary>
    ''' HEADER_HISTORY_SUMMARY has no As clause and takes the String type of its literal, like the
    ''' other typeless constants in the module.
    ''' </summary>
    Public Const HEADER_HISTORY_SUMMARY = "History Summary"
    Public Const ERR_MSG_PRINT As String = "A problem was encountered while trying to print."
    Public Const ERR_MSG_HISTORY_SUMMARY As String = "A problem was encountered while trying load the History Summary."
    Public Const ERR_MSG_NEXT_DEFECT As String = "An error was encountered when loading the next defect."
    Public Const ERR_MSG_PREVIOUS_DEFECT As String = "An error was encountered when loading the previous defect."
    Public Const ERR_MSG_CHANGE_PROJECT As String = "An error was encountered when trying to change the project."

    ''' <summary>
    ''' In the reference-code group, the captions HEADER_REF_ADD and HEADER_REF_EDIT share one
    ''' failure text, ERR_MSG_REF_CODE, whose "add/edit" wording lets both actions reuse it.
    ''' </summary>
    Public Const MSG_DELETE_REF_CODE As String = "Are you sure you want to delete the selected reference code?"
    Public Const HEADER_REF_ADD As String = "Add reference Code"
    Public Const HEADER_REF_EDIT As String = "Edit reference Code"
    Public Const MSG_SIMILAR_CODE As String = "The entered value already exists in the reference table."
    Public Const ERR_MSG_REF_CODE As String = "An error was encountered when trying to add/edit the reference value."
    Public Const ERR_MSG_DEL_REF_CODE As String = "An error was encountered when trying to delete the reference value."
    ''' <summary>
    ''' MSG_USED_REF_CODE ends in a space with no full stop, so it reads as the start of a sentence
    ''' that the caller completes by appending text.
    ''' </summary>
    Public Const MSG_USED_REF_CODE As String = "The selected code being used "
    Public Const MSG_NO_USER_IN_PROJECT_USER As String = "The next Assigned User in the Status Flow is not recognized in the project's users."
    ''' <summary>
    ''' This is a confirmation despite its ERR_ prefix: the closing question, "Remove all
    ''' relations?", asks permission to remove the relations, so a yes/no prompt is needed.
    ''' </summary>
    Public Const ERR_FAIL_DEL_RELATED As String = "This item has one or more object that have relation. You must first remove the relation before deleting this object. Remove all relations?"
    Public Const MSG_CIRCULAR_RELATIONS As String = "Circular relations are not allowed."
    Public Const MSG_NO_DEFECT_NAME As String = "The 'Synopsis' and 'Description' fields may not be empty."
    Public Const MSG_ADD_DEFECT_SYNOPSIS As String = "The 'Synopsis' field may not be empty."
    Public Const MSG_ADD_DEFECT_DESC As String = "The 'Description' field may not be empty."
    Public Const MSG_SAME_OBJ_RELATION As String = "The selected object is the same as the source object."
    ''' <summary>
    ''' MSG_START_DATE requires the End Date to be strictly later. For example, equal start and end
    ''' dates fail its wording, just as they fail MSG_UPD_VERISON_TIME further down, which states
    ''' the same order from the start side.
    ''' </summary>
    Public Const MSG_START_DATE As String = "End Date must be greater than the Start Date."
    ''' <summary>
    ''' MSG_CANT_CHANGE ends with a colon and no space, so the description of the related object
    ''' that is appended after it needs a leading space or line break.
    ''' </summary>
    Public Const MSG_CANT_CHANGE As String = "You cannot change this object type because the following related object has a constraint:"
    Public Const ERR_MSG_SHOW_RELATION As String = "Unable to show Relations!"
    Public Const ERR_MSG_SHOW_CONSTRAINTS As String = "Unable to show Relation Constraints!"
    Public Const ERR_MSG_ADD_CONSTRAINT As String = "A problem was encountered while attempting to add the constraint."
    Public Const MSG_CONSTRAINT_EXISTS As String = "The constraint you have choosen already exists!"
    Public Const ERR_MSG_DEL_CONSTRAINT As String = "A problem was encountered while attempting to remove the constraint."
    ''' <summary>
    ''' This is the project-and-solution variant of MSG_UNPERMITED_NAME. Again, the barred suffix is
    ''' not part of the text.
    ''' </summary>
    Public Const MSG_UNPERMITED_PROJECT_NAME As String = "This suffix may not be used for Project or Solution."
    Public Const MSG_SOLUTION_USER_FAIL As String = "This user is not authorised for all Projects in the selected Solution."
    Public Const MSG_EMPTY_SOLUTION As String = "There are no projects in the solution that you authorized to."
    ''' <summary>
    ''' HEADER_IMPORT, HEADER_IMPORT_GROUPS and ERR_MSG_SHOW_RUN_HISTORY have no As clause, and each
    ''' takes the String type of its literal.
    ''' </summary>
    Public Const HEADER_IMPORT = "Import"
    Public Const HEADER_IMPORT_GROUPS = "Import Groups"
    Public Const ERR_MSG_SHOW_RUN_HISTORY = "An error was encountered while showing run history."
    ''' <summary>
    ''' The filter messages that follow mix the MSG_ERR_ and ERR_MSG_ prefixes for the same kind of
    ''' failure notice, so searching by one prefix alone misses some of them.
    ''' </summary>
    Public Const HEADER_FILTER As String = "Filter"
    Public Const HEADER_ADD_CUSTOM_FIELD As String = "Add Custom Fields"
    Public Const MSG_FILTER_NAME_EMPTY As String = "The Filter Name may not be empty."
    Public Const MSG_FILTER_LOCATION As String = "You must choose either Private or Public."
    Public Const MSG_FILTER_NAME_EXISTS As String = "The Filter Name you entered already exists!"
    Public Const MSG_ERR_SHOW_FILTER As String = "Unable to show list of filters!"
    Public Const MSG_ERR_SAVE_FILTER As String = "Unable to save the filter!"
    Public Const MSG_ERR_DEL_FILTER As String = "A problem was encountered when attempting to delete the filter."
    Public Const ERR_MSG_IMPORT As String = "An error was encountered when trying to import data for the project."
    Public Const ERR_MSG_ADD_FILTER As String = "Unable to add filter!"
    Public Const ERR_MSG_CLEAR_FILTER As String = "Unable to clear the filter!"
    Public Const ERR_MSG_CHANGE_FILTER_COMBO As String = "A problem was encountered when trying to change the Value field!"
    Public Const ERR_MSG_OPEN_FILTER_SCREEN As String = "Unable to open the Filter screen!"
    ''' <summary>
    ''' MSG_NEED_FILTER_TYPES states an order of steps only as wording: item types must be chosen
    ''' before the field.
    ''' </summary>
    Public Const MSG_NEED_FILTER_TYPES As String = "For this field you must first choose one or more Item Types."
    Public Const ERR_MSG_PASTE_ITEM As String = "An error was encountered while pasting the item."
    Public Const MSG_PROJECT_IN_USE As String = "One or more users are using this project."
    Public Const HEADER_TEST_FILTER As String = "Test Filter"
    Public Const HEADER_ADD_PROJECT_TO_SOLUTION As String = "Add Project To Solution"
    Public Const MSG_SAME_PROJECT_SOLUTION As String = "The Project you are relating to this Solution already exists!"
    Public Const MSG_NOT_ALLOW_ADD_COPY As String = "The copied item may not be added."
    Public Const ERR_MSG_ADD_VERSION As String = "An error was encountered when trying to add project version."
    Public Const ERR_MSG_ADVANCE_VERSION As String = "An error was encountered when trying to advance project version."
    Public Const MSG_NO_HIGHER_VERSION As String = "The selected project does not have a higher version to advance to!"
    Public Const ERR_ONLY_ONE_TEST As String = "You may run only one Test Case from the Test Execution Group!"
    Public Const ERR_MSG_LOCK_VERSION As String = "An error was encountered when locking/unlocking the project's version."
    ''' <summary>
    ''' ERR_ADVANCE_VERSION rejects any version "lower or equals" to the highest, so only a strictly
    ''' higher version passes. For example, with 3.0 as the highest, 3.0 fails and 3.1 passes.
    ''' </summary>
    Public Const ERR_ADVANCE_VERSION As String = "The selected version is lower or equals to the project highest version. Please select a higher version."
    Public Const HEADER_COVERAGE_MATRIX As String = "Coverage Matrix"
    Public Const ERR_MSG_COVERAGE_MATRIX As String = "A problem was encountered when trying to show the graph."
    Public Const ERR_PROJECT_MANAGER As String = "You first need to select a Project Manager."
    Public Const ERR_BASE_UNLOCK As String = "You cannot lock a version that is based on an Unlocked Version."
    Public Const MSG_LOCK_VERSION As String = "This opertion will lock\unlock this version. Are you sure you want to continue?"
    Public Const ERR_NO_TEST_TO_RUN As String = "There are no Test Cases that are assigned to you!"
    Public Const ERR_MSG_REASSIGN As String = "An error was encountered when reassigning a user to a Test Case."
    Public Const ERR_MSG_CHANGE_PROJECT_VERSION As String = "An error was encountered when trying to change the project's Version."
    Public Const ERR_GOTO_ITEM As String = "An error was encountered while trying to go to the designated item."
    Public Const MSG_ADVANCE_OBJECT_VERSION As String = "This operation will advance the object's version. Would you like to Continue?"
    ''' <summary>
    ''' MSG_CANCEL_CHANGES keeps a trailing space after its question mark, so trimming the text or
    ''' comparing it exactly must account for that space.
    ''' </summary>
    Public Const MSG_CANCEL_CHANGES As String = "This action will cancel all changes made. Would you like to Continue? "
    Public Const MSG_ADVANCE_DEFECT_VERSION As String = "This operation will advance the defect's version. Would you like to Continue?"
    Public Const HEADER_SEND_MESSAGE As String = "Send Message"
    Public Const MSG_ERR_SEND_MESSAGE As String = "A problem was encountered while trying to send the message!"
    ''' <summary>
    ''' MSG_NO_EMAIL ends with a colon and no space, so the user names appended after it need a
    ''' separator, for example a vbCrLf before each name.
    ''' </summary>
    Public Const MSG_NO_EMAIL As String = "The following user or users do not have an email address set in the database, thus, they may not recieve the email:"
    Public Const MSG_ERR_SEND_MESSAGE_ADD_USER As String = "A problem was encountered when trying to add the selected user!"
    Public Const MSG_ERR_SEND_MESSAGE_REM_USER As String = "A problem was encountered when trying to remove the selected user!"
    Public Const MSG_SEND_MESSAGE_EMPTY_TO As String = "The 'To' field may not be empty!"
    Public Const MSG_TEST_STEP_ACTUAL_EMPTY As String = "The Actual result may not be empty when failing a step."
    Public Const ERR_SIMILAR_RESTORED_OBJECT As String = "The item you have chosen to restore already exists! Whould you like to create copy of that item?"
    ''' <summary>
    ''' Inside a VB string literal, a doubled quote mark stands for one quote character. The
    ''' displayed list is therefore \ / : * ? " &lt; &gt; |, the nine characters Windows does not
    ''' allow in file names, and the backslash is again literal.
    ''' </summary>
    Public Const MSG_ERR_INVALID_CHARS As String = "The Name field cannot contain any of the following characters: \ / : * ? "" < > |"
    Public Const MSG_MAX_VERSION As String = "The current version is the project's Maximum Version and thus may not be advanced!"
    Public Const HEADER_ADVANCE_OBJECT As String = "Change Item's Version"
    Public Const ERR_SHOW_GRAPH As String = "A problem was encountered while trying to display the graph!"
    Public Const ERR_PRINT_GRAPH As String = "A problem was encountered while trying to print the graph!"
    Public Const HEADER_CHANGE_VIEW As String = "Change View"
    Public Const MSG_ERR_CHANGE_VIEW As String = "A problem was encountered when trying to change the view!"
    ''' <summary>
    ''' ERR_PROJECT_VERSION ends with a trailing space, and its wording requires a value strictly
    ''' above 0.0, so 0.0 itself is rejected.
    ''' </summary>
    Public Const ERR_PROJECT_VERSION As String = "The project version must be greater then 0.0 "
    Public Const MSG_NOT_COMPLETED_TEST As String = "Would you like to continue this run from it's last position?"
    Public Const ERR_MSG_SHOW_CHART As String = "A problem was encountered when trying to show the chart!"
    Public Const MSG_ERR_OPEN_FILE As String = "The file you are attempting to open was not found in the QPack server , or is already opened!"
    Public Const MSG_ERR_FTP_CONN As String = "Unable to connect to the FTP server!"
    Public Const HEADER_UPD_VERSION_TIME As String = "Update Version Properties"
    Public Const ERR_UPD_VERSION_TIME As String = "Unable to update the version time frame!"
    ''' <summary>
    ''' MSG_UPD_VERISON_TIME requires the start to be strictly earlier, matching MSG_START_DATE
    ''' above. Equal start and end dates fail both.
    ''' </summary>
    Public Const MSG_UPD_VERISON_TIME As String = "'Start Date' has to be smaller then the 'End Date'."
    ''' <summary>
    ''' ERR_FAIL_DEL_DUPLICATE has no As clause and takes the String type of its literal. It is a
    ''' single long sentence with no token.
    ''' </summary>
    Public Const ERR_FAIL_DEL_DUPLICATE = "An error was encountered when trying to delete the item. This item has sub items that were created in newer versions, you first have to remove the sub items before deleting."
    Public Const ERR_MSG_DEFECT_ALLREADY_DEL As String = "The selected defect was already removed from this view or it might have been branched. Refresh the defect grid to show the defects in the current view!"
    ''' <summary>
    ''' The value is two lines joined by vbNewLine. The second line states the rule that the item's
    ''' version must equal the current version view.
    ''' </summary>
    Public Const MSG_MOVE_OLD_OBJ As String = "The item you are attempting to move was not created in the current version view." & vbNewLine & _
                                                "Only items with a version equal to the current version view may be moved."
    Public Const MSG_MOVE_NOT_SAME_PROJECT As String = "This move operation is not allowed, this item may not be moved to a different project!"
    Public Const MSG_MOVE_NOT_ALLOWED As String = "The item you are attempting to move has constraints, thus, it may not be moved. "
    ''' <summary>
    ''' &lt;source&gt; and &lt;target&gt; are literal tokens, and each must be replaced on its own:
    ''' .Replace("&lt;source&gt;", "Tests").Replace("&lt;target&gt;", "Defects") gives "...paste
    ''' into from the Tests tab. Please select the Defects tab first...".
    ''' </summary>
    Public Const MSG_MOVE_NOT_ALLOWED_IN_ENTITY As String = "The selected item cannot be paste into from the <source> tab. Please select the <target> tab first and try again."
    Public Const MSG_OBJECT_IN_USE As String = "One or more items are locked. You need to unlock all items in this version!"
    Public Const MSG_ADVANCE_TO_PROJECT As String = "This item will be connected directly to the project."
    Public Const MSG_ADVANCE_TEST_EXEC As String = "A copy of the Execution Set will be created in the target version. Would you like to continue?"
    Public Const MSG_ADVANCE_NOT_ORIGINAL As String = "The current version is not the item version and thus cannot be advanced! You may advance this item in the item's version view."
    Public Const MSG_NO_GROUPS As String = "You must first select a group/s."
    Public Const MSG_NOT_CURRENT_PROJECT_GROUP As String = "The selected group/s are not from the current project. Process flow for those copied group/s need to be redefine."
    Public Const MSG_COPY_UNPERMITED_TYPE As String = "You can not copy items with that type: "
    Public Const MSG_NOT_CONSTRAINT_COPY As String = "The copied item cannot be pasted under the selected item because of constraint limitations. "
    Public Const MSG_PARENT_EXIST As String = "The item that you are attempting to paste, cannot be pasted under the original item. Refresh the tree view and select another item!"
    Public Const MSG_COPIED_EXIST As String = "The item that you are attempting to paste was deleted in the current version."
    ''' <summary>
    ''' MSG_ITEM_ADVANCE holds three distinct tokens. For example, replacing &lt;Item_Key&gt; with
    ''' "R-7", &lt;selected_version&gt; with "2.0" and &lt;found_version&gt; with "1.5" gives
    ''' "Unable to advance item R-7 to version 2.0. The item was already branched/deleted in version
    ''' 1.5 !".
    ''' </summary>
    Public Const MSG_ITEM_ADVANCE As String = "Unable to advance item <Item_Key> to version <selected_version>. The item was already branched/deleted in version <found_version> !"
    ''' <summary>
    ''' The license texts share the closing instruction to contact the administrator.
    ''' MSG_FLOAT_LIMIT keeps a trailing space and MSG_FIX_LIMIT does not, so exact comparisons or
    ''' joins must treat them differently.
    ''' </summary>
    Public Const MSG_LICENSE_EXPIRED As String = "The evaluation period has expired. Please contact your system administrator."
    Public Const MSG_FLOAT_EXPIRED As String = "The number of authorized licenses has exceeded. Please contact your system administrator."
    Public Const MSG_NO_LICENSE_TYPE As String = "You need to define your license type. Please contact your system administrator."
    Public Const MSG_FLOAT_LIMIT As String = "You cannot add a float type user due to license limitations. "
    Public Const MSG_FIX_LIMIT As String = "You cannot add a fix type user due to license limitations."
    Public Const ERR_MSG_FL As String = "The number of floating licenses is invalid. Please contact your system administrator."
    Public Const ERR_MSG_EV As String = "The validation date is invalid. Please contact your system administrator."
    Public Const ERR_MSG_FX As String = "The number of fixed licenses is invalid. Please contact your system administrator."

    Public Const HEADER_ITEM_DATA As String = "Item Data"
    Public Const ERR_MSG_NEXT_OBJECT As String = "An error was encountered when loading the next item."
    Public Const ERR_MSG_PREVIOUS_OBJECT As String = "An error was encountered when loading the previous item."
    ''' <summary>
    ''' MSG_RECONNECTED_BRANCHED_DEFECT repeats this sentence word for word and then adds a vbCrLf
    ''' and a question. That variant needs a prompt with both answers, while this one is a plain
    ''' notice.
    ''' </summary>
    Public Const MSG_RECONNECTED_DEFECT As String = "You can not relink this defect to the selected item since this item is not in all the defects views."
    Public Const MSG_RECONNECTED_BRANCHED_DEFECT As String = "You can not relink this defect to the selected item since this item is not in all the defects views." & _
      vbCrLf & "Do you want to branch this defect to the selected item? "

    Public Const HEADER_TRACEABILITY As String = "Traceability Matrix"
    Public Const ERR_MSG_TRACEABILITY As String = "An error was encountered when trying to load the Traceability Matrix information!"
    Public Const ERR_MSG_TRACE_LINK As String = "An error was encountered when trying to show Relationship information!"

    Public Const HEADER_ACTION_ITEM As String = "Action Item"

    Public Const HEADER_CHANGE_REQUEST As String = "Change Requests Pool"
    Public Const HEADER_BUSINESS_PROCESS As String = "Business Process"
    Public Const HEADER_ADD_EVENT As String = "Add Event"
    Public Const ERR_MSG_SAVE_EVENT As String = "An error was encountered while saving the event."
    Public Const MSG_SIMILAR_EVENT As String = "An event with the same properties you specified already exists."
    Public Const HEADER_DELETE_EVENT As String = "Delete Event"
    Public Const MSG_DELETE_EVENT As String = "Are you sure you want to delete the selected event?"
    Public Const ERR_MSG_DEL_EVENT As String = "An error was encountered when deleting the event."
    ''' <summary>
    ''' MSG_ADVANCE_NOT_ALLOWED_OBJECTS ends with ": " for an appended type name. Like the next
    ''' constant, it has no As clause, so both take the String type of their literals.
    ''' </summary>
    Public Const MSG_ADVANCE_NOT_ALLOWED_OBJECTS = "You can not change item's version of type: "
    Public Const MSG_ADVANCE_NOT_ALLOWED_LOCKED_CHILDREN = "You can not change the selected item's version. You first need to unlock all it's descendent items! "
    ''' <summary>
    ''' MSG_TEST_IN_PROCESS ends with a colon and no space, so the names of the running tests
    ''' appended after it need a separator.
    ''' </summary>
    Public Const MSG_TEST_IN_PROCESS As String = "The following tests in the selected execution set are running by other user/s (In process):"
    Public Const ERR_MSG_RESET_TEST_CYCLE As String = "An error was encountered while trying to advance the test cycle."
    Public Const ERR_MSG_ARRAY_EMPTY As String = "All choosen items are not longer in the current view."
    Public Const ERR_MSG_EXEC_REPORT As String = "An error was encountered while trying to generate the Execution Set Report!"
    Public Const ERR_MSG_ALLREADY_DEL As String = "This item is already deleted by another user."
    ''' <summary>
    ''' ERR_MSG_ALLREADY_BRANCHED ends with a question, unlike
    ''' ERR_MSG_ALLREADY_BRANCHED_WITHOUT_REFRESH further down. That one keeps the first sentence
    ''' and the refresh advice but drops the question, so choose between them by whether a choice is
    ''' offered.
    ''' </summary>
    Public Const ERR_MSG_ALLREADY_BRANCHED As String = "This item is already branched. You need to refresh grid for updated results. Would you like to refresh the grid now?"
    ''' <summary>
    ''' The wording allows up to and including 100%, so 100 passes and 101 fails.
    ''' MSG_EARNED_VAL_RANGE later states its own 0 to 100 range in words.
    ''' </summary>
    Public Const MSG_VALID_PERCENTAGE As String = "Job extent cannot be over 100%."
    Public Const MSG_USER_NOT_ACTIVE As String = "This user is not active. Please contact your system administrator."
    ''' <summary>
    ''' The bracketed part is literal text, so a String.Replace that targets it must include both
    ''' square brackets to match.
    ''' </summary>
    Public Const MSG_EVALUATION As String = "Subscription license will expire in [99] days"
    Public Const MSG_ADVANCE_BRANCHED_CHILDREN As String = "You cannot change the selected item's version. Item/sub items were branched or deleted in target view version!"
    ''' <summary>
    ''' The value is two lines joined by vbNewLine. The second line, "You need to remove them
    ''' first!", tells the user what to do before retrying.
    ''' </summary>
    Public Const MSG_ADVANCE_CREATEDED_CHILDREN As String = "You cannot change the selected item's version. Sub items were created in versions between source and target versions. " & vbNewLine & "You need to remove them first!"
    ''' <summary>
    ''' The three tokens sit inside running text. Replacing &lt;testCaseID&gt; with "12" gives
    ''' "Test_case-12" with the hyphen kept, and &lt;execSetKey&gt; and &lt;execSetVer&gt; are
    ''' replaced the same way. A second line then follows the vbNewLine.
    ''' </summary>
    Public Const MSG_ADVANCE_TEST_CASE As String = "You can not change the selected item's version. The selected item/sub item Test_case-<testCaseID> is a test case that execution set <execSetKey> contains in version <execSetVer>." & vbNewLine & "You need to remove this test case from the execution set before changing selected item's version!"
    ''' <summary>
    ''' This is an unfinished sentence ending in "to ", meant to be completed by appending an
    ''' action: &amp; "copy the item." gives "A problem was encountered while trying to copy the
    ''' item.".
    ''' </summary>
    Public Const ERR_MSG_RIGHT_CLICK As String = "A problem was encountered while trying to "

    Public Const MSG_LINK_CONSTRAINT As String = "You cannot add this relationship due to link constraintion."
    Public Const HEADER_USER_SETTINGS As String = "User Settings"
    Public Const ERR_MSG_USER_SETTINGS As String = "An error was encountered while trying to modify the User Settings!"

    ''' <summary>
    ''' The value is four lines joined by vbNewLine: the refusal, the created-items case, the "Or
    ''' ..." branched case, and the instruction to remove them first.
    ''' </summary>
    Public Const MSG_REVERSE_BRANCHED_CHILDREN As String = "You cannot change the selected item's version! " & vbNewLine & "Items were created between target and object view versions under the selected object and not found in object view version, " & vbNewLine & "Or the selected item was branched after the target version!" & vbNewLine & "You need to remove them first!"
    Public Const MSG_REVERSE_PARENT As String = "You cannot change the selected item's version. The selected item's parent was not found in target view version! "
    Public Const MSG_ADVANCE_T_EXEC_CHILDREN As String = "You cannot change the selected item's version. Some of the sub items are of type test execution and can not change it's version! "
    Public Const MSG_ERR_TEXT_CONTROL_LOAD_IMAGE As String = "Unable to load the image!"
    Public Const MSG_VERSION_FILE_NOT_EXSIT As String = "The version source file that you trying to save does not exist! You need to select the right file or delete the current file name."
    Public Const MSG_ONE_VERSION As String = "The current version is the only project's version and thus may not be advanced!"
    Public Const ERR_MSG_CHANGE_VERSION As String = "An error was encountered while changing the item's version."
    ''' <summary>
    ''' The empty token "&lt;&gt;" is replaced like any other. String.Replace changes every
    ''' occurrence, and here there is exactly one: Replace("&lt;&gt;", "Test Cases") gives "The
    ''' selected user is assigned to Test Cases and needs...".
    ''' </summary>
    Public Const MSG_CHANGE_ASSIGN As String = "The selected user is assigned to <> and needs to be reassigned. Would you like to Continue?"
    ''' <summary>
    ''' MSG_CHANGE_TO_NOT_ASSIGN has one "&lt;&gt;" token. Its second line, after the vbNewLine,
    ''' starts with a space, so that line is indented by one character when displayed.
    ''' </summary>
    Public Const MSG_CHANGE_TO_NOT_ASSIGN As String = "The selected user is assign to <>. The system will assign related " & vbNewLine & " items to 'Not Assigned' state. Would you like to continue?"

    Public Const ERR_MSG_UNDO_PROP As String = "An error was encountered when trying undo changes."
    Public Const ERR_MSG_ADD_FIELD As String = "An error was encountered while trying to add custom field."
    ''' <summary>
    ''' MSG_NO_REF_VALUES and MSG_NO_REF_TABLE each pair a requirement with an instruction, and
    ''' state the required order (add a value or a table first) only in words.
    ''' </summary>
    Public Const MSG_NO_REF_VALUES As String = "Ref table must have a default value. You need to add value to the table!"
    Public Const MSG_NO_REF_TABLE As String = "You must choose a table. You need to add table!"

    Public Const MSG_SIMILAR_FIELD_NAME As String = "The entered field name already exists in the selected project. You need to change the field name!"
    ''' <summary>
    ''' "&lt;&gt;" stands before "field's type", so Replace("&lt;&gt;", "Date") gives "You have
    ''' reached the maximum number of Date field's type!". The limit itself does not appear in the
    ''' text.
    ''' </summary>
    Public Const MSG_FIELD_LIMIT As String = "You have reached the maximum number of <> field's type!"
    Public Const MSG_SIMILAR_DESCRIPTION As String = "The entered description already exists in the reference table."
    ''' <summary>
    ''' MSG_ASSIGN_TO_PROJECT ends with ": " so the project names can be appended directly after it.
    ''' </summary>
    Public Const MSG_ASSIGN_TO_PROJECT As String = "The user that you are attempting to remove is a project manager of the following projects. You need to change the project's manager: "
    Public Const ERR_MSG_DEL_REF_TABLE As String = "An error was encountered when trying to delete the reference table."

    Public Const ERR_MSG_ADD_REF_TABLE As String = "A problem was encountered while attempting to add the table."
    Public Const ERR_MSG_EDIT_REF_TABLE As String = "An error was encountered when trying to edit the reference table."
    ''' <summary>
    ''' MSG_USED_REF_TABLE ends with a trailing space and no full stop, so it reads as a sentence
    ''' start to be completed by appended text.
    ''' </summary>
    Public Const MSG_USED_REF_TABLE As String = "The table that you choose is already being in use "
    Public Const MSG_DELETE_REF_TABLE As String = "Are you sure you want to delete the selected reference table?"
    Public Const MSG_SIMILAR_TABLE_CODE As String = "The entered table code already exists in the reference table."
    Public Const MSG_SIMILAR_TABLE_DESCRIPTION As String = "The entered table description already exists in the reference table."
    ''' <summary>
    ''' The 1-1500 bounds exist here only as text. Nothing in this module ties them to a stored
    ''' value, so changing the real limit leaves this message unchanged until it is edited.
    ''' </summary>
    Public Const MSG_CONTROL_LENGTH_LIMIT As String = "Max length should be 1-1500 only !"
    Public Const ERR_MSG_EDIT_FIELD As String = "An error was encountered while trying to edit custom field."
    Public Const ERR_MSG_DEL_FIELD As String = "An error was encountered while trying to delete custom field."
    Public Const MSG_DELETE_CUSTOM_FIELD As String = "Are you sure you want to delete the selected custom field?"
    Public Const MSG_ERR_ORDER As String = "A problem was encountered when trying to change the order!"
    Public Const MSG_DELETE_CUSTOM_FIELD_WITH_DATA As String = "The selected custom field already used . Are you sure you want to delete the selected custom field?"
    Public Const ERR_MSG_GENERATE_DOC As String = "An error was encountered while trying to generate document!"
    Public Const HEADER_RELEASE_MANAG As String = "Release Manager"
    Public Const ERR_MSG_RELEASE_MANAG As String = "An error was encountered while uploading data."
    ''' <summary>
    ''' The value is two lines joined by vbCrLf. The second line begins with a space and ends with a
    ''' question, so it needs a yes/no prompt.
    ''' </summary>
    Public Const MSG_EARLIER_CONSTRAINT As String = "The selected item has at least one predefined constraint in previous versions that doesn't allow this operation." & _
           vbCrLf & " Would you like to perform this operation anyway?"
    ''' <summary>
    ''' "&lt;&gt;" opens the sentence, so Replace("&lt;&gt;", "UserA") gives "UserA was previously
    ''' deleted. Please specify a different user name.".
    ''' </summary>
    Public Const MSG_SIMILAR_NOT_ACTIVE_USER_NAME As String = "<> was previously deleted. Please specify a different user name."

    Public Const ERR_MSG_SHOW_ACTIVE_PROJECT As String = "An error was encountered while trying to show only active projects."
    Public Const ERR_MSG_SHOW_ALL_PROJECT As String = "An error was encountered while trying to show all projects."
    Public Const ERR_MSG_REORDER_NODE As String = "Reorder operation failed!"

    Public Const HEADER_SAVE_DOC As String = "Save Document Parameters"
    Public Const ERR_MSG_SAVE_DOC As String = "An error was encountered when trying to save document generator parameters."
    ''' <summary>
    ''' MSG_SIMILAR_DOC_NAME ends with a replace-it question, so it needs a prompt with both
    ''' answers, unlike the plain failure notices around it.
    ''' </summary>
    Public Const MSG_SIMILAR_DOC_NAME As String = "A document generator with the same name already exist. Do you want to replace it?"
    Public Const ERR_MSG_SHOW_DOC_GEN As String = "An error was encountered when trying to show document generator."
    Public Const ERR_MSG_LOAD_DOC As String = "An error was encountered when trying to load document generator parameters."
    Public Const MSG_NO_RECORDS_IN_FILTER As String = "No records found! Try another filter."
    ''' <summary>
    ''' This text ends with ": ", and VB's &amp; converts a number to text. So
    ''' MSG_FIELD_NAME_LENGTH_LIMIT &amp; 50 gives "Max length of field name is : 50".
    ''' </summary>
    Public Const MSG_FIELD_NAME_LENGTH_LIMIT As String = "Max length of field name is : "
    ''' <summary>
    ''' The value is two lines joined by vbNewLine, ending in a yes/no question about saving.
    ''' </summary>
    Public Const MSG_CHANGE_HISTORY_SETTINGS As String = "A change was made to the history setting." & vbNewLine & "Do you want to save changes?"
    Public Const HEADER_GRID_HEADERS As String = "Header Fields"
    Public Const MSG_ERR_HEADER_FIELD As String = "A problem was encountered while saving header visibility!"
    Public Const HEADER_ADD_STATUS_FLOW As String = "Add Status Flow"
    Public Const ERR_MSG_STATUS_FLOW_TRANSITION_NAME As String = "Unable to edit transition name."
    Public Const ERR_MSG_SHOW_MRD As String = "An error was encountered while attempting to show the MRDs."
    Public Const HEADER_MR_DETAILS As String = "MR Details"
    Public Const ERR_MSG_SHOW_TAB As String = "an error was encountered while attempting to show tab details!"
    Public Const MSG_NOT_ALLOWED_ASSIGN As String = "The selected reassigned user is not allowed. Please select another user."
    Public Const ERR_MSG_DEL_DOC As String = "An error was encountered while trying to delete document."
    Public Const MSG_DELETE_DOC As String = "Are you sure you want to delete the current document?"
    Public Const HEADER_SAVE_WHEN_FORM_CLOSED As String = "Close Window"
    ''' <summary>
    ''' MSG_SAVE and the later MSG_SAVE_CHANGES differ only by "the". Because they are separate
    ''' constants, editing one leaves the other unchanged.
    ''' </summary>
    Public Const MSG_SAVE As String = "Would you like to save the changes?"
    Public Const MSG_ITEM_ALREADY_MODIFIED As String = "You can not change the selected item's version. The selected item was already modified in target view version! "
    Public Const MSG_RELEASE_MANAG_VERSION As String = "The From Version has to be smaller than the To Version!"
    Public Const HEADER_EXECUTION_REPORT As String = "Execution Plan Report"
    Public Const MSG_EXECUTION_REPORT As String = "The report you are about to generate may take several minutes depending on the amount of tests." & vbNewLine & "Would you like to continue?"
    ''' <summary>
    ''' Each of &lt;Project name&gt; and &lt;MRD name&gt; appears twice. String.Replace changes
    ''' every occurrence, so one call per token fills both places, and the trailing vbCrLf leaves
    ''' room for an appended list of MRs on the next line.
    ''' </summary>
    Public Const MSG_MR_RELATED As String = "You cannot remove the relation between <Project name> Project and <MRD name>!" & vbCrLf & _
   "You need to remove all relations between <Project name> objects and <MRD name> MR's:" & vbCrLf
    Public Const MSG_CHANGE_DEFAULT_PERMISSION As String = "It is not allowed to change permission for default values!"
    Public Const ERR_MSG_CLOSE_FORM As String = "An error was encountered when trying close the form."
    Public Const MSG_UNPERMITED_FIELD_NAME As String = "You cannot use this Field Name."
    Public Const ERR_MSG_OPEN_MSP As String = "An error was encountered while trying to open MS Project!"
    Public Const HEADER_MSP As String = "MS Project Integration Setup"
    Public Const ERR_MSG_MSP_SETUP As String = "An error was encountered while attempting to setup the integration between QPack and MS Project!"
    Public Const ERR_MSG_GENERAL As String = ""

    Public Const MSG_LOGGED_IN_HOST_NAME As String = "Could not get host name!"
    Public Const MSG_DEFECT_LINKED As String = "The defect linked succesfully"
    ''' <summary>
    ''' &lt;open screen name&gt; appears twice, and a single Replace call fills both occurrences.
    ''' The closing question needs a yes/no prompt.
    ''' </summary>
    Public Const MSG_OPEN_SCREEN As String = "The <open screen name> is still open. You need to close it before continuing. Would you like to open <open screen name>?"
    Public Const ERR_MSG_SHOW_FORM As String = "An error was encountered while trying to show the form."
    Public Const ERR_MSG_DIFF As String = "An error was encountered while attempting to show description difference."
    ''' <summary>
    ''' ERR_MSG_ALLREADY_BRANCHED_WITHOUT_REFRESH has no As clause and takes the String type of its
    ''' literal. It is the question-free form of ERR_MSG_ALLREADY_BRANCHED.
    ''' </summary>
    Public Const ERR_MSG_ALLREADY_BRANCHED_WITHOUT_REFRESH = "This item is already branched. You need to refresh grid for updated results!"
    Public Const ERR_MSG_MINIMIZE As String = "An error was encountered when trying to minimize form."
    Public Const ERR_MSG_MRD_LIC As String = "The number of MRD licenses is invalid. Please contact your system administrator."
    Public Const MSG_MRD_LIMIT As String = "You cannot add a MRD type user due to license limitations."
    Public Const ERR_MSG_PURCHASE As String = "An error was encountered when trying to purchse."
    Public Const ERR_MSG_UPD_LICENSE As String = "An error was encountered when trying to update customer license."
    Public Const ERR_MSG_GRC_LIC As String = "The number of grace days is invalid. Please contact your system administrator."
    Public Const MSG_UPD_LICENSE As String = "The purchase key is incorrect. Please contact your system administrator. "
    Public Const ERR_MSG_CUSTID_LIC As String = "Your customer ID is invalid. Please contact your system administrator."
    Public Const MSG_WRONG_CUST_ID As String = "The customer id is uncorrect. Please contact your system administrator. "
    ''' <summary>
    ''' MSG_DELETE_DEFECT asks whether a defect should be removed permanently, so it needs a prompt
    ''' with both answers.
    ''' </summary>
    Public Const MSG_DELETE_DEFECT As String = "The cancel operation will remove this defect permanently. Do you want to remove the defect?"
    ''' <summary>
    ''' &lt;ver&gt; appears three times across three lines, and one Replace fills all of them:
    ''' Replace("&lt;ver&gt;", "2.0") makes each mention read "view 2.0". The second and third lines
    ''' begin with a space after vbNewLine.
    ''' </summary>
    Public Const MSG_MOVE_OLD_DEFECT As String = "The defect that you are attempting to relink was not created in view <ver> ." & _
    vbNewLine & " Only defects that were created in view <ver> can be moved within view <ver> ." & _
    vbNewLine & " Please change view to the defect reported view in order to complete this operation."

    Public Const MSG_NO_OFFICE_INSTALLED As String = "MS-Office is not installed on this machine. Please installed MS-Office ."
    ''' <summary>
    ''' &lt;ExecName&gt; appears twice, and &lt;SOURCE_P&gt; and &lt;TARGET_P&gt; once each, so four
    ''' distinct tokens need three Replace calls. The last sentence, after vbNewLine, repeats the
    ''' execution set name.
    ''' </summary>
    Public Const MSG_CANOT_COPY_EXEC As String = "Test Cases in Execution Set <ExecName> from Project <SOURCE_P> does not exist in Project <TARGET_P>. " & vbNewLine & "The system will not copy <ExecName> Test Cases."
    ''' <summary>
    ''' MSG_CANNOT_DELETE_GROUP ends with a colon and no space, so the user names appended after it
    ''' need a separator.
    ''' </summary>
    Public Const MSG_CANNOT_DELETE_GROUP As String = "You cannot delete this group! You need to reassign the following users to other group or remove them from project users:"
    Public Const ERR_MSG_DEL_WF_NOTIF As String = "An error was encountered while deleting notification target."
    Public Const ERR_MSG_ADD_WF_NOTIF As String = "An error was encountered while adding notification target."
    Public Const MSG_ADD_WF_NOTIF As String = "This notification is already inserted!"
    ''' <summary>
    ''' &lt;Value&gt; appears three times, and one Replace fills every occurrence:
    ''' Replace("&lt;Value&gt;", "High") names High as the current default in all three places.
    ''' </summary>
    Public Const MSG_NEED_DEFAULT_REF_CODE As String = "The <Value> is set as default value. You need to remove the default indication from <Value> to another ref value before deleting <Value>"
    Public Const ERR_MSG_PROD As String = "The product type is invalid. Please contact your system administrator."
    Public Const ERR_MSG_STATUS_MULTI_CHANGE As String = "An error was encountered when trying to multiple changes."
    ''' <summary>
    ''' &lt;Key&gt; marks where the item key goes, and the same token is used in
    ''' MSG_DEFECT_MULTI_LOCK and MSG_ADD_EXIST_CR. Replace("&lt;Key&gt;", "D-9") gives "The status
    ''' of item D-9 already changed!...".
    ''' </summary>
    Public Const MSG_STATUS_MULTI_CHANGE As String = "The status of item <Key> already changed! Refresh grid and select again ."
    Public Const MSG_ITEM_MULTI_CHANGE As String = "The item status, type or project is not the same for all the selected items . For status multiple changes you need to select same items type , status and project!"
    Public Const MSG_ITEM_MULTI_REASSIGN As String = "The item type or project is not the same for all the selected items . For multiple reassign you need to select items from the same type and project!"
    ''' <summary>
    ''' MSG_LOCK_MULTI_CHANGE ends with an exclamation mark rather than a colon, even though locked
    ''' items are listed after it in its wording.
    ''' </summary>
    Public Const MSG_LOCK_MULTI_CHANGE As String = "The following items are locked by other user!"
    Public Const ERR_MSG_GRAPH As String = "An error was encountered while setting chart settings!"
    Public Const ERR_MSG_GRAPH_DRAW As String = "An error was encountered while populating the chart!"
    Public Const ERR_MSG_LOCK_MULTI_CHANGE As String = "An error was encountered when trying to multi change lock user."
    ''' <summary>
    ''' This text uses the same &lt;Key&gt; token as MSG_STATUS_MULTI_CHANGE. For example, "D-9"
    ''' gives "Item D-9 is a defect! Defects not have lock user".
    ''' </summary>
    Public Const MSG_DEFECT_MULTI_LOCK As String = "Item <Key> is a defect! Defects not have lock user"
    Public Const MSG_MULTI_LOCK As String = "This operation will lock all selected items. Continue?"
    Public Const MSG_MULTI_UNLOCK As String = "This operation will unlock all selected items. Continue?"
    ''' <summary>
    ''' MSG_ADD_EXIST_CR has a single &lt;Key&gt; token between "item" and "becuase".
    ''' </summary>
    Public Const MSG_ADD_EXIST_CR As String = "You cannot add item <Key> becuase its already added to tree view."
    Public Const MSG_RESTORED_DEL_OBJECT As String = "The item you have chosen to restore is deleted in previous versions ! Whould you like to create copy of that item?"
    Public Const MSG_RESTORED_BRANCH_OBJECT As String = "The item you have chosen to restore is already branched ! Whould you like to create copy of that item?"
    ''' <summary>
    ''' &lt;ObjType&gt; appears twice, and the second occurrence is followed by a literal "s". So
    ''' Replace("&lt;ObjType&gt;", "Requirement") yields "...the selected Requirement and its
    ''' dependance to the project Requirements pool! Continue? ", trailing space included.
    ''' </summary>
    Public Const MSG_DELETE_CR As String = "This action will remove the selected <ObjType> and its dependance to the project <ObjType>s pool! Continue? "
    Public Const MSG_CANNOT_ADD_TEST As String = "You are not allowed to create new Test Case by group permissions!"
    ''' <summary>
    ''' &lt;TXT&gt; stands where a field name goes: Replace("&lt;TXT&gt;", "Priority") gives "The
    ''' Priority have to be a numeric!".
    ''' </summary>
    Public Const MSG_NUMERIC As String = "The <TXT> have to be a numeric!"
    Public Const ERR_MSG_HELP As String = "An error was encountered when trying to load help information!"
    Public Const ERR_MSG_AUTO_EXEC As String = "An error was encountered when generate automatic execution set."
    Public Const ERR_MSG_GRID_ACTION As String = "An error was encountered while click on grid."

    '09/04/07 - Edit , save data style
    Public Const MSG_ONE_ITEM As String = "Please select one item only."
    ''' <summary>
    ''' MSG_EDIT_ITEM_PERMISSION widens the wording of ERR_EDIT_DEFECT_PERMISSION from defects to
    ''' any item.
    ''' </summary>
    Public Const MSG_EDIT_ITEM_PERMISSION As String = "You are not allowed to edit this item."
    Public Const MSG_SAVE_CHANGES As String = "Would you like to save changes?"
    Public Const MSG_NO_TEST As String = "No Test Cases were found to be added to the Execution Set!"
    Public Const MSG_NO_RUNS As String = "No Test Case were run!"

    Public Const MSG_WRONG_LICENSE_TYPE As String = "Your license type does not match the application you are trying to login to. Please contact your administrator for correct setting."
    Public Const MSG_GROUP_NOTIF As String = "The following transitions send notifications to the selected group:"
    ''' <summary>
    ''' [REG_CODE] uses square brackets, unlike the &lt;...&gt; tokens elsewhere, so the replacement
    ''' must target the exact bracketed text. The value is two lines joined by vbNewLine.
    ''' </summary>
    Public Const MSG_FIRST_INSTALLATION As String = "You are running QPack for the first time." & vbNewLine & _
    "Please send Zaltavel support the following registration code [REG_CODE] in order to activate QPack."
    ''' <summary>
    ''' MSG_EMPTY_EDIT_DIST_LIST repeats this first sentence word for word and adds a second line
    ''' that uses &lt;D_Name&gt; again. One Replace call fills both occurrences there.
    ''' </summary>
    Public Const MSG_EMPTY_DIST_LIST As String = "At least one users must be added to <D_Name> Disribution List before saving."
    Public Const MSG_EMPTY_EDIT_DIST_LIST As String = "At least one users must be added to <D_Name> Disribution List before saving." & vbNewLine & _
    "<D_Name> will be removed from the system. Continue?"
    Public Const ERR_MSG_LOAD_MENU As String = "A problem was encountered when loading the menu."

    Public Const MSG_CANT_EDIT As String = "This item may not be changed due permission limitation!"
    Public Const MSG_CANT_DELETE As String = "This item may not be deleted due permission limitation!"
    Public Const MSG_DELETE_TEST_HISTORY As String = "This action will remove those Test Cases history from Execution Set history. Continue?"
    Public Const ERR_MSG_EDIT_PICTURE As String = "An error was encountered when trying to edit the picture."
    Public Const MSG_MSPAINT_ALLREADY_OPEN As String = "Picture editor already opened!"
    Public Const MSG_DISABLE_MINIMIZE As String = "Minimize Defect in adding defect mode is not possible!"
    Public Const MSG_DELETE_MR As String = "This action will remove this/those Market Requirement permanently. Do you want to remove the Market Requirement/s?"
    Public Const MSG_PR_RELATED_TO_MR As String = "The following Market Requirements related to the following PRs. This action will remove those relations. Continue?"
    Public Const MSG_DEL_PR_MR_RELATIONS As String = "The following PR's were related to MR's that have been removed:"
    Public Const ERR_MSG_RECONNECTED_MR As String = "An error was encountered when relinking the Market Requirement."

    Public Const MSG_JPG_FILE As String = "You must save the screen capture in JPG format!"
    Public Const MSG_NO_SNAGIT_INSTALLED As String = "SnagIt application is not installed on this machine , or is already running on your computer , or its' trial has expired!"
    ''' <summary>
    ''' [DB] and [SERVER] are replaced separately: .Replace("[DB]", "Main").Replace("[SERVER]",
    ''' "HOST1") gives "Error connecting to database Main on server HOST1.".
    ''' </summary>
    Public Const ERR_MSG_CONN_FAIL As String = "Error connecting to database [DB] on server [SERVER]."
    Public Const ERR_MSG_OPEN_ITEM_DETAILS As String = "An error was encountered while attempting to open the item's details!"
    Public Const MSG_DISABLE_ADD_DEFECT_MINIMIZE As String = "You cannot minimize Defect that detected in Execution Run! "

    Public Const ERR_MSG_NETWORK_CONN As String = "The system encountered a network connection failure.  Please contact your system administrator."
    ''' <summary>
    ''' ERR_MSG_FTP_CONN and the earlier MSG_ERR_FTP_CONN both report a failed FTP connection in
    ''' different wording. They are separate constants, so changing one does not change the other.
    ''' </summary>
    Public Const ERR_MSG_FTP_CONN As String = "The system was not able to connect to your ftp site. Please check your connection settings. "
    Public Const ERR_MSG_FTP_FAILURE As String = "Operation Failure. The system was not able to complete this action successfully. "
    Public Const ERR_MSG_FTP_CREATE_PROECT As String = "Your FTP setting does not allow the creation of a new project's folder. Please contact your system administrator. "
    ''' <summary>
    ''' &lt;Sec&gt; also appears in MSG_TIME_WAIT and MSG_DISCONNECT_TIME_OUT.
    ''' Replace("&lt;Sec&gt;", "30") gives "closed in 30 seconds". The closing sentence names two
    ''' buttons, OK and Cancel, so it fits only a prompt that offers both.
    ''' </summary>
    Public Const MSG_TIME_OUT As String = "QPack will be closed in <Sec> seconds. Click OK to logout or Cancel to return to QPack."
    Public Const ERR_MSG_IDLE_TIME As String = "An error was encountered when updating users idle time."

    ''' <summary>
    ''' The value shows as three lines joined by vbNewLine. &lt;Name&gt; opens the first line and
    ''' must be replaced before display.
    ''' </summary>
    Public Const MSG_DISCONNECT_LOGGED_USER As String = "<Name> already logged in on another workstation." & vbNewLine & "Would you like to disconnect the user from the other workstation?" & vbNewLine & "Pressing the OK button will connect you to QPack server."
    Public Const MSG_TIME_WAIT As String = "The application will open in <Sec> Seconds!"

    Public Const ERR_MSG_GET_IDLE As String = "An error was encountered when trying to check idle time."
    Public Const MSG_DISCONNECT_TIME_OUT As String = "User with your user name enter to QPack .QPack will be closed in <Sec> seconds!"

    ''' <summary>
    ''' DEL_RUN_TEST is a confirmation with no prefix. Its wording nearly matches
    ''' ERR_FAIL_DEL_RUN_TEST, but it speaks of a single Test Case rather than an item.
    ''' </summary>
    Public Const DEL_RUN_TEST As String = "This Test Case has been executed before. This action will remove this Test Case's history. Are you sure?"

    Public Const ERR_MSG_ADD_TEST_PARAM As String = "An error was encountered when trying to add test parameter!"
    Public Const MSG_SIMILAR_PARAM_NAME As String = "The entered parameter name already exists in the selected project. You need to change the parameter name!"

    Public Const ERR_MSG_DEL_TEST_PARAM As String = "An error was encountered when trying to delete test parameter!"
    Public Const ERR_MSG_EDIT_TEST_PARAM As String = "An error was encountered when trying to edit test parameter!"
    Public Const ERR_MSG_COPY_TEST_PARAM As String = "An error was encountered when trying to copy test parameter!"
    Public Const ERR_MSG_PASTE_TEST_PARAM As String = "An error was encountered when trying to paste test parameter!"
    ''' <summary>
    ''' MSG_EDIT_PARAMETER_IN_USE and MSG_DEL_PARAMETER_IN_USE are both yes/no questions. The delete
    ''' text also warns that running history is removed.
    ''' </summary>
    Public Const MSG_EDIT_PARAMETER_IN_USE As String = "The selected parameter is already in use. Are you sure you want to edit this parameter?"
    Public Const MSG_DEL_PARAMETER_IN_USE As String = "The selected parameter is already in use.This operation will remove the parameter from its' Test Cases and running history. Are you sure?"

    Public Const MSG_END_OF_SESSION As String = "Your session has been expired! QPack server will log you out."
    Public Const MSG_CLOSE_ALL_FORMS As String = "Please close all open forms."
    Public Const MSG_USED_HOST As String = "QPack application is already open!"
    ''' <summary>
    ''' The square brackets here are part of the literal text, not tokens like [DB] in
    ''' ERR_MSG_CONN_FAIL. A routine that replaces bracketed tokens must not treat them as
    ''' placeholders.
    ''' </summary>
    Public Const MSG_SERVER_CONN_LOST As String = "[DBNETLIB][ConnectionOpen (Connect()).]SQL Server does not exist or access denied."

    ''' <summary>
    ''' &lt;UserName&gt; stands where the other session's user name goes, and nothing else in the
    ''' text varies.
    ''' </summary>
    Public Const MSG_LOGOUT_USER As String = "<UserName> was logged in from another workstation. This event will disconnect you from QPack."
    Public Const MSG_FAIL_DEL_FTP As String = "Some attachments cannot be found and deleted from the FTP! This operation will continue without deleting the attachments. "
    ''' <summary>
    ''' MSG_PRINTER_FAILURE has no As clause and takes the String type of its literal.
    ''' </summary>
    Public Const MSG_PRINTER_FAILURE = "The system was unable to connect to your printer. Please check that your printer settings are correct."

    Public Const MSG_COPY_CONSTRAINT As String = "You may only copy items between project in a solution"
    ''' <summary>
    ''' The value is two lines joined by vbNewLine, with the question "Continue? " and its trailing
    ''' space on the second line.
    ''' </summary>
    Public Const MSG_DEL_ALL_INSTANCE As String = "This operation will inactivate all test instances." & vbNewLine & "Continue? "

    ''' <summary>
    ''' These two texts bound an updated version strictly between its neighbours. With 1.0 as the
    ''' previous version and 2.0 as the next, 1.0 fails ERR_UPDATE_VERSION_LOW, 2.0 fails
    ''' ERR_UPDATE_VERSION_HIGH, and 1.5 passes both.
    ''' </summary>
    Public Const ERR_UPDATE_VERSION_LOW As String = "The updated version is lower or equals to the project previous version. Please select a higher version."
    Public Const ERR_UPDATE_VERSION_HIGH As String = "The updated version is higher or equals to the project next version. Please select a lower version."

    Public Const MSG_ADD_CR_TO_OTHER_PROJECT As String = "The selected item/s does not belong to the same Project .Only items of the same project mat be added."

    'Delete pool
    Public Const MSG_DEL_POOL_ITEM As String = "The item you have selected to delete has the following Requirements/Change Requests linked to it and/or to its child items." & vbCrLf & _
   "Upon deletion, all those items will remove to recycle bin." & vbCrLf & _
   "If you want to remove those items to their pool press Cancel to stop delete operation and move those items manualy to the pool: "
    ''' <summary>
    ''' ERR_MSG_MOVE_TO_POOL is the plain failure notice for moving to the pool. The texts that
    ''' follow cover the refusals.
    ''' </summary>
    Public Const ERR_MSG_MOVE_TO_POOL As String = "An error was encountered while moving item to pool."

    ''' <summary>
    ''' MSG_POOL_BRANCHED_CHILDREN ends with vbNewLine, so an appended list of branched items starts
    ''' on its own line. MSG_POOL_BRANCHED_DEFECTS ends with a full stop and expects nothing to be
    ''' appended.
    ''' </summary>
    Public Const MSG_POOL_BRANCHED_CHILDREN As String = "You cannot move the selected item to project pool because item/Sub items were branched . " & vbNewLine & "You need to remove them first in order to move the selected item to project pool:" & vbNewLine
    Public Const MSG_POOL_BRANCHED_DEFECTS As String = "You cannot move the selected item to project pool because item/Sub items defects were branched ."
    Public Const MSG_POOL_LOCKED_CHILDREN As String = "You cannot move the selected item to project pool. You first need to unlock all it's descendent items! "
    ''' <summary>
    ''' MSG_POOL_EXECUTIONS ends with a colon and no space, so the names of the executions appended
    ''' after it need a separator.
    ''' </summary>
    Public Const MSG_POOL_EXECUTIONS As String = "The selected item has Test Executions . This operation will remove the following Test Executions history:"
    ''' <summary>
    ''' &lt;No&gt; stands where the count goes: Replace("&lt;No&gt;", "3") gives "There are 3 items
    ''' locked by you." followed by the unlock question.
    ''' </summary>
    Public Const MSG_USER_LOCKED_ITEMS As String = "There are <No> items locked by you.Do you want to unlock those items?"

    Public Const ERR_MSG_ADMIN_CONFIGURATION As String = "An error was encountered when updating configuration."
    ''' <summary>
    ''' The value is two lines joined by vbNewLine. The second line lists the three placements that
    ''' the link constraint forbids.
    ''' </summary>
    Public Const MSG_COPY_LINK_CONSTRAINT As String = "The item you are trying to copy as link cannot locate under the selected item due links constraint." & vbNewLine & _
   "You cannot create link under links or under item that has links or under item that one of its' parents is link!"
    ''' <summary>
    ''' ERR_FAIL_DEL_LINK ends with a colon and no space, so the list of links appended after it
    ''' needs a separator.
    ''' </summary>
    Public Const ERR_FAIL_DEL_LINK As String = "This item has one or more links:"
    Public Const MSG_MOVE_LINK_CONSTRAINT As String = "The item you are trying to move cannot locate under the selected item due links constraint." & vbNewLine & "You cannot move item that it or its' sub items are links under item that one of its' parents is link!"
    Public Const MSG_COPY_AS_LINK_NOT_ALLOWED As String = "The item you are attempting to paste as link has constraints, thus, it may not be pasted. "
    Public Const MSG_COPY_AS_LINK_UNPERMITE As String = "You can not copy as link this item due copy constraints. This item has sub items that are links! "
    ''' <summary>
    ''' [ITEM_TYPE] is replaced with a type name: Replace("[ITEM_TYPE]", "Defect") gives "You are
    ''' not allowed to copy Defect due group permissions!".
    ''' </summary>
    Public Const MSG_CANNOT_COPY_IETM As String = "You are not allowed to copy [ITEM_TYPE] due group permissions!"
    ''' <summary>
    ''' The value is two lines joined by vbNewLine, ending with the question "Continue? " and a
    ''' trailing space.
    ''' </summary>
    Public Const MSG_EMPTY_DESC As String = "The item that you are trying to save has empty description." & vbNewLine & "This item had description! Continue? "
    Public Const MSG_INSTACE_FILTER As String = "You must to select at least one value for each parameter! "
    Public Const MSG_POOL_LINKS As String = "The selected item has links . This operation will remove all relevat links."
    ''' <summary>
    ''' [ITEM_TYPE] appears twice, once on each side of the vbNewLine. One Replace call fills both.
    ''' </summary>
    Public Const MSG_CANNOT_COPY_DEFECT As String = "You are not allowed to copy [ITEM_TYPE] in the tree view!" & vbNewLine & "You can paste this [ITEM_TYPE] in the Defects tab."
    Public Const MSG_NO_TITLE As String = "If you want to save this document as an attachment , you need to fill the title and the description properties!"
    Public Const MSG_ROW_IS_GROUP As String = "You cannot perform this operation! There are one or more grouping rows."
    Public Const MSG_RESET_TEST_CYCLE As String = "Reset will set all Test Cases Run Status to be No Run. Do you want to continue?"
    Public Const MSG_LOCK_VERSION_AND_PROJECT As String = "This opertion will lock\unlock this version and will inactivate the project." & vbNewLine & "Are you sure you want to continue?"
    ''' <summary>
    ''' [MR] and [PR] are replaced separately. A vbNewLine then puts the instruction to the
    ''' administrator on a second line.
    ''' </summary>
    Public Const MSG_MR_TO_PRD_CONSTRAINT As String = "You cannot relate [MR] to [PR] due relations constraints!" & vbNewLine & "Please call your administrator in order to remove this constraint."
    Public Const MSG_MR_TO_PRD_PROJECTS As String = "The current MRD Project is not relate to any Project , or is relate to project/s that you are not authorized to!"
    ''' <summary>
    ''' [NAME] marks where the attachment owner's name goes, and the question keeps a trailing space
    ''' after the '?'.
    ''' </summary>
    Public Const MSG_SAVE_DOC_GEN As String = "Save copy as attachment under [NAME]? "
    Public Const MSG_DEL_MRD_PROJECT As String = "This operation will remove the MRD project and its' descendants permanently from the database.Continue?"
    ''' <summary>
    ''' The value is two lines joined by vbNewLine. [PATH] sits inside parentheses on the second
    ''' line, and the local file name is written literally.
    ''' </summary>
    Public Const ERR_MSG_USER_XML As String = "Qpack was not able to register your local settings ." & vbNewLine & "It is recommended to delete your local QpackUser.xml (Located in [PATH]) and retry login."
    Public Const MSG_LOCK_MULTI_CHANGE_FREEZE As String = "The following item/s that you are trying to lock are in freeze state and cannot locked by you!"
    Public Const MSG_FREEZE_STATUS As String = "This operation cannot complete becuase this item's status is in freeze state! "
    Public Const MSG_SHORTCUT As String = "Qpack could not create shortcuts of Qpack internal browser." & vbNewLine & "Please check in System32 folder for qexplorer.exe"
    Public Const MSG_SAVE_FILTER_FOR_GRAPH As String = "You must save the current filter in order to save graph!"
    ''' <summary>
    ''' [REPORT_TYPE] appears twice, and ERR_MSG_EDIT_REPORT_NAME and ERR_MSG_ADD_REPORT use the
    ''' same token. Replace("[REPORT_TYPE]", "graph") fills every occurrence in each text.
    ''' </summary>
    Public Const MSG_SIMILAR_REPORT_NAME As String = "The [REPORT_TYPE] name already exists in your Dashboard. You need to change the [REPORT_TYPE] to another name!"
    Public Const ERR_MSG_EDIT_REPORT_NAME As String = "An error was encountered when editing the [REPORT_TYPE] ."
    Public Const ERR_MSG_ADD_REPORT As String = "An error was encountered when trying to add [REPORT_TYPE] to user reports."
    ''' <summary>
    ''' The value is two lines joined by vbNewLine, stating the duplicate and then the remedy.
    ''' </summary>
    Public Const MSG_SIMILAR_GRAPH_NAME As String = "A graph with the same name is already exist!" & vbNewLine & "Please save with different graph name."
    Public Const ERR_MSG_OPEN_GRAPH As String = "An error was encountered when trying to open graph."
    ''' <summary>
    ''' [GRAPH_NAME] sits before the word "graph": Replace("[GRAPH_NAME]", "Weekly") gives "This
    ''' operation will overwrite Weekly graph properties." followed by "Continue?" on the next line.
    ''' </summary>
    Public Const MSG_SAVE_GRAPH As String = "This operation will overwrite [GRAPH_NAME] graph properties." & vbNewLine & "Continue?"
    ''' <summary>
    ''' This is a question stem ending in "delete " with its trailing space. A caller completes it:
    ''' &amp; "the selected graph?" yields "Are you sure you want to delete the selected graph?".
    ''' </summary>
    Public Const MSG_SURE_DELETE As String = "Are you sure you want to delete "

    Public Const MSG_SOLUTION_GRAPHS_FILTERS As String = "You cannot save graph that its filter is a solution filter.Only project filters can save as graphs!"

    Public Const ERR_MSG_SAVE_RISK As String = "An error was encountered when trying to save risk settings."
    Public Const ERR_MSG_MR_TRACEABILITY As String = "An error was encountered while generating MR traceability."
    ''' <summary>
    ''' [MRD] is the only token here. The sentence has no closing punctuation, so anything appended
    ''' runs straight on.
    ''' </summary>
    Public Const MSG_NO_RELATED_PROJECT As String = "There are no projects that related to [MRD]"
    Public Const ERR_MSG_EDIT_RELATION As String = "An error was encountered when editing the relation."
    Public Const MSG_DELETE_RELATION As String = "Are you sure you want to delete the selected relation?"
    ''' <summary>
    ''' The wording makes both ends of the range allowed, so 0 and 100 pass while 101 fails.
    ''' </summary>
    Public Const MSG_EARNED_VAL_RANGE As String = "Earned value range should be 0 to 100 only!"
    Public Const MSG_EARNED_VAL_CHANGE As String = "Do you want to update earned value for all existing items in the selected status?"
    Public Const ERR_MSG_SAVE_PROPERTIES As String = "An error was encountered when saving properties!"
    Public Const ERR_MSG_ADD_DISCUSSION As String = "An error was encountered when adding comment to discussion."
    ''' <summary>
    ''' MSG_TRUNCATE_OBJ_NAME and MSG_TRUNCATE_DEFECT_NAME are parallel yes/no questions for names
    ''' and synopses, each ending in "Continue?".
    ''' </summary>
    Public Const MSG_TRUNCATE_OBJ_NAME As String = "This operation will truncate items name! Continue?"
    Public Const MSG_TRUNCATE_DEFECT_NAME As String = "This operation will truncate defects synopsis! Continue?"
    Public Const ERR_MSG_LOAD_REPORT As String = "An error was encountered when loading graph/report."
End Module
