''' <summary>F5 表示, F6 即印字, F7 ＰＤＦ, and RptSK0551_Out's own branches.</summary>
Public Class ReportTests

    ''' <summary>
    ''' This builds one screen step: store from 0, a single day 20261215, and rbn3_1 checked when
    ''' each store should start a new page.
    ''' </summary>
    Private Shared Function Ranges(ByVal blnStoreBreak As Boolean) As RunStep
        Return App.Screen(Sub(f)
                              f.txt店舗From.Text = "0"
                              f.txt日付From.Text = "2026/12/15"
                              f.txt日付To.Text = "2026/12/15"
                              If blnStoreBreak Then f.rbn3_1.Checked = True
                          End Sub)
    End Function

    <Fact>
    Public Sub F5_ShowsThePagesInAPreview_店舗改頁する_GivesAPagePerStore()
        Using db As New TestDb
            db.Sample()
            App.Settings(db)
            Dim intPages As Integer
            ' The preview shows one PictureBox per page, so their count is the page count.
            ' mintPrintSEQ_999 is checked after Escape has closed the preview.
            App.Run(Ranges(True), App.Key(Keys.F5), App.Preview(Sub(f) intPages = f.mViewer.Controls.OfType(Of PictureBox).Count()),
                    App.Screen(Sub(f) Assert.Equal(1, gobjCommDB.mintPrintSEQ_999)), App.Key(Keys.F1))
            Assert.Equal(3, intPages)                          'stores 1, 2 and 全店舗
        End Using
    End Sub

    <Fact>
    Public Sub F6_PrintsThePagesToThePrinterSpool()
        Using db As New TestDb
            db.Sample()
            App.Settings(db)
            Dim strSpool As String = App.TempFile("")
            ' Spooled pages are written as PNG files under the folder named by AR_SPOOL. Store
            ' break is on, so the expected three files match the three preview pages.
            Environment.SetEnvironmentVariable("AR_SPOOL", strSpool)
            App.Run(Ranges(True), App.Key(Keys.F6), App.Screen(Sub(f) Assert.Equal("データ表示...", f.CntFP.mlblMsg.Text)), App.Key(Keys.F1))
            Assert.Equal(3, Directory.GetFiles(strSpool, "*.png", SearchOption.AllDirectories).Length)
        End Using
    End Sub

    <Fact>
    Public Sub F7_WritesThePagesToTheChosenPdf_CancelWritesNothing()
        Using db As New TestDb
            db.Sample()
            App.Settings(db)
            Dim strFile As String = App.TempFile(".pdf")
            ' Store break is off, so every line fits on one page. The first F7 is cancelled, and
            ' only the second writes strFile.
            App.Run(Ranges(False),
                    App.Key(Keys.F7), App.Dialog("品番割引設定確認表ＰＤＦ書出し", Nothing),
                    App.Screen(Sub(f) Assert.Equal("ファイル保存が中止されました。", f.CntFP.mlblMsg.Text)),
                    App.Key(Keys.F7), App.Dialog("品番割引設定確認表ＰＤＦ書出し", strFile),
                    App.Screen(Sub(f) Assert.Equal(1, gobjCommDB.mintPrintSEQ_999)), App.Key(Keys.F1))
            ' Import mode is enough to read the page count.
            Using pdf = PdfSharp.Pdf.IO.PdfReader.Open(strFile, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
                Assert.Equal(1, pdf.PageCount)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub F5_WithAFreeSelectionStoreItem_FetchesTheItemsInitialStores()
        Using db As New TestDb
            db.Sample()
            App.Settings(db)
            App.Run(App.Key(Keys.F1))                          'writes the default definition file
            ' The store item's flag field changes from 0001 to 0011, keeping Shift_JIS. The next
            ' run leaves the store range untouched, so F5 falls back to the item's initial store,
            ' 99999 for both bounds.
            File.WriteAllText(App.DefFile, File.ReadAllText(App.DefFile, App.SJIS).Replace("Dummy,店舗*:         ,0001", "Dummy,店舗*:         ,0011"), App.SJIS)
            App.Run(App.Screen(Sub(f)
                                   f.txt日付From.Text = "2026/12/15"
                                   f.txt日付To.Text = "2026/12/15"
                               End Sub), App.Key(Keys.F5),
                    App.Preview(Sub(f) Assert.Equal({99999, 99999}, {gFrm特別集計.gintInTenpo_F, gFrm特別集計.gintInTenpo_T})), App.Key(Keys.F1))
        End Using
    End Sub

    ''' <summary>The store item's flag for Report (0: hidden, 11: free selection).</summary>
    Private Shared mintStoreFlag As Integer

    ''' <summary>Runs RptSK0551_Out on these rows (TENPO, CD, TYPE, WARITU, JAN) as the print form does; the texts of each page.</summary>
    Private Shared Function Report(ByVal db As TestDb, ByVal ParamArray rows()() As Object) As List(Of String())
        ' Only the globals RptSK0551_Out reads are rebuilt here, so gintIniTotalPage, gintRbnFlag1
        ' and gintRbnFlag3 come from the caller. This is workable only because the harness turns
        ' off test parallelization.
        Dim pages As New List(Of String())
        App.OnUi(Sub()
                     Using cnn As New NpgsqlConnection(db.ConnectionString)
                         cnn.Open()
                         gintIni会社 = 1
                         ' Store names such as 本店 and 支店 are read through gobjTenpo from the
                         ' Sample TENPO rows.
                         gobjTenpo = New ClsTenpo With {.mcnnMate = cnn}
                         gobjCommDB = New ClsCommDB
                         gcntFP = New CntFP
                         gFrmプリント範囲 = New Frmプリント範囲 With {.gudt項目Data = New 項目Data(27) {}}
                         gFrmプリント範囲.gudt項目Data(1) = New 項目Data With {.mintFlag = mintStoreFlag, .mstrName = "店舗*:"}
                         gudtラジオボックス項目Data = New ボックス項目Data(3) {}
                         gudt帳票ヘッダー項目Data = New 帳票ヘッダー項目Data(4) {}
                         gdtbMain = New DataTable
                         ' Every Long column defaults to 20261201, so any column a row leaves out
                         ' prints as the date 2026/12/01.
                         For Each strCol In {"TENPO", "CD", "TYPE", "WARITU", "JAN", "STRDATE", "ENDDATE", "MAKER", "UKINS"}
                             gdtbMain.Columns.Add(strCol, GetType(Long)).DefaultValue = 20261201
                         Next
                         ' Each string column defaults to its own name, so a test can count how
                         ' often "NM" or "HINBAN" is printed.
                         For Each strCol In {"NM", "HINBAN", "HINBANNM", "MAKERNM", "JANNM"}
                             gdtbMain.Columns.Add(strCol, GetType(String)).DefaultValue = strCol
                         Next
                         ' Each row's values fill the columns in the order they were added: TENPO,
                         ' CD, TYPE, WARITU, JAN. The rest keep their defaults.
                         For Each r In rows
                             gdtbMain.Rows.Add(r)
                         Next
                         Dim rpt As New RptSK0551_Out
                         rpt.Run()
                         ' The text of every item is collected page by page after Run has laid out
                         ' the document.
                         For Each p As Page In rpt.Document.Pages
                             pages.Add(p.Items.Select(Function(i) p.ItemText(i)).ToArray())
                         Next
                     End Using
                 End Sub)
        Return pages
    End Function

    <Fact>
    Public Sub Report_StoreBreakPutsEachStoreOnItsPageWithItsNameInTheHeader_AndTotalPageShowsTheCount_AndAFreeStoreSelectionIsNamed()
        Using db As New TestDb
            db.Sample()
            gintIniTotalPage = 0
            gintRbnFlag3 = 1
            Dim pages = Report(db, {1, 1, 0, 15, 0}, {2, 2, 0, 15, 0})
            Assert.Equal(2, pages.Count)
            Assert.Contains("本店", pages(0))
            Assert.Contains("支店", pages(1))
            ' Contains and DoesNotContain compare whole item texts, not substrings. With
            ' gintIniTotalPage 0, "2" appears only as page 2's number.
            Assert.DoesNotContain("2", pages(0))               'page numbers: 1 on the first page
            Assert.Contains("2", pages(1))
            gintIniTotalPage = 1
            pages = Report(db, {1, 1, 0, 15, 0}, {2, 2, 0, 15, 0})
            Assert.Contains("2", pages(0))                     'the page count
            ' With gintRbnFlag3 at 2 there is no store break, so both stores share one page.
            gintRbnFlag3 = 2
            gintIniTotalPage = 0
            pages = Report(db, {1, 1, 0, 15, 0}, {2, 2, 0, 15, 0})
            Assert.Single(pages)
            Assert.Contains("支店", pages(0))                   'the store line of the second store
            mintStoreFlag = 11
            pages = Report(db, {1, 1, 0, 15, 0})
            ' The flag is set back before the assertion so a failure cannot leave free selection
            ' on for the next Report call.
            mintStoreFlag = 0
            Assert.Contains("自由選択", pages(0))
        End Using
    End Sub

    <Fact>
    Public Sub Report_RowsAfterTheFirstHideWhatRepeats_AndWARITUIsARateUnder100ElseAPrice()
        Using db As New TestDb
            db.Sample()
            gintIniTotalPage = 0
            gintRbnFlag3 = 2
            ' gintRbnFlag1 1 prints the product column, which is why JAN 4900000000035 can be
            ' asserted.
            gintRbnFlag1 = 1
            ' The WARITU values show the 100 split: 15 prints as "15%", 99 as "99%", and 1500 as
            ' the price "1,500".
            Dim page = Report(db, {1, 1, 0, 15, 4900000000011L}, {1, 1, 1, 1500, 4900000000028L}, {1, 1, 2, 99, 4900000000035L})(0)
            Assert.Equal(1, page.Count(Function(s) s = "NM"))          'TYPE 1 and 2 hide 管理番号, name and period
            Assert.Equal(2, page.Count(Function(s) s = "HINBAN"))      'TYPE 2 also hides 品番 and maker
            Assert.Equal(2, page.Count(Function(s) s = "2026/12/01"))  'one start and one end
            Assert.Contains("15%", page)
            Assert.Contains("1,500", page)
            Assert.Contains("99%", page)
            Assert.Contains("4900000000035", page)
        End Using
    End Sub
End Class
