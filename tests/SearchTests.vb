''' <summary>
''' Tests the module-level search helpers. The array lookups (exact, case-insensitive, integer, and
''' by folder name in both record structures) return the lowest index of a run of duplicates, or -1,
''' including for empty or Nothing arrays. SearchWcString treats "?" as one required character and
''' "*" as any run of characters, so "abc?" fails on "abc", and a first partial match in "abcabd"
''' does not stop the search. An empty or Nothing pattern never matches, and case matters unless the
''' sixth argument is True. A match sets the ByRef start and end ("ab" from 2 in "abcabc" gives 2
''' and 5), while a miss leaves them unchanged.
''' </summary>
Public Class SearchTests

    <Fact>
    Public Sub SearchString_GivesLowestIndexOfDuplicates_OrMinusOne()
        Dim StrLoc_Source() As String = {"a", "b", "b", "b", "c"}
        Assert.Equal(1, SearchString(StrLoc_Source, "b"))
        Assert.Equal(-1, SearchString(StrLoc_Source, "bb"))
        Assert.Equal(-1, SearchString(New String() {}, "b"))
        Assert.Equal(-1, SearchString(Nothing, "b"))
    End Sub

    <Fact>
    Public Sub SearchStringULCaseEqual_IgnoresCase()
        Dim StrLoc_Source() As String = {"Apple", "banana", "Cherry"}
        Assert.Equal(1, SearchStringULCaseEqual(StrLoc_Source, "BANANA"))
        Assert.Equal(-1, SearchString(StrLoc_Source, "BANANA"))
    End Sub

    <Fact>
    Public Sub SearchInteger_FindsFirstOfRun()
        Dim IntLoc_Source() As Integer = {1, 3, 3, 3, 7}
        Assert.Equal(1, SearchInteger(IntLoc_Source, 3))
        Assert.Equal(4, SearchInteger(IntLoc_Source, 7))
        Assert.Equal(-1, SearchInteger(IntLoc_Source, 4))
    End Sub

    <Fact>
    Public Sub SearchTreeViewFolder_SearchesFolderNames()
        Dim F_Folder As New Mdl_FileFolder.TREEVIEW_SELECT_FOLDER_INFO
        F_Folder.F_Info = New Mdl_FileFolder.TREEVIEW_SELECT_FILE_INFO(2) {}
        F_Folder.F_Info(0).Str_FolderName = "Data"
        F_Folder.F_Info(1).Str_FolderName = "Music"
        F_Folder.F_Info(2).Str_FolderName = "Tools"
        Assert.Equal(2, SearchTreeViewFolder(F_Folder, "Tools"))
        Assert.Equal(-1, SearchTreeViewFolder(F_Folder, "Video"))
    End Sub

    <Fact>
    Public Sub SearchTreeViewApplicationFolder_AddsTheLastMarkOnce()
        Dim F_Folder As New Mdl_FileFolder.LISTVIEW_SELECT_APPLICATION_FOLDE_INFO
        F_Folder.Application_Info = New Mdl_FileFolder.LISTVIEW_SELECT_APPLICATION_FILE_INFO(2) {}
        F_Folder.Application_Info(0).Str_FolderName = "C:\A\"
        F_Folder.Application_Info(1).Str_FolderName = "C:\App\"
        F_Folder.Application_Info(2).Str_FolderName = "C:\B\"
        Assert.Equal(1, SearchTreeViewApplicationFolder(F_Folder, "C:\App"))
        Assert.Equal(1, SearchTreeViewApplicationFolder(F_Folder, "C:\App\"))
    End Sub

    <Fact>
    Public Sub SearchWcString_MatchesWildcardsAndLiterals()
        Dim IntLoc_Start As Integer = -1
        Dim IntLoc_End As Integer = -1
        Assert.True(SearchWcString("report.txt", "*.txt", IntLoc_Start, IntLoc_End))
        Assert.True(SearchWcString("abc", "a?c", IntLoc_Start, IntLoc_End))
        Assert.True(SearchWcString("abcabd", "ab?d", IntLoc_Start, IntLoc_End))
        Assert.False(SearchWcString("abc", "x", IntLoc_Start, IntLoc_End))
        Assert.False(SearchWcString("abc", "abc?", IntLoc_Start, IntLoc_End))
    End Sub

    <Fact>
    Public Sub SearchWcString_CaseOptionAndEmptyPattern()
        Dim IntLoc_Start As Integer = -1
        Dim IntLoc_End As Integer = -1
        Assert.False(SearchWcString("ABC", "b", IntLoc_Start, IntLoc_End))
        Assert.True(SearchWcString("ABC", "b", IntLoc_Start, IntLoc_End, 0, True))
        Assert.False(SearchWcString("abc", "", IntLoc_Start, IntLoc_End))
        Assert.False(SearchWcString("abc", Nothing, IntLoc_Start, IntLoc_End))
    End Sub

    <Fact>
    Public Sub SearchWcString_HandsBackStartAndEndOfAMatch_AndLeavesThemOnAMiss()
        Dim IntLoc_Start As Integer = -1
        Dim IntLoc_End As Integer = -1
        Assert.True(SearchWcString("xabcdef", "?bc", IntLoc_Start, IntLoc_End))
        ' "?" takes position 0, "bc" is found at 2 and ends at 4.
        Assert.Equal(0, IntLoc_Start)
        Assert.Equal(4, IntLoc_End)

        IntLoc_Start = -1
        IntLoc_End = -1
        Assert.False(SearchWcString("abc", "x", IntLoc_Start, IntLoc_End))
        Assert.Equal(-1, IntLoc_Start)
        Assert.Equal(-1, IntLoc_End)
    End Sub

    <Fact>
    Public Sub SearchWcString_BeginsAtTheStartPoint()
        Dim IntLoc_Start As Integer = -1
        Dim IntLoc_End As Integer = -1
        Assert.True(SearchWcString("abcabc", "ab", IntLoc_Start, IntLoc_End, 2))
        Assert.Equal(2, IntLoc_Start)
        Assert.Equal(5, IntLoc_End)
        Assert.True(SearchWcString("abcdefgh", "g?", IntLoc_Start, IntLoc_End, 4))
        Assert.False(SearchWcString("abcdef", "ab", IntLoc_Start, IntLoc_End, 3))
    End Sub

End Class
