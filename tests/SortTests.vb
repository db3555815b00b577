''' <summary>
''' Tests the module-level sort helpers. SortString orders by binary comparison, putting capitals
''' first, unless its second argument asks to ignore case, and it leaves Nothing or a single element
''' unchanged. The parallel-array sorts order by the first array, and the record sorts order by
''' folder or file name; every parallel value moves with its key, so each row stays together.
''' DeleteArraryNothing removes Nothing entries but keeps empty strings and the order of the rest,
''' and it turns an array holding only Nothing into Nothing.
''' </summary>
Public Class SortTests

    <Fact>
    Public Sub SortString_OrdersAscending_AndIgnoresCaseWhenAsked()
        Dim StrLoc_Data() As String = {"pear", "apple", "fig", "banana"}
        SortString(StrLoc_Data)
        Assert.Equal(New String() {"apple", "banana", "fig", "pear"}, StrLoc_Data)

        ' Binary comparison puts capitals first; the case option orders by letter alone.
        Dim StrLoc_Mixed() As String = {"c", "B", "a"}
        SortString(StrLoc_Mixed)
        Assert.Equal(New String() {"B", "a", "c"}, StrLoc_Mixed)
        StrLoc_Mixed = New String() {"c", "B", "a"}
        SortString(StrLoc_Mixed, True)
        Assert.Equal(New String() {"a", "B", "c"}, StrLoc_Mixed)
    End Sub

    <Fact>
    Public Sub SortString_LeavesNothingAndSingleElementUnchanged()
        Dim StrLoc_None() As String = Nothing
        SortString(StrLoc_None)
        Assert.Null(StrLoc_None)
        Dim StrLoc_One() As String = {"only"}
        SortString(StrLoc_One)
        Assert.Equal(New String() {"only"}, StrLoc_One)
    End Sub

    <Fact>
    Public Sub SortStringDim2AndDim5_KeepEachRowTogether()
        Dim StrLoc_Key() As String = {"c", "A", "b"}
        Dim StrLoc_Value() As String = {"3", "1", "2"}
        SortStringDim2(StrLoc_Key, StrLoc_Value, True)
        Assert.Equal(New String() {"A", "b", "c"}, StrLoc_Key)
        Assert.Equal(New String() {"1", "2", "3"}, StrLoc_Value)

        Dim StrLoc_1() As String = {"z", "x", "y"}
        Dim StrLoc_2() As String = {"z2", "x2", "y2"}
        Dim StrLoc_3() As String = {"z3", "x3", "y3"}
        Dim StrLoc_4() As String = {"z4", "x4", "y4"}
        Dim StrLoc_5() As String = {"z5", "x5", "y5"}
        SortStringDim5(StrLoc_1, StrLoc_2, StrLoc_3, StrLoc_4, StrLoc_5)
        Assert.Equal(New String() {"x", "y", "z"}, StrLoc_1)
        Assert.Equal(New String() {"x2", "y2", "z2"}, StrLoc_2)
        Assert.Equal(New String() {"x3", "y3", "z3"}, StrLoc_3)
        Assert.Equal(New String() {"x4", "y4", "z4"}, StrLoc_4)
        Assert.Equal(New String() {"x5", "y5", "z5"}, StrLoc_5)
    End Sub

    <Fact>
    Public Sub SortTreeViewSelectFolder_OrdersByFolderName()
        Dim F_Folder As New Mdl_FileFolder.TREEVIEW_SELECT_FOLDER_INFO
        F_Folder.F_Info = New Mdl_FileFolder.TREEVIEW_SELECT_FILE_INFO(2) {}
        F_Folder.F_Info(0).Str_FolderName = "Tools"
        F_Folder.F_Info(1).Str_FolderName = "Data"
        F_Folder.F_Info(2).Str_FolderName = "Music"
        SortTreeViewSelectFolder(F_Folder)
        Assert.Equal(New String() {"Data", "Music", "Tools"}, F_Folder.F_Info.Select(Function(F) F.Str_FolderName))
    End Sub

    <Fact>
    Public Sub SortTreeViewApplicationSelectFolder_MovesWholeRecords()
        Dim F_Folder As New Mdl_FileFolder.LISTVIEW_SELECT_APPLICATION_FOLDE_INFO
        F_Folder.Application_Info = New Mdl_FileFolder.LISTVIEW_SELECT_APPLICATION_FILE_INFO(2) {}
        Dim StrLoc_Names() As String = {"C:\C\", "C:\A\", "C:\B\"}
        For IntLoc_Index As Integer = 0 To 2
            F_Folder.Application_Info(IntLoc_Index).Str_FolderName = StrLoc_Names(IntLoc_Index)
            F_Folder.Application_Info(IntLoc_Index).Str_FileName = {StrLoc_Names(IntLoc_Index) & "app.exe"}
        Next
        SortTreeViewApplicationSelectFolder(F_Folder)
        For Each F_App As Mdl_FileFolder.LISTVIEW_SELECT_APPLICATION_FILE_INFO In F_Folder.Application_Info
            Assert.Equal(F_App.Str_FolderName & "app.exe", F_App.Str_FileName(0))
        Next
        Assert.Equal(New String() {"C:\A\", "C:\B\", "C:\C\"}, F_Folder.Application_Info.Select(Function(F) F.Str_FolderName))
    End Sub

    <Fact>
    Public Sub SortTreeViewApplicationSelectFile_MovesBothIntegerArrays()
        Dim F_File As New Mdl_FileFolder.LISTVIEW_SELECT_APPLICATION_FILE_INFO
        F_File.Str_FileName = {"c.exe", "a.exe", "b.exe"}
        F_File.Int_ChangeApplication = {3, 1, 2}
        F_File.Int_DefaultApplication = {30, 10, 20}
        SortTreeViewApplicationSelectFile(F_File)
        Assert.Equal(New String() {"a.exe", "b.exe", "c.exe"}, F_File.Str_FileName)
        Assert.Equal(New Integer() {1, 2, 3}, F_File.Int_ChangeApplication)
        Assert.Equal(New Integer() {10, 20, 30}, F_File.Int_DefaultApplication)
    End Sub

    <Fact>
    Public Sub DeleteArraryNothing_DropsNothingKeepsEmptyInOrder()
        Dim StrLoc_Data() As String = {"a", Nothing, "", "b"}
        DeleteArraryNothing(StrLoc_Data)
        Assert.Equal(New String() {"a", "", "b"}, StrLoc_Data)

        Dim StrLoc_AllNothing() As String = {Nothing, Nothing}
        DeleteArraryNothing(StrLoc_AllNothing)
        Assert.Null(StrLoc_AllNothing)
    End Sub

End Class
