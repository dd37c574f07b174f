''' <summary>
''' 設定：帳票のプリンター。ＯＫで画面定義ファイルの Xmlプリンター に書き、gstrPrinterNm とヘッダーに反映する。
''' </summary>
Public Class FrmSK0551_設定
    Inherits Form

    ''' <summary>
    ''' DropDown style also accepts a typed name that is not in the installed list.
    ''' </summary>
    Public ReadOnly cmbプリンター As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDown, .Bounds = New Rectangle(20, 40, 360, 24)}
    Public WithEvents btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Bounds = New Rectangle(200, 85, 85, 28)}
    Public ReadOnly btnCancel As New Button With {.Text = "キャンセル", .DialogResult = DialogResult.Cancel, .Bounds = New Rectangle(295, 85, 85, 28)}

    Public Sub New()
        Text = "設定"
        ClientSize = New Size(400, 125)
        StartPosition = FormStartPosition.CenterScreen
        FormBorderStyle = FormBorderStyle.FixedDialog
        Controls.AddRange({New Label With {.Text = "プリンター", .Bounds = New Rectangle(20, 15, 200, 20)}, cmbプリンター, btnOK, btnCancel})
        AcceptButton = btnOK
        CancelButton = btnCancel
        ' Lists the printers installed on this machine.
        For Each strName As String In Printing.PrinterSettings.InstalledPrinters
            cmbプリンター.Items.Add(strName)
        Next
        ' Starts from the current printer name, even one that is not installed.
        cmbプリンター.Text = gstrPrinterNm
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        ' Re-reads the screen definition file, changes only Xmlプリンター, and writes the whole
        ' structure back, so the file's other settings are kept.
        Dim strFile As String = gstrAPL_PATH & gFrmプリント範囲.mstr画面定義_File
        Dim Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(mFrmSK0551.XmlData))
        Dim udtXml As mFrmSK0551.XmlData
        Using sr As New System.IO.StreamReader(strFile, Shift_JIS)
            udtXml = CType(serializer.Deserialize(sr), mFrmSK0551.XmlData)
        End Using
        ' Trimmed, so an empty or blank box stores an empty name.
        udtXml.Xmlプリンター = cmbプリンター.Text.Trim
        Using sw As New System.IO.StreamWriter(strFile, False, Shift_JIS)
            serializer.Serialize(sw, udtXml)
        End Using
        gstrPrinterNm = udtXml.Xmlプリンター
        ' Index 11 is the printer label in the header; mcntHP_Disp then shows the new name at
        ' once.
        gFrmプリント範囲.CntHP.mcntHP_NAME(11) = gstrPrinterNm
        gFrmプリント範囲.CntHP.mcntHP_Disp()
    End Sub
End Class
