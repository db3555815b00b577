''' <summary>
''' Example host: one form with the control filling it and a button that refreshes it.
''' The first command-line argument is the serial number; without one, "" is passed.
''' </summary>
Module Program
    ''' <summary>
    ''' Windows Forms needs the UI thread in a single-threaded apartment, and this attribute puts
    ''' Main's thread there.
    ''' </summary>
    <STAThread>
    Sub Main(ByVal StrVal_Args() As String)
        ' The control gets "" when no argument is given, and any arguments after the first are
        ' ignored.
        Dim StrLoc_Serial As String = ""
        If StrVal_Args.Length > 0 Then StrLoc_Serial = StrVal_Args(0)
        ' Application.Run shows the form and blocks in its message loop until the form closes.
        Application.Run(New ExampleForm(StrLoc_Serial))
    End Sub
End Module

Public Class ExampleForm
    Inherits Form

    Private WithEvents NetWorkTree As NetWorkComputerTreeView
    Private WithEvents RefreshButton As Button

    Public Sub New(ByVal StrVal_Serial As String)
        Text = "NetWorkComputerTreeView example"
        ' The True argument leaves the root node expanded once the tree is built, as ControlTests
        ' checks with a rejected serial.
        NetWorkTree = New NetWorkComputerTreeView(StrVal_Serial, True)
        NetWorkTree.Dock = DockStyle.Fill
        NetWorkTree.CheckBoxes = True
        RefreshButton = New Button With {.Text = "NetWorkResource_Refresh", .Dock = DockStyle.Bottom}
        ' The Fill tree is added before the bottom-docked button because WinForms docks controls
        ' in reverse collection order, so the button claims its strip first and the tree takes the
        ' rest.
        Controls.Add(NetWorkTree)
        Controls.Add(RefreshButton)
    End Sub

    Private Sub RefreshButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RefreshButton.Click
        NetWorkTree.NetWorkResource_Refresh()
    End Sub

    Private Sub NetWorkTree_TV_AfterCheck(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles NetWorkTree.TV_AfterCheck
        ' e.Action tells user clicks (ByMouse, ByKeyboard) apart from changes made in code.
        Console.WriteLine("TV_AfterCheck: " & e.Node.Text & " Checked=" & e.Node.Checked & " Action=" & e.Action.ToString())
    End Sub

    Private Sub NetWorkTree_TV_BeforeSelect(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs) Handles NetWorkTree.TV_BeforeSelect
        Console.WriteLine("TV_BeforeSelect: " & e.Node.Text)
    End Sub

    Private Sub NetWorkTree_TV_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles NetWorkTree.TV_AfterSelect
        Console.WriteLine("TV_AfterSelect: " & e.Node.Text)
    End Sub
End Class
