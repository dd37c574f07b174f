' Produces a discount-by-product-number check list as a preview, a direct print, a PDF or a CSV
' file. The main form does the setup. On Load it opens or reuses the shared database connection,
' copies start-up settings and system values into module globals, and reads or creates the
' screen-definition XML, which it splits into field, checkbox, radio and report-header
' definitions. On Shown it hands those definitions and its event handlers to the print-range
' dialog gFrmプリント範囲, shows it modally, and closes when it returns. Keys pressed in that dialog
' reach gFrmプリント範囲_Out, which checks conditions, runs gFrm特別集計 to fill gdtbMain, then groups and
' outputs the rows.
Imports SK0551.ModSK0551_Main


Public Class mFrmSK0551
    ''' <summary>
    ''' Relative path of the definition file. subXml_画面定義_Read appends it to
    ''' Application.StartupPath, and Shown passes the same value to the print-range dialog, so both
    ''' forms refer to one file.
    ''' </summary>
    Dim mstr画面定義_File As String = "\INI\SK0551_品番割引確認表.xml"
    Dim mstrXml画面定義_File As String              '定義ﾌｧｲﾙ
    ''' <summary>
    ''' Used both to read the definition XML and to write the default one. A file edited by hand
    ''' must stay in Shift_JIS, or its Japanese captions will not read back correctly.
    ''' </summary>
    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")       '文字ｴﾝｺｰﾄﾞ
    ''' <summary>
    ''' Holds the deserialized definition. subXML_NoFile fills it with defaults when no file exists.
    ''' subXml_to_項目Data splits each of its comma-separated strings into the global definition
    ''' arrays.
    ''' </summary>
    Public mXml画面定義 As New XmlData
    ''' <summary>
    ''' XmlSerializer maps each public field of XmlData to an element of the same name. Renaming a
    ''' field therefore stops existing definition files from filling it.
    ''' </summary>
    Private serializer As New System.Xml.Serialization.XmlSerializer(GetType(XmlData))

    ''' <summary>
    ''' True only when Load opened the connection itself. FormClosed checks it so that a connection
    ''' that was already open when Load ran is left open.
    ''' </summary>
    Dim mblnDBOpen As Boolean           'DB OPEN FLAG

    Dim mdecRec_Cnt As Decimal = 0          '取得件数
    ''' <summary>
    ''' Row count of gdtbMain after grouping and optional removal in Fncデータ取得実行. Zero there leads to
    ''' the no-data message and a False result.
    ''' </summary>
    Dim mdecRec_Cnt_M As Decimal = 0         '取得件数
    Dim mdecRec_Cnt_T As Decimal = 0          '取得件数


    Dim mTxtBox As NnsTextBox.NnsTextBox 'ｶﾚﾝﾄフィールド
    Dim mintTag As Integer

    Dim mstrCommand As String           'Command格納
    ''' <summary>
    ''' Control index from the dialog's last Got event. gFrmプリント範囲_Got compares against it so that a
    ''' repeated focus on the same control does nothing.
    ''' </summary>
    Dim mintBakGot_e As Integer         'カレントコントロール番号

    Dim mblnBumonFree_Get As Boolean = False
    Dim mblnMakerFree_Get As Boolean = False
    Dim mblnkisetFree_Get As Boolean = False

    ''' <summary>
    ''' Each field holds one comma-separated record. Element 0 is never read. The remaining elements
    ''' sit at fixed positions, listed in the legend stored in Xml名称 and read by index in the
    ''' converter routines below.
    ''' </summary>
    Public Structure XmlData            '画面定義情報（XML形式）
        Public Xml名称 As String
        Public Xmlタイトル As String
        Public Xml店舗 As String
        Public Xml年月 As String
        Public Xml日付 As String
        Public Xml大分類 As String
        Public Xml分類 As String
        Public Xml部門 As String
        Public Xml仕入先 As String
        Public Xmlメーカー As String
        Public Xml商品 As String
        Public Xml得意先 As String
        Public Xml担当者 As String
        Public Xmlクラス As String
        Public Xml委託 As String
        Public Xmlレポート As String
        Public Xmlレジ As String
        Public Xml品番 As String
        Public Xmlカラー As String
        Public Xmlサイズ As String
        Public Xml季節 As String
        '
        Public Xml年月日 As String
        Public Xml年月日２ As String
        Public Xml年月日３ As String
        Public Xml年月日４ As String
        Public Xml年月日５ As String
        Public Xml店舗１ As String
        Public Xmlテンダー As String

        Public Xmlチェック1 As String
        Public Xmlチェック2 As String
        Public Xmlラジオ1 As String
        Public Xmlラジオ2 As String
        Public Xmlラジオ3 As String

        Public Xml帳票ヘッダーA As String
        Public Xml帳票ヘッダーB As String
        Public Xml帳票ヘッダーC As String
        Public Xml帳票ヘッダーD As String
        Public Xmlプリンター As String
    End Structure

    '------------------------------------------------------------------------------------------
    'MainProcedure
    '------------------------------------------------------------------------------------------
    <System.STAThread()> _
    Public Shared Sub Main()
        ' Application.Run keeps the message loop running until this form closes. That happens only
        ' after the modal print-range dialog opened in Shown has returned.
        System.Windows.Forms.Application.Run(New mFrmSK0551())
    End Sub

    ''' <summary>
    ''' Runs once the print-range dialog has returned and Me.Close is called. First the operator,
    ''' operator level and last CSV folder are copied back into the start-up settings. The operator
    ''' is formatted as five digits, so 123 becomes "00123", and the level as one digit. Then common
    ''' shutdown runs, the connection is closed if this form opened it, and every shared object is
    ''' released.
    ''' </summary>
    Private Sub mFrmSK0551_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        '構造体退避
        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast

        ' psb共通終了 runs while the connection is still open and after the settings structure has
        ' been updated, so the values written just above are the ones it sees.
        gobjCommDB.psb共通終了()

        ' A connection that Load found already open belongs to another owner, so it is closed only
        ' when mblnDBOpen is True.
        If mblnDBOpen Then gobjCommDB.mcnnMate.Close()

        ' After these assignments the globals refer to nothing. Any handler that runs later must
        ' check for Nothing, as gFrmプリント範囲_Lost does.
        gobjCommDB = Nothing
        gobjTenpo = Nothing
        gobjBumon = Nothing
        gobjTanto = Nothing
        gobjSystm = Nothing
        gobjSyohn = Nothing
        gobjKyaku = Nothing
        gobjSNAME = Nothing
        gobjEOSCD = Nothing
        gobjHINWARI = Nothing
        gFrmMs_Get = Nothing
        gFrm特別集計 = Nothing
        gFrmプリント範囲 = Nothing

    End Sub

    ''' <summary>
    ''' Prepares the shared environment in a fixed order. Common start-up comes first, then the
    ''' database connection, then wiring that connection and the common object into every helper.
    ''' After that the start-up settings are copied into globals, the screen definition is read, and
    ''' system and name-master values are looked up. A failure of either of the first two steps ends
    ''' the process with End. A definition file that cannot be read closes the form, which the
    ''' IsDisposed check after subXml_画面定義_Read detects.
    ''' </summary>
    Private Sub mFrmSK0551_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The version text is shown later in position 2 of the dialog's header panel.
        gstrVER = "Ver " + Me.ProductVersion
        gstrAPL_PATH = Application.StartupPath

        gobjCommDB.mstrPATH = gstrAPL_PATH
        '共通開始処理
        If Not gobjCommDB.pfc共通開始(Nothing) Then
            ' End stops the process immediately, so none of the remaining setup and none of the
            ' close handler runs.
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If

        ' mcnnMate is the module-level connection. If it is already open, it is handed to
        ' gobjCommDB and reused. Otherwise pfcDBOpen opens one on gobjCommDB, and that one is
        ' copied back to mcnnMate.
        If mcnnMate.State = ConnectionState.Closed Then
            '共通ＤＢのＯＰＥＮ処理
            If Not gobjCommDB.pfcDBOpen() Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            End If
            mcnnMate = gobjCommDB.mcnnMate
            mblnDBOpen = True
        Else
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False
        End If

        ' Every helper, the aggregation form and the print-range dialog get the same connection.
        ' These assignments must come before the lookups below, such as fncシステム_get and
        ' fncその他名_get, which use it.
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate
        gobjSyohn.mcnnMate = gobjCommDB.mcnnMate
        gobjKyaku.mcnnMate = gobjCommDB.mcnnMate
        gobjSNAME.mcnnMate = gobjCommDB.mcnnMate
        gobjEOSCD.mcnnMate = gobjCommDB.mcnnMate
        gobjHINWARI.mcnnMate = gobjCommDB.mcnnMate
        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate
        gFrm特別集計.gcnnMate = gobjCommDB.mcnnMate
        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate

        ' Most helpers also get the common object, so their message lookups and shared settings go
        ' through the same gobjCommDB instance.
        gobjTenpo.mobjcommDB = gobjCommDB
        gobjBumon.mobjcommDB = gobjCommDB
        gobjTanto.mobjcommDB = gobjCommDB
        gobjSyohn.mobjcommDB = gobjCommDB
        gobjKyaku.mobjcommDB = gobjCommDB
        gobjSNAME.mobjcommDB = gobjCommDB
        gobjEOSCD.mobjcommDB = gobjCommDB
        gobjHINWARI.mobjcommDB = gobjCommDB

        gFrmプリント範囲.gobjCommDB = gobjCommDB

        gobjCommDB.pfcGetSysdate()
        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time

        '構造体情報を取得（初期設定データが存在しないとき　ManMod_Code）
        gintIni会社 = CInt(gobjCommDB.Xml初期設定.Xml会社)
        gintIni店舗 = CInt(gobjCommDB.Xml初期設定.Xml店舗)
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = CInt(gobjCommDB.Xml初期設定.Xml端末)
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = CLng(gobjCommDB.Xml初期設定.Xml担当者)
        gintInt複数起動 = CInt(gobjCommDB.Xml初期設定.Xml複数起動)
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = CInt(gobjCommDB.Xml初期設定.XmlCSV_READ_Last)
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = CInt(gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last)
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG
        gintIni端末Level = CInt(gobjCommDB.Xml初期設定.Xml端末Level)
        gintIni担当Level = CInt(gobjCommDB.Xml初期設定.Xml担当Level)
        gintIniメンテMode = CInt(gobjCommDB.Xml初期設定.XmlメンテMode)
        gblnIni実行chk = CBool(gobjCommDB.Xml初期設定.Xml実行チェック)
        gintIniSuperPassWord = CInt(gobjCommDB.Xml初期設定.XmlSuperPassWord)
        gintIniPrintNo = CInt(gobjCommDB.Xml初期設定.XmlPrintNo)
        gintIni検索 = CInt(gobjCommDB.Xml初期設定.Xml検索)
        gintIni処理店舗 = CInt(gobjCommDB.Xml初期設定.Xml処理店舗)
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni週開始曜日 = CInt(gobjCommDB.Xml初期設定.Xml週開始曜日)
        gintIni下代表示 = CInt(gobjCommDB.Xml初期設定.Xml下代表示)
        gintIniTotalPage = CInt(gobjCommDB.Xml初期設定.XmlTotalPage)

        ' Command() returns the whole command line as one string. It must be stored before
        ' subXml_画面定義_Read, because subXml_to_項目Data splits it into gudtCommandData at its very
        ' end.
        mstrCommand = Command()
        subXml_画面定義_Read()
        If Me.IsDisposed Then Exit Sub                  '定義ファイルが読めず閉じたとき

        ' Clears the system record buffer, keys it by the company from the start-up settings and
        ' reads it. The year start, closing day, address, name and phone are then taken from
        ' element 0.
        gobjSystm.subシステム_Clear_All()
        gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社
        gobjSystm.fncシステム_get()

        gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME
        gint締日 = gobjSystm.mudtSYSTM(0).mintSIME
        ' Both address parts are trimmed and joined with no separator between them.
        gstrSysADDR = gobjSystm.mudtSYSTM(0).mstrADDR1.Trim & gobjSystm.mudtSYSTM(0).mstrADDR2.Trim
        gstrSysNM = gobjSystm.mudtSYSTM(0).mstrNM
        gstrSysTel = gobjSystm.mudtSYSTM(0).mstrTEL

        ' Each lookup below reads the name master by company, main key 999 and a sub number. The
        ' target variable is set to 0 first, so a lookup that returns False leaves 0. The sub 34
        ' lookup has no such reset here, so on failure gint数量少数桁 keeps whatever value it already
        ' had.
        gintIniCYOUAI = 0
        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 28
            If .fncその他名_get Then gintIniCYOUAI = Convert.ToInt32(.mudtSNAME(0).mdecVALUE1)
            .mudtSNAME(0).mlngSUB = 34                    '数量少数桁
            If .fncその他名_get Then gint数量少数桁 = Convert.ToInt32(.mudtSNAME(0).mdecVALUE1)
        End With

        ' The value from sub 40 is also handed to gobjSyohn here. Fncデータ取得実行 later passes it to
        ' gFrm特別集計.
        gintSyohnTenpoLock = 0
        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 40
            If .fncその他名_get Then gintSyohnTenpoLock = Convert.ToInt32(.mudtSNAME(0).mdecVALUE1)
        End With
        gobjSyohn.mintSyohnTenpoLock = gintSyohnTenpoLock


        ' Value from sub 73, or 0 when the lookup returns False.
        gintEOSCD = 0
        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 73
            If .fncその他名_get Then gintEOSCD = Convert.ToInt32(.mudtSNAME(0).mdecVALUE1)
        End With


        ' The date manager receives the week start day from the start-up settings and the year
        ' start and closing day read from the system record above.
        gobj日付管理.mint週開始 = gintIni週開始曜日
        gobj日付管理.mint期首 = gint期首
        gobj日付管理.mint締日 = gint締日

        ' Overwrites the database-based start values with the local clock, for example 14:05:09
        ' becomes 140509. Shown later uses gintSTART_Date as the default for the date range.
        gintSTART_Date = CInt(Format(Now, "yyyyMMdd"))
        gintSTART_Time = CInt(Format(Now, "HHmmss"))


    End Sub

    ''' <summary>
    ''' フォームが表示された直後に発生するイベント
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FrmSK0551_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim intI As Integer


        ' Configures the print-range dialog before showing it modally. Its events are routed to
        ' this form's handlers, the definition arrays are handed over, and the header and
        ' function-key panels are filled. Then defaults are set and the result tables are built.
        ' When ShowDialog returns, the main form closes itself, which ends Application.Run.
        With gFrmプリント範囲
            'イベントハンドラ設定
            AddHandler .Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo
            AddHandler .Frmプリント範囲_Disp_New_Go, AddressOf gFrmプリント範囲_Disp_New_Go
            AddHandler .Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out
            AddHandler .Frmプリント範囲_TxtIn, AddressOf gFrmプリント範囲_TxtIn
            AddHandler .Frmプリント範囲_Lost, AddressOf gFrmプリント範囲_Lost
            AddHandler .Frmプリント範囲_Got, AddressOf gFrmプリント範囲_Got
            AddHandler .Frmプリント範囲_Txtchg, AddressOf gFrmプリント範囲_TxtChg
            AddHandler .Frmプリント範囲_Rbn1Chg, AddressOf gFrmプリント範囲_Rbn1Chg
            AddHandler .Frmプリント範囲_Rbn2Chg, AddressOf gFrmプリント範囲_Rbn2Chg
            AddHandler .Frmプリント範囲_Rbn3Chg, AddressOf gFrmプリント範囲_Rbn3Chg
            AddHandler .Frmプリント範囲_Chk1Chg, AddressOf gFrmプリント範囲_Chk1Chg
            AddHandler .Frmプリント範囲_Chk2chg, AddressOf gFrmプリント範囲_Chk2Chg

            ' The dialog receives the same relative definition path that this form reads.
            .mstr画面定義_File = mstr画面定義_File
            'インスタンス領域の配列数変数にUBoundを取り直して再設定します
            ReDim .gudtCommandData(UBound(gudtCommandData) + 1)
            '値セット
            .gudtCommandData = gudtCommandData

            ' In each of these pairs, ReDim first sizes the dialog's array one element larger than
            ' the module array. The assignment that follows then replaces it with the module array
            ' itself. Arrays are reference types, so the dialog and this form share the same
            ' elements afterwards, and the defaults set below through the dialog also change the
            ' module arrays.
            ReDim .gudtチェックボックス項目Data(UBound(gudtチェックボックス項目Data) + 1)
            '値セット
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data
            ReDim .gudtラジオボックス項目Data(UBound(gudtラジオボックス項目Data) + 1)
            '値セット
            .gudtラジオボックス項目Data = gudtラジオボックス項目Data

            'インスタンス領域の配列数変数にUBoundを取り直して再設定します
            ReDim .gudt項目Data(UBound(gudt項目Data) + 1)
            '値セット
            .gudt項目Data = gudt項目Data

            ' Slot 0 is the title record, and its Memo1 (element 17) holds the report title with
            ' trailing padding, which TrimEnd removes. The window caption then drops both
            ' full-width and half-width spaces and puts the program ID in front.
            gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd  '帳票タイトル取得
            .Text = gstrPGMID + Replace(Replace(gHeaderTitle, "　", ""), " ", "")


            ' Header positions 0 to 8 carry the title, system name, version and the store,
            ' terminal and operator labels with their values. Position 11 is overwritten with the
            ' printer only when the definition names one.
            .CntHP.mcntHP_Init()
            'フォームヘッダー情報設定
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_NAME(1) = gstrIni名称         'ｼｽﾃﾑ名称
            .CntHP.mcntHP_NAME(2) = gstrVER          'システムバージョン
            .CntHP.mcntHP_NAME(3) = "店舗番号:"
            .CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")
            .CntHP.mcntHP_NAME(5) = "端末番号:"
            .CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")
            .CntHP.mcntHP_NAME(7) = "担当者:"
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")

            '===================================プリンター
            If Len(mXml画面定義.Xmlプリンター.Trim) > 0 Then .CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター

            .CntHP.mcntHP_Disp()

            'Fｋｅｙインスタンス
            .CntFP.mcntFP_Init()
            ' For each function-key slot, F_FUNC enables the key, L_NAME is the key label, B_NAME
            ' the caption, and the two colours are background and text. Slots 13 and 17 use the
            ' labels "F1 " and "F5 " with a trailing space.
            .CntFP.mcntFPintF_FUNC(0) = True
            .CntFP.mcntFPintF_FUNC(1) = True          'F1 撤退ボタン表示

            .CntFP.mcntFPstrL_NAME(1) = "F1"          'F1 中止
            .CntFP.mcntFPstrB_NAME(1) = "終了"
            .CntFP.mcntFPcolBColor(1) = Color.LightCoral
            .CntFP.mcntFPcolFColor(1) = Color.Black

            .CntFP.mcntFPintF_FUNC(3) = False          'F3 中止
            .CntFP.mcntFPstrL_NAME(3) = "F3"          'F3 中止
            .CntFP.mcntFPstrB_NAME(3) = "中止"
            .CntFP.mcntFPcolBColor(3) = Color.LightPink
            .CntFP.mcntFPcolFColor(3) = Color.Red

            .CntFP.mcntFPintF_FUNC(5) = True          'F5 表示ボタン表示
            .CntFP.mcntFPstrL_NAME(5) = "F5"          'F5 表示
            .CntFP.mcntFPstrB_NAME(5) = "表示"
            .CntFP.mcntFPcolBColor(5) = gcolB表示
            .CntFP.mcntFPcolFColor(5) = gcolF表示

            .CntFP.mcntFPintF_FUNC(6) = True          'F6 即印字ボタン表示
            .CntFP.mcntFPstrL_NAME(6) = "F6"          'F6 即印字
            .CntFP.mcntFPstrB_NAME(6) = "即印字"
            .CntFP.mcntFPcolBColor(6) = gcolB即印字
            .CntFP.mcntFPcolFColor(6) = gcolF即印字

            .CntFP.mcntFPintF_FUNC(7) = True          'F7 ＰＤＦボタン表示
            .CntFP.mcntFPstrL_NAME(7) = "F7"          'F7 ＰＤＦ
            .CntFP.mcntFPstrB_NAME(7) = "ＰＤＦ"
            .CntFP.mcntFPcolBColor(7) = gcolBＰＤＦ
            .CntFP.mcntFPcolFColor(7) = gcolFＰＤＦ

            .CntFP.mcntFPintF_FUNC(8) = True          'F8 ＣＳＶボタン表示
            .CntFP.mcntFPstrL_NAME(8) = "F8"          'F8 ＣＳＶ
            .CntFP.mcntFPstrB_NAME(8) = "ＣＳＶ"
            .CntFP.mcntFPcolBColor(8) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(8) = gcolFＣＳＶ


            .CntFP.mcntFPintF_FUNC(9) = False          'F9 再分析ボタン表示
            .CntFP.mcntFPstrL_NAME(9) = "F9"          'F9 再分析
            .CntFP.mcntFPstrB_NAME(9) = "再分析"
            .CntFP.mcntFPcolBColor(9) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(9) = gcolFＣＳＶ

            .CntFP.mcntFPintF_FUNC(12) = False          'F12 実行ボタン表示
            .CntFP.mcntFPstrL_NAME(12) = "F12"          'F12 実行
            .CntFP.mcntFPstrB_NAME(12) = "実行"
            .CntFP.mcntFPcolBColor(12) = Color.White
            .CntFP.mcntFPcolFColor(12) = Color.Black

            .CntFP.mcntFPintF_FUNC(13) = False          'F1 置　 ボタン表示
            .CntFP.mcntFPstrL_NAME(13) = "F1 "          'F1 置
            .CntFP.mcntFPstrB_NAME(13) = "担当者"
            .CntFP.mcntFPcolBColor(13) = Color.LightGray
            .CntFP.mcntFPcolFColor(13) = Color.Black

            .CntFP.mcntFPintF_FUNC(17) = False          'F5 設定ボタン表示
            .CntFP.mcntFPstrL_NAME(17) = "F5 "
            .CntFP.mcntFPstrB_NAME(17) = "設定"
            .CntFP.mcntFPcolBColor(17) = Color.LightGray
            .CntFP.mcntFPcolFColor(17) = Color.Black


            ' Copies the enable flags of all 24 slots into the dialog's Fkey array before the key
            ' panel is drawn.
            For intI = 1 To 24
                .Fkey(intI) = .CntFP.mcntFPintF_FUNC(intI)
            Next intI

            ' Draws the key panel. mblnChk_Cancel starts False so that the first Lost event from
            ' the dialog is processed.
            .CntFP.cntsubFP_Disp(1)

            .mblnChk_Cancel = False

            ' Redisplays the operator as five digits, so 7 becomes "00007", where the header first
            ' used "####0".
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")   '担当者
            .CntHP.mcntHP_Disp()


            ' These lines set the final key state after drawing, and subFkey_Function applies it.
            ' They override the values copied from F_FUNC: Fkey(3), Fkey(13) and Fkey(17) end True
            ' although their F_FUNC flags are False, and Fkey(12) ends False.
            .Fkey(1) = True         'ボタン設定終了
            .Fkey(3) = True         'ボタン設定終了
            .Fkey(5) = True         'ボタン設定終了
            .Fkey(6) = True         'ボタン設定終了
            .Fkey(7) = True         'ボタン設定終了
            .Fkey(8) = True         'ボタン設定終了
            .Fkey(12) = False       'ボタン設定終了
            .Fkey(13) = True        'ボタン設定終了
            .Fkey(17) = True        'ボタン設定終了
            ' After the keys are applied, subCommand_処理 turns the first command-line item into
            ' gint処理タイプ.
            .subFkey_Function()    'ボタン設定終了

            'コマンドデータ
            '===================================<<処理タイプ>>===============================
            subCommand_処理()                                               'コマンドセット
            ''表示データの初期化

            .gudtチェックボックス項目Data(1).mblnchkNm1_Chk = True
            ' Defaults before display: checkbox group 1 item 1 is set, and item 2 of radio groups
            ' 1 and 3. Because the arrays are shared, the module arrays carry the same selection.
            .gudtラジオボックス項目Data(1).mblnchkNm2_Chk = True
            .gudtラジオボックス項目Data(3).mblnchkNm2_Chk = True
            .gblnSNAME_Home_get = True

            ' The date field in slot 3 starts its From and To values at the start date, an integer
            ' in yyyyMMdd form set in Load.
            .gudt項目Data(3).mlngInitFrom = gintSTART_Date
            .gudt項目Data(3).mlngInitTo = gintSTART_Date


            ' Adds the columns of gdtbMain and gdtbSUB. It must run before the first data fetch,
            ' and only once per table, because adding an existing column name throws.
            subMainDataTable_Set()


            ' ShowDialog blocks until the dialog closes. All report work happens inside the
            ' handlers the dialog raises. Closing this form afterwards ends Application.Run and
            ' triggers FormClosed.
            .ShowDialog()
            'フォームが閉じた Close処理を行う
            Me.Close()

        End With
    End Sub

    ''' <summary>
    ''' An empty first command item gives type 0. Otherwise Val reads the leading numeric part, so
    ''' "3" gives 3, "12abc" gives 12 and "abc" gives 0, and CInt converts the result.
    ''' gudtCommandData(1) is filled during Load by subＣｏｍｍａｎｄ項目定義変換処理.
    ''' </summary>
    Private Sub subCommand_処理()
        '///   //処理タイプ   コマンド送信後の処理   Add  06/10/20   ///
        If (gudtCommandData(1).mstrCommand = "") Then
            gint処理タイプ = 0
        Else
            gint処理タイプ = CInt(Val(gudtCommandData(1).mstrCommand))
        End If
    End Sub



    '初期値設定
    '------------------------------------------------------------------------------------------
    '   機能：フォームを初期値データに設定する
    '   返値：なし
    '   備考：
    '------------------------------------------------------------------------------------------
    Public Sub New()
        MyBase.New()

        '
        'この呼び出しは Windows フォーム デザイナで必要です。
        '
        InitializeComponent()

        '
        'InitializeComponent() 呼び出しの後で初期化を追加します。
        '
    End Sub

    '------------------------------------------------------------------------------------------
    '   機能：画面定義ファイル(XML)を読み込む
    '------------------------------------------------------------------------------------------
    Private Sub subXml_画面定義_Read()

        ' The relative path starts with a backslash, so plain concatenation puts the file in the
        ' INI folder under the start-up folder.
        mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File

        ' When the file exists, it is deserialized, the reader is closed and the strings are
        ' converted. Any exception from deserializing or converting lands in the Catch. That
        ' includes CInt on a non-numeric element, or a record with too few commas. The Catch shows
        ' message 90 when found and closes the form.
        If System.IO.File.Exists(mstrXml画面定義_File) Then
            Dim sr As New System.IO.StreamReader(mstrXml画面定義_File, Shift_JIS)
            Try
                mXml画面定義 = CType(serializer.Deserialize(sr), XmlData)
                sr.Close()
                subXml_to_項目Data()
            Catch ex As Exception
                With gobjCommDB
                    If .FncGET_MSG(90, 90) Then
                        MsgBox(.mstrMsg_1) 'ﾒｯｾｰｼﾞ表示
                    End If
                End With
                sr.Close()
                ' Closing during Load disposes the form. Load checks IsDisposed right after this
                ' routine returns and stops its setup.
                Me.Close()
            End Try
        Else
            ' A missing file is first written out with the defaults, so the next start reads it
            ' from disk. The in-memory defaults are then converted outside any Try, so an error
            ' while converting them is not caught here.
            subXML_NoFile()
            subXml_to_項目Data()
        End If
    End Sub

    '------------------------------------------------------------------------------------------
    '   機能：画面定義ファイル(XML)がない場合
    '------------------------------------------------------------------------------------------
    Private Sub subXML_NoFile()

        ' Xml名称 is a legend only and is never converted. In each field record, elements 1 to 18
        ' are Name, Flag, Key, PosX, PosY, Index, TabStop, Home, Order, NoteFlag, NoteContents,
        ' ToTxtFlag, InitFrom, InitTo, NnsMaxByte, CopyFlag, Memo1 and Memo2. sub各項目定義変換処理 reads
        ' them in that order.
        mXml画面定義.Xml名称 = "Dummy,Name           ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"
        '===================================タイトル
        mXml画面定義.Xmlタイトル = "Dummy,           ,0001,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,品番割引設定確認表                                        ,                  ,"
        '===================================店舗
        mXml画面定義.Xml店舗 = "Dummy,店舗*:         ,0001,003,0220,0110,0001,0001,0003,00000,0000,店舗                  ,000000001,0000000099999,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"
        '===================================年月
        mXml画面定義.Xml年月 = "Dummy,基準年月*:     ,0000,000,0220,0160,0000,0000,0900,00000,0002,年月                  ,000000001,0000000000000,0000000999999,0000000008,00000000,年月を設定してください。                                   ,                  ,"
        '===================================日付
        mXml画面定義.Xml日付 = "Dummy,対象日付*:     ,0001,001,0220,0160,0002,0001,0900,00000,0002,日付                  ,000000001,0000000000000,0000088888888,0000000010,00000000,対象日付を設定してください。                                   ,                  ,"
        '===================================大分類
        mXml画面定義.Xml大分類 = "Dummy,大分類*:     ,0000,004,0220,0215,0000,0000,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"
        '===================================分類
        mXml画面定義.Xml分類 = "Dummy,分類*:         ,0000,005,0220,0200,0000,0000,0006,00000,0000,分類                  ,000000001,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"
        '===================================部門
        mXml画面定義.Xml部門 = "Dummy,部門*:      　 ,0000,006,0220,0250,0000,0000,0005,00000,0000,部門                  ,000000001,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                     ,                  ,"
        '===================================仕入先
        mXml画面定義.Xml仕入先 = "Dummy,仕入先*:     ,0000,007,0220,0210,0000,0000,0008,00000,0000,仕入先                ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９               ,                  ,"
        '===================================メーカー
        mXml画面定義.Xmlメーカー = "Dummy,メーカー*: ,0000,008,0220,0350,0000,0000,0009,00000,0000,メーカー              ,000000001,0000000000000,0000999999999,0000000009,00000001,メーカーを設定してください。　０－９９９９９９９９９       ,                  ,"
        '===================================商品
        mXml画面定義.Xml商品 = "Dummy,商品*:         ,0000,010,0220,0415,0000,0000,0101,00000,0000,商品　　              ,000000001,0000000000000,9999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"
        '===================================得意先
        mXml画面定義.Xml得意先 = "Dummy,顧客*:       ,0000,012,0220,0210,0000,0000,0022,00000,0000,得意先　              ,000000001,0000000000001,9999999999999,0000000005,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"
        '===================================担当者
        mXml画面定義.Xml担当者 = "Dummy,担当者*:   　,0000,011,0220,0310,0000,0000,0014,00000,0000,担当者　　            ,000000001,0000000000000,9999999999999,0000000013,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"
        '===================================ｸﾗｽ
        mXml画面定義.Xmlクラス = "Dummy,クラス*:   　,0000,009,0220,0498,0000,0000,0023,00000,0000,クラス　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"
        '===================================委託
        mXml画面定義.Xml委託 = "Dummy,取引区分 :     ,0000,019,0220,0260,0000,0000,0999,00000,0001,1:商品移動 3:部門振替 ,000000001,0000000000001,0000000000003,0000000001,00000000,取引区分を設定してください　０－９９。　             　　　,                  ,"
        '===================================ﾚﾎﾟｰﾄ
        mXml画面定義.Xmlレポート = "Dummy,管理番号 : ,0001,015,0220,0210,0003,0001,0999,00000,0000,伝票番号              ,000000001,000000000000 ,0000000999999,0000000006,00000001,管理番号を設定してください。　０－９９９９９９９９  　　       ,                  ,"
        '===================================ﾚｼﾞ
        mXml画面定義.Xmlレジ = "Dummy,レジ番号 :     ,0000,020,0220,0430,0000,0000,0999,00000,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"
        '===================================品番
        mXml画面定義.Xml品番 = "Dummy,品番*: 　　　　,0001,021,0220,0260,0004,0001,0030,00000,0000,品番番号　            ,000000001, ,zzzzzzzzzzzzzzz,0000000015,00000000,品番を設定してください。　　　　　　　　　　　　     　　  ,                  ,"

        '''表示順位表示仮
        mXml画面定義.Xmlカラー = "Dummy,会社*:   　　,0000,021,0220,0220,0000,0000,1391,00000,0000,会社　　　            ,000000001,0000000000000,0000000009999,0000000003,00000001,会社番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        ' These records fill slots 18 and 19, and the one above fills slot 17. Their Flag element
        ' is 0000, so on conversion Flag is 0 and ToTxtFlag is forced to 0.
        mXml画面定義.Xmlサイズ = "Dummy,船名*:   　　,0000,021,0220,0270,0000,0000,1392,00000,0000,船名　                ,000000001,0000000000000,0000000009999,0000000003,00000001,船名番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xml季節 = "Dummy,部署*:     　　,0000,021,0220,0320,0000,0000,1393,00000,0000,部署　　              ,000000001,0000000000000,0000000009999,0000000001,00000001,部署番号を設定してください。　　　　　　　　　　　　   ,                  ,"

        '''伝票日付
        mXml画面定義.Xml年月日 = "Dummy,  伝票日付*: ,0000,001,0220,0410,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000010,00000000,伝票日付を設定してください。                                 ,                  ,"
        ' Goes to slot 21 with Flag 0, Key 1, PosX 220, PosY 265, Home 900, NoteFlag 2, InitTo
        ' 99999999 and NnsMaxByte 8. The 伝票日付 record in slot 20 allows 10 instead.
        mXml画面定義.Xml年月日２ = "Dummy,売上期間*: ,0000,001,0220,0265,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,売上対象期間を設定してください。                                 ,                  ,"

        ' Slots 22 and 23 are always converted. Slot 24, from Xml年月日５, is converted only when the
        ' string is present.
        mXml画面定義.Xml年月日３ = "Dummy,年月日３*: ,0000,001,0220,0486,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日４ = "Dummy,年月日４*: ,0000,001,0220,0536,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日５ = "Dummy,年月日５*: ,0000,001,0220,0536,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"


        ' Xml店舗１ goes to slot 27 and Xmlテンダー to slot 25. Both are optional in subXml_to_項目Data and
        ' are skipped when missing.
        mXml画面定義.Xml店舗１ = "Dummy,移動先店舗*: ,0000,003,0220,0210,0003,0000,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,移動先店舗を設定してください。　０－９９９９９                   ,                  ,"
        mXml画面定義.Xmlテンダー = "Dummy,テンダー*: ,0000,003,0220,0450,0000,0000,1307,00001,0000,テンダー              ,000000001,0000000000000,0000000000999,0000000003,00000000,テンダーを設定してください。　０－９９９                   ,                  ,"
        ' Checkbox and radio layout: element 1 is the group flag, 2 the group caption, 3 and 4 the
        ' X and Y position, 5 and 6 width and height. From element 7 come eight items of flag, X,
        ' Y and caption each. Here the group flag is 0, the caption 区分選択, the position 220,500 and
        ' the size 590 by 62. The first item has flag 1, sits at 100,24 and is captioned 取置中.
        mXml画面定義.Xmlチェック1 = "Dummy,0,区分選択  　,220,500,590,062,1,100,024,取置中　,1,250,024,引渡済み,1,400,024,取消済み,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6            ,0,588,014,box7,0,588,014,box8,"
        '===================================設定 チェック２
        mXml画面定義.Xmlチェック2 = "Dummy,0,０を印字する,220,500,590,062,1,152,024,数量０を印字する,0,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,0,588,014,box7,0,588,014,box8,"
        ' Radio records begin with a full-width space before Dummy. That does no harm because
        ' element 0 is never read. Group 1 has flag 1 and two active items, する and しない. Shown
        ' preselects item 2, and fnc実行条件チェック turns rbn1_1 and rbn1_2 into gintRbnFlag1 values 1
        ' and 2.
        mXml画面定義.Xmlラジオ1 = "　Dummy,1,商品明細印字,220,410,590,050,1,175,017,する　  ,1,350,017,しない  ,0,040,080,仕入数  ,0,040,105,仕入額  ,0,040,130,在庫数　,0,040,155,在庫額　        ,0,040,180,粗利益率,0,040,205,粗利益額,"
        ' Radio group 2 has group flag 0 and the caption 横軸項目, at 820,360 with size 180 by 250,
        ' and all eight item flags are 1.
        mXml画面定義.Xmlラジオ2 = "　Dummy,0,横軸項目    ,820,360,180,250,1,040,030,売上数  ,1,040,055,売上額  ,1,040,080,仕入数  ,1,040,105,仕入額  ,1,040,130,在庫数　,1,040,155,在庫額　        ,1,040,180,粗利益率,1,040,205,粗利益額,"
        mXml画面定義.Xmlラジオ3 = "　Dummy,1,店舗改頁    ,220,470,590,050,1,175,017,する　  ,1,350,017,しない  ,0,040,120,月　次  ,0,040,160,４半期  ,0,040,200,年　次  ,0,040,240,期間指定        ,0,588,014,box7,0,588,014,box8,"

        ' Report header records go to header slots 1 to 4, and element 0 is a label kept in
        ' HeaderNm0. Only slot 2, from Xml帳票ヘッダーB, is read in this form, by fncCSV_Write_Title.
        ' The trailing commas keep each record at least 31 elements long, which the converter
        ' needs.
        mXml画面定義.Xml帳票ヘッダーA = "帳表 ,管理番号,名称,開始日,終了日,品番,品番名称,ﾌﾞﾗﾝﾄﾞ,ﾌﾞﾗﾝﾄﾞ名称,売価(込),割引率,商品,割引後金額,,,,,,,,,,,,,,,,,,,,,,,,,"
        ' Elements 1 to 14 are the CSV column titles. 店舗 is 1, 割引率 is 12, 商品 is 13 and 割引後金額 is
        ' 14, which matters for the column order in fncCSV_Write_Title.
        mXml画面定義.Xml帳票ヘッダーB = "CSV  ,店舗,店舗名称 ,管理番号,名称,開始日,終了日,品番,品番名称,ﾌﾞﾗﾝﾄﾞ,ﾌﾞﾗﾝﾄﾞ名称,売価(込),割引率,商品,割引後金額,,,,,,,,,,,,,,,,,,,,,,,,,"
        ' Placeholder records. They still need at least 31 elements, because every index up to 30
        ' is read.
        mXml画面定義.Xml帳票ヘッダーC = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーD = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"

        ' An empty printer leaves header position 11 as set by mcntHP_Init and makes gstrPrinterNm
        ' empty.
        mXml画面定義.Xmlプリンター = ""
        ' Passing False overwrites any existing file. The INI folder must already exist, or the
        ' StreamWriter constructor throws.
        Dim sw As New System.IO.StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        serializer.Serialize(sw, mXml画面定義)
        sw.Close()
    End Sub

    '------------------------------------------------------------------------------------------
    '   機能：XML設定項目を項目Dataに設定する
    '   参考：frmBaseでも実施してるけど便宜上再度実行する
    '------------------------------------------------------------------------------------------
    Private Sub subXml_to_項目Data()
        ' Fills fixed slots of gudt項目Data from the field records: title 0, store 1, year-month 2,
        ' date 3, up to 品番 16. Slots 17 to 23 take the next records, and 24, 27 and 25 are
        ' optional. Then come the checkbox, radio and header records, the printer name and finally
        ' the command line. Other code addresses fields by these slot numbers, for example 3 for
        ' the date and 14 for the management number.
        Dim strData() As String

        ' The title conversion just below overwrites mintHome from its element 8, which is 999
        ' with the default record.
        gudt項目Data(0).mintHome = 14
        '==========================================================================================タイトル
        strData = Split(mXml画面定義.Xmlタイトル, ",")
        sub各項目定義変換処理(strData, 0)

        '==========================================================================================店舗
        strData = Split(mXml画面定義.Xml店舗, ",")
        sub各項目定義変換処理(strData, 1)

        '==========================================================================================年月
        strData = Split(mXml画面定義.Xml年月, ",")
        sub各項目定義変換処理(strData, 2)

        '==========================================================================================日付
        strData = Split(mXml画面定義.Xml日付, ",")
        sub各項目定義変換処理(strData, 3)

        '==========================================================================================大分類
        strData = Split(mXml画面定義.Xml大分類, ",")
        sub各項目定義変換処理(strData, 4)

        '==========================================================================================分類
        strData = Split(mXml画面定義.Xml分類, ",")
        sub各項目定義変換処理(strData, 5)


        '==========================================================================================部門
        strData = Split(mXml画面定義.Xml部門, ",")
        sub各項目定義変換処理(strData, 6)

        '==========================================================================================仕入先
        strData = Split(mXml画面定義.Xml仕入先, ",")
        sub各項目定義変換処理(strData, 7)

        '==========================================================================================メーカー
        strData = Split(mXml画面定義.Xmlメーカー, ",")
        sub各項目定義変換処理(strData, 8)

        '==========================================================================================商品
        strData = Split(mXml画面定義.Xml商品, ",")
        sub各項目定義変換処理(strData, 9)
        '==========================================================================================得意先
        strData = Split(mXml画面定義.Xml得意先, ",")
        sub各項目定義変換処理(strData, 10)
        '==========================================================================================担当者
        strData = Split(mXml画面定義.Xml担当者, ",")
        sub各項目定義変換処理(strData, 11)
        '==========================================================================================クラス
        strData = Split(mXml画面定義.Xmlクラス, ",")
        sub各項目定義変換処理(strData, 12)
        '==========================================================================================委託
        strData = Split(mXml画面定義.Xml委託, ",")
        sub各項目定義変換処理(strData, 13)
        '==========================================================================================レポート
        strData = Split(mXml画面定義.Xmlレポート, ",")
        sub各項目定義変換処理(strData, 14)
        '==========================================================================================レジ
        strData = Split(mXml画面定義.Xmlレジ, ",")
        sub各項目定義変換処理(strData, 15)
        '==========================================================================================品番
        strData = Split(mXml画面定義.Xml品番, ",")
        sub各項目定義変換処理(strData, 16)
        '==========================================================================================カラー
        strData = Split(mXml画面定義.Xmlカラー, ",")
        sub各項目定義変換処理(strData, 17)
        '==========================================================================================サイズ
        strData = Split(mXml画面定義.Xmlサイズ, ",")
        sub各項目定義変換処理(strData, 18)
        '==========================================================================================季節
        strData = Split(mXml画面定義.Xml季節, ",")
        sub各項目定義変換処理(strData, 19)

        '==========================================================================================伝票日付
        strData = Split(mXml画面定義.Xml年月日, ",")
        sub各項目定義変換処理(strData, 20)
        '==========================================================================================売上期間
        strData = Split(mXml画面定義.Xml年月日２, ",")
        sub各項目定義変換処理(strData, 21)

        '==========================================================================================年月日３
        strData = Split(mXml画面定義.Xml年月日３, ",")
        sub各項目定義変換処理(strData, 22)
        '==========================================================================================年月日４
        strData = Split(mXml画面定義.Xml年月日４, ",")
        sub各項目定義変換処理(strData, 23)
        '==========================================================================================年月日５
        If mXml画面定義.Xml年月日５ = vbNullString Then

        Else
            ' VB string equality treats Nothing and "" alike. A missing or empty element therefore
            ' skips conversion, and the slot keeps its previous contents. The same test guards
            ' slots 27 and 25 below.
            strData = Split(mXml画面定義.Xml年月日５, ",")
            sub各項目定義変換処理(strData, 24)
        End If

        If mXml画面定義.Xml店舗１ = vbNullString Then

        Else
            strData = Split(mXml画面定義.Xml店舗１, ",")
            sub各項目定義変換処理(strData, 27)
        End If

        If mXml画面定義.Xmlテンダー = vbNullString Then

        Else
            strData = Split(mXml画面定義.Xmlテンダー, ",")
            sub各項目定義変換処理(strData, 25)
        End If


        '===================================設定 チェックボックス項目１
        strData = Split(mXml画面定義.Xmlチェック1, ",")
        ' Checkbox groups 1 and 2 and radio groups 1 to 3 go to index 1 upward of their arrays.
        ' Element 0 of these arrays is not filled here.
        subチェックボックス定義変換処理(strData, 1)
        '===================================設定 チェックボックス項目２
        strData = Split(mXml画面定義.Xmlチェック2, ",")
        subチェックボックス定義変換処理(strData, 2)
        '===================================設定ラジオボックス項目１
        strData = Split(mXml画面定義.Xmlラジオ1, ",")
        subラジオボックス定義変換処理(strData, 1)
        '===================================設定 ラジオボックス項目２
        strData = Split(mXml画面定義.Xmlラジオ2, ",")
        subラジオボックス定義変換処理(strData, 2)
        '===================================設定 ラジオボックス項目３
        strData = Split(mXml画面定義.Xmlラジオ3, ",")
        subラジオボックス定義変換処理(strData, 3)


        '========================================================================帳票定義/見出し
        strData = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        ' Header records fill slots 1 to 4 in the order A, B, C, D. fncCSV_Write_Title reads slot
        ' 2.
        sub帳票ヘッダー項目定義変換処理(strData, 1)
        strData = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        sub帳票ヘッダー項目定義変換処理(strData, 2)
        strData = Split(mXml画面定義.Xml帳票ヘッダーC, ",")
        sub帳票ヘッダー項目定義変換処理(strData, 3)
        strData = Split(mXml画面定義.Xml帳票ヘッダーD, ",")
        sub帳票ヘッダー項目定義変換処理(strData, 4)

        '===================================プリンター
        gstrPrinterNm = mXml画面定義.Xmlプリンター

        '=================================================================================================
        strData = Split(mstrCommand, ",")
        ' An empty command line still splits into one empty item. gudtCommandData(1) then becomes
        ' "" and subCommand_処理 picks type 0.
        subＣｏｍｍａｎｄ項目定義変換処理(strData)

    End Sub

    '------------------------------------------------------------------------------------------
    '   機能：項目定義変換
    '   引数：String()  strData     ： 変換元データ
    '         Integer     intI        ： 定義先Index
    '   返値：なし
    '   備考：Xml項目定義→Data領域
    '------------------------------------------------------------------------------------------
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        With gudtチェックボックス項目Data(intI)
            '==================================================================================Name
            .mintFlag = CInt(strData(1))
            .mstrGbxNm = strData(2)
            .mintLocationX = CInt(strData(3))
            .mintLocationY = CInt(strData(4))

            .mintSizeWidth = CInt(strData(5))
            .mintSizeHeight = CInt(strData(6))
            .mblnchkNm1Flag = CBool(strData(7))
            .mintchkNm1_X = CInt(strData(8))
            .mintchkNm1_Y = CInt(strData(9))
            .mstrchkNm1 = strData(10).Trim

            .mblnchkNm2Flag = CBool(strData(11))
            .mintchkNm2_X = CInt(strData(12))
            .mintchkNm2_Y = CInt(strData(13))
            .mstrchkNm2 = strData(14).Trim

            .mblnchkNm3Flag = CBool(strData(15))
            .mintchkNm3_X = CInt(strData(16))
            .mintchkNm3_Y = CInt(strData(17))
            .mstrchkNm3 = strData(18).Trim

            .mblnchkNm4Flag = CBool(strData(19))
            .mintchkNm4_X = CInt(strData(20))
            .mintchkNm4_Y = CInt(strData(21))
            .mstrchkNm4 = strData(22).Trim

            .mblnchkNm5Flag = CBool(strData(23))
            .mintchkNm5_X = CInt(strData(24))
            .mintchkNm5_Y = CInt(strData(25))
            .mstrchkNm5 = strData(26).Trim

            .mblnchkNm6Flag = CBool(strData(27))
            .mintchkNm6_X = CInt(strData(28))
            .mintchkNm6_Y = CInt(strData(29))
            .mstrchkNm6 = strData(30).Trim

            .mblnchkNm7Flag = CBool(strData(31))
            .mintchkNm7_X = CInt(strData(32))
            .mintchkNm7_Y = CInt(strData(33))
            .mstrchkNm7 = strData(34).Trim

            .mblnchkNm8Flag = CBool(strData(35))
            .mintchkNm8_X = CInt(strData(36))
            .mintchkNm8_Y = CInt(strData(37))
            .mstrchkNm8 = strData(38).Trim

        End With
    End Sub

    '------------------------------------------------------------------------------------------
    '   機能：項目定義変換
    '   引数：String()  strData     ： 変換元データ
    '         Integer     intI        ： 定義先Index
    '   返値：なし
    '   備考：Xml項目定義→Data領域
    '------------------------------------------------------------------------------------------
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        ' Same positional layout as the checkbox converter, stored into gudtラジオボックス項目Data. Radio
        ' group 3's default gives flag 1, caption 店舗改頁, position 220,470, size 590 by 50, and two
        ' active items, する and しない.
        With gudtラジオボックス項目Data(intI)
            '==================================================================================Name
            .mintFlag = CInt(strData(1))
            .mstrGbxNm = strData(2)
            .mintLocationX = CInt(strData(3))
            .mintLocationY = CInt(strData(4))

            .mintSizeWidth = CInt(strData(5))
            .mintSizeHeight = CInt(strData(6))
            .mblnchkNm1Flag = CBool(strData(7))
            .mintchkNm1_X = CInt(strData(8))
            .mintchkNm1_Y = CInt(strData(9))
            .mstrchkNm1 = strData(10).Trim

            .mblnchkNm2Flag = CBool(strData(11))
            .mintchkNm2_X = CInt(strData(12))
            .mintchkNm2_Y = CInt(strData(13))
            .mstrchkNm2 = strData(14).Trim

            .mblnchkNm3Flag = CBool(strData(15))
            .mintchkNm3_X = CInt(strData(16))
            .mintchkNm3_Y = CInt(strData(17))
            .mstrchkNm3 = strData(18).Trim

            .mblnchkNm4Flag = CBool(strData(19))
            .mintchkNm4_X = CInt(strData(20))
            .mintchkNm4_Y = CInt(strData(21))
            .mstrchkNm4 = strData(22).Trim

            .mblnchkNm5Flag = CBool(strData(23))
            .mintchkNm5_X = CInt(strData(24))
            .mintchkNm5_Y = CInt(strData(25))
            .mstrchkNm5 = strData(26).Trim

            .mblnchkNm6Flag = CBool(strData(27))
            .mintchkNm6_X = CInt(strData(28))
            .mintchkNm6_Y = CInt(strData(29))
            .mstrchkNm6 = strData(30).Trim

            .mblnchkNm7Flag = CBool(strData(31))
            .mintchkNm7_X = CInt(strData(32))
            .mintchkNm7_Y = CInt(strData(33))
            .mstrchkNm7 = strData(34).Trim

            .mblnchkNm8Flag = CBool(strData(35))
            .mintchkNm8_X = CInt(strData(36))
            .mintchkNm8_Y = CInt(strData(37))
            .mstrchkNm8 = strData(38).Trim

        End With
    End Sub

    '------------------------------------------------------------------------------------------
    '   機能： 項目定義変換
    '   引数：String()  strData     ： 変換元データ
    '         Integer     intI        ： 定義先Index
    '   返値：なし
    '   備考：Xml項目定義→Data領域
    '------------------------------------------------------------------------------------------
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        ' Converts one field record into slot intI. The default store record gives Name "店舗*:"
        ' with its trailing spaces kept, Flag 1, Key 3, PosX 220, PosY 110, Index 1, TabStop 1 and
        ' Home 3. It also gives Order 0, NoteFlag 0, ToTxtFlag 1, InitFrom and InitTo 99999,
        ' NnsMaxByte 5 and CopyFlag 1.
        With gudt項目Data(intI)
            '==================================================================================Name
            .mstrName = strData(1)
            .mintFlag = CInt(strData(2))
            .mintKey = CInt(strData(3))
            .mintPosX = CInt(strData(4))
            .mintPosY = CInt(strData(5))

            .mintIndex = CInt(strData(6))
            .mintTabStop = CInt(strData(7))
            .mintHome = CInt(strData(8))
            .mintOrder = CInt(strData(9))

            .mintNoteFlag = CInt(strData(10))
            .mstrNoteContents = strData(11)
            ' ToTxtFlag is read only for active fields; inactive ones get 0. sub特別集計_範囲項目作成 uses
            ' it to decide whether a To box is read or To simply copies From.
            If .mintFlag = 1 Then
                .mintToTxtFlag = CInt(strData(12))
            Else
                .mintToTxtFlag = 0
            End If

            ' Slot 16 (品番) keeps its range as text, because its default upper value is fifteen 'z'
            ' characters, which CLng cannot parse. From is stored untrimmed, and its default is a
            ' single space. Every other slot must have numeric InitFrom and InitTo.
            If intI = 16 Then
                .mstrInitFrom = strData(13)
                .mstrInitTo = strData(14).Trim
            Else
                .mlngInitFrom = CLng(strData(13))
                .mlngInitTo = CLng(strData(14))
            End If
            .mintNnsMaxByte = CInt(strData(15))
            .mintCopyFlag = CInt(strData(16))
            .mstrMemo1 = strData(17)
            .mstrMemo2 = strData(18)
        End With
    End Sub

    ''' <summary>
    ''' Items are copied in order into gudtCommandData(1) to (5). Anything beyond the fifth item is
    ''' ignored, and slots without an item keep their previous value.
    ''' </summary>
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)
        Dim intI As Integer

        For intI = 0 To strData.GetUpperBound(0)
            Select Case intI
                Case 0              '項目 gudtCommandData()
                    gudtCommandData(1).mstrCommand = strData(0)
                Case 1              '項目 gudtCommandData()
                    gudtCommandData(2).mstrCommand = strData(1)
                Case 2              '項目 gudtCommandData()
                    gudtCommandData(3).mstrCommand = strData(2)
                Case 3              '項目 gudtCommandData()
                    gudtCommandData(4).mstrCommand = strData(3)
                Case 4              '項目 gudtCommandData()
                    gudtCommandData(5).mstrCommand = strData(4)
            End Select
        Next intI
    End Sub



    ''' <summary>
    ''' Copies header elements 0 to 30 into HeaderNm0 to HeaderNm30. Only element 0 is trimmed, so
    ''' column titles keep their spaces. The record must have at least 31 elements.
    ''' </summary>
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        With gudt帳票ヘッダー項目Data(intI)
            '==================================================================================Name
            .mstrHeaderNm0 = strData(0).Trim
            .mstrHeaderNm1 = strData(1)
            .mstrHeaderNm2 = strData(2)
            .mstrHeaderNm3 = strData(3)
            .mstrHeaderNm4 = strData(4)
            .mstrHeaderNm5 = strData(5)
            .mstrHeaderNm6 = strData(6)
            .mstrHeaderNm7 = strData(7)
            .mstrHeaderNm8 = strData(8)

            .mstrHeaderNm9 = strData(9)
            .mstrHeaderNm10 = strData(10)
            .mstrHeaderNm11 = strData(11)
            .mstrHeaderNm12 = strData(12)
            .mstrHeaderNm13 = strData(13)
            .mstrHeaderNm14 = strData(14)
            .mstrHeaderNm15 = strData(15)
            .mstrHeaderNm16 = strData(16)
            .mstrHeaderNm17 = strData(17)

            .mstrHeaderNm18 = strData(18)
            .mstrHeaderNm19 = strData(19)
            .mstrHeaderNm20 = strData(20)
            .mstrHeaderNm21 = strData(21)
            .mstrHeaderNm22 = strData(22)
            .mstrHeaderNm23 = strData(23)
            .mstrHeaderNm24 = strData(24)
            .mstrHeaderNm25 = strData(25)
            .mstrHeaderNm26 = strData(26)

            .mstrHeaderNm27 = strData(27)
            .mstrHeaderNm28 = strData(28)
            .mstrHeaderNm29 = strData(29)
            .mstrHeaderNm30 = strData(30)
        End With
    End Sub

    ''' <summary>
    ''' Sends each aggregated row on by store. A row with store 99999 is expanded into one row per
    ''' product found for its maker and product number; any other row is copied one to one. CInt and
    ''' CStr throw on DBNull, so the aggregation must deliver every column filled.
    ''' </summary>
    Private Sub subOutTable_To_main(ByVal dtbTable As DataTable)
        Dim intI As Integer = 0
        Dim dr As DataRow

        For intI = 0 To dtbTable.Rows.Count - 1
            dr = dtbTable.Rows(intI)
            If CInt(dr.Item("TENPO")) = 99999 Then    '全店舗集計なら
                subOutTable_To_main_99999(dr)
            Else
                subOutTable_To_main_Tenpo(dr)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Copies every column from the aggregated row, including UKINS, JAN and JANNM. TYPE keeps its
    ''' default of 0 until Fncデータ取得実行 groups the rows.
    ''' </summary>
    Private Sub subOutTable_To_main_Tenpo(ByVal Row As DataRow)
        Dim dr As DataRow
        dr = gdtbMain.NewRow()

        dr.Item("TENPO") = CInt(Row.Item("TENPO"))      '店舗
        dr.Item("CD") = CInt(Row.Item("CD"))            '管理番号
        dr.Item("HINBAN") = CStr(Row.Item("HINBAN"))      '品番
        dr.Item("HINBANNM") = CStr(Row.Item("HINBANNM"))      '品番
        dr.Item("NM") = CStr(Row.Item("NM"))      '名称
        dr.Item("STRDATE") = CInt(Row.Item("STRDATE"))
        dr.Item("ENDDATE") = CInt(Row.Item("ENDDATE"))
        dr.Item("WARITU") = CInt(Row.Item("WARITU"))

        dr.Item("MAKER") = CInt(Row.Item("MAKER"))
        dr.Item("MAKERNM") = CStr(Row.Item("MAKERNM"))
        dr.Item("UKINS") = CInt(Row.Item("UKINS"))
        dr.Item("JAN") = CLng(Row.Item("JAN"))
        dr.Item("JANNM") = CStr(Row.Item("JANNM"))
        gdtbMain.Rows.Add(dr)
    End Sub

    ''' <summary>
    ''' For an all-store row, searches products by company, store, maker and product number into
    ''' gdtbSUB. Each product found adds one row, with UKINS from the product and JAN and JANNM from
    ''' its CD and NM. For example, three matching products give three rows that differ only in
    ''' those columns. A search that finds nothing or returns False adds a single row with 0, 0 and
    ''' "".
    ''' </summary>
    Private Sub subOutTable_To_main_99999(ByVal Row As DataRow)
        Dim intI As Integer
        Dim drv As DataRow
        Dim dr As DataRow

        With gobjSyohn
            .mintKaisya = gintIni会社
            .mintTenpo = CInt(Row.Item("TENPO"))       '店舗
            .mintMaker = CInt(Row.Item("MAKER"))
            .mstrHINBAN = CStr(Row.Item("HINBAN"))
            ' Clear removes rows left from the previous call but keeps the columns added by
            ' subMainDataTable_Set, which the search result and the reads below rely on.
            gdtbSUB.Clear()
            If .Fncメーカー品番検索_DataTable_Get(gdtbSUB) Then
                If gdtbSUB.Rows.Count = 0 Then
                    dr = gdtbMain.NewRow()
                    dr.Item("TENPO") = CInt(Row.Item("TENPO"))      '店舗
                    dr.Item("CD") = CInt(Row.Item("CD"))            '管理番号
                    dr.Item("HINBAN") = CStr(Row.Item("HINBAN"))      '品番
                    dr.Item("HINBANNM") = CStr(Row.Item("HINBANNM"))      '品番
                    dr.Item("NM") = CStr(Row.Item("NM"))      '名称
                    dr.Item("STRDATE") = CInt(Row.Item("STRDATE"))
                    dr.Item("ENDDATE") = CInt(Row.Item("ENDDATE"))
                    dr.Item("WARITU") = CInt(Row.Item("WARITU"))

                    dr.Item("MAKER") = CInt(Row.Item("MAKER"))
                    dr.Item("MAKERNM") = CStr(Row.Item("MAKERNM"))
                    dr.Item("UKINS") = 0
                    dr.Item("JAN") = 0
                    dr.Item("JANNM") = ""
                    gdtbMain.Rows.Add(dr)
                Else
                    For intI = 0 To gdtbSUB.Rows.Count - 1
                        drv = gdtbSUB.Rows(intI)
                        dr = gdtbMain.NewRow()
                        dr.Item("TENPO") = CInt(Row.Item("TENPO"))      '店舗
                        dr.Item("CD") = CInt(Row.Item("CD"))            '管理番号
                        dr.Item("HINBAN") = CStr(Row.Item("HINBAN"))      '品番
                        dr.Item("HINBANNM") = CStr(Row.Item("HINBANNM"))      '品番
                        dr.Item("NM") = CStr(Row.Item("NM"))      '名称
                        dr.Item("STRDATE") = CInt(Row.Item("STRDATE"))
                        dr.Item("ENDDATE") = CInt(Row.Item("ENDDATE"))
                        dr.Item("WARITU") = CInt(Row.Item("WARITU"))

                        dr.Item("MAKER") = CInt(Row.Item("MAKER"))
                        dr.Item("MAKERNM") = CStr(Row.Item("MAKERNM"))
                        ' UKINS is Decimal in gdtbSUB. CInt rounds half to even, so 2.5 becomes 2
                        ' and 3.5 becomes 4.
                        dr.Item("UKINS") = CInt(drv.Item("UKINS"))
                        dr.Item("JAN") = CLng(drv.Item("CD"))
                        dr.Item("JANNM") = CStr(drv.Item("NM"))
                        gdtbMain.Rows.Add(dr)
                    Next intI
                End If
            Else

                dr = gdtbMain.NewRow()
                dr.Item("TENPO") = CInt(Row.Item("TENPO"))      '店舗
                dr.Item("CD") = CInt(Row.Item("CD"))            '管理番号
                dr.Item("HINBAN") = CStr(Row.Item("HINBAN"))      '品番
                dr.Item("HINBANNM") = CStr(Row.Item("HINBANNM"))      '品番
                dr.Item("NM") = CStr(Row.Item("NM"))      '名称
                dr.Item("STRDATE") = CInt(Row.Item("STRDATE"))
                dr.Item("ENDDATE") = CInt(Row.Item("ENDDATE"))
                dr.Item("WARITU") = CInt(Row.Item("WARITU"))

                dr.Item("MAKER") = CInt(Row.Item("MAKER"))
                dr.Item("MAKERNM") = CStr(Row.Item("MAKERNM"))
                dr.Item("UKINS") = 0
                dr.Item("JAN") = 0
                dr.Item("JANNM") = ""
                gdtbMain.Rows.Add(dr)

            End If
        End With
    End Sub

    ''' <summary>
    ''' Defines the result table and the product-search buffer. TYPE is the grouping marker that
    ''' Fncデータ取得実行 sets. The other gdtbMain columns hold the values copied and written to CSV. Every
    ''' column has a default, so a new row starts with zeros and empty strings. Only CD, NM and
    ''' UKINS of gdtbSUB are read in this form.
    ''' </summary>
    Private Sub subMainDataTable_Set()
        ' Columns.Add throws a DuplicateNameException if the name already exists, so this runs
        ' only once per table. The sorted copy made in Fncデータ取得実行 is a Clone, so it keeps this
        ' schema.
        gdtbMain.Columns.Add("TYPE", GetType(Integer))
        gdtbMain.Columns("TYPE").DefaultValue = 0

        gdtbMain.Columns.Add("TENPO", GetType(Integer))
        gdtbMain.Columns("TENPO").DefaultValue = 0

        gdtbMain.Columns.Add("CD", GetType(Integer))
        gdtbMain.Columns("CD").DefaultValue = 0

        gdtbMain.Columns.Add("HINBAN", GetType(String))
        gdtbMain.Columns("HINBAN").DefaultValue = ""

        gdtbMain.Columns.Add("JAN", GetType(Long))
        gdtbMain.Columns("JAN").DefaultValue = 0

        gdtbMain.Columns.Add("HINBANNM", GetType(String))
        gdtbMain.Columns("HINBANNM").DefaultValue = ""

        gdtbMain.Columns.Add("NM", GetType(String))
        gdtbMain.Columns("NM").DefaultValue = ""

        gdtbMain.Columns.Add("STRDATE", GetType(Integer))
        gdtbMain.Columns("STRDATE").DefaultValue = 0

        gdtbMain.Columns.Add("ENDDATE", GetType(Integer))
        gdtbMain.Columns("ENDDATE").DefaultValue = 0

        gdtbMain.Columns.Add("WARITU", GetType(Integer))
        gdtbMain.Columns("WARITU").DefaultValue = 0

        gdtbMain.Columns.Add("MAKER", GetType(Integer))
        gdtbMain.Columns("MAKER").DefaultValue = 0

        gdtbMain.Columns.Add("MAKERNM", GetType(String))
        gdtbMain.Columns("MAKERNM").DefaultValue = ""

        gdtbMain.Columns.Add("JANNM", GetType(String))
        gdtbMain.Columns("JANNM").DefaultValue = ""

        gdtbMain.Columns.Add("UKINS", GetType(Decimal))
        gdtbMain.Columns("UKINS").DefaultValue = 0


        gdtbSUB.Columns.Add("CD", GetType(Long))
        gdtbSUB.Columns("CD").DefaultValue = 0

        gdtbSUB.Columns.Add("NM", GetType(String))
        gdtbSUB.Columns("NM").DefaultValue = ""

        gdtbSUB.Columns.Add("DKIN", GetType(Decimal))
        gdtbSUB.Columns("DKIN").DefaultValue = 0
        gdtbSUB.Columns.Add("DKINS", GetType(Decimal))
        gdtbSUB.Columns("DKINS").DefaultValue = 0

        gdtbSUB.Columns.Add("UKIN", GetType(Decimal))
        gdtbSUB.Columns("UKIN").DefaultValue = 0
        gdtbSUB.Columns.Add("UKINS", GetType(Decimal))
        gdtbSUB.Columns("UKINS").DefaultValue = 0


    End Sub

    Public Sub gFrmプリント範囲_TxtIn(ByVal e As Integer)
        Dim intI As Integer       ' コントロール配列番号
        intI = e

    End Sub


    ''' <summary>
    ''' 初期設定処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub gFrmプリント範囲_ShownGo()
        ' Runs once the dialog is shown. The date boxes start at today in yyyy/MM/dd form;
        ' sub特別集計_範囲項目作成 later removes the slashes. The title is redrawn in the header, and focus
        ' starts on the store From box.
        With gFrmプリント範囲

            .txt委託From.NnsMinValue = 1
            .txt委託From.NnsMaxValue = 3
            .txt委託From.NnsOnlyChar = "13"

            .txt委託To.NnsMinValue = 1
            .txt委託To.NnsMaxValue = 3
            .txt委託To.NnsOnlyChar = "13"

            .txt日付From.Text = Format(Now, "yyyy/MM/dd")
            .txt日付To.Text = Format(Now, "yyyy/MM/dd")
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_Disp()
            .txt店舗From.Focus()
        End With
    End Sub

    ''' <summary>
    ''' 再表示時処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub gFrmプリント範囲_Disp_New_Go()


        ' With processing store 99999, focus goes to the store From box if slot 1 is active,
        ' otherwise to the year-month-day From box. Any other processing store sends focus to the
        ' date From box.
        With gFrmプリント範囲
            If gintIni処理店舗 = 99999 Then
                If .gudt項目Data(1).mintFlag = 1 Then
                    .txt店舗From.Focus()
                Else
                    .txt年月日From.Focus()
                End If
            Else
                .txt日付From.Focus()
            End If
        End With

    End Sub


    Public Sub gFrmプリント範囲_TxtChg(ByVal e As Integer)
        Dim intI As Integer       ' コントロール配列番号
        With gFrmプリント範囲
            intI = e
        End With
    End Sub

    Public Sub gFrmプリント範囲_Lost(ByVal e As Integer)
        Dim intI As Integer       ' コントロール配列番号

        ' Guards against a Lost event arriving after FormClosed has set the dialog reference to
        ' Nothing.
        If gFrmプリント範囲 Is Nothing Then
            Exit Sub
        End If

        With gFrmプリント範囲
            If .mblnChk_Cancel = False Then

                intI = e

            End If
            ' The cancel flag is reset after every Lost event, so setting it suppresses the
            ' handling of only the next one.
            .mblnChk_Cancel = False

        End With
    End Sub

    Public Sub gFrmプリント範囲_Rbn1Chg(ByVal e As Integer)
        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4

            Case 5


        End Select
    End Sub

    Public Sub gFrmプリント範囲_Rbn2Chg(ByVal e As Integer)
        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

        End Select

    End Sub

    Public Sub gFrmプリント範囲_Rbn3Chg(ByVal e As Integer)
        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

        End Select
    End Sub


    Public Sub gFrmプリント範囲_Chk1Chg(ByVal e As Integer)
        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

        End Select
    End Sub

    Public Sub gFrmプリント範囲_Chk2Chg(ByVal e As Integer)
        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

        End Select
    End Sub


    Public Sub gFrmプリント範囲_Got(ByVal e As Integer)
        ' A Got event for the same control index as the previous one is ignored. Only a change of
        ' control updates mintBakGot_e.
        If mintBakGot_e = e Then
        Else
            mintBakGot_e = e
            With gFrmプリント範囲
                Dim intI As Integer       ' コントロール配列番号
                intI = e

            End With
        End If
    End Sub

    ''' <summary>
    ''' CSV書き込み処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subＣＳＶ書出処理()
        ' Called after Fncデータ取得実行 has filled gdtbMain. It sets the file dialog title, start
        ' folder, file name and filter on gobjCommDB and runs the dialog. On status 0 it writes
        ' the title line, the column line and one line per row. The other statuses only show a
        ' message.
        Dim intRet As Integer
        With gobjCommDB
            If .FncGET_MSG(26, 26) Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1      'CSV書込み画面を表示します
        End With
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"      'ファイル選択ダイヤログ＆カレントディレクトリ変更フォーム
        'フォルダーは初期設定，最後で変わる
        If gintIniCSV_WRITE_Last = 1 Then                                                                       '最後の時
            ' With setting 1 the dialog opens in the folder used last; otherwise it opens in the
            ' fixed CSV folder from the start-up settings.
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If
        ' The file name is the title with all spaces removed, an underscore, the program ID and
        ' ".csv".
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"       '書込みファイル名
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"

        gobjCommDB.pfcCSV_Write_Main()                                                  'ダイヤログフォーム呼び出し及びパス変更
        intRet = gobjCommDB.mintCSV_Write_Status

        ' Status 0 goes on to writing. Status 1 shows message 21, status 2 message 22, and any
        ' other value message 20, none of them writing anything. The PDF path uses 22 and 23 for
        ' statuses 1 and 2 instead.
        If intRet = 0 Then
            With gobjCommDB
                If .FncGET_MSG(26, 26) Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1         'CSV書込み画面を表示します
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            If fncCSV_Write_Head() Then
                If fncCSV_Write_Item() Then
                    With gobjCommDB 'CSVファイル書出を終了しました。
                        If .FncGET_MSG(27, 27) Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End With
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                    ' The folder is remembered only when both the head and the item writes
                    ' succeed. FormClosed stores it back into the start-up settings.
                    gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
                End If
            End If

        ElseIf intRet = 1 Then
            With gobjCommDB
                If .FncGET_MSG(21, 21) Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1           'ファイル名、パスを取得できません
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        ElseIf intRet = 2 Then
            With gobjCommDB
                If .FncGET_MSG(22, 22) Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1          'CSVファイル書込みが中止されました
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        Else
            '中止  CSVファイル書出を中止しました。
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        End If
    End Sub

    '--------------------------------------------------------------------------------
    '   機能：
    '   引数：なし
    '   戻値：
    '   備考：
    '--------------------------------------------------------------------------------
    Private Function fncCSV_Write_Head() As Boolean
        Dim strSearchData1 As String

        ' The first line is the title with spaces removed, followed by the program ID in
        ' parentheses and a line break. pfcCSV_Write_Item is called with False here and with True
        ' for every later line.
        strSearchData1 = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbNewLine
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strSearchData1) Then
            If fncCSV_Write_Title() Then
                Return True
            Else
                Return False
            End If
        Else
            With gobjCommDB
                '中止
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            Return False
        End If
    End Function

    '--------------------------------------------------------------------------------
    '   機能：
    '   引数：なし
    '   戻値：
    '   備考：
    '--------------------------------------------------------------------------------
    Private Function fncCSV_Write_Title() As Boolean
        Dim strSearchData1 As String
        Dim intI As Integer


        strSearchData1 = ""
        ' ----------------------------------------------------------------------------------- ''
        intI = 2
        ' Column titles come from header slot 2 (Xml帳票ヘッダーB), each followed by a comma: elements 1
        ' to 12, then 14, then 13 only when gintRbnFlag1 is 1. That gives 13 or 14 titles, the
        ' same count and order as each data line from fncCSV_Write_Item. There, the two rate
        ' columns come before the JAN column, which is written only with flag 1.
        strSearchData1 = strSearchData1 & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm1 & ","

        strSearchData1 = strSearchData1 & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm2 & ","

        strSearchData1 = strSearchData1 & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm3 & ","
        strSearchData1 = strSearchData1 & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm4 & ","
        strSearchData1 = strSearchData1 & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm5 & ","
        strSearchData1 = strSearchData1 & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm6 & ","
        strSearchData1 = strSearchData1 & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm7 & ","
        strSearchData1 = strSearchData1 & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm8 & ","
        strSearchData1 = strSearchData1 & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm9 & ","
        strSearchData1 = strSearchData1 & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm10 & ","
        strSearchData1 = strSearchData1 & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm11 & ","
        strSearchData1 = strSearchData1 & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm12 & ","

        strSearchData1 = strSearchData1 & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm14 & ","
        If gintRbnFlag1 = 1 Then
            strSearchData1 = strSearchData1 & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm13 & ","
        End If

        ' ----------------------------------------------------------------------------------- ''
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strSearchData1) Then
            Return True
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            Return False
        End If
    End Function

    '--------------------------------------------------------------------------------
    '   機能：
    '   引数：なし
    '   戻値：
    '   備考：
    '--------------------------------------------------------------------------------
    Private Function fncCSV_Write_Item() As Boolean
        ' Writes one line per row of gdtbMain in its current sorted order and advances the
        ' progress bar before each row. It returns True when every row is written. The first
        ' failed write shows message 20 and returns False at once, leaving the lines already
        ' written.
        Dim intI As Integer                     'DataTable_Index
        Dim dr As DataRow
        Dim strData As String

        '書込み処理範囲ゲージ設定
        gFrmプリント範囲.CntFP.mcntFPintPbar(0) = gdtbMain.Rows.Count    '書き込み件数
        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 0                       '書き込み件数

        ' The result is preset to True, so an empty table returns True and writes no lines.
        fncCSV_Write_Item = True                    'ある時

        '----------------------------------------
        For intI = 0 To gdtbMain.Rows.Count - 1
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intI + 1      'カレント書き込み件数
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)                 'プログレスバー書込み

            dr = gdtbMain.Rows(intI)
            strData = ""
            strData = strData & Format(CInt(dr.Item("TENPO")), "0") & ","                  '店舗
            ' Store 99999 is written as 全店舗; any other store gets its name from FncTenpo_Nm_Get.
            If CInt(dr.Item("TENPO")) = 99999 Then
                strData = strData & "全店舗,"
            Else
                strData = strData & FncTenpo_Nm_Get(CInt(dr.Item("TENPO"))) & ","
            End If
            strData = strData & Format(CInt(dr.Item("CD")), "0") & ","
            strData = strData & CStr(dr.Item("NM")) & ","
            strData = strData & Format(CInt(dr.Item("STRDATE")), "0") & ","
            strData = strData & Format(CInt(dr.Item("ENDDATE")), "0") & ","
            strData = strData & CStr(dr.Item("HINBAN")) & ","

            strData = strData & CStr(dr.Item("HINBANNM")) & ","
            strData = strData & Format(CInt(dr.Item("MAKER")), "0") & ","
            strData = strData & CStr(dr.Item("MAKERNM")) & ","
            strData = strData & Format(CInt(dr.Item("UKINS")), "0") & ","
            ' A rate below 100 goes in the first of two columns, under the 割引率 title, and the
            ' second stays empty. A rate of 100 or more goes in the second column, under 割引後金額.
            ' For example, 20 gives "20,," and 1500 gives ",1500,".
            If CInt(dr.Item("WARITU")) < 100 Then
                strData = strData & Format(CInt(dr.Item("WARITU")), "0") & ",,"
            Else
                strData = strData & "," & Format(CInt(dr.Item("WARITU")), "0") & ","
            End If

            ' The JAN column is added last and only with flag 1, matching the 商品 title that
            ' fncCSV_Write_Title adds only in that case.
            If gintRbnFlag1 = 1 Then
                strData = strData & Format(CLng(dr.Item("JAN")), "0") & ","
            End If

            If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData) Then
            Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                Return False
            End If

        Next
    End Function

    ''' <summary>
    ''' Writes one line with the True flag and returns True. A failed write shows message 20 and
    ''' returns False.
    ''' </summary>
    Private Function FncCSV_Write(ByVal strData As String) As Boolean

        FncCSV_Write = True

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData) Then
        Else
            With gobjCommDB
                '4001-4500
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            Return False
        End If

    End Function


    ''' <summary>
    ''' Dispatches a function key raised by the dialog: 17 opens the settings dialog, 1 closes both
    ''' forms, and 5, 6, 7 and 8 produce output. First it resets the progress bar to a maximum of 20
    ''' and a position of 0 and clears the message line. A new report form is created on every call,
    ''' even when the key does not use it.
    ''' </summary>
    Private Sub gFrmプリント範囲_Out(ByVal e As Integer)
        Dim frm As New mFrmRptPrint
        Dim intRet As Integer

        '///   処理実行処理   ///
        With gFrmプリント範囲
            .CntFP.mcntFPintPbar(0) = 20
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6) 'ﾌﾟﾛｸﾞﾚｽﾊﾞｰ表示

            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)
            '/////////////////////////////////////////////
            '///   Main処理   ///
            Select Case e
                Case 17
                    Dim frm設定 As New FrmSK0551_設定

                    ' The settings dialog is modal. The key panel is redrawn afterwards.
                    frm設定.ShowDialog()
                    frm設定 = Nothing
                    .CntFP.cntsubFP_Disp(1)

                Case 1                 'F1 終了
                    ' An operator change made in the dialog is carried back before both forms
                    ' close, so FormClosed saves it into the start-up settings.
                    glngIni担当者 = .glngIni担当者 '担当者を更新する
                    .Close()
                    Me.Close()

                Case 5                  'F5 確認
                    ' Keys 5 to 8 share one pattern: fnc実行条件チェック, then Fncデータ取得実行. A False from
                    ' either ends the key, and both routines show their own message.
                    If fnc実行条件チェック() Then
                        If Fncデータ取得実行() Then
                            ' gintPrintType is set to 1, 2 or 3 for F5, F6 and F7 before the
                            ' report form is shown.
                            gintPrintType = 1

                            frm.ShowDialog()
                            frm = Nothing
                        Else                    '対象データなし

                        End If
                    Else

                    End If
                Case 6                  'F6即印字
                    If fnc実行条件チェック() Then
                        If Fncデータ取得実行() Then
                            gintPrintType = 2

                            With gobjCommDB 'データ取得中...
                                If .FncGET_MSG(24, 24) Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                            ' Refresh paints the message before the report form blocks the dialog.
                            gFrmプリント範囲.CntFP.Refresh()

                            frm.ShowDialog()
                            frm = Nothing
                            With gobjCommDB 'データ表示...
                                If .FncGET_MSG(25, 25) Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                        Else                    '対象データなし

                        End If
                    Else

                    End If

                Case 7                  'F7 ＰＤＦ出力
                    If fnc実行条件チェック() Then
                        If Fncデータ取得実行() Then
                            With gobjCommDB 'ＰＤＦファイルに変換中です....
                                If .FncGET_MSG(28, 28) Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

                            ' The report form opens only when the file dialog returns status 0.
                            ' Any other status leaves the message set by fncPDFFile_Out.
                            intRet = fncPDFFile_Out()
                            ' Only status 0 leads to the report form, with print type 3.
                            If intRet = 0 Then
                                gintPrintType = 3

                                frm.ShowDialog()
                                frm = Nothing
                            End If
                        Else                                'なしの場合
                            With gobjCommDB
                                ' SubNo_Data has already shown its message box, so the message
                                ' line is only cleared here.
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = ""         '共通メッセージＯＵＴ
                            End With
                            .CntFP.cntsubFP_Disp(5)
                        End If
                    Else

                    End If

                Case 8                  'F8 ＣＳＶ書出し
                    If fnc実行条件チェック() Then
                        ' The file dialog opens only after data has been fetched, so an empty
                        ' result never asks for a file name.
                        If Fncデータ取得実行() Then
                            'データ取得の場合
                            Call subＣＳＶ書出処理()
                        Else

                        End If
                    Else

                    End If


            End Select
        End With

        e = 0

    End Sub

    ''' <summary>
    ''' Refuses to run when the dialog has flagged a range error, showing message 17. Otherwise
    ''' radio groups 1 and 3 are turned into flags: button 1 gives 1 and button 2 gives 2. If
    ''' neither button of a group is checked, the flag keeps its previous value. Both flags are also
    ''' copied to the _Type globals.
    ''' </summary>
    Private Function fnc実行条件チェック() As Boolean
        fnc実行条件チェック = True
        With gFrmプリント範囲
            If .mblnERR_On Then  '条件エラー 範囲が逆とかでエラーが出てる時処理させない
                With gobjCommDB
                    If .FncGET_MSG(17, 17) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                .CntFP.cntsubFP_Disp(5)
                fnc実行条件チェック = False
                Exit Function
            End If

            If gFrmプリント範囲.rbn1_1.Checked Then
                gintRbnFlag1 = 1
            ElseIf gFrmプリント範囲.rbn1_2.Checked Then
                gintRbnFlag1 = 2
            End If
            gintRbn1_Type = gintRbnFlag1

            If gFrmプリント範囲.rbn3_1.Checked Then
                gintRbnFlag3 = 1
            ElseIf gFrmプリント範囲.rbn3_2.Checked Then
                gintRbnFlag3 = 2
            End If
            gintRbn3_Type = gintRbnFlag3

        End With
    End Function

    ''' <summary>
    ''' Builds the ranges for the aggregation form. An inactive field (Flag 0) gets the full range:
    ''' store 0 to 99999, date and code 0 to 99999999, product number empty to fifteen 'z'. An
    ''' active field takes From from its box. To comes from the To box when ToTxtFlag is 1 and
    ''' otherwise equals From. An empty box makes CInt throw.
    ''' </summary>
    Private Sub sub特別集計_範囲項目作成()
        Dim intFrom As Integer
        Dim intTo As Integer

        With gFrm特別集計

            If gudt項目Data(1).mintFlag = 0 Then
                .gintInTenpo_F = 0
                .gintInTenpo_T = 99999
            Else
                .gintInTenpo_F = CInt(gFrmプリント範囲.txt店舗From.Text)
                ' The store To box is read only when the processing store is 99999. The store's
                ' ToTxtFlag is not consulted.
                If gintIni処理店舗 = 99999 Then
                    .gintInTenpo_T = CInt(gFrmプリント範囲.txt店舗To.Text)
                Else
                    .gintInTenpo_T = CInt(gFrmプリント範囲.txt店舗From.Text)
                End If

            End If

            If gudt項目Data(3).mintFlag = 0 Then
                .gintInDate_F = 0
                .gintInDate_T = 99999999
            Else
                ' The slashes are removed, so text in yyyy/MM/dd form becomes an eight-digit
                ' yyyyMMdd integer.
                intFrom = CInt(Replace(gFrmプリント範囲.txt日付From.Text, "/", ""))
                If gudt項目Data(3).mintToTxtFlag = 1 Then
                    intTo = CInt(Replace(gFrmプリント範囲.txt日付To.Text, "/", ""))

                Else
                    intTo = intFrom
                End If
                .gintInDate_F = intFrom
                .gintInDate_T = intTo
            End If

            If gudt項目Data(14).mintFlag = 0 Then
                .gintInCd_F = 0
                .gintInCd_T = 99999999
            Else
                .gintInCd_F = CInt(gFrmプリント範囲.txtレポートFrom.Text)
                If gudt項目Data(14).mintToTxtFlag = 1 Then
                    .gintInCd_T = CInt(gFrmプリント範囲.txtレポートTo.Text)
                Else
                    .gintInCd_T = CInt(gFrmプリント範囲.txtレポートFrom.Text)
                End If
            End If

            If gudt項目Data(16).mintFlag = 0 Then
                .gstrInHINBAN_F = ""
                .gstrInHINBAN_T = "zzzzzzzzzzzzzzz"
            Else
                .gstrInHINBAN_F = gFrmプリント範囲.txt品番From.Text
                If gudt項目Data(16).mintToTxtFlag = 1 Then
                    .gstrInHINBAN_T = gFrmプリント範囲.txt品番to.Text
                Else
                    .gstrInHINBAN_T = gFrmプリント範囲.txt品番From.Text
                End If
            End If

        End With
    End Sub

    ''' <summary>
    ''' Runs the same file dialog as the CSV path, but always starts in the PDF folder and proposes
    ''' a ".PDF" name. Status 0 shows message 29, 1 shows 22, 2 shows 23 and any other value 20. The
    ''' status is returned, so the caller opens the report form only on 0.
    ''' </summary>
    Private Function fncPDFFile_Out() As Integer
        Dim intRet As Integer

        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"      'ファイル選択ダイヤログ＆カレントディレクトリ変更フォーム

        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH

        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"       '書込みファイル名

        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"

        gobjCommDB.pfcCSV_Write_Main()                                                  'ダイヤログフォーム呼び出し及びパス変更
        intRet = gobjCommDB.mintCSV_Write_Status

        If intRet = 0 Then
            With gobjCommDB
                If .FncGET_MSG(29, 29) Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        ElseIf intRet = 1 Then
            With gobjCommDB
                If .FncGET_MSG(22, 22) Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1           'ファイル名、パスを取得できません
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        ElseIf intRet = 2 Then
            With gobjCommDB
                If .FncGET_MSG(23, 23) Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1          'ファイル保存が中止されました
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        Else
            '中止
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        End If

        Return intRet
    End Function


    ''' <summary>
    ''' Clears the result table, runs the aggregation dialog and copies its rows in, expanding
    ''' all-store rows. It then sorts the rows, marks groups, and drops repeat rows when detail
    ''' printing is off. Returns False after the no-data message when nothing remains.
    ''' </summary>
    Private Function Fncデータ取得実行() As Boolean
        Fncデータ取得実行 = True


        Dim inti As Integer
        Dim intMakerPre As Integer
        Dim intMaker As Integer
        Dim lngPre As Long
        Dim lng As Long
        Dim dtb As DataTable
        Dim dr As DataRow
        Dim strPre As String
        Dim str As String
        Dim strSortKey As String = " TENPO , CD , MAKER , HINBAN , JAN "


        ' Rows from an earlier key press must not mix with the new result.
        gdtbMain.Clear()
        ' The lock value and the ranges are set before the aggregation form opens. It runs modally
        ' and leaves its result in gdtbOutDataTable, which is copied only when it has rows.
        With gFrm特別集計
            .gintSyohnTenpoLock = gintSyohnTenpoLock
            sub特別集計_範囲項目作成()
            .gintInType = 551
            .ShowDialog()

            If .gdtbOutDataTable.Rows.Count > 0 Then
                Call subOutTable_To_main(.gdtbOutDataTable)
            End If

        End With

        ' 一覧表にデータをセットする
        Dim dv As DataView = gdtbMain.DefaultView
        Dim drv As DataRowView
        ' The DataView sorts by store, code, maker, product number and JAN. The rows are imported
        ' in that order into a clone with the same columns, and gdtbMain then refers to the sorted
        ' copy. The grouping loop below needs this order, because it compares each row with the
        ' one before it.
        dtb = gdtbMain.Clone()

        dv.Sort = strSortKey

        For Each drv In dv
            dtb.ImportRow(drv.Row)
        Next
        gdtbMain.Clear()
        gdtbMain = dtb


        lngPre = 0
        strPre = ""
        intMakerPre = 0
        For inti = 0 To gdtbMain.Rows.Count - 1
            dr = gdtbMain.Rows(inti)

            ' Group key: store times 1000000 plus code. Store 3 with code 12 gives 3000012, and
            ' store 99999 with code 5 gives 99999000005, which still fits a Long.
            lng = (CLng(dr.Item("TENPO")) * 1000000) + CLng(dr.Item("CD"))
            str = CStr(dr.Item("HINBAN"))
            intMaker = CInt(dr.Item("MAKER"))

            ' TYPE 0 marks the first row of a store and code group. TYPE 1 marks a change of maker
            ' or product number inside the group. TYPE 2 marks a row repeating the previous maker
            ' and product number, that is, a further JAN. For example, rows (3,12,M,A),
            ' (3,12,M,A), (3,12,M,B), (4,12,M,B) get 0, 2, 1, 0.
            If lngPre <> lng Then
                dr.Item("TYPE") = 0
            ElseIf (intMaker <> intMakerPre) Or (str <> strPre) Then
                dr.Item("TYPE") = 1
            Else
                dr.Item("TYPE") = 2
            End If

            lngPre = lng
            strPre = str
            intMakerPre = intMaker
        Next

        ' With flag 2 the TYPE 2 rows are removed. The loop runs backwards so that each removal
        ' shifts only rows already visited. The example above keeps three rows.
        If gintRbnFlag1 = 2 Then
            For inti = gdtbMain.Rows.Count - 1 To 0 Step -1
                dr = gdtbMain.Rows(inti)
                If CInt(dr.Item("TYPE")) = 2 Then
                    gdtbMain.Rows.Remove(dr)
                End If
            Next
        End If

        ' The count is taken after any removal, so a result made only of removed rows also counts
        ' as no data.
        mdecRec_Cnt_M = gdtbMain.Rows.Count

        If mdecRec_Cnt_M > 0 Then

        Else
            Call SubNo_Data()
            Fncデータ取得実行 = False
        End If


    End Function

    ''' <summary>
    ''' Shows message 15 only when it is found. It then puts focus on the store From box if enabled,
    ''' otherwise on the date From box, and resets the progress bar. Nothing at all happens when the
    ''' message lookup fails.
    ''' </summary>
    Private Sub SubNo_Data()       '対象データが無い

        With gobjCommDB
            If .FncGET_MSG(15, 15) Then  '対象データがありません。 
                MsgBox(.mstrMsg_1)

                If gFrmプリント範囲.txt店舗From.Enabled Then
                    gFrmプリント範囲.txt店舗From.Focus()
                Else
                    gFrmプリント範囲.txt日付From.Focus()
                End If

                gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 0 'プログレスバークリア
                gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
            End If
        End With
    End Sub
End Class
