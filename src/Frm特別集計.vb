''' <summary>
''' データ取得（特別集計）：表示されると gintInType の集計を行い、結果を gdtbOutDataTable に置いて閉じる。
''' 551：品番割引設定（店舗・管理番号・品番・期間の範囲、店舗の行は該当商品ごとに１行、全店舗 99999 は１行）
''' </summary>
Public Class Frm特別集計
    Inherits Form

    Public gcnnMate As Npgsql.NpgsqlConnection
    ''' <summary>
    ''' The query below reads this field, which hides the module variable of the same name, so
    ''' callers must set it here. With 1, a row joins SYOHN rows of its own store; with any other
    ''' value it joins those of store 0.
    ''' </summary>
    Public gintSyohnTenpoLock As Integer
    Public gintInTenpo_F As Integer
    Public gintInTenpo_T As Integer
    ''' <summary>
    ''' A row is kept when its STRDATE to ENDDATE period overlaps this range: with 100 to 200, a row
    ''' from 150 to 300 is kept and one from 50 to 90 is not.
    ''' </summary>
    Public gintInDate_F As Integer
    Public gintInDate_T As Integer
    Public gintInCd_F As Integer
    Public gintInCd_T As Integer
    Public gstrInHINBAN_F As String
    Public gstrInHINBAN_T As String
    Public gintInType As Integer
    Public gdtbOutDataTable As New DataTable

    Public Sub New()
        Text = "データ取得"
        ClientSize = New Size(320, 80)
        StartPosition = FormStartPosition.CenterScreen
        FormBorderStyle = FormBorderStyle.FixedDialog
        ControlBox = False
        Controls.Add(New Label With {.Text = "データ取得中...", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter})
    End Sub

    ''' <summary>表示されるたびに（ShowDialog ごとに）集計して閉じる</summary>
    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
        ' Visible also turns False on closing, so only showing the form starts the work.
        ' BeginInvoke lets the show finish and the label paint before the query blocks.
        If Visible Then BeginInvoke(New MethodInvoker(AddressOf sub集計))
    End Sub

    Private Sub sub集計()
        Refresh()
        If gintInType = 551 Then
            ' Arguments bind by position to @p0 to @p9. Store 99999 rows get no SYOHN match, so
            ' their UKINS and JAN are 0. COLLATE "C" keeps the product code range independent of
            ' the database locale.
            gdtbOutDataTable = FncDataTable_Get(gcnnMate,
                "SELECT W.TENPO, W.CD, W.HINBAN, COALESCE(H.NM, '') AS HINBANNM, W.NM, W.STRDATE, W.ENDDATE, W.WARITU, W.MAKER," &
                " COALESCE(M.NM, '') AS MAKERNM, COALESCE(S.UKINS, 0) AS UKINS, COALESCE(S.CD, 0) AS JAN, COALESCE(S.NM, '') AS JANNM" &
                " FROM HINWARI W" &
                " LEFT JOIN MAKER M ON M.KAISYA = W.KAISYA AND M.CD = W.MAKER" &
                " LEFT JOIN HINBANM H ON H.KAISYA = W.KAISYA AND H.MAKER = W.MAKER AND H.HINBAN = W.HINBAN" &
                " LEFT JOIN SYOHN S ON W.TENPO <> 99999 AND S.KAISYA = W.KAISYA AND S.MAKER = W.MAKER AND S.HINBAN = W.HINBAN" &
                "  AND S.TENPO = CASE WHEN @p0 = 1 THEN W.TENPO ELSE 0 END" &
                " WHERE W.KAISYA = @p1 AND W.TENPO BETWEEN @p2 AND @p3 AND W.CD BETWEEN @p4 AND @p5" &
                "  AND W.HINBAN COLLATE ""C"" BETWEEN @p6 AND @p7 AND W.STRDATE <= @p9 AND W.ENDDATE >= @p8",
                gintSyohnTenpoLock, gintIni会社, gintInTenpo_F, gintInTenpo_T, gintInCd_F, gintInCd_T,
                gstrInHINBAN_F, gstrInHINBAN_T, gintInDate_F, gintInDate_T)
        End If
        DialogResult = DialogResult.OK
    End Sub
End Class

''' <summary>マスタ検索画面：この帳票では接続を受け取るだけ</summary>
Public Class FrmMs_Get
    Inherits Form

    Public mcnnMate As Npgsql.NpgsqlConnection
End Class
