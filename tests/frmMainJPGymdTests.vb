Option Explicit On

' The form and the settings file are shared, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' xUnit creates a new instance for each test, so the constructor and Dispose bracket every test:
''' the settings file is removed before and after, and the temporary root is removed afterwards.
''' </summary>
Public Class frmMainJPGymdTests
    Implements IDisposable

    ' Lower-case, since the Change button lower-cases the paths it uses.
    Private ReadOnly mstrRoot As String = Path.Combine(Path.GetTempPath(), "ixrotec_" & Guid.NewGuid.ToString("N"))
    ''' <summary>
    ''' ChangeExtension with Nothing strips the extension, so "/x/App.exe" gives
    ''' "/x/App_frmMainJPGymd.ini".
    ''' </summary>
    Private ReadOnly mstrIni As String = Path.ChangeExtension(GetType(frmMainJPGymd).Assembly.Location, Nothing) & "_frmMainJPGymd.ini"
    ''' <summary>
    ''' Tests write and read the settings file in Shift-JIS; the Japanese folder name in the close
    ''' test only compares equal if the form uses the same encoding.
    ''' </summary>
    Private ReadOnly mencSJIS As Text.Encoding = Text.Encoding.GetEncoding("Shift-JIS")

    Public Sub New()
        ' File.Delete does not throw when the file is absent, so the first test starts cleanly.
        File.Delete(mstrIni)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(mstrIni)
        ' Guarded because tests that never call MakeDir never create the root.
        If Directory.Exists(mstrRoot) Then Directory.Delete(mstrRoot, True)
    End Sub

    Private Function MakeDir(ByVal strName As String) As String
        ' CreateDirectory creates missing parents and accepts an existing folder, so
        ' MakeDir("in/sub") works after MakeDir("in") and returns an absolute path.
        Return Directory.CreateDirectory(Path.Combine(mstrRoot, strName)).FullName
    End Function

    Private Sub CopyData(ByVal strName As String, ByVal strTo As String)
        ' Fixture images come from a data folder next to the test binaries; the copy fails if the
        ' target already exists.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", strName), strTo)
    End Sub

    Private Function ShowForm(Optional ByVal strIn As String = Nothing, Optional ByVal strOut As String = Nothing) As frmMainJPGymd
        Dim frm As New frmMainJPGymd
        frm.Show()
        ' Pending messages are processed so start-up handling has finished before the boxes are
        ' overwritten; otherwise restored settings could replace the test's folders.
        Application.DoEvents()
        ' Nothing leaves whatever the form restored from the settings file.
        If strIn IsNot Nothing Then frm.txtFolderIn.Text = strIn
        If strOut IsNot Nothing Then frm.txtFolderOut.Text = strOut
        Return frm
    End Function

    ' Runs the action while a timer closes every dialog that opens; onDialog gets each dialog
    ' that is not a message box. Returns the texts of the message boxes.
    Private Function CloseDialogs(ByVal action As Action, Optional ByVal onDialog As Action(Of Form) = Nothing) As List(Of String)
        Dim lstText As New List(Of String)
        ' This timer ticks on the UI thread only while messages are pumped, which happens inside a
        ' modal dialog's loop, so it runs during the blocking action.
        Using tmr As New Timer With {.Interval = 20}
            AddHandler tmr.Tick,
                Sub()
                    ' A snapshot is taken because closing a form changes OpenForms while it is
                    ' being enumerated.
                    For Each frm As Form In Application.OpenForms.Cast(Of Form).ToArray()
                        If frm.Modal AndAlso frm.Visible Then
                            ' Message boxes are recognised by the private type name, and their
                            ' text is read from a private field through reflection, so this
                            ' depends on the WinForms implementation in use.
                            If frm.GetType.Name = "MessageBoxForm" Then
                                lstText.Add(CStr(frm.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(frm)))
                                frm.Close()
                            Else
                                ' onDialog is called without a null check, so callers may omit it
                                ' only when no other modal dialog can open.
                                onDialog(frm)
                            End If
                        End If
                    Next
                End Sub
            tmr.Start()
            ' The action runs synchronously; disposing the timer at End Using stops ticks once it
            ' returns.
            action()
        End Using
        Return lstText
    End Function

    Private Function LogText(ByVal frm As frmMainJPGymd) As String
        ' Entries are joined with line feeds so a single Contains check can match any one entry.
        Return String.Join(vbLf, frm.lstLog.Items.Cast(Of String))
    End Function

    <Fact>
    Public Sub Start_RestoresFoldersFromSettingsFile_TitleShowsVersion()
        ' Settings lines have the form KEY:value; the header line must not disturb the two folder
        ' lines.
        File.WriteAllLines(mstrIni, {"# header", "FOLDER_IN:/photos/in", "FOLDER_OUT:/photos/out"}, mencSJIS)

        Using frm = ShowForm()
            Assert.Equal("/photos/in", frm.txtFolderIn.Text)
            Assert.Equal("/photos/out", frm.txtFolderOut.Text)
            ' The title must end with " ver : " followed by the full four-part assembly version.
            Assert.EndsWith(" ver : " & GetType(frmMainJPGymd).Assembly.GetName.Version.ToString, frm.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Close_SavesFoldersAndPosition_BothComeBackAtNextStart()
        Dim strIn As String = Path.Combine(mstrRoot, "写真 入力")

        Using frm = ShowForm(strIn, "/photos/out")
            frm.Location = New Drawing.Point(123, 77)
            ' Clicking Close is what must write both folders and position; Using disposes the form
            ' afterwards.
            frm.cmdClose.PerformClick()
        End Using

        ' The folder, with its space and Japanese characters, is stored verbatim after
        ' "FOLDER_IN:".
        Assert.Contains("FOLDER_IN:" & strIn, File.ReadAllLines(mstrIni, mencSJIS))
        Using frm = ShowForm()
            Assert.Equal(strIn, frm.txtFolderIn.Text)
            Assert.Equal("/photos/out", frm.txtFolderOut.Text)
            ' Position survives the restart, so start-up must restore Location and not only the
            ' folder boxes.
            Assert.Equal(New Drawing.Point(123, 77), frm.Location)
        End Using
    End Sub

    <Fact>
    Public Sub Convert_CopiesEveryJpgFlatNamedByTakenDate_LogsDuplicateAndUnreadable()
        Dim strIn As String = MakeDir("in")
        Dim strOut As String = MakeDir("out")
        CopyData("photo.jpg", Path.Combine(strIn, "photo.jpg"))
        ' The same photo at two depths has the same taken date, so it yields one output file and
        ' one duplicate log line.
        CopyData("photo.jpg", Path.Combine(MakeDir("in/sub"), "photo.jpg"))
        CopyData("nodate.jpg", Path.Combine(strIn, "sub", "nodate.jpg"))
        ' nodate.jpg has no taken date, so its output name must use this write time as
        ' yyyyMMddHHmmss, followed by "_" and the original name.
        File.SetLastWriteTime(Path.Combine(strIn, "sub", "nodate.jpg"), New Date(2019, 5, 6, 7, 8, 9))
        ' broken.jpg still counts toward the total of 4 but must be logged as unreadable.
        File.WriteAllText(Path.Combine(strIn, "broken.jpg"), "not a jpeg")

        Using frm = ShowForm(strIn, strOut)
            ' A successful run must show no message box at all.
            Assert.Empty(CloseDialogs(Sub() frm.cmdChange.PerformClick()))

            Assert.Equal({"20190506070809_nodate.jpg", "20200102030405_photo.jpg"},
                         Directory.GetFiles(strOut, "*", SearchOption.AllDirectories).Select(Function(s) Path.GetFileName(s)).OrderBy(Function(s) s))
            Dim strLog As String = LogText(frm)
            Assert.Contains("入力フォルダ : " & strIn, strLog)
            Assert.Contains("ファイル数   : 4", strLog)
            Assert.Single(frm.lstLog.Items.Cast(Of String).Where(Function(s) s.StartsWith("同一ファイルが存在 : ")))
            Assert.Contains("ファイル情報取得NG : " & Path.Combine(strIn, "broken.jpg"), strLog)
            Assert.Contains("終了         : ", strLog)
            Assert.Contains("処理時間     : ", strLog)
            Assert.Equal("4", frm.lblNum.Text)
            Assert.False(frm.cmdStop.Visible)
            Assert.True(frm.cmdChange.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub Convert_RefusesEachInvalidFolderPair_WithItsMessage_CopyingNothing()
        Dim strIn As String = MakeDir("in")
        Dim strOut As String = MakeDir("out")
        Dim strEmpty As String = MakeDir("empty")
        Dim strFull As String = MakeDir("full")
        CopyData("photo.jpg", Path.Combine(strIn, "photo.jpg"))
        CopyData("photo.jpg", Path.Combine(MakeDir("full/sub"), "old.jpg"))
        Dim strMissing As String = Path.Combine(mstrRoot, "missing")

        ' Each case holds input box, output box and the single expected message; " " counts as
        ' unset, the empty folder has no files, and the full folder holds a file only in a
        ' sub-folder, so the output check must look recursively.
        Dim cases = {({"", strOut, "入力フォルダが未設定です."}),
                     ({strIn, " ", "出力フォルダが未設定です."}),
                     ({strIn, strIn, "入力/出力フォルダが同じです."}),
                     ({strMissing, strOut, "入力フォルダが存在しない."}),
                     ({strIn, strMissing, "出力フォルダが存在しない."}),
                     ({strEmpty, strOut, "入力フォルダにファイルが存在しません."}),
                     ({strIn, strFull, "出力フォルダにファイルが存在します." & vbCrLf & "出力フォルダは「空」にしてください."})}

        Using frm = ShowForm()
            For Each c In cases
                frm.txtFolderIn.Text = c(0)
                frm.txtFolderOut.Text = c(1)
                Assert.Equal({c(2)}, CloseDialogs(Sub() frm.cmdChange.PerformClick()))
            Next
            ' After all seven refusals nothing was copied, the existing file is untouched and the
            ' log is empty, so every check runs before any logging or copying.
            Assert.Empty(Directory.GetFiles(strOut))
            Assert.Single(Directory.GetFiles(strFull, "*", SearchOption.AllDirectories))
            Assert.Empty(frm.lstLog.Items)
            Assert.True(frm.cmdChange.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub Stop_EndsRunAfterFileInHand_LogsNoEndTime()
        Dim strIn As String = MakeDir("in")
        Dim strOut As String = MakeDir("out")
        For i As Integer = 1 To 5
            CopyData("photo.jpg", Path.Combine(strIn, "p" & i & ".jpg"))
        Next

        Using frm = ShowForm(strIn, strOut)
            Dim intCopiedAtStop As Integer = -1
            ' A 1 ms timer fires as soon as the run pumps messages; the first tick with Stop
            ' visible records the copied count and clicks Stop.
            Using tmr As New Timer With {.Interval = 1}
                AddHandler tmr.Tick,
                    Sub()
                        If intCopiedAtStop < 0 AndAlso frm.cmdStop.Visible Then
                            intCopiedAtStop = Directory.GetFiles(strOut).Length
                            frm.cmdStop.PerformClick()
                        End If
                    End Sub
                tmr.Start()
                frm.cmdChange.PerformClick()
            End Using

            ' With five files, a stop seen at 0 to 3 copies is early enough that at least one file
            ' is left unprocessed.
            Assert.InRange(intCopiedAtStop, 0, 3)
            ' Exactly one more file than at the stop: the file in hand is finished, then the run
            ' ends.
            Assert.Equal(intCopiedAtStop + 1, Directory.GetFiles(strOut).Length)
            Assert.DoesNotContain("終了", LogText(frm))
            Assert.False(frm.cmdStop.Visible)
        End Using
    End Sub

    Private Sub Drop(ByVal txt As TextBox, ByVal ParamArray strPaths() As String)
        Dim data As New DataObject(DataFormats.FileDrop, strPaths)
        Dim eEnter As New DragEventArgs(data, 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        ' OnDragEnter and OnDragDrop are protected, so reflection raises them without a real drag;
        ' the drop receives the effect chosen at enter, as a real drag would.
        GetType(Control).GetMethod("OnDragEnter", flags).Invoke(txt, {eEnter})
        Assert.Equal(DragDropEffects.Copy, eEnter.Effect)
        GetType(Control).GetMethod("OnDragDrop", flags).Invoke(txt, {New DragEventArgs(data, 0, 0, 0, DragDropEffects.All, eEnter.Effect)})
    End Sub

    <Fact>
    Public Sub Drop_FolderFillsBox_FileOrSeveralItemsAreRefused()
        Dim strFolder As String = MakeDir("drop")
        Dim strFile As String = Path.Combine(strFolder, "a.jpg")
        File.WriteAllText(strFile, "")

        Using frm = ShowForm()
            ' A single folder is accepted without any message.
            Assert.Empty(CloseDialogs(Sub() Drop(frm.txtFolderIn, strFolder)))
            Assert.Equal(strFolder, frm.txtFolderIn.Text)
            Assert.Equal({"ファイルは追加できません."}, CloseDialogs(Sub() Drop(frm.txtFolderOut, strFile)))
            Assert.Equal({"複数フォルダは追加できません."}, CloseDialogs(Sub() Drop(frm.txtFolderOut, strFolder, strFolder)))
            ' The refused drops left the output box empty; it started empty because the settings
            ' file was deleted.
            Assert.Equal("", frm.txtFolderOut.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Open_HandsBoxFolderToExplorer_EmptyBoxOpensNothing()
        ' A recording explorer.exe put first on PATH.
        Dim strBin As String = MakeDir("bin")
        Dim strRecord As String = Path.Combine(mstrRoot, "opened.txt")
        ' A shell script named explorer.exe records its arguments; this needs a host with sh and
        ' chmod.
        File.WriteAllText(Path.Combine(strBin, "explorer.exe"), "#!/bin/sh" & vbLf & "echo ""$@"" >> '" & strRecord & "'" & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(strBin, "explorer.exe")).WaitForExit()
        Dim strPath As String = Environment.GetEnvironmentVariable("PATH")
        ' Prepending puts the script ahead of any real explorer; Finally restores PATH.
        Environment.SetEnvironmentVariable("PATH", strBin & Path.PathSeparator & strPath)
        ' The space in the folder name exercises the quoting of the path argument.
        Dim strFolder As String = MakeDir("my photos")

        Try
            Using frm = ShowForm(strFolder, " ")
                ' The output box holds only a space, so this click must launch nothing, leaving
                ' one recorded line.
                frm.cmdOpenOut.PerformClick()
                frm.cmdOpenIn.PerformClick()
            End Using
            Dim sw As Stopwatch = Stopwatch.StartNew
            ' The process starts asynchronously, so the test waits up to ten seconds for the
            ' record, then 200 ms more so a second, unwanted launch would also have written.
            Do Until File.Exists(strRecord) OrElse sw.ElapsedMilliseconds > 10000
                Threading.Thread.Sleep(50)
            Loop
            Threading.Thread.Sleep(200)
            Assert.Equal({strFolder}, File.ReadAllLines(strRecord))
        Finally
            Environment.SetEnvironmentVariable("PATH", strPath)
        End Try
    End Sub

    <Fact>
    Public Sub Choose_DialogOpensAtBoxFolder_ChosenFolderFillsBox_CancelKeepsIt()
        ' Under Mono the folder dialog selects only folders below the home folder.
        Dim strStart As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "ixrotec_" & Guid.NewGuid.ToString("N"))
        Dim strSub As String = Directory.CreateDirectory(Path.Combine(strStart, "sub")).FullName
        Dim strSeen As String = Nothing

        Try
            Using frm = ShowForm(strStart)
                CloseDialogs(Sub() frm.cmdRefIn.PerformClick(),
                             Sub(dlg)
                                 Dim tree As TreeView = FindControl(Of TreeView)(dlg)
                                 ' RealPath of the initially selected node shows where the dialog
                                 ' opened, which must be the box's folder.
                                 strSeen = CStr(tree.SelectedNode.GetType.GetProperty("RealPath").GetValue(tree.SelectedNode))
                                 tree.SelectedNode.Expand()
                                 tree.SelectedNode = tree.SelectedNode.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "sub")
                                 ' Accepting after selecting "sub" must put that folder's full
                                 ' path into the box.
                                 dlg.AcceptButton.PerformClick()
                             End Sub)
                Assert.Equal(strStart, strSeen)
                Assert.Equal(strSub, frm.txtFolderIn.Text)

                ' Cancelling must leave the box as it was.
                CloseDialogs(Sub() frm.cmdRefIn.PerformClick(), Sub(dlg) dlg.CancelButton.PerformClick())
                Assert.Equal(strSub, frm.txtFolderIn.Text)
            End Using
        Finally
            ' This folder lies outside mstrRoot, so Dispose would not remove it.
            Directory.Delete(strStart, True)
        End Try
    End Sub

    ''' <summary>
    ''' Depth-first search in control order; returns the first match, or Nothing when none exists.
    ''' </summary>
    Private Function FindControl(Of T As Control)(ByVal ctlParent As Control) As T
        For Each ctl As Control In ctlParent.Controls
            If TypeOf ctl Is T Then Return CType(ctl, T)
            Dim found As T = FindControl(Of T)(ctl)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

End Class

Public Class basCommNet4Tests

    <Fact>
    Public Sub pSleepDoEvents_WaitsInTenMillisecondSlices_HandlingEvents()
        Dim bolTicked As Boolean = False
        Using tmr As New Timer With {.Interval = 1}
            AddHandler tmr.Tick, Sub() bolTicked = True
            tmr.Start()
            Dim sw As Stopwatch = Stopwatch.StartNew
            ' Asking for 25 ms yet requiring at least 30 fits waiting in whole 10 ms slices, three
            ' here; bolTicked proves events ran during the wait.
            pSleepDoEvents(25)
            Assert.True(sw.ElapsedMilliseconds >= 30)
        End Using
        Assert.True(bolTicked)

        Dim swZero As Stopwatch = Stopwatch.StartNew
        ' Zero must return at once, in under 10 ms.
        pSleepDoEvents(0)
        Assert.True(swZero.ElapsedMilliseconds < 10)
    End Sub

    <Fact>
    Public Sub pURLDecode_DecodesUrlEncodedText()
        ' "+" decodes to a space, "%2B" to a literal plus, and the percent-encoded UTF-8 bytes to
        ' the two characters shown.
        Assert.Equal("a b+写真", pURLDecode("a+b%2B%E5%86%99%E7%9C%9F"))
    End Sub

End Class
