' Stand-in for Windows Script Host's WScript.Shell COM server, which cannot be had here: there is
' no COM, and CreateObject("WScript.Shell") makes this class through its ProgId. It holds only the
' member FileFolder.ShortCut calls. The shortcuts it writes are this stand-in's own plain text
' form (see WshShortcut), not the Windows .lnk format.
Imports System.Runtime.InteropServices

<ProgId("WScript.Shell")>
Public Class WshShell

    ''' <summary>
    ''' A shortcut bound to StrVal_PathLink; when that file exists, it holds what is stored there.
    ''' Nothing is written until its Save.
    ''' </summary>
    Public Function CreateShortcut(ByVal StrVal_PathLink As String) As WshShortcut
        Return New WshShortcut(StrVal_PathLink)
    End Function

End Class
