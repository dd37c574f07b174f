''' <summary>The data behind every output (Frm特別集計 type 551 and the chain-wide expansion) and F8 ＣＳＶ.</summary>
Public Class DataCsvTests

    ''' <summary>
    ''' Runs the type-551 fetch the way the program does, on the shared UI thread. The connection
    ''' stays open for the whole modal dialog and is closed once the dialog returns. gintIni会社 is
    ''' set to 1 because every test row that should match belongs to company 1.
    ''' </summary>
    Private Shared Function Fetch(ByVal db As TestDb, ByVal intLock As Integer, ByVal intTenpoF As Integer, ByVal intTenpoT As Integer,
                                  ByVal intCdF As Integer, ByVal intCdT As Integer, ByVal strHinF As String, ByVal strHinT As String,
                                  ByVal intDateF As Integer, ByVal intDateT As Integer) As DataTable
        Dim dtb As DataTable = Nothing
        ' OnUi waits until the action has ended, so dtb is already assigned by the closure when
        ' Return reads it.
        App.OnUi(Sub()
                     Using cnn As New NpgsqlConnection(db.ConnectionString)
                         cnn.Open()
                         gintIni会社 = 1
                         Dim f As New Frm特別集計 With {.gcnnMate = cnn, .gintInType = 551, .gintSyohnTenpoLock = intLock,
                             .gintInTenpo_F = intTenpoF, .gintInTenpo_T = intTenpoT, .gintInCd_F = intCdF, .gintInCd_T = intCdT,
                             .gstrInHINBAN_F = strHinF, .gstrInHINBAN_T = strHinT, .gintInDate_F = intDateF, .gintInDate_T = intDateT}
                         ' No step closes this dialog, so ShowDialog returns only when the form
                         ' closes itself. A form that stayed open would hit OnUi's 120-second
                         ' timeout.
                         f.ShowDialog()
                         dtb = f.gdtbOutDataTable
                     End Using
                 End Sub)
        Return dtb
    End Function

    <Fact>
    Public Sub Fetch_TakesEachRangeBoundInclusive_AndPeriodsThatOverlapTheDates()
        Using db As New TestDb
            ' The columns are company, store, 管理番号, name, start, end, maker, 品番 and rate, and each
            ' name says whether the row is expected. Row 5 ends on 20261204, one day before the
            ' range starts, and row 4 starts on 20261216, one day after it ends. Row 10 sits on
            ' every upper bound: 20261215, CD 10 and 品番 'AZ'.
            db.Exec("INSERT INTO HINWARI VALUES
                (1, 1, 1, 'in: overlaps the start', 20261201, 20261210, 10, 'A1', 5), (1, 2, 2, 'out: store', 20261201, 20261231, 10, 'A1', 5),
                (1, 1, 11, 'out: 管理番号', 20261201, 20261231, 10, 'A1', 5), (1, 1, 3, 'out: 品番', 20261201, 20261231, 10, 'B1', 5),
                (1, 1, 4, 'out: starts after', 20261216, 20261231, 10, 'A1', 5), (1, 1, 5, 'out: ends before', 20261101, 20261204, 10, 'A1', 5),
                (1, 1, 6, 'in: overlaps the end, 品番 as text', 20261210, 20261220, 10, 'A10', 5), (1, 1, 7, 'in: covers', 20261101, 20261231, 10, 'A1', 5),
                (1, 1, 10, 'in: at every bound', 20261215, 20261215, 10, 'AZ', 5), (2, 1, 8, 'out: another company', 20261201, 20261231, 10, 'A1', 5)")
            ' The arguments are: lock 0, store 1 to 1, CD 1 to 10, 品番 "A" to "AZ", and dates
            ' 20261205 to 20261215. Compared as text, 'A10' falls between "A" and "AZ" while 'B1'
            ' falls after it. CD 11 exceeds the upper CD bound of 10.
            Dim dtb As DataTable = Fetch(db, 0, 1, 1, 1, 10, "A", "AZ", 20261205, 20261215)
            ' The CD values are sorted so the assertion does not depend on the order the fetch
            ' returns.
            Assert.Equal({1, 6, 7, 10}, dtb.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("CD"))).OrderBy(Function(i) i).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub Fetch_StoreLinesTakeTheProductsByTheStoreLock_ALineWithoutProductsAndAChainWideLineGiveOneRow()
        Using db As New TestDb
            db.Sample()
            For Each intLock In {0, 1}
                ' The bounds " " to "zzzzzzzzzzzzzzz" take in every 品番 in Sample. The 2025 line is
                ' dropped by the dates, so each remaining row is flattened to one comparable
                ' string.
                Dim rows = Fetch(db, intLock, 0, 99999, 0, 999999, " ", "zzzzzzzzzzzzzzz", 20261215, 20261215).Rows.Cast(Of DataRow)() _
                    .Select(Function(r) String.Join("|", r("TENPO"), r("CD"), r("MAKERNM"), r("HINBANNM"), r("JAN"), r("JANNM"), CInt(r("UKINS")))) _
                    .OrderBy(Function(s) s).ToArray()
                ' With lock 0, store 1 gets the products stored under store 0 (JAN …11 and …28).
                ' With lock 1 it gets only store 1's own product.
                Dim store1() As String = If(intLock = 0,
                    {"1|1|メーカーA|品番百|4900000000011|商品1|1100", "1|1|メーカーA|品番百|4900000000028|商品2|2200"},
                    {"1|1|メーカーA|品番百|4900000000042|本店商品|4400"})
                Assert.Equal(store1.Concat({"2|2|メーカーB|品番二百|" & If(intLock = 0, "4900000000035|商品3|3300", "0||0"),
                                            "2|5|メーカーC|品番三百|0||0", "99999|3|メーカーA|品番百|0||0"}).ToArray(), rows)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Settings writes a fresh INI pointing at this database before the program starts. The steps
    ''' set the ranges, press F8, answer the save dialog, check the end message, and press F1 to
    ''' leave.
    ''' </summary>
    Private Shared Function CsvRun(ByVal db As TestDb, ByVal blnItems As Boolean, ByVal strFile As String) As RunStep()
        App.Settings(db)
        Return {App.Screen(Sub(f)
                               f.txt店舗From.Text = "0"
                               f.txt日付From.Text = "2026/12/15"
                               f.txt日付To.Text = "2026/12/15"
                               If blnItems Then f.rbn1_1.Checked = True
                           End Sub),
                App.Key(Keys.F8), App.Dialog("品番割引設定確認表ＣＳＶ書出し", strFile),
                App.Screen(Sub(f) Assert.Equal("CSVファイル書出を終了しました。", f.CntFP.mlblMsg.Text)), App.Key(Keys.F1)}
    End Function

    <Fact>
    Public Sub F8_商品明細印字する_WritesEveryProductRow_SortedWithTheChainWideLineExpanded_AndKeepsTheFolder()
        Using db As New TestDb
            db.Sample()
            Dim strFile As String = App.TempFile(".csv")
            App.Run(CsvRun(db, True, strFile))
            Assert.Equal({"品番割引設定確認表(SK0551)", "",
                "店舗,店舗名称 ,管理番号,名称,開始日,終了日,品番,品番名称,ﾌﾞﾗﾝﾄﾞ,ﾌﾞﾗﾝﾄﾞ名称,売価(込),割引率,割引後金額,商品,",
                "1,本店,1,春セール,20261201,20261231,H100,品番百,10,メーカーA,1100,15,,4900000000011,",
                "1,本店,1,春セール,20261201,20261231,H100,品番百,10,メーカーA,2200,15,,4900000000028,",
                "2,支店,2,冬セール,20261210,20261220,H200,品番二百,20,メーカーB,3300,,2500,4900000000035,",
                "2,支店,5,新品番,20261201,20261231,H300,品番三百,30,メーカーC,0,20,,0,",
                "99999,全店舗,3,全店セール,20261101,20261231,H100,品番百,10,メーカーA,1100,10,,4900000000011,",
                "99999,全店舗,3,全店セール,20261101,20261231,H100,品番百,10,メーカーA,2200,10,,4900000000028,"}, App.ReadSJIS(strFile))
            ' The folder of the written file is stored back into 初期設定 as the last CSV path.
            Assert.Equal(Path.GetDirectoryName(strFile), App.ReadSettings().Xml初期設定.XmlCSV_WRITE_PATHLast)
        End Using
    End Sub

    <Fact>
    Public Sub F8_商品明細印字しない_KeepsTheFirstRowOfEachMakerAnd品番_WithoutTheProductColumn()
        Using db As New TestDb
            db.Sample()
            Dim strFile As String = App.TempFile(".csv")
            App.Run(CsvRun(db, False, strFile))
            Assert.Equal({"店舗,店舗名称 ,管理番号,名称,開始日,終了日,品番,品番名称,ﾌﾞﾗﾝﾄﾞ,ﾌﾞﾗﾝﾄﾞ名称,売価(込),割引率,割引後金額,",
                "1,本店,1,春セール,20261201,20261231,H100,品番百,10,メーカーA,1100,15,,",
                "2,支店,2,冬セール,20261210,20261220,H200,品番二百,20,メーカーB,3300,,2500,",
                "2,支店,5,新品番,20261201,20261231,H300,品番三百,30,メーカーC,0,20,,",
                "99999,全店舗,3,全店セール,20261101,20261231,H100,品番百,10,メーカーA,1100,10,,"}, App.ReadSJIS(strFile).Skip(2))
        End Using
    End Sub

    <Fact>
    Public Sub F8_CancelInTheDialog_WritesNothingAndShowsMessage22()
        Using db As New TestDb
            db.Sample()
            App.Settings(db)
            ' A Dialog step with Nothing presses the dialog's Cancel button.
            App.Run(App.Screen(Sub(f) f.txt店舗From.Text = "0"), App.Key(Keys.F8), App.Dialog("品番割引設定確認表ＣＳＶ書出し", Nothing),
                    App.Screen(Sub(f)
                                   Assert.Equal("CSVファイル書込みが中止されました。", f.CntFP.mlblMsg.Text)
                                   Assert.Equal("", gobjCommDB.mstrCSV_Write_File_Name)
                               End Sub), App.Key(Keys.F1))
        End Using
    End Sub

    <Fact>
    Public Sub F8_WhenNothingMatches_ShowsMessage15AndOpensNoDialog()
        Using db As New TestDb
            db.Sample()
            App.Settings(db)
            App.Run(App.Screen(Sub(f)
                                   ' Sample has no lines for store 3. The Message step closes the
                                   ' box and records its text, and the CSV title on the fresh
                                   ' ClsCommDB stays Nothing because the save dialog is never
                                   ' prepared.
                                   f.txt店舗From.Text = "3"
                                   f.txt店舗To.Text = "3"
                               End Sub), App.Key(Keys.F8), App.Message(),
                    App.Screen(Sub(f) Assert.Null(gobjCommDB.mstrCSV_Write_Title)), App.Key(Keys.F1))
            Assert.Equal({"対象データがありません。"}, App.Messages)
        End Using
    End Sub
End Class
