' Copies every .jpg found under an input folder tree into one flat output folder, naming each copy
' with a yyyyMMddHHmmss timestamp, an underscore and the original file name. The two folder paths
' are restored from a Shift-JIS ini file on Load and written back on closing, and they can also be
' set by drag-drop or the browse buttons. cmdChange_Click validates both folders and then runs
' ChangeFileName, which writes progress to the labels and bar and its results to lstLog.
' mbolEvents blocks re-entry while a drop or a run is in progress. mbolStop is raised by cmdStop
' during the DoEvents calls in the copy loop and is checked after each file.
Option Explicit On

Public Class frmMainJPGymd

    ''' <summary>
    ''' Becomes True on the first Shown event and stays True after that.
    ''' </summary>
    Private mbolShown As Boolean = False
    ''' <summary>
    ''' Busy flag: the drop handlers and cmdChange_Click exit at once while it is True; it is set
    ''' for the length of a drop or a copy run and cleared at the end of each.
    ''' </summary>
    Private mbolEvents As Boolean = False
    ''' <summary>
    ''' Cleared before each run and set by cmdStop_Click; because the copy loop calls DoEvents for
    ''' every file, the click is handled mid-run and the loop leaves after the current file.
    ''' </summary>
    Private mbolStop As Boolean = False

    Private Sub frmMainJPGymd_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Save order mirrors the load order in frmMainJPGymd_Load, so both settings stores stay
        ' paired.
        pGetSaveFormSetting(eGetSave.eSave, Me, False, False, True, False, False, False, False)
        GetSaveFormSetting(eGetSave.eSave)
    End Sub

    Private Sub frmMainJPGymd_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        Call pGetSaveFormSetting(eGetSave.eGet, Me, False, False, True, False, False, False, False)
        GetSaveFormSetting(eGetSave.eGet)

        Me.Text = Me.Text & " ver : " & pGetAppVersion(False)

        lblMessage.Visible = False
        lblMessageStatus.Visible = False
        objProgressBar.Visible = False
        cmdStop.Visible = False

        ' Dropping also needs the DragEnter handlers to set the Copy effect; without that effect
        ' DragDrop never fires on the text boxes.
        Me.AllowDrop = True
        txtFolderIn.AllowDrop = True
        txtFolderOut.AllowDrop = True

    End Sub

    Private Sub frmMainJPGymd_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown
        If Not mbolShown Then
            mbolShown = True
        Else
        End If
    End Sub

    Private Sub txtFolderIn_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtFolderIn.DragDrop

        ' A second drop that arrives through the DoEvents at the end of this handler is ignored
        ' until the flag is cleared.
        If mbolEvents Then Exit Sub
        mbolEvents = True

        Dim files() As String = e.Data.GetData(DataFormats.FileDrop)
        Dim attrDropped As System.IO.FileAttributes
        Dim strMessage As String = ""

        pShowMessageLabel(Me, lblMessage, True, "フォルダの追加中です...", 3)

        ' Exactly one dropped path is accepted; the And mask isolates the Directory bit, so a
        ' folder that is also ReadOnly or Hidden still passes.
        If files.Count > 1 Then
            strMessage = "複数フォルダは追加できません."
            MessageBox.Show(Me, strMessage, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            attrDropped = System.IO.File.GetAttributes(files(0))
            If (attrDropped And System.IO.FileAttributes.Directory) = System.IO.FileAttributes.Directory Then
                txtFolderIn.Text = files(0)
            Else
                strMessage = "ファイルは追加できません."
                MessageBox.Show(Me, strMessage, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End If

        Me.Focus()
        pShowMessageLabel(Me, lblMessage, False, "処理中です...", 3)
        mbolEvents = False

        Application.DoEvents()

    End Sub

    Private Sub txtFolderIn_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtFolderIn.DragEnter

        ' Data that is not a file drop keeps the default effect of None, so the drop is refused.
        If Not e.Data.GetDataPresent(DataFormats.FileDrop) Then Exit Sub
        e.Effect = DragDropEffects.Copy

    End Sub

    ''' <summary>
    ''' Same steps as txtFolderIn_DragDrop, but the single dropped folder goes into the output box.
    ''' </summary>
    Private Sub txtFolderOut_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtFolderOut.DragDrop

        If mbolEvents Then Exit Sub
        mbolEvents = True


        Dim files() As String = e.Data.GetData(DataFormats.FileDrop)
        Dim attrDropped As System.IO.FileAttributes
        Dim strMessage As String = ""


        pShowMessageLabel(Me, lblMessage, True, "フォルダの追加中です...", 3)

        If files.Count > 1 Then
            strMessage = "複数フォルダは追加できません."
            MessageBox.Show(Me, strMessage, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            attrDropped = System.IO.File.GetAttributes(files(0))
            If (attrDropped And System.IO.FileAttributes.Directory) = System.IO.FileAttributes.Directory Then
                txtFolderOut.Text = files(0)
            Else
                strMessage = "ファイルは追加できません."
                MessageBox.Show(Me, strMessage, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End If

        Me.Focus()
        pShowMessageLabel(Me, lblMessage, False, "処理中です...", 3)
        mbolEvents = False

        Application.DoEvents()

    End Sub

    Private Sub txtFolderOut_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtFolderOut.DragEnter

        If Not e.Data.GetDataPresent(DataFormats.FileDrop) Then Exit Sub
        e.Effect = DragDropEffects.Copy

    End Sub

    Private Sub cmdChange_Click(sender As Object, e As System.EventArgs) Handles cmdChange.Click

        ' The busy flag is set only after every check passes, so a failed validation leaves it
        ' False.
        If mbolEvents Then Exit Sub

        Dim str As String = ""
        ' Trimmed and lowercased so the same-folder test ignores case: "C:\Pics" and "c:\pics "
        ' count as equal. These lowercased copies are also the paths passed to ChangeFileName and
        ' logged.
        Dim strIn As String = txtFolderIn.Text.Trim.ToLower
        Dim strOut As String = txtFolderOut.Text.Trim.ToLower

        ' The checks run in order and the first one that fails shows its message and jumps to
        ' PROC_EXIT.
        If strIn.Length = 0 Then
            str = "入力フォルダが未設定です."
            MessageBox.Show(Me, str, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            GoTo PROC_EXIT
        ElseIf strOut.Length = 0 Then
            str = "出力フォルダが未設定です."
            MessageBox.Show(Me, str, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            GoTo PROC_EXIT
        ElseIf strIn = strOut Then
            str = "入力/出力フォルダが同じです."
            MessageBox.Show(Me, str, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            GoTo PROC_EXIT
        ElseIf pChk_Folder(strIn) = eRetCode.failed Then
            str = "入力フォルダが存在しない."
            MessageBox.Show(Me, str, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            GoTo PROC_EXIT
        ElseIf pChk_Folder(strOut) = eRetCode.failed Then
            str = "出力フォルダが存在しない."
            MessageBox.Show(Me, str, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            GoTo PROC_EXIT
        End If


        ' Input must hold at least one .jpg at any depth; output must hold none at any depth.
        If ChkFolderIn() = eRetCode.failed Then
            GoTo PROC_EXIT
        End If
        If ChkFolderOut() = eRetCode.failed Then
            GoTo PROC_EXIT
        End If

        mbolEvents = True
        pShowMessageLabel(Me, lblMessage, True, "変更中です...", 3)
        pEnabledCommandBoutton(Me, False, False, True)
        mbolStop = False
        cmdStop.Visible = True
        cmdStop.Enabled = True
        Application.DoEvents()

        ' The result of ChangeFileName is not used; its problems show up in lstLog or in a message
        ' box.
        Call ChangeFileName(strIn, strOut)

' Reached both after a validation failure and after a run, so the buttons, labels and busy flag
' are always restored here.
PROC_EXIT:
        pShowMessageLabel(Me, lblMessage, False, "処理中です...", 3)
        pEnabledCommandBoutton(Me, True, False, True)
        cmdStop.Visible = False
        Application.DoEvents()
        mbolEvents = False


    End Sub

    Private Sub cmdStop_Click(sender As Object, e As System.EventArgs) Handles cmdStop.Click

        ' Only raises the flag; the copy loop reads it after finishing its current file.
        mbolStop = True
        Application.DoEvents()

    End Sub
    Private Sub cmdClose_Click(sender As Object, e As System.EventArgs) Handles cmdClose.Click
        Call Me.Close()
    End Sub

    Private Sub CmdRefIn_Click(sender As Object, e As System.EventArgs) Handles cmdRefIn.Click

        Dim strSelPath As String = ""
        strSelPath = txtFolderIn.Text

        ' An empty result leaves the text box unchanged.
        strSelPath = pOpenFolderDialog("フォルダを選択して下さい.", strSelPath, False)

        If strSelPath.Length = 0 Then
        Else
            txtFolderIn.Text = strSelPath
        End If

        txtFolderIn.Focus()

    End Sub

    Private Sub cmdRefOut_Click(sender As Object, e As System.EventArgs) Handles cmdRefOut.Click

        Dim strSelPath As String = ""
        strSelPath = txtFolderOut.Text

        strSelPath = pOpenFolderDialog("フォルダを選択して下さい.", strSelPath, False)

        If strSelPath.Length = 0 Then
        Else
            txtFolderOut.Text = strSelPath
        End If

        txtFolderOut.Focus()

    End Sub

    Private Sub cmdOpenIn_Click(sender As Object, e As System.EventArgs) Handles cmdOpenIn.Click

        ' A blank path opens nothing.
        If txtFolderIn.Text.Trim.Length = 0 Then
            Exit Sub
        Else
            Call pOpenExploer(txtFolderIn.Text)
        End If

    End Sub

    Private Sub cmdOpenOut_Click(sender As Object, e As System.EventArgs) Handles cmdOpenOut.Click

        If txtFolderOut.Text.Trim.Length = 0 Then
            Exit Sub
        Else
            Call pOpenExploer(txtFolderOut.Text)
        End If

    End Sub

    ''' <summary>
    ''' Returns failed, after showing a message, when the input folder fails pChk_Folder or no .jpg
    ''' exists anywhere beneath it.
    ''' </summary>
    Private Function ChkFolderIn() As eRetCode
        Dim eReturn As eRetCode = eRetCode.ok
        Dim strMessage As String = ""
        Dim strFolder As String = txtFolderIn.Text.Trim
        Dim fs() As String = Nothing


        pRetVal = pChk_Folder(strFolder)
        If pRetVal = eRetCode.failed Then
            strMessage = "入力フォルダが存在しない."
            GoTo PROC_EXIT
        End If

        fs = IO.Directory.GetFiles(strFolder, "*.jpg", IO.SearchOption.AllDirectories)
        If fs.Length = 0 Then
            strMessage = "入力フォルダにファイルが存在しません."
            GoTo PROC_EXIT
        End If

PROC_EXIT:
        If strMessage.Length = 0 Then
        Else
            MessageBox.Show(Me, strMessage, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            eReturn = eRetCode.failed
        End If

        Return eReturn

    End Function
    ''' <summary>
    ''' Inverse of ChkFolderIn for content: fails when the output folder fails pChk_Folder or
    ''' already holds any .jpg, even in a subfolder.
    ''' </summary>
    Private Function ChkFolderOut() As eRetCode
        Dim eReturn As eRetCode = eRetCode.ok
        Dim strMessage As String = ""
        Dim strFolder As String = txtFolderOut.Text.Trim
        Dim fs() As String = Nothing


        pRetVal = pChk_Folder(strFolder)
        If pRetVal = eRetCode.failed Then
            strMessage = "出力フォルダが存在しない."
            GoTo PROC_EXIT
        End If

        fs = IO.Directory.GetFiles(strFolder, "*.jpg", IO.SearchOption.AllDirectories)
        If fs.Length = 0 Then
        Else
            strMessage = "出力フォルダにファイルが存在します."
            strMessage &= vbCrLf & "出力フォルダは「空」にしてください."
            GoTo PROC_EXIT
        End If

PROC_EXIT:
        If strMessage.Length = 0 Then
        Else
            MessageBox.Show(Me, strMessage, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            eReturn = eRetCode.failed
        End If

        Return eReturn

    End Function

    ''' <summary>
    ''' Keeps the two folder paths in a Shift-JIS file named from pGetApp2RouteExecuteName, an
    ''' underscore and the form name with an ".ini" extension; eGet fills the text boxes and
    ''' anything else writes them.
    ''' </summary>
    Private Sub GetSaveFormSetting(ByVal eGetOrSave As eGetSave)

        Dim pathEtc As String = ""
        Dim strFile As String = ""
        Dim strLine As String = ""
        Dim iPointInStr As Integer = 0
        Dim strGetHead As String = ""
        Dim strVal As String = ""

        pathEtc = pGetPath2GalratecAppSettingExeRoute()
        strFile = pAdd_PathFile(pathEtc, pGetApp2RouteExecuteName() & "_" & Me.Name & ".ini")

        If eGetOrSave = eGetSave.eGet Then
            ' With no file the text boxes keep their designer values.
            If Not IO.File.Exists(strFile) Then GoTo PROC_EXIT
            Dim reader As IO.StreamReader = New IO.StreamReader(strFile, System.Text.Encoding.GetEncoding("Shift-JIS"))

            Try
                Do

                    strLine = reader.ReadLine()

                    ' ReadLine returns Nothing at end of file, and in VB Nothing = "" is True, so
                    ' that last read lands here harmlessly before Loop Until ends the loop.
                    If strLine = "" Then
                    Else

                        ' The split is at the first colon and the key keeps it:
                        ' "FOLDER_IN:C:\photos" gives key "FOLDER_IN:" and value "C:\photos", so
                        ' colons later in the value are kept. The dash and date header lines match
                        ' no key and are skipped.
                        iPointInStr = InStr(strLine, ":")

                        If iPointInStr > 0 Then
                            strGetHead = Mid(strLine, 1, iPointInStr)
                            strVal = Mid(strLine, iPointInStr + 1)
                            Select Case strGetHead
                                Case "FOLDER_IN:"
                                    txtFolderIn.Text = strVal

                                Case "FOLDER_OUT:"
                                    txtFolderOut.Text = strVal

                                Case Else

                            End Select
                        End If

                    End If

                Loop Until strLine Is Nothing

                reader.Close()
            Catch ex As Exception
            End Try
        Else
            ' The old file is deleted first; if it still exists after the attempt, nothing is
            ' written.
            If IO.File.Exists(strFile) Then
                Try
                    IO.File.Delete(strFile)
                Catch ex As Exception
                End Try
                If IO.File.Exists(strFile) Then GoTo PROC_EXIT
            End If

            Dim writer As IO.StreamWriter = New IO.StreamWriter(strFile, False, System.Text.Encoding.GetEncoding("Shift-JIS"))

            Try

                writer.WriteLine("------------------------------------------------------")
                ' The date header is for reading only; the loader skips it.
                writer.WriteLine("# File Make Date:" & Format(Now, "yyyy/MM/dd HH:mm:ss"))
                writer.WriteLine("------------------------------------------------------")

                ' These keys must match the Case labels in the load branch, colon included.
                writer.WriteLine("FOLDER_IN:" & txtFolderIn.Text.Trim)
                writer.WriteLine("FOLDER_OUT:" & txtFolderOut.Text.Trim)

                writer.Close()

            Catch ex As Exception

            End Try
        End If


PROC_EXIT:

    End Sub

    ''' <summary>
    ''' Returns ok when the loop ends, including a stop by the user; returns failed when no .jpg is
    ''' found (the GoTo skips the ok assignment) or when an exception aborts the run.
    ''' </summary>
    Private Function ChangeFileName(ByVal strIn As String, ByVal strOut As String) As eRetCode

        Dim eReturn As eRetCode = eRetCode.failed

        Dim fs() As String = Nothing
        Dim strFileIn As String = ""
        Dim strFileInOnly As String = ""
        Dim strFileOut As String = ""
        Dim strMessage As String = ""


        Dim infJPGAnchor As pinfJPG = Nothing


        Dim intNumofPicture As Long = 0
        Dim strRename As String = ""

        Dim DateStart As Date = Now
        Dim DateEnd As Date = Now


        lstLog.Items.Add("開始         : " & DateStart.ToString("yyyy/MM/dd HH:mm:ss"))
        lstLog.Items.Add("")
        lstLog.Items.Add("入力フォルダ : " & strIn)
        lstLog.Items.Add("出力フォルダ : " & strOut)
        lstLog.Items.Add("")

        Try
            lblNum.Text = ""

            pShowMessageLabel(Me, lblMessage, True, "入力フォルダ.ファイル取得中です...", 3)
            ' The search is recursive, but every copy lands directly in strOut, so files from
            ' different subfolders share one namespace. The "*.jpg" pattern is case-insensitive on
            ' Windows.
            fs = IO.Directory.GetFiles(strIn, "*.jpg", IO.SearchOption.AllDirectories)

            If fs.Length = 0 Then
                GoTo PROC_TRY_EXIT
            End If


            pShowMessageLabel(Me, lblMessage, True, "ファイル複写中です...", 3)

            lblMessageStatus.Text = ""
            lblMessageStatus.Visible = True

            objProgressBar.Minimum = 0
            ' Maximum is one more than the count and Value is set to the index before each file,
            ' so with 3 files the bar shows 0, 1, 2 of 4 and never fills.
            objProgressBar.Maximum = fs.Length + 1
            objProgressBar.Visible = True
            lblNum.Text = fs.Length.ToString("#,##0")

            Application.DoEvents()
            lstLog.Items.Add("ファイル数   : " & fs.Length.ToString("#,##0"))


            For intNumofPicture = 0 To fs.Length - 1
                lblMessageStatus.Text = fs(intNumofPicture)
                objProgressBar.Value = intNumofPicture
                Application.DoEvents()

                strFileIn = fs(intNumofPicture)
                strFileInOnly = pGetFilePathName2FileNameNet(strFileIn)

                ' A file whose information cannot be read is logged and skipped, and the run goes
                ' on.
                pRetVal = pJPGGetInfoALL(strFileIn, infJPGAnchor, False)
                If pRetVal = eRetCode.failed Then
                    lstLog.Items.Add("ファイル情報取得NG : " & strFileIn)
                    GoTo PROC_NEXT
                End If

                ' Year 0001 is DateTime's default value, so an unset datPhoto falls back to
                ' infF.DateWrite. For example, datPhoto 2021-05-03 14:07:09 and file "IMG_1.jpg"
                ' give "20210503140709_IMG_1.jpg".
                If infJPGAnchor.datPhoto.ToString("yyyy") = "0001" Then
                    strRename = infJPGAnchor.infF.DateWrite.ToString("yyyyMMddHHmmss")
                Else
                    strRename = infJPGAnchor.datPhoto.ToString("yyyyMMddHHmmss")
                End If

                strFileOut = pAdd_PathFileNet(strOut, strRename & "_" & strFileInOnly)
                ' Two sources with the same name and timestamp map to one target; the second is
                ' logged as already existing and is not copied, and no existing file is
                ' overwritten.
                pRetVal = pChk_File(strFileOut)
                If pRetVal = eRetCode.ok Then
                    lstLog.Items.Add("同一ファイルが存在 : " & strFileIn)
                    GoTo PROC_NEXT
                Else
                    pFileCopy(strFileIn, strFileOut)
                End If

PROC_NEXT:
                ' Checked after every file, skipped ones included, so a stop takes effect within
                ' one file.
                If mbolStop Then Exit For

            Next

            eReturn = eRetCode.ok

PROC_TRY_EXIT:
        Catch ex As Exception
            strMessage = "ChangeFileName.でエラーがありました."
            strMessage &= vbCrLf & " " & ex.Message
            strMessage &= vbCrLf & "のエラーがありました."
            MessageBox.Show(Me, strMessage, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        lblMessageStatus.Text = ""
        lblMessageStatus.Visible = False
        objProgressBar.Visible = False
        ' Shows the number of files found, not the number copied.
        lblNum.Text = fs.Length.ToString("#,##0")
        Application.DoEvents()

        ' A stopped run gets no end time or duration lines in the log.
        If mbolStop Then
        Else
            DateEnd = Now
            lstLog.Items.Add("")
            lstLog.Items.Add("終了         : " & DateEnd.ToString("yyyy/MM/dd HH:mm:ss"))

            ' DateDiff with Minute counts minute boundaries crossed, so a run from 10:59:50 to
            ' 11:00:05 reports 1 minute and one from 11:00:01 to 11:00:59 reports 0.
            lstLog.Items.Add("処理時間     : " & DateDiff(DateInterval.Minute, DateStart, DateEnd) & " 分")
        End If

        Return eReturn

    End Function

End Class
