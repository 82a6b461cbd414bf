' Computes fault-tree probabilities for the event selected on the open diagram, working bottom-up
' from each event's NUMBER tagged value. CalculateProbability checks the diagram, the selection
' and the stereotype, resets the shared set of finished element IDs and starts the recursion.
' CalculateProbabilityRecursive finds a gate linked to the event, recurses into that gate's child
' events, and folds their results with CalculateOr or CalculateAnd. Intermediate events get their
' combined value through Update, while transfer events only pass the combined value upward.
Imports System.Windows.Forms
Imports System
Imports EA

''' <summary>
''' 確率を計算するクラス。
''' </summary>
''' <remarks></remarks>
Public Class Calculator

    ''' <summary>
    ''' 既に計算済みのTRANSFERイベントのIDを保持しておく。
    ''' </summary>
    ''' <remarks>
    ''' 複数の上位ゲートにつながる場合などで計算済みの確率を再計算しない。
    ''' </remarks>
    Private _alreadyCalculatedIDs As String

    ''' <summary>
    ''' 確率の計算をする親メソッドで、選択されたイベントの確率の子要素を計算した後、
    ''' その親要素について計算を始める。また子要素がある場合、その子要素は計算してから
    ''' 自身の計算を行う再帰呼び出しを行っている。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CalculateProbability()

        Dim diagram As EA.Diagram = g_rep.GetCurrentDiagram()

        If diagram Is Nothing Then
            MsgBox(My.Resources.MSG_OPENDIAGRAM, MsgBoxStyle.Exclamation, My.Resources.TITLE_MESSAGEBOX)
            Return
        End If

        If Not diagram.StyleEx.Contains(My.Resources.STRING_MDGTYPENAME) Then
            MsgBox(My.Resources.MSG_CANTUSEFEATURE, MsgBoxStyle.Exclamation, My.Resources.TITLE_MESSAGEBOX)
            Return
        End If

        ' Exactly one object must be selected, and its element becomes the top of the calculation.
        If diagram.SelectedObjects.Count <> 1 Then
            MsgBox(My.Resources.MSG_SELECTTARGETOBJECT, MsgBoxStyle.Exclamation, My.Resources.TITLE_MESSAGEBOX)
            Return
        End If

        Dim diagramobj As EA.DiagramObject = CType(diagram.SelectedObjects.GetAt(0), EA.DiagramObject)
        Dim elem As EA.Element = g_rep.GetElementByID(diagramobj.ElementID)

        If elem.Stereotype <> "event" Then
            MsgBox(My.Resources.MSG_TARGETTYPE, MsgBoxStyle.Exclamation, My.Resources.TITLE_MESSAGEBOX)
            Return
        End If

        ' Reset on each run so that events from an earlier calculation are not treated as done.
        ' The per-path list also starts out empty as ",".
        _alreadyCalculatedIDs = ","
        CalculateProbabilityRecursive(elem, ",")

        ' Shown even after the recursion has reported a circular reference or a missing value,
        ' because those cases only raise their own messages.
        MsgBox(My.Resources.MSG_COMPLETECALCULATE, MsgBoxStyle.Information, My.Resources.TITLE_MESSAGEBOX)

    End Sub

    ''' <summary>
    ''' 確率の計算をする子メソッドで、子要素がある場合、その子要素は計算してから
    ''' 自身の計算を行う再帰呼び出しを行っている。
    ''' </summary>
    ''' <param name="elem">確率を計算する対象のイベント</param>
    ''' <param name="checkIDs">イベントのTagged Valueが循環参照していないかチェックするためのID</param>
    ''' <returns>計算結果の確率</returns>
    ''' <remarks></remarks>
    Private Function CalculateProbabilityRecursive(ByRef elem As EA.Element, ByVal checkIDs As String) As Probability

        ' checkIDs holds only the IDs on the current path, because it is passed ByVal and extended
        ' below. For example, after visiting 5 and then 12 it is ",5,12,", so reaching 12 again
        ' finds ",12," while 2 would not match.
        If InStr(checkIDs, "," & elem.ElementID & ",") Then
            'checkIDsに自身のIDが含まれている場合、イベントのTagged Valueが循環参照しているため、エラーとする
            MsgBox(My.Resources.MSG_FOUNDCIRCULATION & elem.Name, MsgBoxStyle.Critical, My.Resources.TITLE_MESSAGEBOX)
            Return New Probability(Nothing, "")
        End If
        'checkIDsを蓄積する
        checkIDs = checkIDs & elem.ElementID & ","

        '対象のElementのTaggeValueのインスタンスを作る
        Dim taggedvalueNumber As EA.TaggedValue
        ' Read before validation, because the same tagged value is used again at the end to
        ' rebuild a leaf result.
        taggedvalueNumber = CType(elem.TaggedValues.GetByName("NUMBER"), EA.TaggedValue)


        'Tagged Valueが設定されていない場合は有効なインスタンスにならないので、設定されているかエラーチェックをする
        Dim retProbability As New Probability(taggedvalueNumber, elem.Name)
        If Not retProbability.IsValid() Then
            MsgBox(My.Resources.MSG_NOTSPECIFIEDPROBERBILITY & elem.Name, MsgBoxStyle.Information, My.Resources.TITLE_MESSAGEBOX)
            Return retProbability
        End If

        '既に計算できている場合は、計算しない
        '　計算できている場合はTRANSFERイベントで該当のイベントを引用している可能性が高いため、この記述が必須となる
        '　AndゲートやOrゲートの下に同じイベントが接続されている場合も、この部分で循環参照のチェックをしても問題ない
        If InStr(_alreadyCalculatedIDs, "," & elem.ElementID & ",") Then
            Return retProbability
        End If
        ' Recorded only after the value has proved valid, so events without a usable NUMBER are
        ' never marked as done.
        _alreadyCalculatedIDs = _alreadyCalculatedIDs & elem.ElementID & ","

        ' Cleared so that the children's results are folded in starting from an empty value.
        ' hasChild later tells whether any child was folded in.
        retProbability.Clear()
        Dim hasChild As Boolean = False

        Dim connector As EA.Connector
        ' このイベントの子要素があるか調べる
        For Each connector In elem.Connectors
            ' Only Connector or Connector2 links where this event is the supplier lead to a gate,
            ' and the gate is that link's client.
            If connector.Stereotype <> "Connector" And connector.Stereotype <> "Connector2" Then
                'Connector または Connector2でない場合は処理なし
            ElseIf connector.SupplierID <> elem.ElementID Then
                '接続の広い方ではない場合は処理なし
            Else
                ' 親要素の確認を行う
                Dim andOrOrGateElem As EA.Element
                andOrOrGateElem = g_rep.GetElementByID(connector.ClientID)
                If andOrOrGateElem.Stereotype <> "ANDgate" And andOrOrGateElem.Stereotype <> "INHIBITgate" And andOrOrGateElem.Stereotype <> "ORgate" Then
                    ' ANDゲート、INHIBITゲート、ORゲート以外は処理なし
                    Continue For
                Else
                    If andOrOrGateElem.Stereotype = "ORgate" Then
                        ' ORゲートの子要素について再帰呼び出しを行う
                        Dim childConnector As EA.Connector

                        For Each childConnector In andOrOrGateElem.Connectors
                            If (childConnector.Stereotype = "Connector" Or childConnector.Stereotype = "Connector2") And childConnector.SupplierID = andOrOrGateElem.ElementID Then
                                Dim orGateChildEventElem As EA.Element
                                orGateChildEventElem = g_rep.GetElementByID(childConnector.ClientID)
                                retProbability = retProbability.CalculateOr(CalculateProbabilityRecursive(orGateChildEventElem, checkIDs))
                                hasChild = True
                            End If
                        Next
                        ' Only the first AND, INHIBIT or OR gate found is used, and any further
                        ' gate links on this event are ignored.
                        Exit For
                    Else
                        'ANDゲート、INHIBITゲートは処理を汎用化
                        'もし、汎用性が無くなる場合はInhibitは切り出す必要あり
                        Dim childConnector As EA.Connector
                        For Each childConnector In andOrOrGateElem.Connectors
                            ' Zero marks a connector that names no child. A link can qualify
                            ' through either of the two tests below.
                            Dim childEventElemID As Integer = 0
                            If (childConnector.Stereotype = "Connector" Or childConnector.Stereotype = "Connector2") And childConnector.SupplierID = andOrOrGateElem.ElementID Then
                                childEventElemID = childConnector.ClientID
                            End If

                            ' An INHIBIT gate's condition is linked the other way round, with the
                            ' gate as client, so its supplier is taken as one more AND operand.
                            If andOrOrGateElem.Stereotype = "INHIBITgate" And childConnector.Stereotype = "ConditionConnector" And childConnector.ClientID = andOrOrGateElem.ElementID Then
                                childEventElemID = childConnector.SupplierID
                            End If

                            If childEventElemID = 0 Then
                                '配下にゲートがない場合は次へ
                                Continue For
                            Else
                                Dim andOrOrGateChildEventElem As EA.Element
                                andOrOrGateChildEventElem = g_rep.GetElementByID(childEventElemID)
                                retProbability = retProbability.CalculateAnd(CalculateProbabilityRecursive(andOrOrGateChildEventElem, checkIDs))
                                hasChild = True
                            End If
                        Next
                        Exit For
                    End If
                End If
            End If
        Next

        ' A non-transfer event with no children returns a fresh value from its NUMBER, because
        ' retProbability was cleared above.
        If elem.Stereotype <> "transfer" And Not hasChild Then
            '子要素がないイベントの場合 TaggedValueのnumberの値で返す
            Return New Probability(taggedvalueNumber, elem.Name)
        ElseIf elem.Stereotype = "transfer" Then
            '子要素は必ず子要素がある指標のイベントなので、再帰呼び出しの結果を返す
            Return retProbability
        Else
            '子要素がある指標のイベントの場合
            retProbability.Update()

            ' After Update, EA is told that this element has changed so that it can refresh the
            ' element.
            g_rep.AdviseElementChange(elem.ElementID)
            Return retProbability
        End If

    End Function

End Class
