''' <summary>The range-entry screen as mFrmSK0551 sets it up.</summary>
Public Class ScreenTests

    <Fact>
    Public Sub DefaultScreen_ShowsTheFourRanges_TheTwoOptionsOnしない_AndTheKeys()
        ' Each test opens a TestDb and writes the settings for it with App.Settings. App.Run then
        ' drives the program through a script of screen checks, key presses and dialog answers,
        ' and the closing App.Key(Keys.F1) ends the program.
        Using db As New TestDb
            App.Settings(db)
            App.Run(App.Screen(
                Sub(f)
                    ' All eight From/To boxes of the default definition must be visible: txt店舗,
                    ' txt日付, txtレポート and txt品番.
                    For Each txt In {f.txt店舗From, f.txt店舗To, f.txt日付From, f.txt日付To, f.txtレポートFrom, f.txtレポートTo, f.txt品番From, f.txt品番To}
                        Assert.True(txt.Visible)
                    Next
                    ' The default definition hides these. The range-check test shows txt委託From
                    ' appearing once the 取引区分 line of the definition file ends in 0001.
                    For Each c As Control In {f.txt年月From, f.lbl年月, f.txt委託From, f.txt商品From, f.txt店舗１From}
                        Assert.False(c.Visible)
                    Next
                    ' This pins the default texts: 99999 in both store boxes, today's date in
                    ' txt日付To, 0 to 999999 for the report, and fifteen z's in txt品番To. txt日付From
                    ' and txt品番From are not pinned here.
                    Assert.Equal({"99999", "99999", Format(Now, "yyyy/MM/dd"), "0", "999999", "zzzzzzzzzzzzzzz"},
                                 {f.txt店舗From.Text, f.txt店舗To.Text, f.txt日付To.Text, f.txtレポートFrom.Text, f.txtレポートTo.Text, f.txt品番To.Text})
                    Assert.Equal({"商品明細印字", "店舗改頁"}, {f.rbn1_1.Parent.Text, f.rbn3_1.Parent.Text})
                    Assert.Equal({"する", "しない"}, {f.rbn1_1.Text, f.rbn1_2.Text})
                    ' Both option groups start on their second button, しない, and neither first
                    ' button is checked.
                    Assert.True(f.rbn1_2.Checked AndAlso f.rbn3_2.Checked AndAlso Not f.rbn1_1.Checked AndAlso Not f.rbn3_1.Checked)
                    ' This scans function keys 1 to 12. Only F1, F5, F6, F7 and F8 may be visible.
                    Dim shown = Enumerable.Range(1, 12).Where(Function(i) f.CntFP.mbtnFkey(i).Visible).ToArray()
                    Assert.Equal({1, 5, 6, 7, 8}, shown)
                    Assert.Equal("F7" & vbNewLine & "ＰＤＦ", f.CntFP.mbtnFkey(7).Text)
                End Sub), App.Key(Keys.F1))
        End Using
    End Sub

    <Fact>
    Public Sub ReversedStoreRange_ThenF5_ShowsMessage17AndNoReport()
        Using db As New TestDb
            App.Settings(db)
            App.Run(App.Screen(
                Sub(f)
                    ' From 5 above To 1 reverses the store range. App.Leave on the To box runs the
                    ' check that sets the error.
                    f.txt店舗From.Text = "5"
                    f.txt店舗To.Text = "1"
                    App.Leave(f.txt店舗To)
                End Sub),
                App.Key(Keys.F5),
                App.Screen(
                Sub(f)
                    ' After F5 the error flag is still on and the range message is shown.
                    Assert.True(f.mblnERR_On)
                    Assert.Equal("条件に誤りがあります。範囲を確認してください。", f.CntFP.mlblMsg.Text)
                    Assert.Equal(0, gFrm特別集計.gintInType)            'nothing fetched
                    Assert.Equal(0, gobjCommDB.mintPrintSEQ_999)        'nothing printed
                End Sub), App.Key(Keys.F1))
        End Using
    End Sub

    <Fact>
    Public Sub F3_PutsTheRangesBackAndClearsTheError()
        Using db As New TestDb
            App.Settings(db)
            App.Run(App.Screen(
                Sub(f)
                    ' The date is entered and left, then txt品番From is set without leaving it. The
                    ' error flag must already be on before F3 is pressed.
                    f.txt日付From.Text = "2027/01/01"
                    App.Leave(f.txt日付From)
                    f.txt品番From.Text = "X"
                    Assert.True(f.mblnERR_On)
                End Sub),
                App.Key(Keys.F3),
                App.Screen(
                Sub(f)
                    ' F3 puts txt店舗From back to 99999, txt日付From back to today and txt品番From back
                    ' to a single space. It also clears the message and sets mblnChk_Cancel.
                    Assert.Equal({"99999", Format(Now, "yyyy/MM/dd"), " "}, {f.txt店舗From.Text, f.txt日付From.Text, f.txt品番From.Text})
                    Assert.False(f.mblnERR_On)
                    Assert.Equal("", f.CntFP.mlblMsg.Text)
                    Assert.True(f.mblnChk_Cancel)
                End Sub), App.Key(Keys.F1))
        End Using
    End Sub

    <Fact>
    Public Sub ShiftF1_RefusesAnUnknownOperator_TakesAKnownOne_AndF1SavesIt()
        Using db As New TestDb
            ' db.Sample() supplies the operators: 123 must exist there with level 3 and 999 must
            ' not.
            db.Sample()
            App.Settings(db)
            ' Shift+F1 opens the 担当者 dialog. Answering 999 gives the not-registered message and
            ' leaves header slot 8 at 00000 and glngIni担当者 at 0.
            App.Run(App.Key(Keys.F1 Or Keys.Shift), App.Dialog("担当者", "999"),
                App.Screen(
                Sub(f)
                    Assert.Equal("担当者が登録されていません。", f.CntFP.mlblMsg.Text)
                    Assert.Equal({"00000", "0"}, {f.CntHP.mcntHP_NAME(8), CStr(f.glngIni担当者)})
                End Sub),
                App.Key(Keys.F1 Or Keys.Shift), App.Dialog("担当者", "123"),
                App.Screen(
                Sub(f)
                    ' A known operator appears zero-padded to five digits in header slot 8, and
                    ' gintIni担当Level takes its level, 3.
                    Assert.Equal({"00123", "123", "3"}, {f.CntHP.mcntHP_NAME(8), CStr(f.glngIni担当者), CStr(gintIni担当Level)})
                End Sub), App.Key(Keys.F1))
            ' This reads the settings after the program has ended, so the saved operator and level
            ' are the ones written at F1.
            Dim c As ClsCommDB = App.ReadSettings()
            Assert.Equal({"00123", "3"}, {c.Xml初期設定.Xml担当者, c.Xml初期設定.Xml担当Level})
        End Using
    End Sub

    <Fact>
    Public Sub RangeCheck_NumbersAsNumbers_品番AsText_DatesByDigits_TheBoxLimits_AndACorrection()
        Using db As New TestDb
            App.Settings(db)
            ' A first run writes the default definition file. It is then edited so the 取引区分 line
            ' ends in 0001, and the next run shows the txt委託 boxes.
            App.Run(App.Key(Keys.F1))
            File.WriteAllText(App.DefFile, File.ReadAllText(App.DefFile, App.SJIS).Replace("Dummy,取引区分 :     ,0000", "Dummy,取引区分 :     ,0001"), App.SJIS)
            ' check fills a From/To pair, leaves the To box and returns the error flag read
            ' through gFrmプリント範囲.
            Dim check As Func(Of NnsTextBox.NnsTextBox, String, NnsTextBox.NnsTextBox, String, Boolean) =
                Function(txtFrom, strFrom, txtTo, strTo)
                    txtFrom.Text = strFrom
                    txtTo.Text = strTo
                    App.Leave(txtTo)
                    Return gFrmプリント範囲.mblnERR_On
                End Function
            App.Run(App.Screen(
                Sub(f)
                    ' 9 to 10 passes, so store codes compare as numbers; as text, "9" would sort
                    ' after "10".
                    Assert.False(check(f.txt店舗From, "9", f.txt店舗To, "10"))
                    Assert.True(check(f.txt品番From, "B", f.txt品番To, "A"))
                    Assert.True(f.mblnERR_On)                          'another item still wrong
                    ' A10 to A9 passes because 品番 compares as text: at the second character, 1
                    ' sorts before 9.
                    Assert.False(check(f.txt品番From, "A10", f.txt品番To, "A9"))
                    ' The dates are compared by their digits: 20261231 above 20261201 fails, and
                    ' 20261130 below it passes.
                    Assert.True(check(f.txt日付From, "2026/12/31", f.txt日付To, "2026/12/01"))
                    Assert.False(check(f.txt日付From, "2026/11/30", f.txt日付To, "2026/12/01"))
                    Assert.DoesNotContain("条件に誤り", f.CntFP.mlblMsg.Text)     'the error message is gone
                    Assert.True(f.txt委託From.Visible)
                    ' 1 to 5 is flagged while 1 to 3 passes. The 委託 pair therefore enforces a
                    ' limit of its own beyond From not exceeding To.
                    Assert.True(check(f.txt委託From, "1", f.txt委託To, "5"))
                    Assert.False(check(f.txt委託From, "1", f.txt委託To, "3"))
                End Sub), App.Key(Keys.F1))
        End Using
    End Sub
End Class
