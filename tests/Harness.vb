' Test harness: a fresh folder, settings, screen definition and database for each scenario, the
' scenario itself in a new AppDomain (the program runs once per domain), the main form on an STA
' thread, and timers that answer the modal dialogs a key press opens.
Imports System.Runtime.ExceptionServices
Imports System.Threading
Imports System.Diagnostics
Imports System.Xml.Serialization
Imports H0591MTA
Imports Oracle.DataAccess.Client

''' <summary>
''' ByRef passes the caller's variable itself, so the edits reach the object Prepare serializes
''' whether XmlData is a structure or a class.
''' </summary>
Public Delegate Sub DefinitionEdit(ByRef d As mFrmH0591MTA.XmlData)

Public Module Harness
    ''' <summary>
    ''' Each scenario domain gets this folder as its ApplicationBase, so the program under test and
    ''' the harness see the same system.xml and definition file.
    ''' </summary>
    Public ReadOnly AppDir As String = AppDomain.CurrentDomain.BaseDirectory
    ''' <summary>
    ''' All scenarios share these fixed paths, so each Prepare wipes whatever the previous scenario
    ''' left behind.
    ''' </summary>
    Public ReadOnly WorkDir As String = Path.Combine(Path.GetTempPath(), "H0591MTA.Tests")
    Public ReadOnly DbFile As String = Path.Combine(WorkDir, "test.db")
    Public ReadOnly ReadDir As String = Path.Combine(WorkDir, "READ")
    Public ReadOnly OkDir As String = Path.Combine(WorkDir, "OK")
    Public ReadOnly NgDir As String = Path.Combine(WorkDir, "NG")
    Public ReadOnly CsvDir As String = Path.Combine(WorkDir, "CSV")
    Public ReadOnly PdfDir As String = Path.Combine(WorkDir, "PDF")
    Public ReadOnly LogDir As String = Path.Combine(WorkDir, "LOG")
    Public ReadOnly ReadFile As String = Path.Combine(ReadDir, "URIAGE.CSV")
    ''' <summary>
    ''' Built once, with today's date as eight digits yyyyMMdd, in the name that the OK file is
    ''' expected to get.
    ''' </summary>
    Public ReadOnly OkFile As String = Path.Combine(OkDir, "OK_売上File_" & Format(Now, "yyyyMMdd") & ".csv")
    Public ReadOnly NgFile As String = Path.Combine(NgDir, "NG_売上File.csv")
    Public ReadOnly SettingsFile As String = Path.Combine(AppDir, "system.xml")
    Public ReadOnly DefinitionFile As String = Path.Combine(AppDir, "INI", "H0591MTA_売上CSV取込.xml")
    ''' <summary>
    ''' Both XML files are read and written in this encoding, while WriteCsv writes the file to read
    ''' as UTF-8 without a BOM.
    ''' </summary>
    Public ReadOnly Shift_JIS As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")

    ''' <summary>CSV header of the shipped definition's 16 columns.</summary>
    Public Const CSV_HEAD As String = "店舗,売上日,時刻,伝票,行,レジ,区分,JAN,,部門,数量,売価,原価,売価計,担当,カード"

#Region "環境"
    ''' <summary>
    ''' A new work folder, system.xml (settings may change it), the shipped definition with the
    ''' work folders (definition may change it) and a new database with the seed and strSQL.
    ''' </summary>
    Public Sub Prepare(Optional settings As Action(Of cls共通処理.XmlSystem) = Nothing,
                       Optional definition As DefinitionEdit = Nothing,
                       Optional strSQL() As String = Nothing)
        ' The recursive delete also removes the database file kept directly in WorkDir; the six
        ' subfolders are then created empty.
        If Directory.Exists(WorkDir) Then Directory.Delete(WorkDir, True)
        For Each strDir In {ReadDir, OkDir, NgDir, CsvDir, PdfDir, LogDir}
            Directory.CreateDirectory(strDir)
        Next
        ' Clears the spool file and this log from AppDir, so later reads see only this scenario's
        ' output; File.Delete does not throw when a file is absent.
        For Each strFile In {GrapeCity.ActiveReports.Document.SectionDocument.SPOOL_FILE, "H0171MT.log"}
            File.Delete(Path.Combine(AppDir, strFile))
        Next

        ' Settings for company 1, store 1; the read and write folders point into WorkDir, and the
        ' connection string names DbFile.
        Dim objSys As New cls共通処理.XmlSystem With {
            .Xml会社 = "1", .Xml店舗 = "1", .Xml名称 = "本店", .Xml端末 = "1", .Xml端末名称 = "端末1", .Xml担当者 = "00001",
            .Xml複数起動 = "0", .Xmlオラクル = "Data Source=" & DbFile,
            .XmlCSV_READ_PATH = ReadDir, .XmlCSV_READ_PATHLast = ReadDir, .XmlCSV_READ_Last = "0",
            .XmlCSV_WRITE_PATH = CsvDir, .XmlCSV_WRITE_PATHLast = CsvDir, .XmlCSV_WRITE_Last = "1",
            .XmlEXCEL_PATH = CsvDir, .XmlPDF_PATH = PdfDir, .XmlLOG_PATH = LogDir, .XmlLOG = "1",
            .Xml端末Level = "9", .Xml担当Level = "0", .XmlメンテMode = "0", .Xml実行チェック = "0", .XmlSuperPassWord = "0",
            .XmlPrintNo = "0", .Xml検索 = "0", .Xml処理店舗 = "0", .Xmlプリンター = "", .Xml週開始曜日 = "0",
            .Xml下代表示 = "0", .XmlTotalPage = "0", .Xml履歴実行 = "0"}
        ' Runs before serializing, so any change lands in the file the program reads.
        settings?.Invoke(objSys)
        Using writer As New StreamWriter(SettingsFile, False, Shift_JIS)
            Call New XmlSerializer(GetType(cls共通処理.XmlSystem)).Serialize(writer, objSys)
        End Using

        Dim objDef As mFrmH0591MTA.XmlData
        Dim objSerializer As New XmlSerializer(GetType(mFrmH0591MTA.XmlData))
        ' Always starts from the shipped copy, never from the definition a previous scenario saved
        ' into DefinitionFile.
        Using reader As New StreamReader(Path.Combine(AppDir, "shipped", "H0591MTA_売上CSV取込.xml"), Shift_JIS)
            objDef = CType(objSerializer.Deserialize(reader), mFrmH0591MTA.XmlData)
        End Using
        ' Only the folder parts are replaced; the fields after each file name are kept as written
        ' here.
        objDef.Xml読込ファイル = ReadDir & ",URIAGE.CSV,0000,000,00000,000,0000,0000,0000,"
        objDef.Xml正常ファイル = OkDir & ",OK_売上File,0030,000,00000,000,0000,0000,0000,"
        objDef.Xmlエラーファイル = NgDir & ",NG_売上File,0000,000,00000,000,0000,0000,0000,"
        ' Applied after the folder paths, so a scenario can override those as well.
        definition?.Invoke(objDef)
        Using writer As New StreamWriter(DefinitionFile, False, Shift_JIS)
            objSerializer.Serialize(writer, objDef)
        End Using

        File.Delete(DbFile)
        Using cnn As New OracleConnection("Data Source=" & DbFile)
            cnn.Open()
            ' The statements run in order on one open connection; with strSQL Nothing, none run.
            For Each strLine In If(strSQL, {})
                Call New OracleCommand(strLine, cnn).ExecuteNonQuery()
            Next
        End Using
    End Sub

    ''' <summary>Writes the file to read: the header line, then strLines.</summary>
    Public Sub WriteCsv(ParamArray strLines() As String)
        ' The header always comes first; WriteAllLines ends every line, the last one included,
        ' with a newline.
        File.WriteAllLines(ReadFile, {CSV_HEAD}.Concat(strLines), New Text.UTF8Encoding(False))
    End Sub

    Public Function Query(ByVal strSQL As String) As DataTable
        Using cnn As New OracleConnection("Data Source=" & DbFile)
            cnn.Open()
            Dim dtb As New DataTable
            ' Loading into a DataTable lets the rows outlive the connection closed at the end of
            ' the Using.
            Using drd = New OracleCommand(strSQL, cnn).ExecuteReader()
                dtb.Load(drd)
            End Using
            Return dtb
        End Using
    End Function

    ''' <summary>
    ''' Reads system.xml anew on each call, so it reflects what the program has written since
    ''' Prepare.
    ''' </summary>
    Public Function Settings() As cls共通処理.XmlSystem
        Using reader As New StreamReader(SettingsFile, Shift_JIS)
            Return CType(New XmlSerializer(GetType(cls共通処理.XmlSystem)).Deserialize(reader), cls共通処理.XmlSystem)
        End Using
    End Function

    Public Function LogText() As String
        ' Joins the text of every file in the log folder, in whatever order GetFiles gives them.
        Return String.Concat(Directory.GetFiles(LogDir).Select(Function(f) File.ReadAllText(f)))
    End Function
#End Region

    ''' <summary>Runs the program itself with strArgs as a user would and gives its exit code; it must end by itself.</summary>
    Public Function RunProgram(ByVal strArgs As String) As Integer
        ' The exe path is quoted so that spaces in AppDir survive; MONO_IOMAP=all makes Mono
        ' ignore case and separator differences in paths.
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(AppDir, "H0591MTA.exe") & """ " & strArgs) With {.UseShellExecute = False, .WorkingDirectory = WorkDir}
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        Using prc As Process = Process.Start(info)
            ' After 60 seconds the process is killed and the test fails, rather than waiting
            ' without end.
            If Not prc.WaitForExit(60000) Then
                prc.Kill()
                Throw New TimeoutException("the program did not end by itself")
            End If
            Return prc.ExitCode
        End Using
    End Function

#Region "AppDomain"
    ''' <summary>Runs scenario in a new AppDomain and fails with what failed there.</summary>
    Public Sub InDomain(ByVal scenario As CrossAppDomainDelegate)
        ' A new domain gives the program fresh static state; its ApplicationBase makes it load the
        ' same assemblies and files.
        Dim dom As AppDomain = AppDomain.CreateDomain("scenario", Nothing, New AppDomainSetup With {.ApplicationBase = AppDir})
        Try
            ' The scenarios are Shared methods, so the delegate carries no object and can be
            ' handed to the other domain through SetData.
            dom.SetData("scenario", scenario)
            dom.DoCallBack(AddressOf RunScenario)
            ' Only the exception's text comes back, with its stack trace from the other domain;
            ' the assertion fails with that text.
            Dim strError = CStr(dom.GetData("error"))
            Assert.True(strError Is Nothing, strError)
        Finally
            ' In Finally, so the domain and its statics are freed even when the scenario fails.
            AppDomain.Unload(dom)
        End Try
    End Sub

    Private Sub RunScenario()
        Try
            ' Runs inside the new domain; the catch turns any failure into a string for InDomain
            ' to read.
            DirectCast(AppDomain.CurrentDomain.GetData("scenario"), CrossAppDomainDelegate)()
        Catch ex As Exception
            AppDomain.CurrentDomain.SetData("error", ex.ToString())
        End Try
    End Sub
#End Region

#Region "画面"
    ''' <summary>
    ''' The first failure seen on the UI thread; each If(mexFailure, ex) keeps the earliest and
    ''' drops later ones. It is static per AppDomain, so scenarios do not share it.
    ''' </summary>
    Private mexFailure As Exception

    ''' <summary>
    ''' Starts the program's form on an STA thread; beforeShown runs on that thread first (to set
    ''' answers for dialogs the start opens), body runs once the start is done, then the form closes.
    ''' </summary>
    Public Sub RunMain(ByVal body As Action(Of mFrmH0591MTA), Optional beforeShown As Action = Nothing)
        ' Cleared per run, so a failure from an earlier RunMain in the same domain does not carry
        ' over.
        mexFailure = Nothing
        Dim thr As New Thread(Sub()
                                  Try
                                      beforeShown?.Invoke()
                                      Dim frm As New mFrmH0591MTA
                                      ' Later defers body until Shown has returned and the message
                                      ' loop is pumping, which the timers that answer body's modal
                                      ' dialogs need in order to tick.
                                      AddHandler frm.Shown, Sub() Later(Sub()
                                                                            ' The form may already be gone if it closed during
                                                                            ' its start; then body is skipped.
                                                                            If frm.IsDisposed Then Exit Sub
                                                                            Try
                                                                                body(frm)
                                                                            Catch ex As Exception
                                                                                mexFailure = If(mexFailure, ex)
                                                                            End Try
                                                                            ' Closing the form ends Application.Run and so the
                                                                            ' thread that Join waits on; body may already have
                                                                            ' closed it.
                                                                            If Not frm.IsDisposed Then frm.Close()
                                                                        End Sub)
                                      Application.Run(frm)
                                  Catch ex As Exception
                                      mexFailure = If(mexFailure, ex)
                                  End Try
                              End Sub)
        ' WinForms forms and the common dialogs need a single-threaded apartment.
        thr.SetApartmentState(ApartmentState.STA)
        thr.Start()
        ' An unanswered modal dialog keeps the thread alive; the two-minute wait turns that into a
        ' failure.
        If Not thr.Join(TimeSpan.FromMinutes(2)) Then Throw New TimeoutException("the form did not close")
        ' Rethrown on the test thread; ExceptionDispatchInfo keeps the stack trace from the UI
        ' thread.
        If mexFailure IsNot Nothing Then ExceptionDispatchInfo.Capture(mexFailure).Throw()
    End Sub

    ''' <summary>Runs act on the UI thread once the message loop is free.</summary>
    Public Sub Later(ByVal act As Action)
        ' A Forms timer ticks on the thread that created it, here the UI thread, and it also ticks
        ' inside a modal loop; stopping it on the first tick makes act run once.
        Dim tmr As New Windows.Forms.Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 tmr.Stop()
                                 act()
                             End Sub
        tmr.Start()
    End Sub

    ''' <summary>When a visible form that fits shows (within 30 s), runs act on it once.</summary>
    Public Sub Answer(ByVal fits As Func(Of Form, Boolean), ByVal act As Action(Of Form))
        ' Must be called on the UI thread, as body does, because the timer ticks where it is
        ' created; it polls every 100 ms, so 300 ticks make the 30 seconds.
        Dim intTicks As Integer = 0
        Dim tmr As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 intTicks += 1
                                 ' LastOrDefault takes the most recently opened visible match,
                                 ' which is the top modal dialog.
                                 Dim frm = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible AndAlso fits(f))
                                 If frm Is Nothing AndAlso intTicks < 300 Then Exit Sub
                                 tmr.Stop()
                                 ' After 300 ticks without a match it stops silently; the scenario
                                 ' then fails on its own asserts or on the two-minute join.
                                 If frm Is Nothing Then Exit Sub
                                 Try
                                     act(frm)
                                 Catch ex As Exception
                                     mexFailure = If(mexFailure, ex)
                                     ' The dialog is closed after a failure so that the modal call
                                     ' returns and body can finish.
                                     frm.Close()
                                 End Try
                             End Sub
        tmr.Start()
    End Sub

    Public Sub Answer(Of T As Form)(ByVal act As Action(Of T))
        ' TypeOf also matches forms derived from T.
        Answer(Function(f) TypeOf f Is T, Sub(f) act(DirectCast(f, T)))
    End Sub

    ''' <summary>Closes the next message box, adding its text to lstTexts.</summary>
    Public Sub AnswerMsgBox(ByVal lstTexts As List(Of String))
        Answer(Function(f) f.GetType().Name = "MessageBoxForm",
               Sub(f)
                   ' Reads Mono's private msgbox_text field by reflection, so it depends on Mono's
                   ' message box form having that field.
                   lstTexts.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                   f.Close()
               End Sub)
    End Sub

    ''' <summary>Answers the next file dialog with strFile, or cancels it when strFile is Nothing.</summary>
    Public Sub AnswerFileDialog(ByVal strFile As String)
        Const PRIVATE_FIELD = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Answer(Function(f) f.GetType().Name = "DialogForm",
               Sub(f)
                   Dim dlg As Object = f.GetType().GetField("owner", PRIVATE_FIELD).GetValue(f)
                   ' The private fields are declared on FileDialog itself, and reflection with
                   ' NonPublic does not return a base type's private fields from a derived type
                   ' such as SaveFileDialog, so FileDialog is named directly.
                   Dim field = Function(strName As String) GetType(FileDialog).GetField(strName, PRIVATE_FIELD).GetValue(dlg)
                   If strFile Is Nothing Then
                       DirectCast(field("cancelButton"), Button).PerformClick()
                   Else
                       ' Types the name and presses the open/save button, as a user would.
                       DirectCast(field("fileNameComboBox"), ComboBox).Text = strFile
                       DirectCast(field("openSaveButton"), Button).PerformClick()
                   End If
               End Sub)
    End Sub

    ''' <summary>F10 then F12, closing the message boxes they show; gives their texts.</summary>
    Public Function ReadAndExecute(ByVal frm As mFrmH0591MTA) As List(Of String)
        Dim lstMsg As New List(Of String)
        Key(frm, 10)
        ' Set up after F10 but before F12, so only a box opened during F12 is answered; Answer
        ' acts once, so only the first box's text is kept.
        AnswerMsgBox(lstMsg)
        Key(frm, 12)
        Return lstMsg
    End Function

    ''' <summary>A function key as the user presses it.</summary>
    Public Sub Key(ByVal frm As mFrmH0591MTA, ByVal intKey As Integer)
        ' Goes through the panel's check, so the shown key set's offset is added and nothing is
        ' raised for a key that is off, as with a click.
        frm.CntFP.cntFkey_Down_Chk(intKey)
    End Sub

    ''' <summary>Shift + function key.</summary>
    Public Sub ShiftKey(ByVal frm As mFrmH0591MTA, ByVal intKey As Integer)
        ' Mode 2 sets the panel's offset to 12, so ShiftKey(frm, 9) raises key 21.
        frm.CntFP.cntsubFP_Disp(2)
        frm.CntFP.cntFkey_Down_Chk(intKey)
        ' Returns to keys 1-12 unless the key press closed the form, when the panel is disposed
        ' along with it.
        If Not frm.IsDisposed Then frm.CntFP.cntsubFP_Disp(1)
    End Sub
#End Region

End Module
