''' <summary>
''' 範囲指定画面：項目定義に従って範囲（From～To）、ラジオ・チェックのグループを並べ、
''' ファンクションキーを受けて呼出し元にイベントで渡す。F3 中止と Shift+F1 担当者はこの画面で処理する。
''' 入力ボックスの番号は From が項目番号、To が 100＋項目番号。
''' </summary>
Public Class Frmプリント範囲
    Inherits Form

    Public Event Frmプリント範囲_ShownGo()
    Public Event Frmプリント範囲_Disp_New_Go()
    ''' <summary>
    ''' Receives the key number 1-24; keys 3 and 13 are handled inside this form and never raised.
    ''' </summary>
    Public Event Frmプリント範囲_Out(ByVal e As Integer)
    ''' <summary>
    ''' For this and the other text events the argument is the box Tag: the item number for From and
    ''' 100 + item for To.
    ''' </summary>
    Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)
    Public Event Frmプリント範囲_Lost(ByVal e As Integer)
    Public Event Frmプリント範囲_Got(ByVal e As Integer)
    Public Event Frmプリント範囲_Txtchg(ByVal e As Integer)
    Public Event Frmプリント範囲_Rbn1Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Rbn2Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Rbn3Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Chk1Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Chk2chg(ByVal e As Integer)

    Public gobjCommDB As ClsCommDB
    Public mcnnMate As Npgsql.NpgsqlConnection
    ''' <summary>
    ''' Relative file name that the settings dialog appends to gstrAPL_PATH.
    ''' </summary>
    Public mstr画面定義_File As String
    Public gudtCommandData() As CommandData
    ''' <summary>
    ''' Indexed 1-27 by item number and must be filled before the form loads, because OnLoad reads
    ''' it.
    ''' </summary>
    Public gudt項目Data() As 項目Data
    Public gudtチェックボックス項目Data() As ボックス項目Data
    Public gudtラジオボックス項目Data() As ボックス項目Data
    Public gblnSNAME_Home_get As Boolean
    Public glngIni担当者 As Long
    ''' <summary>
    ''' Once set by F3, range checks on leaving a box and before output are skipped.
    ''' </summary>
    Public mblnChk_Cancel As Boolean
    ''' <summary>
    ''' True while any item is in error; it stops the item help text on Enter from replacing the
    ''' error message.
    ''' </summary>
    Public mblnERR_On As Boolean
    ''' <summary>
    ''' Enabled flag per key 1-24. The constructor gives CntFP this same array, so setting Fkey(n)
    ''' both enables button n and lets subFkey_Out process key n.
    ''' </summary>
    Public Fkey(24) As Boolean

    Public CntHP As New CntHP
    Public CntFP As New CntFP
    Public lbl年月 As Label
    Public rbn1_1, rbn1_2, rbn3_1, rbn3_2 As RadioButton

    Public txt店舗From, txt店舗To, txt年月From, txt年月To, txt日付From, txt日付To, txt大分類From, txt大分類To,
           txt分類From, txt分類To, txt部門From, txt部門To, txt仕入先From, txt仕入先To, txtメーカーFrom, txtメーカーTo,
           txt商品From, txt商品To, txt得意先From, txt得意先To, txt担当者From, txt担当者To, txtクラスFrom, txtクラスTo,
           txt委託From, txt委託To, txtレポートFrom, txtレポートTo, txtレジFrom, txtレジTo, txt品番From, txt品番To,
           txtカラーFrom, txtカラーTo, txtサイズFrom, txtサイズTo, txt季節From, txt季節To, txt年月日From, txt年月日To,
           txt年月日２From, txt年月日２To, txt年月日３From, txt年月日３To, txt年月日４From, txt年月日４To,
           txt店舗１From, txt店舗１To As New NnsTextBox.NnsTextBox

    '項目番号ごとの見出し・From・～・To（項目 1～23, 27）
    Private mlblName(27) As Label
    ''' <summary>
    ''' Arrays indexed by item number; items 24-26 stay Nothing, and every loop skips them by
    ''' testing mtxtFrom.
    ''' </summary>
    Private mlblKara(27) As Label
    Private mtxtFrom(27) As NnsTextBox.NnsTextBox
    Private mtxtTo(27) As NnsTextBox.NnsTextBox
    Private mblnErr(27) As Boolean
    Private mstrShown(27, 1) As String            '表示時の値（F3 中止で戻す）
    Private mgbxRbn(3) As GroupBox
    Private mgbxChk(2) As GroupBox
    ''' <summary>
    ''' Group 1-3 by button 1-8; index 0 in each dimension is unused.
    ''' </summary>
    Private mrbn(3, 8) As RadioButton
    Private mchk(2, 8) As CheckBox

    Public Sub New()
        ' List order defines item numbers: position 0 is item 1 (store), and 品番 at position 15
        ' becomes item 16, the one compared as text.
        Dim txtFrom() As NnsTextBox.NnsTextBox = {txt店舗From, txt年月From, txt日付From, txt大分類From, txt分類From, txt部門From,
            txt仕入先From, txtメーカーFrom, txt商品From, txt得意先From, txt担当者From, txtクラスFrom, txt委託From, txtレポートFrom,
            txtレジFrom, txt品番From, txtカラーFrom, txtサイズFrom, txt季節From, txt年月日From, txt年月日２From, txt年月日３From, txt年月日４From}
        Dim txtTo() As NnsTextBox.NnsTextBox = {txt店舗To, txt年月To, txt日付To, txt大分類To, txt分類To, txt部門To,
            txt仕入先To, txtメーカーTo, txt商品To, txt得意先To, txt担当者To, txtクラスTo, txt委託To, txtレポートTo,
            txtレジTo, txt品番To, txtカラーTo, txtサイズTo, txt季節To, txt年月日To, txt年月日２To, txt年月日３To, txt年月日４To}
        ' KeyPreview lets OnKeyDown see function keys and Enter before the focused text box does.
        KeyPreview = True
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(1000, 620)
        Controls.Add(CntHP)
        Controls.Add(CntFP)
        For intI = 1 To 27
            If intI <= 23 Then
                mtxtFrom(intI) = txtFrom(intI - 1)
                mtxtTo(intI) = txtTo(intI - 1)
            ElseIf intI = 27 Then
                mtxtFrom(intI) = txt店舗１From
                mtxtTo(intI) = txt店舗１To
            Else
                ' Items 24-26 have no boxes or labels.
                Continue For
            End If
            mlblName(intI) = New Label With {.TextAlign = ContentAlignment.MiddleRight}
            mlblKara(intI) = New Label With {.Text = "～"}
            mtxtFrom(intI).Tag = intI
            ' The To tag is 100 + item, so Tag Mod 100 gives the item for either box: tag 116 is
            ' item 16.
            mtxtTo(intI).Tag = 100 + intI
            Controls.AddRange({mlblName(intI), mtxtFrom(intI), mlblKara(intI), mtxtTo(intI)})
            For Each txt In {mtxtFrom(intI), mtxtTo(intI)}
                AddHandler txt.Enter, AddressOf subTxt_Enter
                AddHandler txt.Leave, AddressOf subTxt_Leave
                AddHandler txt.TextChanged, AddressOf subTxt_TextChanged
            Next
        Next
        ' Item 2's caption label is exposed so the caller can change its text.
        lbl年月 = mlblName(2)
        For intG = 1 To 3
            mgbxRbn(intG) = New GroupBox
            Controls.Add(mgbxRbn(intG))
            For intN = 1 To 8
                ' Tag = group × 10 + button, so group 3 button 2 is 32; subRbn_CheckedChanged
                ' decodes it with \ 10 and Mod 10.
                mrbn(intG, intN) = New RadioButton With {.AutoSize = True, .Tag = intG * 10 + intN}
                AddHandler mrbn(intG, intN).CheckedChanged, AddressOf subRbn_CheckedChanged
                mgbxRbn(intG).Controls.Add(mrbn(intG, intN))
            Next
        Next
        For intG = 1 To 2
            mgbxChk(intG) = New GroupBox
            Controls.Add(mgbxChk(intG))
            For intN = 1 To 8
                mchk(intG, intN) = New CheckBox With {.AutoSize = True, .Tag = intG * 10 + intN}
                AddHandler mchk(intG, intN).CheckedChanged, AddressOf subChk_CheckedChanged
                mgbxChk(intG).Controls.Add(mchk(intG, intN))
            Next
        Next
        rbn1_1 = mrbn(1, 1)
        rbn1_2 = mrbn(1, 2)
        rbn3_1 = mrbn(3, 1)
        rbn3_2 = mrbn(3, 2)
        ' Array assignment shares the reference, so both objects see the same flags.
        CntFP.mcntFPblnFkey = Fkey
        ' Button clicks and physical keys both end in subFkey_Out.
        AddHandler CntFP.FkeyClick, AddressOf subFkey_Out
    End Sub

    '------------------------------------------------------------------------------------------
    '   機能：項目定義に従って画面を組み立てる
    '------------------------------------------------------------------------------------------
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        ' Takes the operator from the module at load; sub担当者 later updates both copies.
        glngIni担当者 = ModSK0551_Main.glngIni担当者
        For intI = 1 To 27
            If mtxtFrom(intI) Is Nothing Then Continue For
            With gudt項目Data(intI)
                ' Flag 1 shows the item; the To box also needs ToTxtFlag 1.
                Dim blnShow As Boolean = (.mintFlag = 1)
                Dim blnTo As Boolean = blnShow AndAlso .mintToTxtFlag = 1
                ' Nine px per byte plus 12, at least 40: 6 bytes gives 66, while 2 bytes gives 30
                ' and is raised to 40.
                Dim intW As Integer = Math.Max(40, .mintNnsMaxByte * 9 + 12)
                mlblName(intI).Visible = blnShow
                mtxtFrom(intI).Visible = blnShow
                mlblKara(intI).Visible = blnTo
                mtxtTo(intI).Visible = blnTo
                If blnShow Then
                    mlblName(intI).Text = .mstrName.Trim
                    ' The right-aligned caption is 170 px wide and ends 5 px before the From box.
                    mlblName(intI).SetBounds(.mintPosX - 175, .mintPosY, 170, 22)
                    mtxtFrom(intI).SetBounds(.mintPosX, .mintPosY, intW, 22)
                    mlblKara(intI).SetBounds(.mintPosX + intW + 5, .mintPosY + 3, 22, 20)
                    ' The To box starts 30 px after the From box's end, past the "～" label.
                    mtxtTo(intI).SetBounds(.mintPosX + intW + 30, .mintPosY, intW, 22)
                    mtxtFrom(intI).NnsMaxByte = .mintNnsMaxByte
                    mtxtTo(intI).NnsMaxByte = .mintNnsMaxByte
                End If
                '表示しない項目にも初期値（呼出し元は Flag が 0 でない項目の値を読む）
                If intI = 16 Then
                    ' 品番 takes text initial values; the other items convert numbers to text, so an
                    ' initial 0 shows "0".
                    mtxtFrom(intI).Text = .mstrInitFrom
                    mtxtTo(intI).Text = .mstrInitTo
                Else
                    mtxtFrom(intI).Text = CStr(.mlngInitFrom)
                    mtxtTo(intI).Text = CStr(.mlngInitTo)
                End If
            End With
        Next
        ' Any store other than 99999 fixes the From value, disables it and hides the To box and
        ' "～", so the range is that one store.
        If gintIni処理店舗 <> 99999 Then
            txt店舗From.Text = CStr(gintIni処理店舗)
            txt店舗From.Enabled = False
            txt店舗To.Visible = False
            mlblKara(1).Visible = False
        End If
        For intG = 1 To 3
            subBox_Set(gudtラジオボックス項目Data(intG), mgbxRbn(intG), intG, mrbn)
        Next
        For intG = 1 To 2
            subBox_Set(gudtチェックボックス項目Data(intG), mgbxChk(intG), intG, mchk)
        Next
        ' The base OnLoad runs last, so Load event handlers see the finished layout.
        MyBase.OnLoad(e)
    End Sub

    ''' <summary>
    ''' objBtn is the RadioButton or CheckBox array passed as Object, so its members are reached
    ''' through late binding; fields named mblnchkNm&lt;n&gt;Flag, mstrchkNm&lt;n&gt;,
    ''' mintchkNm&lt;n&gt;_X, mintchkNm&lt;n&gt;_Y and mblnchkNm&lt;n&gt;_Chk are read by
    ''' reflection.
    ''' </summary>
    Private Sub subBox_Set(ByVal udt As ボックス項目Data, ByVal gbx As GroupBox, ByVal intG As Integer, ByVal objBtn As Object)
        gbx.Visible = (udt.mintFlag = 1)
        gbx.Text = udt.mstrGbxNm.Trim
        gbx.SetBounds(udt.mintLocationX, udt.mintLocationY, udt.mintSizeWidth, udt.mintSizeHeight)
        For intN = 1 To 8
            Dim btn As Object = objBtn(intG, intN)
            btn.Visible = CBool(FncField(udt, "mblnchkNm" & intN & "Flag"))
            btn.Text = CStr(FncField(udt, "mstrchkNm" & intN))
            btn.Location = New Point(CInt(FncField(udt, "mintchkNm" & intN & "_X")), CInt(FncField(udt, "mintchkNm" & intN & "_Y")))
            ' Setting Checked raises CheckedChanged, so the caller's Rbn and Chk events can fire
            ' during Load.
            btn.Checked = CBool(FncField(udt, "mblnchkNm" & intN & "_Chk"))
        Next
    End Sub

    Private Shared Function FncField(ByVal udt As ボックス項目Data, ByVal strName As String) As Object
        ' GetField returns Nothing for a misspelt name, and GetValue then throws.
        Return GetType(ボックス項目Data).GetField(strName).GetValue(udt)
    End Function

    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        MyBase.OnShown(e)
        ' ShownGo runs first so the caller can fill the boxes; the values captured afterwards
        ' become what F3 restores.
        RaiseEvent Frmプリント範囲_ShownGo()
        For intI = 1 To 27
            If mtxtFrom(intI) Is Nothing Then Continue For
            ' Element 0 holds the From text and element 1 the To text.
            mstrShown(intI, 0) = mtxtFrom(intI).Text
            mstrShown(intI, 1) = mtxtTo(intI).Text
        Next
    End Sub

    Public Sub subFkey_Function()
        CntFP.cntsubFP_Disp(1)
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        ' KeyDown repeats while Shift is held, and the flag test keeps it from redrawing on every
        ' repeat.
        If e.KeyCode = Keys.ShiftKey AndAlso Not CntFP.mcntFPblnShift Then
            CntFP.mcntFPblnShift = True
            CntFP.cntsubFP_Disp(1)
        ElseIf e.KeyCode >= Keys.F1 AndAlso e.KeyCode <= Keys.F12 Then
            e.Handled = True
            ' F1 is 1 and Shift+F1 is 13 (operator entry); F12 is 12 and Shift+F12 is 24.
            subFkey_Out(e.KeyCode - Keys.F1 + 1 + If(e.Shift, 12, 0))
        ElseIf e.KeyCode = Keys.Enter AndAlso TypeOf ActiveControl Is NnsTextBox.NnsTextBox Then
            e.Handled = True
            RaiseEvent Frmプリント範囲_TxtIn(CInt(ActiveControl.Tag))
            SelectNextControl(ActiveControl, True, True, True, True)
        End If
        MyBase.OnKeyDown(e)
    End Sub

    Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.ShiftKey Then
            CntFP.mcntFPblnShift = False
            CntFP.cntsubFP_Disp(1)
        End If
        MyBase.OnKeyUp(e)
    End Sub

    '------------------------------------------------------------------------------------------
    '   機能：ファンクションキー（1～24）。使用可のキーだけ処理する
    '------------------------------------------------------------------------------------------
    Private Sub subFkey_Out(ByVal intKey As Integer)
        ' Disabled keys are ignored, including physical keys whose button is hidden.
        If Not Fkey(intKey) Then Exit Sub
        'Shift を離したことは開いたダイアログに届くので、ここで通常のキー表示に戻す
        If CntFP.mcntFPblnShift Then
            CntFP.mcntFPblnShift = False
            CntFP.cntsubFP_Disp(1)
        End If
        Select Case intKey
            Case 3
                sub中止()
            Case 13
                sub担当者()
            Case Else
                '入力中の項目も範囲チェックしてから出力する
                If TypeOf ActiveControl Is NnsTextBox.NnsTextBox AndAlso Not mblnChk_Cancel Then subRange_Chk(CInt(ActiveControl.Tag) Mod 100)
                RaiseEvent Frmプリント範囲_Out(intKey)
                ' The Out handler may hide the form; the redisplay event is raised only while it
                ' is still visible.
                If Visible Then RaiseEvent Frmプリント範囲_Disp_New_Go()
        End Select
    End Sub

    Private Sub sub中止()
        For intI = 1 To 27
            If mtxtFrom(intI) Is Nothing Then Continue For
            ' Restores the snapshot taken in OnShown and clears every item's error flag.
            mtxtFrom(intI).Text = mstrShown(intI, 0)
            mtxtTo(intI).Text = mstrShown(intI, 1)
            mblnErr(intI) = False
        Next
        mblnERR_On = False
        CntFP.mcntFPstrMsg = ""
        CntFP.cntsubFP_Disp(5)
        ' From here on, leaving a box and pressing output keys skip the range check.
        mblnChk_Cancel = True
    End Sub

    Private Sub sub担当者()
        ' InputBox returns "" on Cancel, so Cancel and an empty entry both exit without changes.
        Dim strCD As String = InputBox("担当者コードを入力してください。", "担当者")
        ' Returns focus to this form after the input box closes.
        Activate()
        If strCD = "" Then Exit Sub
        With gobjTanto
            .mudtTANTO(0).mintKAISYA = gintIni会社
            ' Val reads the leading number, so "12a" stores 12, but IsNumeric below rejects it and
            ' the not-registered message is shown.
            .mudtTANTO(0).mlngCD = CLng(Val(strCD))
            If IsNumeric(strCD) AndAlso .fnc担当者_get() Then
                glngIni担当者 = .mudtTANTO(0).mlngCD
                ModSK0551_Main.glngIni担当者 = glngIni担当者
                gintIni担当Level = .mudtTANTO(0).mintLEVEL
                ' The header shows the code in five digits: 42 becomes "00042".
                CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
                CntHP.mcntHP_Disp()
                CntFP.mcntFPstrMsg = ""
            Else
                CntFP.mcntFPstrMsg = "担当者が登録されていません。"
            End If
        End With
        CntFP.cntsubFP_Disp(5)
    End Sub

    Private Sub subTxt_Enter(ByVal sender As Object, ByVal e As EventArgs)
        Dim intNo As Integer = CInt(CType(sender, Control).Tag)
        If Not mblnERR_On Then
            ' From and To share the item's help text through Mod 100.
            CntFP.mcntFPstrMsg = Trim(gudt項目Data(intNo Mod 100).mstrMemo1)
            CntFP.cntsubFP_Disp(5)
        End If
        RaiseEvent Frmプリント範囲_Got(intNo)
    End Sub

    Private Sub subTxt_Leave(ByVal sender As Object, ByVal e As EventArgs)
        Dim intNo As Integer = CInt(CType(sender, Control).Tag)
        ' The check runs before Lost, so the caller's handler already sees the updated mblnERR_On.
        If Not mblnChk_Cancel Then subRange_Chk(intNo Mod 100)
        RaiseEvent Frmプリント範囲_Lost(intNo)
    End Sub

    Private Sub subTxt_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent Frmプリント範囲_Txtchg(CInt(CType(sender, Control).Tag))
    End Sub

    '------------------------------------------------------------------------------------------
    '   機能：項目の範囲チェック（From＞To、数値の入力範囲外）。品番は文字列、他は数字で比べる
    '------------------------------------------------------------------------------------------
    Private Sub subRange_Chk(ByVal intI As Integer)
        Dim blnErr As Boolean = False
        For Each txt In {mtxtFrom(intI), mtxtTo(intI)}
            ' Limits apply only to visible boxes with a nonzero minimum or maximum and numeric
            ' text: minimum 1 and maximum 99 with 120 is an error, while non-numeric text is not
            ' checked.
            If txt.Visible AndAlso (txt.NnsMinValue <> 0 OrElse txt.NnsMaxValue <> 0) AndAlso IsNumeric(txt.Text) Then
                blnErr = blnErr OrElse CDec(txt.Text) < txt.NnsMinValue OrElse CDec(txt.Text) > txt.NnsMaxValue
            End If
        Next
        If mtxtTo(intI).Visible Then
            If intI = 16 Then
                ' 品番 is compared ordinally as text: "B10" against "B09" is an error, but "A"
                ' against "B" is not.
                blnErr = blnErr OrElse String.CompareOrdinal(mtxtFrom(intI).Text, mtxtTo(intI).Text) > 0
            Else
                ' Only the digits are compared, so "12-34" counts as 1234 and an empty box as 0.
                blnErr = blnErr OrElse FncDigits(mtxtFrom(intI).Text) > FncDigits(mtxtTo(intI).Text)
            End If
        End If
        mblnErr(intI) = blnErr
        ' The error state covers all items, so fixing one item keeps the message while another is
        ' still wrong.
        mblnERR_On = Array.IndexOf(mblnErr, True) >= 0
        If mblnERR_On Then
            ' If the message lookup fails, the previous message text stays.
            If gobjCommDB.FncGET_MSG(17, 17) Then CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
        Else
            CntFP.mcntFPstrMsg = ""
        End If
        CntFP.cntsubFP_Disp(5)
    End Sub

    Private Shared Function FncDigits(ByVal strText As String) As Double
        Return Val(New String(Array.FindAll(strText.ToCharArray(), AddressOf Char.IsDigit)))
    End Function

    Private Sub subRbn_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim rbn As RadioButton = CType(sender, RadioButton)
        ' The button being unchecked also raises CheckedChanged; checking for Checked gives one
        ' event per selection.
        If Not rbn.Checked Then Exit Sub
        Select Case CInt(rbn.Tag) \ 10
            Case 1 : RaiseEvent Frmプリント範囲_Rbn1Chg(CInt(rbn.Tag) Mod 10)
            Case 2 : RaiseEvent Frmプリント範囲_Rbn2Chg(CInt(rbn.Tag) Mod 10)
            Case 3 : RaiseEvent Frmプリント範囲_Rbn3Chg(CInt(rbn.Tag) Mod 10)
        End Select
    End Sub

    Private Sub subChk_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim intTag As Integer = CInt(CType(sender, CheckBox).Tag)
        ' Group 1 raises Chk1Chg and group 2 raises Chk2chg with button number 1-8, both when
        ' checking and when unchecking.
        If intTag \ 10 = 1 Then
            RaiseEvent Frmプリント範囲_Chk1Chg(intTag Mod 10)
        Else
            RaiseEvent Frmプリント範囲_Chk2chg(intTag Mod 10)
        End If
    End Sub
End Class
