''' <summary>
''' A dialog that fetches a hierarchy from the QPack web service, shows it in trvItems and, on
''' confirmation, writes the digits of the chosen node's element name into a caller-supplied text
''' box. GetTree saves its request parameters, joins the returned lines and passes them to buildXML,
''' which turns depth-numbered lines into nested XML elements; AddTreeViewChildNodes then mirrors
''' that XML into tree nodes. m_LstChecked links AfterSelect and AddTreeViewChildNodes: it holds the
''' last selected node's tag so a rebuild re-checks and reselects it. F5 and the refresh button call
''' GetTree again with the saved parameters. TextBoxObject must be set before OK or Close runs,
''' because both focus it.
''' </summary>
Public Class frmTree

    ''' <summary>
    ''' Late-bound target: cmdOK sets its Text and both OK and Close call its Focus.
    ''' </summary>
    Public TextBoxObject As Object
    Public objNotify As ToolTip
    Private sLastPos As String
    Private m_userName, m_userPWD As String
    ''' <summary>
    ''' Arguments of the last GetTree call, kept so a refresh can repeat the same request.
    ''' </summary>
    Private m_verID, m_ObjID, m_iLevelDep, m_Entety As Long

    ''' <summary>
    ''' Validates the service reply, then rebuilds the tree from scratch. Each status change is
    ''' followed by DoEvents so the label repaints during the blocking service call. Errors are
    ''' shown in the status label and rethrown to the caller.
    ''' </summary>
    Public Function GetTree(ByVal userName As String, ByVal userPWD As String, ByVal verID As Long, ByVal ObjID As Long, ByVal iLevelDep As Long, ByVal Entety As Long) As String

        Try
            Me.StatusLabel.Text = "Building Tree 0product..."
            Application.DoEvents()

            m_userName = userName
            m_userPWD = userPWD
            m_verID = verID
            m_ObjID = ObjID
            m_iLevelDep = iLevelDep
            m_Entety = Entety

            Dim paths As String
            Dim path As String()
            Dim xDoc As New System.Xml.XmlDocument

            trvItems.Visible = False
            Application.DoEvents()

            Dim lstTrvTree As New List(Of QPackServ.Tree)

            Me.StatusLabel.Text = "Loading data from server"
            Application.DoEvents()
            ' call to the webservice for build the tree
            lstTrvTree.AddRange(frmToolbar._objQPackWebService.GetTree(userName, userPWD, verID, ObjID, iLevelDep, Entety))

            ' An empty reply is treated as a failed request rather than an empty tree.
            If lstTrvTree.Count = 0 Then Throw New Exception("unable to resolve server request in " & frmToolbar._objQPackWebService.Url)
            ' The error flag is read only from the first returned item.
            If lstTrvTree(0).ErrorStatus = -1 Then Throw CreateErrorException(lstTrvTree(0).ErrorInfo, lstTrvTree(0).ErrorTrace)

            trvItems.Nodes.Clear()

            ' Each line is prefixed with the separator, so the split's first element is empty;
            ' buildXML skips empty entries.
            paths = ""
            For i As Integer = 0 To lstTrvTree.Count - 1
                paths = paths & "<<<" & lstTrvTree(i).Line
            Next
            path = Split(paths, "<<<")

            Me.StatusLabel.Text = "Reading data from the server..."
            Application.DoEvents()
            xDoc = buildXML(path)
            Me.StatusLabel.Text = "Building QPack Product Tree..."
            Application.DoEvents()
            AddTreeViewChildNodes(trvItems.Nodes, xDoc.DocumentElement)
            ' The first root node is opened after building, so its direct children are visible.
            If Not trvItems.Nodes(0).IsExpanded Then trvItems.Nodes(0).Expand()
            Me.StatusLabel.Text = "Ready."
            Application.DoEvents()
            Exit Function
        Catch ex As Exception
            StatusLabel.Text = ex.Message
            Throw ex
        Finally
            ' Runs on both success and failure, so the tree is never left hidden.
            trvItems.Visible = True
            trvItems.Focus()
        End Try

    End Function

    ''' <summary>
    ''' Each entry is split on the marker into: depth, element name, and three values stored as the
    ''' element text joined by "|SP|". Element names must be valid XML names, or CreateElement
    ''' throws.
    ''' </summary>
    Private Function buildXML(ByVal str() As String) As Xml.XmlDocument
        Dim intLoop As Integer
        Dim lastIndex As Long
        Dim sParentPath As String = ""
        Dim bFound As Boolean = False

        Try
            Dim sItem As String()
            Dim xDoc As New Xml.XmlDocument
            Dim docElement As Xml.XmlNode
            Dim xE1 As Xml.XmlNode
            Dim sPath As String = ""

            For intLoop = 0 To UBound(str)

                If str(intLoop) = "" Then
                    'nothing
                Else
                    sItem = Split(str(intLoop), "\Split-.-Here\")
                    If Not bFound Then
                        ' The first non-empty line becomes the document root, and its depth is
                        ' taken as 1 whatever its own field says.
                        xDoc.LoadXml("<" & sItem(1) & "></" & sItem(1) & ">")
                        docElement = xDoc.SelectSingleNode(sItem(1))

                        docElement.InnerText = sItem(2) & "|SP|" & sItem(3) & "|SP|" & sItem(4)
                        bFound = True
                        lastIndex = 1
                        sPath = sItem(1)
                        GoTo Looping
                    End If

                    ' The depth field is a string, implicitly converted to a number for these
                    ' comparisons.
                    If sItem(0) > lastIndex Then
                        ' sParentPath holds the slash-joined path of the current line's parent.
                        ' A deeper line always becomes a child of the previous line, however
                        ' many levels it jumps.
                        sParentPath = IIf(sParentPath <> "", sParentPath & "/", "") & sPath

                        ' Example: root A (depth 1), then B at depth 2: sParentPath becomes "A"
                        ' and B goes under A. Then C at depth 3: sParentPath becomes "A/B".
                        xE1 = xDoc.CreateElement(sItem(1))
                        xE1.InnerText = sItem(2) & "|SP|" & sItem(3) & "|SP|" & sItem(4)

                        docElement = xDoc.SelectSingleNode(sParentPath)
                        docElement.AppendChild(xE1)

                        sPath = sItem(1)
                        lastIndex = sItem(0)

                    ElseIf sItem(0) < lastIndex Then
                        Dim tmpStr() As String = Split(sParentPath, "/")
                        sParentPath = ""
                        ' Keeps the first depth-1 segments. Example: sParentPath "A/B/C" with a
                        ' depth-2 line keeps "A", so the line is added under A.
                        For i As Double = 0 To sItem(0) - 2
                            sParentPath = IIf(sParentPath <> "", sParentPath & "/", "") & tmpStr(i)
                        Next

                        xE1 = xDoc.CreateElement(sItem(1))
                        xE1.InnerText = sItem(2) & "|SP|" & sItem(3) & "|SP|" & sItem(4)

                        docElement = xDoc.SelectSingleNode(sParentPath)

                        docElement.AppendChild(xE1)
                        sPath = sItem(1)
                        lastIndex = sItem(0)

                    ElseIf sItem(0) = lastIndex Then

                        ' A line at the same depth is a sibling of the previous line, so it goes
                        ' under the unchanged sParentPath.
                        xE1 = xDoc.CreateElement(sItem(1))
                        xE1.InnerText = sItem(2) & "|SP|" & sItem(3) & "|SP|" & sItem(4)

                        docElement = xDoc.SelectSingleNode(sParentPath)
                        docElement.AppendChild(xE1)

                        lastIndex = sItem(0)
                        sPath = sItem(1)

                    End If
                End If
Looping:    Next
            Return xDoc
        Catch ex As Exception
            With ex
                ' Adds the failing index, its line, the last depth and the parent path to Source
                ' before rethrowing.
                .Source &= vbCrLf & "Fail on index " & intLoop & ", in the process line: " & str(intLoop) & ". last index was: " & lastIndex & "." & vbCrLf & "Access to path on tree: " & sParentPath
            End With

            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Recursive walk in which each element's text node creates the tree node, and the element's
    ''' child elements are added beneath that node. On Error Resume Next lets the walk continue past
    ''' a bad line.
    ''' </summary>
    Private Sub AddTreeViewChildNodes(ByVal parent_nodes As TreeNodeCollection, ByVal xml_node As System.Xml.XmlNode)
        On Error Resume Next
        Dim NewNode As TreeNode
        Dim sPros As String()

        Dim xChildren As System.Xml.XmlNode
        For Each xChildren In xml_node.ChildNodes
            ' Only text nodes carry a Value. Elements return Nothing, which VB compares equal to
            ' "", so they create no tree node.
            If xChildren.Value <> "" Then

                sPros = Split(xChildren.Value, "|SP|")

                NewNode = parent_nodes.Add(sPros(0))
                ' The tag is "elementName-third value"; cmdOK and AfterSelect split it on "-".
                NewNode.Tag = xChildren.ParentNode.Name & "-" & sPros(2)

                ' The second value is a 1-based image number, shifted to the 0-based image list
                ' index.
                NewNode.ImageIndex = sPros(1) - 1
                NewNode.SelectedImageIndex = sPros(1) - 1

                ' Re-checks the node that was selected before a rebuild.
                If NewNode.Tag.ToString = m_LstChecked Then NewNode.Checked = True

            End If
            ' For an element child, NewNode still holds the node built from the preceding text
            ' sibling, which is the parent's own text. That is how child elements land under their
            ' parent's tree node.
            AddTreeViewChildNodes(NewNode.Nodes, xChildren)

            If m_LstChecked = NewNode.Tag Then
                NewNode.EnsureVisible()
                trvItems.SelectedNode = NewNode
            End If
        Next
    End Sub

    ''' <summary>
    ''' On Error Resume Next means a missing selection only skips the text update; the form still
    ''' hides.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        On Error Resume Next
        Dim str As String
        Dim sTagParts() As String = Split(trvItems.SelectedNode.Tag.ToString, "-")

        str = sTagParts(0)

        Dim sb As New Text.StringBuilder
        ' Keeps digits only. Example: tag "X12-3" gives part "X12" and text "12".
        For i As Integer = 0 To str.Length - 1
            If Char.IsNumber(str.Chars(i)) Then
                sb.Append(str.Chars(i))
            End If
        Next
        TextBoxObject.Text = sb.ToString()

        Err.Clear()

        Me.Hide()
        TextBoxObject.Focus()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Hide()
        TextBoxObject.Focus()
    End Sub


    ''' <summary>
    ''' Only leaf nodes confirm on double-click, so double-clicking a parent keeps its default
    ''' expand/collapse.
    ''' </summary>
    Private Sub trvItems_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles trvItems.DoubleClick
        If trvItems.SelectedNode.Nodes.Count > 0 Then
            'nothing
        Else
            cmdOK_Click(sender, e)
        End If
    End Sub

    Private Sub trvItems_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles trvItems.KeyDown
        If e.KeyValue = Keys.F5 Then
            cmdRefr_Click(sender, e)
        End If
    End Sub

    Private Sub trvItems_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles trvItems.KeyPress

        ' A key press on a collapsed parent only expands it, so Esc or Enter takes effect only
        ' once the node is open or is a leaf.
        If trvItems.SelectedNode.Nodes.Count > 0 Then
            If Not trvItems.SelectedNode.IsExpanded Then
                trvItems.SelectedNode.Expand()
                Exit Sub
            End If
        End If

        If e.KeyChar = Chr(27) Then
            cmdClose_Click(sender, e)

        ElseIf e.KeyChar = Chr(13) Then
            cmdOK_Click(sender, e)

        End If

    End Sub

    Private Sub cmdCollapse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCollapse.Click
        expandCollapseAllTreeviewNodes(trvItems.Nodes, False)

    End Sub

    Private Sub cmdExpand_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdExpand.Click
        expandCollapseAllTreeviewNodes(trvItems.Nodes, True)

    End Sub

    ''' <summary>
    ''' Repeats the last GetTree request with the saved fields. Failures are reported through
    ''' AddErrorHandlerWithTip instead of being rethrown.
    ''' </summary>
    Private Sub cmdRefr_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRefr.Click

        Dim intVerID, intObjID As Integer
        Dim intEnty As Long
        intVerID = 0
        intObjID = 0
        Dim sFailMessage As String = ""

        intEnty = 5
        Try
            sFailMessage = "Fail to insert this items: verID=" & intVerID & ", objID=" & intObjID & ", Enty=" & intEnty

            GetTree(m_userName, m_userPWD, m_verID, m_ObjID, m_iLevelDep, m_Entety)

        Catch ex As Exception
            AddErrorHandlerWithTip(Me, sFailMessage, "QPack Tree", ToolTipIcon.Error, 10000, ex)

        End Try
    End Sub

    ''' <summary>
    ''' Calling EnsureVisible on every node expands all of its ancestors, so the whole tree opens.
    ''' Collapse(True) also collapses descendants.
    ''' </summary>
    Private Sub expandCollapseAllTreeviewNodes(ByVal nodes As TreeNodeCollection, ByVal expand As Boolean)
        For Each tn As TreeNode In nodes
            If expand Then
                ' Expand nodes:
                tn.EnsureVisible()
                expandCollapseAllTreeviewNodes(tn.Nodes, expand)
            Else
                ' Collapse all
                tn.Collapse(True)
                expandCollapseAllTreeviewNodes(tn.Nodes, expand)
            End If
        Next

        ' Process events while busy
        Application.DoEvents()
    End Sub

    Private Sub trvItems_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvItems.AfterSelect
        On Error Resume Next
        ' Saving the tag here lets AddTreeViewChildNodes restore this selection after a refresh.
        m_LstChecked = trvItems.SelectedNode.Tag.ToString
        Dim Msg() As String = Split(trvItems.SelectedNode.Tag.ToString, "-")
        ' The second tag part is the third line value that AddTreeViewChildNodes appended; it is
        ' shown as the version.
        StatusLabel.Text = Msg(0) & ", on version: " & Msg(1)

        cmdOK.Enabled = True
    End Sub

End Class
