''' <summary>
''' 帳票出力：RptSK0551_Out を作成して実行し、gintPrintType 1 は画面に表示、2 は gstrPrinterNm
''' （空なら既定のプリンター）に印字、3 は gobjCommDB.mstrCSV_Write_File_Name にＰＤＦで書き出す。
''' </summary>
Public Class mFrmRptPrint
    Inherits Form

    Public ReadOnly mViewer As New DataDynamics.ActiveReports.Viewer.Viewer With {.Dock = DockStyle.Fill}

    Public Sub New()
        Text = gstrPGMID & " " & gHeaderTitle
        ClientSize = New Size(1160, 760)
        StartPosition = FormStartPosition.CenterScreen
        KeyPreview = True
        Controls.Add(mViewer)
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.Escape Then Close()
        MyBase.OnKeyDown(e)
    End Sub

    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        MyBase.OnShown(e)
        ' The report runs only after the window is shown. For types 2 and 3 the window closes
        ' itself once the output is written.
        Dim rpt As New RptSK0551_Out
        gcntFP = gFrmプリント範囲.CntFP
        ' Cycles from 1 to 999: 998 becomes 999, and 999 becomes 1.
        gobjCommDB.mintPrintSEQ_999 = gobjCommDB.mintPrintSEQ_999 Mod 999 + 1
        rpt.Run()
        ' Any other print type leaves the window open with an empty viewer.
        Select Case gintPrintType
            Case 1
                mViewer.Document = rpt.Document
            Case 2
                ' An empty name falls back to the default printer's name, read from a new
                ' PrinterSettings.
                rpt.Document.Print(If(gstrPrinterNm = "", New Printing.PrinterSettings().PrinterName, gstrPrinterNm))
                Close()
            Case 3
                Call New DataDynamics.ActiveReports.Export.Pdf.PdfExport().Export(rpt.Document, gobjCommDB.mstrCSV_Write_File_Name)
                Close()
        End Select
    End Sub
End Class
