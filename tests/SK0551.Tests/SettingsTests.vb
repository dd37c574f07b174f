''' <summary>Shift+F5 設定: the printer of the report.</summary>
Public Class SettingsTests

    <Fact>
    Public Sub ShiftF5_CancelKeepsTheFile_OKSavesThePrinter_F6PrintsThere_AndTheNextStartShowsIt()
        Using db As New TestDb
            db.Sample()
            App.Settings(db)
            ' AR_SPOOL sends printing to a temp folder. Each printer gets a subfolder named after
            ' it, checked below for PRN1.
            Dim strSpool As String = App.TempFile("")
            Environment.SetEnvironmentVariable("AR_SPOOL", strSpool)
            Dim bytDef() As Byte = Nothing
            App.Run(App.Screen(Sub(f)
                                   ' The definition file bytes are captured first, so that Cancel
                                   ' (a Nothing answer) can be checked to leave the file
                                   ' byte-for-byte unchanged.
                                   bytDef = File.ReadAllBytes(App.DefFile)
                                   f.txt店舗From.Text = "0"
                                   f.txt日付From.Text = "2026/12/15"
                               End Sub),
                    App.Key(Keys.F5 Or Keys.Shift), App.Dialog("設定", Nothing),
                    App.Screen(Sub(f) Assert.Equal(bytDef, File.ReadAllBytes(App.DefFile))),
                    App.Key(Keys.F5 Or Keys.Shift), App.Dialog("設定", "PRN1"),
                    App.Screen(Sub(f) Assert.Equal({"PRN1", "PRN1"}, {f.CntHP.mcntHP_NAME(11), gstrPrinterNm})),
                    App.Key(Keys.F6), App.Key(Keys.F1))
            ' One PNG under PRN1 shows F6 printed to the printer chosen in the dialog. The saved
            ' file and the header on a fresh run show that the choice persisted.
            Assert.Equal(1, Directory.GetFiles(Path.Combine(strSpool, "PRN1"), "*.png").Length)
            Assert.Contains("<Xmlプリンター>PRN1</Xmlプリンター>", File.ReadAllText(App.DefFile, App.SJIS))
            App.Run(App.Screen(Sub(f) Assert.Equal("PRN1", f.CntHP.mcntHP_NAME(11))), App.Key(Keys.F1))
        End Using
    End Sub
End Class
