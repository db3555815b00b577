' This control shows a tree of the network servers it finds by enumerating global network
' containers, using shell icons for the network and the computer. Construction loads four icons
' into ImageList1 through FileFolderIcon. NetWorkResource_Refresh then rebuilds the tree: one root
' network node holds one child per server, found by recursing through the container results, and
' each node carries its domain in an NT_Info tag. Several behaviours depend on StrCls_SerialNumber
' exactly matching CstStrPrv_SerialNumber. When the control is disposed, Class_End releases the
' images and icons.
Imports NetWorkComputerTreeView.FileFolder

Public Class NetWorkComputerTreeView
    ''' <summary>
    ''' Index 0 holds the small icon and index 1 the large one; these copies belong to the control
    ''' and are disposed in Class_End.
    ''' </summary>
    Private Cls_NetWorkIcon(1) As Icon
    Private Cls_MyComputerIcon(1) As Icon
    ''' <summary>
    ''' Used as both the text and the Name of the root node; it is assigned only in Init's small
    ''' network-icon step, so it stays Nothing if that step throws.
    ''' </summary>
    Private StrCls_NetWorkName As String

    Private BlnCls_CheckBox As Boolean = False

    Friend Const IconKey_Computer_Small As String = "Computer_Small"
    Friend Const IconKey_Computer_Large As String = "Computer_Large"
    Friend Const IconKey_NetWork_Small As String = "NetWork_Small"
    Friend Const IconKey_NetWork_Large As String = "NetWork_Large"

    ''' <summary>
    ''' IsServerAddNode, TV and AfterCheck compare against this; only an exact match gives real
    ''' server names, exposes the inner TreeView and enables check propagation.
    ''' </summary>
    Private Const CstStrPrv_SerialNumber As String = "<SERIAL_NUMBER>"
    Private StrCls_SerialNumber As String = ""

    ''' <summary>
    ''' Passes the constant itself, so every serial-dependent feature is enabled and the root node
    ''' starts expanded.
    ''' </summary>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Init(CstStrPrv_SerialNumber, True)

    End Sub
    ''' <summary>
    ''' Starts with the root collapsed.
    ''' </summary>
    Public Sub New(ByVal StrVal_StrCls_SerialNumber As String)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Init(StrVal_StrCls_SerialNumber, False)

    End Sub
    Public Sub New(ByVal StrVal_StrCls_SerialNumber As String, ByVal BlnVal_StartOpen As Boolean)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Init(StrVal_StrCls_SerialNumber, BlnVal_StartOpen)

    End Sub
    ''' <summary>
    ''' The outer loop ii picks the folder (0 network, 1 computer) and the inner loop jj picks the
    ''' size (0 small, 1 large), so four images are added; for example, ii=1, jj=0 adds
    ''' Computer_Small. This must run after InitializeComponent because it uses ImageList1 and
    ''' TreeView1.
    ''' </summary>
    Friend Sub Init(ByVal StrVal_StrCls_SerialNumber As String, ByVal BlnVal_StartOpen As Boolean)
        Try

            StrCls_SerialNumber = StrVal_StrCls_SerialNumber

            For ii As Integer = 0 To 1
                ' A fresh helper is created for each folder, and the Finally below disposes it
                ' even when a fetch throws.
                Dim Cls_FileFolderIcon As FileFolderIcon = New FileFolderIcon
                Dim Cls_Icon As Icon = Nothing
                Try
                    Dim hIcon As IntPtr = IntPtr.Zero
                    For jj As Integer = 0 To 1
                        Try
                            Dim StrLocal_Key As String = ""
                            Select Case jj
                                Case 0 ' 小さいアイコン(16x16)
                                    Select Case ii
                                        Case 0 ' "ネットワーク"
                                            StrLocal_Key = IconKey_NetWork_Small
                                            ' The array keeps one clone and the image list gets a
                                            ' second clone, so each copy is disposed separately in
                                            ' Class_End.
                                            Cls_NetWorkIcon(0) = CType(Cls_FileFolderIcon.GetSpecialFolderIcon(FileFolderIcon.CSIDL.NETWORK, FileFolderIcon.IconSizes.SMALLICON).Clone, Icon)
                                            Cls_Icon = CType(Cls_NetWorkIcon(0).Clone, Icon)
                                            StrCls_NetWorkName = Cls_FileFolderIcon.GetDisplayName
                                        Case 1 ' "マイコンピュータ"
                                            StrLocal_Key = IconKey_Computer_Small

                                            Cls_MyComputerIcon(0) = CType(Cls_FileFolderIcon.GetSpecialFolderIcon(FileFolderIcon.CSIDL.DRIVES, FileFolderIcon.IconSizes.SMALLICON).Clone, Icon)
                                            Cls_Icon = CType(Cls_MyComputerIcon(0).Clone, Icon)
                                    End Select
                                Case 1 ' 大きいアイコン(32x32)
                                    Select Case ii
                                        Case 0 ' "ネットワーク"
                                            StrLocal_Key = IconKey_NetWork_Large
                                            Cls_NetWorkIcon(1) = CType(Cls_FileFolderIcon.GetSpecialFolderLargeIcon(FileFolderIcon.CSIDL.NETWORK, 0).Clone, Icon)
                                            Cls_Icon = CType(Cls_NetWorkIcon(1).Clone, Icon)
                                        Case 1 ' "マイコンピュータ"
                                            StrLocal_Key = IconKey_Computer_Large
                                            Cls_MyComputerIcon(1) = CType(Cls_FileFolderIcon.GetSpecialFolderLargeIcon(FileFolderIcon.CSIDL.DRIVES, 0).Clone, Icon)
                                            Cls_Icon = CType(Cls_MyComputerIcon(1).Clone, Icon)
                                    End Select
                            End Select
                            ' If a case throws before this line, the Catch skips the Add and that
                            ' key is absent from the list; nodes refer to images only by key.
                            ImageList1.Images.Add(StrLocal_Key, Cls_Icon)
                            Cls_Icon = Nothing
                        Catch ex As Exception
                        Finally
                            ' Runs in Finally, so the handle from each of the four fetches is
                            ' destroyed whether or not the fetch succeeded.
                            hIcon = Cls_FileFolderIcon.GethIcon ' 必須
                            Cls_FileFolderIcon.NSDDestroyIcon(hIcon) ' 必須
                        End Try
                    Next
                Catch ex As Exception
                Finally
                    Cls_FileFolderIcon.Dispose()
                    Cls_FileFolderIcon = Nothing
                End Try
            Next
            ' The image list is assigned before the refresh so the ImageKey values set on new
            ' nodes resolve.
            TreeView1.ImageList = ImageList1
            NetWorkResource_Refresh()
            ' The refresh normally leaves at least one root node; if it leaves none, Nodes(0)
            ' throws and the surrounding Catch silently ends Init.
            If (BlnVal_StartOpen = True) Then
                With TreeView1
                    .Nodes(0).Expand()
                End With
            End If

        Catch ex As Exception
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Disposes every image in ImageList1 and clears the list, then disposes both icon arrays and
    ''' sets them to Nothing, so a second call skips the arrays.
    ''' </summary>
    Friend Sub Class_End()
        Try


            If (ImageList1.Images.Count <> 0) Then
                For Each image As Image In ImageList1.Images
                    image.Dispose()
                    image = Nothing
                Next
                ImageList1.Images.Clear()
            End If
            If (Cls_NetWorkIcon Is Nothing = False) Then
                For Each Icon As Icon In Cls_NetWorkIcon
                    If (Icon Is Nothing = False) Then Icon.Dispose()
                    Icon = Nothing
                Next
                Cls_NetWorkIcon = Nothing
            End If
            If (Cls_MyComputerIcon Is Nothing = False) Then
                For Each Icon As Icon In Cls_MyComputerIcon
                    If (Icon Is Nothing = False) Then Icon.Dispose()
                    Icon = Nothing
                Next
                Cls_MyComputerIcon = Nothing
            End If

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Shows the wait cursor, enumerates Globalnet containers, then clears and refills the tree
    ''' between BeginUpdate and EndUpdate. A top-level Domain entry passes its RemoteName down as
    ''' the domain.
    ''' </summary>
    Public Sub NetWorkResource_Refresh()
        Dim CrsValue As Cursor = Cursor.Current
        Dim Cls_ServerName As ServerName = Nothing
        Try
            Cursor.Current = Cursors.WaitCursor

            Cls_ServerName = New ServerName
            ' NR can be Nothing; that case leaves the tree empty until the fallback below.
            Dim NR() As ServerName.cNetResource = Cls_ServerName.GetNetWorkResource(ServerName.ResourceScope.Globalnet, ServerName.ResourceUsage.Container)

            With TreeView1
                .BeginUpdate()
                Try
                    .Nodes.Clear()
                    If NR Is Nothing = False Then
                        For Each TmpNR As ServerName.cNetResource In NR
                            Dim TmpInfo As NT_Info = New NT_Info
                            If TmpNR.DisplayType = ServerName.ResourceDisplayType.Domain Then
                                TmpInfo.Domain = TmpNR.RemoteName
                            End If
                            IsServerAddNode(TmpNR, TmpInfo)
                        Next
                    End If
                    ' Fallback when no server node was added: a root node with the local computer
                    ' as its only child. Both nodes share one NT_Info whose Domain is the computer
                    ' name.
                    If TreeView1.Nodes.Count = 0 Then
                        Dim TmpInfo As NT_Info = New NT_Info
                        TmpInfo.Domain = My.Computer.Name
                        Dim NewNode As TreeNode = TreeView1.Nodes.Add(StrCls_NetWorkName)
                        NewNode.ImageKey = IconKey_NetWork_Large
                        NewNode.SelectedImageKey = IconKey_NetWork_Large
                        NewNode.Tag = TmpInfo
                        NewNode.Name = StrCls_NetWorkName

                        Dim NewNodeChild As TreeNode = NewNode.Nodes.Add(My.Computer.Name)
                        NewNodeChild.ImageKey = IconKey_Computer_Large
                        NewNodeChild.SelectedImageKey = IconKey_Computer_Large
                        NewNodeChild.Tag = TmpInfo ' 本体名変更されたときなどに使えるように登録しておく
                        NewNodeChild.Name = My.Computer.Name

                    End If
                Catch ex As Exception
                Finally
                    ' In Finally, so the tree resumes painting even when filling it throws.
                    .EndUpdate()
                End Try
            End With
        Catch ex As Exception
        Finally
            If (Cls_ServerName Is Nothing = False) Then
                Cls_ServerName.Dispose()
                Cls_ServerName = Nothing
            End If
        End Try
        ' The outer Catch swallows every error, so the cursor is always restored.
        Cursor.Current = CrsValue
    End Sub
    ''' <summary>
    ''' Walks the resource tree depth-first. Server entries become children of the single root node,
    ''' which is created on the first server; other entries contribute only through their Child
    ''' entries. A child's domain is its own RemoteName if it is a Domain, otherwise its parent's.
    ''' For example, domain "WORK" containing "\\PC1" yields root/PC1 tagged with Domain "WORK".
    ''' Returns True only when this entry itself added a node; results of the recursive calls are
    ''' ignored.
    ''' </summary>
    Private Function IsServerAddNode(ByVal Val_NR As ServerName.cNetResource, ByRef ClsRef_NTInfo As NT_Info) As Boolean
        Dim BlnLocal_Ret As Boolean = False
        Dim NewNode As TreeNode = Nothing
        Try
            With Val_NR
                Select Case .DisplayType
                    Case ServerName.ResourceDisplayType.Server
                        If TreeView1.Nodes.Count = 0 Then
                            NewNode = TreeView1.Nodes.Add(StrCls_NetWorkName)
                            NewNode.ImageKey = IconKey_NetWork_Large
                            NewNode.SelectedImageKey = IconKey_NetWork_Large
                            NewNode.Tag = ClsRef_NTInfo
                            NewNode.Name = StrCls_NetWorkName
                        Else
                            NewNode = TreeView1.Nodes(0)
                        End If

                        ' Removes every backslash, so "\\PC1" becomes "PC1".
                        Dim StrLocal_ServerName As String = .RemoteName.Replace("\", "")
                        ' On a mismatch, every server node gets the same fixed literal as both its
                        ' text and its Name.
                        If StrCls_SerialNumber <> CstStrPrv_SerialNumber Then
                            StrLocal_ServerName = "サンプルデータ"
                        End If
                        Dim NewNodeChild As TreeNode = NewNode.Nodes.Add(StrLocal_ServerName)
                        NewNodeChild.ImageKey = IconKey_Computer_Large
                        NewNodeChild.SelectedImageKey = IconKey_Computer_Large
                        NewNodeChild.Tag = ClsRef_NTInfo ' ドメイン名を登録しておく
                        NewNodeChild.Name = StrLocal_ServerName
                        BlnLocal_Ret = True
                End Select
                If .Child Is Nothing = False Then
                    For Each TmpNR As ServerName.cNetResource In .Child
                        Dim TmpInfo As NT_Info = New NT_Info
                        If TmpNR.DisplayType = ServerName.ResourceDisplayType.Domain Then
                            TmpInfo.Domain = TmpNR.RemoteName
                        Else
                            TmpInfo.Domain = ClsRef_NTInfo.Domain
                        End If
                        IsServerAddNode(TmpNR, TmpInfo)
                    Next


                End If
            End With
        Catch ex As Exception
        Finally

        End Try
        Return BlnLocal_Ret
    End Function
    ''' <summary>
    ''' Returns Nothing unless the serial matches, so callers must check before using the result.
    ''' </summary>
    Public ReadOnly Property TV() As TreeView
        Get
            If StrCls_SerialNumber <> CstStrPrv_SerialNumber Then
                Return Nothing
            Else
                Return TreeView1
            End If
        End Get
    End Property
    ''' <summary>
    ''' Serves as the node tag; Domain stays "" for entries with no Domain ancestor.
    ''' </summary>
    Public Class NT_Info
        Public Domain As String = ""
    End Class
    ''' <summary>
    ''' Stores the flag and also applies it to TreeView1.
    ''' </summary>
    Public Property CheckBoxes() As Boolean
        Get
            Return BlnCls_CheckBox
        End Get
        Set(ByVal value As Boolean)
            BlnCls_CheckBox = value
            TreeView1.CheckBoxes = BlnCls_CheckBox
        End Set
    End Property
    Public Event TV_AfterCheck(ByVal sender As Object, ByVal e As TreeViewEventArgs)
    ''' <summary>
    ''' Keeps the checks on the two tree levels consistent after user actions. Checking or
    ''' unchecking the root applies that state to all its direct children. Checking a child checks
    ''' its parent. Unchecking a child unchecks the parent only when no sibling is still checked.
    ''' Check changes made here raise AfterCheck again with Action Unknown, which is ignored, so the
    ''' handler does not recurse, but each of those calls still raises TV_AfterCheck.
    ''' </summary>
    Private Sub AfterCheck(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles TreeView1.AfterCheck
        Dim CrsValue As Cursor = Cursor.Current
        Try
            Try
                Cursor.Current = Cursors.WaitCursor
                ' The loop runs exactly once, so Exit Do simply skips the propagation.
                Do
                    If StrCls_SerialNumber <> CstStrPrv_SerialNumber Then Exit Do
                    Select Case e.Action
                        Case TreeViewAction.Unknown
                        Case TreeViewAction.ByKeyboard, TreeViewAction.ByMouse
                            If e.Node.Level = 0 Then ' ドメイン
                                Dim TmpNode As TreeNode = e.Node.FirstNode
                                Do
                                    If TmpNode Is Nothing Then Exit Do
                                    TmpNode.Checked = e.Node.Checked
                                    TmpNode = TmpNode.NextNode
                                Loop
                            Else
                                If e.Node.Checked = True Then
                                    If e.Node.Parent.Checked = False Then
                                        e.Node.Parent.Checked = True
                                    End If
                                Else
                                    ' Example: with siblings A and B checked, unchecking A leaves
                                    ' the parent checked because B is still checked; then
                                    ' unchecking B finds none checked and unchecks the parent.
                                    Dim TmpNode As TreeNode = e.Node.Parent.FirstNode
                                    Dim BlnLocal_Next As Boolean = False
                                    Do
                                        If TmpNode Is Nothing Then Exit Do
                                        If TmpNode.Checked = True Then
                                            BlnLocal_Next = True
                                            Exit Do
                                        End If
                                        TmpNode = TmpNode.NextNode
                                    Loop
                                    If BlnLocal_Next = False Then
                                        e.Node.Parent.Checked = False
                                    End If
                                End If
                            End If
                    End Select
                Loop While False
            Catch ex As Exception
            Finally
                ' Raised in Finally with the original sender and args, so listeners are notified
                ' even if propagation throws.
                RaiseEvent TV_AfterCheck(sender, e)
            End Try
        Catch ex As Exception
        Finally
            Cursor.Current = CrsValue
        End Try
    End Sub
    Public Event TV_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs)
    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles TreeView1.AfterSelect
        RaiseEvent TV_AfterSelect(sender, e)
    End Sub
    Public Event TV_BeforeSelect(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs)
    Private Sub TreeView1_BeforeSelect(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs) Handles TreeView1.BeforeSelect
        ' The same args object is forwarded, so a listener that sets e.Cancel stops the selection.
        RaiseEvent TV_BeforeSelect(sender, e)
    End Sub
    ''' <summary>
    ''' Disposal is the only path in this file that calls Class_End.
    ''' </summary>
    Private Sub NetWorkComputerTreeView_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Class_End()
    End Sub

End Class
