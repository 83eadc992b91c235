Namespace cntFkeyPanel86
    ''' <summary>
    ''' ファンクションキーパネル：F1～F12 のボタン、メッセージ、進捗バー
    ''' </summary>
    Public Class cntFkeyPanel86
        Inherits System.Windows.Forms.UserControl

        ''' <summary>
        ''' Carries the key number 1 to 24 and is raised only through cntFkey_Down_Chk.
        ''' </summary>
        Public Event cntFkey_Down(ByVal e As Integer)

        ''' <summary>
        ''' Indexes 1 to 24 are used and 0 is ignored. Only 1 to 12 have buttons, so 13 to 24 fire
        ''' only when the form calls cntFkey_Down_Chk itself.
        ''' </summary>
        Public mcntFPintF_FUNC(24) As Boolean                   '使用可否
        Public mcntFPstrL_NAME(24) As String                    'ラベル名(F1 など)
        Public mcntFPstrB_NAME(24) As String                    'ボタン名
        Public mcntFPcolBColor(24) As Color                     'ボタンの色
        Public mcntFPcolFColor(24) As Color                     '文字色
        Public mcntFPstrMsg As String = ""                      'メッセージ
        Public mcntFPintPbar(1) As Integer                      '進捗 (0)最大 (1)現在

        Private mlblMsg As New Label
        Private mpbrBar As New ProgressBar
        ''' <summary>
        ''' Elements 1 to 12 are created in New; element 0 stays Nothing.
        ''' </summary>
        Private mlblKey(12) As Label
        Private mcmdKey(12) As Button

        Public Sub New()
            Me.Size = New Size(788, 92)
            mlblMsg.SetBounds(2, 2, 520, 24)
            mlblMsg.BorderStyle = BorderStyle.Fixed3D
            mlblMsg.TextAlign = ContentAlignment.MiddleLeft
            mpbrBar.SetBounds(528, 2, 256, 24)
            Me.Controls.Add(mlblMsg)
            Me.Controls.Add(mpbrBar)
            For intLP As Integer = 1 To 12
                mlblKey(intLP) = New Label
                ' Keys sit 65 px apart and are 62 px wide, so key 12 starts at 2 + 11 × 65 = 717
                ' and ends at 779, inside the 788 px control.
                mlblKey(intLP).SetBounds(2 + (intLP - 1) * 65, 30, 62, 16)
                mlblKey(intLP).TextAlign = ContentAlignment.MiddleCenter
                mcmdKey(intLP) = New Button
                mcmdKey(intLP).SetBounds(2 + (intLP - 1) * 65, 46, 62, 42)
                mcmdKey(intLP).Tag = intLP
                ' Out of the tab order, so Tab and the Enter move in NnsTextBox skip the keys.
                mcmdKey(intLP).TabStop = False
                AddHandler mcmdKey(intLP).Click, AddressOf subKey_Click
                Me.Controls.Add(mlblKey(intLP))
                Me.Controls.Add(mcmdKey(intLP))
            Next
            mcntFP_Init()
        End Sub

        '初期化（全キー使用不可、表示なし）
        Public Sub mcntFP_Init()
            ' ReDim without Preserve makes new arrays, so every key becomes unusable, with Nothing
            ' names and Empty colours, until the form fills them and calls cntsubFP_Disp.
            ReDim mcntFPintF_FUNC(24)
            ReDim mcntFPstrL_NAME(24)
            ReDim mcntFPstrB_NAME(24)
            ReDim mcntFPcolBColor(24)
            ReDim mcntFPcolFColor(24)
            mcntFPstrMsg = ""
            mcntFPintPbar(0) = 0
            mcntFPintPbar(1) = 0
        End Sub

        '表示　1:キー 5:メッセージ 6:進捗バー
        Public Sub cntsubFP_Disp(ByVal intMode As Integer)
            Select Case intMode
                Case 1
                    For intLP As Integer = 1 To 12
                        '使用不可のキーは名前を出さない
                        mlblKey(intLP).Text = If(mcntFPintF_FUNC(intLP), mcntFPstrL_NAME(intLP), "")
                        mcmdKey(intLP).Text = If(mcntFPintF_FUNC(intLP), mcntFPstrB_NAME(intLP), "")
                        ' An unset (Empty) colour falls back to the system button colours.
                        mcmdKey(intLP).BackColor = If(mcntFPcolBColor(intLP).IsEmpty, SystemColors.Control, mcntFPcolBColor(intLP))
                        mcmdKey(intLP).ForeColor = If(mcntFPcolFColor(intLP).IsEmpty, SystemColors.ControlText, mcntFPcolFColor(intLP))
                        mcmdKey(intLP).Enabled = mcntFPintF_FUNC(intLP)
                    Next
                Case 5
                    mlblMsg.Text = mcntFPstrMsg
                Case 6
                    mpbrBar.Maximum = Math.Max(mcntFPintPbar(0), 0)
                    ' Maximum is set first and Value is clamped into 0..Maximum, because
                    ' ProgressBar throws when Value falls outside that range. For example, a
                    ' maximum of 10 with a current value of 15 shows 10, and a current value of -3
                    ' shows 0.
                    mpbrBar.Value = Math.Min(Math.Max(mcntFPintPbar(1), 0), mpbrBar.Maximum)
            End Select
            ' Repaints at once, so a change shows even while the caller keeps the UI thread busy.
            Me.Refresh()
        End Sub

        '使用可のキーなら押下イベントを起こす
        Public Sub cntFkey_Down_Chk(ByVal intKey As Integer)
            If intKey >= 1 AndAlso intKey <= 24 AndAlso mcntFPintF_FUNC(intKey) Then
                RaiseEvent cntFkey_Down(intKey)
            End If
        End Sub

        Private Sub subKey_Click(ByVal sender As Object, ByVal e As EventArgs)
            cntFkey_Down_Chk(CInt(CType(sender, Button).Tag))
        End Sub
    End Class
End Namespace
