Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Collections.Generic

''' <summary>
''' Fills the shared buffers DocHTMLInit, DocHTMLIndex, DocHTMLBody and DocHTMLend from section
''' parameters read through cXMLManager and from node and filter recordsets. Call init_html first,
''' because it clears all four buffers, then handle_sections for the content, then end_doc for the
''' closing tags.
''' </summary>
Friend Class cDocGenServices
	
	
	''' <summary>
	''' Each error block copies this into oErr.ClassName, so entries pushed by this class can be
	''' told apart from those of other classes.
	''' </summary>
	Const CLASS_NAME As String = "cDocGenServices"
	''' <summary>
	''' Set only by GetFromDBXML, and only when the user row has a non-empty user_preview. Otherwise
	''' it keeps its previous value.
	''' </summary>
	Public strUserName As String = ""
	''' <summary>
	''' PrintAllTree overwrites this field from each tree section's Preview parameter, so it
	''' reflects the last tree section processed. print_filter and WriteSectionValue each declare
	''' their own local Preview and do not touch this field.
	''' </summary>
	Public Preview As Boolean = False

	''' <summary>
	''' Read from the section's gotoitem parameter only when Preview is on. PrintAllTree compares it
	''' with the part of each item key that follows the dash.
	''' </summary>
	Public wGotoItem As String = ""
    ''' <summary>
    ''' Cleared at the start of every previewed tree section. It then receives the full key of the
    ''' item whose key suffix equals wGotoItem, for example key "ABC-12" when wGotoItem is "12".
    ''' </summary>
    Public wsGotoItem As String = ""
	
	
    ''' <summary>
    ''' Resets the four document buffers and reads the general parameters. It builds the head: the
    ''' editor setup, the client script, the title paragraph and the link that toggles the index.
    ''' Any error in oErr stops the parameter reads at once and jumps to the handler, leaving
    ''' DocHTMLInit empty or partly built.
    ''' </summary>
    Public Sub init_html(ByRef oErr As InfraStructure.cErr, ByVal UserID As Integer)
        On Error GoTo Err_Renamed

        Dim hstr1 As String
        Dim hstr2 As String
        Dim _Error, StrTmp As String
        Dim oXML As New cXMLManager

        ' Clearing here is why init_html must run before handle_sections and end_doc; calling it
        ' later would discard sections already written.
        DocHTMLInit = ""
        DocHTMLIndex = ""
        DocHTMLBody = ""
        DocHTMLend = ""

        StrTmp = oXML.getXMLParams(oErr, "GeneralParams", "CssFileName", "", 0)
        If oErr.getNoOfErr > 0 Then GoTo Err_Renamed

        ' This first read of the title is replaced below by the raw node content. It is still kept
        ' for its error check, because a missing or invalid parameter stops the method before any
        ' markup is built.
        hstr1 = oXML.getXMLParams(oErr, "GeneralParams", "docTitle", "", 0)
        If oErr.getNoOfErr > 0 Then GoTo Err_Renamed
        _Error = ""

        Select Case "GeneralParams"
            Case "GeneralParams"
                _Error = "/DocGen/General/docTitle"
            Case "SectionParams"
                _Error = "/DocGen/section[@id='" & 1 & "']/docTitle"
        End Select
        ' The title is re-read as the InnerXml of /DocGen/General/docTitle, and the CDATA start
        ' and end markers are removed. Markup inside the CDATA therefore goes into the title
        ' paragraph unchanged rather than escaped.
        hstr1 = VB.Replace(objXML.selectSingleNode(_Error).InnerXml, "<![CDATA[", "")
        hstr1 = VB.Replace(hstr1, "]]>", "")

        ' hstr2 becomes the text of the link that shows and hides the index block.
        hstr2 = oXML.getXMLParams(oErr, "GeneralParams", "TOCTitle", "", 0)
        If oErr.getNoOfErr > 0 Then GoTo Err_Renamed

        ' docType is read here once per document. PrintAllTree, WriteSectionValue and print_filter
        ' later branch on it being "html" or "word".
        docType = oXML.getXMLParams(oErr, "GeneralParams", "docType", "", 0)
        If oErr.getNoOfErr > 0 Then GoTo Err_Renamed

        ' The head loads TinyMCE for every textarea with save_onsavecallback set to "MyVa", plus
        ' handler.js. The script paths are relative, so the page must be served from a folder two
        ' levels below the one holding tiny and handler.js.
        DocHTMLInit = DocHTMLInit & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf
        DocHTMLInit = DocHTMLInit & "   <head>" & vbCrLf
        DocHTMLInit = DocHTMLInit & "        <title>QPack Document</title>" & vbCrLf
        DocHTMLInit = DocHTMLInit & "" & vbCrLf
        DocHTMLInit = DocHTMLInit & "        <script type=""text/javascript"" src=""../../tiny/jscripts/tiny_mce/tiny_mce.js""></script>" & vbCrLf
        DocHTMLInit = DocHTMLInit & "        <script type=""text/javascript"" src=""../../handler.js""></script>" & vbCrLf
        DocHTMLInit = DocHTMLInit & "        <script type=""text/javascript"">" & vbCrLf
        DocHTMLInit = DocHTMLInit & "	        tinyMCE.init({" & vbCrLf
        DocHTMLInit = DocHTMLInit & "		        // General options" & vbCrLf
        DocHTMLInit = DocHTMLInit & "		        mode : ""textareas""," & vbCrLf
        DocHTMLInit = DocHTMLInit & "		        theme : ""advanced""," & vbCrLf
        DocHTMLInit = DocHTMLInit & "		        plugins : ""save,safari,pagebreak,style,layer,table,save,advhr,advimage,advlink,emotions,iespell,inlinepopups,insertdatetime,preview,media,searchreplace,print,contextmenu,paste,directionality,fullscreen,noneditable,visualchars,nonbreaking,xhtmlxtras,template""," & vbCrLf
        DocHTMLInit = DocHTMLInit & "" & vbCrLf
        DocHTMLInit = DocHTMLInit & "		        // Theme options" & vbCrLf
        DocHTMLInit = DocHTMLInit & "		        theme_advanced_buttons1 : ""bold,italic,underline,strikethrough,|,justifyleft,justifycenter,justifyright,justifyfull,styleselect,formatselect,fontselect,fontsizeselect""," & vbCrLf
        DocHTMLInit = DocHTMLInit & "		        theme_advanced_buttons2 : ""cut,copy,paste,pastetext,pasteword,|,search,replace,|,bullist,numlist,|,outdent,indent,blockquote,|,undo,redo,|,link,unlink,anchor,image,cleanup,help,code,|,insertdate,inserttime,preview,|,forecolor,backcolor""," & vbCrLf
        DocHTMLInit = DocHTMLInit & "		        theme_advanced_buttons3 : ""tablecontrols,|,hr,removeformat,visualaid,|,sub,sup,|,charmap,emotions,iespell,media,advhr,|,print,|,ltr,rtl,|,fullscreen""," & vbCrLf
        DocHTMLInit = DocHTMLInit & "		        theme_advanced_buttons4 : ""insertlayer,moveforward,movebackward,absolute,|,styleprops,|,cite,abbr,acronym,del,ins,attribs,|,visualchars,nonbreaking,template,pagebreak""," & vbCrLf
        DocHTMLInit = DocHTMLInit & "		        save_enablewhendirty : true," & vbCrLf
        DocHTMLInit = DocHTMLInit & "                " & vbCrLf
        DocHTMLInit = DocHTMLInit & "	                save_onsavecallback : ""MyVa""," & vbCrLf
        DocHTMLInit = DocHTMLInit & "" & vbCrLf
        DocHTMLInit = DocHTMLInit & "		        theme_advanced_toolbar_location : ""top""," & vbCrLf
        DocHTMLInit = DocHTMLInit & "		        theme_advanced_toolbar_align : ""left""," & vbCrLf
        DocHTMLInit = DocHTMLInit & "		        theme_advanced_statusbar_location : ""bottom""," & vbCrLf
        DocHTMLInit = DocHTMLInit & "		        theme_advanced_resizing : true," & vbCrLf
        DocHTMLInit = DocHTMLInit & "                " & vbCrLf
        DocHTMLInit = DocHTMLInit & "                " & vbCrLf
        DocHTMLInit = DocHTMLInit & "		        // Example content CSS (should be your site CSS)" & vbCrLf
        DocHTMLInit = DocHTMLInit & "		        content_css : ""../css/content.css""," & vbCrLf
        DocHTMLInit = DocHTMLInit & "" & vbCrLf
        DocHTMLInit = DocHTMLInit & "		        // Drop lists for link/image/media/template dialogs" & vbCrLf
        DocHTMLInit = DocHTMLInit & "		        template_external_list_url : ""../lists/template_list.js""," & vbCrLf
        DocHTMLInit = DocHTMLInit & "		        external_link_list_url : ""../lists/link_list.js""," & vbCrLf
        DocHTMLInit = DocHTMLInit & "		        external_image_list_url : ""../lists/image_list.js""," & vbCrLf
        DocHTMLInit = DocHTMLInit & "		        media_external_list_url : ""../lists/media_list.js""," & vbCrLf
        DocHTMLInit = DocHTMLInit & "" & vbCrLf
        DocHTMLInit = DocHTMLInit & "		        // Replace values for the template plugin" & vbCrLf
        DocHTMLInit = DocHTMLInit & "		        template_replace_values : {" & vbCrLf
        DocHTMLInit = DocHTMLInit & "			        username : ""Some User""," & vbCrLf
        DocHTMLInit = DocHTMLInit & "			        staffid : ""991234""" & vbCrLf
        DocHTMLInit = DocHTMLInit & "		        }" & vbCrLf
        DocHTMLInit = DocHTMLInit & "	        });" & vbCrLf
        DocHTMLInit = DocHTMLInit & "        </script>" & vbCrLf
        DocHTMLInit = DocHTMLInit & "" & vbCrLf
        ' isVis starts as "none" to match the display:none that handle_sections gives the dContent
        ' block. ShowContent flips between "inline" and "none" on each click.
        DocHTMLInit = DocHTMLInit & "        <script type=""text/Javascript"">" & vbCrLf
        DocHTMLInit = DocHTMLInit & "        var objIndex=0;" & vbCrLf
        DocHTMLInit = DocHTMLInit & "        var UserID=GetCookieID();" & vbCrLf
        DocHTMLInit = DocHTMLInit & "        var tmpDes;" & vbCrLf
        DocHTMLInit = DocHTMLInit & "        var oldData;" & vbCrLf
        DocHTMLInit = DocHTMLInit & "        var isVis=""none"";" & vbCrLf
        DocHTMLInit = DocHTMLInit & "                " & vbCrLf
        DocHTMLInit = DocHTMLInit & "" & vbCrLf
        DocHTMLInit = DocHTMLInit & "        function ShowContent(){" & vbCrLf
        DocHTMLInit = DocHTMLInit & "           if (isVis=='none') {isVis='inline';} else {isVis='none';}" & vbCrLf
        DocHTMLInit = DocHTMLInit & "           dContent.style.display=isVis;" & vbCrLf
        DocHTMLInit = DocHTMLInit & "        }" & vbCrLf
        DocHTMLInit = DocHTMLInit & "        </script>" & vbCrLf
        DocHTMLInit = DocHTMLInit & "</head>" & vbCrLf
        DocHTMLInit = DocHTMLInit & "<body>" & vbCrLf
        ' DisableMouse, showToolbar and GetCookieID are not defined in this markup, so they must
        ' come from the scripts loaded in the head.
        DocHTMLInit = DocHTMLInit & "<script language=""JavaScript""> DisableMouse(); </script>" & vbCrLf
        DocHTMLInit = DocHTMLInit & "<script language=""JavaScript""> showToolbar(); </script>" & vbCrLf
        ' The title is inserted without HTML encoding, because it is meant to carry the markup
        ' taken from the CDATA section.
        DocHTMLInit = DocHTMLInit & "<p id=""title"" style=""font-weight: bold; font-size: xx-large; color: navy; text-align: center"" >" & hstr1 & "</p>" & vbCrLf
        ' The mso-special-character style gives a page break when the generated HTML is opened in
        ' Word; browsers see only a line break.
        DocHTMLInit = DocHTMLInit & "<br clear=all style='mso-special-character:line-break;page-break-before:always' />" & vbCrLf
        ' The javascript: link calls ShowContent, which shows or hides the index block emitted by
        ' handle_sections.
        DocHTMLInit = DocHTMLInit & "<a href=""javascript:ShowContent()"" style=""text-decoration: none; color: navy; background-color:whitesmoke; font-family:Tahoma; border: 1 dotted rgb(204, 0, 0); overflow: auto"">" & hstr2 & "</a>" & vbCrLf

' Normal completion also falls through into this block. It acts only when Err holds an error or
' oErr already has entries.
Err_Renamed:

        ' Description and Number are always copied from Err. When only an earlier oErr entry
        ' triggered the block, the new entry therefore carries an empty description and number 0.
        If Err.Number <> 0 Or oErr.getNoOfErr > 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number

            ' Codes 0 and 1 get a fixed message instead of the exception's stack trace and target
            ' method. This class sets code 1 by hand for not-found cases, where there is no thrown
            ' exception to inspect.
            If Err.Number <> 1 And Err.Number <> 0 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString & ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If

            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "init_html"
            oErr.UserDesc = Trace & ", note:Failed to init document parameters."
            oErr.Time = VB.Now
            oErr.Push()
        End If

        oXML = Nothing
    End Sub

    ''' <summary>
    ''' Emits a closeSection() call, which pairs with the setSection() call from writeHTMLheader.
    ''' PrintAllTree writes one pair around each item's content.
    ''' </summary>
    Private Sub writeHTMLClose()
        DocHTMLBody = DocHTMLBody & " " & vbCrLf
        DocHTMLBody = DocHTMLBody & "<script type=""text/javascript"">"
        DocHTMLBody = DocHTMLBody & "   closeSection();"
        DocHTMLBody = DocHTMLBody & "</script>" & vbCrLf
        DocHTMLBody = DocHTMLBody & "" & vbCrLf
    End Sub

    ''' <summary>
    ''' Emits a setSection call carrying the object id, version, key, number, visibility flag and
    ''' display text. _Show becomes "TRUE" or "FALSE" through UCase of Boolean.ToString. All string
    ''' arguments go through ToJsString so they stay inside their double-quoted JavaScript literals.
    ''' </summary>
    Private Sub writeHTMLheader(ByVal _Show As Boolean, ByVal objID As Integer, ByVal objVer As Integer, ByRef indexVal As String, ByVal key As String, ByRef indexNo As String, ByRef tag As String)
        DocHTMLBody = DocHTMLBody & "<script type=""text/javascript""> " & " setSection(" & objID & ", " & objVer & ", """ & ToJsString(key) & """, """ & ToJsString(indexNo) & """, """ & VB.UCase(_Show.ToString) & """, """ & ToJsString(indexVal) & """); " & "</script>" & vbCrLf

    End Sub

    Private Function ToJsString(ByVal value As String) As String
        Dim sb As New System.Text.StringBuilder
        Dim code As Integer
        For Each c As Char In If(value, "")
            code = AscW(c)
            ' U+2028 and U+2029 are escaped because JavaScript treats them as line terminators.
            ' Codes below 32 cover tab, CR and LF.
            If c = "\"c OrElse c = """"c OrElse c = "'"c OrElse c = "<"c OrElse c = ">"c OrElse c = "&"c OrElse code < 32 OrElse code = &H2028 OrElse code = &H2029 Then
                sb.Append("\u").Append(code.ToString("x4"))
            Else
                sb.Append(c)
            End If
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Appends only the closing body and html tags and does not reset DocHTMLend, so each extra
    ''' call adds another pair.
    ''' </summary>
    Public Sub end_doc(ByRef oErr As InfraStructure.cErr)
        DocHTMLend = DocHTMLend & "</body>" & vbCrLf
        DocHTMLend = DocHTMLend & "</html>" & vbCrLf
    End Sub

    ''' <summary>
    ''' Walks every /DocGen/section node using its 1-based position as the section id. It writes
    ''' each section's header and then its filter or tree content. Any error stops the remaining
    ''' sections, and the jump skips the closing blockquote and div of the index.
    ''' </summary>
    Public Sub handle_sections(ByRef oErr As InfraStructure.cErr)
            On Error GoTo Err_Renamed

            Dim i As Short
            Dim hstr As String
            Dim headerStr As String = ""
            Dim FirstLine As Boolean
            Dim sFile As String
            Dim SectionValue As String
            Dim _type As String
            Dim oXML As New cXMLManager
            Dim itemTypesToPrint As String
            Dim xmlRoot As String = "/DocGen"

            ' The index block is hidden by default; ShowContent in the page head looks it up by
            ' the id dContent.
            DocHTMLIndex = DocHTMLIndex & "<div id=""dContent"" style=""color:Silver; font-family:Tahoma; font-size:smaller; display:none"">" & vbCrLf
            DocHTMLIndex = DocHTMLIndex & "  <blockquote>" & vbCrLf

            ' The For bound is evaluated once, so sections added to objXML during the loop are not
            ' visited. i is a Short, so more than 32767 sections would overflow.
            For i = 1 To objXML.selectNodes(xmlRoot & "/section").Count

                hstr = oXML.getXMLParams(oErr, "SectionParams", "header", "", i)
                If oErr.getNoOfErr > 0 Then GoTo Err_Renamed

                _type = oXML.getXMLParams(oErr, "SectionParams", "type", "", i)
                If oErr.getNoOfErr > 0 Then GoTo Err_Renamed

                SectionValue = oXML.getXMLParams(oErr, "SectionParams", "value", "", i)
                If oErr.getNoOfErr > 0 Then GoTo Err_Renamed

                sFile = oXML.getXMLParams(oErr, "SectionParams", "isNumbered", "", i)
                If oErr.getNoOfErr > 0 Then GoTo Err_Renamed


                ' An empty section value marks a tree section whose title must be taken from its
                ' root node. In that case PrintAllTree writes the header later, after it has
                ' looked the title up.
                FirstLine = (SectionValue = "")
                ' headerStr is passed ByVal, so the header WriteSectionValue picks is not returned
                ' and headerStr stays "" here.
                If FirstLine = False Then WriteSectionValue(oErr, headerStr, SectionValue, hstr, i)

                ' Only "filter" and "node" produce content; a section of any other type gets its
                ' header alone.
                Select Case _type
                    Case "filter"
                        ' itemTypesToPrint is read only for filter sections. It is a
                        ' comma-separated list of object types that print_filter turns into an OR
                        ' filter.
                        itemTypesToPrint = oXML.getXMLParams(oErr, "SectionParams", "itemTypesToPrint", "", i)
                        print_filter(oErr, SectionValue, itemTypesToPrint, i)
                        If oErr.getNoOfErr > 0 Then GoTo Err_Renamed
                    Case "node"
                        ' SectionValue goes ByRef, so PrintAllTree can fill it with the root
                        ' node's name when the section value was empty.
                        PrintAllTree(oErr, i, FirstLine, headerStr, SectionValue, hstr)
                        If oErr.getNoOfErr > 0 Then GoTo Err_Renamed
                End Select

            Next

            DocHTMLIndex = DocHTMLIndex & "  </blockquote>" & vbCrLf
            DocHTMLIndex = DocHTMLIndex & "</div>" & vbCrLf

Err_Renamed:

            If Err.Number <> 0 Or oErr.getNoOfErr > 0 Then
                oErr.Description = Err.Description
                oErr.Number = Err.Number

                If Err.Number <> 1 And Err.Number <> 0 Then
                    Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString & ". Fail in Command: " & Err.GetException.TargetSite.Name
                Else
                    Trace = "Message custome by System"
                End If

                oErr.ClassName = CLASS_NAME
                oErr.MethodName = "handle_sections"
                oErr.UserDesc = Trace & ", note:Failed to manage sections."
                oErr.Time = VB.Now
                oErr.Push()
            End If

            oXML = Nothing

        End Sub

        ''' <summary>
        ''' Wraps value according to the first non-empty option. ClassType gives a paragraph with
        ''' that class; otherwise tag gives an element with that tag name; with neither, the raw
        ''' value is written with a line break. For example, ClassType "note" gives &lt;p class =
        ''' "note"&gt;value&lt;/p&gt;. The value is never encoded, so callers pass markup or text
        ''' that is already safe to insert.
        ''' </summary>
        Private Sub writeHTML(ByRef value As String, Optional ByRef ClassType As String = "", Optional ByRef tag As String = "")

        If ClassType <> "" Then
            DocHTMLBody = DocHTMLBody & "<p class = """ & ClassType & """>" & value & "</p>" & vbCrLf
        ElseIf tag <> "" Then ' preview objects
            ' Callers such as the "Back to Top" line pass "" as ClassType explicitly, so they land
            ' in this branch.
            DocHTMLBody = DocHTMLBody & "<" & tag & ">" & value & "</" & tag & ">" & vbCrLf

        Else
            DocHTMLBody = DocHTMLBody & value & vbCrLf
        End If

    End Sub

    ''' <summary>
    ''' Reads the tree section's parameters and loads node data for the root object, depth limit and
    ''' entity. It orders and numbers the items through arrangeOrder and writes each one as a
    ''' setSection block with its description. For "html" documents it also appends an index link
    ''' per item.
    ''' </summary>
    Public Sub PrintAllTree(ByRef oErr As InfraStructure.cErr, ByRef sectionId As Short, ByVal FirstLine As Boolean, ByRef headerStr As String, ByRef sectionValue As String, ByVal sectionHeader As String)
        On Error GoTo Err_Renamed

        Dim oMain As New cMain
        Dim rsNodes As New ADODB.Recordset
        Dim orgList As New Collection
        Dim objFilter As String = ""
        Dim objITemp As cDataLayer = New cDataLayer
        Dim i As Short
        Dim j, k, n As Integer
        Dim LineLimit As Integer = 0
        Dim tmp() As String
        Dim objTypeArr()() As String
        Dim treeRootValue As String = ""
        Dim treeRootValue2 As String = ""
        Dim MainOrder As String = ""

        Dim org As String = ""
        Dim lRootId As Integer = 0
        Dim oXML As New cXMLManager
        Dim tmpStr As New List(Of String)
        Dim groupType() As String
        Dim qsItemArr As String()
        Dim qsRelID As String = ""
        Dim qsRelResult As String()

        Dim sArray() As String = Nothing
        Dim objPosition As Integer = Nothing
        Dim ObjIdPosition As Integer = Nothing

        Dim ObjId As String = Nothing
        Dim ObjVer As String = Nothing
        Dim ObjType As String = Nothing

        ' XML params
        Dim lVersion As Integer
        Dim lProjectID As Integer
        Dim lNodeLimitLevel As Integer
        Dim lRootObjID As Integer
        Dim lEntity As Integer
        Dim lSolutionID As Integer

        Dim bDetails As Boolean
        Dim bDefects As Boolean
        Dim bAttachments As Boolean
        Dim bHistory As Boolean
        Dim bRelations As Boolean

        Dim bKey As Boolean
        Dim bCategory As Boolean
        Dim bStatus As Boolean
        Dim bStartDate As Boolean
        Dim bEE As Boolean
        Dim bTargetVersion As Boolean
        Dim bPriority As Boolean
        Dim bDueDate As Boolean
        Dim bAssignedTo As Boolean


        ' The parameters are assigned into Integer and Boolean variables under Option Strict Off.
        ' An empty or non-numeric value therefore raises a conversion error, which jumps to the
        ' handler.
        lVersion = oXML.getXMLParams(oErr, "SectionParams", "ViewVersion", "", sectionId)
        If oErr.getNoOfErr > 0 Then GoTo Err_Renamed

        lProjectID = oXML.getXMLParams(oErr, "SectionParams", "projectID", "", sectionId)
        If oErr.getNoOfErr > 0 Then GoTo Err_Renamed

        lNodeLimitLevel = oXML.getXMLParams(oErr, "SectionParams", "level", "", sectionId)
        If oErr.getNoOfErr > 0 Then GoTo Err_Renamed

        lRootObjID = oXML.getXMLParams(oErr, "SectionParams", "sourceID", "", sectionId)
        If oErr.getNoOfErr > 0 Then GoTo Err_Renamed

        Preview = oXML.getXMLParams(oErr, "SectionParams", "Preview", "", sectionId)
        If oErr.getNoOfErr > 0 Then GoTo Err_Renamed

        lEntity = oXML.getXMLParams(oErr, "SectionParams", "ENTITY", "", sectionId)
        If oErr.getNoOfErr > 0 Then GoTo Err_Renamed

        ' In preview mode only the gotoitem target is read. Outside preview the detail flags are
        ' read and the object types are fetched through the shared connection.
        If Preview = True Then
            wsGotoItem = ""
            wGotoItem = oXML.getXMLParams(oErr, "SectionParams", "gotoitem", "", sectionId)
            If oErr.getNoOfErr > 0 Then GoTo Err_Renamed
        Else
            bDetails = oXML.getXMLParams(oErr, "SectionParams", "Details", "", sectionId)
            If oErr.getNoOfErr > 0 Then GoTo Err_Renamed

            bDefects = oXML.getXMLParams(oErr, "SectionParams", "Defects", "", sectionId)
            If oErr.getNoOfErr > 0 Then GoTo Err_Renamed

            bAttachments = oXML.getXMLParams(oErr, "SectionParams", "Attachments", "", sectionId)
            If oErr.getNoOfErr > 0 Then GoTo Err_Renamed

            bHistory = oXML.getXMLParams(oErr, "SectionParams", "History", "", sectionId)
            If oErr.getNoOfErr > 0 Then GoTo Err_Renamed

            bRelations = oXML.getXMLParams(oErr, "SectionParams", "Relations", "", sectionId)
            If oErr.getNoOfErr > 0 Then GoTo Err_Renamed

            bKey = oXML.getXMLParams(oErr, "SectionParams", "Prop_Key", "", sectionId)
            If oErr.getNoOfErr > 0 Then GoTo Err_Renamed

            bCategory = oXML.getXMLParams(oErr, "SectionParams", "Prop_Category", "", sectionId)
            If oErr.getNoOfErr > 0 Then GoTo Err_Renamed

            bStatus = oXML.getXMLParams(oErr, "SectionParams", "Prop_Status", "", sectionId)
            If oErr.getNoOfErr > 0 Then GoTo Err_Renamed

            bStartDate = oXML.getXMLParams(oErr, "SectionParams", "Prop_StartDate", "", sectionId)
            If oErr.getNoOfErr > 0 Then GoTo Err_Renamed

            bEE = oXML.getXMLParams(oErr, "SectionParams", "Prop_EE", "", sectionId)
            If oErr.getNoOfErr > 0 Then GoTo Err_Renamed

            bTargetVersion = oXML.getXMLParams(oErr, "SectionParams", "Prop_TargetVersion", "", sectionId)
            If oErr.getNoOfErr > 0 Then GoTo Err_Renamed

            bPriority = oXML.getXMLParams(oErr, "SectionParams", "Prop_Priority", "", sectionId)
            If oErr.getNoOfErr > 0 Then GoTo Err_Renamed

            bDueDate = oXML.getXMLParams(oErr, "SectionParams", "Prop_DueDate", "", sectionId)
            If oErr.getNoOfErr > 0 Then GoTo Err_Renamed

            bAssignedTo = oXML.getXMLParams(oErr, "SectionParams", "Prop_AssignedTo", "", sectionId)
            If oErr.getNoOfErr > 0 Then GoTo Err_Renamed


            ' The shared connection is opened if needed and always closed after GetObjType, even
            ' when it was open before the call.
            If oConn.State = ADODB.ObjectStateEnum.adStateClosed Then oConn.Open()
            objTypeArr = objITemp.GetObjType(oErr, oConn)
            oConn.Close()
            If oErr.getNoOfErr > 0 Then GoTo Err_Renamed
        End If


        ' MainOrder goes in empty, and the code after this call parses it as the comma-separated
        ' order of the nodes.
        rsNodes = oMain.Get_Node_Data(lVersion, lRootObjID, lNodeLimitLevel, lEntity, MainOrder, 0)

            If Err.Number <> 0 Or oErr.getNoOfErr > 0 Then
                GoTo Err_Renamed
            End If

            ' Each MainOrder entry has the form "ID:level:...". For example, "12:2:x" gives ID
            ' "12" (the text up to the first colon) and level "2" (the text between the first and
            ' second colon).
            tmp = Split(MainOrder, ",")

            If rsNodes Is Nothing OrElse rsNodes.RecordCount = 0 Then
                ' Setting Err.Number does not raise an error here. Execution falls through to the
                ' handler, which logs the fixed message because the code is 1.
                Err.Description = "No found any data (Ver: " & lVersion & " SourceID: " & lRootObjID & " LimitLevel: " & lNodeLimitLevel & ")"
                Err.Number = 1
            Else

                ' For a section without its own value, the first entry is taken as the tree root,
                ' and its obj_name becomes the section value.
                If FirstLine Then
                    objPosition = InStr(1, tmp(0), ":") ' find ':' in the str
                    treeRootValue2 = Left(tmp(0), objPosition - 1) ' ObjType+Id
                    rsNodes.Filter = "ID=" & treeRootValue2
                    sectionValue = rsNodes.Fields.Item("obj_name").Value
                End If

                LineLimit = 0
                ' The root entry is then skipped in the listing, unless it is the only entry. In
                ' that case it is both the title and the one listed item.
                If FirstLine And UBound(tmp) > 0 Then LineLimit = 1

                For k = LineLimit To UBound(tmp)
                    objPosition = InStr(1, tmp(k), ":") ' find ':' in the str
                    treeRootValue2 = Left(tmp(k), objPosition - 1) ' ObjType+Id
                    ObjIdPosition = InStr(objPosition + 1, tmp(k), ":")

                    ' get object type
                    ObjType = Mid(tmp(k), objPosition + 1, ObjIdPosition - objPosition - 1)

                    ' The ADO Filter narrows rsNodes to the row with this ID, and RecordCount then
                    ' counts only matching rows. An ID with no row is skipped rather than treated
                    ' as an error.
                    rsNodes.Filter = "ID=" & treeRootValue2

                    If rsNodes.RecordCount > 0 Then
                        ' Each item is stored as level "/.\" description "/\" name "/\" key "/\"
                        ' parent id "/\" id "/\" version. Descriptions first have their embedded
                        ' filter anchors expanded, with bInitApp set to False.
                        tmpStr.Add(ObjType & "/.\" & Set_Description_Filters(oErr, HandleNullVar(oErr, rsNodes.Fields.Item("obj_description").Value), lVersion, False) & "/\" & rsNodes.Fields.Item("obj_name").Value & "/\" & rsNodes.Fields.Item("obj_key").Value & "/\" & rsNodes.Fields.Item("parent_original_id").Value & "/\" & rsNodes.Fields.Item("id").Value & "/\" & rsNodes.Fields.Item("obj_version").Value)
                    End If
                Next

                ' The fields come back reordered as numbering, name, description, numbered name,
                ' key, parent id, id and version. This is why the indexes used below jump around.
                MainOrder = arrangeOrder(oErr, tmpStr)

                tmp = Split(MainOrder, "++++--newlines--")
                ' Every item ends with the separator, so Split yields one trailing empty element;
                ' subtracting 1 keeps it out of the loop. For example, two items give UBound 2, n
                ' = 1, and j runs 0 to 1.
                n = UBound(tmp) - 1

                writeHTML(DrawHTMLine, , objHTMLConst.paragraph)

                For j = 0 To n
                    sArray = Split(tmp(j), "/\")

                    ' For a section titled from its root node, the header is written here, after
                    ' the opening horizontal line and before the first item.
                    If j = 0 And FirstLine Then
                        WriteSectionValue(oErr, headerStr, sectionValue, sectionHeader, sectionId)
                    End If

                    ' The key is split on "-". A first part of "HLD" in any case makes the item
                    ' hidden in setSection, and its index link then omits the bracketed key.
                    groupType = Split(sArray(4), "-")

                    writeHTMLheader(UCase(groupType(0)) <> "HLD", sArray(6), sArray(7), sArray(1), sArray(4), sArray(0), "")
                    writeHTML(sArray(2), , objHTMLConst.paragraph)

                    ' Only "html" documents get per-item index links from trees. The key and
                    ' numbered name are HTML-encoded because they go into an href attribute and
                    ' link text.
                    Select Case docType
                        Case "html"
                            If UCase(groupType(0)) <> "HLD" Then
                                DocHTMLIndex = DocHTMLIndex & "    <a style=""text-decoration: none"" href=""#" & System.Net.WebUtility.HtmlEncode(sArray(4)) & """>" & org & "" & System.Net.WebUtility.HtmlEncode(sArray(3)) & "    [" & System.Net.WebUtility.HtmlEncode(sArray(4)) & "]</a><br />" & vbCrLf
                            Else
                                DocHTMLIndex = DocHTMLIndex & "    <a href=""#" & System.Net.WebUtility.HtmlEncode(sArray(4)) & """>" & org & "" & System.Net.WebUtility.HtmlEncode(sArray(3)) & "</a><br />" & vbCrLf
                            End If
                    End Select

                    ' The gotoitem match is checked only for keys with exactly one dash. Outside
                    ' preview, wGotoItem keeps whatever value an earlier previewed section left.
                    If groupType.Length = 2 Then
                        If wGotoItem = groupType(1) Then
                            wsGotoItem = sArray(4)
                        End If
                    End If

                    If Preview = False Then
                        writeHTML(qsRelID, , objHTMLConst.paragraph)
                    End If

                    ' Closes the block opened by writeHTMLheader before the "Back to Top" link and
                    ' separator line, so each item forms a complete setSection and closeSection
                    ' pair.
                    writeHTMLClose()
                    writeHTML("<H5><a href=""#top"">Back to Top</a></H5>", "", objHTMLConst.paragraph)
                    writeHTML(DrawHTMLine, , objHTMLConst.paragraph)
                Next j

            End If

' Errors from this method are pushed with MethodName "printNewTree", so log searches for it must
' use that name.
Err_Renamed:

            If Err.Number <> 0 Or oErr.getNoOfErr > 0 Then
                oErr.Description = Err.Description
                oErr.Number = Err.Number

                If Err.Number <> 1 And Err.Number <> 0 Then
                    Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString & ". Fail in Command: " & Err.GetException.TargetSite.Name
                Else
                    Trace = "Message custome by System"
                End If

                oErr.ClassName = CLASS_NAME
                oErr.MethodName = "printNewTree"
            oErr.UserDesc = Trace & ", note:Failed to print node "
            oErr.Time = VB.Now
                oErr.Push()
        End If

        ' Each object is released whether the method ended normally or through the handler.
        oMain = Nothing
        rsNodes = Nothing
        orgList = Nothing
        objITemp = Nothing
        objTypeArr = Nothing
        tmpStr = Nothing
        oXML = Nothing
        tmp = Nothing


    End Sub

    ''' <summary>
    ''' Picks SectionHeader if it is non-empty and SectionValue otherwise. For "html" documents it
    ''' only reads the section's Preview flag into a local variable. For other document types it
    ''' writes the header as a heading and appends a "&lt;ul &gt;" and the header text to the index.
    ''' </summary>
    Public Sub WriteSectionValue(ByRef oErr As InfraStructure.cErr, ByVal headerStr As String, ByVal SectionValue As String, ByVal SectionHeader As String, ByVal index As Integer)
        Dim objID As Integer
        Dim Preview As Boolean = False
        Dim oXML As New cXMLManager
        objID = index

        If SectionHeader = "" Then
            headerStr = SectionValue
        Else
            headerStr = SectionHeader
        End If

        If docType = "html" Then
            Preview = oXML.getXMLParams(oErr, "SectionParams", "Preview", "", index)
            If oErr.getNoOfErr > 0 Then GoTo Err_Renamed
        Else
            writeHTML(headerStr, , objHTMLConst.Header(1))

            DocHTMLIndex = DocHTMLIndex & "<ul >" & vbCrLf
            DocHTMLIndex = DocHTMLIndex & headerStr & vbCrLf
        End If

Err_Renamed:

        If Err.Number <> 0 Or oErr.getNoOfErr > 0 Then
            ' The local Preview value is added to the description so the logged entry shows which
            ' mode failed.
            oErr.Description = Err.Description & "(Preview: " & Preview & ")"
            oErr.Number = Err.Number

            If Err.Number <> 1 And Err.Number <> 0 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString & ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If

            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "WriteSectionValue"
            oErr.UserDesc = Trace & ", note:Failed to print node "
            oErr.Time = VB.Now
            oErr.Push()
        End If

    End Sub

    ''' <summary>
    ''' Turns the level of each item into a dotted outline number and rebuilds the item string
    ''' around it. Items are joined with "++++--newlines--" after each one. The result is typed
    ''' Object but holds a String.
    ''' </summary>
    Public Function arrangeOrder(ByRef oErr As InfraStructure.cErr, ByVal itmList As List(Of String)) As Object
        On Error GoTo err_arrangeOrder
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim tmp As String = ""
        Dim eresult As String = ""
        Dim current_abstract_level As Integer = 0
        Dim current_type_order As Integer = 0
        Dim numbering As String = ""
        Dim itemLevel As Integer = 0
        Dim item_lvl_string As String
        Dim tmp2 As Integer
        Dim levelValue As Integer
        Dim itemValue() As String
        Dim qsItemArr() As String
        Dim NewItemValue As String
        Dim abs_diff As Integer

        For i = 0 To itmList.Count - 1
            itemValue = Split(itmList(i), "/.\")
            itemLevel = 0
            ' An empty level counts as 0. Because the starting level is also 0, such an item takes
            ' the equal-level branch and is numbered "1.".
            If itemValue(0) <> "" Then
                itemLevel = CInt(itemValue(0))
            End If

            NewItemValue = itemValue(1)

            abs_diff = 0
            ' Going deeper starts a new segment at 1. For levels 1, 2, 2, 1, the numbers are "1.",
            ' "1.1.", "1.2.", "2.". A jump of more than one level still adds only one segment.
            If itemLevel > current_abstract_level Then
                current_type_order = 1
                current_abstract_level = itemLevel

            ElseIf itemLevel < current_abstract_level Then
                ' Going up removes one trailing segment per level climbed. It then strips the last
                ' remaining segment and continues its count. For example, "1.2." at level 2 back
                ' to level 1 becomes "1.", then "", then the order becomes 2, giving "2.".
                For j = 1 To current_abstract_level - itemLevel
                    numbering = Left(numbering, InStrRev(numbering, ".", Len(numbering) - 1))
                Next j
                item_lvl_string = Mid(numbering, InStrRev(numbering, ".", Len(numbering) - 1) + 1)
                item_lvl_string = Replace(item_lvl_string, ".", "")
                tmp2 = CInt(item_lvl_string)
                numbering = Mid(numbering, 1, Len(numbering) - Len(item_lvl_string & "."))

                tmp2 += 1
                current_type_order = tmp2
                current_abstract_level = itemLevel

            ElseIf itemLevel = current_abstract_level Then

                ' At the same level the last segment, which equals current_type_order, is removed
                ' and replaced by the next count. For example, "1.1." becomes "1." and then
                ' "1.2.".
                If numbering <> "" Then
                    numbering = Mid(numbering, 1, Len(numbering) - Len(current_type_order & "."))
                End If
                current_type_order += 1
                current_abstract_level = itemLevel
            End If
            numbering &= current_type_order & "."

            qsItemArr = Split(NewItemValue, "/\")

            ' The result starts with the numbering and the plain name. The name slot of the split
            ' array is then replaced by numbering plus two spaces plus the name, and all original
            ' fields are appended after it.
            NewItemValue = numbering & "/\" & qsItemArr(1)
            qsItemArr(1) = numbering & "  " & qsItemArr(1)

            For k = 0 To UBound(qsItemArr)
                NewItemValue &= "/\" & qsItemArr(k)
            Next k

            eresult &= NewItemValue & "++++--newlines--"

        Next i

        ' Assigned only after every item is processed, so an error earlier leaves the return value
        ' as Nothing.
        arrangeOrder = eresult

err_arrangeOrder:
        If Err.Number <> 0 Or oErr.getNoOfErr > 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number

            If Err.Number <> 1 And Err.Number <> 0 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString & ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "arrangeOrder"
            oErr.UserDesc = Trace & ", note:Failed. Treenode" & vbCrLf
            oErr.Time = VB.Now
            oErr.Push()
        End If
    End Function

    ''' <summary>
    ''' Loads the rows of the section's saved filter for its view version, project and solution, and
    ''' keeps only the requested object types. It then appends an index list item per row. It always
    ''' returns Nothing; its results are the buffer changes and any oErr entries.
    ''' </summary>
    Public Function print_filter(ByRef oErr As InfraStructure.cErr, ByRef filter_name As String, ByRef itemsListToPrint As String, ByRef sectionId As Short) As Object
        On Error GoTo err_print_filter

        Dim oMain As New cMain
        Dim rsFilter As New ADODB.Recordset
        Dim orgList As New Collection
        Dim objFilter As String = ""
        Dim index As Short
        Dim i As Short
        Dim Added As Short

        Dim tmp As String = ""
        Dim objECol As Microsoft.VisualBasic.Collection

        Dim lRootId As Integer
        Dim bDetails As Boolean
        Dim bDefects As Boolean
        Dim bAttachments As Boolean
        Dim bHistory As Boolean
        Dim bRelations As Boolean

        Dim bKey As Boolean
        Dim bCategory As Boolean
        Dim bStatus As Boolean
        Dim bStartDate As Boolean
        Dim bEE As Boolean
        Dim bTargetVersion As Boolean
        Dim bPriority As Boolean
        Dim bDueDate As Boolean
        Dim bAssignedTo As Boolean

        Dim org As String = ""
        Dim tmpdd As String = ""
        Dim sd As String = ""
        Dim oXml As New cXMLManager
        Dim Preview As Boolean = False

        Dim lFilterID As Integer
        Dim lVersion As Integer
        Dim lProjectID As Integer
        Dim lSolutionID As Integer

        ' This local Preview hides the class field of the same name, so filter sections never
        ' change the preview state used by tree sections.
        Preview = oXml.getXMLParams(oErr, "SectionParams", "Preview", "", sectionId)
        If oErr.getNoOfErr > 0 Then GoTo err_print_filter

        If Preview = False Then
            bDetails = oXml.getXMLParams(oErr, "SectionParams", "Details", "", sectionId)
            If oErr.getNoOfErr > 0 Then GoTo err_print_filter

            bDefects = oXml.getXMLParams(oErr, "SectionParams", "Defects", "", sectionId)
            If oErr.getNoOfErr > 0 Then GoTo err_print_filter

            bAttachments = oXml.getXMLParams(oErr, "SectionParams", "Attachments", "", sectionId)
            If oErr.getNoOfErr > 0 Then GoTo err_print_filter

            bHistory = oXml.getXMLParams(oErr, "SectionParams", "History", "", sectionId)
            If oErr.getNoOfErr > 0 Then GoTo err_print_filter

            bRelations = oXml.getXMLParams(oErr, "SectionParams", "Relations", "", sectionId)
            If oErr.getNoOfErr > 0 Then GoTo err_print_filter

            bKey = oXml.getXMLParams(oErr, "SectionParams", "Prop_Key", "", sectionId)

            If oErr.getNoOfErr > 0 Then GoTo err_print_filter

            bCategory = oXml.getXMLParams(oErr, "SectionParams", "Prop_Category", "", sectionId)
            If oErr.getNoOfErr > 0 Then GoTo err_print_filter

            bStatus = oXml.getXMLParams(oErr, "SectionParams", "Prop_Status", "", sectionId)
            If oErr.getNoOfErr > 0 Then GoTo err_print_filter

            bStartDate = oXml.getXMLParams(oErr, "SectionParams", "Prop_StartDate", "", sectionId)
            If oErr.getNoOfErr > 0 Then GoTo err_print_filter

            bEE = oXml.getXMLParams(oErr, "SectionParams", "Prop_EE", "", sectionId)
            If oErr.getNoOfErr > 0 Then GoTo err_print_filter

            bTargetVersion = oXml.getXMLParams(oErr, "SectionParams", "Prop_TargetVersion", "", sectionId)
            If oErr.getNoOfErr > 0 Then GoTo err_print_filter

            bPriority = oXml.getXMLParams(oErr, "SectionParams", "Prop_Priority", "", sectionId)
            If oErr.getNoOfErr > 0 Then GoTo err_print_filter

            bDueDate = oXml.getXMLParams(oErr, "SectionParams", "Prop_DueDate", "", sectionId)
            If oErr.getNoOfErr > 0 Then GoTo err_print_filter

            bAssignedTo = oXml.getXMLParams(oErr, "SectionParams", "Prop_AssignedTo", "", sectionId)
            If oErr.getNoOfErr > 0 Then GoTo err_print_filter
        End If

        lRootId = 0

        lFilterID = oXml.getXMLParams(oErr, "SectionParams", "filterID", "", sectionId)
        If oErr.getNoOfErr > 0 Then GoTo err_print_filter

        lVersion = oXml.getXMLParams(oErr, "SectionParams", "ViewVersion", "", sectionId)
        If oErr.getNoOfErr > 0 Then GoTo err_print_filter

        lProjectID = oXml.getXMLParams(oErr, "SectionParams", "projectID", "", sectionId)
        If oErr.getNoOfErr > 0 Then GoTo err_print_filter

        lSolutionID = oXml.getXMLParams(oErr, "SectionParams", "solutionID", "", sectionId)
        If oErr.getNoOfErr > 0 Then GoTo err_print_filter


        ' The root id is fixed at 0 and the fifth argument is an empty string for every filter
        ' section.
        rsFilter = oMain.Get_By_Filter(lRootId, lFilterID, lVersion, lProjectID, sd, lSolutionID)
        If oErr.getNoOfErr > 0 Then GoTo err_print_filter

        ' The comma-separated type list becomes a Collection, which build_obj_type_filter then
        ' turns into an ADO Filter expression.
        objECol = get_list_values(oErr, itemsListToPrint, ",")
        If oErr.getNoOfErr > 0 Then GoTo err_print_filter

        tmpdd = build_obj_type_filter(oErr, objECol)
        If oErr.getNoOfErr > 0 Then GoTo err_print_filter

        ' Setting Filter narrows the recordset in place, so RecordCount, MoveFirst and EOF below
        ' see only the matching rows.
        rsFilter.Filter = (tmpdd)

        index = 1
        ' MoveFirst runs only when rows exist; on an empty result EOF is already true and the loop
        ' is skipped.
        If rsFilter.RecordCount > 0 Then rsFilter.MoveFirst()

        Do While Not rsFilter.EOF
            ' Only "html" documents get a "section.row. " prefix. For example, section 2, row 3
            ' gives "2.3. ". In "word" documents org stays "", and the link text is the bare name.
            If docType = "html" Then
                org = CStr(sectionId) & "." & CStr(index) & ". "
            End If

            Select Case docType
                Case "word"
                    ' The prefixed name is HTML-encoded both as the anchor target and as the link
                    ' text, so names with quotes or angle brackets cannot break the markup.
                    DocHTMLIndex = DocHTMLIndex & "    <li><span>" & org & "</span> <a href=""#" & System.Net.WebUtility.HtmlEncode(org & "" & rsFilter.Fields.Item("obj_name").Value) & """>" & System.Net.WebUtility.HtmlEncode(org & "" & rsFilter.Fields.Item("obj_name").Value) & "</a><br /></li>" & vbCrLf
                Case "html"
                    DocHTMLIndex = DocHTMLIndex & "    <li><a href=""#" & System.Net.WebUtility.HtmlEncode(org & "" & rsFilter.Fields.Item("obj_name").Value) & """>" & System.Net.WebUtility.HtmlEncode(org & "" & rsFilter.Fields.Item("obj_name").Value) & "</a><br /></li>" & vbCrLf
            End Select

            If Preview = False Then
                writeHTML(tmp, , objHTMLConst.paragraph)
            End If

            rsFilter.MoveNext()
            ' index is a Short, so a filter returning more than 32767 rows would overflow it.
            index = index + 1
        Loop

err_print_filter:

        If Err.Number <> 0 Or oErr.getNoOfErr > 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number

            If Err.Number <> 1 And Err.Number <> 0 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString & ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If

            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "print_filter"
            oErr.UserDesc = Trace & ", note:Failed to print filter: " & filter_name
            oErr.Time = VB.Now
            oErr.Push()
        End If

        oMain = Nothing
        rsFilter = Nothing
        orgList = Nothing

        Return Nothing
    End Function

    ''' <summary>
    ''' Builds an ADO Filter string by joining each trimmed type with "or". For example, the items "
    ''' Req" and "Bug" give "obj_type='Req' or obj_type='Bug' ". An empty collection gives "".
    ''' </summary>
    Private Function build_obj_type_filter(ByRef oErr As InfraStructure.cErr, ByRef itemTypeCol As Collection) As String
        On Error GoTo err_build_obj_type_filter

        Dim objFilter As String = ""
        Dim index As Short
        Dim i, k As Short
        Dim tmp As String

        For k = 1 To itemTypeCol.Count
            tmp = Trim(itemTypeCol(k))

            ' The loop stops as soon as oErr holds any entry, so a partial expression may be
            ' returned.
            If oErr.getNoOfErr > 0 Then Exit For
            objFilter = objFilter & "obj_type='" & tmp & "' "
            If k < itemTypeCol.Count Then
                objFilter = objFilter & "or "

            End If
        Next k

err_build_obj_type_filter:

        If Err.Number <> 0 Or oErr.getNoOfErr > 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number

            If Err.Number <> 1 And Err.Number <> 0 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString & ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If

            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "build_obj_type_filter"
            oErr.UserDesc = Trace & ", note:Failed in build filter"
            oErr.Time = VB.Now
            oErr.Push()
        End If

        ' Assigned after the error block, so the caller gets whatever was built even when an error
        ' was logged.
        build_obj_type_filter = objFilter

    End Function

    ''' <summary>
    ''' Looks up the user row for UserID and returns its user_preview text, also storing user_name
    ''' in strUserName. A missing row, or a null or empty user_preview, returns "" and logs error
    ''' code 1.
    ''' </summary>
    Public Function GetFromDBXML(ByRef oErr As InfraStructure.cErr, ByVal UserID As Integer) As String
        On Error GoTo Err_Renamed
        Dim Restult As String
        Dim rs As New ADODB.Recordset
        Dim sSql As String

        Restult = ""
        sSql = "SELECT * FROM users WHERE ID=" & UserID
        With rs
            ' A client-side cursor gives an accurate RecordCount and lets the recordset be
            ' detached from the connection right after opening.
            .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            If oConn.State = ADODB.ObjectStateEnum.adStateClosed Then
                oConn.Open()
            End If

            .Open(sSql, oConn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockBatchOptimistic)
            rs.ActiveConnection = Nothing
            ' Err.Number set by hand does not raise, so the code falls through to the handler with
            ' the not-found message.
            If .RecordCount = 0 Then
                Err.Description = "Not Found data in user (Id=" & UserID & ")"
                Err.Number = 1
            Else
                If IsDBNull(.Fields.Item("user_preview").Value) Then
                    Err.Number = 1
                    Err.Description = "User not found!"
                ElseIf Len(.Fields.Item("user_preview").Value) < 1 Then
                    Err.Number = 1
                    Err.Description = "User not found!"
                Else
                    strUserName = .Fields.Item("user_name").Value
                    Restult = .Fields.Item("user_preview").Value
                End If
            End If
        End With
Err_Renamed:

        If Err.Number <> 0 Or oErr.getNoOfErr > 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number

            If Err.Number <> 1 And Err.Number <> 0 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString & ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If


            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "GetFromDBXML"
            oErr.UserDesc = Trace
            oErr.Time = VB.Now
            oErr.Push()
        End If

        rs = Nothing
        With oConn
            ' The shared connection is closed on every exit, whether or not it was open before
            ' this call.
            If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
        End With

        Return Restult

    End Function

    ''' <summary>
    ''' Converts RTF descriptions to HTML and expands every unquoted "&lt;a name=FILTER_...&gt;"
    ''' anchor. Each anchor becomes its filter name, a line break, the HTML from GetHTMLFilter and
    ''' another line break. The quoted form is handled by Set_Description_Filters_From_Word_AddIn.
    ''' On Error Resume Next means a failing step is skipped and the loop carries on with whatever
    ''' values it has.
    ''' </summary>
    Private Function Set_Description_Filters(ByRef oErr As InfraStructure.cErr, ByVal sDescription As String, ByVal lVerView As Integer, Optional ByVal bInitApp As Boolean = True) As String
        On Error Resume Next
        Dim lPoss As Long = 1
        Dim lOPenPos As Long
        Dim lClosePos As Long
        Dim lStartFilterName As Long
        Dim lEndFilterName As Long
        Dim lLenStr As Long
        Dim sFilterName As String
        Dim sHyperObjID As String
        Dim lObjID As Long
        Dim oGFunctions As New gFunctions
        Dim sStrFilter As String
        Dim lLenFilter As Long
        Dim oRTF2HTML As New cRTF2HTML
        Dim sTmp As String
        sTmp = sDescription

        ' Only text beginning with "{\rtf" is treated as RTF; any other text is searched as it is.
        If Left(sTmp, 5) = "{\rtf" Then
            sTmp = oRTF2HTML.rtf2html3(sTmp, "+CR")
        End If

        Do
            ' "<a name=FILTER_" is 15 characters long, so the object id starts at lPoss + 15 and
            ' ends before the next underscore. For example, "<a name=FILTER_42_x>Filter: Open</a>"
            ' gives id "42" and filter name "Open".
            lPoss = InStr(lPoss, sTmp, "<a name=FILTER_", vbTextCompare)
            If lPoss > 0 Then
                lOPenPos = InStr(lPoss + 16, sTmp, "_", vbTextCompare)
                sHyperObjID = Mid(sTmp, lPoss + 15, lOPenPos - lPoss - 15)
                lClosePos = InStr(lPoss + 16, sTmp, "</a>", vbTextCompare)
                ' The filter name is the text between the last ">Filter: " before the closing
                ' "</a>" and that closing tag; 9 is the length of ">Filter: ".
                lStartFilterName = InStrRev(sTmp, ">Filter: ", lClosePos, vbTextCompare)
                sFilterName = Mid(sTmp, lStartFilterName + 9, lClosePos - lStartFilterName - 9)
                lObjID = Get_Object_ID(oErr, sHyperObjID)

                sStrFilter = oGFunctions.GetHTMLFilter(lObjID, lVerView, bInitApp)
                lLenFilter = Len(sStrFilter)
                ' The whole anchor, up to and including its "</a>", is replaced. The next search
                ' then starts lLenFilter + 10 characters after the old anchor start.
                sTmp = VB.Left(sTmp, lPoss - 1) & sFilterName & vbCrLf & sStrFilter & vbCrLf & Mid(sTmp, lClosePos + 4)
                lPoss = lPoss + lLenFilter + 10
            End If
        Loop Until lPoss <= 0

        sTmp = Set_Description_Filters_From_Word_AddIn(oErr, sTmp, lVerView, bInitApp)

        oGFunctions = Nothing
        oRTF2HTML = Nothing
        Set_Description_Filters = sTmp

    End Function

    ''' <summary>
    ''' Handles the quoted form "&lt;a name="FILTER_", which is 16 characters long. Here the filter
    ''' name ends at the first "&lt;/" after "&gt;Filter: ", while the replaced text still runs to
    ''' the next "&lt;/a&gt;". For example, &lt;a name="FILTER_7_x"&gt;&lt;span&gt;Filter:
    ''' Open&lt;/span&gt;&lt;/a&gt; gives id "7" and name "Open", and the whole anchor is replaced.
    ''' </summary>
    Private Function Set_Description_Filters_From_Word_AddIn(ByRef oErr As InfraStructure.cErr, ByVal sDescription As String, ByVal lVerView As Integer, ByVal bInitApp As Boolean) As String
        On Error Resume Next
        Dim lPoss As Long = 1
        Dim lOPenPos As Long
        Dim lClosePos As Long
        Dim lStartFilterName As Long
        Dim lEndFilterName As Long
        Dim lLenStr As Long
        Dim sFilterName As String
        Dim sHyperObjID As String
        Dim lObjID As Long
        Dim oGFunctions As New gFunctions
        Dim sStrFilter As String
        Dim lLenFilter As Long
        Dim sTmp As String
        sTmp = sDescription

        Do
            lPoss = InStr(lPoss, sTmp, "<a name=""FILTER_", vbTextCompare)
            If lPoss > 0 Then
                lOPenPos = InStr(lPoss + 17, sTmp, "_", vbTextCompare)
                sHyperObjID = Mid(sTmp, lPoss + 16, lOPenPos - lPoss - 16)
                lStartFilterName = InStr(lOPenPos, sTmp, ">Filter: ", vbTextCompare)
                lClosePos = InStr(lStartFilterName + 9, sTmp, "</", vbTextCompare)
                sFilterName = Mid(sTmp, lStartFilterName + 9, lClosePos - lStartFilterName - 9)
                lObjID = Get_Object_ID(oErr, sHyperObjID)
                sStrFilter = oGFunctions.GetHTMLFilter(lObjID, lVerView, bInitApp)
                lLenFilter = Len(sStrFilter)
                ' The closing position is searched again for "</a>", because the first search
                ' stopped at the inner "</" that ends the filter name.
                lClosePos = InStr(lStartFilterName + 9, sTmp, "</a>", vbTextCompare)
                sTmp = VB.Left(sTmp, lPoss - 1) & sFilterName & vbCrLf & sStrFilter & vbCrLf & Mid(sTmp, lClosePos + 4)
                lPoss = lPoss + lLenFilter + 10
            End If
        Loop Until lPoss <= 0

        oGFunctions = Nothing
        Set_Description_Filters_From_Word_AddIn = sTmp

    End Function

End Class
