' Wraps a failure value read from an EA tagged value, either as a probability or as a FIT value,
' and combines such values for AND and OR gates. The constructor parses the tag text, CalculateAnd
' and CalculateOr fold other instances into this one, and Update writes the result back in the
' tag's original form. Clear must come before a chain of AND calls, so that the first operand
' becomes the start of the product.
Imports EA

Public Class Probability

    ''' <summary>
    ''' These are separate stores, so Value reads and writes whichever one isFitValue selects.
    ''' </summary>
    Private _probability As Double = 0
    Private _fitValue As Double = 0
    Private _cleared As Boolean
    Private _elementName As String
    Private _eaTag As TaggedValue
    Public Property isFitValue As Boolean
    Public Property isPercentValue As Boolean

    Public Property Value As Double
        Get
            If isFitValue Then
                Return _fitValue
            Else
                Return _probability
            End If
        End Get
        Set(value As Double)
            If isFitValue Then
                _fitValue = value
            Else
                _probability = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' If the tag is missing or empty, the value stays 0.
    ''' </summary>
    Public Sub New(tag As TaggedValue, Optional name As String = "")

        _eaTag = tag
        _elementName = name

        If tag Is Nothing Then
            Exit Sub
        End If

        If _eaTag.Value = "" Then
            '未入力の場合は0
            Exit Sub
        End If

        If tag.Value.EndsWith("%") Then
            '%表示なら、ファイルはpとして保持する
            Me._probability = CDbl(tag.Value.Replace("%", "")) / 100
            Me.isFitValue = False
            Me.isPercentValue = True
        ElseIf My.Settings.FITmode Then
            '値として数値以外を保持する場合（現在の仕様ではFIT値のみがInputされる
            Me.isFitValue = True
            Me._fitValue = CDbl(tag.Value)
        Else
            Me._probability = CDbl(tag.Value)

        End If

    End Sub

    Sub Update()
        '値をEAのtaggedValueに反映する

        If _eaTag Is Nothing Then Exit Sub
        ' ToString keeps the input form, so a percent value is written back with a % sign.
        _eaTag.Value = ToString()
        _eaTag.Update()

    End Sub

    Public Overrides Function ToString() As String
        If isFitValue Then
            Return CStr(_fitValue)
        ElseIf isPercentValue Then
            Return CStr(_probability * 100) & "%"
        Else
            Return CStr(_probability)
        End If
    End Function

    Function CalculateAnd(ByVal target As Probability) As Probability
        'ターゲットが有効値（数値）でない場合には何もしない
        If Not target.IsValid Then
            Return Me
        End If

        If Me.isFitValue And target.isFitValue Then
            ' FIT rates of an AND are added: 30 and 20 give 50.
            Me.Value = Me.Value + target.Value 'FIT値の場合

        Else
            ' A cleared value acts as the start of the product, so the first input is taken as it is.
            If _cleared Then Me.Value = 1
            ' For example, 0.5 AND 0.2 gives 0.1; once either side is FIT, the result is kept as
            ' FIT.
            Me.Value = Me.Value * target.Value   'Prob値の場合
            If Me.isFitValue Or target.isFitValue Then
                Me._fitValue = Me.Value
                Me.isFitValue = True
            ElseIf target.isPercentValue Then
                Me.isPercentValue = True
            End If

        End If
        ' Later calls multiply onto the running product instead of restarting it.
        _cleared = False
        EnsureCorrectValue()
        Return Me

    End Function

    Function CalculateOr(ByVal target As Probability) As Probability
        'ターゲットが有効値（数値）でない場合には何もしない
        If Not target.IsValid Then
            Return Me
        End If

        If Me.isFitValue And target.isFitValue Then
            ' A zero FIT value takes the target's value as it is, which also avoids dividing by
            ' zero.
            If Me.Value = 0 Then
                Me.Value = target.Value
                Return Me
            End If
            ' FIT values are combined as 1/(1/a+1/b): 100 and 100 give 50.
            Dim amount As Double = 1 / target.Value + 1 / Value
            Me.Value = 1 / amount
        Else
            ' Probabilities of an OR are added: 0.7 + 0.6 = 1.3, which EnsureCorrectValue then
            ' clamps to 1.
            Me.Value = Me.Value + target.Value 'Prob値の場合
            If Me.isFitValue Or target.isFitValue Then
                Me._fitValue = Me.Value
                Me.isFitValue = True
            ElseIf target.isPercentValue Then
                Me.isPercentValue = True
            End If

        End If
        EnsureCorrectValue()
        Return Me
    End Function

    ''' <summary>
    ''' This is true whenever a tag was given, even if its text was empty and the value is 0.
    ''' </summary>
    Public Function IsValid() As Boolean
        If _eaTag Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Sub Clear()
        Me.Value = 0
        _cleared = True
    End Sub

    ''' <summary>
    ''' Keeps a probability within 0 to 1 and tells the user, with the element name, when it was
    ''' clamped; FIT values are left as they are.
    ''' </summary>
    Private Sub EnsureCorrectValue()
        If Me.isFitValue Then Exit Sub
        If _probability > 1 Then
            MsgBox(My.Resources.MSG_CHANGEPROBERBILITY & _elementName, MsgBoxStyle.Information, My.Resources.TITLE_MESSAGEBOX)
            _probability = 1
        End If
        If _probability < 0 Then
            MsgBox(My.Resources.MSG_PROBERBILITYERROR & _elementName, MsgBoxStyle.Information, My.Resources.TITLE_MESSAGEBOX)
            _probability = 0
        End If
    End Sub
End Class
