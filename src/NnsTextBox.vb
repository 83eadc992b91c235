Namespace NnsTextBox
    ''' <summary>
    ''' 入力制限付きテキストボックス：数字のみ（マイナスは Nnsﾏｲﾅｽ のとき）、Shift_JIS バイト数の上限、
    ''' 入った時の全選択、Enter で次の項目へ
    ''' </summary>
    Public Class NnsTextBox
        Inherits System.Windows.Forms.TextBox

        Public Enum USE_MODE
            Numeric
            Alphabet_and_Numeric
        End Enum

        Public Enum CHAR_MODE
            None
        End Enum

        Public Property NnsMode As USE_MODE = USE_MODE.Alphabet_and_Numeric '入力モード
        Public Property NnsCharMode As CHAR_MODE = CHAR_MODE.None           '文字種
        Public Property NnsDecimal As Integer                               '小数桁数
        Public Property NnsDefault As String = ""                           '初期値
        Public Property NnsErrValue As Boolean                              'エラー状態
        Public Property NnsExitCheck As Boolean                             '離脱時チェック
        Public Property NnsFormat As String = ""                            '表示書式
        Public Property NnsMaxByte As Integer = 32767                       '最大バイト数(Shift_JIS)
        Public Property NnsMaxValue As Decimal                              '最大値
        Public Property NnsMinValue As Decimal                              '最小値
        Public Property NnsMsg As String = ""                               'メッセージ
        Public Property NnsNextFocus As Boolean                             'Enter で次へ
        Public Property NnsOnlyChar As String = ""                          '入力可能文字
        Public Property NnsSelAll As Boolean                                '入った時に全選択
        Public Property Nnsﾏｲﾅｽ As Boolean                                 'マイナス入力可

        ''' <summary>
        ''' The base call comes first, so Enter event handlers run before SelectAll; nothing is
        ''' selected when NnsSelAll is False.
        ''' </summary>
        Protected Overrides Sub OnEnter(ByVal e As EventArgs)
            MyBase.OnEnter(e)
            If NnsSelAll Then SelectAll()
        End Sub

        ''' <summary>
        ''' Control characters other than Enter skip both checks, so Backspace always works; setting
        ''' Handled keeps the TextBox from inserting the key.
        ''' </summary>
        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            If e.KeyChar = ChrW(Keys.Enter) Then
                If NnsNextFocus Then
                    ' Wraps from the last tab stop back to the first. With NnsNextFocus off, Enter
                    ' reaches the base TextBox as usual.
                    Me.FindForm().SelectNextControl(Me, True, True, True, True)
                    e.Handled = True
                End If
            ElseIf Not Char.IsControl(e.KeyChar) Then
                ' Only the key is checked, not where it lands, so with Nnsﾏｲﾅｽ a minus is taken
                ' anywhere in the text; Char.IsDigit also passes full-width digits, which count as
                ' two bytes below.
                If NnsMode = USE_MODE.Numeric AndAlso Not Char.IsDigit(e.KeyChar) AndAlso Not (Nnsﾏｲﾅｽ AndAlso e.KeyChar = "-"c) Then
                    e.Handled = True
                End If
                '選択部分を置き換えた後のバイト数で判定
                Dim strNew As String = Text.Remove(SelectionStart, SelectionLength) & e.KeyChar
                If System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(strNew) > NnsMaxByte Then
                    e.Handled = True
                End If
            End If
            ' Raised last so KeyPress subscribers see Handled as set here.
            MyBase.OnKeyPress(e)
        End Sub
    End Class
End Namespace
