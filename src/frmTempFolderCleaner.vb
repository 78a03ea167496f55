' A Windows Forms tool that empties the user Temp folder and, as chosen by checkboxes, the
' machine-level Temp folder, the Internet cache folder and the recycle bin. Results for the two
' Temp folders go to Shift-JIS log files in the folder built from pGetPath2AppData and
' pGetApp2RouteName. A pass runs from CmdStartDel, or, when started with /S:AUTO, after a
' countdown driven by objTimer, after which the process ends. RunDelFile calls DelPathFiles, which
' recurses and calls DelFile per file; all three share the module counters, so PutDeleteLog must
' follow its DelPathFiles call before the next call resets them. Options are loaded from a
' key:value settings file on Load and written back on FormClosing.
Option Explicit On

Imports System.IO
Imports Microsoft.Win32
Imports System.Security.Principal
Imports System.Management

Public Class frmTempFolderCleaner
    ''' <summary>
    ''' Shown returns at once when this is True; the code in this form only ever assigns False.
    ''' </summary>
    Public mActiveForm As Boolean = False

    ''' <summary>
    ''' Double keeps the byte total from overflowing Integer. In PutDeleteLog, for example, 1234567 is logged
    ''' as "1,234,567 byte".
    ''' </summary>
    Dim mDeleteCount As Double = 0      '削除したファイル数
    ''' <summary>
    ''' Reset by each top-level DelPathFiles call and added to by DelFile, so these describe only
    ''' the latest folder pass when PutDeleteLog reads them.
    ''' </summary>
    Dim mDelFileSize As Double = 0      '削除したファイルサイズの合計
    Dim mDeleteErrCount As Double = 0   '削除に失敗した数 

    'Deleteログファイル名
    Private Const mFILE_USERTEMP_LOG As String = "aldafenTempFolderCleanLog(User).txt"
    ''' <summary>
    ''' PutDeleteLog writes the user and system logs, and CmdOpenLog_Click opens those same files.
    ''' </summary>
    Private Const mFILE_SYSTEMTEMP_LOG As String = "aldafenTempFolderCleanLog(System).txt"
    Private Const mFILE_INTERNETCACHE_LOG As String = "aldafenTempFolderCleanLog(InternetCache).txt"

    '処理開始時刻と削除処理実施時刻
    Dim datSt As DateTime = Now '開始時刻設定
    ''' <summary>
    ''' datSt is the start time PutDeleteLog logs; CmdStartDel_Click resets it, but the timer path
    ''' keeps the value set when the form was created. datNextTime is the moment objTimer counts
    ''' down to.
    ''' </summary>
    Dim datNextTime As DateTime = Now '削除処理実施時刻

    '処理開始まで
    Dim mIntSa As Integer = 0

    ''' <summary>
    ''' GetSaveSetting splits each settings line at the first of these and keeps it in the key, so
    ''' keys are compared as "NEXT_RUN_SECOND:" and so on.
    ''' </summary>
    Private Const mKEY_KUGI As String = ":"
    Private Const mMSG_START As String = "スタートアップ登録・自動実行の開始"
    Private Const mMSG_UNSTART As String = "スタートアップ解除・自動実行の中止"

    ''' <summary>
    ''' Selects the title, folder and log file in PutDeleteLog; any other value makes it write
    ''' nothing.
    ''' </summary>
    Enum eMode As Integer
        UserTemp = 1    'ユーザーTempフォルダ削除
        SystemTemp = 2  'システムTempフォルダ削除
    End Enum


#Region " cmd処理 "
    ''' <summary>
    ''' The pass runs on the UI thread, so the form does not repaint until RunDelFile returns; the
    ''' wait cursor covers that time.
    ''' </summary>
    Private Sub CmdStartDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdStartDel.Click
        Me.Cursor = Cursors.WaitCursor
        pEnabledCommandBoutton(Me, False, False, True)

        datSt = Now '開始時刻設定

        RunDelFile()

        pEnabledCommandBoutton(Me, True, False, True)
        Me.Cursor = Cursors.Default
        CmdStartDel.Focus()
    End Sub

    Private Sub CmdOpenTempFolder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdOpenTempFolder.Click
        Dim strPath As String = pGetPath2Temp()

        If strPath <> "" Then
            Process.Start(strPath)
        End If

        If Me.ChkDelSystempTempPath.Checked = True Then

            ' The label is filled from the machine TEMP variable in Load; an empty value is
            ' reported as missing read permission.
            If IsNull(Me.lblPathTempSystem.Text, True) = True Then
                MsgBox("システム共通Tempフォルダ取得に失敗しました." & vbCrLf _
                        & "参照権限が不足しているようです.", MsgBoxStyle.Critical, "確認")
            Else
                strPath = Me.lblPathTempSystem.Text
                Process.Start(strPath)
            End If

        End If

        If Me.ChkInternetChache.Checked = True Then
            strPath = pGetPath2InternetCache()
            Process.Start(strPath)
        End If

    End Sub

    Private Sub frmFileDel_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Form layout is saved first, then the option values through GetSaveSetting.
        pGetSaveFormSetting(eGetSave.eSave, Me, False, False, True, False, False, False)

        '２．設定保存
        Call GetSaveSetting(eGetSave.eSave)
    End Sub

    Private Sub frmFileDel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        mActiveForm = False

        ' Sizes the form to end just below the last checkbox: with caption 23, Top 150 and Height
        ' 17, the height is 23 + 150 + 34 = 207.
        Me.Height = SystemInformation.CaptionHeight + Me.ChkInternetChache.Top + (Me.ChkInternetChache.Height * 2)

        pGetSaveFormSetting(eGetSave.eGet, Me, False, False, True, False, False, False)

        Me.Show()
        Me.Focus()

        '１．スタートアップ登録チェック
        pRetVal = pChkStartUp()

        If pRetVal = eRetCode.Ok Then
            Me.CmdReg.Text = mMSG_UNSTART
        Else
            Me.CmdReg.Text = mMSG_START
        End If

        ' Wait times in seconds. The list must be filled before GetSaveSetting runs, so that a
        ' saved NEXT_RUN_SECOND replaces the default "10" chosen by SelectedIndex 1.
        With Me.CmbNum
            .Items.Add("05")
            .Items.Add("10")
            .Items.Add("20")
            .Items.Add("30")
            .Items.Add("45")
            .Items.Add("60")
            .Items.Add("90")

            .SelectedIndex = 1
        End With
        '---------------------------------------------------------------------------

        '２．設定読込
        Call GetSaveSetting(eGetSave.eGet)

        ' CmdStop sits over CmdOpenTempFolder and is shown only during the /S:AUTO countdown.
        Me.CmdStop.Visible = False
        Me.CmdStop.Top = Me.CmdOpenTempFolder.Top
        Me.CmdStop.Left = Me.CmdOpenTempFolder.Left

        '------------------------------------------------
        'システムTempパス取得
        Me.lblPathTempSystem.Text = Environment.GetEnvironmentVariable("TEMP", EnvironmentVariableTarget.Machine)
        '------------------------------------------------
    End Sub

    Private Sub frmFileDel_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If Me.mActiveForm = True Then Exit Sub

        Dim intWaitSecond As Integer = 0
        Dim strArgs() As String
        Dim i As Integer
        Dim bolFind As Boolean = False

        mActiveForm = False

        strArgs = System.Environment.GetCommandLineArgs

        ' Index 0 is the program path; the loop still checks it, and the match ignores case.
        For i = 0 To UBound(strArgs)
            If UCase(strArgs(i)) = "/S:AUTO" Then
                bolFind = True
                Exit For
            End If
        Next i

        If bolFind = True Then
            Me.objTimer.Enabled = True

            intWaitSecond = CInt(pIn2Numeric(Me.CmbNum.Text))

            ' Zero (what pIn2Numeric gives for the text) becomes 10 seconds, and values above 60
            ' are capped, so "90" waits 60.
            If intWaitSecond = 0 Then intWaitSecond = 10
            If intWaitSecond > 60 Then intWaitSecond = 60

            datNextTime = DateAdd("s", intWaitSecond, Now)

            ' With a 10-second wait, datNextTime is ten seconds ahead and the label first shows
            ' 10.
            mIntSa = CInt(DateDiff(DateInterval.Second, Now, datNextTime))
            Me.CmdStartDel.Text = "削除実行まで、     " & mIntSa.ToString & " 秒です...  "

            Me.CmdStop.Visible = True

            ' Keeps the countdown and CmdStop in front so the user can cancel before deletion
            ' starts.
            Me.TopMost = True

            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' The user log is always opened; the system log only when its checkbox is set, and a missing
    ''' system log is reported separately.
    ''' </summary>
    Private Sub CmdOpenLog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdOpenLog.Click
        Dim strPath As String = ""
        Dim strFile As String = ""

        strPath = pGetPath2AppData() & "\" & pGetApp2RouteName()
        pCreatePath(strPath)

        strFile = strPath & "\" & mFILE_USERTEMP_LOG

        If System.IO.File.Exists(strFile) = False Then
            MsgBox("ログファイルが存在しません.", MsgBoxStyle.Critical, "確認")
        Else
            Try
                Process.Start(strFile)
            Catch ex As Exception
                MsgBox("ログファイルを開けませんでした." & vbCrLf & " " & ex.Message _
                        & vbCrLf & "のエラーがありました.", MsgBoxStyle.Critical, "確認")
            End Try
        End If

        If Me.ChkDelSystempTempPath.Checked = True Then

            strFile = strPath & "\" & mFILE_SYSTEMTEMP_LOG

            If System.IO.File.Exists(strFile) = False Then
                MsgBox("システムTempフォルダ削除ログファイルが存在しません.", MsgBoxStyle.Critical, "確認")
                Exit Sub
            Else
                Try
                    Process.Start(strFile)
                Catch ex As Exception
                    MsgBox("ログファイルを開けませんでした." & vbCrLf & " " & ex.Message _
                            & vbCrLf & "のエラーがありました.", MsgBoxStyle.Critical, "確認")
                End Try
            End If

        End If

    End Sub

    Private Sub CmdReg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdReg.Click
        ' The button caption is the only record of registration state; it changes only when the
        ' register or remove call returns Ok, so a failure leaves the caption as it was.
        If CmdReg.Text = mMSG_START Then
            ' The startup entry passes /S:AUTO, so a run from startup uses the countdown in Shown.
            pRetVal = pCreateStatUp("/S:AUTO")

            If pRetVal = eRetCode.Ok Then
                CmdReg.Text = mMSG_UNSTART
            End If
        Else
            pRetVal = pDelStartUp()

            If pRetVal = eRetCode.Ok Then
                CmdReg.Text = mMSG_START
            End If
        End If
    End Sub

    Private Sub objTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles objTimer.Tick

        ' Remaining seconds are recomputed from the clock each tick rather than counted, so the
        ' timer interval does not affect when deletion starts.
        mIntSa = CInt(DateDiff(DateInterval.Second, Now, datNextTime))
        Me.CmdStartDel.Text = "削除実行まで、    " & mIntSa.ToString & " 秒です...  "

        If mIntSa <= 0 Then
            ' The timer is stopped first so DoEvents and RunDelFile cannot cause it to fire again.
            ' End then stops the process at once, so FormClosing and its settings save do not run
            ' on this path.
            Me.objTimer.Enabled = False
            Me.CmdStartDel.Text = "削除開始しました..."

            System.Windows.Forms.Application.DoEvents()

            RunDelFile()

            End

        End If

    End Sub

    ''' <summary>
    ''' Cancels the countdown only; the form stays open and the run button is left with an empty
    ''' caption.
    ''' </summary>
    Private Sub CmdStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdStop.Click
        objTimer.Enabled = False
        Me.CmdStop.Visible = False
        Me.CmdStartDel.Text = ""

        Me.TopMost = False

        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub CmdEnd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdEnd.Click

        Me.Close()

    End Sub

#End Region

#Region "処理"
    ''' <summary>
    ''' Each DelPathFiles call resets the counters, so each PutDeleteLog must come straight after
    ''' its own folder's DelPathFiles. The Internet cache pass and the recycle bin have no log
    ''' entry.
    ''' </summary>
    Private Sub RunDelFile()
        '２．Temp削除
        Dim strPath As String = pGetPath2Temp()
        Call DelPathFiles(strPath, False, False)
        Call PutDeleteLog(eMode.UserTemp)

        If Me.ChkDelSystempTempPath.Checked = True Then
            If IsNull(Me.lblPathTempSystem.Text, True) = False Then
                strPath = Me.lblPathTempSystem.Text
                Call DelPathFiles(strPath, False, False)
                Call PutDeleteLog(eMode.SystemTemp)

            End If
        End If

        If Me.ChkDelDustBox.Checked = True Then
            'ごみ箱を空にする
            pRetVal = pDelDustBox(Me.Handle)
        End If

        If Me.ChkInternetChache.Checked = True Then
            strPath = pGetPath2InternetCache()
            Call DelPathFiles(strPath, False, False)
        End If
        '-----------------------------------------------------------------------------------


    End Sub
    '指定フォルダ以下のファイル・フォルダを削除する
    Private Sub DelPathFiles(ByVal strPath As String, ByVal bolDelPath As Boolean, ByVal bolComeBack As Boolean)
        ' bolComeBack False marks a top-level call and clears the counters; recursive calls pass
        ' True so counts from subfolders add to the same totals.
        Dim strFile As String = ""
        Dim i As Integer

        If bolComeBack = False Then
            mDeleteCount = 0        '削除したファイル数
            mDelFileSize = 0        '削除したファイルサイズの合計
            mDeleteErrCount = 0     '削除に失敗した数
        End If

        'ファイル削除
        Try
            '指定フォルダ内のファイル一覧を取得する 
            Dim files As String() = System.IO.Directory.GetFiles(strPath)

            ' An empty folder gives UBound -1, so the loop does not run. A missing or unreadable
            ' folder makes GetFiles throw, which skips the file pass, but the subfolder pass below
            ' is still tried.
            For i = 0 To UBound(files)
                '一つずつファイル名を取り出す 
                strFile = files(i)

                Call DelFile(strFile)
            Next i
        Catch fex As Exception
        End Try

        'フォルダ削除
        Try
            For Each sfd As String In System.IO.Directory.GetDirectories(strPath)
                If (System.IO.File.GetAttributes(sfd) And System.IO.FileAttributes.Directory) = System.IO.FileAttributes.Directory Then

                    '再帰的にファイル削除
                    Call DelPathFiles(sfd, True, True)

                    Try
                        System.IO.Directory.Delete(sfd, True)
                    Catch ex As Exception
                    End Try
                Else

                    '指定フォルダ内のファイル一覧を取得する 
                    Dim files2 As String() = System.IO.Directory.GetFiles(sfd)

                    For i = 0 To UBound(files2)
                        '一つずつファイル名を取り出す 
                        strFile = files2(i)

                        Call DelFile(strFile)

                    Next i
                End If
            Next sfd

        Catch fex As Exception
        End Try
    End Sub
    '指定ファイルを削除する
    Private Function DelFile(ByVal strFile As String) As eRetCode
        ' Size is read before the delete because it cannot be read afterwards; if FileInfo fails,
        ' the file counts as 0 bytes.
        Dim dblFileSize As Double = 0

        If System.IO.File.Exists(strFile) = True Then
            Try
                Dim objFInfo As New System.IO.FileInfo(strFile)

                dblFileSize = objFInfo.Length
            Catch ex As Exception
            End Try
        End If

        Try
            ' File.Delete does not throw for a missing file, so the existence check decides the
            ' result. A file still present counts neither as deleted nor as an error; only a
            ' thrown exception raises mDeleteErrCount. On success the return value is left at the
            ' enum default, and callers here ignore it.
            System.IO.File.Delete(strFile)

            If System.IO.File.Exists(strFile) Then
                DelFile = eRetCode.failed
            Else
                mDeleteCount += 1
                mDelFileSize += dblFileSize
            End If
        Catch ex As Exception
            DelFile = eRetCode.failed
            mDeleteErrCount += 1

        End Try
    End Function
    '削除結果をログファイルに残す
    Private Sub PutDeleteLog(ByVal eMd As eMode)
        ' Writes one tab-separated line per pass: start date and time, end time only, deleted
        ' count, total bytes and error count. A header block is written only when the log file
        ' does not exist yet.
        Dim strPath As String = ""
        Dim strFile As String = ""
        Dim strData As String = ""
        Dim strTitle As String = ""
        Dim strFolderTempMode As String = ""

        strPath = pGetPath2AppData() & "\" & pGetApp2RouteName()
        pCreatePath(strPath)

        'ログファイル出力--------------------------------------------------------------------------
        '-----開始処理日、時間  -- 終了処理時間
        '-----削除ファイル数、削除ファイルサイズ、削除失敗数

        If eMd = eMode.UserTemp Then
            strTitle = "#ユーザーTempフォルダ削除ログ"
            strFolderTempMode = pGetPath2Temp()
            strFile = strPath & "\" & mFILE_USERTEMP_LOG
        ElseIf eMd = eMode.SystemTemp Then
            strTitle = "#システムTempフォルダ削除ログ"
            strFolderTempMode = Me.lblPathTempSystem.Text
            strFile = strPath & "\" & mFILE_SYSTEMTEMP_LOG
        Else
            Exit Sub
        End If

        '//内容
        strData = "Date:" & Format(datSt, "yyyy/MM/dd HH:mm:ss") & " ～ " & Format(Now, "HH:mm:ss")
        strData = strData & vbTab & "Delete Count:" & mDeleteCount.ToString
        strData = strData & vbTab & "Delete Size:" & Format(mDelFileSize, "#,##0") & " byte"
        strData = strData & vbTab & "DelError Count:" & mDeleteErrCount.ToString

        If Not System.IO.File.Exists(strFile) Then
            ' Append False creates the file for the header; Shift-JIS is needed for the Japanese
            ' title line.
            Using objWriter As StreamWriter = New StreamWriter(strFile, False, System.Text.Encoding.GetEncoding("Shift-JIS"))

                Try
                    objWriter.WriteLine("#-------------------------------")
                    objWriter.WriteLine("#TempFolder Cleaner")
                    objWriter.WriteLine("#Date:" & Format(Now, "yyyy/MM/dd HH:mm:ss"))
                    objWriter.WriteLine(strTitle)
                    objWriter.WriteLine("#Folder:" & strFolderTempMode)
                    objWriter.WriteLine("#-------------------------------")
                Catch ex1 As MissingMethodException
                Catch ex2 As Exception
                End Try
            End Using
        End If

        ' Append True adds the result line after the header or after earlier entries.
        Using objWriter As StreamWriter = New StreamWriter(strFile, True, System.Text.Encoding.GetEncoding("Shift-JIS"))

            Try
                objWriter.WriteLine(strData)

                objWriter.Close()

            Catch ex As Exception

            End Try

        End Using

    End Sub
#End Region

#Region " ユーザー設定項目 "
    'ユーザー設定項目を取得・保存する
    Private Sub GetSaveSetting(ByVal eGetSaveMode As eGetSave)
        ' The get branch reads obviLor.ini and sets the controls; the save branch deletes the file
        ' and writes it again from the current controls.
        Dim strBasePath As String = ""
        Dim intCnt As Integer = 0           '検索開始位置
        Dim strLine As String               '読み込み行データ
        Dim strKoumoku As String            '項目名、
        Dim strIniFile As String            '設定ファイル名
        Dim strValue As String = ""         '項目値
        Dim bolValue As Boolean = False

        strBasePath = pGetPath2AppData() & "\" & pGetApp2RouteName()
        pCreatePath(strBasePath)
        strIniFile = pAdd_PathFile(strBasePath, "obviLor.ini")
        '---------------------------------------------------------------------

        If eGetSaveMode = eGetSave.eGet Then
            '存在チェック
            If System.IO.File.Exists(strIniFile) Then
                'ＳｔｒｅａｍＲｅａｄｅｒを取得する
                Dim objReader As New System.IO.StreamReader(strIniFile)
                Try
                    'End of Stream(EOS)まで繰り返し
                    Do
                        '1行読み込み
                        strLine = objReader.ReadLine

                        ' ReadLine returns Nothing at end of stream, and VB treats Nothing as
                        ' equal to "", so the last read is skipped before Loop Until ends the
                        ' loop.
                        If strLine <> "" Then

                            'KEY_KUGIの位置を得る
                            intCnt = InStr(strLine, mKEY_KUGI)

                            If intCnt > 0 Then
                                ' "DELETE_DUSTBOX:True" has its first colon at 15, giving key
                                ' "DELETE_DUSTBOX:" and value "True". Header lines are ignored:
                                ' the dash lines have no colon, and "# File Make Date:" matches no
                                ' key.
                                strKoumoku = Mid(strLine, 1, intCnt)
                                strValue = Mid(strLine, intCnt + 1)

                                ' Anything other than "true" in any case is read as False.
                                If UCase(strValue) = "TRUE" Then
                                    bolValue = True
                                Else
                                    bolValue = False
                                End If

                                If strKoumoku = "NEXT_RUN_SECOND:" Then
                                    Me.CmbNum.Text = strValue
                                ElseIf strKoumoku = "DELETE_SYSTEM_TEMPPATH:" Then
                                    Me.ChkDelSystempTempPath.Checked = bolValue
                                ElseIf strKoumoku = "DELETE_DUSTBOX:" Then
                                    Me.ChkDelDustBox.Checked = bolValue
                                ElseIf strKoumoku = "DELETE_INTERNETCHACHE:" Then
                                    Me.ChkInternetChache.Checked = bolValue
                                End If
                            End If
                        End If

                    Loop Until strLine Is Nothing

                    '閉じる
                    objReader.Close()
                Catch ex As Exception
                End Try

            End If
        Else
            '存在チェック
            If System.IO.File.Exists(strIniFile) Then

                Try
                    'ファイル削除
                    System.IO.File.Delete(strIniFile)
                Catch ex As Exception
                End Try
                '存在（→削除失敗）場合、終了
                If System.IO.File.Exists(strIniFile) Then
                    ' If the old file cannot be deleted, nothing is written, and the earlier
                    ' settings stay as they were.
                    Exit Sub
                End If
            End If

            'ファイルが存在しない場合は、作成を行う
            Dim objWriter As New System.IO.StreamWriter(strIniFile)
            Try
                objWriter.WriteLine("------------------------------------------------------")
                objWriter.WriteLine("# File Make Date:" & Format(Now, "yyyy/MM/dd hh:mm:ss"))
                objWriter.WriteLine("------------------------------------------------------")
                ' CmbNum.Text is saved exactly as shown, including text that is not one of the
                ' listed choices.
                objWriter.Write("NEXT_RUN_SECOND:" & Me.CmbNum.Text & vbCrLf)
                objWriter.Write("DELETE_SYSTEM_TEMPPATH:" & Me.ChkDelSystempTempPath.Checked.ToString & vbCrLf)
                objWriter.Write("DELETE_DUSTBOX:" & Me.ChkDelDustBox.Checked.ToString & vbCrLf)
                objWriter.Write("DELETE_INTERNETCHACHE:" & Me.ChkInternetChache.Checked.ToString & vbCrLf)
                '閉じる
                objWriter.Close()
            Catch ex As Exception
            End Try

        End If

    End Sub
#End Region

End Class
