' Walks the Windows network resource tree through the mpr.dll enumeration functions and builds a
' tree of cNetResource objects from it. GetNetWorkResource clears the shared state and starts the
' recursive Get_NetWorkResource. That method opens an enumeration, reads batches of native entries
' into an unmanaged buffer, copies each one, and then descends into every entry that is not a
' server. Top-level entries go into Cls_NetResource and are counted by Int_NetResourceCount, while
' deeper entries go into their parent's Child array. A shared flag reports an open that failed
' with code 1208 back to the caller, which waits 100 ms and tries once more.
Imports System.Runtime.InteropServices
Friend Class ServerName
    ''' <summary>
    ''' Implicit numbering continues from Connected = 1, so Globalnet is 2, Rememberd 3, Recent 4
    ''' and Context 5, which lines up with the Win32 RESOURCE_* scope constants.
    ''' </summary>
    Friend Enum ResourceScope
        Connected = 1
        Globalnet
        Rememberd
        Recent
        Context
    End Enum

    Friend Enum ResourceType
        Any
        Disk = 1
        Print = 2
        Reserved = 8
    End Enum

    ''' <summary>
    ''' All is 1 Or 2 Or 16 = 19, so it leaves out NoLocalDevice and Sibling.
    ''' </summary>
    Friend Enum ResourceUsage
        Connectable = 1
        Container = 2
        NoLocalDevice = 4
        Sibling = 8
        Attached = 16
        All = (Connectable Or Container Or Attached)
    End Enum

    ''' <summary>
    ''' Values count up from Generic = 0, so Server is 2 and Share is 3. The recursion depends on
    ''' Server matching the DisplayType value the API writes.
    ''' </summary>
    Friend Enum ResourceDisplayType
        Generic
        Domain
        Server
        Share
        File
        Group
        Network
        Root
        ShareAdmin
        Directory
        Tree
        NdsContainer
    End Enum

    ''' <summary>
    ''' Status codes checked against the API results. The L suffix only types the literals and does
    ''' not change the Integer underlying type.
    ''' </summary>
    Private Enum Err
        NO_ERROR = (0L)
        ERROR_NO_MORE_ITEMS = (259L)
        ERROR_MORE_DATA = (234L)
    End Enum

    Friend Class cNetResource
        Friend Scope As ResourceScope
        Friend Type As ResourceType
        Friend DisplayType As ResourceDisplayType
        Friend Usage As ResourceUsage
        Friend LocalName As String
        Friend RemoteName As String
        Friend Comment As String
        Friend Provider As String
        ''' <summary>
        ''' Grown one element at a time while a nested enumeration runs. It stays Nothing for
        ''' servers and for containers that returned no entries.
        ''' </summary>
        Friend Child() As cNetResource
    End Class

    Friend Structure NetResource
        Friend Scope As ResourceScope
        Friend Type As ResourceType
        Friend DisplayType As ResourceDisplayType
        Friend Usage As ResourceUsage
        Friend LocalName As String
        Friend RemoteName As String
        Friend Comment As String
        Friend Provider As String
    End Structure

    ''' <summary>
    ''' Mirrors the native NETRESOURCE layout with its strings kept as raw pointers, so entries can
    ''' be read straight out of the enumeration buffer and handed back to WNetOpenEnum.
    ''' </summary>
    Friend Structure NetResource_IntPtr
        Friend Scope As ResourceScope
        Friend Type As ResourceType
        Friend DisplayType As ResourceDisplayType
        Friend Usage As ResourceUsage
        Friend LocalName As IntPtr
        Friend RemoteName As IntPtr
        Friend Comment As IntPtr
        Friend Provider As IntPtr
    End Structure

    ''' <summary>
    ''' CharSet.Auto picks the same character width that PtrToStringAuto and SystemDefaultCharSize
    ''' use later, so strings are read back in the width the API wrote them. With AsAny, the boxed
    ''' structure is marshalled as its field layout.
    ''' </summary>
    <DllImportAttribute("mpr.dll", CharSet:=CharSet.Auto)> _
    Friend Shared Function WNetOpenEnum(ByVal Scope As ResourceScope, ByVal Type As ResourceType, _
        ByVal Usage As ResourceUsage, <MarshalAs(UnmanagedType.AsAny)> ByVal NetResource As Object, _
        ByRef EnumHandle As IntPtr) As Integer
    End Function

    <DllImportAttribute("mpr.dll", CharSet:=CharSet.Auto)> _
    Friend Shared Function WNetCloseEnum(ByVal EnumHandle As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' With Count set to -1, the call returns as many entries as fit in Buffer. On return, Count
    ''' holds the number written and BufferSize can report the size needed.
    ''' </summary>
    <DllImportAttribute("mpr.dll", CharSet:=CharSet.Auto)> _
    Friend Shared Function WNetEnumResource(ByVal EnumHandle As IntPtr, ByRef Count As Integer, ByVal Buffer As IntPtr, _
        ByRef BufferSize As Integer) As Integer

    End Function

    <DllImportAttribute("mpr.dll", CharSet:=CharSet.Auto)> _
    Friend Shared Function WNetGetLastError( _
    ByRef lpError As Integer, _
    ByVal lpErrorBuf As IntPtr, _
    ByVal nErrorBufSize As Integer, _
    ByVal lpNameBuf As IntPtr, _
    ByVal nNameBufSize As Integer) As Integer
    End Function

    ''' <summary>
    ''' Shared by every recursion level. Top-level entries are appended here, and the public entry
    ''' point returns this array.
    ''' </summary>
    Friend Cls_NetResource As cNetResource() = Nothing
    Friend Int_NetResourceCount As Integer

    ''' <summary>
    ''' Set to True only when an open returns 1208, and cleared when an open succeeds. A parent
    ''' reads it right after a child call to decide whether to retry.
    ''' </summary>
    Private BlnCls_WNetOpenEnumErr1208 As Boolean

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Releases only the array reference. Int_NetResourceCount keeps its last value until the next
    ''' enumeration resets it.
    ''' </summary>
    Friend Sub Dispose()
        Try
            If (Cls_NetResource IsNot Nothing) Then
                Cls_NetResource = Nothing
            End If
        Catch ex As Exception
        End Try
    End Sub

    Friend Function GetNetWorkResource(Optional ByVal IntVal_Scope As ResourceScope = ResourceScope.Globalnet, _
                                       Optional ByVal IntVal_Usage As ResourceUsage = ResourceUsage.Container) As cNetResource()
        ' A structure local starts zeroed, so the four string pointers stay IntPtr.Zero and only
        ' Scope and Usage are set below.
        Dim StrcLo_NetResource_IntPtr As NetResource_IntPtr
        Try
            If (Cls_NetResource IsNot Nothing) Then
                Cls_NetResource = Nothing
            End If
            Int_NetResourceCount = 0
            StrcLo_NetResource_IntPtr.Scope = IntVal_Scope
            StrcLo_NetResource_IntPtr.Usage = IntVal_Usage

            ' Cleared so a flag left by an earlier run cannot cause a retry.
            BlnCls_WNetOpenEnumErr1208 = False
            Cls_NetResource = Get_NetWorkResource(Nothing, 0, StrcLo_NetResource_IntPtr, IntVal_Scope, IntVal_Usage, True)
        Catch ex As Exception
        End Try
        Return Cls_NetResource
    End Function

    ''' <summary>
    ''' Fills Cls_NetResource when IntVal_Level is 0, and fills ParentNetResource.Child at deeper
    ''' levels. ParentNetResource is Nothing only at level 0, and that branch never touches it.
    ''' </summary>
    Private Function Get_NetWorkResource(ByRef ParentNetResource As cNetResource, ByVal IntVal_Level As Integer, _
                                         ByVal StrcVal_NetResource As NetResource_IntPtr, _
                                         Optional ByVal IntVal_Scope As ResourceScope = ResourceScope.Globalnet, _
                                         Optional ByVal IntVal_Usage As ResourceUsage = ResourceUsage.Container, _
                                         Optional ByVal BlnVal_Retry As Boolean = False) As cNetResource()
        Dim IntLo_Error As Integer
        Dim BlnLo_End As Boolean = False

        Try
            ' BlnLo_End is set after the Select, so this body runs exactly once per call.
            Do
                Dim BufferSize As Integer = 2000
                Dim EntriesRead As Integer = -1
                Dim IntLo_Status As Integer = 0
                Dim handle As IntPtr = IntPtr.Zero

                ' At deeper levels StrcVal_NetResource is the entry just read, and its string
                ' pointers still point into the caller's buffer. That buffer stays allocated until
                ' the caller's Finally.
                IntLo_Status = WNetOpenEnum(IntVal_Scope, ResourceType.Any, 0, StrcVal_NetResource, handle)

                Select Case IntLo_Status
                    Case Err.NO_ERROR
                        Dim iptr As IntPtr = IntPtr.Zero

                        Try
                            ' The 2000-byte block is owned by this call and freed in the Finally
                            ' below.
                            iptr = Marshal.AllocHGlobal(BufferSize)
                            Try
                                Do
                                    ' Both ERROR_MORE_DATA and NO_ERROR carry entries; any other
                                    ' result, including ERROR_NO_MORE_ITEMS, ends the loop.
                                    ' EntriesRead is not reset, so later calls ask for at most the
                                    ' number the previous call returned. The block grows to the
                                    ' size a call reported as needed before the next call.
                                    iptr = Marshal.ReAllocHGlobal(iptr, New IntPtr(BufferSize))
                                    Select Case WNetEnumResource(handle, EntriesRead, iptr, BufferSize)
                                        Case Err.ERROR_MORE_DATA, Err.NO_ERROR
                                        Case Else
                                            Exit Do
                                    End Select
                                    ' Entries sit back to back from the start of the buffer, and
                                    ' ptr steps across them.
                                    Dim ptr As IntPtr = iptr
                                    For i As Integer = 0 To EntriesRead - 1
                                        Dim netInfoStruct As New NetResource_IntPtr()
                                        netInfoStruct = DirectCast(Marshal.PtrToStructure(ptr, GetType(NetResource_IntPtr)), NetResource_IntPtr)

                                        If (IntVal_Level = 0) Then
                                            ' Grows the shared array by one slot: with a count of
                                            ' 0 it holds 1 element, and with a count of n it holds
                                            ' n + 1, so the new index is the old count.
                                            ReDim Preserve Cls_NetResource(Int_NetResourceCount)
                                            Cls_NetResource(Int_NetResourceCount) = New cNetResource()

                                            With Cls_NetResource(Int_NetResourceCount)
                                                .Scope = netInfoStruct.Scope
                                                .Type = netInfoStruct.Type
                                                .DisplayType = netInfoStruct.DisplayType
                                                .Usage = netInfoStruct.Usage
                                                .LocalName = Marshal.PtrToStringAuto(netInfoStruct.LocalName)
                                                .RemoteName = Marshal.PtrToStringAuto(netInfoStruct.RemoteName)
                                                .Comment = Marshal.PtrToStringAuto(netInfoStruct.Comment)
                                                .Provider = Marshal.PtrToStringAuto(netInfoStruct.Provider)

                                                ' Every entry except a server is opened as a
                                                ' container in turn, so servers end up as leaves of
                                                ' the tree.
                                                If (.DisplayType <> ResourceDisplayType.Server) Then
                                                    BlnCls_WNetOpenEnumErr1208 = False
                                                    Call Get_NetWorkResource(Cls_NetResource(Int_NetResourceCount), _
                                                    IntVal_Level + 1, netInfoStruct, ResourceScope.Globalnet, ResourceUsage.Container, False)
                                                    ' A child call leaves the flag True only if its own
                                                    ' open returned 1208. In that case it added no
                                                    ' entries, so the single retry cannot duplicate
                                                    ' children.
                                                    If (BlnCls_WNetOpenEnumErr1208 = True) Then
                                                        Threading.Thread.Sleep(100)
                                                        Call Get_NetWorkResource(Cls_NetResource(Int_NetResourceCount), _
                                                        IntVal_Level + 1, netInfoStruct, ResourceScope.Globalnet, ResourceUsage.Container, False)
                                                    End If
                                                End If
                                            End With
                                            Int_NetResourceCount = (Int_NetResourceCount + 1)
                                        Else
                                            ' The first child creates the array. After that, each
                                            ' ReDim grows it by one, for example from Length 3 to
                                            ' indices 0 to 3, and the new slot is Length - 1.
                                            If (ParentNetResource.Child Is Nothing) Then
                                                ReDim Preserve ParentNetResource.Child(0)
                                                ParentNetResource.Child(0) = New cNetResource()
                                            Else
                                                ReDim Preserve ParentNetResource.Child(ParentNetResource.Child.Length)
                                                ParentNetResource.Child(ParentNetResource.Child.Length - 1) = New cNetResource()
                                            End If
                                            With ParentNetResource.Child(ParentNetResource.Child.Length - 1)
                                                .Scope = netInfoStruct.Scope
                                                .Type = netInfoStruct.Type
                                                .DisplayType = netInfoStruct.DisplayType
                                                .Usage = netInfoStruct.Usage
                                                .LocalName = Marshal.PtrToStringAuto(netInfoStruct.LocalName)
                                                .RemoteName = Marshal.PtrToStringAuto(netInfoStruct.RemoteName)
                                                .Comment = Marshal.PtrToStringAuto(netInfoStruct.Comment)
                                                .Provider = Marshal.PtrToStringAuto(netInfoStruct.Provider)

                                                If (.DisplayType <> ResourceDisplayType.Server) Then
                                                    BlnCls_WNetOpenEnumErr1208 = False
                                                    Call Get_NetWorkResource(ParentNetResource.Child(ParentNetResource.Child.Length - 1), _
                                                    IntVal_Level + 1, netInfoStruct, ResourceScope.Globalnet, ResourceUsage.Container, False)
                                                    If (BlnCls_WNetOpenEnumErr1208 = True) Then
                                                        Threading.Thread.Sleep(100)
                                                        Call Get_NetWorkResource(ParentNetResource.Child(ParentNetResource.Child.Length - 1), _
                                                        IntVal_Level + 1, netInfoStruct, ResourceScope.Globalnet, ResourceUsage.Container, False)
                                                    End If
                                                End If
                                            End With
                                        End If
                                        ' Moves to the next entry by the managed size of the
                                        ' structure: 32 bytes in a 32-bit process and 48 in a
                                        ' 64-bit one, so with three entries the offsets are 0, 32
                                        ' and 64 on 32-bit.
                                        ptr = CType(ptr, Long) + Marshal.SizeOf(netInfoStruct)
                                    Next
                                Loop
                            Catch ex As Exception
                            End Try
                        Catch ex As Exception
                        Finally
                            ' Runs only after every recursive call for this level has returned, so
                            ' child enumerations never read freed memory. This node opened, so a
                            ' 1208 left by a descendant does not make the caller retry it.
                            BlnCls_WNetOpenEnumErr1208 = False
                            If (iptr <> IntPtr.Zero) Then
                                Marshal.FreeHGlobal(iptr)
                                iptr = IntPtr.Zero
                            End If

                            If (handle <> IntPtr.Zero) Then
                                IntLo_Status = WNetCloseEnum(handle)
                                handle = IntPtr.Zero
                            End If
                        End Try
                    ' 1208 is the Win32 extended-error code, and its text and provider name come
                    ' from WNetGetLastError.
                    Case 1208
                        ' Each 1000-byte block holds 500 characters when characters are 2 bytes
                        ' wide.
                        Dim Lo_iptrSize As Integer = 1000
                        Dim Lo_iptr1 As IntPtr = IntPtr.Zero
                        Dim Lo_iptr2 As IntPtr = IntPtr.Zero
                        Try
                            Lo_iptr1 = Marshal.AllocHGlobal(Lo_iptrSize)
                            Lo_iptr2 = Marshal.AllocHGlobal(Lo_iptrSize)
                            ' The sizes are counted in characters.
                            Dim IntLo_Result As Integer = WNetGetLastError(IntLo_Error, Lo_iptr1, Lo_iptrSize \ Marshal.SystemDefaultCharSize, Lo_iptr2, Lo_iptrSize \ Marshal.SystemDefaultCharSize)
                            Dim StrLo_ErrorMessage As String = Marshal.PtrToStringAuto(Lo_iptr1)
                            Dim StrLo_Provider As String = Marshal.PtrToStringAuto(Lo_iptr2)

                        Catch ex As Exception

                        Finally
                            If (Lo_iptr1 <> IntPtr.Zero) Then Marshal.FreeHGlobal(Lo_iptr1)
                            If (Lo_iptr2 <> IntPtr.Zero) Then Marshal.FreeHGlobal(Lo_iptr2)
                        End Try
                        ' Raised after the buffers are released so the caller can wait and call
                        ' again.
                        BlnCls_WNetOpenEnumErr1208 = True
                    ' Any other open status adds nothing and leaves the flag unchanged, and the
                    ' call simply returns.
                    Case Else

                End Select
                BlnLo_End = True
            Loop While Not BlnLo_End
        Catch ex As Exception
        End Try
        ' Each level returns the shared top-level array. Nested calls discard it because their
        ' results were already written into the parent's Child array.
        Return Cls_NetResource
    End Function
End Class
