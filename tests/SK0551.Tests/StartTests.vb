''' <summary>Start and exit: mFrmSK0551's Load, Shown and FormClosed with the common parts.</summary>
Public Class StartTests

    <Fact>
    Public Sub Start_MakesSettingsAndDefinitions_ReadsMasters_ShowsHeader()
        Using db As New TestDb
            ' Under MAIN 999, SUB 40 carries 1 and SUB 28 carries 2. The asserts below expect
            ' these in the store-lock values and in gintIniCYOUAI.
            db.Sample().Exec("INSERT INTO SNAME (KAISYA, MAIN, SUB, VALUE1) VALUES (1, 999, 40, 1), (1, 999, 28, 2)")
            ' With no INI folder, ReadSettings creates the settings with defaults: store 99999 and
            ' a connection naming database sk0551.
            If Directory.Exists(App.IniDir) Then Directory.Delete(App.IniDir, True)
            Dim c As ClsCommDB = App.ReadSettings()         'no INI folder: made with the defaults
            Assert.Equal("99999", c.Xml初期設定.Xml処理店舗)
            Assert.Contains("Database=sk0551", c.Xml初期設定.Xmlオラクル)
            ' Xml名称 becomes header slot 1.
            App.Settings(db, Sub(s) s.Xml初期設定.Xml名称 = "テスト名称")
            App.Run(App.Screen(
                Sub(f)
                    ' The header slots hold the title, the name, the version, 1 in slots 4 and 6,
                    ' and operator 00000.
                    Assert.Equal({"品番割引設定確認表", "テスト名称", gstrVER, "1", "1", "00000"},
                                 {f.CntHP.mcntHP_NAME(0), f.CntHP.mcntHP_NAME(1), f.CntHP.mcntHP_NAME(2), f.CntHP.mcntHP_NAME(4), f.CntHP.mcntHP_NAME(6), f.CntHP.mcntHP_NAME(8)})
                    Assert.StartsWith("Ver ", gstrVER)
                    Assert.Equal("SK0551品番割引設定確認表", f.Text)
                    Assert.Equal(1, gintSyohnTenpoLock)
                    Assert.Equal(1, gobjSyohn.mintSyohnTenpoLock)
                    Assert.Equal(2, gintIniCYOUAI)
                    Assert.Equal({4, 20}, {gint期首, gint締日})
                    Assert.Equal("東京都千代田区", gstrSysADDR)
                End Sub), App.Key(Keys.F1))
            ' Start writes the definition file, and it carries the report title.
            Assert.Contains("品番割引設定確認表", String.Join("", App.ReadSJIS(App.DefFile)))
        End Using
    End Sub

    <Fact>
    Public Sub Start_ShowsADefinitionFileEditedByHand()
        Using db As New TestDb
            App.Settings(db)
            App.Run(App.Key(Keys.F1))                       'writes the default definition file
            Dim strText As String = File.ReadAllText(App.DefFile, App.SJIS)
            ' The new title is padded to the old width, and the header shows it trimmed. Setting
            ' the 品番 line to 0000 hides txt品番From.
            strText = strText.Replace("品番割引設定確認表  ", "割引一覧表        ")
            strText = strText.Replace("Dummy,品番*: 　　　　,0001", "Dummy,品番*: 　　　　,0000")
            File.WriteAllText(App.DefFile, strText, App.SJIS)
            App.Run(App.Screen(
                Sub(f)
                    Assert.Equal("割引一覧表", f.CntHP.mcntHP_NAME(0))
                    Assert.False(f.txt品番From.Visible)
                    Assert.True(f.txt店舗From.Visible)
                End Sub), App.Key(Keys.F1))
        End Using
    End Sub

    <Fact>
    Public Sub Start_WithADefinitionFileThatCannotBeParsed_ShowsMessage90AndEnds()
        Using db As New TestDb
            App.Settings(db)
            ' The XML is cut short, so start fails. The only message shown is the read failure,
            ' and the range form is never assigned.
            File.WriteAllText(App.DefFile, "<XmlData><Xml名称>", App.SJIS)
            App.Run(App.Message())
            Assert.Equal({"画面定義ファイルを読み込めませんでした。"}, App.Messages)
            Assert.Null(gFrmプリント範囲)                  'closed without showing the range screen
        End Using
    End Sub

    <Fact>
    Public Sub Start_WithoutTheStoreLockRow_LeavesTheLockAt0()
        Using db As New TestDb
            ' Without db.Sample() only SUB 73 exists. gintEOSCD takes its 5 while the store lock
            ' stays at 0.
            db.Exec("INSERT INTO SNAME (KAISYA, MAIN, SUB, VALUE1) VALUES (1, 999, 73, 5)")
            App.Settings(db)
            App.Run(App.Screen(
                Sub(f)
                    Assert.Equal(0, gintSyohnTenpoLock)
                    Assert.Equal(5, gintEOSCD)
                    Assert.Equal("", gstrSysNM)             'no system row either
                End Sub), App.Key(Keys.F1))
        End Using
    End Sub

    <Fact>
    Public Sub F1_EndsTheProgram_AndSavesOperatorLevelAndLastCsvFolder()
        Using db As New TestDb
            App.Settings(db, Sub(s)
                                 s.Xml初期設定.Xml担当者 = "00042"
                                 s.Xml初期設定.Xml担当Level = "2"
                                 s.Xml初期設定.XmlCSV_WRITE_PATHLast = "/tmp/last"
                             End Sub)
            App.Run(App.Screen(
                Sub(f)
                    ' Both the module-level copy and the form copy of the operator are set. The
                    ' value saved at exit appears padded as 00077.
                    glngIni担当者 = 77                      'as Shift+F1 would leave it
                    f.glngIni担当者 = 77
                    gintIni担当Level = 5
                End Sub), App.Key(Keys.F1))
            ' F1 closes mcnnMate and writes the settings, and XmlCSV_WRITE_PATHLast comes back as
            ' it was set.
            Assert.Equal(Data.ConnectionState.Closed, App.CommDB.mcnnMate.State)
            Dim c As ClsCommDB = App.ReadSettings()
            Assert.Equal({"00077", "5", "/tmp/last"}, {c.Xml初期設定.Xml担当者, c.Xml初期設定.Xml担当Level, c.Xml初期設定.XmlCSV_WRITE_PATHLast})
        End Using
    End Sub
End Class
