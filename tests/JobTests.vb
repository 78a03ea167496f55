''' <summary>
''' ../shared/JOBS.md のジョブを実際のフォームで確認する
''' </summary>
''' <remarks>プログラムは TEMP を空にするので、テストごとに作業フォルダを TEMP・AppData・カレントにする</remarks>
Public Class JobTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own scratch folder, because the 32-digit GUID in "N" format has
    ''' no hyphens.
    ''' </summary>
    Private ReadOnly mScratch As String = Path.Combine(Path.GetTempPath(), "obviLorTest" & Guid.NewGuid().ToString("N"))
    Private ReadOnly mTemp As String = Path.Combine(mScratch, "temp")
    Private ReadOnly mConfig As String = Path.Combine(mScratch, "config")
    ''' <summary>
    ''' The original TEMP, config root and working folder are captured here so Dispose can put them
    ''' back.
    ''' </summary>
    Private ReadOnly mOldTemp As String = Environment.GetEnvironmentVariable("TEMP")
    Private ReadOnly mOldConfig As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
    Private ReadOnly mOldDir As String = Environment.CurrentDirectory
    Private mForms As New List(Of frmTempFolderCleaner)

    Public Sub New()
        Directory.CreateDirectory(mTemp)
        Directory.CreateDirectory(mConfig)
        Environment.SetEnvironmentVariable("TEMP", mTemp)
        ' On Unix the ApplicationData folder resolves under XDG_CONFIG_HOME, so the ini and log
        ' files land in mConfig.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", mConfig)
        ' Shortcuts the program creates in the current folder end up inside mScratch.
        Environment.CurrentDirectory = mScratch
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Forms are disposed before the scratch folder is deleted, and the environment is restored
        ' first, so a later test starts from the real values.
        For Each frm In mForms
            frm.Dispose()
        Next
        Environment.CurrentDirectory = mOldDir
        Environment.SetEnvironmentVariable("TEMP", mOldTemp)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", mOldConfig)
        Directory.Delete(mScratch, True)
    End Sub

    Private Function mShowForm() As frmTempFolderCleaner
        Dim frm As New frmTempFolderCleaner()
        mForms.Add(frm)
        frm.Show()
        Return frm
    End Function

    Private Function mAppDataFile(ByVal strRoute As String, ByVal strFile As String) As String
        ' This builds the path mConfig\route\file, which is where ApplicationData files appear
        ' under this redirection.
        Return Path.Combine(mConfig, strRoute, strFile)
    End Function

    Private Function mReadLog(ByVal strFile As String) As String()
        ' The log is decoded as Shift-JIS, so the program must write it in that encoding for the
        ' asserted text to match.
        Return File.ReadAllLines(mAppDataFile(pGetApp2RouteName(), strFile), Text.Encoding.GetEncoding("Shift-JIS"))
    End Function

    <Fact>
    Public Sub DeleteNow_EmptiesTempAndLogsCountAndSize_HeaderOnlyOnce()
        ' Three files, sized 5 + 1000 + 2000 = 3005 bytes, are spread over nested folders; folders
        ' are not counted, so the log line expects Delete Count:3 and Delete Size:3,005 byte.
        File.WriteAllText(Path.Combine(mTemp, "a.txt"), "12345")
        Directory.CreateDirectory(Path.Combine(mTemp, "sub", "deep"))
        File.WriteAllBytes(Path.Combine(mTemp, "sub", "b.bin"), New Byte(999) {})
        File.WriteAllBytes(Path.Combine(mTemp, "sub", "deep", "c.bin"), New Byte(1999) {})

        Dim frm = mShowForm()
        frm.CmdStartDel.PerformClick()
        Assert.Empty(Directory.GetFileSystemEntries(mTemp))
        ' A second run on the now-empty TEMP must add a zero line without repeating the header.
        frm.CmdStartDel.PerformClick()

        Dim strLines = mReadLog("aldafenTempFolderCleanLog(User).txt")
        ' Six "#" lines over two runs show the header was written only once.
        Assert.Equal(6, strLines.Count(Function(s) s.StartsWith("#")))
        Assert.Contains("#Folder:" & mTemp, strLines)
        Dim strData = strLines.Where(Function(s) s.StartsWith("Date:")).ToArray()
        Assert.Equal(2, strData.Length)
        Assert.EndsWith(vbTab & "Delete Count:3" & vbTab & "Delete Size:3,005 byte" & vbTab & "DelError Count:0", strData(0))
        Assert.EndsWith(vbTab & "Delete Count:0" & vbTab & "Delete Size:0 byte" & vbTab & "DelError Count:0", strData(1))
    End Sub

    <Fact>
    Public Sub DeleteWithEveryOption_EmptiesSystemTempAndLogsIt()
        Dim strSystem = Path.Combine(mScratch, "systemtemp")
        Directory.CreateDirectory(Path.Combine(strSystem, "sub"))
        File.WriteAllText(Path.Combine(strSystem, "sub", "s.txt"), "1234567")

        Dim frm = mShowForm()
        frm.ChkDelSystempTempPath.Checked = True
        frm.ChkDelDustBox.Checked = True
        frm.ChkInternetChache.Checked = True
        ' Pointing the label at a scratch folder makes the system-temp option delete there instead
        ' of in the machine's real temp folder.
        frm.lblPathTempSystem.Text = strSystem
        frm.CmdStartDel.PerformClick()

        Assert.Empty(Directory.GetFileSystemEntries(strSystem))
        Dim strLines = mReadLog("aldafenTempFolderCleanLog(System).txt")
        Assert.Contains("#Folder:" & strSystem, strLines)
        Assert.Contains(vbTab & "Delete Count:1" & vbTab & "Delete Size:7 byte", strLines.Last())
        ' After the run, the start button is enabled again.
        Assert.True(frm.CmdStartDel.Enabled)
    End Sub

    <Fact>
    Public Sub Settings_SavedOnCloseAndRestoredByNewWindow()
        Dim frm = mShowForm()
        ' The interval list is fixed and defaults to "10".
        Assert.Equal({"05", "10", "20", "30", "45", "60", "90"}, frm.CmbNum.Items.Cast(Of String)())
        Assert.Equal("10", frm.CmbNum.Text)
        frm.ChkDelSystempTempPath.Checked = True
        frm.ChkDelDustBox.Checked = True
        frm.ChkInternetChache.Checked = True
        frm.CmbNum.Text = "30"
        ' 位置はレジストリ(Mono では ~/.mono/registry)に残るので、前回と違う値にする
        Dim objRandom As New Random()
        Dim objPoint As New Drawing.Point(100 + objRandom.Next(300), 80 + objRandom.Next(300))
        frm.Location = objPoint
        ' The settings are written when the window closes through CmdEnd.
        frm.CmdEnd.PerformClick()

        Dim strIni = File.ReadAllText(mAppDataFile(pGetApp2RouteName(), "obviLor.ini"))
        ' Each ini entry is written as KEY:value followed by CRLF.
        Assert.Contains("NEXT_RUN_SECOND:30" & vbCrLf, strIni)
        Dim frm2 = mShowForm()
        Assert.Equal("30", frm2.CmbNum.Text)
        Assert.True(frm2.ChkDelSystempTempPath.Checked)
        Assert.True(frm2.ChkDelDustBox.Checked)
        Assert.True(frm2.ChkInternetChache.Checked)
        Assert.Equal(objPoint, frm2.Location)
    End Sub

    <Fact>
    Public Sub SettingsFile_HeaderIgnored_ValueAnyCase_KeyExactCase()
        Directory.CreateDirectory(Path.Combine(mConfig, pGetApp2RouteName()))
        File.WriteAllLines(mAppDataFile(pGetApp2RouteName(), "obviLor.ini"), {
            "------------------------------------------------------",
            "# File Make Date:2026/01/01 10:00:00",
            "NEXT_RUN_SECOND:45",
            "DELETE_DUSTBOX:true",
            "DELETE_SYSTEM_TEMPPATH:yes",
            "delete_internetchache:True"})

        Dim frm = mShowForm()
        Assert.Equal("45", frm.CmbNum.Text)
        Assert.True(frm.ChkDelDustBox.Checked)
        Assert.False(frm.ChkDelSystempTempPath.Checked)
        Assert.False(frm.ChkInternetChache.Checked)
    End Sub

    <Fact>
    Public Sub CmdReg_CreatesStartupShortcutThenRemovesIt()
        ' The startup shortcut lands in the current folder, which is mScratch, and is named after
        ' the application.
        Dim strLink = Path.Combine(mScratch, pGetApp2RouteName() & ".lnk")
        Dim frm = mShowForm()
        Dim strStart = frm.CmdReg.Text

        frm.CmdReg.PerformClick()
        ' The shortcut file is read as text lines and must carry the /S:AUTO argument.
        Assert.Contains("/S:AUTO", File.ReadAllLines(strLink))
        Assert.NotEqual(strStart, frm.CmdReg.Text)
        ' A newly opened window shows the same caption, so the registered state comes from outside
        ' the form.
        Assert.Equal(frm.CmdReg.Text, mShowForm().CmdReg.Text)

        frm.CmdReg.PerformClick()
        ' A second click removes the shortcut and restores the original caption.
        Assert.False(File.Exists(strLink))
        Assert.Equal(strStart, frm.CmdReg.Text)
    End Sub

    <Fact>
    Public Sub AutoRun_CountsDownFromSettingsDeletesAndEnds()
        Directory.CreateDirectory(Path.Combine(mConfig, "obviLor"))
        File.WriteAllText(mAppDataFile("obviLor", "obviLor.ini"), "NEXT_RUN_SECOND:05" & vbCrLf)
        File.WriteAllText(Path.Combine(mTemp, "c.txt"), "abc")

        ' The program runs as a separate process under mono with /S:AUTO, with TEMP and the config
        ' root pointing into the scratch folder.
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "obviLor.exe") & """ /S:AUTO")
        psi.UseShellExecute = False
        psi.WorkingDirectory = mScratch
        psi.EnvironmentVariables("TEMP") = mTemp
        psi.EnvironmentVariables("XDG_CONFIG_HOME") = mConfig
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Dim objWatch = Stopwatch.StartNew()
        Using objProcess = Process.Start(psi)
            ' The process is killed after 60 seconds, and the HasExited assert then fails instead
            ' of leaving the test hanging.
            If Not objProcess.WaitForExit(60000) Then objProcess.Kill()
            objWatch.Stop()
            Assert.True(objProcess.HasExited)
        End Using

        ' 05 秒で実行する(設定を読まなければ既定の 10 秒)
        Assert.InRange(objWatch.Elapsed.TotalSeconds, 3, 8)
        Assert.Empty(Directory.GetFileSystemEntries(mTemp))
        Assert.Contains(vbTab & "Delete Count:1" & vbTab & "Delete Size:3 byte", mReadLog("aldafenTempFolderCleanLog(User).txt").Last())
    End Sub

    <Fact>
    Public Sub CmdStop_StopsCountdown()
        Dim frm = mShowForm()
        ' The countdown state is set directly, so CmdStop is tested without a real auto run.
        frm.objTimer.Enabled = True
        frm.CmdStop.Visible = True
        frm.CmdStop.PerformClick()

        Assert.False(frm.objTimer.Enabled)
        Assert.False(frm.CmdStop.Visible)
        Assert.Equal("", frm.CmdStartDel.Text)
    End Sub

    <Fact>
    Public Sub SendToShortcut_CreateCheckDelete()
        ' The suffix "_A" is added to the executable's name, and the shortcut is created in the
        ' current folder with "/X" as its argument.
        Assert.Equal(eRetCode.ok, pCreateApp2SendTo("_A", "/X"))
        Assert.Equal(eRetCode.ok, pChkApp2SendTo("_A"))
        ' With no suffix, the check looks for a different shortcut name and fails.
        Assert.Equal(eRetCode.failed, pChkApp2SendTo())
        Assert.Contains("/X", File.ReadAllLines(Path.Combine(mScratch, pGetApp2RouteExecuteName() & "_A.lnk")))

        Assert.Equal(eRetCode.ok, pDelApp2SendTo("_A"))
        Assert.Equal(eRetCode.failed, pChkApp2SendTo("_A"))
        ' Deleting a shortcut that is already gone still returns ok.
        Assert.Equal(eRetCode.ok, pDelApp2SendTo("_A"))
    End Sub
End Class
