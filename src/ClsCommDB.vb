''' <summary>
''' 共通ＤＢ処理：初期設定ファイル、データベース接続、メッセージ、ＣＳＶ／ＰＤＦ書出しファイル
''' </summary>
Public Class ClsCommDB

    ''' <summary>
    ''' Mirrors the settings XML one element per field, and every value is held as text, so numeric
    ''' and flag settings such as Xml処理店舗 or XmlLOG are converted by whoever reads them. Because
    ''' XmlSerializer maps elements by field name, renaming a field changes which element it reads
    ''' and writes.
    ''' </summary>
    Public Structure 初期設定Data          '初期設定情報（XML形式）
        Public Xml会社 As String
        Public Xml店舗 As String
        Public Xml名称 As String
        Public Xml端末 As String
        Public Xml端末名称 As String
        Public Xml担当者 As String
        Public Xml複数起動 As String
        Public Xmlオラクル As String          'データベース接続文字列
        Public XmlCSV_READ_PATH As String
        Public XmlCSV_READ_PATHLast As String
        Public XmlCSV_READ_Last As String
        Public XmlCSV_WRITE_PATH As String
        Public XmlCSV_WRITE_PATHLast As String
        Public XmlCSV_WRITE_Last As String
        Public XmlEXCEL_PATH As String
        Public XmlPDF_PATH As String
        Public XmlLOG_PATH As String
        Public XmlLOG As String
        Public Xml端末Level As String
        Public Xml担当Level As String
        Public XmlメンテMode As String
        Public Xml実行チェック As String
        Public XmlSuperPassWord As String
        Public XmlPrintNo As String
        Public Xml検索 As String
        Public Xml処理店舗 As String
        Public Xmlプリンター As String
        Public Xml週開始曜日 As String
        Public Xml下代表示 As String
        Public XmlTotalPage As String
    End Structure

    ''' <summary>
    ''' Current settings: pfc共通開始 replaces the whole structure, and psb共通終了 writes it back to the
    ''' file.
    ''' </summary>
    Public Xml初期設定 As New 初期設定Data
    ''' <summary>
    ''' Single connection opened by pfcDBOpen; pfcGetSysdate and FncGET_MSG query through it, so
    ''' they need pfcDBOpen to have succeeded first.
    ''' </summary>
    Public mcnnMate As New Npgsql.NpgsqlConnection
    ''' <summary>
    ''' Application folder, which must be set before pfc共通開始 or psb共通終了 because the settings file
    ''' path is built from it.
    ''' </summary>
    Public mstrPATH As String
    ''' <summary>
    ''' Filled by pfcGetSysdate from the database server's clock, not the client's.
    ''' </summary>
    Public mintSYSDATE As Integer
    Public mintSYSDATE_Time As Integer
    ''' <summary>
    ''' Set only when FncGET_MSG finds a message; on no match or an error it keeps its previous
    ''' text.
    ''' </summary>
    Public mstrMsg_1 As String = ""
    Public mintPrintSEQ_999 As Integer

    ''' <summary>
    ''' Inputs for pfcCSV_Write_Main, which updates mstrCSV_Write_Path to the folder picked so the
    ''' next dialog opens there.
    ''' </summary>
    Public mstrCSV_Write_Title As String
    Public mstrCSV_Write_Path As String
    Public mstrCSV_Write_Name As String
    Public mstrCSV_Write_Filter As String
    Public mstrCSV_Write_Filter_Chk As String
    ''' <summary>
    ''' Target of pfcCSV_Write_Item; replaced only when the dialog returns OK.
    ''' </summary>
    Public mstrCSV_Write_File_Name As String = ""
    Public mintCSV_Write_Status As Integer

    ''' <summary>
    ''' Appended to mstrPATH by plain concatenation; the INI folder is created by pfc共通開始 when the
    ''' file is missing.
    ''' </summary>
    Private mstr初期設定_File As String = "\INI\初期設定.xml"
    ''' <summary>
    ''' The settings file and the CSV output are both read and written in Shift_JIS.
    ''' </summary>
    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' One serializer serves both reading in pfc共通開始 and writing in psb共通終了.
    ''' </summary>
    Private serializer As New System.Xml.Serialization.XmlSerializer(GetType(初期設定Data))

    '------------------------------------------------------------------------------------------
    '   機能：初期設定ファイルを読む（ないときは既定値で作成する）
    '   返値：False 読めなかった
    '------------------------------------------------------------------------------------------
    Public Function pfc共通開始(ByVal objDummy As Object) As Boolean
        Try
            ' On first run the defaults are written to disk first, so the read below always goes
            ' through the file and brings back exactly what was stored.
            If Not System.IO.File.Exists(mstrPATH & mstr初期設定_File) Then
                ' CreateDirectory does nothing when the folder already exists.
                System.IO.Directory.CreateDirectory(mstrPATH & "\INI")
                subInit_NoFile()
                psb共通終了()
            End If
            Using sr As New System.IO.StreamReader(mstrPATH & mstr初期設定_File, Shift_JIS)
                ' Deserialize replaces every field; a missing file, malformed XML or a write
                ' failure on first run lands in Catch, returning False and leaving Xml初期設定
                ' unchanged.
                Xml初期設定 = CType(serializer.Deserialize(sr), 初期設定Data)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub subInit_NoFile()
        ' The user's Personal (Documents) folder becomes the default for every read, write, Excel,
        ' PDF and log path.
        Dim strHome As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        With Xml初期設定
            .Xml会社 = "1"
            .Xml店舗 = "1"
            .Xml名称 = "販売管理システム"
            .Xml端末 = "1"
            .Xml端末名称 = "端末1"
            .Xml担当者 = "00000"
            .Xml複数起動 = "0"
            ' Default connection string, pointing at a local PostgreSQL server.
            .Xmlオラクル = "Host=localhost;Port=5432;Username=postgres;Database=sk0551"
            .XmlCSV_READ_PATH = strHome
            .XmlCSV_READ_PATHLast = strHome
            .XmlCSV_READ_Last = "1"
            .XmlCSV_WRITE_PATH = strHome
            .XmlCSV_WRITE_PATHLast = strHome
            .XmlCSV_WRITE_Last = "1"
            .XmlEXCEL_PATH = strHome
            .XmlPDF_PATH = strHome
            .XmlLOG_PATH = strHome
            .XmlLOG = "0"
            .Xml端末Level = "0"
            .Xml担当Level = "0"
            .XmlメンテMode = "0"
            .Xml実行チェック = "False"
            .XmlSuperPassWord = "0"
            .XmlPrintNo = "1"
            .Xml検索 = "0"
            ' The same 99999 appears in Frmプリント範囲.OnLoad, where any other gintIni処理店舗 value locks
            ' the store range to one store.
            .Xml処理店舗 = "99999"
            .Xmlプリンター = ""
            .Xml週開始曜日 = "0"
            .Xml下代表示 = "0"
            .XmlTotalPage = "0"
        End With
    End Sub

    '------------------------------------------------------------------------------------------
    '   機能：初期設定を初期設定ファイルに書き戻す
    '------------------------------------------------------------------------------------------
    Public Sub psb共通終了()
        ' Overwrites the whole file (append False). There is no Try here, so a write error
        ' propagates to the caller; inside pfc共通開始 its Try turns it into False.
        Using sw As New System.IO.StreamWriter(mstrPATH & mstr初期設定_File, False, Shift_JIS)
            serializer.Serialize(sw, Xml初期設定)
        End Using
    End Sub

    Public Function pfcDBOpen() As Boolean
        Try
            ' The connection string comes from the settings, so pfc共通開始 must run first; calling
            ' Open on an already open connection throws, which returns False.
            mcnnMate.ConnectionString = Xml初期設定.Xmlオラクル
            mcnnMate.Open()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    '------------------------------------------------------------------------------------------
    '   機能：データベースの日付(yyyyMMdd)・時刻(HHmmss)を取得する
    '------------------------------------------------------------------------------------------
    Public Sub pfcGetSysdate()
        ' Rows(0) relies on now() always giving one row; there is no Try, so a closed connection
        ' or query error propagates to the caller.
        Dim dr As DataRow = FncDataTable_Get(mcnnMate, "SELECT to_char(now(), 'YYYYMMDD'), to_char(now(), 'HH24MISS')").Rows(0)
        ' CInt drops leading zeros, so a time text of 093015 becomes 93015.
        mintSYSDATE = CInt(dr(0))
        mintSYSDATE_Time = CInt(dr(1))
    End Sub

    '------------------------------------------------------------------------------------------
    '   機能：メッセージ番号 intFrom～intTo の最初のメッセージを mstrMsg_1 に取得する
    '   返値：False 該当なし
    '------------------------------------------------------------------------------------------
    Public Function FncGET_MSG(ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
        Try
            ' ORDER BY NO makes row 0 the lowest number in the range: with messages 12 and 15
            ' present, FncGET_MSG(10, 20) returns message 12.
            Dim dtb As DataTable = FncDataTable_Get(mcnnMate, "SELECT MSG FROM MSG WHERE NO BETWEEN @p0 AND @p1 ORDER BY NO", intFrom, intTo)
            If dtb.Rows.Count = 0 Then Return False
            ' A NULL MSG makes CStr throw, which is caught and reported as False.
            mstrMsg_1 = CStr(dtb.Rows(0)(0))
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    '------------------------------------------------------------------------------------------
    '   機能：書出しファイル選択ダイヤログ
    '   結果：mintCSV_Write_Status  0:選択 1:ファイル名・パス不正 2:中止
    '------------------------------------------------------------------------------------------
    Public Sub pfcCSV_Write_Main()
        Using dlg As New SaveFileDialog
            dlg.Title = mstrCSV_Write_Title
            dlg.InitialDirectory = mstrCSV_Write_Path
            dlg.FileName = mstrCSV_Write_Name
            dlg.Filter = mstrCSV_Write_Filter
            ' Cancel or closing the dialog gives status 2 and leaves the file name and path fields
            ' as they were.
            If dlg.ShowDialog() <> DialogResult.OK Then
                mintCSV_Write_Status = 2
                Exit Sub
            End If
            mstrCSV_Write_File_Name = dlg.FileName
            ' The folder is remembered even when the check below then gives status 1.
            mstrCSV_Write_Path = System.IO.Path.GetDirectoryName(dlg.FileName)
            ' The name must end with mstrCSV_Write_Filter_Chk, compared case-insensitively: with
            ' ".csv", Sales.CSV passes but Sales.txt gives 1. A typed folder that does not exist
            ' also gives 1.
            If dlg.FileName.EndsWith(mstrCSV_Write_Filter_Chk, StringComparison.OrdinalIgnoreCase) AndAlso System.IO.Directory.Exists(mstrCSV_Write_Path) Then
                mintCSV_Write_Status = 0
            Else
                mintCSV_Write_Status = 1
            End If
        End Using
    End Sub

    '------------------------------------------------------------------------------------------
    '   機能：書出しファイルに１行書く（blnAppend False で新規）
    '------------------------------------------------------------------------------------------
    Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strData As String) As Boolean
        Try
            ' The file is opened and closed for each line: False creates or truncates it, and True
            ' appends. A caller therefore writes the first line with False and the rest with True.
            Using sw As New System.IO.StreamWriter(mstrCSV_Write_File_Name, blnAppend, Shift_JIS)
                ' WriteLine adds Environment.NewLine after the data, so strData carries no line
                ' ending of its own.
                sw.WriteLine(strData)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
