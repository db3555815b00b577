Imports System.Reflection

Public Class ControlTests

    ''' <summary>
    ''' Any value other than the accepted serial works here; with it, TV is Nothing and server nodes
    ''' show a placeholder instead of their names.
    ''' </summary>
    Private Const StrPrv_WrongSerial As String = "not-the-serial"

    ''' <summary>
    ''' Hands IsServerAddNode a domain holding a container holding two servers, as
    ''' NetWorkResource_Refresh hands it a top-level entry after clearing the tree.
    ''' </summary>
    Private Shared Function AddServers(ByVal Ctl As NetWorkComputerTreeView) As TreeNode
        ' Only Server entries become nodes; the Domain and the Group container are walked through
        ' but add no node of their own, so the root ends up with exactly two children.
        Dim Cls_Server1 As New ServerName.cNetResource With {.DisplayType = ServerName.ResourceDisplayType.Server, .RemoteName = "\\SRV01"}
        Dim Cls_Server2 As New ServerName.cNetResource With {.DisplayType = ServerName.ResourceDisplayType.Server, .RemoteName = "\\SRV02"}
        Dim Cls_Group As New ServerName.cNetResource With {.DisplayType = ServerName.ResourceDisplayType.Group, .RemoteName = "GROUP"}
        Cls_Group.Child = {Cls_Server1, Cls_Server2}
        Dim Cls_Domain As New ServerName.cNetResource With {.DisplayType = ServerName.ResourceDisplayType.Domain, .RemoteName = "WORKGROUP"}
        Cls_Domain.Child = {Cls_Group}

        ' Clearing first matches NetWorkResource_Refresh, so Nodes(0) afterwards is the root
        ' IsServerAddNode builds, not the one the constructor made.
        Ctl.TreeView1.Nodes.Clear()
        Dim Cls_Info As New NetWorkComputerTreeView.NT_Info With {.Domain = Cls_Domain.RemoteName}
        ' IsServerAddNode is private, so it is reached by reflection; without NonPublic Or
        ' Instance, GetMethod would return Nothing and the Invoke call would throw
        ' NullReferenceException.
        GetType(NetWorkComputerTreeView).GetMethod("IsServerAddNode", BindingFlags.NonPublic Or BindingFlags.Instance) _
            .Invoke(Ctl, New Object() {Cls_Domain, Cls_Info})
        Return Ctl.TreeView1.Nodes(0)
    End Function

    Private Shared Sub CheckByMouse(ByVal Ctl As NetWorkComputerTreeView, ByVal Node As TreeNode, ByVal BlnVal_Checked As Boolean)
        ' The Checked setter does not report ByMouse (test 237 counts exactly one ByMouse event),
        ' so the protected OnAfterCheck is invoked with ByMouse to make the control handle this as
        ' a user click.
        Node.Checked = BlnVal_Checked
        GetType(TreeView).GetMethod("OnAfterCheck", BindingFlags.NonPublic Or BindingFlags.Instance) _
            .Invoke(Ctl.TreeView1, New Object() {New TreeViewEventArgs(Node, TreeViewAction.ByMouse)})
    End Sub

    <Fact>
    Public Sub WrongSerial_ShowsThisComputerUnderTheRoot_AndHidesTV()
        Using Ctl As New NetWorkComputerTreeView(StrPrv_WrongSerial, True)
            ' With a rejected serial, TV is Nothing and the tree holds only the root with this
            ' computer beneath it; both nodes carry the machine name as Domain in their NT_Info
            ' tag.
            Assert.Null(Ctl.TV)
            Assert.Equal(1, Ctl.TreeView1.Nodes.Count)
            Dim Node_Root As TreeNode = Ctl.TreeView1.Nodes(0)
            Assert.True(Node_Root.IsExpanded)
            Assert.Equal(1, Node_Root.Nodes.Count)
            Dim Node_Computer As TreeNode = Node_Root.Nodes(0)
            Assert.Equal(Environment.MachineName, Node_Computer.Text)
            Assert.Equal(Environment.MachineName, DirectCast(Node_Root.Tag, NetWorkComputerTreeView.NT_Info).Domain)
            Assert.Equal(Environment.MachineName, DirectCast(Node_Computer.Tag, NetWorkComputerTreeView.NT_Info).Domain)
        End Using
        ' With False as the second argument the root stays collapsed.
        Using Ctl As New NetWorkComputerTreeView(StrPrv_WrongSerial, False)
            Assert.False(Ctl.TreeView1.Nodes(0).IsExpanded)
        End Using
    End Sub

    <Fact>
    Public Sub Servers_GoUnderOneRoot_WithTheirDomain_AndNamesWithoutBackslashes()
        Using Ctl As New NetWorkComputerTreeView()
            ' The constructor's root text is read before AddServers clears the tree, so the test
            ' can check that the rebuilt root gets the same name.
            Dim StrLoc_NetWorkName As String = Ctl.TreeView1.Nodes(0).Text
            Dim Node_Root As TreeNode = AddServers(Ctl)
            Assert.Equal(1, Ctl.TreeView1.Nodes.Count)
            Assert.Equal(StrLoc_NetWorkName, Node_Root.Text)
            ' Node text drops the leading "\\" of RemoteName, so "\\SRV01" shows as "SRV01".
            Assert.Equal(New String() {"SRV01", "SRV02"}, Node_Root.Nodes.Cast(Of TreeNode).Select(Function(N) N.Text))
            For Each Node_Server As TreeNode In Node_Root.Nodes
                ' Each server keeps the name of the domain above it, even with the Group container
                ' in between.
                Assert.Equal("WORKGROUP", DirectCast(Node_Server.Tag, NetWorkComputerTreeView.NT_Info).Domain)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub Servers_ShowThePlaceholder_WithAWrongSerial()
        Using Ctl As New NetWorkComputerTreeView(StrPrv_WrongSerial, True)
            Dim Node_Root As TreeNode = AddServers(Ctl)
            ' With a rejected serial, every server node shows the same placeholder text instead of
            ' its own name.
            Assert.Equal(New String() {"サンプルデータ", "サンプルデータ"}, Node_Root.Nodes.Cast(Of TreeNode).Select(Function(N) N.Text))
        End Using
    End Sub

    <Fact>
    Public Sub RootCheck_CascadesToEveryServer_AndBack()
        Using Ctl As New NetWorkComputerTreeView()
            Dim Node_Root As TreeNode = AddServers(Ctl)
            ' Checking the root ticks each server under it, and unchecking it unticks them all.
            CheckByMouse(Ctl, Node_Root, True)
            Assert.All(Node_Root.Nodes.Cast(Of TreeNode), Sub(N) Assert.True(N.Checked))
            CheckByMouse(Ctl, Node_Root, False)
            Assert.All(Node_Root.Nodes.Cast(Of TreeNode), Sub(N) Assert.False(N.Checked))
        End Using
    End Sub

    <Fact>
    Public Sub ServerCheck_TicksTheRoot_AndUntickingTheLastOneUnticksIt()
        Using Ctl As New NetWorkComputerTreeView()
            Dim Node_Root As TreeNode = AddServers(Ctl)
            CheckByMouse(Ctl, Node_Root.Nodes(0), True)
            Assert.True(Node_Root.Checked)
            CheckByMouse(Ctl, Node_Root.Nodes(1), True)
            ' The root stays ticked while any server is ticked: after server 0 is unticked, server
            ' 1 still holds it, and only unticking server 1 clears it.
            CheckByMouse(Ctl, Node_Root.Nodes(0), False)
            Assert.True(Node_Root.Checked)
            CheckByMouse(Ctl, Node_Root.Nodes(1), False)
            Assert.False(Node_Root.Checked)
        End Using
    End Sub

    <Fact>
    Public Sub WrongSerial_DoesNotCascade_ButStillRaisesTV_AfterCheck()
        Using Ctl As New NetWorkComputerTreeView(StrPrv_WrongSerial, True)
            Dim Node_Root As TreeNode = AddServers(Ctl)
            Dim IntLoc_ByMouse As Integer = 0
            ' Counting only ByMouse events keeps out any event raised by the Checked setter, so
            ' exactly one event means the control passed the click on once.
            AddHandler Ctl.TV_AfterCheck, Sub(sender, e) If e.Action = TreeViewAction.ByMouse Then IntLoc_ByMouse += 1
            CheckByMouse(Ctl, Node_Root, True)
            Assert.Equal(1, IntLoc_ByMouse)
            ' No server gets ticked, because the cascade does not run with a rejected serial.
            Assert.All(Node_Root.Nodes.Cast(Of TreeNode), Sub(N) Assert.False(N.Checked))
        End Using
    End Sub

    <Fact>
    Public Sub SelectingANode_RaisesTV_BeforeSelectAndTV_AfterSelect()
        Using Ctl As New NetWorkComputerTreeView(StrPrv_WrongSerial, True)
            Dim StrLoc_Events As New List(Of String)
            AddHandler Ctl.TV_BeforeSelect, Sub(sender, e) StrLoc_Events.Add("Before " & e.Node.Text)
            AddHandler Ctl.TV_AfterSelect, Sub(sender, e) StrLoc_Events.Add("After " & e.Node.Text)
            ' Setting SelectedNode in code raises BeforeSelect and then AfterSelect, and the
            ' control passes both on as TV_ events in that order.
            Ctl.TreeView1.SelectedNode = Ctl.TreeView1.Nodes(0).Nodes(0)
            Assert.Equal(New String() {"Before " & Environment.MachineName, "After " & Environment.MachineName}, StrLoc_Events)
        End Using
    End Sub

End Class
