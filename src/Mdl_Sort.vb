''' <summary>
''' Sorts string arrays, sets of parallel string arrays, and the entry arrays inside three folder
''' and file info records into ascending order with a recursive middle-pivot quicksort. Each entry
''' method assigns its ByRef argument to a module-level field and runs the matching private
''' recursive sort, which reads and swaps elements only through that field. The entry method then
''' assigns the field back to the argument and clears it. Two sorts that use the same field must
''' therefore not overlap. Every method discards its own exceptions, so callers get no error signal.
''' DeleteArraryNothing compacts a string array by dropping its Nothing entries.
''' </summary>
Module Mdl_Sort
    ''' <summary>
    ''' Working copy of the folder record sorted by SortTreeViewSelectFolder.
    ''' SortTreeViewSelectFolder_Sub reorders its F_Info entries through this field, and the entry
    ''' method sets it to Nothing when it finishes.
    ''' </summary>
    Private FMdl_SelectFileInfo As New Mdl_FileFolder.TREEVIEW_SELECT_FOLDER_INFO
    ''' <summary>
    ''' Working copy of the record handled by SortTreeViewApplicationSelectFolder. Its
    ''' Application_Info entries are reordered by folder name through this field.
    ''' </summary>
    Private FMdl_SelectApplicationFileInfo As New Mdl_FileFolder.LISTVIEW_SELECT_APPLICATION_FOLDE_INFO
    ''' <summary>
    ''' Working copy of the record handled by SortTreeViewApplicationSelectFile. Its Str_FileName,
    ''' Int_ChangeApplication and Int_DefaultApplication arrays are reordered together through this
    ''' field.
    ''' </summary>
    Private FLVMdl_SelectApplicationFileInfo As New Mdl_FileFolder.LISTVIEW_SELECT_APPLICATION_FILE_INFO
    ''' <summary>
    ''' Array sorted by SortString and by either of its two recursive helpers. It refers to the
    ''' caller's array only for the length of one SortString call.
    ''' </summary>
    Private StrMdl_String() As String = Nothing
    ''' <summary>
    ''' StrMdl_String1 is the key array for SortStringDim2 and SortStringDim5. StrMdl_String2 to
    ''' StrMdl_String5 hold the companion arrays, whose elements are swapped in step with the key.
    ''' Both sorts share the first two fields, so a two-array sort and a five-array sort cannot run
    ''' at the same time.
    ''' </summary>
    Private StrMdl_String1() As String = Nothing
    Private StrMdl_String2() As String = Nothing
    Private StrMdl_String3() As String = Nothing
    Private StrMdl_String4() As String = Nothing
    Private StrMdl_String5() As String = Nothing
    '------------------------------------------------------------------------------------------------------------------------------
    '文字列ソートメイン
    '------------------------------------------------------------------------------------------------------------------------------
    Friend Sub SortString(ByRef StrRef_String() As String, Optional ByVal BlnVal_ULCaseEqual As Boolean = False)
        ' Sorts the caller's array into ascending order. Arrays are reference types, so the field
        ' refers to the caller's own array and the recursive helper reorders it in place. Elements
        ' must not be Nothing: ToString on a Nothing element throws inside the helper and the
        ' exception is discarded there. That sub-range then stays partly ordered while the rest of
        ' the sort carries on.
        Dim IntLoc_Min As Integer
        Dim IntLoc_Max As Integer

        Try
            '初期化
            IntLoc_Min = 0
            IntLoc_Max = 0

            '文字列へコピー
            StrMdl_String = StrRef_String

            ' A Nothing argument leaves IntLoc_Max at 0, so it takes the no-sort branch and
            ' Nothing is handed back.
            If StrMdl_String Is Nothing Then '初期化状態
                IntLoc_Max = 0
            Else '初期化状態でない
                IntLoc_Max = StrMdl_String.Length - 1
            End If

            ' The last index is -1 for an empty array and 0 for a single element, so both skip the
            ' sort. From two elements up the whole array is sorted; for example, Length 3 gives
            ' IntLoc_Max 2 and the range 0 to 2.
            If 0 >= IntLoc_Max Then '要素が無い、または1個の場合ソートの必要なし
            Else
                ' With the default False, strings are compared as they are by the VB string
                ' operators, which follow the project's Option Compare setting. True selects the
                ' helper that compares upper-cased copies.
                If BlnVal_ULCaseEqual = False Then
                    'ソート実行
                    SortString_Sub(IntLoc_Min, IntLoc_Max)
                Else
                    SortString_ULCaseNoCheck_Sub(IntLoc_Min, IntLoc_Max)
                End If
            End If

            'コピー
            StrRef_String = StrMdl_String

            'クリア
            StrMdl_String = Nothing

        Catch ex As Exception

        End Try
    End Sub
    '------------------------------------------------------------------------------------------------------------------------------
    '文字列ソート 大小文字区別含む
    '------------------------------------------------------------------------------------------------------------------------------
    Private Sub SortString_Sub(ByVal IntVal_MinIndex As Integer, ByVal IntVal_MaxIndex As Integer)

        Dim StrLoc_Buf As String = ""
        Dim IntLoc_Pivot As Integer
        Dim IntLoc_I As Integer
        Dim IntLoc_J As Integer
        Dim StrLoc_Chk As String

        ' Recursion depth depends on how evenly each pass splits the range. An exception at any
        ' depth is discarded at that level, and the calling level goes on with its next step.
        Try

            ' With non-negative indices the sum is 0 or less only for the range 0 to 0, which
            ' holds a single element.
            If 0 < IntVal_MinIndex + IntVal_MaxIndex Then
            Else '要素数が1以下
                Exit Try
            End If

            'スタックがアンダーフローしない様にして下さい。

            '軸のインデックスを求めます。
            IntLoc_Pivot = (IntVal_MinIndex + IntVal_MaxIndex) \ 2
            '軸値を基準値に設定します。
            StrLoc_Chk = StrMdl_String(IntLoc_Pivot).ToString()
            '作業用の変数にそれぞれの基準位置を代入
            IntLoc_I = IntVal_MinIndex
            IntLoc_J = IntVal_MaxIndex
            Do
                '軸値より大きな値を探します。
                While StrMdl_String(IntLoc_I).ToString() < StrLoc_Chk.ToString()
                    IntLoc_I += 1
                End While
                '軸値より小さな値を探します。
                While StrMdl_String(IntLoc_J).ToString() > StrLoc_Chk.ToString()
                    IntLoc_J -= 1
                End While
                If IntLoc_I >= IntLoc_J Then Exit Do
                'I番目とJ番目を入れ換えます。
                StrLoc_Buf = StrMdl_String(IntLoc_J).ToString()
                StrMdl_String(IntLoc_J) = StrMdl_String(IntLoc_I).ToString()
                StrMdl_String(IntLoc_I) = StrLoc_Buf

                ' Both indices step past the swapped pair, so the next scans do not compare that
                ' pair again.
                IntLoc_I += 1
                IntLoc_J -= 1
            Loop
            '軸値より小さな値が2値以上存在する場合
            If IntVal_MinIndex < IntLoc_I - 1 Then
                '再帰
                SortString_Sub(IntVal_MinIndex, IntLoc_I - 1)
            End If
            '軸値より大きな値が2値以上存在する場合
            If IntVal_MaxIndex > IntLoc_J + 1 Then
                '再帰
                SortString_Sub(IntLoc_J + 1, IntVal_MaxIndex)
            End If
        Catch ex As Exception

        End Try
    End Sub
    '------------------------------------------------------------------------------------------------------------------------------
    '文字列ソート 大文字・小文字を区別しない
    '------------------------------------------------------------------------------------------------------------------------------
    Private Sub SortString_ULCaseNoCheck_Sub(ByVal IntVal_MinIndex As Integer, ByVal IntVal_MaxIndex As Integer)

        ' Same quicksort as SortString_Sub, except that each comparison upper-cases both sides
        ' using the current culture. So "apple" and "Apple" compare as equal and may end up in
        ' either order.
        Dim StrLoc_Buf As String = ""
        Dim IntLoc_Pivot As Integer
        Dim IntLoc_I As Integer
        Dim IntLoc_J As Integer
        Dim StrLoc_Chk As String

        Try

            If 0 < IntVal_MinIndex + IntVal_MaxIndex Then
            Else '要素数が1以下
                Exit Try
            End If

            'スタックがアンダーフローしない様にして下さい。

            '軸のインデックスを求めます。
            IntLoc_Pivot = (IntVal_MinIndex + IntVal_MaxIndex) \ 2
            '軸値を基準値に設定します。
            StrLoc_Chk = StrMdl_String(IntLoc_Pivot).ToString()
            '作業用の変数にそれぞれの基準位置を代入
            IntLoc_I = IntVal_MinIndex
            IntLoc_J = IntVal_MaxIndex
            ' The upper-cased copies exist only for the comparisons. StrLoc_Chk keeps the pivot's
            ' original text and is upper-cased again on every test.
            Do
                '軸値より大きな値を探します。
                While StrMdl_String(IntLoc_I).ToUpper().ToString() < StrLoc_Chk.ToUpper().ToString()
                    IntLoc_I += 1
                End While
                '軸値より小さな値を探します。
                While StrMdl_String(IntLoc_J).ToUpper().ToString() > StrLoc_Chk.ToUpper().ToString()
                    IntLoc_J -= 1
                End While
                If IntLoc_I >= IntLoc_J Then Exit Do
                'I番目とJ番目を入れ換えます。
                StrLoc_Buf = StrMdl_String(IntLoc_J).ToString()
                ' The swap moves the original strings, so the sorted array keeps each element's
                ' own casing.
                StrMdl_String(IntLoc_J) = StrMdl_String(IntLoc_I).ToString()
                StrMdl_String(IntLoc_I) = StrLoc_Buf

                IntLoc_I += 1
                IntLoc_J -= 1
            Loop
            '軸値より小さな値が2値以上存在する場合
            If IntVal_MinIndex < IntLoc_I - 1 Then
                '再帰
                SortString_ULCaseNoCheck_Sub(IntVal_MinIndex, IntLoc_I - 1)
            End If
            '軸値より大きな値が2値以上存在する場合
            If IntVal_MaxIndex > IntLoc_J + 1 Then
                '再帰
                SortString_ULCaseNoCheck_Sub(IntLoc_J + 1, IntVal_MaxIndex)
            End If
        Catch ex As Exception

        End Try
    End Sub

    '------------------------------------------------------------------------------------------------------------------------------
    '対象フォルダに有るフォルダをソート
    '------------------------------------------------------------------------------------------------------------------------------
    Friend Sub SortTreeViewSelectFolder(ByRef FRef_SelectFileInfo As Mdl_FileFolder.TREEVIEW_SELECT_FOLDER_INFO)
        ' Sorts the F_Info entries of a folder record by Str_FolderName. The record is assigned to
        ' FMdl_SelectFileInfo, reordered through that field by the recursive helper, then assigned
        ' back to the argument.
        Dim IntLoc_Min As Integer
        Dim IntLoc_Max As Integer

        Try
            '初期化
            IntLoc_Min = 0
            IntLoc_Max = 0


            'コピー
            FMdl_SelectFileInfo = FRef_SelectFileInfo

            ' IntLoc_Max stays 0 when F_Info is Nothing, which sends the record into the no-sort
            ' branch, as for an empty or single-entry F_Info.
            If FMdl_SelectFileInfo.F_Info IsNot Nothing Then '初期化状態でない
                IntLoc_Max = FMdl_SelectFileInfo.F_Info.Length - 1
            End If

            If 0 >= IntLoc_Max Then '要素が無い、または1個の場合ソートの必要なし
            Else
                'ソート実行
                SortTreeViewSelectFolder_Sub(IntLoc_Min, IntLoc_Max)
            End If

            'コピー
            FRef_SelectFileInfo = FMdl_SelectFileInfo

            'クリア
            FMdl_SelectFileInfo = Nothing

        Catch ex As Exception

        End Try
    End Sub
    '------------------------------------------------------------------------------------------------------------------------------
    '対象フォルダに有るフォルダをソート
    '------------------------------------------------------------------------------------------------------------------------------
    Private Sub SortTreeViewSelectFolder_Sub(ByVal IntVal_MinIndex As Integer, ByVal IntVal_MaxIndex As Integer)

        ' Quicksort over F_Info between the two indices, keyed on Str_FolderName with the middle
        ' entry as pivot. It uses the same partition and recursion rules as SortString_Sub.
        ' Str_FolderName must not be Nothing in any entry of the range, because every comparison
        ' calls ToString on it.
        Dim StrFile As Mdl_FileFolder.TREEVIEW_SELECT_FILE_INFO
        Dim IntLoc_Pivot As Integer
        Dim IntLoc_I As Integer
        Dim IntLoc_J As Integer
        Dim StrLoc_Chk As String


        Try

            If 0 < IntVal_MinIndex + IntVal_MaxIndex Then
            Else '要素数が1以下
                Exit Try
            End If

            'スタックがアンダーフローしない様にして下さい。

            '軸のインデックスを求めます。
            IntLoc_Pivot = (IntVal_MinIndex + IntVal_MaxIndex) \ 2
            '軸値を基準値に設定します。
            StrLoc_Chk = FMdl_SelectFileInfo.F_Info(IntLoc_Pivot).Str_FolderName.ToString()
            '作業用の変数にそれぞれの基準位置を代入
            IntLoc_I = IntVal_MinIndex
            IntLoc_J = IntVal_MaxIndex
            Do
                '軸値より大きな値を探します。
                While FMdl_SelectFileInfo.F_Info(IntLoc_I).Str_FolderName.ToString() < StrLoc_Chk.ToString()
                    IntLoc_I += 1
                End While
                '軸値より小さな値を探します。
                While FMdl_SelectFileInfo.F_Info(IntLoc_J).Str_FolderName.ToString() > StrLoc_Chk.ToString()
                    IntLoc_J -= 1
                End While
                If IntLoc_I >= IntLoc_J Then Exit Do
                'I番目とJ番目を入れ換えます。
                StrFile = FMdl_SelectFileInfo.F_Info(IntLoc_J)
                ' Whole entries are swapped, not just their names, so all other fields of an entry
                ' stay with its folder name.
                FMdl_SelectFileInfo.F_Info(IntLoc_J) = FMdl_SelectFileInfo.F_Info(IntLoc_I)
                FMdl_SelectFileInfo.F_Info(IntLoc_I) = StrFile

                IntLoc_I += 1
                IntLoc_J -= 1
            Loop
            '軸値より小さな値が2値以上存在する場合
            If IntVal_MinIndex < IntLoc_I - 1 Then
                '再帰
                SortTreeViewSelectFolder_Sub(IntVal_MinIndex, IntLoc_I - 1)
            End If
            '軸値より大きな値が2値以上存在する場合
            If IntVal_MaxIndex > IntLoc_J + 1 Then
                '再帰
                SortTreeViewSelectFolder_Sub(IntLoc_J + 1, IntVal_MaxIndex)
            End If
        Catch ex As Exception

        End Try
    End Sub
    '------------------------------------------------------------------------------------------------------------------------------
    '配列の空部分を削除
    '------------------------------------------------------------------------------------------------------------------------------
    Public Sub DeleteArraryNothing(ByRef StrRef_Data() As String)

        ' Removes the Nothing elements, keeps the rest in their order and replaces the caller's
        ' array with the result; for example, {"a", Nothing, "b"} becomes {"a", "b"}. The sorts in
        ' this module call ToString on each element they compare, so Nothing elements have to be
        ' gone before sorting.
        Dim StrLoc_Before() As String = Nothing
        ' Index of the last element copied so far. It starts at -1 for none, so the first kept
        ' element goes to index 0.
        Dim IntLoc_Now As Integer = -1
        Dim IntLoc_Cnt As Integer

        Try
            ' A Nothing argument is left as it is.
            If Not StrRef_Data Is Nothing Then '要素有り
                For IntLoc_Cnt = 0 To StrRef_Data.Length - 1
                    If Not StrRef_Data(IntLoc_Cnt) Is Nothing Then
                        IntLoc_Now = IntLoc_Now + 1
                        ' The result grows by one slot per kept element, and the existing contents
                        ' are reallocated and copied each time.
                        ReDim Preserve StrLoc_Before(IntLoc_Now)
                        StrLoc_Before(IntLoc_Now) = StrRef_Data(IntLoc_Cnt)
                    End If
                Next IntLoc_Cnt

                ' If every element was Nothing, StrLoc_Before was never allocated, so the caller
                ' receives Nothing rather than an empty array. An empty input array also gives
                ' Nothing, because the loop never runs.
                StrRef_Data = StrLoc_Before
            End If
        Catch ex As Exception

        End Try
    End Sub
    '------------------------------------------------------------------------------------------------------------------------------
    '文字列ソートメイン
    '次元２個
    '------------------------------------------------------------------------------------------------------------------------------
    Friend Sub SortStringDim2(ByRef StrRef_String1() As String, ByRef StrRef_String2() As String, ByVal Bln_ULCaseEqual As Boolean)
        ' Sorts StrRef_String1 ascending and applies every swap to StrRef_String2 at the same
        ' indices, so elements that share an index before the call still share one after it.
        ' StrRef_String2 must be non-Nothing, at least as long as the first array and free of
        ' Nothing elements, because each swap calls ToString on both of its elements.
        ' Bln_ULCaseEqual True compares the first array without regard to case.
        Dim IntLoc_Min As Integer
        Dim IntLoc_Max As Integer

        Try
            '初期化
            IntLoc_Min = 0
            IntLoc_Max = 0

            '文字列へコピー
            StrMdl_String1 = StrRef_String1
            StrMdl_String2 = StrRef_String2
            ' Only the length of the first array sets the range; the second array's length is not
            ' checked.
            If StrMdl_String1 Is Nothing Then '初期化状態
                IntLoc_Max = 0
            Else '初期化状態でない
                IntLoc_Max = StrMdl_String1.Length - 1
            End If

            If 0 >= IntLoc_Max Then '要素が無い、または1個の場合ソートの必要なし
            Else
                'ソート実行
                SortStringDim2_Sub(IntLoc_Min, IntLoc_Max, Bln_ULCaseEqual)
            End If

            'コピー
            StrRef_String1 = StrMdl_String1
            StrRef_String2 = StrMdl_String2

            'クリア
            StrMdl_String1 = Nothing
            StrMdl_String2 = Nothing

        Catch ex As Exception

        End Try
    End Sub
    '------------------------------------------------------------------------------------------------------------------------------
    '文字列ソート
    '次元２個
    '------------------------------------------------------------------------------------------------------------------------------
    Private Sub SortStringDim2_Sub(ByVal IntVal_MinIndex As Integer, ByVal IntVal_MaxIndex As Integer, ByVal Bln_ULCaseEqual As Boolean)

        ' Quicksort of the key array StrMdl_String1, with the case choice passed unchanged down
        ' every recursive call. Apart from that branch and the companion swap, it matches
        ' SortString_Sub.
        Dim StrLoc_Buf As String = ""
        Dim IntLoc_Pivot As Integer
        Dim IntLoc_I As Integer
        Dim IntLoc_J As Integer
        Dim StrLoc_Chk As String

        Try

            If 0 < IntVal_MinIndex + IntVal_MaxIndex Then
            Else '要素数が1以下
                Exit Try
            End If

            'スタックがアンダーフローしない様にして下さい。

            '軸のインデックスを求めます。
            IntLoc_Pivot = (IntVal_MinIndex + IntVal_MaxIndex) \ 2
            '軸値を基準値に設定します。
            StrLoc_Chk = StrMdl_String1(IntLoc_Pivot).ToString()
            '作業用の変数にそれぞれの基準位置を代入
            IntLoc_I = IntVal_MinIndex
            IntLoc_J = IntVal_MaxIndex
            Do
                '軸値より大きな値を探します。
                If Bln_ULCaseEqual Then
                    ' True upper-cases both sides of each comparison; False compares the strings
                    ' as they are.
                    While StrMdl_String1(IntLoc_I).ToString().ToUpper() < StrLoc_Chk.ToString().ToUpper()
                        IntLoc_I += 1
                    End While
                Else
                    While StrMdl_String1(IntLoc_I).ToString() < StrLoc_Chk.ToString()
                        IntLoc_I += 1
                    End While
                End If
                '軸値より小さな値を探します。
                If Bln_ULCaseEqual Then
                    While StrMdl_String1(IntLoc_J).ToString().ToUpper() > StrLoc_Chk.ToString().ToUpper()
                        IntLoc_J -= 1
                    End While
                Else
                    While StrMdl_String1(IntLoc_J).ToString() > StrLoc_Chk.ToString()
                        IntLoc_J -= 1
                    End While
                End If
                If IntLoc_I >= IntLoc_J Then Exit Do
                'I番目とJ番目を入れ換えます。
                StrLoc_Buf = StrMdl_String1(IntLoc_J).ToString()
                StrMdl_String1(IntLoc_J) = StrMdl_String1(IntLoc_I).ToString()
                StrMdl_String1(IntLoc_I) = StrLoc_Buf
                ' The companion array receives the same I/J swap as the key array, which keeps the
                ' two arrays row-aligned.
                StrLoc_Buf = StrMdl_String2(IntLoc_J).ToString()
                StrMdl_String2(IntLoc_J) = StrMdl_String2(IntLoc_I).ToString()
                StrMdl_String2(IntLoc_I) = StrLoc_Buf

                IntLoc_I += 1
                IntLoc_J -= 1
            Loop
            '軸値より小さな値が2値以上存在する場合
            If IntVal_MinIndex < IntLoc_I - 1 Then
                '再帰
                SortStringDim2_Sub(IntVal_MinIndex, IntLoc_I - 1, Bln_ULCaseEqual)
            End If
            '軸値より大きな値が2値以上存在する場合
            If IntVal_MaxIndex > IntLoc_J + 1 Then
                '再帰
                SortStringDim2_Sub(IntLoc_J + 1, IntVal_MaxIndex, Bln_ULCaseEqual)
            End If
        Catch ex As Exception

        End Try
    End Sub

    '------------------------------------------------------------------------------------------------------------------------------
    '文字列ソートメイン
    '次元5個
    '------------------------------------------------------------------------------------------------------------------------------
    Friend Sub SortStringDim5(ByRef StrRef_String1() As String, ByRef StrRef_String2() As String, _
                              ByRef StrRef_String3() As String, ByRef StrRef_String4() As String, _
                              ByRef StrRef_String5() As String)
        ' Five-array counterpart of SortStringDim2, always case-sensitive. The first array is the
        ' key, and arrays two to five follow every swap. All four companion arrays must be
        ' non-Nothing, at least as long as the first and free of Nothing elements.
        Dim IntLoc_Min As Integer
        Dim IntLoc_Max As Integer

        Try
            '初期化
            IntLoc_Min = 0
            IntLoc_Max = 0

            '文字列へコピー
            StrMdl_String1 = StrRef_String1
            StrMdl_String2 = StrRef_String2
            StrMdl_String3 = StrRef_String3
            StrMdl_String4 = StrRef_String4
            StrMdl_String5 = StrRef_String5
            ' Only the first array decides whether the sort runs and over which range.
            If StrMdl_String1 Is Nothing Then '初期化状態
                IntLoc_Max = 0
            Else '初期化状態でない
                IntLoc_Max = StrMdl_String1.Length - 1
            End If

            If 0 >= IntLoc_Max Then '要素が無い、または1個の場合ソートの必要なし
            Else
                'ソート実行
                SortStringDim5_Sub(IntLoc_Min, IntLoc_Max)
            End If

            'コピー
            StrRef_String1 = StrMdl_String1
            StrRef_String2 = StrMdl_String2
            StrRef_String3 = StrMdl_String3
            StrRef_String4 = StrMdl_String4
            StrRef_String5 = StrMdl_String5

            'クリア
            StrMdl_String1 = Nothing
            StrMdl_String2 = Nothing
            StrMdl_String3 = Nothing
            StrMdl_String4 = Nothing
            StrMdl_String5 = Nothing

        Catch ex As Exception

        End Try
    End Sub
    '------------------------------------------------------------------------------------------------------------------------------
    '文字列ソート
    '------------------------------------------------------------------------------------------------------------------------------
    Private Sub SortStringDim5_Sub(ByVal IntVal_MinIndex As Integer, ByVal IntVal_MaxIndex As Integer)

        ' Quicksort keyed on StrMdl_String1, with the same partition and recursion as
        ' SortString_Sub. The swap step moves one row across all five arrays.
        Dim StrLoc_Buf As String = ""
        Dim IntLoc_Pivot As Integer
        Dim IntLoc_I As Integer
        Dim IntLoc_J As Integer
        Dim StrLoc_Chk As String

        Try

            If 0 < IntVal_MinIndex + IntVal_MaxIndex Then
            Else '要素数が1以下
                Exit Try
            End If

            'スタックがアンダーフローしない様にして下さい。

            '軸のインデックスを求めます。
            IntLoc_Pivot = (IntVal_MinIndex + IntVal_MaxIndex) \ 2
            '軸値を基準値に設定します。
            StrLoc_Chk = StrMdl_String1(IntLoc_Pivot).ToString()
            '作業用の変数にそれぞれの基準位置を代入
            IntLoc_I = IntVal_MinIndex
            IntLoc_J = IntVal_MaxIndex
            Do
                '軸値より大きな値を探します。
                While StrMdl_String1(IntLoc_I).ToString() < StrLoc_Chk.ToString()
                    IntLoc_I += 1
                End While
                '軸値より小さな値を探します。
                While StrMdl_String1(IntLoc_J).ToString() > StrLoc_Chk.ToString()
                    IntLoc_J -= 1
                End While
                If IntLoc_I >= IntLoc_J Then Exit Do
                'I番目とJ番目を入れ換えます。
                StrLoc_Buf = StrMdl_String1(IntLoc_J).ToString()
                StrMdl_String1(IntLoc_J) = StrMdl_String1(IntLoc_I).ToString()
                StrMdl_String1(IntLoc_I) = StrLoc_Buf
                ' The companion swaps run in array order. If one of them throws, the arrays before
                ' it have already exchanged their elements and the later ones have not.
                StrLoc_Buf = StrMdl_String2(IntLoc_J).ToString()
                StrMdl_String2(IntLoc_J) = StrMdl_String2(IntLoc_I).ToString()
                StrMdl_String2(IntLoc_I) = StrLoc_Buf
                StrLoc_Buf = StrMdl_String3(IntLoc_J).ToString()
                StrMdl_String3(IntLoc_J) = StrMdl_String3(IntLoc_I).ToString()
                StrMdl_String3(IntLoc_I) = StrLoc_Buf
                StrLoc_Buf = StrMdl_String4(IntLoc_J).ToString()
                StrMdl_String4(IntLoc_J) = StrMdl_String4(IntLoc_I).ToString()
                StrMdl_String4(IntLoc_I) = StrLoc_Buf
                StrLoc_Buf = StrMdl_String5(IntLoc_J).ToString()
                StrMdl_String5(IntLoc_J) = StrMdl_String5(IntLoc_I).ToString()
                StrMdl_String5(IntLoc_I) = StrLoc_Buf

                IntLoc_I += 1
                IntLoc_J -= 1
            Loop
            '軸値より小さな値が2値以上存在する場合
            If IntVal_MinIndex < IntLoc_I - 1 Then
                '再帰
                SortStringDim5_Sub(IntVal_MinIndex, IntLoc_I - 1)
            End If
            '軸値より大きな値が2値以上存在する場合
            If IntVal_MaxIndex > IntLoc_J + 1 Then
                '再帰
                SortStringDim5_Sub(IntLoc_J + 1, IntVal_MaxIndex)
            End If
        Catch ex As Exception

        End Try
    End Sub

    '------------------------------------------------------------------------------------------------------------------------------
    '対象フォルダに有るフォルダをソート
    '------------------------------------------------------------------------------------------------------------------------------
    Friend Sub SortTreeViewApplicationSelectFolder(ByRef FRef_SelectFileInfo As Mdl_FileFolder.LISTVIEW_SELECT_APPLICATION_FOLDE_INFO)
        ' Sorts the Application_Info entries of the record by Str_FolderName through
        ' FMdl_SelectApplicationFileInfo. It uses the same assign, sort, assign-back and clear
        ' sequence as SortTreeViewSelectFolder.
        Dim IntLoc_Min As Integer
        Dim IntLoc_Max As Integer

        Try
            '初期化
            IntLoc_Min = 0
            IntLoc_Max = 0


            'コピー
            FMdl_SelectApplicationFileInfo = FRef_SelectFileInfo

            ' A Nothing Application_Info leaves IntLoc_Max at 0, so the record comes back without
            ' reordering, as for an empty or single-entry array.
            If Not FMdl_SelectApplicationFileInfo.Application_Info Is Nothing Then '初期化状態でない
                IntLoc_Max = FMdl_SelectApplicationFileInfo.Application_Info.Length - 1
            End If

            If 0 >= IntLoc_Max Then '要素が無い、または1個の場合ソートの必要なし
            Else
                'ソート実行
                SortTreeViewApplicationSelectFolder_Sub(IntLoc_Min, IntLoc_Max)
            End If

            'コピー
            FRef_SelectFileInfo = FMdl_SelectApplicationFileInfo

            'クリア
            FMdl_SelectApplicationFileInfo = Nothing

        Catch ex As Exception

        End Try
    End Sub
    '------------------------------------------------------------------------------------------------------------------------------
    '対象フォルダに有るフォルダをソート
    '------------------------------------------------------------------------------------------------------------------------------
    Private Sub SortTreeViewApplicationSelectFolder_Sub(ByVal IntVal_MinIndex As Integer, ByVal IntVal_MaxIndex As Integer)

        ' Quicksort over Application_Info keyed on Str_FolderName, with the same partition and
        ' recursion rules as SortString_Sub. Str_FolderName must be set in every entry of the
        ' range, because every comparison calls ToString on it.
        Dim StrFile As Mdl_FileFolder.LISTVIEW_SELECT_APPLICATION_FILE_INFO
        Dim IntLoc_Pivot As Integer
        Dim IntLoc_I As Integer
        Dim IntLoc_J As Integer
        Dim StrLoc_Chk As String


        Try

            If 0 < IntVal_MinIndex + IntVal_MaxIndex Then
            Else '要素数が1以下
                Exit Try
            End If

            'スタックがアンダーフローしない様にして下さい。

            '軸のインデックスを求めます。
            IntLoc_Pivot = (IntVal_MinIndex + IntVal_MaxIndex) \ 2
            '軸値を基準値に設定します。
            StrLoc_Chk = FMdl_SelectApplicationFileInfo.Application_Info(IntLoc_Pivot).Str_FolderName.ToString()
            '作業用の変数にそれぞれの基準位置を代入
            IntLoc_I = IntVal_MinIndex
            IntLoc_J = IntVal_MaxIndex
            Do
                '軸値より大きな値を探します。
                While FMdl_SelectApplicationFileInfo.Application_Info(IntLoc_I).Str_FolderName.ToString() < StrLoc_Chk.ToString()
                    IntLoc_I += 1
                End While
                '軸値より小さな値を探します。
                While FMdl_SelectApplicationFileInfo.Application_Info(IntLoc_J).Str_FolderName.ToString() > StrLoc_Chk.ToString()
                    IntLoc_J -= 1
                End While
                If IntLoc_I >= IntLoc_J Then Exit Do
                'I番目とJ番目を入れ換えます。
                StrFile = FMdl_SelectApplicationFileInfo.Application_Info(IntLoc_J)
                ' Entries are exchanged whole through StrFile, so their other fields move with the
                ' folder name.
                FMdl_SelectApplicationFileInfo.Application_Info(IntLoc_J) = FMdl_SelectApplicationFileInfo.Application_Info(IntLoc_I)
                FMdl_SelectApplicationFileInfo.Application_Info(IntLoc_I) = StrFile

                IntLoc_I += 1
                IntLoc_J -= 1
            Loop
            '軸値より小さな値が2値以上存在する場合
            If IntVal_MinIndex < IntLoc_I - 1 Then
                '再帰
                SortTreeViewApplicationSelectFolder_Sub(IntVal_MinIndex, IntLoc_I - 1)
            End If
            '軸値より大きな値が2値以上存在する場合
            If IntVal_MaxIndex > IntLoc_J + 1 Then
                '再帰
                SortTreeViewApplicationSelectFolder_Sub(IntLoc_J + 1, IntVal_MaxIndex)
            End If
        Catch ex As Exception

        End Try
    End Sub

    '------------------------------------------------------------------------------------------------------------------------------
    '対象フォルダに有るフォルダをソート
    '------------------------------------------------------------------------------------------------------------------------------
    Friend Sub SortTreeViewApplicationSelectFile(ByRef FLVRef_SelectFileInfo As Mdl_FileFolder.LISTVIEW_SELECT_APPLICATION_FILE_INFO)
        ' Sorts the three parallel arrays of a file record by Str_FileName, keeping
        ' Int_ChangeApplication and Int_DefaultApplication aligned with each file name. The work
        ' goes through FLVMdl_SelectApplicationFileInfo in the same assign, sort, assign-back and
        ' clear sequence as the other entry methods.
        Dim IntLoc_Min As Integer
        Dim IntLoc_Max As Integer

        Try
            '初期化
            IntLoc_Min = 0
            IntLoc_Max = 0


            'コピー
            FLVMdl_SelectApplicationFileInfo = FLVRef_SelectFileInfo

            ' Only Str_FileName is checked here. The two integer arrays must be at least as long,
            ' because the helper indexes them at the same positions when swapping.
            If Not FLVMdl_SelectApplicationFileInfo.Str_FileName Is Nothing Then '初期化状態でない
                IntLoc_Max = FLVMdl_SelectApplicationFileInfo.Str_FileName.Length - 1
            End If

            If 0 >= IntLoc_Max Then '要素が無い、または1個の場合ソートの必要なし
            Else
                'ソート実行
                SortTreeViewApplicationSelectFile_Sub(IntLoc_Min, IntLoc_Max)
            End If

            'コピー
            FLVRef_SelectFileInfo = FLVMdl_SelectApplicationFileInfo

            'クリア
            FLVMdl_SelectApplicationFileInfo = Nothing

        Catch ex As Exception

        End Try
    End Sub
    '------------------------------------------------------------------------------------------------------------------------------
    '対象フォルダに有るフォルダをソート
    '------------------------------------------------------------------------------------------------------------------------------
    Private Sub SortTreeViewApplicationSelectFile_Sub(ByVal IntVal_MinIndex As Integer, ByVal IntVal_MaxIndex As Integer)

        ' Quicksort keyed on Str_FileName, with the same partition and recursion rules as
        ' SortString_Sub. Each swap exchanges one row across all three arrays.
        Dim IntLoc_Pivot As Integer
        Dim IntLoc_I As Integer
        Dim IntLoc_J As Integer
        Dim StrLoc_Chk As String
        'swap 用
        Dim StrLoc_FileName As String
        Dim IntLoc_ChangeApp As Integer
        Dim IntLoc_DefaultApp As Integer

        Try

            If 0 < IntVal_MinIndex + IntVal_MaxIndex Then
            Else '要素数が1以下
                Exit Try
            End If

            'スタックがアンダーフローしない様にして下さい。

            '軸のインデックスを求めます。
            IntLoc_Pivot = (IntVal_MinIndex + IntVal_MaxIndex) \ 2
            '軸値を基準値に設定します。
            StrLoc_Chk = FLVMdl_SelectApplicationFileInfo.Str_FileName(IntLoc_Pivot).ToString()
            '作業用の変数にそれぞれの基準位置を代入
            IntLoc_I = IntVal_MinIndex
            IntLoc_J = IntVal_MaxIndex
            Do
                '軸値より大きな値を探します。
                While FLVMdl_SelectApplicationFileInfo.Str_FileName(IntLoc_I).ToString() < StrLoc_Chk.ToString()
                    IntLoc_I += 1
                End While
                '軸値より小さな値を探します。
                While FLVMdl_SelectApplicationFileInfo.Str_FileName(IntLoc_J).ToString() > StrLoc_Chk.ToString()
                    IntLoc_J -= 1
                End While
                If IntLoc_I >= IntLoc_J Then Exit Do
                'I番目とJ番目を入れ換えます。
                StrLoc_FileName = FLVMdl_SelectApplicationFileInfo.Str_FileName(IntLoc_J)
                IntLoc_ChangeApp = FLVMdl_SelectApplicationFileInfo.Int_ChangeApplication(IntLoc_J)
                IntLoc_DefaultApp = FLVMdl_SelectApplicationFileInfo.Int_DefaultApplication(IntLoc_J)

                FLVMdl_SelectApplicationFileInfo.Str_FileName(IntLoc_J) = FLVMdl_SelectApplicationFileInfo.Str_FileName(IntLoc_I)
                FLVMdl_SelectApplicationFileInfo.Int_ChangeApplication(IntLoc_J) = FLVMdl_SelectApplicationFileInfo.Int_ChangeApplication(IntLoc_I)
                FLVMdl_SelectApplicationFileInfo.Int_DefaultApplication(IntLoc_J) = FLVMdl_SelectApplicationFileInfo.Int_DefaultApplication(IntLoc_I)

                FLVMdl_SelectApplicationFileInfo.Str_FileName(IntLoc_I) = StrLoc_FileName
                FLVMdl_SelectApplicationFileInfo.Int_ChangeApplication(IntLoc_I) = IntLoc_ChangeApp
                FLVMdl_SelectApplicationFileInfo.Int_DefaultApplication(IntLoc_I) = IntLoc_DefaultApp

                IntLoc_I += 1
                IntLoc_J -= 1
            Loop
            '軸値より小さな値が2値以上存在する場合
            If IntVal_MinIndex < IntLoc_I - 1 Then
                '再帰
                SortTreeViewApplicationSelectFile_Sub(IntVal_MinIndex, IntLoc_I - 1)
            End If
            '軸値より大きな値が2値以上存在する場合
            If IntVal_MaxIndex > IntLoc_J + 1 Then
                '再帰
                SortTreeViewApplicationSelectFile_Sub(IntLoc_J + 1, IntVal_MaxIndex)
            End If
        Catch ex As Exception

        End Try
    End Sub
End Module
