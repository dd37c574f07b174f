''' <summary>
''' マスタ参照の共通部分：起動時に共通ＤＢの接続を受け取る
''' </summary>
Public Class ClsMaster
    ''' <summary>
    ''' Connection handed in at startup; every lookup in the derived classes queries through it and
    ''' needs it open.
    ''' </summary>
    Public mcnnMate As Npgsql.NpgsqlConnection
    Public mobjcommDB As ClsCommDB
End Class

''' <summary>
''' Adds nothing of its own and carries only the inherited connection fields, as do the next three
''' classes.
''' </summary>
Public Class ClsBumon
    Inherits ClsMaster
End Class

Public Class ClsKyaku
    Inherits ClsMaster
End Class

Public Class ClsEOSCD
    Inherits ClsMaster
End Class

Public Class ClsHINWARI
    Inherits ClsMaster
End Class

Public Class Cls日付管理
    Public mint週開始 As Integer
    Public mint期首 As Integer
    Public mint締日 As Integer
End Class

''' <summary>システムマスタ（会社の期首・締日・住所・名称・電話）</summary>
Public Class ClsSystm
    ''' <summary>
    ''' One SYSTM row for one company. mintKAISYA is the key set before fncシステム_get, and the other
    ''' fields are filled by it.
    ''' </summary>
    Public Structure SYSTMData
        Public mintKAISYA As Integer
        Public mintHAJIME As Integer
        Public mintSIME As Integer
        Public mstrADDR1 As String
        Public mstrADDR2 As String
        Public mstrNM As String
        Public mstrTEL As String
    End Structure

    ''' <summary>
    ''' ClsSystm does not inherit ClsMaster, so this connection is set separately from the other
    ''' masters.
    ''' </summary>
    Public mcnnMate As Npgsql.NpgsqlConnection
    ''' <summary>
    ''' Single-element array: every method works on element 0 only.
    ''' </summary>
    Public mudtSYSTM(0) As SYSTMData

    Public Sub subシステム_Clear_All()
        ' Also resets mintKAISYA to 0, so the company must be set again after clearing. Strings
        ' become "" rather than Nothing.
        mudtSYSTM(0) = New SYSTMData With {.mstrADDR1 = "", .mstrADDR2 = "", .mstrNM = "", .mstrTEL = ""}
    End Sub

    Public Function fncシステム_get() As Boolean
        ' There is no Try here, so a database error propagates to the caller instead of returning
        ' False.
        Dim dtb As DataTable = FncDataTable_Get(mcnnMate, "SELECT HAJIME, SIME, ADDR1, ADDR2, NM, TEL FROM SYSTM WHERE KAISYA = @p0", mudtSYSTM(0).mintKAISYA)
        ' When no company matches, the previous values stay in element 0.
        If dtb.Rows.Count = 0 Then Return False
        With mudtSYSTM(0)
            .mintHAJIME = CInt(dtb.Rows(0)("HAJIME"))
            .mintSIME = CInt(dtb.Rows(0)("SIME"))
            ' CStr throws when a text column is NULL.
            .mstrADDR1 = CStr(dtb.Rows(0)("ADDR1"))
            .mstrADDR2 = CStr(dtb.Rows(0)("ADDR2"))
            .mstrNM = CStr(dtb.Rows(0)("NM"))
            .mstrTEL = CStr(dtb.Rows(0)("TEL"))
        End With
        Return True
    End Function
End Class

''' <summary>その他名マスタ（設定値）</summary>
Public Class ClsSNAME
    Inherits ClsMaster

    Public Structure SNAMEData
        Public mintKAISYA As Integer
        Public mintMAIN As Integer
        Public mlngSUB As Long
        Public mdecVALUE1 As Decimal
    End Structure

    ''' <summary>
    ''' Caller sets mintKAISYA, mintMAIN and mlngSUB in element 0 before calling fncその他名_get.
    ''' </summary>
    Public mudtSNAME(0) As SNAMEData

    Public Function fncその他名_get() As Boolean
        ' The three-part key selects one VALUE1, which is read as Decimal.
        Dim dtb As DataTable = FncDataTable_Get(mcnnMate, "SELECT VALUE1 FROM SNAME WHERE KAISYA = @p0 AND MAIN = @p1 AND SUB = @p2",
                                                mudtSNAME(0).mintKAISYA, mudtSNAME(0).mintMAIN, mudtSNAME(0).mlngSUB)
        ' When nothing is found the method returns False and mdecVALUE1 keeps its previous value.
        If dtb.Rows.Count = 0 Then Return False
        mudtSNAME(0).mdecVALUE1 = CDec(dtb.Rows(0)(0))
        Return True
    End Function
End Class

''' <summary>店舗マスタ</summary>
Public Class ClsTenpo
    Inherits ClsMaster

    Public Structure TENPOData
        Public mintKAISYA As Integer
        Public mintCD As Integer
        Public mstrNM As String
    End Structure

    Public mudtTENPO(0) As TENPOData

    Public Function fnc店舗_get() As Boolean
        ' Key is company plus store code; only NM is filled, and NM is left unchanged when the
        ' store is not found.
        Dim dtb As DataTable = FncDataTable_Get(mcnnMate, "SELECT NM FROM TENPO WHERE KAISYA = @p0 AND CD = @p1", mudtTENPO(0).mintKAISYA, mudtTENPO(0).mintCD)
        If dtb.Rows.Count = 0 Then Return False
        mudtTENPO(0).mstrNM = CStr(dtb.Rows(0)(0))
        Return True
    End Function
End Class

''' <summary>担当者マスタ</summary>
Public Class ClsTanto
    Inherits ClsMaster

    Public Structure TANTOData
        Public mintKAISYA As Integer
        Public mlngCD As Long
        Public mstrNM As String
        Public mintLEVEL As Integer
    End Structure

    Public mudtTANTO(0) As TANTOData

    Public Function fnc担当者_get() As Boolean
        ' The LEVEL read here becomes the operator level in Frmプリント範囲.sub担当者 when the code is
        ' found.
        Dim dtb As DataTable = FncDataTable_Get(mcnnMate, "SELECT NM, LEVEL FROM TANTO WHERE KAISYA = @p0 AND CD = @p1", mudtTANTO(0).mintKAISYA, mudtTANTO(0).mlngCD)
        If dtb.Rows.Count = 0 Then Return False
        mudtTANTO(0).mstrNM = CStr(dtb.Rows(0)("NM"))
        mudtTANTO(0).mintLEVEL = CInt(dtb.Rows(0)("LEVEL"))
        Return True
    End Function
End Class

''' <summary>商品マスタ</summary>
Public Class ClsSyohn
    Inherits ClsMaster

    Public mintSyohnTenpoLock As Integer      '1:店舗別商品 0:共通商品（店舗0）
    Public mintKaisya As Integer
    Public mintTenpo As Integer
    Public mintMaker As Integer
    Public mstrHINBAN As String

    '------------------------------------------------------------------------------------------
    '   機能：メーカー・品番の商品（CD, NM, DKIN, DKINS, UKIN, UKINS）を dtbTable に追加する
    '   返値：False 検索できなかった（該当なしは True）
    '------------------------------------------------------------------------------------------
    Public Function Fncメーカー品番検索_DataTable_Get(ByVal dtbTable As DataTable) As Boolean
        Try
            ' With lock 1 the query uses mintTenpo; otherwise it uses store 0. For example, lock 0
            ' with mintTenpo 5 searches TENPO = 0.
            Dim dtb As DataTable = FncDataTable_Get(mcnnMate,
                "SELECT CD, NM, DKIN, DKINS, UKIN, UKINS FROM SYOHN WHERE KAISYA = @p0 AND TENPO = @p1 AND MAKER = @p2 AND HINBAN = @p3 ORDER BY CD",
                mintKaisya, If(mintSyohnTenpoLock = 1, mintTenpo, 0), mintMaker, mstrHINBAN)
            For Each dr As DataRow In dtb.Rows
                ' Rows are copied by position, so dtbTable must already have six compatible
                ' columns in the order CD, NM, DKIN, DKINS, UKIN, UKINS. Existing rows are kept.
                dtbTable.Rows.Add(dr.ItemArray)
            Next
            ' True even when nothing matched; False only when the query or the row Add throws.
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
