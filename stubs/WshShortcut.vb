' Stand-in for the shortcut object of Windows Script Host's WScript.Shell COM server, which cannot
' be had here. Its file is this stand-in's own plain text form, not the Windows .lnk format: the
' first line holds TargetPath, the lines after it Description.
Public Class WshShortcut

    Private ReadOnly StrCls_PathLink As String

    Public Property TargetPath As String = ""
    Public Property Description As String = ""

    Friend Sub New(ByVal StrVal_PathLink As String)
        StrCls_PathLink = StrVal_PathLink
        If IO.File.Exists(StrCls_PathLink) Then
            Dim StrLoc_Lines() As String = IO.File.ReadAllLines(StrCls_PathLink)
            If StrLoc_Lines.Length > 0 Then
                TargetPath = StrLoc_Lines(0)
                Description = String.Join(Environment.NewLine, StrLoc_Lines.Skip(1))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes TargetPath and Description to the path the shortcut is bound to.
    ''' </summary>
    Public Sub Save()
        IO.File.WriteAllText(StrCls_PathLink, TargetPath & Environment.NewLine & Description)
    End Sub

End Class
