' Builds a paged ActiveReports listing from the rows of the shared table gdtbMain, with a header
' that echoes the search conditions entered on gFrmプリント範囲. DataInitialize runs first. It sets the
' layout switches, collects the condition rows through sub検索条件設定処理, declares the unbound fields
' and fills the ones that stay fixed for the whole run. FetchData then walks gdtbMain with the
' cursor mintI, copying one row per call into the fields and store labels until it signals EOF.
' Detail_Format shades rows alternately and adds bookmarks, and PageHeader_Format copies the
' current store labels into the page header; progress counts go to gcntFP after setup and after
' every fetched row.
Option Strict Off
Option Explicit On
Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Document

''' <summary>
''' The row cursor and the shading counter are instance fields, and mintI is never reset in this
''' class, so a report object walks gdtbMain once from index 0.
''' </summary>
Public Class RptSK0551_Out
    Inherits DataDynamics.ActiveReports.ActiveReport

    ''' <summary>
    ''' Counter that drives alternating row shading; the initial 1 is replaced by 0 in
    ''' DataInitialize before any detail is formatted.
    ''' </summary>
    Private mintDetailCnt As Integer = 1
    ''' <summary>
    ''' Evaluated once when the report object is constructed, so gdtbMain must already hold its rows
    ''' by then. Rows added afterwards are never fetched, and a table with zero rows makes the first
    ''' FetchData call report EOF.
    ''' </summary>
    Private mintDetailMax As Integer = gdtbMain.Rows.Count
    ''' <summary>
    ''' Zero-based index of the next gdtbMain row to fetch; starts at the Integer default of 0 and
    ''' advances by one per fetched row.
    ''' </summary>
    Private mintI As Integer
    ''' <summary>
    ''' The gdtbMain row currently being copied into fields and labels by FetchData.
    ''' </summary>
    Private ROW As DataRow

    ''' <summary>
    ''' Runs before any data is fetched, so every layout switch and every field that the later
    ''' events rely on must be set here.
    ''' </summary>
    Private Sub RptSK0551_OUT_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DataInitialize
        ' With the total-page setting at 1, txtTotalPage accumulates over the whole report
        ' (SummaryRunning.All), txtPage and Label5 are hidden, and Label6 is moved to a fixed left
        ' offset.
        If gintIniTotalPage = 1 Then
            Label6.Left = 9.66
            txtTotalPage.SummaryRunning = DataDynamics.ActiveReports.SummaryRunning.All
            txtPage.Visible = False
            Label5.Visible = False
        End If
        ' Fills the search-condition labels first; this step reads only the print-range form and
        ' global settings, not gdtbMain.
        Call sub検索条件設定処理()

        ' The barcode heading and its column header label are shown only when gintRbnFlag1 is 1;
        ' any other value hides both.
        If gintRbnFlag1 = 1 Then
            lblJAN.Visible = True '            バーコード
            lblH11.Visible = True
        Else
            lblJAN.Visible = False '           バーコード
            lblH11.Visible = False
        End If

        ' The height of GrpHTENPO is zeroed before either store group is chosen. With gintRbnFlag3
        ' at 1, GrpHTENPO and all four store labels show and GrpTENPO hides; any other value does
        ' the reverse.
        Me.GrpHTENPO.Height = 0
        If gintRbnFlag3 = 1 Then '店舗改行印刷
            Me.GrpTENPO.Visible = False '店単
            Me.GrpHTENPO.Visible = True '店単
            lblHtenpoCD.Visible = True
            lblHtenpoNm.Visible = True
            lblTENPOCD.Visible = True
            lblTENPONM.Visible = True
        Else
            Me.GrpTENPO.Visible = True '店単
            Me.GrpHTENPO.Visible = False '店単
            lblHtenpoCD.Visible = False
            lblHtenpoNm.Visible = False
            lblTENPOCD.Visible = False
            lblTENPONM.Visible = False
        End If

        ' Unbound fields must exist before their values are set below and before FetchData writes
        ' to them, because each one is later addressed as Me.Fields(name).
        Me.Fields.Add("PGMID")
        Me.Fields.Add("VER")
        Me.Fields.Add("SEQ")
        Me.Fields.Add("DATE")
        Me.Fields.Add("TITLE")
        Me.Fields.Add("TENPO")
        Me.Fields.Add("TENPOCD")
        Me.Fields.Add("TENPONM")
        Me.Fields.Add("CD")
        Me.Fields.Add("NM")
        Me.Fields.Add("HINBAN")
        Me.Fields.Add("HINBANNM")
        Me.Fields.Add("STRDATE")
        Me.Fields.Add("ENDDATE")
        Me.Fields.Add("WARITU")
        Me.Fields.Add("MAKER")
        Me.Fields.Add("MAKERNM")
        Me.Fields.Add("JAN")
        Me.Fields.Add("JANNM")
        Me.Fields.Add("UKINS")
        Me.Fields.Add("TYPE")
        Me.Fields.Add("WAKIN")

        ' Reset so that the first formatted detail row has an even count and gets the white
        ' background.
        mintDetailCnt = 0
        ' These five fields are set only here and FetchData never touches them, so every row and
        ' page shows the same program id, version, sequence, print time and title.
        Me.Fields("PGMID").Value = gstrPGMID
        Me.Fields("VER").Value = gstrVER
        ' "#######0" prints the sequence as a plain integer without separators, e.g. 42 becomes
        ' "42" and 0 becomes "0".
        Me.Fields("SEQ").Value = Format(gobjCommDB.mintPrintSEQ_999, "#######0")
        ' Now is read once at initialization, so the printed time is the start of the run and does
        ' not change across pages.
        Me.Fields("DATE").Value = Format(Now, "印字日時 : yyyy年MM月dd日 HH:mm:ss")

        Me.Fields("TITLE").Value = gHeaderTitle

        ' Publishes the total row count and the current cursor (still 0 here), then refreshes
        ' display 6, so progress starts from zero.
        gcntFP.mcntFPintPbar(0) = mintDetailMax
        gcntFP.mcntFPintPbar(1) = mintI
        gcntFP.cntsubFP_Disp(6)

    End Sub

    ''' <summary>
    ''' Called once per detail record. Setting EOF to True ends the data, and no detail is produced
    ''' for that call.
    ''' </summary>
    Private Sub RptSK0551_Out_FetchData(ByVal sender As Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles Me.FetchData
        ' All eight labels are made visible again on every call because the TYPE switch below only
        ' hides them; without this reset, a label hidden for one row would stay hidden for later
        ' rows of another type.
        Me.lblCD.Visible = True
        Me.lblNM.Visible = True
        Me.lblSTRDATE.Visible = True
        Me.lblENDDATE.Visible = True
        Me.lblHin.Visible = True
        Me.lblHinNM.Visible = True
        Me.lblSiire.Visible = True
        Me.lblSiireNM.Visible = True

        ' A cursor past the last index means no rows remain. With 3 rows (max 3), the calls see
        ' mintI 0, 1 and 2, and then 3 > 2 sets EOF.
        If mintI > (mintDetailMax - 1) Then
            eArgs.EOF = True
        Else
            ' Rows are read by position, so the row order of gdtbMain is the print order; this
            ' class does no sorting of the data.
            ROW = gdtbMain.Rows(mintI)

            Me.Fields("TYPE").Value = CInt(ROW("TYPE"))
            ' TYPE 1 hides the code, name and two date labels. TYPE 2 also hides the four item and
            ' supplier labels. Any other value leaves all eight visible.
            Select Case CInt(ROW("TYPE"))
                Case 1
                    Me.lblCD.Visible = False
                    Me.lblNM.Visible = False
                    Me.lblSTRDATE.Visible = False
                    Me.lblENDDATE.Visible = False
                Case 2
                    Me.lblCD.Visible = False
                    Me.lblNM.Visible = False
                    Me.lblSTRDATE.Visible = False
                    Me.lblENDDATE.Visible = False
                    Me.lblHin.Visible = False
                    Me.lblHinNM.Visible = False
                    Me.lblSiire.Visible = False
                    Me.lblSiireNM.Visible = False
            End Select

            ' TENPO and TENPOCD both receive the store number as a plain integer string.
            Me.Fields("TENPO").Value = Format(CInt(ROW("TENPO")), "0")
            Me.Fields("TENPOCD").Value = Format(CInt(ROW("TENPO")), "0")
            ' Store number 99999 is handled as the all-stores case: the code label is hidden and
            ' blanked, and the name is the fixed text 全店舗 instead of a lookup.
            If CInt(ROW("TENPO")) = 99999 Then
                Me.lblTENPOCD.Visible = False
                Me.lblTENPOCD.Text = ""
                Me.lblTENPONM.Text = "全店舗"
                Me.Fields("TENPONM").Value = "全店舗"
            Else
                Me.lblTENPOCD.Visible = True
                Me.lblTENPOCD.Text = Format(CInt(ROW("TENPO")), "0")
                ' The name is looked up by store number through ModSK0551_Main.FncTenpo_Nm_Get,
                ' once for the label and once for the field.
                Me.lblTENPONM.Text = ModSK0551_Main.FncTenpo_Nm_Get(CInt(ROW("TENPO")))
                Me.Fields("TENPONM").Value = ModSK0551_Main.FncTenpo_Nm_Get(CInt(ROW("TENPO")))
            End If
            ' Each CInt and CStr here throws on a DBNull or a non-numeric value, so every column
            ' read here must exist and be filled in each gdtbMain row.
            Me.Fields("CD").Value = Format(CInt(ROW("CD")), "0")
            Me.Fields("NM").Value = CStr(ROW("NM"))
            ' An eight-digit integer is printed with slashes after its fourth and sixth digits,
            ' e.g. 12345678 gives "1234/56/78". Shorter values are left-padded with zeros by the 0
            ' placeholders.
            Me.Fields("STRDATE").Value = Format(CInt(ROW("STRDATE")), "0000/00/00")
            Me.Fields("ENDDATE").Value = Format(CInt(ROW("ENDDATE")), "0000/00/00")
            Me.Fields("HINBAN").Value = CStr(ROW("HINBAN"))
            Me.Fields("HINBANNM").Value = CStr(ROW("HINBANNM"))
            Me.Fields("MAKER").Value = Format(CInt(ROW("MAKER")), "0")
            Me.Fields("MAKERNM").Value = CStr(ROW("MAKERNM"))
            ' "#,##0" inserts thousands separators, e.g. 1234567 becomes "1,234,567" and 0 stays
            ' "0".
            Me.Fields("UKINS").Value = Format(CInt(ROW("UKINS")), "#,##0")
            ' A WARITU value under 100 is shown in WARITU as a percentage, e.g. 30 becomes "30%"
            ' with WAKIN blank. A value of 100 or more goes to WAKIN as an amount, e.g. 1500
            ' becomes "1,500" with WARITU blank. Exactly one of the two fields is non-empty for
            ' each row.
            If CInt(ROW("WARITU")) < 100 Then
                Me.Fields("WARITU").Value = Format(CInt(ROW("WARITU")), "0") & "%"
                Me.Fields("WAKIN").Value = ""
            Else
                Me.Fields("WARITU").Value = ""
                Me.Fields("WAKIN").Value = Format(CInt(ROW("WARITU")), "#,##0")
            End If

            ' CLng is used because a value of more than ten digits exceeds the Int32 range of
            ' about 2.1 billion that CInt allows.
            Me.Fields("JAN").Value = Format(CLng(ROW("JAN")), "0")
            ' The cursor advances only after the row is fully copied, and the new position is then
            ' reported to gcntFP.
            mintI = mintI + 1
            gcntFP.mcntFPintPbar(1) = mintI
            gcntFP.cntsubFP_Disp(6)
            ' EOF is set to False explicitly so that the engine renders this row and calls
            ' FetchData again.
            eArgs.EOF = False
        End If
    End Sub

    ''' <summary>
    ''' Copies whatever store code and name FetchData last wrote into the store labels, so the page
    ''' header repeats that store.
    ''' </summary>
    Private Sub PageHeader_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageHeader.Format
        Me.lblHtenpoCD.Text = Me.lblTENPOCD.Text
        Me.lblHtenpoNm.Text = Me.lblTENPONM.Text
    End Sub
    ''' <summary>
    ''' Adds a navigation bookmark for each detail row, using the backslash to split the text into a
    ''' store level and a management-number level beneath it. gintRbnFlag3 at 1 reads lblT and
    ''' lblTn, 2 reads the page-header store labels, and any other value adds no bookmark.
    ''' </summary>
    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format
        Select Case gintRbnFlag3
            Case 1
                Me.Detail.AddBookmark("(店舗：" & Me.lblT.Text & ")" & Me.lblTn.Text & "\(管理番号：" & Me.lblCD.Text & ")" & Me.lblNM.Text)
            Case 2
                Me.Detail.AddBookmark("(店舗：" & Me.lblHtenpoCD.Text & ")" & Me.lblHtenpoNm.Text & "\(管理番号：" & Me.lblCD.Text & ")" & Me.lblNM.Text)
        End Select
        ' Even counts get white and odd counts WhiteSmoke, so rows 0, 1, 2 and 3 are coloured
        ' white, WhiteSmoke, white and WhiteSmoke.
        If mintDetailCnt Mod 2 = 0 Then
            Me.Detail.BackColor = System.Drawing.Color.White
        Else
            Me.Detail.BackColor = System.Drawing.Color.WhiteSmoke
        End If
        ' Advanced once per format call, so the next detail takes the other colour.
        mintDetailCnt = mintDetailCnt + 1
    End Sub
#Region "検索条件設定処理(New)"

    ''' <summary>
    ''' Fills the search-condition area of the header. Range rows are gathered from the print-range
    ''' form, ordered by their screen position and laid into numbered label slots; then the three
    ''' radio-box summaries and the twelve column headings are set.
    ''' </summary>
    Private Sub sub検索条件設定処理()

        Dim dtbTitle As New DataTable
        Dim intMax As Integer
        Dim strsort As String
        Dim drview As DataView
        Dim wkTable As DataTable
        Dim drw As DataRowView
        ' Sort expression for the DataView: POSY ascending, so conditions appear in the same
        ' top-to-bottom order as their items on the form.
        strsort = " POSY "

        '  タイトル取得 START
        subdtbTitle_New_Set(dtbTitle)
        ' Starts at -1 so that after n rows are added intMax equals n - 1, the last row index;
        ' with no rows it stays -1 and the slot loop runs zero times.
        intMax = -1
        Sub検索条件格納(dtbTitle, intMax)

        ' The sorted view's rows are imported one by one into an empty clone with the same
        ' columns, giving a table whose physical order is the sorted order. Sub検索条件設定 reads rows
        ' by index, so it needs that physical order rather than the view.
        drview = dtbTitle.DefaultView
        wkTable = dtbTitle.Clone

        drview.Sort = strsort
        For Each drw In drview
            wkTable.ImportRow(drw.Row)
        Next
        ' The unsorted table is emptied and the variable is pointed at the sorted copy.
        dtbTitle.Clear()
        dtbTitle = wkTable
        '  タイトル取得 END

        Call Sub検索条件設定(dtbTitle, intMax)

        dtbTitle = Nothing

        ' Radio box 2 feeds lbl11, box 1 feeds lbl12 and box 3 feeds lbl13. For each box whose
        ' mintFlag is 1, the label shows the group name, two spaces and the option name chosen by
        ' the matching gintRbnN_Type (1 to 8); a type outside 1 to 8 makes the label visible but
        ' leaves its text unchanged.
        With gudtラジオボックス項目Data(2)
            If .mintFlag = 1 Then
                Me.lbl11.Visible = True
                Select Case gintRbn2_Type
                    Case 1
                        Me.lbl11.Text = .mstrGbxNm & Space(2) & .mstrchkNm1
                    Case 2
                        Me.lbl11.Text = .mstrGbxNm & Space(2) & .mstrchkNm2
                    Case 3
                        Me.lbl11.Text = .mstrGbxNm & Space(2) & .mstrchkNm3
                    Case 4
                        Me.lbl11.Text = .mstrGbxNm & Space(2) & .mstrchkNm4
                    Case 5
                        Me.lbl11.Text = .mstrGbxNm & Space(2) & .mstrchkNm5
                    Case 6
                        Me.lbl11.Text = .mstrGbxNm & Space(2) & .mstrchkNm6
                    Case 7
                        Me.lbl11.Text = .mstrGbxNm & Space(2) & .mstrchkNm7
                    Case 8
                        Me.lbl11.Text = .mstrGbxNm & Space(2) & .mstrchkNm8
                End Select
            End If
        End With

        With gudtラジオボックス項目Data(1)
            If .mintFlag = 1 Then
                Me.lbl12.Visible = True
                Select Case gintRbn1_Type
                    Case 1
                        Me.lbl12.Text = .mstrGbxNm & Space(2) & .mstrchkNm1
                    Case 2
                        Me.lbl12.Text = .mstrGbxNm & Space(2) & .mstrchkNm2
                    Case 3
                        Me.lbl12.Text = .mstrGbxNm & Space(2) & .mstrchkNm3
                    Case 4
                        Me.lbl12.Text = .mstrGbxNm & Space(2) & .mstrchkNm4
                    Case 5
                        Me.lbl12.Text = .mstrGbxNm & Space(2) & .mstrchkNm5
                    Case 6
                        Me.lbl12.Text = .mstrGbxNm & Space(2) & .mstrchkNm6
                    Case 7
                        Me.lbl12.Text = .mstrGbxNm & Space(2) & .mstrchkNm7
                    Case 8
                        Me.lbl12.Text = .mstrGbxNm & Space(2) & .mstrchkNm8
                End Select
            End If
        End With

        With gudtラジオボックス項目Data(3)
            If .mintFlag = 1 Then
                Me.lbl13.Visible = True
                Select Case gintRbn3_Type
                    Case 1
                        Me.lbl13.Text = .mstrGbxNm & Space(2) & .mstrchkNm1
                    Case 2
                        Me.lbl13.Text = .mstrGbxNm & Space(2) & .mstrchkNm2
                    Case 3
                        Me.lbl13.Text = .mstrGbxNm & Space(2) & .mstrchkNm3
                    Case 4
                        Me.lbl13.Text = .mstrGbxNm & Space(2) & .mstrchkNm4
                    Case 5
                        Me.lbl13.Text = .mstrGbxNm & Space(2) & .mstrchkNm5
                    Case 6
                        Me.lbl13.Text = .mstrGbxNm & Space(2) & .mstrchkNm6
                    Case 7
                        Me.lbl13.Text = .mstrGbxNm & Space(2) & .mstrchkNm7
                    Case 8
                        Me.lbl13.Text = .mstrGbxNm & Space(2) & .mstrchkNm8
                End Select
            End If
        End With
        ' The twelve column heading labels come from the first entry of gudt帳票ヘッダー項目Data, one
        ' heading string per label.
        With gudt帳票ヘッダー項目Data(1)
            Me.lblH01.Text = .mstrHeaderNm1
            Me.lblH02.Text = .mstrHeaderNm2
            Me.lblH03.Text = .mstrHeaderNm3
            Me.lblH04.Text = .mstrHeaderNm4
            Me.lblH05.Text = .mstrHeaderNm5
            Me.lblH06.Text = .mstrHeaderNm6
            Me.lblH07.Text = .mstrHeaderNm7
            Me.lblH08.Text = .mstrHeaderNm8
            Me.lblH09.Text = .mstrHeaderNm9
            Me.lblH10.Text = .mstrHeaderNm10
            Me.lblH11.Text = .mstrHeaderNm11
            Me.lblH12.Text = .mstrHeaderNm12
        End With
    End Sub
    ''' <summary>
    ''' Defines the five columns of the condition table. The defaults matter: rows whose TO or
    ''' TOFLAG is never assigned in Sub検索条件格納 keep "" and 0, so the later CStr and CInt reads never
    ''' meet DBNull.
    ''' </summary>
    Private Sub subdtbTitle_New_Set(ByRef dtbtitle As DataTable)

        dtbtitle.Clear()
        dtbtitle.Columns.Add("NAME", Type.GetType("System.String"))
        dtbtitle.Columns.Add("POSY", Type.GetType("System.Int32"))
        dtbtitle.Columns.Add("FROM", Type.GetType("System.String"))
        ' The column is named "To" while the rows write "TO"; DataRow lookup by name falls back to
        ' a case-insensitive match, so both refer to this column.
        dtbtitle.Columns.Add("To", Type.GetType("System.String"))
        dtbtitle.Columns.Add("TOFLAG", Type.GetType("System.Int32"))
        dtbtitle.Columns("NAME").DefaultValue = ""
        dtbtitle.Columns("POSY").DefaultValue = 0
        dtbtitle.Columns("FROM").DefaultValue = ""
        dtbtitle.Columns("To").DefaultValue = ""
        dtbtitle.Columns("TOFLAG").DefaultValue = 0

    End Sub

    ''' <summary>
    ''' Scans item indexes 1 to 28 of gFrmプリント範囲.gudt項目Data and appends a condition row for each
    ''' active item, incrementing intJ once per added row so the caller ends with the last row
    ''' index. Every row takes POSY and NAME from its item, with "*" removed from the name, e.g.
    ''' "*店舗" becomes "店舗".
    ''' </summary>
    Private Sub Sub検索条件格納(ByRef dtbTitle As DataTable, ByRef intJ As Integer)

        Dim Dr As DataRow

        ' Indexes 24 to 26 and 28 have no Case, so they never add a row.
        Dim i As Integer = 1
        Do
            With gFrmプリント範囲
                Select Case i
                    Case 1
                        ' Item 1 is added as a range when its flag is 1 or when the processing
                        ' store setting is not 99999. Its To text and TOFLAG are filled only when
                        ' that setting is 99999; otherwise they keep the defaults "" and 0, so
                        ' only the From store prints.
                        If .gudt項目Data(i).mintFlag = 1 Or gintIni処理店舗 <> 99999 Then
                            intJ = intJ + 1
                            Dr = dtbTitle.NewRow
                            Dr("POSY") = .gudt項目Data(i).mintPosY
                            Dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            Dr("FROM") = gFrmプリント範囲.txt店舗From.Text
                            If gintIni処理店舗 = 99999 Then
                                Dr("TO") = gFrmプリント範囲.txt店舗To.Text
                                Dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            End If
                            dtbTitle.Rows.Add(Dr)
                        End If
                        ' Flags 10 and 11 add a row whose From is the fixed text 自由選択 with TOFLAG
                        ' 0, so no range end is printed. This If is independent of the one above,
                        ' so item 1 with flag 10 or 11 and a store setting other than 99999 adds
                        ' two rows.
                        If .gudt項目Data(i).mintFlag = 10 Or .gudt項目Data(i).mintFlag = 11 Then
                            intJ = intJ + 1
                            Dr = dtbTitle.NewRow
                            Dr("POSY") = .gudt項目Data(i).mintPosY
                            Dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            Dr("FROM") = "自由選択"
                            Dr("TO") = ""
                            Dr("TOFLAG") = 0
                            dtbTitle.Rows.Add(Dr)
                        End If
                    Case 2
                        ' Item 2 is added when the year-month label on the form is visible; its
                        ' own flag is not checked.
                        If gFrmプリント範囲.lbl年月.Visible = True Then
                            intJ = intJ + 1

                            Dr = dtbTitle.NewRow
                            Dr("POSY") = .gudt項目Data(i).mintPosY
                            Dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            Dr("FROM") = gFrmプリント範囲.txt年月From.Text
                            Dr("TO") = gFrmプリント範囲.txt年月To.Text
                            Dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(Dr)
                        End If
                    Case 3
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1

                            Dr = dtbTitle.NewRow
                            Dr("POSY") = .gudt項目Data(i).mintPosY
                            Dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            Dr("FROM") = gFrmプリント範囲.txt日付From.Text
                            ' The To text and TOFLAG are taken only when the form shows the To
                            ' date box; otherwise the defaults leave a single date.
                            If gFrmプリント範囲.txt日付To.Visible = True Then
                                Dr("TO") = gFrmプリント範囲.txt日付To.Text
                                Dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            End If
                            dtbTitle.Rows.Add(Dr)
                        End If
                    Case 4
                        ' From here on, an item with flag 1 copies the From and To boxes of its
                        ' own category plus the item's To flag, which decides whether the To part
                        ' is printed.
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1

                            Dr = dtbTitle.NewRow
                            Dr("POSY") = .gudt項目Data(i).mintPosY
                            Dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            Dr("FROM") = gFrmプリント範囲.txt大分類From.Text
                            Dr("TO") = gFrmプリント範囲.txt大分類To.Text
                            Dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(Dr)
                        End If

                    Case 5
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1

                            Dr = dtbTitle.NewRow
                            Dr("POSY") = .gudt項目Data(i).mintPosY
                            Dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            Dr("FROM") = gFrmプリント範囲.txt分類From.Text
                            Dr("TO") = gFrmプリント範囲.txt分類To.Text
                            Dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(Dr)
                        End If
                    Case 6
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1

                            Dr = dtbTitle.NewRow
                            Dr("POSY") = .gudt項目Data(i).mintPosY
                            Dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            Dr("FROM") = gFrmプリント範囲.txt部門From.Text
                            Dr("TO") = gFrmプリント範囲.txt部門To.Text
                            Dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag

                            dtbTitle.Rows.Add(Dr)
                        End If
                        ' The same free-choice row as for item 1, used for items 6, 7, 8 and 19
                        ' when their flag is 10 or 11.
                        If .gudt項目Data(i).mintFlag = 10 Or .gudt項目Data(i).mintFlag = 11 Then
                            intJ = intJ + 1
                            Dr = dtbTitle.NewRow
                            Dr("POSY") = .gudt項目Data(i).mintPosY
                            Dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            Dr("FROM") = "自由選択"
                            Dr("TO") = ""
                            Dr("TOFLAG") = 0
                            dtbTitle.Rows.Add(Dr)
                        End If
                    Case 7
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1

                            Dr = dtbTitle.NewRow
                            Dr("POSY") = .gudt項目Data(i).mintPosY
                            Dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            Dr("FROM") = gFrmプリント範囲.txt仕入先From.Text
                            Dr("TO") = gFrmプリント範囲.txt仕入先To.Text
                            Dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(Dr)
                        End If
                        If .gudt項目Data(i).mintFlag = 10 Or .gudt項目Data(i).mintFlag = 11 Then
                            intJ = intJ + 1
                            Dr = dtbTitle.NewRow
                            Dr("POSY") = .gudt項目Data(i).mintPosY
                            Dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            Dr("FROM") = "自由選択"
                            Dr("TO") = ""
                            Dr("TOFLAG") = 0
                            dtbTitle.Rows.Add(Dr)
                        End If
                    Case 8
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            Dr = dtbTitle.NewRow
                            Dr("POSY") = .gudt項目Data(i).mintPosY
                            Dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            Dr("FROM") = gFrmプリント範囲.txtメーカーFrom.Text
                            Dr("TO") = gFrmプリント範囲.txtメーカーTo.Text
                            Dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(Dr)
                        End If
                        If .gudt項目Data(i).mintFlag = 10 Or .gudt項目Data(i).mintFlag = 11 Then
                            intJ = intJ + 1
                            Dr = dtbTitle.NewRow
                            Dr("POSY") = .gudt項目Data(i).mintPosY
                            Dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            Dr("FROM") = "自由選択"
                            Dr("TO") = ""
                            Dr("TOFLAG") = 0
                            dtbTitle.Rows.Add(Dr)
                        End If

                    Case 9
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            Dr = dtbTitle.NewRow
                            Dr("POSY") = .gudt項目Data(i).mintPosY
                            Dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            Dr("FROM") = gFrmプリント範囲.txt商品From.Text
                            Dr("TO") = gFrmプリント範囲.txt商品To.Text
                            Dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(Dr)
                        End If

                    Case 10
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            Dr = dtbTitle.NewRow
                            Dr("POSY") = .gudt項目Data(i).mintPosY
                            Dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            Dr("FROM") = gFrmプリント範囲.txt得意先From.Text
                            Dr("TO") = gFrmプリント範囲.txt得意先To.Text
                            Dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(Dr)
                        End If

                    Case 11
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1

                            Dr = dtbTitle.NewRow
                            Dr("POSY") = .gudt項目Data(i).mintPosY
                            Dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            Dr("FROM") = gFrmプリント範囲.txt担当者From.Text
                            Dr("TO") = gFrmプリント範囲.txt担当者To.Text
                            Dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(Dr)
                        End If
                    Case 12
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1

                            Dr = dtbTitle.NewRow
                            Dr("POSY") = .gudt項目Data(i).mintPosY
                            Dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            Dr("FROM") = gFrmプリント範囲.txtクラスFrom.Text
                            Dr("TO") = gFrmプリント範囲.txtクラスTo.Text
                            Dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(Dr)
                        End If
                    Case 13
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            Dr = dtbTitle.NewRow
                            Dr("POSY") = .gudt項目Data(i).mintPosY
                            Dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            Dr("FROM") = gFrmプリント範囲.txt委託From.Text
                            Dr("TO") = gFrmプリント範囲.txt委託To.Text
                            Dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(Dr)
                        End If

                    Case 14
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1

                            Dr = dtbTitle.NewRow
                            Dr("POSY") = .gudt項目Data(i).mintPosY
                            Dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            Dr("FROM") = gFrmプリント範囲.txtレポートFrom.Text
                            Dr("TO") = gFrmプリント範囲.txtレポートTo.Text
                            Dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(Dr)
                        End If
                    Case 15
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            Dr = dtbTitle.NewRow
                            Dr("POSY") = .gudt項目Data(i).mintPosY
                            Dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            Dr("FROM") = gFrmプリント範囲.txtレジFrom.Text
                            Dr("TO") = gFrmプリント範囲.txtレジTo.Text
                            Dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(Dr)
                        End If
                    Case 16
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1

                            Dr = dtbTitle.NewRow
                            Dr("POSY") = .gudt項目Data(i).mintPosY
                            Dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            Dr("FROM") = gFrmプリント範囲.txt品番From.Text
                            Dr("TO") = gFrmプリント範囲.txt品番to.Text
                            Dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(Dr)
                        End If
                    Case 17
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1

                            Dr = dtbTitle.NewRow
                            Dr("POSY") = .gudt項目Data(i).mintPosY
                            Dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            Dr("FROM") = gFrmプリント範囲.txtカラーFrom.Text
                            Dr("TO") = gFrmプリント範囲.txtカラーTo.Text
                            Dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(Dr)
                        End If
                    Case 18
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1

                            Dr = dtbTitle.NewRow
                            Dr("POSY") = .gudt項目Data(i).mintPosY
                            Dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            Dr("FROM") = gFrmプリント範囲.txtサイズFrom.Text
                            Dr("TO") = gFrmプリント範囲.txtサイズTo.Text
                            Dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(Dr)
                        End If
                    Case 19
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            Dr = dtbTitle.NewRow
                            Dr("POSY") = .gudt項目Data(i).mintPosY
                            Dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            Dr("FROM") = gFrmプリント範囲.txt季節From.Text
                            Dr("TO") = gFrmプリント範囲.txt季節To.Text
                            Dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(Dr)
                        End If
                        If .gudt項目Data(i).mintFlag = 10 Or .gudt項目Data(i).mintFlag = 11 Then
                            intJ = intJ + 1
                            Dr = dtbTitle.NewRow
                            Dr("POSY") = .gudt項目Data(i).mintPosY
                            Dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            Dr("FROM") = "自由選択"
                            Dr("TO") = ""
                            Dr("TOFLAG") = 0
                            dtbTitle.Rows.Add(Dr)
                        End If
                    Case 20
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1

                            Dr = dtbTitle.NewRow
                            Dr("POSY") = .gudt項目Data(i).mintPosY
                            Dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            Dr("FROM") = gFrmプリント範囲.txt年月日From.Text
                            Dr("TO") = gFrmプリント範囲.txt年月日To.Text
                            Dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(Dr)
                        End If

                    Case 21
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1

                            Dr = dtbTitle.NewRow
                            Dr("POSY") = .gudt項目Data(i).mintPosY
                            Dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            Dr("FROM") = gFrmプリント範囲.txt年月日２From.Text
                            Dr("TO") = gFrmプリント範囲.txt年月日２To.Text
                            Dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(Dr)
                        End If

                    Case 22
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1

                            Dr = dtbTitle.NewRow
                            Dr("POSY") = .gudt項目Data(i).mintPosY
                            Dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            Dr("FROM") = gFrmプリント範囲.txt年月日３From.Text
                            Dr("TO") = gFrmプリント範囲.txt年月日３To.Text
                            Dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(Dr)
                        End If
                    Case 23
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1

                            Dr = dtbTitle.NewRow
                            Dr("POSY") = .gudt項目Data(i).mintPosY
                            Dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            Dr("FROM") = gFrmプリント範囲.txt年月日４From.Text
                            Dr("TO") = gFrmプリント範囲.txt年月日４To.Text
                            Dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(Dr)
                        End If

                    Case 27
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1

                            Dr = dtbTitle.NewRow
                            Dr("POSY") = .gudt項目Data(i).mintPosY
                            Dr("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            Dr("FROM") = gFrmプリント範囲.txt店舗１From.Text
                            Dr("TO") = gFrmプリント範囲.txt店舗１To.Text
                            Dr("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(Dr)
                        End If

                End Select
            End With
            ' Loop Until tests after the increment, so the body runs for i = 1 through 28
            ' inclusive.
            i = i + 1
        Loop Until i > 28

    End Sub

    ''' <summary>
    ''' Lays the sorted condition rows into label slots: row i goes to label lbl(i+1) and its From
    ''' label, and also to the separator and To labels when TOFLAG is 1. Only indexes 0 to 9 have a
    ''' Case, so rows beyond the tenth are read but not shown. intmax must not exceed the last row
    ''' index, because Rows(i) is read before the Select.
    ''' </summary>
    Private Sub Sub検索条件設定(ByVal dtbTitle As DataTable, ByVal intmax As Integer)

        Dim dr As DataRow
        Dim i As Integer


        ' The upper bound is inclusive, so intmax -1 skips the loop and intmax 2 fills slots 1 to
        ' 3.
        For i = 0 To intmax
            dr = dtbTitle.Rows(i)
            Select Case i
                Case 0
                    ' TOFLAG 1 shows the Kara separator and the To text; with 0, those two labels
                    ' are left untouched and only the name and From are set.
                    If CInt(dr("TOFLAG")) = 1 Then
                        lbl1Kara.Visible = True
                        lbl1To.Visible = True
                        lbl1To.Text = CStr(dr("TO"))
                    End If
                    lbl1.Visible = True
                    lbl1From.Visible = True
                    lbl1.Text = CStr(dr("NAME"))
                    lbl1From.Text = CStr(dr("FROM"))
                Case 1
                    If CInt(dr("TOFLAG")) = 1 Then
                        lbl2Kara.Visible = True
                        lbl2To.Visible = True
                        lbl2To.Text = CStr(dr("TO"))
                    End If
                    lbl2.Visible = True
                    lbl2From.Visible = True
                    lbl2.Text = CStr(dr("NAME"))
                    lbl2From.Text = CStr(dr("FROM"))
                Case 2
                    If CInt(dr("TOFLAG")) = 1 Then
                        lbl3Kara.Visible = True
                        lbl3To.Visible = True
                        lbl3To.Text = CStr(dr("TO"))
                    End If
                    lbl3.Visible = True
                    lbl3From.Visible = True
                    lbl3.Text = CStr(dr("NAME"))
                    lbl3From.Text = CStr(dr("FROM"))
                Case 3
                    If CInt(dr("TOFLAG")) = 1 Then
                        lbl4Kara.Visible = True
                        lbl4To.Visible = True
                        lbl4To.Text = CStr(dr("TO"))
                    End If
                    lbl4.Visible = True
                    lbl4From.Visible = True
                    lbl4.Text = CStr(dr("NAME"))
                    lbl4From.Text = CStr(dr("FROM"))

                Case 4
                    If CInt(dr("TOFLAG")) = 1 Then
                        lbl5Kara.Visible = True
                        lbl5To.Visible = True
                        lbl5To.Text = CStr(dr("TO"))
                    End If
                    lbl5.Visible = True
                    lbl5From.Visible = True
                    lbl5.Text = CStr(dr("NAME"))
                    lbl5From.Text = CStr(dr("FROM"))
                Case 5
                    If CInt(dr("TOFLAG")) = 1 Then
                        lbl6Kara.Visible = True
                        lbl6To.Visible = True
                        lbl6To.Text = CStr(dr("TO"))
                    End If
                    lbl6.Visible = True
                    lbl6From.Visible = True
                    lbl6.Text = CStr(dr("NAME"))
                    lbl6From.Text = CStr(dr("FROM"))
                Case 6
                    If CInt(dr("TOFLAG")) = 1 Then
                        lbl7Kara.Visible = True
                        lbl7To.Visible = True
                        lbl7To.Text = CStr(dr("TO"))
                    End If
                    lbl7.Visible = True
                    lbl7From.Visible = True
                    lbl7.Text = CStr(dr("NAME"))
                    lbl7From.Text = CStr(dr("FROM"))
                Case 7
                    If CInt(dr("TOFLAG")) = 1 Then
                        lbl8Kara.Visible = True
                        lbl8To.Visible = True
                        lbl8To.Text = CStr(dr("TO"))
                    End If
                    lbl8.Visible = True
                    lbl8From.Visible = True
                    lbl8.Text = CStr(dr("NAME"))
                    lbl8From.Text = CStr(dr("FROM"))
                Case 8
                    If CInt(dr("TOFLAG")) = 1 Then
                        lbl9Kara.Visible = True
                        lbl9To.Visible = True
                        lbl9To.Text = CStr(dr("TO"))
                    End If
                    lbl9.Visible = True
                    lbl9From.Visible = True
                    lbl9.Text = CStr(dr("NAME"))
                    lbl9From.Text = CStr(dr("FROM"))
                Case 9
                    If CInt(dr("TOFLAG")) = 1 Then
                        lbl10Kara.Visible = True
                        lbl10To.Visible = True
                        lbl10To.Text = CStr(dr("TO"))
                    End If
                    lbl10.Visible = True
                    lbl10From.Visible = True
                    lbl10.Text = CStr(dr("NAME"))
                    lbl10From.Text = CStr(dr("FROM"))
            End Select

        Next i

    End Sub

#End Region


End Class
