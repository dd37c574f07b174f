Namespace NnsTextBox
    ''' <summary>
    ''' 入力テキストボックス：NnsOnlyChar の文字だけ入力でき、Shift_JIS で NnsMaxByte バイトまで。
    ''' NnsMinValue～NnsMaxValue は数値の入力範囲（範囲指定画面がチェックする）。
    ''' </summary>
    Public Class NnsTextBox
        Inherits System.Windows.Forms.TextBox

        Public NnsOnlyChar As String = ""
        Public NnsMinValue As Decimal
        Public NnsMaxValue As Decimal
        Public NnsMaxByte As Integer
        Private Shared Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            ' Control keys such as Backspace always pass, so text can still be deleted.
            If Not Char.IsControl(e.KeyChar) Then
                If NnsOnlyChar <> "" AndAlso NnsOnlyChar.IndexOf(e.KeyChar) < 0 Then e.Handled = True
                ' The count is taken on the text as it would become, with the selection removed
                ' and the key added. With NnsMaxByte 4 and "AB", one full-width character (2
                ' bytes) is accepted and a second is refused.
                If NnsMaxByte > 0 AndAlso Shift_JIS.GetByteCount(Text.Remove(SelectionStart, SelectionLength) & e.KeyChar) > NnsMaxByte Then e.Handled = True
            End If
            MyBase.OnKeyPress(e)
        End Sub
    End Class
End Namespace
