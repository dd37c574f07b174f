''' <summary>
''' ファンクションキーパネル：F1～F12 のボタン（Shift 中は 13～24）、メッセージ行、プログレスバー
''' </summary>
Public Class CntFP
    Inherits UserControl

    Public mcntFPintF_FUNC(24) As Boolean          'キー表示
    Public mcntFPstrL_NAME(24) As String           'キー名
    Public mcntFPstrB_NAME(24) As String           '機能名
    Public mcntFPcolBColor(24) As Color
    Public mcntFPcolFColor(24) As Color
    Public mcntFPstrMsg As String = ""
    Public mcntFPintPbar(1) As Integer             '0:最大値 1:現在値
    Public mcntFPblnShift As Boolean               'Shift 押下中
    ''' <summary>キーごとの使用可否（範囲指定画面の Fkey）</summary>
    Public mcntFPblnFkey(24) As Boolean
    ''' <summary>
    ''' Buttons use elements 1-12; element 0 stays Nothing.
    ''' </summary>
    Public ReadOnly mbtnFkey(12) As Button
    Public ReadOnly mlblMsg As New Label With {.Bounds = New Rectangle(5, 4, 700, 20), .ForeColor = Color.Red}
    Public ReadOnly mpbrBar As New ProgressBar With {.Bounds = New Rectangle(720, 4, 270, 18)}

    Public Event FkeyClick(ByVal intKey As Integer)

    Public Sub New()
        Dock = DockStyle.Bottom
        Height = 76
        Controls.Add(mlblMsg)
        Controls.Add(mpbrBar)
        For intI = 1 To 12
            ' Tag holds 1-12, and each button sits 82 px right of the previous one: button 12
            ' starts at 5 + 11 × 82 = 907.
            mbtnFkey(intI) = New Button With {.Bounds = New Rectangle(5 + (intI - 1) * 82, 28, 80, 44), .Tag = intI, .Visible = False}
            AddHandler mbtnFkey(intI).Click, AddressOf subFkey_Click
            Controls.Add(mbtnFkey(intI))
        Next
    End Sub

    ''' <summary>
    ''' Clears slots 0-24 but not mcntFPblnFkey; the display changes only after cntsubFP_Disp is
    ''' called.
    ''' </summary>
    Public Sub mcntFP_Init()
        For intI = 0 To 24
            mcntFPintF_FUNC(intI) = False
            mcntFPstrL_NAME(intI) = ""
            mcntFPstrB_NAME(intI) = ""
            mcntFPcolBColor(intI) = SystemColors.Control
            mcntFPcolFColor(intI) = SystemColors.ControlText
        Next
        mcntFPstrMsg = ""
    End Sub

    Private Sub subFkey_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Holding Shift adds 12, so button 3 raises key 15.
        RaiseEvent FkeyClick(CInt(CType(sender, Button).Tag) + If(mcntFPblnShift, 12, 0))
    End Sub

    '------------------------------------------------------------------------------------------
    '   機能：表示　1:キー 5:メッセージ 6:プログレスバー
    '------------------------------------------------------------------------------------------
    Public Sub cntsubFP_Disp(ByVal intNo As Integer)
        Select Case intNo
            Case 1
                For intI = 1 To 12
                    ' The same 12 buttons show keys 13-24 while Shift is held, reading all five
                    ' settings from the shifted slot.
                    Dim intKey As Integer = intI + If(mcntFPblnShift, 12, 0)
                    With mbtnFkey(intI)
                        .Visible = mcntFPintF_FUNC(intKey)
                        .Enabled = mcntFPblnFkey(intKey)
                        .Text = mcntFPstrL_NAME(intKey) & vbNewLine & mcntFPstrB_NAME(intKey)
                        .BackColor = mcntFPcolBColor(intKey)
                        .ForeColor = mcntFPcolFColor(intKey)
                    End With
                Next
            Case 5
                mlblMsg.Text = mcntFPstrMsg
                ' Refresh repaints at once, so the message appears even while the caller is still
                ' busy and has not yet returned to the message loop.
                mlblMsg.Refresh()
            Case 6
                ' A negative maximum is clamped to 0, and the current value is clamped into
                ' 0..Maximum, so the bar never gets an out-of-range value: maximum 100 with
                ' current 150 shows 100.
                mpbrBar.Maximum = Math.Max(mcntFPintPbar(0), 0)
                mpbrBar.Value = Math.Min(Math.Max(mcntFPintPbar(1), 0), mpbrBar.Maximum)
                mpbrBar.Refresh()
        End Select
    End Sub
End Class
