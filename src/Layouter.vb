''' <summary>
''' Arranges the tree under the selected element and keeps the prior positions of the last arranged
''' elements for one undo.
''' </summary>
Public Class Layouter
    Private _checkedIDs As String
    Private _diagramObjectBuffer As Collection
    Private _diagramLinkBuffer As Collection
    Private _undoBuffer As Collection
    Private _layoutObjects As Collection

    ' Constructor
    Public Sub New()
        ' Created here so IsUndoable and UndoLayout work before any layout has run.
        _undoBuffer = New Collection
    End Sub

    ' Remove the buffer store of the previous layout result
    Public Sub Clear()
        _undoBuffer.Clear()
    End Sub

    ' Layout baseon the selected event.
    Public Sub AutoLayout()
        ' Get current diagram
        Dim curDiagram As EA.Diagram = g_rep.GetCurrentDiagram()

        If curDiagram Is Nothing Then
            Exit Sub
        ElseIf curDiagram.SelectedObjects.Count <> 1 Then
            ' Must only have one object which is selected as the root of tree
            MsgBox(My.Resources.MSG_SELECTTARGETOBJECT, vbOKOnly, My.Resources.TITLE_MESSAGEBOX)
            Exit Sub
        End If

        ' Saves pending edits first so the positions read below match what the user sees.
        g_rep.SaveDiagram(curDiagram.DiagramID)

        ' Load tree of object, start from selected object
        _checkedIDs = ","

        ' Buffer cache on diagram objects
        _diagramObjectBuffer = New Collection
        For Each cur As EA.DiagramObject In curDiagram.DiagramObjects
            ' Keyed by element ID; Collection.Add throws on a duplicate key, so an element shown
            ' twice on the diagram raises an error here.
            _diagramObjectBuffer.Add(cur, CStr(cur.ElementID))
        Next
        ' Buffer cache on diagram links
        _diagramLinkBuffer = New Collection
        For Each cur As EA.DiagramLink In curDiagram.DiagramLinks
            _diagramLinkBuffer.Add(cur, CStr(cur.ConnectorID))
        Next

        ' The collection of objects need to be layout
        _layoutObjects = New Collection

        Dim rootObject As MyDiagramObject = New MyDiagramObject
        rootObject.Copy(CType(curDiagram.SelectedObjects.GetAt(0), EA.DiagramObject))
        _layoutObjects.Add(rootObject, CStr(rootObject.elementID))
        ' Create the tree structure for layout
        If Me.CreateTree(rootObject) = False Then
            ' Found circulation of tree
            Exit Sub
        End If

        ' Calcualte the width each child need
        Me.CalculateWidth(rootObject)

        ' Move the tree to the middle so we can take more room
        Dim treeLeft As Long = (rootObject.left + rootObject.right) \ 2 - rootObject.requiredWidth \ 2
        If treeLeft < 0 Then
            MsgBox(My.Resources.MSG_NOSPACE_1 + ControlChars.NewLine + My.Resources.MSG_NOSPACE_2 + ControlChars.NewLine + String.Format(My.Resources.MSG_NOSPACE_3, CStr(-treeLeft)), vbOKOnly, My.Resources.TITLE_MESSAGEBOX)
            ' Nothing has moved and the undo buffer is untouched, so the previous undo stays
            ' available.
            Me.ClearInternalCache()
            Exit Sub
        End If

        ' We are ready to do the layout, init the undobuffer and save current pos info
        _undoBuffer = New Collection
        ' Must run before UpdatePos, which overwrites the positions held in _layoutObjects.
        Me.BufferCopy()

        Me.UpdatePos(rootObject)

        ' Closing and reopening makes the diagram show the written positions.
        g_rep.CloseDiagram(curDiagram.DiagramID)
        g_rep.OpenDiagram(curDiagram.DiagramID)

        MsgBox(My.Resources.MSG_LAYOUTFINISHED, vbOKOnly, My.Resources.TITLE_MESSAGEBOX)
        Me.ClearInternalCache()
    End Sub

    Private Sub ClearInternalCache()
        _layoutObjects.Clear()
        _layoutObjects = Nothing
        _diagramObjectBuffer.Clear()
        _diagramObjectBuffer = Nothing
        _diagramLinkBuffer.Clear()
        _diagramLinkBuffer = Nothing
    End Sub

    ' Create Tree based on loop, to layout the object.
    Private Function CreateTree(ByRef parent As MyDiagramObject) As Boolean
        Dim objID As Long

        Dim elem As EA.Element = g_rep.GetElementByID(CInt(parent.elementID))
        parent.type = elem.Stereotype

        ' Check the tree
        If InStr(_checkedIDs, "," + CStr(elem.ElementID) + ",") <> 0 Then
            MsgBox(My.Resources.MSG_FOUNDCIRCULATION + elem.Name, vbCritical, My.Resources.TITLE_MESSAGEBOX)
            Return False
        End If

        _checkedIDs = _checkedIDs + CStr(elem.ElementID) + ","

        For Each conn As EA.Connector In elem.Connectors
            ' Find the next layer of child
            objID = 0

            ' Ordinary connectors are followed from supplier to client; condition connectors are
            ' followed the other way, and only from an INHIBITgate.
            If conn.SupplierID = elem.ElementID And conn.Stereotype <> "ConditionConnector" Then
                objID = conn.ClientID
            ElseIf conn.ClientID = elem.ElementID And conn.Stereotype = "ConditionConnector" And parent.type = "INHIBITgate" Then
                objID = conn.SupplierID
            End If

            ' An objID of 0 means no child was found on this connector.
            If objID = 0 Then
                ' Only flow target object need layout
                GoTo NextConnect_Point
            End If

            ' Must layout objects which are visble on diagram
            If _diagramObjectBuffer.Contains(CStr(objID)) = False Then
                GoTo NextConnect_Point
            End If

            ' Get diagram object from the buffer
            Dim dgmObj As EA.DiagramObject = _diagramObjectBuffer(CStr(objID))
            If dgmObj Is Nothing Then
                GoTo NextConnect_Point
            End If

            Dim child As MyDiagramObject
            child = parent.AddChild(objID)

            child.Copy(dgmObj)

            ' Assign the connector ID
            If conn.Stereotype <> "ConditionConnector" Then
                child.connectorID = conn.ConnectorID
            End If

            ' Loop the tree
            If Me.CreateTree(child) = False Then
                Return False
            End If
            ' Added after the check above, so a cycle is reported rather than failing as a duplicate key.
            _layoutObjects.Add(child, CStr(objID))


NextConnect_Point:

        Next
        Return True
    End Function

    ' Calculate the width need.
    Private Sub CalculateWidth(ByRef obj As MyDiagramObject)
        Dim totalWidth As Integer = 0
        Dim Child As MyDiagramObject
        If obj.children.Count = 0 Then
            ' this item is the leaf, then the width it needs is the width of the objecct + 30
            obj.requiredWidth = obj.right - obj.left + 30
            Exit Sub
        End If

        ' Loop each child to calculate the one it needs.

        For Each childID As Long In obj.children
            If _layoutObjects.Contains(CStr(childID)) = False Then
                GoTo NextConnect_Point
            End If

            Child = _layoutObjects(CStr(childID))

            If Child IsNot Nothing Then
                Me.CalculateWidth(Child)
            End If
            totalWidth = totalWidth + Child.requiredWidth

            ' A condition sits beside its gate, so it takes 20 more on top of its own width.
            If Child.type = "condition" Then
                totalWidth = totalWidth + 20
            End If


NextConnect_Point:
        Next

        obj.requiredWidth = totalWidth
    End Sub

    ' Based on the width information, calulate the pos info.
    Private Sub UpdatePos(ByRef parent As MyDiagramObject)
        If parent.children.Count = 0 Then Exit Sub
        ' Wounderful Layout

        ' Now we lay out the graphic.

        ' First, calculate the starting x bound of the child.
        Dim total As Integer = parent.children.Count
        Dim i As Integer
        Dim c As MyDiagramObject
        For i = 1 To parent.children.Count
            c = _layoutObjects(CStr(parent.children(i)))
            If c.type = "condition" Then
                total = total - 1
            End If
        Next

        Dim left As Long
        Dim dif As Long

        If total = 1 Then
            ' Only has one child, then center it
            left = (parent.left + parent.right) \ 2
            dif = 0
        Else
            ' Has more than one child, lay them symetochally
            left = (parent.right + parent.left) \ 2 - (parent.requiredWidth - 130) \ 2
            ' Keeps the first child's centre at x 65 or more.
            If left < 65 Then
                left = 65
            End If
            dif = (parent.requiredWidth - 130) \ (total - 1)
        End If

        Dim cur As MyDiagramObject
        Dim height As Long
        Dim width As Long
        Dim curOffset As Long = 1
        For i = 1 To parent.children.Count
            cur = _layoutObjects(CStr(parent.children(i)))

            ' Condition is layout in the right of this obect, as it is the
            ' condition of this item 
            If cur.type = "condition" Then
                ' The move keeps the size.
                width = cur.right - cur.left
                ' Placed 60 right of the parent and centred on its height.
                cur.left = parent.right + 60
                cur.right = cur.left + width

                height = cur.bottom - cur.top
                cur.top = (parent.bottom + parent.top) \ 2 - height \ 2
                cur.bottom = cur.top + height
            Else
                ' Update the location of this object
                width = cur.right - cur.left
                cur.left = left + dif * (curOffset - 1) - width \ 2
                cur.right = cur.left + width

                height = cur.bottom - cur.top
                ' Each row's top is 80 from the parent's bottom edge.
                cur.top = parent.bottom - 80
                cur.bottom = cur.top + height


                ' Move the current pointer to the next child
                curOffset = curOffset + 1
            End If


            cur.UpdateDiagramObject(_diagramObjectBuffer(CStr(cur.elementID)))
            ' Then adjust the children object
            Me.UpdatePos(cur)

            ' Then update the connector line
            If cur.connectorID <> 0 Then
                Me.UpdateLinkPath(_diagramLinkBuffer(CStr(cur.connectorID)), parent, cur)
                Me.UpdateConnectorStyle(cur.connectorID)
            End If
        Next

        ' Done;

    End Sub

    Private Sub BufferCopy()
        Dim dgmObj As MyDiagramObject
        For Each dgmObj In _layoutObjects
            _undoBuffer.Add(dgmObj.Duplicate, CStr(dgmObj.elementID))
        Next

    End Sub

    Private Sub UpdateLinkPath(ByRef dgmLink As EA.DiagramLink, ByRef parent As MyDiagramObject, ByRef child As MyDiagramObject)

        Dim linkpath As String = ""

        ' First, calculate the path from child to next turning point.
        linkpath = linkpath & CInt((child.left + child.right) / 2) & ":" & parent.bottom - 50 & ";"
        ' Then, calculate the path from parent to the turning point, which is the same line as the
        '  path from the child to the next turning point
        linkpath = linkpath & CInt((parent.left + parent.right) / 2) & ":" & parent.bottom - 50 & ";"

        dgmLink.Path = linkpath
        dgmLink.Update()
    End Sub

    'Update the type Tree Vertical to Orthogonal Square
    Private Sub UpdateConnectorStyle(ByVal connectorID As Long)
        Dim curConnector As EA.Connector = g_rep.GetConnectorByID(CInt(connectorID))

        For Each curTaggedValue As EA.ConnectorTag In curConnector.TaggedValues
            If curTaggedValue.Name = "_linestyle" And curTaggedValue.Value = "treeV" Then
                ' This is the style
                curTaggedValue.Value = "orthogonalS"
                curTaggedValue.Update()
                Exit Sub
            End If
        Next
    End Sub

    ' Undo last layout
    Public Sub UndoLayout()
        ' Restores only elements held in the undo buffer; others keep their positions.
        Dim curDiagram As EA.Diagram = g_rep.GetCurrentDiagram()

        If curDiagram Is Nothing Then
            ' no diagram is selected? exist
            Exit Sub
        End If

        ' Warn user about this fact
        If MsgBox(My.Resources.MSG_CONFIRMUNDO_1 + ControlChars.NewLine + My.Resources.MSG_CONFIRMUNDO_2, vbYesNo, My.Resources.TITLE_MESSAGEBOX) = vbNo Then
            Exit Sub
        End If

        g_rep.SaveDiagram(curDiagram.DiagramID)

        For Each curObj As EA.DiagramObject In curDiagram.DiagramObjects
            ' look up the object in undobuff
            If _undoBuffer.Contains(CStr(curObj.ElementID)) = False Then
                GoTo Undo_Nextpoint
            End If
            Dim bufferedObj As MyDiagramObject = _undoBuffer(CStr(curObj.ElementID))

            With curObj
                .left = bufferedObj.left
                .right = bufferedObj.right
                .top = bufferedObj.top
                .bottom = bufferedObj.bottom
                .Update()
            End With
Undo_Nextpoint:

        Next

        g_rep.CloseDiagram(curDiagram.DiagramID)
        g_rep.OpenDiagram(curDiagram.DiagramID)

        MsgBox(My.Resources.MSG_LAYOUTFINISHED, vbOKOnly, My.Resources.TITLE_MESSAGEBOX)

        ' Clear the buffer
        _undoBuffer.Clear()
    End Sub

    ' If there is an undoable one.
    Public Function IsUndoable() As Boolean
        If _undoBuffer.Count = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

End Class
