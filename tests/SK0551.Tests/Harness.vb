<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>A throw-away database loaded with the shipped schema, for one test.</summary>
Public NotInheritable Class TestDb
    Implements IDisposable

    Public Shared ReadOnly Server As String = If(Environment.GetEnvironmentVariable("SK0551_TEST_PG"), "Host=localhost;Port=5432;Username=postgres")
    Private Shared mintNo As Integer
    Private Shared mblnTemplate As Boolean
    Public ReadOnly Name As String
    Public ReadOnly ConnectionString As String

    Public Sub New()
        If Not mblnTemplate Then
            Admin("DROP DATABASE IF EXISTS sk0551_test_tpl")
            Admin("CREATE DATABASE sk0551_test_tpl")
            Exec(Server & ";Database=sk0551_test_tpl;Pooling=false", File.ReadAllText(Path.Combine(Path.GetDirectoryName(GetType(TestDb).Assembly.Location), "schema.sql")))
            mblnTemplate = True
        End If
        mintNo += 1
        Name = "sk0551_test_" & Process.GetCurrentProcess().Id & "_" & mintNo
        Admin("CREATE DATABASE " & Name & " TEMPLATE sk0551_test_tpl")
        ConnectionString = Server & ";Database=" & Name & ";Pooling=false"
    End Sub

    Private Shared Sub Admin(ByVal strSQL As String)
        Exec(Server & ";Database=postgres;Pooling=false", strSQL)
    End Sub

    Private Shared Sub Exec(ByVal strCnn As String, ByVal strSQL As String)
        Using cnn As New NpgsqlConnection(strCnn), cmd As New NpgsqlCommand(strSQL, cnn)
            cnn.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Sub Exec(ByVal strSQL As String)
        Exec(ConnectionString, strSQL)
    End Sub

    ''' <summary>The shop of the job descriptions: two stores, a chain-wide line, several products under one maker and 品番, a line outside the dates, a line without products.</summary>
    Public Function Sample() As TestDb
        Exec("INSERT INTO SYSTM VALUES (1, 'テスト商事', '東京都', '千代田区', '03-1111-2222', 4, 20);
              INSERT INTO TENPO VALUES (1, 1, '本店'), (1, 2, '支店');
              INSERT INTO TANTO VALUES (1, 123, '山田', 3);
              INSERT INTO MAKER VALUES (1, 10, 'メーカーA'), (1, 20, 'メーカーB'), (1, 30, 'メーカーC');
              INSERT INTO HINBANM VALUES (1, 10, 'H100', '品番百'), (1, 20, 'H200', '品番二百'), (1, 30, 'H300', '品番三百');
              INSERT INTO SYOHN VALUES (1, 0, 4900000000011, '商品1', 10, 'H100', 100, 110, 1000, 1100),
                (1, 0, 4900000000028, '商品2', 10, 'H100', 200, 220, 2000, 2200),
                (1, 0, 4900000000035, '商品3', 20, 'H200', 300, 330, 3000, 3300),
                (1, 1, 4900000000042, '本店商品', 10, 'H100', 400, 440, 4000, 4400);
              INSERT INTO HINWARI VALUES (1, 1, 1, '春セール', 20261201, 20261231, 10, 'H100', 15),
                (1, 2, 2, '冬セール', 20261210, 20261220, 20, 'H200', 2500),
                (1, 99999, 3, '全店セール', 20261101, 20261231, 10, 'H100', 10),
                (1, 1, 4, '過去', 20250101, 20250131, 10, 'H100', 5),
                (1, 2, 5, '新品番', 20261201, 20261231, 30, 'H300', 20);")
        Return Me
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Admin("DROP DATABASE IF EXISTS " & Name & " WITH (FORCE)")
    End Sub
End Class

''' <summary>One step of a run: when its condition holds in the program's message loop, it acts.</summary>
Public Class RunStep
    Public Name As String
    Public Ready As Func(Of Boolean)
    Public Act As Action
End Class

''' <summary>
''' Runs SK0551 as its Sub Main starts it, on a UI thread of its own, and plays the steps in the
''' program's message loop. The settings file lies in the INI folder beside the test runner.
''' </summary>
Public NotInheritable Class App
    Public Shared ReadOnly AppPath As String = Application.StartupPath
    Public Shared ReadOnly IniDir As String = Path.Combine(AppPath, "INI")
    Public Shared ReadOnly DefFile As String = Path.Combine(IniDir, "SK0551_品番割引確認表.xml")
    Public Shared ReadOnly SettingsFile As String = Path.Combine(IniDir, "初期設定.xml")
    Public Shared ReadOnly SJIS As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")
    ''' <summary>The texts of the message boxes closed by Message steps.</summary>
    Public Shared ReadOnly Messages As New List(Of String)
    ''' <summary>The common database object of the last run (the program drops its own at the end).</summary>
    Public Shared CommDB As ClsCommDB

    ''' <summary>New INI folder: the program's default settings, pointed at the database, changed by edit.</summary>
    Public Shared Sub Settings(ByVal db As TestDb, Optional ByVal edit As Action(Of ClsCommDB) = Nothing)
        If Directory.Exists(IniDir) Then Directory.Delete(IniDir, True)
        Dim c As New ClsCommDB With {.mstrPATH = AppPath}
        c.pfc共通開始(Nothing)
        c.Xml初期設定.Xmlオラクル = db.ConnectionString
        If edit IsNot Nothing Then edit(c)
        c.psb共通終了()
    End Sub

    Public Shared Function ReadSettings() As ClsCommDB
        Dim c As New ClsCommDB With {.mstrPATH = AppPath}
        c.pfc共通開始(Nothing)
        Return c
    End Function

    Private Shared Sub Reset()
        gobjCommDB = New ClsCommDB
        CommDB = gobjCommDB
        gobjTenpo = New ClsTenpo
        gobjBumon = New ClsBumon
        gobjTanto = New ClsTanto
        gobjSystm = New ClsSystm
        gobjSyohn = New ClsSyohn
        gobjKyaku = New ClsKyaku
        gobjSNAME = New ClsSNAME
        gobjEOSCD = New ClsEOSCD
        gobjHINWARI = New ClsHINWARI
        gobj日付管理 = New Cls日付管理
        gFrmMs_Get = New FrmMs_Get
        gFrm特別集計 = New Frm特別集計
        gFrmプリント範囲 = New Frmプリント範囲
        ModSK0551_Main.mcnnMate = New NpgsqlConnection
        gdtbMain = New DataTable
        gdtbSUB = New DataTable
        gudt項目Data = New 項目Data(27) {}
        gudtチェックボックス項目Data = New ボックス項目Data(2) {}
        gudtラジオボックス項目Data = New ボックス項目Data(3) {}
        gudt帳票ヘッダー項目Data = New 帳票ヘッダー項目Data(4) {}
        gudtCommandData = New CommandData(5) {}
        gintRbnFlag1 = 0
        gintRbnFlag3 = 0
        gstrPrinterNm = ""
        gintSyohnTenpoLock = 0
        Messages.Clear()
    End Sub

    Private Shared ReadOnly mWork As New Concurrent.BlockingCollection(Of Action)
    Private Shared mUiThread As Thread

    ''' <summary>
    ''' Runs the action on the one UI thread of the test run: as in the program, every window and
    ''' message loop lives on one thread.
    ''' </summary>
    Public Shared Sub OnUi(ByVal act As Action)
        If mUiThread Is Nothing Then
            mUiThread = New Thread(Sub()
                                       For Each a As Action In mWork.GetConsumingEnumerable()
                                           a()
                                       Next
                                   End Sub) With {.IsBackground = True}
            mUiThread.SetApartmentState(ApartmentState.STA)
            mUiThread.Start()
        End If
        Dim err As Exception = Nothing
        Dim done As New ManualResetEventSlim
        mWork.Add(Sub()
                      Try
                          act()
                      Catch ex As Exception
                          err = ex
                      Finally
                          done.Set()
                      End Try
                  End Sub)
        If Not done.Wait(120000) Then Throw New TimeoutException("the program did not end")
        If err IsNot Nothing Then Throw New Exception("run failed", err)
    End Sub

    ''' <summary>Starts the program as Sub Main does and plays the steps; fails when a step fails or the program hangs.</summary>
    Public Shared Sub Run(ByVal ParamArray steps() As RunStep)
        OnUi(Sub()
                 Dim err As Exception = Nothing
                 Dim q As New Queue(Of RunStep)(steps)
                 Dim onError As ThreadExceptionEventHandler = Sub(s, e)
                                                                  err = e.Exception
                                                                  Abort()
                                                              End Sub
                 AddHandler Application.ThreadException, onError
                 Try
                     Reset()
                     Dim blnBusy As Boolean = False
                     Dim datLimit As Date = Now.AddSeconds(60)
                     Dim tmr As New System.Windows.Forms.Timer With {.Interval = 30}
                     AddHandler tmr.Tick,
                         Sub()
                             If Now > datLimit AndAlso err Is Nothing Then
                                 err = New TimeoutException("the program hung before the step " & If(q.Count > 0, q.Peek().Name, "end"))
                                 Abort()
                             End If
                             If blnBusy OrElse q.Count = 0 OrElse err IsNot Nothing Then Exit Sub
                             blnBusy = True
                             Dim blnReady As Boolean
                             Try
                                 blnReady = q.Peek().Ready()
                             Finally
                                 blnBusy = False
                             End Try
                             If Not blnReady Then Exit Sub
                             'the step acts from a timer of its own: an act that opens a dialog blocks its timer, not this one
                             Dim stp As RunStep = q.Dequeue()
                             Dim tmrAct As New System.Windows.Forms.Timer With {.Interval = 1}
                             AddHandler tmrAct.Tick,
                                 Sub()
                                     tmrAct.Stop()
                                     blnBusy = False
                                     Try
                                         stp.Act()
                                     Catch ex As Exception
                                         err = New Exception("step " & stp.Name & " failed", ex)
                                         Abort()
                                     End Try
                                 End Sub
                             blnBusy = True
                             tmrAct.Start()
                         End Sub
                     tmr.Start()
                     mFrmSK0551.Main()
                     tmr.Dispose()
                     If err Is Nothing AndAlso q.Count > 0 Then err = New Exception("the program ended before the step " & q.Peek().Name)
                 Finally
                     RemoveHandler Application.ThreadException, onError
                 End Try
                 If err IsNot Nothing Then Throw err
             End Sub)
    End Sub

    ''' <summary>After a failure: closes every window over the host form, so the program ends its own way.</summary>
    Private Shared Sub Abort()
        For Each f As Form In Application.OpenForms.Cast(Of Form)().Reverse().ToList()
            If Not TypeOf f Is mFrmSK0551 Then f.Close()
        Next
    End Sub

    ''' <summary>True while the range screen is shown and no other window is open over it.</summary>
    Public Shared Function Idle() As Boolean
        If gFrmプリント範囲 Is Nothing OrElse Not gFrmプリント範囲.Visible Then Return False
        For Each f As Form In Application.OpenForms
            If f.Visible AndAlso Not (TypeOf f Is Frmプリント範囲 OrElse TypeOf f Is mFrmSK0551) Then Return False
        Next
        Return True
    End Function

    Public Shared Function OpenForm(ByVal match As Func(Of Form, Boolean)) As Form
        For Each f As Form In Application.OpenForms
            If f.Visible AndAlso match(f) Then Return f
        Next
        Return Nothing
    End Function

    ''' <summary>Acts on the range screen once it is idle.</summary>
    Public Shared Function Screen(ByVal act As Action(Of Frmプリント範囲)) As RunStep
        Return New RunStep With {.Name = "screen", .Ready = AddressOf Idle, .Act = Sub() act(gFrmプリント範囲)}
    End Function

    ''' <summary>A key pressed on the idle range screen (Keys.F1 Or Keys.Shift for Shift+F1).</summary>
    Public Shared Function Key(ByVal k As Keys) As RunStep
        Return New RunStep With {.Name = "key " & k.ToString(), .Ready = AddressOf Idle, .Act = Sub() Press(gFrmプリント範囲, k)}
    End Function

    Public Shared Sub Press(ByVal f As Form, ByVal k As Keys)
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, {New KeyEventArgs(k)})
    End Sub

    ''' <summary>Enters the box and tabs out of it as a user does, so it raises its lost-focus check.</summary>
    Public Shared Sub Leave(ByVal txt As Control)
        txt.Focus()
        txt.FindForm().SelectNextControl(txt, True, True, True, True)
    End Sub

    ''' <summary>A dialog of that title: its input box gets the text, then OK (or Cancel when text is Nothing).</summary>
    Public Shared Function Dialog(ByVal strTitle As String, ByVal strText As String) As RunStep
        Return New RunStep With {
            .Name = "dialog " & strTitle,
            .Ready = Function() OpenForm(Function(f) f.Text = strTitle) IsNot Nothing,
            .Act = Sub()
                       Dim f As Form = OpenForm(Function(x) x.Text = strTitle)
                       If strText Is Nothing Then
                           CType(f.CancelButton, Button).PerformClick()
                       Else
                           InputOf(f).Text = strText
                           CType(f.AcceptButton, Button).PerformClick()
                       End If
                   End Sub}
    End Function

    Private Shared Function InputOf(ByVal parent As Control) As Control
        For Each c As Control In parent.Controls
            If TypeOf c Is TextBox OrElse (TypeOf c Is ComboBox AndAlso CType(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDown) Then Return c
            Dim found As Control = InputOf(c)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>A message box: its text is kept in Messages, then it is closed.</summary>
    Public Shared Function Message() As RunStep
        Return New RunStep With {
            .Name = "message box",
            .Ready = Function() OpenForm(Function(f) f.GetType().Name = "MessageBoxForm") IsNot Nothing,
            .Act = Sub()
                       Dim f As Form = OpenForm(Function(x) x.GetType().Name = "MessageBoxForm")
                       Messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f)))
                       f.Close()
                   End Sub}
    End Function

    ''' <summary>Acts on the report preview once it shows, then closes it with Escape as a user does.</summary>
    Public Shared Function Preview(ByVal act As Action(Of mFrmRptPrint)) As RunStep
        Return New RunStep With {
            .Name = "preview",
            .Ready = Function() OpenForm(Function(f) TypeOf f Is mFrmRptPrint) IsNot Nothing,
            .Act = Sub()
                       Dim f As mFrmRptPrint = CType(OpenForm(Function(x) TypeOf x Is mFrmRptPrint), mFrmRptPrint)
                       act(f)
                       Press(f, Keys.Escape)
                   End Sub}
    End Function

    Public Shared Function ReadSJIS(ByVal strFile As String) As String()
        Return File.ReadAllLines(strFile, SJIS)
    End Function

    Public Shared Function TempFile(ByVal strExt As String) As String
        Return Path.Combine(Path.GetTempPath(), "sk0551_" & Guid.NewGuid().ToString("N") & strExt)
    End Function
End Class
