' Checks for, deletes and creates a .lnk shortcut to the running executable in the current user's
' Startup folder, so the program starts at logon. Each function builds the same path from the
' Startup folder, pGetApp2RouteName and ".lnk", so all three address one shortcut. Results are
' returned as eRetCode values.
Imports System.Windows.Forms

''' <summary>
''' スタートアップ操作関連 2016/09/24作成
''' </summary>
''' <remarks></remarks>
Module basStartUp
	''' <summary>
	''' スタートアップにショートカットがあるか?
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function pChkStartUp() As eRetCode
		Dim strChkFile As String

		strChkFile = pAdd_PathFile( _
			System.Environment.GetFolderPath(System.Environment.SpecialFolder.Startup), _
										 pGetApp2RouteName() & ".lnk")

		' ok means the shortcut exists and failed means it does not. Neither value signals an
		' error.
		If System.IO.File.Exists(strChkFile) Then
			pChkStartUp = eRetCode.ok
		Else
			pChkStartUp = eRetCode.failed
		End If
	End Function

	''' <summary>
	''' スタートアップのショートカットを削除する
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function pDelStartUp() As eRetCode
		Dim strChkFile As String

		strChkFile = pAdd_PathFile( _
			System.Environment.GetFolderPath(System.Environment.SpecialFolder.Startup), _
										 pGetApp2RouteName() & ".lnk")

		' An absent shortcut returns ok. Only a delete that throws returns failed.
		If System.IO.File.Exists(strChkFile) Then
			Try
				System.IO.File.Delete(strChkFile)
				pDelStartUp = eRetCode.ok
			Catch exErr As Exception
				pDelStartUp = eRetCode.failed
			End Try
		Else
			pDelStartUp = eRetCode.ok
		End If
	End Function

	''' <summary>
	''' スタートアップにショートカットを登録
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function pCreateStatUp(Optional ByVal strCommand As String = "") As eRetCode
		Dim eRet As eRetCode = eRetCode.failed

		Dim strShortCutFolder As String = ""
		Dim strExeFileName As String = ""
		Dim strShortFileName As String = ""

		strShortCutFolder = Environment.GetFolderPath(System.Environment.SpecialFolder.Startup)
		strExeFileName = Application.ExecutablePath
		strShortFileName = pAdd_PathFile(strShortCutFolder, pGetApp2RouteName() & ".lnk")
		Try
			' Save overwrites any existing shortcut, so calling this again re-registers it.
			' Arguments is assigned even when strCommand is empty, unlike the SendTo variant.
			With CreateObject("WScript.Shell").CreateShortcut(strShortFileName)
				.Description = pGetApp2RouteName()
				.TargetPath = strExeFileName
				.Arguments = strCommand

				.Save()
			End With

			eRet = eRetCode.ok
		Catch exErr As Exception
			MsgBox("スタートアップ登録に失敗しました." & vbCrLf + " " + exErr.Message + vbCrLf + "のエラーがありました.", _
				   MsgBoxStyle.Critical, "確認")
		End Try

		pCreateStatUp = eRet
	End Function
End Module
