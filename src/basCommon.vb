''' <summary>
''' 共通で使う列挙・変数・関数
''' </summary>
''' <remarks></remarks>
Module basCommon
	''' <summary>
	''' 処理結果
	''' </summary>
	Public Enum eRetCode As Integer
		ok = 0
		failed = 1
	End Enum

	''' <summary>
	''' 設定の取得(eGet)・保存(eSave)
	''' </summary>
	Public Enum eGetSave As Integer
		eGet = 0
		eSave = 1
	End Enum

	''' <summary>
	''' 直前に呼んだ処理の結果
	''' </summary>
	Public pRetVal As eRetCode = eRetCode.failed

	'ごみ箱を空にする(確認・進捗・音なし)
	Private Declare Auto Function SHEmptyRecycleBin Lib "shell32.dll" (ByVal hWnd As IntPtr, _
			ByVal pszRootPath As String, ByVal dwFlags As Integer) As Integer
	Private Const mSHERB_NOCONFIRMATION_NOPROGRESSUI_NOSOUND As Integer = &H7

	''' <summary>
	''' フォルダとファイル名を結合する(フォルダが空ならファイル名のみ)
	''' </summary>
	Public Function pAdd_PathFile(ByVal strPath As String, ByVal strFile As String) As String
		' pIn2String turns Nothing, DBNull or "" into "", and Path.Combine with an empty first
		' part returns strFile as it is, so ("", "a.txt") gives "a.txt" while ("C:\x", "a.txt")
		' gives "C:\x\a.txt"; a rooted strFile replaces the folder.
		pAdd_PathFile = System.IO.Path.Combine(pIn2String(strPath, True, ""), strFile)
	End Function

	''' <summary>
	''' アプリケーション名
	''' </summary>
	Public Function pGetApp2RouteName() As String
		' mGetSaveValue also uses this name as the application key for every form setting it saves
		' or reads.
		pGetApp2RouteName = My.Application.Info.AssemblyName
	End Function

	''' <summary>
	''' 実行ファイル名
	''' </summary>
	Public Function pGetApp2RouteExecuteName() As String
		' Only the file name with its extension is returned, without the folder.
		pGetApp2RouteExecuteName = System.IO.Path.GetFileName(Application.ExecutablePath)
	End Function

	''' <summary>
	''' Nothing・DBNull(bolEmpty が True なら "" も)のとき True
	''' </summary>
	Public Function IsNull(ByVal objValue As Object, Optional ByVal bolEmpty As Boolean = False) As Boolean
		' OrElse stops before ToString, so ToString is never called on Nothing.
		If objValue Is Nothing OrElse IsDBNull(objValue) Then
			IsNull = True
		Else
			' With bolEmpty False an empty string counts as a value, and a string of spaces never
			' counts as null.
			IsNull = bolEmpty AndAlso objValue.ToString = ""
		End If
	End Function

	''' <summary>
	''' 値を文字列にする(IsNull のときは strDefault)
	''' </summary>
	Public Function pIn2String(ByVal objValue As Object, Optional ByVal bolEmpty As Boolean = False, _
			Optional ByVal strDefault As String = "") As String
		' For example, pIn2String(DBNull.Value, False, "x") gives "x", and pIn2String("", True,
		' "x") gives "x" too.
		If IsNull(objValue, bolEmpty) Then
			pIn2String = strDefault
		Else
			pIn2String = objValue.ToString
		End If
	End Function

	''' <summary>
	''' 値を数値にする(数値でないときは 0)
	''' </summary>
	Public Function pIn2Numeric(ByVal objValue As Object) As Double
		' Numeric strings such as "12.5" become 12.5, and anything IsNumeric rejects, such as
		' "abc", becomes 0, which callers cannot tell apart from a real zero.
		If IsNumeric(objValue) Then
			pIn2Numeric = CDbl(objValue)
		Else
			pIn2Numeric = 0
		End If
	End Function

	''' <summary>
	''' デスクトップのパス
	''' </summary>
	Public Function pGetPath2DeskTop() As String
		pGetPath2DeskTop = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
	End Function

	''' <summary>
	''' AppData のパス
	''' </summary>
	Public Function pGetPath2AppData() As String
		pGetPath2AppData = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
	End Function

	''' <summary>
	''' インターネットキャッシュのパス
	''' </summary>
	Public Function pGetPath2InternetCache() As String
		pGetPath2InternetCache = Environment.GetFolderPath(Environment.SpecialFolder.InternetCache)
	End Function

	''' <summary>
	''' ユーザーTempフォルダ(環境変数 TEMP、未設定なら "")
	''' </summary>
	Public Function pGetPath2Temp() As String
		' An unset TEMP and an empty TEMP both give "".
		pGetPath2Temp = pIn2String(Environment.GetEnvironmentVariable("TEMP"), True, "")
	End Function

	''' <summary>
	''' フォルダが無ければ作成する
	''' </summary>
	Public Sub pCreatePath(ByVal strPath As String)
		If Not System.IO.Directory.Exists(strPath) Then
			' Missing parent folders are created along the way.
			System.IO.Directory.CreateDirectory(strPath)
		End If
	End Sub

	''' <summary>
	''' フォーム上のボタンの使用可否を切り替える
	''' </summary>
	''' <param name="bolWaitCursor">True なら待機カーソルも切り替える</param>
	''' <param name="bolRefresh">True なら画面に反映させる(DoEvents)</param>
	Public Sub pEnabledCommandBoutton(ByVal frm As Form, ByVal bolEnabled As Boolean, _
			ByVal bolWaitCursor As Boolean, ByVal bolRefresh As Boolean)
		' Only the form's direct children are visited, so a button inside a panel or group box
		' keeps its state.
		For Each objCtl As Control In frm.Controls
			If TypeOf objCtl Is Button Then
				objCtl.Enabled = bolEnabled
			End If
		Next

		If bolWaitCursor Then
			' Disabling shows the wait cursor and enabling restores the default, so the usual
			' pattern is a call with False before long work and a call with True after it.
			If bolEnabled Then
				frm.Cursor = Cursors.Default
			Else
				frm.Cursor = Cursors.WaitCursor
			End If
		End If

		If bolRefresh Then
			' Pending window messages are handled here so the disabled buttons and the cursor are
			' drawn before the caller's work blocks the UI thread.
			Application.DoEvents()
		End If
	End Sub

	''' <summary>
	''' フォームの設定(サイズ・状態・位置・チェックボックス・コンボボックス・テキストボックス)を取得・保存する
	''' </summary>
	''' <remarks>保存されていない値はフォームのまま</remarks>
	Public Sub pGetSaveFormSetting(ByVal eMode As eGetSave, ByVal frm As Form, ByVal bolSize As Boolean, _
			ByVal bolWindowState As Boolean, ByVal bolLocation As Boolean, ByVal bolCheckBox As Boolean, _
			ByVal bolComboBox As Boolean, ByVal bolTextBox As Boolean)
		' One routine serves both modes: in eSave the current value is stored and assigned back
		' unchanged; in eGet the stored value wins, and the form's current value is the fallback.
		If bolSize Then
			frm.Width = CInt(mGetSaveValue(eMode, frm, "Width", frm.Width.ToString))
			frm.Height = CInt(mGetSaveValue(eMode, frm, "Height", frm.Height.ToString))
		End If
		If bolWindowState Then
			' WindowState is stored as its integer value and cast back to the enum.
			frm.WindowState = CType(CInt(mGetSaveValue(eMode, frm, "WindowState", CInt(frm.WindowState).ToString)), FormWindowState)
		End If
		If bolLocation Then
			frm.Top = CInt(mGetSaveValue(eMode, frm, "Top", frm.Top.ToString))
			frm.Left = CInt(mGetSaveValue(eMode, frm, "Left", frm.Left.ToString))
		End If

		' As with the buttons, only direct children of the form are saved or restored, each keyed
		' by its control name.
		For Each objCtl As Control In frm.Controls
			If bolCheckBox AndAlso TypeOf objCtl Is CheckBox Then
				' Check boxes are stored as "True" or "False" and read back through CBool, so a
				' stored string CBool cannot convert raises an exception.
				CType(objCtl, CheckBox).Checked = CBool(mGetSaveValue(eMode, frm, objCtl.Name, CType(objCtl, CheckBox).Checked.ToString))
			ElseIf (bolComboBox AndAlso TypeOf objCtl Is ComboBox) OrElse (bolTextBox AndAlso TypeOf objCtl Is TextBox) Then
				objCtl.Text = mGetSaveValue(eMode, frm, objCtl.Name, objCtl.Text)
			End If
		Next
	End Sub

	'保存して strValue を返す(eSave)、または保存値を返す(eGet、未保存なら strValue)
	Private Function mGetSaveValue(ByVal eMode As eGetSave, ByVal frm As Form, ByVal strKey As String, _
			ByVal strValue As String) As String
		' Values go to the VB settings store under the application name, with the form's name as
		' the section and strKey as the key.
		If eMode = eGetSave.eSave Then
			SaveSetting(pGetApp2RouteName(), frm.Name, strKey, strValue)
			mGetSaveValue = strValue
		Else
			' When nothing is stored yet, strValue is returned, so the control keeps its current
			' value.
			mGetSaveValue = GetSetting(pGetApp2RouteName(), frm.Name, strKey, strValue)
		End If
	End Function

	''' <summary>
	''' ごみ箱を空にする
	''' </summary>
	''' <returns>成功で ok、失敗・例外(shell32.dll が無いなど)で failed</returns>
	Public Function pDelDustBox(ByVal hWnd As IntPtr) As eRetCode
		' Starting from failed means an exception caught below leaves the result failed.
		pDelDustBox = eRetCode.failed
		Try
			' With a Nothing root path, the recycle bins of all drives are emptied, and only a
			' return of 0 counts as success.
			If SHEmptyRecycleBin(hWnd, Nothing, mSHERB_NOCONFIRMATION_NOPROGRESSUI_NOSOUND) = 0 Then
				pDelDustBox = eRetCode.ok
			End If
		Catch exErr As Exception
		End Try
	End Function
End Module
