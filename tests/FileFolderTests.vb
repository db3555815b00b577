Imports System.IO

Public Class FileFolderTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates a new instance for each test, so every test gets its own empty folder, made by
    ''' the constructor and deleted by Dispose.
    ''' </summary>
    Private ReadOnly StrPrv_Dir As String = Path.Combine(Path.GetTempPath(), "NetWorkComputerTreeViewTests_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(StrPrv_Dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' A recursive delete is needed because the tests leave files and subfolders behind.
        Directory.Delete(StrPrv_Dir, True)
    End Sub

    <Fact>
    Public Sub ShortCut_CreateWritesAShortcut_ThatFileReadsBack()
        Dim StrLoc_Link As String = Path.Combine(StrPrv_Dir, "Tool.lnk")
        Dim StrLoc_Target As String = Path.Combine(StrPrv_Dir, "app.exe")
        Using Cls_Writer As New FileFolder.ShortCut
            ' The indexer arguments are the target path and the name, and the assigned value is
            ' the shortcut file path; the file exists once the Using block ends.
            Cls_Writer.Create(StrLoc_Target, "Tool") = StrLoc_Link
        End Using
        Assert.True(File.Exists(StrLoc_Link))
        Using Cls_Reader As New FileFolder.ShortCut
            ' Assigning File reads the shortcut back; FullPath gives its target and Name gives the
            ' name it was created with.
            Cls_Reader.File = StrLoc_Link
            Assert.Equal(StrLoc_Link, Cls_Reader.File)
            Assert.Equal(StrLoc_Target, Cls_Reader.FullPath())
            Assert.Equal("Tool", Cls_Reader.Name())
        End Using
    End Sub

    <Fact>
    Public Sub ShortCut_MissingFileReadsBackEmpty()
        Using Cls_Reader As New FileFolder.ShortCut
            Cls_Reader.File = Path.Combine(StrPrv_Dir, "missing.lnk")
            ' For a file that does not exist, File reads back "" rather than the path that was
            ' assigned.
            Assert.Equal("", Cls_Reader.File)
            Assert.Equal("", Cls_Reader.FullPath())
        End Using
    End Sub

    <Fact>
    Public Sub File_ListsTheFolderFilesOnly()
        ' Five bytes, so Size can be checked against 5.
        File.WriteAllText(Path.Combine(StrPrv_Dir, "report.txt"), "12345")
        File.WriteAllText(Path.Combine(StrPrv_Dir, "README"), "")
        Directory.CreateDirectory(Path.Combine(StrPrv_Dir, "sub"))
        File.WriteAllText(Path.Combine(StrPrv_Dir, "sub", "inner.txt"), "")
        ' Count covers only files directly in the folder: the subfolder "sub" and the inner.txt
        ' inside it are left out, giving 2.
        Using Cls_File As New FileFolder.File
            Cls_File.Path = StrPrv_Dir
            Assert.Equal(2, Cls_File.Count)
            ' No listing order is assumed, so each file's index is found with IndexOf.
            Dim StrLoc_Names As String() = {Cls_File.Name(0), Cls_File.Name(1)}
            Dim IntLoc_Report As Integer = Array.IndexOf(StrLoc_Names, "report.txt")
            Dim IntLoc_Readme As Integer = Array.IndexOf(StrLoc_Names, "README")
            Assert.True(IntLoc_Report >= 0 AndAlso IntLoc_Readme >= 0)
            Assert.Equal(Path.Combine(StrPrv_Dir, "report.txt"), Cls_File.FullPath(IntLoc_Report))
            Assert.Equal(5L, Cls_File.Size(IntLoc_Report))
            ' Extension comes without the dot, and a file with no extension gives "".
            Assert.Equal("txt", Cls_File.Extension(IntLoc_Report))
            Assert.Equal("", Cls_File.Extension(IntLoc_Readme))

            ' Out-of-range indexes do not throw: Name and FullPath give Nothing, Extension gives
            ' "", and Size gives 0, as index 2 and index -1 show.
            Assert.Null(Cls_File.Name(2))
            Assert.Null(Cls_File.FullPath(2))
            Assert.Equal("", Cls_File.Extension(2))
            Assert.Equal(0L, Cls_File.Size(-1))

            ' Dispose clears the list, so Count drops to 0; End Using then disposes the object a
            ' second time.
            Cls_File.Dispose()
            Assert.Equal(0, Cls_File.Count)
        End Using
    End Sub

    <Fact>
    Public Sub File_MissingFolderGivesCountZero()
        Using Cls_File As New FileFolder.File
            ' A missing folder raises no exception and lists nothing.
            Cls_File.Path = Path.Combine(StrPrv_Dir, "missing")
            Assert.Equal(0, Cls_File.Count)
        End Using
    End Sub

    <Fact>
    Public Sub Folder_ListsSubfolders_AllDirectoriesInOneList()
        Directory.CreateDirectory(Path.Combine(StrPrv_Dir, "a", "nested"))
        Directory.CreateDirectory(Path.Combine(StrPrv_Dir, "b"))
        Using Cls_Folder As New FileFolder.Folder
            Cls_Folder.Path = StrPrv_Dir
            Assert.Equal(2, Cls_Folder.Count)
            ' No order is assumed, so the two names are sorted before they are compared.
            Assert.Equal(New String() {"a", "b"}, {Cls_Folder.Name(0), Cls_Folder.Name(1)}.OrderBy(Function(S) S))

            ' Path indexed by SearchOption.AllDirectories also lists nested folders, so "a", "b"
            ' and "a\nested" give 3.
            Cls_Folder.Path(SearchOption.AllDirectories) = StrPrv_Dir
            Assert.Equal(3, Cls_Folder.Count)
            Assert.Contains("nested", Enumerable.Range(0, 3).Select(Function(I) Cls_Folder.Name(I)))
        End Using
    End Sub

    <Fact>
    Public Sub Folder_KeepsAShortcutFolderWithoutDesktopIni()
        Directory.CreateDirectory(Path.Combine(StrPrv_Dir, "link"))
        File.WriteAllText(Path.Combine(StrPrv_Dir, "link", "target.lnk"), "")
        Using Cls_Folder As New FileFolder.Folder
            ' With no desktop.ini, a folder holding a .lnk is not treated as a shortcut folder, so
            ' it is still listed when ViewShortcutFolder is off.
            Cls_Folder.ViewShortcutFolder = False
            Cls_Folder.Path = StrPrv_Dir
            Assert.Equal(1, Cls_Folder.Count)
            Assert.Equal("link", Cls_Folder.Name(0))
        End Using
    End Sub

End Class
