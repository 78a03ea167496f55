' Stand-in for the Windows Script Host object "WScript.Shell", compiled into the exe only off
' Windows (see src/obviLor.vbproj), where there is no COM. CreateObject("WScript.Shell") finds
' this class by its ProgId. Only what basStartUp and basFileForm call is here: CreateShortcut,
' and on the shortcut Description, TargetPath, Arguments and Save. Save writes a plain text file
' (target, arguments, description, one a line) at the shortcut's path, not a Windows .lnk.
Imports System.Runtime.InteropServices

<ProgId("WScript.Shell")>
Public Class WScriptShell
    Public Function CreateShortcut(ByVal strPath As String) As WScriptShortcut
        Return New WScriptShortcut(strPath)
    End Function
End Class

Public Class WScriptShortcut
    Private ReadOnly mPath As String

    Public Property Description As String = ""
    Public Property TargetPath As String = ""
    Public Property Arguments As String = ""

    Public Sub New(ByVal strPath As String)
        mPath = strPath
    End Sub

    Public Sub Save()
        System.IO.File.WriteAllLines(mPath, New String() {TargetPath, Arguments, Description})
    End Sub
End Class
