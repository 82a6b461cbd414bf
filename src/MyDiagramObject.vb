''' <summary>
''' Holds a working copy of a diagram object's element ID and rectangle for layout, along with a
''' parent link, child IDs and the width the object needs. Copy reads coordinates from an
''' EA.DiagramObject, layout code changes them here, and UpdateDiagramObject writes them back and
''' saves.
''' </summary>
Public Class MyDiagramObject
    Public elementID As Long
    Public parentID As Long
    Public left As Integer '描写座標左
    Public right As Integer '描写座標右
    Public top As Integer   '描写座標上
    Public bottom As Integer '描写座標下
    Public requiredWidth As Integer 'レイアウト時自身に必要な幅
    Public type As String

    ''' <summary>
    ''' Holds element IDs only, added by AddChild, not MyDiagramObject instances.
    ''' </summary>
    Public children As New Collection
    Public connectorID As Long

    'このオブジェクトの子を追加
    Function AddChild(ByVal elemID As Long) As MyDiagramObject

        ' The new child is returned to the caller and not stored here; only its ID goes into
        ' children.
        Dim ch As New MyDiagramObject

        children.Add(elemID)

        ch.elementID = elemID
        ch.parentID = elementID

        Return ch

    End Function
    'EA.DiagramObjectのコピーを作成
    Sub Copy(ByRef dgmObj As EA.DiagramObject)
        ' Only the ID and the four coordinates are taken; the other fields keep their current
        ' values.
        With Me
            .elementID = dgmObj.ElementID
            .left = dgmObj.left
            .right = dgmObj.right
            .top = dgmObj.top
            .bottom = dgmObj.bottom

        End With
    End Sub
    'EA.DiagramObjectの座標情報を反映させる
    Sub UpdateDiagramObject(ByRef dgmObj As EA.DiagramObject)
        With dgmObj
            .left = Me.left
            .right = Me.right
            .top = Me.top
            .bottom = Me.bottom
        End With
        ' Without this call the new coordinates would stay only on the EA object and would not be
        ' saved.
        dgmObj.Update()

    End Sub
    '現在のオブジェクトをコピー
    Function Duplicate() As MyDiagramObject
        ' parentID, requiredWidth, type, children and connectorID are not copied and keep their
        ' defaults.
        Dim newObj As New MyDiagramObject
        With newObj
            .elementID = Me.elementID
            .left = Me.left
            .right = Me.right
            .top = Me.top
            .bottom = Me.bottom
        End With

        Return newObj
    End Function

End Class
