''' <summary>
''' 品番割引設定確認表 (SK0551) の共通領域：グローバル変数、定義構造体、共通オブジェクト
''' </summary>
Public Module ModSK0551_Main

    ''' <summary>
    ''' Shown with gHeaderTitle in the title bar of the print window.
    ''' </summary>
    Public gstrPGMID As String = "SK0551"
    Public gstrVER As String
    Public gstrAPL_PATH As String
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer
    Public gHeaderTitle As String = ""
    ''' <summary>
    ''' When left empty, immediate printing goes to the default printer's name.
    ''' </summary>
    Public gstrPrinterNm As String = ""

    '初期設定（初期設定ファイル）
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    Public glngIni担当者 As Long
    Public gintInt複数起動 As Integer
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    Public gintIni処理店舗 As Integer
    Public gstrIniプリンター As String
    Public gintIni週開始曜日 As Integer
    Public gintIni下代表示 As Integer
    Public gintIniTotalPage As Integer

    'システム・その他名
    Public gint期首 As Integer
    Public gint締日 As Integer
    Public gstrSysADDR As String
    Public gstrSysNM As String
    Public gstrSysTel As String
    Public gintIniCYOUAI As Integer
    Public gint数量少数桁 As Integer
    ''' <summary>
    ''' Frm特別集計 has its own field of this name, and its query reads that one. This value takes
    ''' effect there only when it is copied into the form.
    ''' </summary>
    Public gintSyohnTenpoLock As Integer
    Public gintEOSCD As Integer
    Public gint処理タイプ As Integer

    '出力指定
    Public gintPrintType As Integer          '1:表示 2:即印字 3:ＰＤＦ
    Public gintRbnFlag1 As Integer
    Public gintRbnFlag3 As Integer
    Public gintRbn1_Type As Integer
    Public gintRbn2_Type As Integer
    Public gintRbn3_Type As Integer

    'ファンクションキー色
    Public gcolB表示 As Color = Color.LightSkyBlue
    Public gcolF表示 As Color = Color.Black
    Public gcolB即印字 As Color = Color.LightGreen
    Public gcolF即印字 As Color = Color.Black
    Public gcolBＰＤＦ As Color = Color.Khaki
    Public gcolFＰＤＦ As Color = Color.Black
    Public gcolBＣＳＶ As Color = Color.Plum
    Public gcolFＣＳＶ As Color = Color.Black

    Public Structure 項目Data
        Public mstrName As String
        Public mintFlag As Integer
        Public mintKey As Integer
        Public mintPosX As Integer
        Public mintPosY As Integer
        Public mintIndex As Integer
        Public mintTabStop As Integer
        Public mintHome As Integer
        Public mintOrder As Integer
        Public mintNoteFlag As Integer
        Public mstrNoteContents As String
        Public mintToTxtFlag As Integer
        Public mlngInitFrom As Long
        Public mlngInitTo As Long
        Public mstrInitFrom As String
        Public mstrInitTo As String
        Public mintNnsMaxByte As Integer
        Public mintCopyFlag As Integer
        Public mstrMemo1 As String
        Public mstrMemo2 As String
    End Structure

    ''' <summary>チェックボックス・ラジオボックスのグループ定義（選択肢１～８）</summary>
    Public Structure ボックス項目Data
        Public mintFlag As Integer
        Public mstrGbxNm As String
        ''' <summary>
        ''' In each declarator list, the names before an As clause take its type. So location and
        ''' size here, and each choice's X and Y below, are Integer, while each choice's flag and
        ''' checked state are Boolean.
        ''' </summary>
        Public mintLocationX, mintLocationY, mintSizeWidth, mintSizeHeight As Integer
        Public mblnchkNm1Flag As Boolean, mintchkNm1_X, mintchkNm1_Y As Integer, mstrchkNm1 As String, mblnchkNm1_Chk As Boolean
        Public mblnchkNm2Flag As Boolean, mintchkNm2_X, mintchkNm2_Y As Integer, mstrchkNm2 As String, mblnchkNm2_Chk As Boolean
        Public mblnchkNm3Flag As Boolean, mintchkNm3_X, mintchkNm3_Y As Integer, mstrchkNm3 As String, mblnchkNm3_Chk As Boolean
        Public mblnchkNm4Flag As Boolean, mintchkNm4_X, mintchkNm4_Y As Integer, mstrchkNm4 As String, mblnchkNm4_Chk As Boolean
        Public mblnchkNm5Flag As Boolean, mintchkNm5_X, mintchkNm5_Y As Integer, mstrchkNm5 As String, mblnchkNm5_Chk As Boolean
        Public mblnchkNm6Flag As Boolean, mintchkNm6_X, mintchkNm6_Y As Integer, mstrchkNm6 As String, mblnchkNm6_Chk As Boolean
        Public mblnchkNm7Flag As Boolean, mintchkNm7_X, mintchkNm7_Y As Integer, mstrchkNm7 As String, mblnchkNm7_Chk As Boolean
        Public mblnchkNm8Flag As Boolean, mintchkNm8_X, mintchkNm8_Y As Integer, mstrchkNm8 As String, mblnchkNm8_Chk As Boolean
    End Structure

    Public Structure 帳票ヘッダー項目Data
        ''' <summary>
        ''' Thirty-one header strings, named by index 0 to 30.
        ''' </summary>
        Public mstrHeaderNm0, mstrHeaderNm1, mstrHeaderNm2, mstrHeaderNm3, mstrHeaderNm4, mstrHeaderNm5, mstrHeaderNm6,
               mstrHeaderNm7, mstrHeaderNm8, mstrHeaderNm9, mstrHeaderNm10, mstrHeaderNm11, mstrHeaderNm12, mstrHeaderNm13,
               mstrHeaderNm14, mstrHeaderNm15, mstrHeaderNm16, mstrHeaderNm17, mstrHeaderNm18, mstrHeaderNm19, mstrHeaderNm20,
               mstrHeaderNm21, mstrHeaderNm22, mstrHeaderNm23, mstrHeaderNm24, mstrHeaderNm25, mstrHeaderNm26, mstrHeaderNm27,
               mstrHeaderNm28, mstrHeaderNm29, mstrHeaderNm30 As String
    End Structure

    Public Structure CommandData
        Public mstrCommand As String
    End Structure

    ''' <summary>
    ''' A VB array bound is the last index, so this array holds 28 entries, 0 to 27. The arrays
    ''' below hold 3, 4, 5 and 6 entries.
    ''' </summary>
    Public gudt項目Data(27) As 項目Data
    Public gudtチェックボックス項目Data(2) As ボックス項目Data
    Public gudtラジオボックス項目Data(3) As ボックス項目Data
    Public gudt帳票ヘッダー項目Data(4) As 帳票ヘッダー項目Data
    Public gudtCommandData(5) As CommandData

    Public gdtbMain As New DataTable
    Public gdtbSUB As New DataTable

    ''' <summary>
    ''' Created here without a connection string; FncDataTable_Get works with whatever connection it
    ''' is given.
    ''' </summary>
    Public mcnnMate As New Npgsql.NpgsqlConnection
    Public gobjCommDB As New ClsCommDB
    Public gobjTenpo As New ClsTenpo
    Public gobjBumon As New ClsBumon
    Public gobjTanto As New ClsTanto
    Public gobjSystm As New ClsSystm
    Public gobjSyohn As New ClsSyohn
    Public gobjKyaku As New ClsKyaku
    Public gobjSNAME As New ClsSNAME
    Public gobjEOSCD As New ClsEOSCD
    Public gobjHINWARI As New ClsHINWARI
    Public gobj日付管理 As New Cls日付管理
    ''' <summary>
    ''' These forms are created once when the module is first used and are then reused. A form shown
    ''' with ShowDialog is hidden, not disposed, when it closes, so it can be shown again, and
    ''' Frm特別集計 queries anew each time.
    ''' </summary>
    Public gFrmMs_Get As New FrmMs_Get
    Public gFrm特別集計 As New Frm特別集計
    Public gFrmプリント範囲 As New Frmプリント範囲
    ''' <summary>帳票出力中の進捗を表示するファンクションパネル（範囲指定画面のもの）</summary>
    Public gcntFP As CntFP

    '------------------------------------------------------------------------------------------
    '   機能：店舗名称を店舗マスタから取得する（該当なしは ""）
    '------------------------------------------------------------------------------------------
    Public Function FncTenpo_Nm_Get(ByVal intTenpo As Integer) As String
        ' The key goes into the first slot of the shared gobjTenpo buffer, overwriting what was
        ' there. When fnc店舗_get returns True, the name is read from that same slot; otherwise the
        ' result is empty.
        With gobjTenpo
            .mudtTENPO(0).mintKAISYA = gintIni会社
            .mudtTENPO(0).mintCD = intTenpo
            If .fnc店舗_get() Then Return .mudtTENPO(0).mstrNM
        End With
        Return ""
    End Function

    '------------------------------------------------------------------------------------------
    '   機能：パラメータ付き SQL を実行し結果を DataTable で返す（値は @p0, @p1 … の順）
    '------------------------------------------------------------------------------------------
    Public Function FncDataTable_Get(ByVal cnn As Npgsql.NpgsqlConnection, ByVal strSQL As String, ByVal ParamArray objValues() As Object) As DataTable
        Dim dtb As New DataTable
        Using cmd As New Npgsql.NpgsqlCommand(strSQL, cnn)
            ' Each value becomes parameter p0, p1 and so on in argument order, so the SQL must
            ' refer to @p0 for the first value: FncDataTable_Get(c, "… @p0 … @p1", 5, "A") binds 5
            ' and "A". With no values, the SQL runs without parameters.
            For intI = 0 To objValues.Length - 1
                cmd.Parameters.AddWithValue("p" & intI, objValues(intI))
            Next
            Using da As New Npgsql.NpgsqlDataAdapter(cmd)
                ' Fill opens the connection if it is closed and closes it again afterwards, so the
                ' caller need not open it. The columns follow the query's result.
                da.Fill(dtb)
            End Using
        End Using
        Return dtb
    End Function
End Module
