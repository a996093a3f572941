Option Strict Off
Option Explicit On

''' <summary>
''' Module-level members are shared by every caller; nothing here keeps per-call state except
''' pRetVal.
''' </summary>
Module basCommNet

    ''' <summary>
    '''  処理結果
    ''' </summary>
    Public Enum eRetCode
        ''' <summary>
        ''' ok is the first member, so it equals 0 and is the default of any eRetCode that has not
        ''' been assigned, such as pRetVal at start-up.
        ''' </summary>
        ok
        failed
    End Enum

    ''' <summary>
    '''  設定の取得/保存
    ''' </summary>
    Public Enum eGetSave
        eGet
        eSave
    End Enum

    ''' <summary>
    '''  ファイル情報
    ''' </summary>
    Public Structure pinfFile
        Public DateWrite As Date
    End Structure

    ''' <summary>
    '''  JPG情報
    ''' </summary>
    Public Structure pinfJPG
        Public datPhoto As Date
        Public infF As pinfFile
    End Structure

    Public pRetVal As eRetCode

    ''' <summary>
    '''  JPG情報取得（撮影日時：EXIF DateTimeOriginal、更新日時）
    ''' </summary>
    Public Function pJPGGetInfoALL(ByVal strFile As String, ByRef infJPG As pinfJPG, ByVal bolOption As Boolean) As eRetCode
        Dim img As System.Drawing.Image = Nothing

        ' A file with no taken date keeps the default Date in datPhoto.
        infJPG = New pinfJPG
        ' The write time and the image load share one Try, so when the decoder rejects the file
        ' the function returns failed, possibly with DateWrite already filled in.
        Try
            infJPG.infF.DateWrite = IO.File.GetLastWriteTime(strFile)
            img = System.Drawing.Image.FromFile(strFile)
        Catch ex As System.Exception
            Return eRetCode.failed
        End Try

        Try
            ' The id list is checked first because GetPropertyItem throws when the requested
            ' property is absent.
            If Array.IndexOf(img.PropertyIdList, &H9003) >= 0 Then
                ' "yyyy:MM:dd HH:mm:ss" and a closing NUL
                Dim strDate As String = System.Text.Encoding.ASCII.GetString(img.GetPropertyItem(&H9003).Value).TrimEnd(Chr(0))
                ' TryParseExact writes straight into infJPG.datPhoto: "2020:01:02 03:04:05"
                ' becomes that date and time, while a malformed string leaves the default Date
                ' there; its False result is ignored, so the function still returns ok.
                Date.TryParseExact(strDate, "yyyy:MM:dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, infJPG.datPhoto)
            End If
        Finally
            ' The image is disposed even when reading the property throws; that exception then
            ' reaches the caller instead of becoming failed.
            img.Dispose()
        End Try

        ' ok means only that the file opened as an image; a missing taken date shows up as
        ' datPhoto still holding the default Date.
        Return eRetCode.ok

    End Function

    ''' <summary>
    '''  フォルダ存在チェック
    ''' </summary>
    Public Function pChk_Folder(ByVal strPath As String) As eRetCode
        If IO.Directory.Exists(strPath) Then Return eRetCode.ok
        Return eRetCode.failed
    End Function

    ''' <summary>
    '''  ファイル存在チェック
    ''' </summary>
    Public Function pChk_File(ByVal strPath As String) As eRetCode
        If IO.File.Exists(strPath) Then Return eRetCode.ok
        Return eRetCode.failed
    End Function

    ''' <summary>
    '''  パス＋ファイル名
    ''' </summary>
    Public Function pAdd_PathFile(ByVal strPath As String, ByVal strFile As String) As String
        ' Forwards to the .NET variant, so both names behave the same.
        Return pAdd_PathFileNet(strPath, strFile)
    End Function

    ''' <summary>
    '''  パス＋ファイル名（.NET）
    ''' </summary>
    Public Function pAdd_PathFileNet(ByVal strPath As String, ByVal strFile As String) As String
        ' If strFile is rooted, Path.Combine returns strFile alone; otherwise it joins with the
        ' platform separator, e.g. ("in", "a.jpg") gives "in" + separator + "a.jpg".
        Return IO.Path.Combine(strPath, strFile)
    End Function

    ''' <summary>
    '''  パス付ファイル名からファイル名取得
    ''' </summary>
    Public Function pGetFilePathName2FileNameNet(ByVal strPathFile As String) As String
        Return IO.Path.GetFileName(strPathFile)
    End Function

    ''' <summary>
    '''  ファイル複写
    ''' </summary>
    Public Sub pFileCopy(ByVal strFrom As String, ByVal strTo As String)
        ' File.Copy is called without overwrite, so an existing target makes it throw instead of
        ' replacing the file.
        IO.File.Copy(strFrom, strTo)
    End Sub

    ''' <summary>
    '''  設定フォルダ（実行ファイルのフォルダ）
    ''' </summary>
    Public Function pGetPath2GalratecAppSettingExeRoute() As String
        ' The location is that of the assembly holding this module, which need not be the process
        ' entry point.
        Return IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
    End Function

    ''' <summary>
    '''  実行ファイル名（拡張子なし）
    ''' </summary>
    Public Function pGetApp2RouteExecuteName() As String
        ' This name is the application key under which pGetSaveFormSetting stores form positions.
        Return IO.Path.GetFileNameWithoutExtension(System.Reflection.Assembly.GetExecutingAssembly().Location)
    End Function

    ''' <summary>
    '''  バージョン取得
    ''' </summary>
    Public Function pGetAppVersion(ByVal bolOption As Boolean) As String
        ' bolOption is ignored; the version string has four dot-separated parts.
        Return System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString()
    End Function

    ''' <summary>
    '''  メッセージ表示/非表示（すぐに描画）
    ''' </summary>
    Public Sub pShowMessageLabel(ByVal frm As Form, ByVal lbl As Label, ByVal bolShow As Boolean, ByVal strMessage As String, ByVal intOption As Integer)
        lbl.Text = strMessage
        lbl.Visible = bolShow
        ' Refresh repaints at once, so the label appears even while the caller keeps the UI thread
        ' busy.
        frm.Refresh()
    End Sub

    ''' <summary>
    '''  コマンドボタン使用可/不可
    ''' </summary>
    Public Sub pEnabledCommandBoutton(ByVal frm As Form, ByVal bolEnabled As Boolean, ByVal bolOption1 As Boolean, ByVal bolOption2 As Boolean)
        ' Only direct children of the form are visited, so buttons inside panels or group boxes
        ' keep their state; both option flags are ignored.
        For Each ctl As Control In frm.Controls
            If TypeOf ctl Is Button Then ctl.Enabled = bolEnabled
        Next
    End Sub

    ''' <summary>
    '''  フォルダ選択ダイアログ（キャンセル時は""）
    ''' </summary>
    Public Function pOpenFolderDialog(ByVal strTitle As String, ByVal strFolder As String, ByVal bolOption As Boolean) As String
        Using dlg As New FolderBrowserDialog
            dlg.Description = strTitle
            dlg.SelectedPath = strFolder
            If dlg.ShowDialog() = DialogResult.OK Then Return dlg.SelectedPath
        End Using
        ' Reached on any dialog result but OK, so cancelling gives an empty string; Using disposes
        ' the dialog on both paths.
        Return ""
    End Function

    ''' <summary>
    '''  エクスプローラでフォルダを開く
    ''' </summary>
    Public Sub pOpenExploer(ByVal strPath As String)
        ' The path is wrapped in quotes so a folder name with spaces reaches explorer as one
        ' argument.
        Process.Start("explorer.exe", """" & strPath & """")
    End Sub

    ''' <summary>
    '''  フォームの共通設定の取得/保存（bolPosition：位置 Left, Top）
    ''' </summary>
    Public Sub pGetSaveFormSetting(ByVal eGetOrSave As eGetSave, ByVal frm As Form, ByVal bolOption1 As Boolean, ByVal bolOption2 As Boolean, ByVal bolPosition As Boolean,
                                   ByVal bolOption4 As Boolean, ByVal bolOption5 As Boolean, ByVal bolOption6 As Boolean, ByVal bolOption7 As Boolean)
        ' Settings are keyed by executable name, then by the form's Name as section, with Left and
        ' Top as keys.
        Dim strApp As String = pGetApp2RouteExecuteName()

        ' Only position is handled; with bolPosition False nothing is read or written, and the
        ' other flags are ignored.
        If Not bolPosition Then Exit Sub
        If eGetOrSave = eGetSave.eGet Then
            ' The current position is the default, so a first run leaves the form where it is; a
            ' stored value that is not numeric makes CInt throw.
            frm.Left = CInt(GetSetting(strApp, frm.Name, "Left", frm.Left.ToString))
            frm.Top = CInt(GetSetting(strApp, frm.Name, "Top", frm.Top.ToString))
        Else
            SaveSetting(strApp, frm.Name, "Left", frm.Left.ToString)
            SaveSetting(strApp, frm.Name, "Top", frm.Top.ToString)
        End If
    End Sub

End Module
