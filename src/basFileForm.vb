' Shows Windows Forms dialogs for picking a file or a folder, and creates, checks for or deletes a
' .lnk shortcut to the running executable in the user's SendTo folder. Both dialog functions
' return the chosen path, or an empty string when the user cancels. The three SendTo functions
' build the shortcut path the same way: the SendTo folder, then pGetApp2RouteExecuteName, the
' optional suffix strLinkAdd and ".lnk". Create, check and delete therefore refer to the same
' shortcut only when given the same suffix. Outcomes are reported as eRetCode values rather than
' exceptions.
Imports System.Windows.Forms

''' <summary>
''' フォームで使っているファイルおよび関数 2016/09/24作成
''' </summary>
''' <remarks></remarks>
Module basFileForm
	Private mRetVal As eRetCode = eRetCode.failed

	''' <summary>
	''' ファイルオープンダイアログ表示
	''' </summary>
	''' <returns>選択したファイルのアドレス</returns>
	''' <remarks></remarks>
	Public Function pOpenFileDialog(Optional ByVal strFileDefault As String = "", _
			Optional strFileExtend As String = "") As String
		Dim ofdDialog As New OpenFileDialog()

		' The result stays empty unless the user confirms with OK.
		pOpenFileDialog = ""

		' The default file name is applied only when pIn2String gives a non-empty value for it.
		If pIn2String(strFileDefault, False, "") <> "" Then
			ofdDialog.FileName = strFileDefault
		End If

		ofdDialog.InitialDirectory = pGetPath2DeskTop()
		' With no extension every file is listed. For example, strFileExtend "csv" gives the
		' filter "指定の拡張子(*.csv)|*.csv", so the extension is expected without a leading dot.
		If strFileExtend = "" Then
			ofdDialog.Filter = _
				"すべてのファイル(*.*)|*.*"
		Else
			ofdDialog.Filter = _
				"指定の拡張子(*." & strFileExtend & ")|*." & strFileExtend
		End If
		ofdDialog.FilterIndex = 2
		ofdDialog.Title = "ファイルを選択してください"
		' RestoreDirectory puts the process current directory back after the dialog closes. The
		' two Check settings make the dialog reject names that are not on disk, so a returned path
		' names an existing file.
		ofdDialog.RestoreDirectory = True
		ofdDialog.CheckFileExists = True
		ofdDialog.CheckPathExists = True

		If ofdDialog.ShowDialog() = DialogResult.OK Then
			pOpenFileDialog = ofdDialog.FileName
		End If
		ofdDialog = Nothing
	End Function

	''' <summary>
	''' フォルダ選択ダイアログ表示
	''' </summary>
	''' <param name="strTitle">タイトル(初期値：フォルダを選択して下さい.)</param>
	''' <param name="strDefPath">初期表示パス(省略可)</param>
	''' <param name="bolNewFolder">デフォルト[false] ボタンを表示する(true)、しない(false)</param>
	''' <returns>選択されたパスを返す（「Cancel」で空白を返す）</returns>
	Public Function pOpenFolderDialog(Optional ByVal strTitle As String = "フォルダを選択して下さい.", _
					Optional ByVal strDefPath As String = "", Optional ByVal bolNewFolder As Boolean = False) As String
		Dim strBuf As String = ""
		Dim fbdDir As New FolderBrowserDialog

		fbdDir.Description = strTitle	'説明

		' An empty strDefPath leaves the starting location to the dialog itself.
		fbdDir.SelectedPath = strDefPath    'デフォルトディレクトリ

		fbdDir.ShowNewFolderButton = bolNewFolder	'「新しいフォルダーの作成」ボタン

		' On cancel strBuf keeps its empty value, which is what callers receive.
		If fbdDir.ShowDialog() = DialogResult.OK Then
			strBuf = fbdDir.SelectedPath			'選択したフォルダを取得
		End If
		fbdDir.Dispose()
		pOpenFolderDialog = strBuf			' 値を返す
	End Function

	''' <summary>
	''' SendTo にこの実行ファイルのショートカットを作成する
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function pCreateApp2SendTo(Optional ByVal strLinkAdd As String = "", _
			Optional ByVal strCommand As String = "") As eRetCode
		Dim eRet As eRetCode = eRetCode.failed
		Dim strShortCutFolder As String = ""
		Dim strExeFileName As String = ""
		Dim strShortFileName As String = ""

		strShortCutFolder = Environment.GetFolderPath( _
							Environment.SpecialFolder.SendTo)
		strExeFileName = Application.ExecutablePath
		' The default name is pGetApp2RouteExecuteName & ".lnk". With strLinkAdd "_b" it becomes
		' that name & "_b.lnk", so several shortcuts with different arguments can sit side by
		' side.
		strShortFileName = pAdd_PathFile(strShortCutFolder, pGetApp2RouteExecuteName() & ".lnk")

		If Not IsNull(strLinkAdd, True) Then 'strLinkAdd が指定された場合
			strShortFileName = pAdd_PathFile(strShortCutFolder, _
				pGetApp2RouteExecuteName() & strLinkAdd & ".lnk")
		End If
		Try
			' WScript.Shell is created late-bound through COM. CreateShortcut only builds the
			' shortcut object in memory, and nothing reaches disk until Save, which replaces any
			' shortcut of the same name.
			With CreateObject("WScript.Shell").CreateShortcut(strShortFileName)
				.Description = pGetApp2RouteExecuteName()
				.TargetPath = strExeFileName

				' When strCommand is empty, Arguments is not assigned at all.
				If Not IsNull(strCommand, True) Then 'strCommand が指定された場合
					.Arguments = strCommand
				End If

				.Save()
			End With
			eRet = eRetCode.ok
		Catch exErr As Exception
			MsgBox("スタートアップ登録に失敗しました." & vbCrLf + " " + exErr.Message + vbCrLf + "のエラーがありました.", _
				   MsgBoxStyle.Critical, "確認")
		End Try

		pCreateApp2SendTo = eRet
	End Function

	''' <summary>
	''' SendTo からこの実行ファイルのショートカットを削除する
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function pDelApp2SendTo(Optional ByVal strLinkAdd As String = "") As eRetCode
		Dim strShortCutFolder As String = ""
		Dim strShortFileName As String = ""

		strShortCutFolder = Environment.GetFolderPath( _
							Environment.SpecialFolder.SendTo)
		strShortFileName = pAdd_PathFile(strShortCutFolder, pGetApp2RouteExecuteName() & ".lnk")
		If Not IsNull(strLinkAdd, True) Then 'strLinkAdd が指定された場合
			strShortFileName = pAdd_PathFile(strShortCutFolder, _
				pGetApp2RouteExecuteName() & strLinkAdd & ".lnk")
		End If

		' A shortcut that is already absent counts as success, so repeated calls are harmless.
		' Only a File.Delete that throws returns failed.
		If System.IO.File.Exists(strShortFileName) Then
			Try
				System.IO.File.Delete(strShortFileName)
				pDelApp2SendTo = eRetCode.ok
			Catch exErr As Exception
				pDelApp2SendTo = eRetCode.failed
			End Try
		Else
			pDelApp2SendTo = eRetCode.ok
		End If
	End Function

	''' <summary>
	''' SendTo にショートカットがあるか?
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function pChkApp2SendTo(Optional ByVal strLinkAdd As String = "") As eRetCode
		Dim strShortCutFolder As String = ""
		Dim strShortFileName As String = ""

		strShortCutFolder = Environment.GetFolderPath( _
							Environment.SpecialFolder.SendTo)
		strShortFileName = pAdd_PathFile(strShortCutFolder, pGetApp2RouteExecuteName() & ".lnk")
		If Not IsNull(strLinkAdd, True) Then 'strLinkAdd が指定された場合
			strShortFileName = pAdd_PathFile(strShortCutFolder, _
				pGetApp2RouteExecuteName() & strLinkAdd & ".lnk")
		End If

		' Here failed just means "not present", not an error.
		If System.IO.File.Exists(strShortFileName) Then
			pChkApp2SendTo = eRetCode.ok
		Else
			pChkApp2SendTo = eRetCode.failed
		End If
	End Function

End Module
