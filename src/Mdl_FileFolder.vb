''' <summary>
''' Records that Mdl_Sort and Mdl_Search sort and search, and the path helper they use.
''' </summary>
Module Mdl_FileFolder
    '------------------------------------------------------------------------------------------------------------------------------
    'TreeViewで選択したフォルダの情報
    '------------------------------------------------------------------------------------------------------------------------------
    Friend Structure TREEVIEW_SELECT_FOLDER_INFO
        ''' <summary>
        ''' Each element is one folder record; SortTreeViewSelectFolder orders these records by
        ''' Str_FolderName, and SearchTreeViewFolder looks them up by that name.
        ''' </summary>
        Dim F_Info() As TREEVIEW_SELECT_FILE_INFO
    End Structure
    Friend Structure TREEVIEW_SELECT_FILE_INFO
        Dim Str_FolderName As String
    End Structure
    '------------------------------------------------------------------------------------------------------------------------------
    'ListViewで選択したアプリケーションフォルダの情報
    '------------------------------------------------------------------------------------------------------------------------------
    Friend Structure LISTVIEW_SELECT_APPLICATION_FOLDE_INFO
        ''' <summary>
        ''' SearchTreeViewApplicationFolder matches a name with or without the trailing "\" against
        ''' these records, so "C:\App" finds "C:\App\".
        ''' </summary>
        Dim Application_Info() As LISTVIEW_SELECT_APPLICATION_FILE_INFO
    End Structure
    Friend Structure LISTVIEW_SELECT_APPLICATION_FILE_INFO
        Dim Str_FolderName As String
        Dim Str_FileName() As String
        ''' <summary>
        ''' Int_ChangeApplication and Int_DefaultApplication run parallel to Str_FileName, index for
        ''' index, and SortTreeViewApplicationSelectFile moves all three together.
        ''' </summary>
        Dim Int_ChangeApplication() As Integer
        Dim Int_DefaultApplication() As Integer
    End Structure
    '------------------------------------------------------------------------------------------------------------------------------
    '最後の文字をチェックして無ければ追加する
    '------------------------------------------------------------------------------------------------------------------------------
    Friend Function CheckAndSetLastMark(ByVal StrVal_String As String, ByVal StrVal_LastMark As String) As String
        ' "C:\App" with "\" gives "C:\App\", and "C:\App\" comes back unchanged.
        If StrVal_String.EndsWith(StrVal_LastMark) Then
            ' Only the end of the string is tested, so a mark that appears elsewhere in it does
            ' not count; a Nothing StrVal_String throws, since EndsWith is called on it.
            Return StrVal_String
        End If
        Return StrVal_String & StrVal_LastMark
    End Function
End Module
