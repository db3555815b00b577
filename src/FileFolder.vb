''' <summary>
''' Wraps helpers for listing directories, fetching shell icons and names, and reading or writing
''' shortcut files, each in a nested class that implements IDisposable. File and Folder take a
''' snapshot when Path is assigned: they list files or subfolders into a private array and set
''' Count. Every index property then reads that array and turns any failure into a fallback value
''' instead of an exception, so Path must be set before Count or any index is read. Folder can also
''' leave out folders that look like shortcut folders while it builds the snapshot. FileFolderIcon
''' calls SHGetFileInfo and related shell functions, and keeps the latest Icon, its raw handle and
''' the last display and type names in fields that later calls replace and the Get properties read
''' back. ShortCut uses the WScript.Shell object, late-bound, to load a .lnk file and read its
''' target, or to write a new one.
''' </summary>
Public Class FileFolder

    '******************************************************************************
    '* ディレクトリの内容を取得する
    '******************************************************************************
    Friend Class File
        Implements IDisposable

        ''' <summary>
        ''' Drops the listing and the path and sets Count to 0, so later index getters fall into
        ''' their Catch branches and return their fallback values. The object can be used again by
        ''' assigning Path.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            FileList = Nothing
            StrCls_FullPath = Nothing
            IntCls_FileCount = 0
        End Sub

        '***************************************************************************************
        '* ディレクトリをセットする
        '***************************************************************************************
        Friend Property Path() As String
            Get
                ' Returns the text last assigned even when it named no existing directory, because
                ' the setter stores Value before it checks the directory.
                Return (StrCls_FullPath)
            End Get
            Set(ByVal Value As String)

                '----- ファイルを取得するディレクトリ名をセットする ---------------------
                StrCls_FullPath = Value

                '----- ファイル数を初期化する -------------------------------------------
                IntCls_FileCount = 0

                '----- データを準備する -------------------------------------------------
                Try
                    ' Count is reset before this check, so a missing directory, a failed listing
                    ' or an exception leaves Count at 0 and FileList Nothing. Example: a folder
                    ' holding three files and one subfolder gives Count 3, because GetFiles
                    ' returns files only and TopDirectoryOnly keeps out anything further down.
                    If (System.IO.Directory.Exists(StrCls_FullPath) = True) Then

                        ' The earlier listing is dropped before the new one replaces it. The array
                        ' lists the files present at this moment, so files added or removed later
                        ' are not seen until Path is assigned again.
                        If Not FileList Is Nothing Then
                            FileList = Nothing
                        End If

                        '----- ファイルを取得する ---------------------------------------
                        FileList _
                            = New System.IO.DirectoryInfo(StrCls_FullPath).GetFiles("*", _
                                                                                    IO.SearchOption.TopDirectoryOnly)

                        '---- ファイル数をセットする ------------------------------------
                        IntCls_FileCount = FileList.Length

                    Else
                        ' A path that is not an existing directory clears the listing; Count was
                        ' already reset to 0 above.
                        FileList = Nothing
                    End If
                Catch
                    '----- エラーの場合なにもしない ----------------------------------------
                    FileList = Nothing

                End Try

            End Set
        End Property
        ''' <summary>
        ''' Path text as last assigned, read back by the Path getter.
        ''' </summary>
        Private StrCls_FullPath As String

        ''' <summary>
        ''' Number of entries in FileList, so valid indexes for the index properties run from 0 to
        ''' Count - 1; it is 0 whenever no listing is held.
        ''' </summary>
        Friend Property Count() As Integer
            Get
                Return (IntCls_FileCount)
            End Get
            Set(ByVal Value As Integer)

            End Set
        End Property
        Private IntCls_FileCount As Integer

        Friend Property Name(ByVal IntVal_Index As Integer) As String
            Get
                ' Every index property follows this pattern: an index outside 0 to Count - 1, or a
                ' list that is Nothing, throws inside the Try, and the Catch returns a fallback
                ' instead, so callers see a fallback value and never an exception.
                Try
                    ' Name is the file name with its extension but without the folder, for example
                    ' "report.txt".
                    Return (FileList(IntVal_Index).Name)
                Catch
                    ' Here a failed lookup is marked by Nothing, not by an empty string.
                    Return (Nothing)
                End Try
            End Get
            Set(ByVal Value As String)

            End Set
        End Property

        Friend Property Extension(ByVal IntVal_Index As Integer) As String
            Get
                Try
                    ' FileInfo.Extension includes the leading dot, for example ".txt", and is
                    ' empty for a name without an extension.
                    Dim StrWork As String = FileList(IntVal_Index).Extension
                    If StrWork.Length >= 1 Then
                        ' Only a leading dot is removed: ".txt" becomes "txt", and a lone "."
                        ' becomes an empty string through the Else branch below.
                        If (StrWork.Substring(0, 1) = ".") Then
                            If (StrWork.Length >= 2) Then
                                StrWork = StrWork.Substring(1)
                            Else
                                StrWork = ""
                            End If
                        End If
                    End If
                    Return (StrWork)
                Catch
                    ' Unlike Name and FullPath, a failure here gives an empty string rather than
                    ' Nothing.
                    Return ("")
                End Try
            End Get
            Set(ByVal Value As String)

            End Set
        End Property

        Friend Property FullPath(ByVal IntVal_Index As Integer) As String
            Get
                Try
                    ' FullName is the absolute path including the folder, for example
                    ' "C:\data\report.txt".
                    Return (FileList(IntVal_Index).FullName)
                Catch
                    Return (Nothing)
                End Try
            End Get
            Set(ByVal Value As String)

            End Set
        End Property

        Friend Property Size(ByVal IntVal_Index As Integer) As Long
            Get
                Try
                    ' Length is the file size in bytes. A failed lookup also gives 0, the same as
                    ' an empty file, so 0 alone does not show an error.
                    Return (FileList(IntVal_Index).Length)
                Catch
                    Return (0)
                End Try
            End Get

            Set(ByVal Value As Long)

            End Set
        End Property

        Friend Property MakeTime(ByVal IntVal_Index As Integer) As Date
            Get
                Try
                    ' Returning Nothing from a Date property gives the default Date value,
                    ' 1/1/0001 00:00:00, which callers can test for as a failed lookup.
                    Return (FileList(IntVal_Index).CreationTime)
                Catch
                    Return (Nothing)
                End Try
            End Get
            Set(ByVal Value As Date)

            End Set
        End Property

        Friend Property LastTime(ByVal IntVal_Index As Integer) As Date
            Get
                Try
                    ' LastWriteTime is the time the file content was last written, in local time;
                    ' a failed lookup gives the default Date, as in MakeTime.
                    Return (FileList(IntVal_Index).LastWriteTime)
                Catch
                    Return(Nothing)
                End Try
            End Get
            Set(ByVal Value As Date)

            End Set
        End Property

        Friend Property Attributes(ByVal IntVal_Index As Integer) As IO.FileAttributes
            Get
                Try
                    ' The fallback 0 is an empty flag set, with no attribute bit on.
                    Return (FileList(IntVal_Index).Attributes)
                Catch
                    Return (0)
                End Try
            End Get
            Set(ByVal Value As System.IO.FileAttributes)

            End Set
        End Property

        Friend Property AttributesString(ByVal IntVal_Index As Integer) As String
            Get
                ' One letter is appended for each flag present, in the fixed order D, R, H, S, A,
                ' C, E. So a read-only, hidden file with the archive bit gives "RHA", and a file
                ' with none of these flags gives an empty string.
                Dim StrWork As String = ""

                Try
                    ' Each test masks out one flag: Attributes And Hidden is nonzero only when the
                    ' Hidden bit is set, whatever other bits are present.
                    If ((FileList(IntVal_Index).Attributes And IO.FileAttributes.Directory) <> 0) Then
                        StrWork = StrWork & "D"
                    End If
                    If ((FileList(IntVal_Index).Attributes And IO.FileAttributes.ReadOnly) <> 0) Then
                        StrWork = StrWork & "R"
                    End If
                    If ((FileList(IntVal_Index).Attributes And IO.FileAttributes.Hidden) <> 0) Then
                        StrWork = StrWork & "H"
                    End If
                    If ((FileList(IntVal_Index).Attributes And IO.FileAttributes.System) <> 0) Then
                        StrWork = StrWork & "S"
                    End If
                    If ((FileList(IntVal_Index).Attributes And IO.FileAttributes.Archive) <> 0) Then
                        StrWork = StrWork & "A"
                    End If
                    If ((FileList(IntVal_Index).Attributes And IO.FileAttributes.Compressed) <> 0) Then
                        StrWork = StrWork & "C"
                    End If
                    If ((FileList(IntVal_Index).Attributes And IO.FileAttributes.Encrypted) <> 0) Then
                        StrWork = StrWork & "E"
                    End If

                    Return (StrWork)
                Catch
                    ' On an exception the letters collected so far are returned. A bad index
                    ' already fails at the first test, so that case yields an empty string.
                    Return (StrWork)
                End Try
            End Get
            Set(ByVal Value As String)

            End Set
        End Property

        ''' <summary>
        ''' Holds the listing made by the last Path assignment. Every index property reads from this
        ''' array, and Nothing means there is no listing.
        ''' </summary>
        Private FileList() As System.IO.FileInfo

    End Class

    '******************************************************************************
    '* ディレクトリの内容を取得する
    '******************************************************************************
    Friend Class Folder
        Implements IDisposable

        ''' <summary>
        ''' Clears the listing, the path and the count but leaves ViewShortcutFolder as it was, so a
        ''' later Path assignment filters the same way.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            FolderList = Nothing
            StrCls_FullPath = Nothing
            IntCls_FolderCount = 0
        End Sub


        ''' <summary>
        ''' Chooses whether the Path setter keeps folders that look like shortcut folders. It is
        ''' read only inside that setter, so a change takes effect at the next Path assignment and
        ''' does not alter the current listing.
        ''' </summary>
        Friend Property ViewShortcutFolder() As Boolean
            Get
                Return (BlnCls_ShortCutView)
            End Get
            Set(ByVal Value As Boolean)
                BlnCls_ShortCutView = Value
            End Set
        End Property
        ''' <summary>
        ''' Defaults to True. In that case every subfolder returned by GetDirectories is kept and
        ''' the filtering below never runs.
        ''' </summary>
        Private BlnCls_ShortCutView As Boolean = True

        '***************************************************************************************
        '* ディレクトリをセットする
        '***************************************************************************************
        Friend Property Path(Optional ByVal IntVal_SearchOption As IO.SearchOption = IO.SearchOption.TopDirectoryOnly) As String
            Get
                ' The search option parameter matters only on assignment; the getter ignores it
                ' and returns the stored text.
                Return (StrCls_FullPath)
            End Get
            Set(ByVal Value As String)

                '----- ファイルを取得するディレクトリ名をセットする ---------------------
                StrCls_FullPath = Value

                '----- ファイル数を初期化する -------------------------------------------
                IntCls_FolderCount = 0

                '----- データを準備する -------------------------------------------------
                Try

                    ' The optional argument sets the depth: Path(IO.SearchOption.AllDirectories) =
                    ' root lists every folder below root at any depth, while the default lists
                    ' only its direct children.
                    If (System.IO.Directory.Exists(StrCls_FullPath) = True) Then

                        If FolderList Is Nothing = False Then
                            FolderList = Nothing
                        End If

                        '----- ファイルを取得する -------------------------------------
                        FolderList _
                            = New System.IO.DirectoryInfo(StrCls_FullPath).GetDirectories("*", _
                                                                                          IntVal_SearchOption)

                        ' GetDirectories returns an empty array rather than Nothing for a folder
                        ' without subfolders, so Count becomes 0 in that case.
                        If FolderList Is Nothing = False Then

                            '----- ファイル数をセットする -------------------------------------
                            IntCls_FolderCount = FolderList.Length

                            '----- ショートカットフォルダを処理する ---------------------------
                            ' Shortcutを生かす場合はすべてのフォルダを取得して処理する

                            If BlnCls_ShortCutView = False Then

                                ' The filter runs only when ViewShortcutFolder is False and at
                                ' least one folder was found.
                                If IntCls_FolderCount <> 0 Then

                                    '----- 該当のフォルダがショートカットならばはずす -----------
                                    Dim FolderListWork() As IO.DirectoryInfo = Nothing
                                    ' Counts the folders kept so far, and is also the index of the
                                    ' next free slot in FolderListWork.
                                    Dim IntLoop_Count As Integer = 0
                                    Dim IntLoop_Index As Integer
                                    Dim StrLinkPath As String
                                    Dim BlnShortCut As Boolean
                                    Dim Info As System.IO.FileInfo
                                    Dim IntFileAttribute As Integer
                                    Dim InfoDesktopIniFile As System.IO.FileInfo
                                    Dim IntDesktopIniFileAttribute As Integer

                                    ' During this loop FolderList still holds the unfiltered
                                    ' listing, because FullPath(IntLoop_Index, ...) reads
                                    ' FolderList. Replacing FolderList before the loop ends would
                                    ' make the indexes point at the wrong folders.
                                    For IntLoop_Index = 0 To (IntCls_FolderCount - 1)

                                        ' Passing the separator as the extra mark makes FullPath
                                        ' end with it, so for folder "C:\a\b" this builds
                                        ' "C:\a\b\target.lnk".
                                        StrLinkPath = FullPath(IntLoop_Index, IO.Path.DirectorySeparatorChar) & "target.lnk"
                                        BlnShortCut = True

                                        ' This Do While True block runs once and exists only so
                                        ' that Exit Do can leave it early; both paths through it
                                        ' end with Exit Do.
                                        Do While (True)

                                            ' BlnShortCut starts as whether target.lnk exists. The
                                            ' Desktop.ini checks below can only turn it to False,
                                            ' never to True.
                                            BlnShortCut = System.IO.File.Exists(StrLinkPath)
                                            If BlnShortCut = True Then
                                                Info = New System.IO.FileInfo(StrLinkPath)
                                                IntFileAttribute = Info.Attributes()
                                                Info = Nothing
                                            End If

                                            '----- Desktpo.Iniファイルをチェックする ---------
                                            StrLinkPath = FullPath(IntLoop_Index, IO.Path.DirectorySeparatorChar) & _
                                                                    "Desktop.ini"
                                            ' First.
                                            '   ExistFile
                                            If System.IO.File.Exists(StrLinkPath) = False Then
                                                ' Without a Desktop.ini the folder is not treated as
                                                ' a shortcut folder, whatever target.lnk says.
                                                BlnShortCut = False
                                                Exit Do
                                            End If
                                            ' First.
                                            '   ExistHiddenAttribute
                                            InfoDesktopIniFile = New System.IO.FileInfo(StrLinkPath)
                                            IntDesktopIniFileAttribute = InfoDesktopIniFile.Attributes()
                                            InfoDesktopIniFile = Nothing
                                            ' The mask keeps only the Hidden bit, so this test
                                            ' passes only when Desktop.ini is hidden. Taken
                                            ' together, a folder is dropped only when target.lnk
                                            ' exists, Desktop.ini exists and Desktop.ini is
                                            ' hidden; a folder with target.lnk but a visible
                                            ' Desktop.ini is kept.
                                            If (IntDesktopIniFileAttribute And IO.FileAttributes.Hidden) _
                                                <> IO.FileAttributes.Hidden Then
                                                BlnShortCut = False
                                            End If

                                            Exit Do

                                        Loop

                                        ' The Then branch is empty: a folder judged to be a
                                        ' shortcut folder is simply not copied.
                                        If BlnShortCut = True Then

                                        Else
                                            '----- シヨートカッドでないフォルダのみをセットする ----
                                            ReDim Preserve FolderListWork(IntLoop_Count)
                                            ' The ReDim Preserve above grows the work array by one
                                            ' slot for each kept folder and keeps the earlier
                                            ' entries, so the kept folders stay in their original
                                            ' order.
                                            FolderListWork(IntLoop_Count) = FolderList(IntLoop_Index)
                                            IntLoop_Count += 1
                                        End If

                                   Next

                                    ' Shortcut関係のフォルダがあった場合は再セットする
                                    If IntLoop_Count = IntCls_FolderCount Then

                                    Else
                                        ' If nothing was dropped, the empty Then above leaves
                                        ' FolderList as it is. If every folder was dropped, the
                                        ' list becomes Nothing with Count 0. Example: 5 folders of
                                        ' which 2 are shortcut folders give IntLoop_Count 3, and
                                        ' the Else below copies those 3 into a new FolderList.
                                        If IntLoop_Count = 0 Then
                                            FolderList = Nothing
                                            IntCls_FolderCount = 0
                                        Else
                                            ' The list is rebuilt at the reduced size, so Count
                                            ' and the valid index range 0 to Count - 1 shrink
                                            ' together.
                                            ReDim FolderList(IntLoop_Count - 1)
                                            ' ReDim without Preserve emptied FolderList, but
                                            ' FolderListWork still holds the kept DirectoryInfo
                                            ' objects, which are copied back by position.
                                            For IntLoop_Index = 0 To (IntLoop_Count - 1)
                                                FolderList(IntLoop_Index) = FolderListWork(IntLoop_Index)
                                            Next
                                            IntCls_FolderCount = FolderList.Length
                                        End If
                                    End If

                                    ' The work array is needed only during filtering and is
                                    ' released here.
                                    FolderListWork = Nothing

                                End If

                            End If

                        End If

                    Else
                        ' A path that is not an existing directory clears the listing; Count stays
                        ' 0 from the reset above.
                        FolderList = Nothing

                    End If

                Catch ex As Exception
                    ' Any exception, from listing or from filtering, clears the listing; the index
                    ' getters then return their fallback values.
                    FolderList = Nothing

                End Try

            End Set
        End Property

        ''' <summary>
        ''' Path text as last assigned, kept even when it names no directory.
        ''' </summary>
        Private StrCls_FullPath As String

        ''' <summary>
        ''' This is the count after filtering, so with ViewShortcutFolder False it can be less than
        ''' the number of subfolders on disk; valid indexes are 0 to Count - 1.
        ''' </summary>
        Friend Property Count() As Integer
            Get
                Return (IntCls_FolderCount)
            End Get
            Set(ByVal Value As Integer)

            End Set
        End Property
        Private IntCls_FolderCount As Integer

        Friend Property Name(ByVal IntVal_Index As Integer) As String
            Get
                Try
                    ' Name is the last part of the folder path, for example "b" for "C:\a\b".
                    Return (FolderList(IntVal_Index).Name)
                Catch
                    Return (Nothing)
                End Try
            End Get
            Set(ByVal Value As String)

            End Set
        End Property

        Friend Property FullPath(ByVal IntVal_Index As Integer, _
                                Optional ByVal StrVal_AddLastMark As String = "") As String
            Get
                Try
                    ' The optional mark is appended as given, so FullPath(0, "\") for "C:\a\b"
                    ' gives "C:\a\b\". The filter in the Path setter relies on this to build file
                    ' paths inside a folder. A bad index gives Nothing, not the mark alone.
                    Return (FolderList(IntVal_Index).FullName & StrVal_AddLastMark)
                Catch
                    Return (Nothing)
                End Try
            End Get
            Set(ByVal Value As String)

            End Set
        End Property

        Friend Property MakeTime(ByVal IntVal_Index As Integer) As Date
            Get
                Try
                    ' On failure, Nothing becomes the default Date, 1/1/0001, as in File.MakeTime.
                    Return (FolderList(IntVal_Index).CreationTime)
                Catch
                    Return (Nothing)
                End Try
            End Get
            Set(ByVal Value As Date)

            End Set
        End Property

        Friend Property LastTime(ByVal IntVal_Index As Integer) As Date
            Get
                Try
                    Return (FolderList(IntVal_Index).LastWriteTime)
                Catch
                    Return(Nothing)
                End Try
            End Get
            Set(ByVal Value As Date)

            End Set
        End Property

        Friend Property Attributes(ByVal IntVal_Index As Integer) As IO.FileAttributes
            Get
                Try
                    ' The fallback 0 is an empty flag set. A real folder always has the Directory
                    ' bit, so 0 marks a failed lookup here.
                    Return (FolderList(IntVal_Index).Attributes)
                Catch
                    Return (0)
                End Try
            End Get
            Set(ByVal Value As System.IO.FileAttributes)

            End Set
        End Property

        Friend Property AttributesString(ByVal IntVal_Index As Integer) As String
            Get
                ' The letter order is the same as in File.AttributesString. Since folders carry
                ' the Directory bit, a plain folder gives "D" and a hidden system folder gives
                ' "DHS".
                Dim StrWork As String = ""

                Try
                    If ((FolderList(IntVal_Index).Attributes And IO.FileAttributes.Directory) <> 0) Then
                        StrWork = StrWork & "D"
                    End If
                    If ((FolderList(IntVal_Index).Attributes And IO.FileAttributes.ReadOnly) <> 0) Then
                        StrWork = StrWork & "R"
                    End If
                    If ((FolderList(IntVal_Index).Attributes And IO.FileAttributes.Hidden) <> 0) Then
                        StrWork = StrWork & "H"
                    End If
                    If ((FolderList(IntVal_Index).Attributes And IO.FileAttributes.System) <> 0) Then
                        StrWork = StrWork & "S"
                    End If
                    If ((FolderList(IntVal_Index).Attributes And IO.FileAttributes.Archive) <> 0) Then
                        StrWork = StrWork & "A"
                    End If
                    If ((FolderList(IntVal_Index).Attributes And IO.FileAttributes.Compressed) <> 0) Then
                        StrWork = StrWork & "C"
                    End If
                    If ((FolderList(IntVal_Index).Attributes And IO.FileAttributes.Encrypted) <> 0) Then
                        StrWork = StrWork & "E"
                    End If

                    Return (StrWork)
                Catch
                    ' A bad index already fails at the first test, so it returns an empty string.
                    Return (StrWork)
                End Try

            End Get
            Set(ByVal Value As String)

            End Set
        End Property

        ''' <summary>
        ''' Listing from the last Path assignment, already filtered when ViewShortcutFolder is
        ''' False; Nothing means there is no listing.
        ''' </summary>
        Private FolderList() As System.IO.DirectoryInfo

    End Class

    '************************************************************************************************
    '* ファイルとフォルダのアイコンを取得する
    '************************************************************************************************
    Friend Class FileFolderIcon
        Implements IDisposable

        ''' <summary>
        ''' Length in characters of the fixed display-name buffer in SHFILEINFO and of the
        ''' folder-name buffer in SPFOLDERNAME.
        ''' </summary>
        Private Const MAX_PATH As Integer = 260
        ''' <summary>
        ''' Flag bits for the uFlags argument of SHGetFileInfo. The methods below combine them with
        ''' Or, and callers can add more through each method's optional IntVal_GetIconInfo argument.
        ''' </summary>
        Friend Const SHGFI_ICON = &H100
        ''' <summary>
        ''' Its value is 0, so Or-ing it in changes nothing: the shell gives the large icon whenever
        ''' SHGFI_SMALLICON is absent.
        ''' </summary>
        Friend Const SHGFI_LARGEICON = &H0
        Friend Const SHGFI_SMALLICON = &H1
        Friend Const SHGFI_OPENICON = &H2
        Friend Const SHGFI_DISPLAYNAME = &H200
        Friend Const SHGFI_TYPENAME = &H400
        Friend Const SHGFI_ATTRIBUTES = &H800
        Friend Const SHGFI_ICONLOCATION = &H1000
        Friend Const SHGFI_EXETYPE = &H2000
        Friend Const SHGFI_SYSICONINDEX = &H4000
        Friend Const SHGFI_LINKOVERLAY = &H8000
        Friend Const SHGFI_SELECTED = &H10000
        Friend Const SHGFI_SHELLICONSIZE = &H4
        ''' <summary>
        ''' Tells SHGetFileInfo to read its first argument as a pointer to an item ID list instead
        ''' of a path string; the special-folder methods pass it together with the IntPtr
        ''' declaration.
        ''' </summary>
        Friend Const SHGFI_PIDL = &H8
        Friend Const SHGFI_USEFILEATTRIBUTES = &H10
        Friend Enum IconSizes
            SMALLICON = SHGFI_SMALLICON
        End Enum

        ' Equates for SHGetFileInfo (ImageList) functions
        Friend Const ILD_NORMAL = &H0
        Friend Const ILD_TRANSPARENT = &H1
        Friend Const ILD_BLEND25 = &H2
        Friend Const ILD_SELECTED = &H4
        Friend Const ILD_FOCUS = &H4
        Friend Const ILD_MASK = &H10
        Friend Const ILD_IMAGE = &H20
        Friend Const ILD_ROP = &H40
        Friend Const ILD_OVERLAYMASK = &HF00

        '----- スペシャルフォルダに対するフォルダーコード -------------------------------
        Friend Enum CSIDL As Integer
            ''' <summary>
            ''' These values are the shell's special folder IDs, passed as nFolder to
            ''' SHGetSpecialFolderLocation and as lFolder to GetShellFolderPath. They must match the
            ''' shell's numbering exactly, so they can't be renumbered.
            ''' </summary>
            DESKTOP = &H0                   'デスクトップ
            INTERNET = &H1                  'インターネット
            PROGRAMS = &H2                  'プログラム
            CONTROLS = &H3                  'コントロールパネル
            PRINTERS = &H4                  'プリンター
            PERSONAL = &H5                  '個人用
            FAVORITES = &H6                 'お気に入り
            STARTUP = &H7                   'スタートアップ
            RECENT = &H8                    '最近使ったファイル
            SENDTO = &H9                    '[送る]
            BITBUCKET = &HA                 'ごみ箱
            STARTMENU = &HB                 'スタートメニュー
            MYDOCUMENTS = &HC               'マイドキュメント
            MYMUSIC = &HD                   'マイミュージック
            MYVIDEO = &HE                   'マイビデオ
            DESKTOPDIRECTORY = &H10         'デスクトップディレクトリ
            DRIVES = &H11                   'マイコンピュータ
            NETWORK = &H12                  'ネットワーク
            NETHOOD = &H13                  'NetHood
            FONTS = &H14                    'フォント
            TEMPLATES = &H15                'テンプレート
            COMMON_STARTMENU = &H16         '共通のスタートメニュー
            COMMON_PROGRAMS = &H17          '共通のプログラム
            COMMON_STARTUP = &H18           '共通のスタートアップ
            COMMON_DESKTOPDIRECTORY = &H19  '共通のデスクトップ
            APPDATA = &H1A                  'アプリケーションデータ
            PRINTHOOD = &H1B                'PrintHood
            LOCAL_APPDATA = &H1C            'ローカルのアプリケーションデータ
            ALTSTARTUP = &H1D               'Alt スタートアップ
            COMMON_ALTSTARTUP = &H1E        '共通のAlt スタートアップ
            COMMON_FAVORITES = &H1F         '共通のお気に入り
            INTERNET_CACHE = &H20           'インターネットキャッシュ
            COOKIES = &H21                  'クッキー
            HISTORY = &H22                  '履歴
            WINDOWS = &H24                  'Windows
            SYSTEM = &H25
            PROGRAM_FILES = &H26            'Program Files
            MYPICTURES = &H27               '自分の写真
            PROFILE = &H28                  'ユーザープロファイル
            ADMINTOOLS = &H30               '管理ツール
            CONNECTIONS = &H31
        End Enum


#Region "APIの定義"

        ''' <summary>
        ''' Managed form of the shell's SHFILEINFO record, which SHGetFileInfo fills in. The field
        ''' order and the fixed string sizes set the layout the shell writes into, and
        ''' Marshal.SizeOf of this structure is passed as cbFileInfo, so changing a field changes
        ''' that size too.
        ''' </summary>
        Private Structure SHFILEINFO
            ''' <summary>
            ''' Icon handle, filled when SHGFI_ICON is among the flags. It stays zero otherwise, and
            ''' the methods below test for zero before wrapping it.
            ''' </summary>
            Public hIcon As IntPtr
            Public iIcon As IntPtr
            Public dwAttributes As Integer
            ''' <summary>
            ''' Marshalled as a fixed buffer of MAX_PATH characters inside the structure. The shell
            ''' fills it when SHGFI_DISPLAYNAME is among the flags.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs( _
                System.Runtime.InteropServices.UnmanagedType.ByValTStr, _
                SizeConst:=MAX_PATH)> _
            Public szDisplayName As String
            ''' <summary>
            ''' Fixed 80-character buffer that the shell fills with the type name when
            ''' SHGFI_TYPENAME is among the flags.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs( _
                 System.Runtime.InteropServices.UnmanagedType.ByValTStr, _
                 SizeConst:=80)> _
            Public szTypeName As String
        End Structure

        ''' <summary>
        ''' Path-string form of SHGetFileInfo. psfi is passed ByRef so the shell writes straight
        ''' into the caller's structure. A zero result means failure for the flag sets used here,
        ''' and every caller tests for it before reading the structure.
        ''' </summary>
        Private Declare Function SHGetFileInfo Lib "shell32.dll" _
            Alias "SHGetFileInfo" _
            (ByVal pszPath As String, _
             ByVal dwFileAttributes As Integer, _
             ByRef psfi As SHFILEINFO, _
             ByVal cbFileInfo As Integer, _
             ByVal uFlags As Integer) As IntPtr

        ''' <summary>
        ''' Releases a native icon handle; it is called only through NSDDestroyIcon.
        ''' </summary>
        Private Declare Function DestroyIcon Lib "user32.dll" _
            Alias "DestroyIcon" _
            (ByVal hIcon As IntPtr) As Integer

        ''' <summary>
        ''' Second declaration of the same export, taking an IntPtr as first argument, so that a
        ''' PIDL from SHGetSpecialFolderLocation can be passed along with SHGFI_PIDL.
        ''' </summary>
        Private Declare Function SHGetFileInfoIntPath Lib "shell32.dll" _
            Alias "SHGetFileInfo" _
            (ByVal pszPath As IntPtr, _
             ByVal dwFileAttributes As Integer, _
             ByRef psfi As SHFILEINFO, _
             ByVal cbFileInfo As Integer, _
             ByVal uFlags As Integer) As IntPtr

        Private Declare Function ImageList_GetIcon Lib "comctl32.dll" _
                Alias "ImageList_GetIcon" _
                (ByVal himl As IntPtr, _
                 ByVal i As Integer, _
                 ByVal flags As Int32) As IntPtr

        ''' <summary>
        ''' Gives the desktop window handle, which is passed as the owner window to
        ''' SHGetSpecialFolderLocation.
        ''' </summary>
        Private Declare Function GetDesktopWindow Lib "user32" _
                    Alias "GetDesktopWindow" () As Integer

        ''' <summary>
        ''' Returns through ppidl an item ID list for the given CSIDL, allocated by the shell. That
        ''' memory has to be released with CoTaskMemFree, which each caller here does in a Finally
        ''' block.
        ''' </summary>
        Private Declare Function SHGetSpecialFolderLocation Lib "shell32.dll" _
                Alias "SHGetSpecialFolderLocation" _
                (ByVal hwndOwner As Int32, _
                ByVal nFolder As Int32, _
                ByRef ppidl As IntPtr) As Integer

        Private Declare Function CoTaskMemFree Lib "ole32.dll" _
                    Alias "CoTaskMemFree" _
                    (ByVal pv As IntPtr) As Integer

#End Region

        ''' <summary>
        ''' The one Icon this object currently holds. Every method here except GetIconInfo disposes
        ''' it once its shell call succeeds, so an Icon returned earlier is disposed by the next
        ''' such call. A caller that needs it longer must keep its own copy, for example with Clone.
        ''' </summary>
        Private myIcon As Drawing.Icon

        ''' <summary>
        ''' Raw handle behind the last icon. Icon.FromHandle does not take ownership, so disposing
        ''' myIcon leaves this handle alive; NSDDestroyIcon is the method here that releases it.
        ''' </summary>
        Friend ReadOnly Property GethIcon() As IntPtr
            Get
                Return (MyhIcon)
            End Get
        End Property
        Private MyhIcon As IntPtr

        ''' <summary>
        ''' Starts with no icon, no names and a zero handle; GetDisplayName and GetTypeName return
        ''' Nothing until some call fills them.
        ''' </summary>
        Friend Sub New()
            myIcon = Nothing
            myDisplayName = Nothing
            myTypeName = Nothing
            MyhIcon = 0
        End Sub

        ''' <summary>
        ''' Disposes the held Icon wrapper and clears both names. The native handle in MyhIcon is
        ''' not destroyed here; see GethIcon.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If (myIcon Is Nothing) = False Then
                myIcon.Dispose()
                myIcon = Nothing
            End If
            myDisplayName = Nothing
            myTypeName = Nothing
        End Sub


        '*******************************************************************************
        '* 指定されたファイル、フォルダの大きいアイコンを取得する
        '*******************************************************************************
        Friend Property GetIcon(ByVal StrVal_FullPath As String, _
                                Optional ByVal IntVal_GetIconInfo As Integer = 0) _
                                As Drawing.Icon
            Get
                Try

                    Dim BlnExistObject As Boolean = False
                    BlnExistObject = False

                    ' Only a path that exists as a file or as a folder is passed to the shell. For
                    ' any other path nothing changes, and the icon from an earlier call, or
                    ' Nothing, is returned.
                    If System.IO.File.Exists(StrVal_FullPath) Then
                        BlnExistObject = True
                    Else
                        If System.IO.Directory.Exists(StrVal_FullPath) Then
                            BlnExistObject = True
                        End If
                    End If

                    If BlnExistObject = True Then

                        Dim hImgSmall As IntPtr   'the handle to the system image list
                        Dim shfi As SHFILEINFO
                        Dim uFlags_SHGFI As Integer

                        ' A freshly zeroed structure, so hIcon reads zero unless the shell sets
                        ' it.
                        shfi = New SHFILEINFO()

                        ' SHGFI_LARGEICON is set, so the shell returns the large icon together
                        ' with the type name.
                        uFlags_SHGFI = SHGFI_LARGEICON Or SHGFI_ICON Or SHGFI_TYPENAME Or IntVal_GetIconInfo
                        ' Example: with IntVal_GetIconInfo = SHGFI_OPENICON (&H2) the flags are
                        ' &H0 Or &H100 Or &H400 Or &H2 = &H502, asking for the large open-state
                        ' icon and the type name. The display name is requested only if the caller
                        ' adds SHGFI_DISPLAYNAME (&H200).
                        hImgSmall = SHGetFileInfo(StrVal_FullPath, _
                                                  0, _
                                                  shfi, _
                                                  System.Runtime.InteropServices.Marshal.SizeOf(shfi), _
                                                  uFlags_SHGFI)

                        '----- Check the handle is valid -----------------------------
                        If Not (hImgSmall.Equals(IntPtr.Zero)) Then

                            ' The previous Icon is disposed as soon as the call succeeds, before
                            ' it is known whether a new icon came back.
                            If Not (myIcon Is Nothing) Then
                                myIcon.Dispose()
                                myIcon = Nothing
                            End If

                            ' The names are copied from this first call only; the fallback call
                            ' below does not update them.
                            myDisplayName = shfi.szDisplayName
                            myTypeName = shfi.szTypeName

                            If shfi.hIcon <> IntPtr.Zero Then
                                '----- Dispose correctly when the instance dies for all created icons.  -------
                                myIcon = System.Drawing.Icon.FromHandle(shfi.hIcon)
                                MyhIcon = shfi.hIcon

                            Else
                                '----- Targetがショートカットのときは、アイコンを取得できない ----
                                ' ここはどのアイコンというわけでもなく手続き上に存在する取得
                                Dim shfi2 As SHFILEINFO
                                ' When the first call succeeds but brings no icon, the shell is
                                ' asked again with only SHGFI_ICON and SHGFI_LARGEICON, dropping
                                ' the type name and any caller flags. myIcon was already released
                                ' above, so if this second call also yields no icon, Nothing is
                                ' returned.
                                Dim uFlags_SHGFI2 As Integer
                                Dim hImgSmall2 As IntPtr

                                shfi2 = New SHFILEINFO()   '※クラスの場合
                                uFlags_SHGFI2 = SHGFI_ICON Or SHGFI_LARGEICON
                                hImgSmall2 = SHGetFileInfo(StrVal_FullPath, _
                                                            0, _
                                                            shfi2, _
                                                            System.Runtime.InteropServices.Marshal.SizeOf(shfi2), _
                                                            uFlags_SHGFI2)

                                If Not (hImgSmall2.Equals(IntPtr.Zero)) Then

                                    If shfi2.hIcon <> IntPtr.Zero Then
                                        '----- Dispose correctly when the instance dies for all created icons.  -------
                                        myIcon = System.Drawing.Icon.FromHandle(shfi2.hIcon)
                                        MyhIcon = shfi2.hIcon
                                    End If

                                End If

                            End If

                        End If

                    End If

                    '----- Icon Object Return ----------------------------------------
                    Return (myIcon)

                Catch
                    ' Any exception gives Nothing, while myIcon keeps whatever it held.
                    Return (Nothing)

                End Try
            End Get

            Set(ByVal Value As Drawing.Icon)

            End Set
        End Property


        '****************************************************************************************
        '* 指定されたファイル、フォルダの小さいアイコンを取得する
        '***************************************************************************************
        Friend Property GetSmallIcon(ByVal StrVal_FullPath As String, _
                                Optional ByVal IntVal_GetIconInfo As Integer = 0) _
                                As Drawing.Icon
            Get
                Try

                    Dim BlnExistObject As Boolean = False

                    BlnExistObject = False

                    ' Same existence test as GetIcon: for a missing path the icon held before, or
                    ' Nothing, is returned unchanged.
                    If System.IO.File.Exists(StrVal_FullPath) Then
                        BlnExistObject = True
                    Else
                        If System.IO.Directory.Exists(StrVal_FullPath) Then
                            BlnExistObject = True
                        End If
                    End If

                    If BlnExistObject = True Then

                        Dim hImgSmall As IntPtr   'the handle to the system image list
                        Dim shfi As SHFILEINFO
                        Dim uFlags_SHGFI As Integer

                        shfi = New SHFILEINFO()

                        ' SHGFI_SMALLICON Or SHGFI_ICON gives &H101 before any caller flags. This
                        ' method never stores display or type names, so GetDisplayName and
                        ' GetTypeName still report an earlier call.
                        uFlags_SHGFI = SHGFI_SMALLICON Or SHGFI_ICON Or IntVal_GetIconInfo
                        hImgSmall = SHGetFileInfo(StrVal_FullPath, _
                                                  0, _
                                                  shfi, _
                                                  System.Runtime.InteropServices.Marshal.SizeOf(shfi), _
                                                  uFlags_SHGFI)

                        '----- Check the handle is valid ----------------------------------
                        If Not (hImgSmall.Equals(IntPtr.Zero)) Then

                            ' Because the old icon is disposed before hIcon is tested, a
                            ' successful call that yields no icon in either attempt leaves myIcon
                            ' Nothing, and Nothing is returned.
                            If Not (myIcon Is Nothing) Then
                                myIcon.Dispose()
                                myIcon = Nothing
                            End If

                            If shfi.hIcon <> IntPtr.Zero Then
                                '----- Dispose correctly when the instance dies for all created icons.  -------
                                myIcon = System.Drawing.Icon.FromHandle(shfi.hIcon)
                                MyhIcon = shfi.hIcon

                            Else
                                '----- Targetがショートカットのときは、アイコンを取得できない ----
                                ' ここはどのアイコンというわけでもなく手続き上に存在する取得
                                Dim shfi2 As SHFILEINFO
                                Dim uFlags_SHGFI2 As Integer
                                Dim hImgSmall2 As IntPtr

                                shfi2 = New SHFILEINFO()   '※クラスの場合
                                ' The retry drops the caller's flags and keeps only the small icon
                                ' request, &H101.
                                uFlags_SHGFI2 = SHGFI_ICON Or SHGFI_SMALLICON
                                hImgSmall2 = SHGetFileInfo(StrVal_FullPath, _
                                                            0, _
                                                            shfi2, _
                                                            System.Runtime.InteropServices.Marshal.SizeOf(shfi2), _
                                                            uFlags_SHGFI2)

                                If Not (hImgSmall2.Equals(IntPtr.Zero)) Then

                                    If shfi2.hIcon <> IntPtr.Zero Then
                                        '----- Dispose correctly when the instance dies for all created icons.  -------
                                        myIcon = System.Drawing.Icon.FromHandle(shfi2.hIcon)
                                        MyhIcon = shfi2.hIcon
                                    End If

                                End If

                            End If

                        End If

                    End If

                    '----- Icon Object Return ----------------------------------------
                    Return (myIcon)

                Catch
                    Return (Nothing)

                End Try
            End Get
            Set(ByVal Value As Drawing.Icon)

            End Set
        End Property


        '********************************************************************************
        '* 指定されたスペシャルフォルダ名称を取得する
        '********************************************************************************
        Friend Property GetSpecialFolderInfo(ByVal CSIDLVal_SpecialFolderNo As FileFolderIcon.CSIDL, _
                                             Optional ByVal IntVal_GetIconInfo As Integer = 0) As String
            Get
                Try
                    Dim StrWork As String = ""
                    Dim pidl As IntPtr
                    Dim IntResult As Integer

                    Dim shfi As New SHFILEINFO()

                    ' Returns in pidl a shell-allocated PIDL for the chosen CSIDL, for example
                    ' CSIDL.DRIVES (&H11) for the computer's drive view.
                    IntResult = SHGetSpecialFolderLocation(GetDesktopWindow(), _
                                                           CSIDLVal_SpecialFolderNo, _
                                                           pidl)

                    Try
                        Dim hImgSmall As IntPtr
                        Dim uFlags As Integer

                        ' SHGFI_PIDL Or SHGFI_TYPENAME is &H408. The display name returned below
                        ' is requested only when the caller adds SHGFI_DISPLAYNAME, giving &H608,
                        ' and no icon is requested unless the caller adds SHGFI_ICON.
                        uFlags = SHGFI_PIDL Or SHGFI_TYPENAME Or IntVal_GetIconInfo

                        hImgSmall = SHGetFileInfoIntPath(pidl, _
                                                     0, _
                                                     shfi, _
                                                     System.Runtime.InteropServices.Marshal.SizeOf(shfi), _
                                                     uFlags)

                        If Not (hImgSmall.Equals(IntPtr.Zero)) Then

                            ' A successful call disposes the held icon even though this method
                            ' asks for no icon by default, so an Icon returned earlier by another
                            ' method is disposed here too.
                            If (myIcon Is Nothing) = False Then
                                myIcon.Dispose()
                                myIcon = Nothing
                            End If

                            ' Only the display name is returned. The type name in shfi.szTypeName
                            ' is not stored, and myDisplayName is left as it was.
                            StrWork = shfi.szDisplayName

                            If shfi.hIcon <> IntPtr.Zero Then
                                '----- Dispose correctly when the instance dies for all created icons.  -------
                                myIcon = System.Drawing.Icon.FromHandle(shfi.hIcon)
                                MyhIcon = shfi.hIcon
                            End If

                        End If

                    Catch

                    Finally
                        ' Runs after success, failure or exception, so the PIDL is freed once per
                        ' call. The inner Catch swallows errors, so StrWork keeps its start value
                        ' when the shell call fails.
                        CoTaskMemFree(pidl)

                    End Try

                    pidl = Nothing

                    Return (StrWork)

                Catch
                    Return ("")

                End Try
            End Get
            Set(ByVal Value As String)

            End Set
        End Property


        '********************************************************************************
        '* 指定されたスペシャルフォルダの小さいアイコンを取得する
        '********************************************************************************
        Friend Property GetSpecialFolderIcon(ByVal CSIDLVal_SpecialFolderNo As FileFolderIcon.CSIDL, _
                               Optional ByVal IntVal_GetIconInfo As Integer = 0) _
                               As Drawing.Icon
            Get

                Try

                    Dim pidl As IntPtr
                    Dim IntResult As Integer
                    Dim shfi As New SHFILEINFO()

                    ' Same PIDL fetch as GetSpecialFolderInfo. The PIDL stays valid until the
                    ' Finally below, so both SHGetFileInfo attempts can use it.
                    IntResult = SHGetSpecialFolderLocation(GetDesktopWindow(), _
                                                           CSIDLVal_SpecialFolderNo, _
                                                           pidl)

                    Try
                        Dim hImgSmall As IntPtr
                        Dim uFlags As Integer

                        ' Before any caller flags these are &H8 Or &H400 Or &H100 Or &H1 = &H509:
                        ' the small icon plus the type name, read through the PIDL.
                        uFlags = SHGFI_PIDL Or SHGFI_TYPENAME Or SHGFI_ICON Or SHGFI_SMALLICON Or IntVal_GetIconInfo

                        hImgSmall = SHGetFileInfoIntPath(pidl, _
                                                     0, _
                                                     shfi, _
                                                     System.Runtime.InteropServices.Marshal.SizeOf(shfi), _
                                                     uFlags)

                        ' As in GetIcon, a nonzero result disposes the previous icon first; a zero
                        ' result leaves it and returns it.
                        If Not (hImgSmall.Equals(IntPtr.Zero)) Then

                            If (myIcon Is Nothing) = False Then
                                myIcon.Dispose()
                                myIcon = Nothing
                            End If

                            ' Unlike GetSpecialFolderInfo, this method stores both names, so
                            ' GetTypeName afterwards gives the special folder's type name.
                            myDisplayName = shfi.szDisplayName
                            myTypeName = shfi.szTypeName

                            If shfi.hIcon <> IntPtr.Zero Then
                                '----- Dispose correctly when the instance dies for all created icons.  -------
                                myIcon = System.Drawing.Icon.FromHandle(shfi.hIcon)
                                MyhIcon = shfi.hIcon

                            Else
                                '----- Targetがショートカットのときは、アイコンを取得できない ----
                                ' ここはどのアイコンというわけでもなく手続き上に存在する取得
                                Dim shfi2 As SHFILEINFO
                                Dim uFlags_SHGFI2 As Integer
                                Dim hImgSmall2 As IntPtr

                                shfi2 = New SHFILEINFO()
                                ' SHGFI_PIDL stays in the retry flags (&H109) because pidl is
                                ' still a PIDL and not a path string; without it the shell would
                                ' read the pointer as text.
                                uFlags_SHGFI2 = SHGFI_PIDL Or SHGFI_ICON Or SHGFI_SMALLICON
                                hImgSmall2 = SHGetFileInfoIntPath(pidl, _
                                                           0, _
                                                           shfi2, _
                                                           System.Runtime.InteropServices.Marshal.SizeOf(shfi2), _
                                                           uFlags_SHGFI2)

                                If Not (hImgSmall2.Equals(IntPtr.Zero)) Then

                                    If shfi2.hIcon <> IntPtr.Zero Then
                                        '----- Dispose correctly when the instance dies for all created icons.  -------
                                        myIcon = System.Drawing.Icon.FromHandle(shfi2.hIcon)
                                        MyhIcon = shfi2.hIcon
                                    End If

                                End If

                            End If

                        End If

                    Catch

                    Finally
                        ' Frees the PIDL once both attempts are done, also after an exception
                        ' caught by the empty Catch.
                        CoTaskMemFree(pidl)

                    End Try

                    pidl = Nothing

                    '----- Icon Object Return ----------------------------------------
                    Return (myIcon)

                Catch
                    Return (Nothing)

                End Try
            End Get

            Set(ByVal Value As Drawing.Icon)

            End Set
        End Property


        '********************************************************************************
        '* 指定されたスペシャルフォルダの大きいアイコンを取得する
        '********************************************************************************
        Friend Property GetSpecialFolderLargeIcon(ByVal CSIDLVal_SpecialFolderNo As FileFolderIcon.CSIDL, _
                               Optional ByVal IntVal_GetIconInfo As Integer = 0) _
                               As Drawing.Icon
            Get
                Try

                    Dim shfi As New SHFILEINFO()
                    Dim pidl As IntPtr
                    Dim IntResult As Integer

                    ' Nothing for an IntPtr is IntPtr.Zero; the shell fills pidl in the next call.
                    pidl = Nothing

                    IntResult = SHGetSpecialFolderLocation(GetDesktopWindow(), _
                                                           CSIDLVal_SpecialFolderNo, _
                                                           pidl)

                    Try
                        Dim hImgSmall As IntPtr
                        Dim uFlags As Integer

                        ' Without SHGFI_SMALLICON the large icon is returned; the flags are &H8 Or
                        ' &H400 Or &H100 = &H508 before any caller flags.
                        uFlags = SHGFI_PIDL Or SHGFI_TYPENAME Or SHGFI_ICON Or IntVal_GetIconInfo

                        hImgSmall = SHGetFileInfoIntPath(pidl, _
                                                     0, _
                                                     shfi, _
                                                     System.Runtime.InteropServices.Marshal.SizeOf(shfi), _
                                                     uFlags)

                        If Not (hImgSmall.Equals(IntPtr.Zero)) Then

                            If (myIcon Is Nothing) = False Then
                                myIcon.Dispose()
                                myIcon = Nothing
                            End If

                            myDisplayName = shfi.szDisplayName
                            myTypeName = shfi.szTypeName

                            If shfi.hIcon <> IntPtr.Zero Then
                                '----- Dispose correctly when the instance dies for all created icons.  -------
                                myIcon = System.Drawing.Icon.FromHandle(shfi.hIcon)
                                MyhIcon = shfi.hIcon

                            Else
                                '----- Targetがショートカットのときは、アイコンを取得できない ----
                                ' ここはどのアイコンというわけでもなく手続き上に存在する取得
                                Dim shfi2 As SHFILEINFO
                                Dim uFlags_SHGFI2 As Integer
                                Dim hImgSmall2 As IntPtr

                                shfi2 = New SHFILEINFO()
                                ' The retry keeps SHGFI_PIDL together with the icon request,
                                ' &H108, and drops the type name and the caller's flags.
                                uFlags_SHGFI2 = SHGFI_PIDL Or SHGFI_ICON
                                hImgSmall2 = SHGetFileInfoIntPath(pidl, _
                                                           0, _
                                                           shfi2, _
                                                           System.Runtime.InteropServices.Marshal.SizeOf(shfi2), _
                                                           uFlags_SHGFI2)

                                If Not (hImgSmall2.Equals(IntPtr.Zero)) Then

                                    If shfi2.hIcon <> IntPtr.Zero Then
                                        '----- Dispose correctly when the instance dies for all created icons.  -------
                                        myIcon = System.Drawing.Icon.FromHandle(shfi2.hIcon)
                                        MyhIcon = shfi2.hIcon
                                    End If

                                End If

                            End If

                        End If

                    Catch

                    Finally
                        ' The PIDL is released here whether or not an icon was obtained.
                        CoTaskMemFree(pidl)

                    End Try

                    pidl = Nothing

                    '----- Icon Object Return ----------------------------------------
                    Return (myIcon)


                Catch
                    ' Reached only when an exception escapes before or outside the inner Try, for
                    ' example from the SHGetSpecialFolderLocation call; the held icon is disposed
                    ' and Nothing is returned.
                    If (myIcon Is Nothing) = False Then
                        myIcon.Dispose()
                    End If
                    Return (Nothing)

                End Try

            End Get

            Set(ByVal Value As Drawing.Icon)

            End Set
            
        End Property


        '********************************************************************************
        '* 指定されたドライブの問うアイコンを取得する
        '********************************************************************************
        Friend Property GetDriveIcon(ByVal StrVal_FullPath As String, _
                               Optional ByVal IntVal_GetIconInfo As Integer = 0) _
                               As Drawing.Icon
            Get

                Try

                        ' There is no existence test here, unlike GetIcon: whatever path is given
                        ' goes straight to the shell, and a zero result leaves the earlier icon as
                        ' the return value.
                        Dim hImgSmall As IntPtr   'the handle to the system image list
                        Dim shfi As SHFILEINFO
                        Dim uFlags_SHGFI As Integer

                        shfi = New SHFILEINFO()

                        ' &H1 Or &H100 Or &H400 = &H501 asks for the small icon plus the type
                        ' name, so after a successful call GetTypeName gives the type name of the
                        ' path passed in.
                        uFlags_SHGFI = SHGFI_SMALLICON Or SHGFI_ICON Or SHGFI_TYPENAME Or IntVal_GetIconInfo
                        hImgSmall = SHGetFileInfo(StrVal_FullPath, _
                                                  0, _
                                                  shfi, _
                                                  System.Runtime.InteropServices.Marshal.SizeOf(shfi), _
                                                  uFlags_SHGFI)

                        ' Only a nonzero result touches myIcon or the stored names.
                        If Not (hImgSmall.Equals(IntPtr.Zero)) Then

                            If (myIcon Is Nothing) = False Then
                                myIcon.Dispose()
                                myIcon = Nothing
                            End If

                            myDisplayName = shfi.szDisplayName
                            myTypeName = shfi.szTypeName

                            If shfi.hIcon <> IntPtr.Zero Then
                                '----- Dispose correctly when the instance dies for all created icons.  -------
                                myIcon = System.Drawing.Icon.FromHandle(shfi.hIcon)
                                MyhIcon = shfi.hIcon

                            Else
                                '----- Targetがショートカットのときは、アイコンを取得できない ----
                                ' ここはどのアイコンというわけでもなく手続き上に存在する取得
                                Dim shfi2 As SHFILEINFO
                                Dim uFlags_SHGFI2 As Integer
                                Dim hImgSmall2 As IntPtr

                                shfi2 = New SHFILEINFO()   '※クラスの場合
                                ' The retry uses &H101 only, without the type name or the caller's
                                ' flags.
                                uFlags_SHGFI2 = SHGFI_ICON Or SHGFI_SMALLICON
                                hImgSmall2 = SHGetFileInfo(StrVal_FullPath, _
                                                            0, _
                                                            shfi2, _
                                                            System.Runtime.InteropServices.Marshal.SizeOf(shfi2), _
                                                            uFlags_SHGFI2)

                                If Not (hImgSmall2.Equals(IntPtr.Zero)) Then

                                    If shfi2.hIcon <> IntPtr.Zero Then
                                        '----- Dispose correctly when the instance dies for all created icons.  -------
                                        myIcon = System.Drawing.Icon.FromHandle(shfi2.hIcon)
                                        MyhIcon = shfi2.hIcon
                                    End If

                                End If

                            End If

                        End If

                        '----- Icon Object Return ----------------------------------------
                        Return (myIcon)

                Catch
                    Return (Nothing)

                End Try

            End Get

            Set(ByVal Value As Drawing.Icon)

            End Set
        End Property


        '********************************************************************************
        '* 取得したアイコンをDESTROYする
        '********************************************************************************
        Friend Sub NSDDestroyIcon(ByVal hIcon As IntPtr)
            Try
                ' A zero handle is skipped, and the result of DestroyIcon and any exception are
                ' ignored. An Icon wrapping the same handle, such as the one held in myIcon, must
                ' not be drawn afterwards. GethIcon keeps returning the same value, so the same
                ' handle must not be passed in twice.
                If hIcon <> IntPtr.Zero Then
                    DestroyIcon(hIcon)
                End If

            Catch ex As Exception

            End Try
        End Sub


        '********************************************************************************
        '* アイコンに関連するすべて情報を取得する
        '********************************************************************************
        Friend Sub GetIconInfo(ByVal StrVal_FullPath As String, _
                                Optional ByVal IntVal_GetIconInfo As Integer = 0)

            Try
                Dim BlnExistObject As Boolean = False

                BlnExistObject = False

                ' Same file-or-folder existence test as GetIcon; for a missing path the stored
                ' names stay as they were.
                If System.IO.File.Exists(StrVal_FullPath) Then
                    BlnExistObject = True
                Else
                    If System.IO.Directory.Exists(StrVal_FullPath) Then
                        BlnExistObject = True
                    End If
                End If

                If BlnExistObject = True Then

                    Dim hImgSmall As IntPtr   'the handle to the system image list
                    Dim shfi As SHFILEINFO
                    Dim uFlags_SHGFI As Integer

                    shfi = New SHFILEINFO()

                    ' Only SHGFI_TYPENAME (&H400) plus the caller's flags: no icon is requested
                    ' and myIcon is not touched. Calling GetIconInfo(path, SHGFI_DISPLAYNAME) asks
                    ' for &H600, after which GetDisplayName and GetTypeName both refer to path.
                    uFlags_SHGFI = SHGFI_TYPENAME Or IntVal_GetIconInfo
                    hImgSmall = SHGetFileInfo(StrVal_FullPath, _
                                              0, _
                                              shfi, _
                                              System.Runtime.InteropServices.Marshal.SizeOf(shfi), _
                                              uFlags_SHGFI)

                    '----- Check the handle is valid ----------------------------------
                    If Not (hImgSmall.Equals(IntPtr.Zero)) Then
                        ' The names are replaced only on a nonzero result, so a failed call keeps
                        ' the names from an earlier path.
                        myDisplayName = shfi.szDisplayName
                        myTypeName = shfi.szTypeName
                    End If
                End If

            Catch ex As Exception

            End Try
        End Sub

        '********************************************************************************
        '* 表示名を取得する。
        '********************************************************************************
        Friend Property GetDisplayName() As String
            Get
                ' Returns the name stored by whichever of GetIcon, GetSpecialFolderIcon,
                ' GetSpecialFolderLargeIcon, GetDriveIcon or GetIconInfo last succeeded.
                ' GetSmallIcon and GetSpecialFolderInfo do not update it.
                Return (myDisplayName)
            End Get
            Set(ByVal Value As String)
            End Set
        End Property
        Private myDisplayName As String

        '********************************************************************************
        '* タイプ名を取得する
        '********************************************************************************
        Friend Property GetTypeName() As String
            Get
                ' Filled from szTypeName by the same methods as the display name, all of which
                ' request SHGFI_TYPENAME.
                Return (myTypeName)
            End Get
            Set(ByVal Value As String)
        End Set
        End Property
        Private myTypeName As String

        '********************************************************************************
        '* シェル提供フォルダパスをを取得する
        '********************************************************************************
        Friend Function GetSpecialFolderPath(ByVal CSIDLVal_SpecialFolderNo As CSIDL) As String
            ' The result is preset to "". That preset is what comes back if
            ' GetShellFolderPath throws, for example when NSDFFG.dll cannot be loaded.
            Dim StrWork As String = ""

            Try
                Dim IntResult As Integer
                Dim SpF As SPFOLDERNAME

                ' The field is preset to MAX_PATH (260) spaces, the size of the fixed buffer the
                ' marshaler copies into and out of the structure.
                SpF.szFolderName = Space(MAX_PATH)
                ' The external function writes the folder path into the structure passed ByRef. On
                ' return, the marshaler reads the buffer up to its first null character into
                ' szFolderName.
                IntResult = GetShellFolderPath(CSIDLVal_SpecialFolderNo, SpF)

                StrWork = SpF.szFolderName

            Catch ex As Exception

            End Try

            Return (StrWork)
        End Function

        ''' <summary>
        ''' A single fixed buffer of MAX_PATH characters, laid out inside the structure, for
        ''' GetShellFolderPath to write into.
        ''' </summary>
        Private Structure SPFOLDERNAME
            <System.Runtime.InteropServices.MarshalAs( _
                System.Runtime.InteropServices.UnmanagedType.ByValTStr, _
                SizeConst:=MAX_PATH)> _
            Public szFolderName As String
        End Structure


        ''' <summary>
        ''' Takes the CSIDL value as lFolder and writes the path into sFolder, which is passed
        ''' ByRef; as a Declare, the library is loaded only at the first call.
        ''' </summary>
        Private Declare Function GetShellFolderPath Lib "NSDFFG.dll" _
                Alias "GetShellFolderPath" _
                (ByVal lFolder As Int32, _
                 ByRef sFolder As SPFOLDERNAME) As Integer

    End Class

    '******************************************************************************
    '* ショートカットにかんする機能
    '******************************************************************************
    Friend Class ShortCut
        Implements IDisposable

        ''' <summary>
        ''' All three COM references start as Nothing; File or Create fills them.
        ''' </summary>
        Friend Sub New()

            ObjCls_Shell = Nothing
            ObjCls_Link = Nothing
            ObjCls_ShortCut = Nothing

        End Sub

        ''' <summary>
        ''' Only drops the COM references. Str_File keeps its value, so the File getter still
        ''' returns the last path.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            ObjCls_Shell = Nothing
            ObjCls_Link = Nothing
            ObjCls_ShortCut = Nothing

        End Sub


        ''' <summary>
        ''' A parameterized property used as a command: assigning a shortcut path writes that
        ''' shortcut. For example, sc.Create("C:\app\tool.exe", "Tool") = "C:\links\Tool.lnk"
        ''' creates or overwrites that file, pointing at the target and carrying the description.
        ''' The shell object expects the path to end in .lnk, or in .url for an internet shortcut.
        ''' </summary>
        Friend Property Create(Optional ByVal StrVal_TargetPath As String = "", _
                               Optional ByVal StrVal_Description As String = "") _
                                as String
            Get
                ' The getter returns the file set through the File property, not the path written
                ' by the last Create.
                Return (Str_File)

            End Get
            Set(ByVal Value As String)
                ' Late-bound COM: a new shell object is created on each assignment, and member
                ' names are resolved only at run time. There is no Try here, so COM errors reach
                ' the caller.
                ObjCls_Shell = CreateObject("Wscript.Shell")
                ObjCls_ShortCut = ObjCls_Shell.createShortcut(Value)

                ObjCls_ShortCut.Description = StrVal_Description
                ObjCls_ShortCut.TargetPath = StrVal_TargetPath

                ' Nothing is written to disk until save; the description and the target are first
                ' set on the shortcut object in memory.
                ObjCls_ShortCut.save()
            End Set
        End Property

#Region "実体が存在するエリア"
        '********************************************************************************
        '* ショートカットファイルを取得する
        '********************************************************************************
        Friend Property File() As String
            Get
                Return (Str_File)
            End Get
            Set(ByVal Value As String)

                ' The path is stored first, then cleared to an empty string if no such file
                ' exists, so the getter shows whether the last assignment named an existing file.
                Str_File = Value

                If System.IO.File.Exists(Str_File) Then
                    ObjCls_Shell = CreateObject("Wscript.Shell")
                    ' CreateShortcut on an existing shortcut file loads it and gives access to its
                    ' stored target; nothing is written.
                    ObjCls_Link = ObjCls_Shell.CreateShortcut(Str_File)

                Else
                    Str_File = ""
                    ObjCls_Link = Nothing
                End If

               
            End Set
        End Property

        '********************************************************************************
        '* 名称を取得する
        '********************************************************************************
        Friend Function Name() As String
            Dim StrWork As String = ""

            Try
                If ObjCls_Link Is Nothing = False Then
                    ' The name comes from the shortcut file itself, not from its target:
                    ' "C:\links\Tool.lnk" gives "Tool".
                    StrWork = System.IO.Path.GetFileNameWithoutExtension(Str_File)
                End If

            Catch ex As Exception

            End Try

            Return (StrWork)
        End Function

        '********************************************************************************
        '* 名称を取得する
        '********************************************************************************
        Friend Function FullPath() As String
            Dim StrWork As String = ""

            Try
                If ObjCls_Link Is Nothing = False Then
                    ' TargetPath is read from the loaded shortcut. An empty string comes back when
                    ' no shortcut is loaded or when the COM call throws.
                    StrWork = ObjCls_Link.TargetPath
                End If

            Catch ex As Exception

            End Try

            Return (StrWork)
        End Function


#End Region

#Region "くるくると変わるエリア"
        ''' <summary>
        ''' Path of the shortcut loaded through File; it is empty when the last assignment named no
        ''' existing file.
        ''' </summary>
        Private Str_File As String

        ''' <summary>
        ''' The shell object is shared: Create and File both replace it with a fresh instance.
        ''' </summary>
        Private ObjCls_Shell As Object = Nothing
        ''' <summary>
        ''' The shortcut being written by Create; the reading methods do not use it.
        ''' </summary>
        Private ObjCls_ShortCut As Object = Nothing
        ''' <summary>
        ''' The shortcut loaded by File; Name and FullPath return empty strings while it is Nothing.
        ''' </summary>
        Private ObjCls_Link As Object = Nothing

#End Region

    End Class

End Class
