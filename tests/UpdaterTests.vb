Imports System.Management
Imports System.Net.NetworkInformation

Public Class UpdaterTests

    ' Runs work that opens dialogs and answers each: an InputBox gets the reply, a message box is
    ' closed. Returns how many message boxes were shown.
    Private Shared Function Answering(ByVal reply As String, ByVal work As Action) As Integer
        Dim messages As Integer = 0
        ' A WinForms timer ticks only while a message loop runs, so a modal dialog that work opens
        ' still lets the ticks reach it and answer it.
        Using answerer As New Timer With {.Interval = 100}
            AddHandler answerer.Tick,
                Sub()
                    ' The list is copied first because clicking a dialog's accept button closes it
                    ' and changes OpenForms during the loop.
                    For Each dialog As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToArray()
                        Dim boxes() As TextBox = dialog.Controls.OfType(Of TextBox)().ToArray()
                        ' A dialog with no TextBox counts as a message box; otherwise the reply
                        ' goes into the first TextBox, as an InputBox has one.
                        If boxes.Length = 0 Then messages += 1 Else boxes(0).Text = reply
                        dialog.AcceptButton.PerformClick()
                    Next
                End Sub
            answerer.Start()
            work()
        End Using
        Return messages
    End Function

    ' Shows the main window as the program does; a message box on the way fails the test.
    Private Shared Function Shown() As frmWin32
        Dim form As New frmWin32()
        Assert.Equal(0, Answering("", AddressOf form.Show))
        Return form
    End Function

    Private Shared Function Leaves(ByVal branch As TreeNode) As String()
        Return branch.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray()
    End Function

    <Fact>
    Public Sub StartOpensTheMainWindowAndKeepsRunning()
        ' xdotool with --sync keeps searching until the program's process owns a window titled
        ' exactly Form1, so its exit marks the window appearing.
        Using program As Process = Process.Start(New ProcessStartInfo("mono", "Updater.exe") With {.UseShellExecute = False}),
              search As Process = Process.Start(New ProcessStartInfo("xdotool", "search --sync --pid " & program.Id & " --name ^Form1$") With {.UseShellExecute = False})
            Dim shown As Boolean = search.WaitForExit(30000)
            ' After the search ends, the program must still be running for two more seconds to
            ' show it did not quit on its own.
            Dim ended As Boolean = program.WaitForExit(2000)
            ' Either process can still be running after its timeout, so it is killed before the
            ' asserts can fail and leave it behind.
            If Not shown Then search.Kill()
            If Not ended Then program.Kill()
            Assert.True(shown AndAlso search.ExitCode = 0, "no window named Form1")
            Assert.False(ended, "the program ended by itself")
        End Using
    End Sub

    <Fact>
    Public Sub LoadShowsEachGroupOfWMIsCsvWithItsClasses()
        ' Another reader holds WMIs.csv open and lets others only read it, as a read-only file does.
        Using reader As New IO.FileStream("WMIs.csv", IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read), form As frmWin32 = Shown()
            Dim tree As TreeView = CType(form.Controls("twWMIs"), TreeView)
            ' The top-level nodes are the groups, in this order, and each group's children are the
            ' class names.
            Assert.Equal({"Network", "Operating System"}, tree.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
            Assert.Equal({"Win32_NetworkAdapterConfiguration"}, Leaves(tree.Nodes(0)))
            Assert.Equal({"Win32_OperatingSystem", "Win32_Process"}, Leaves(tree.Nodes(1)))
        End Using
    End Sub

    <Fact>
    Public Sub PickingAClassListsItsInstancesAndShowsThePickedOne()
        Using form As frmWin32 = Shown()
            Dim tree As TreeView = CType(form.Controls("twWMIs"), TreeView)
            Dim combo As ComboBox = CType(form.Controls("cmObjects"), ComboBox)
            Dim grid As PropertyGrid = CType(form.Controls("pgObject"), PropertyGrid)

            ' Nodes("Win32_Process") looks the child up by node key, so this assumes class nodes
            ' are keyed by their class name.
            tree.SelectedNode = tree.Nodes(1).Nodes("Win32_Process")
            ' The combo is expected to hold the instance indexes as strings, "0", "1" and so on,
            ' with the first one picked.
            Assert.Equal(Enumerable.Range(0, combo.Items.Count).Select(Function(i) i.ToString()), combo.Items.Cast(Of String)())
            Assert.Equal(0, combo.SelectedIndex)
            Assert.Equal({"Name", "ProcessId"}, grid.SelectedGridItem.Parent.GridItems.Cast(Of GridItem)().Select(Function(g) g.Label))
            ' The first ProcessId is read from the grid row; the rest are read through
            ' SelectedObject's indexer after each combo pick, by late binding.
            Dim ids As New List(Of Object) From {grid.SelectedGridItem.Parent.GridItems("ProcessId").Value}
            For k As Integer = 1 To combo.Items.Count - 1
                combo.SelectedIndex = k
                ids.Add(grid.SelectedObject("ProcessId"))
            Next
            ' Finding this test's own process, with no id repeated, shows that each index shows a
            ' different instance.
            Assert.Contains(Process.GetCurrentProcess().Id, ids)
            Assert.Equal(ids.Count, ids.Distinct().Count())

            Dim shown As Object = grid.SelectedObject
            ' Picking a group node rather than a class must raise no message and leave the shown
            ' instance and the combo as they were.
            Assert.Equal(0, Answering("", Sub() tree.SelectedNode = tree.Nodes(0)))
            Assert.Same(shown, grid.SelectedObject)
            Assert.Equal(ids.Count, combo.Items.Count)

            tree.Nodes(0).Nodes.Add("Win32_NoSuchClass")
            ' The stub throws for a class it does not know, and the form must report that in
            ' exactly one message box.
            Assert.Equal(1, Answering("", Sub() tree.SelectedNode = tree.Nodes(0).Nodes(1)))
        End Using
    End Sub

    <Fact>
    Public Sub GETOBJReturnsTheFirstInstanceTheEmptyCollectionOrNothing()
        Dim result As Object = Nothing
        ' GETOBJ takes its query from an InputBox; for this class it returns a single instance,
        ' whose CSName the stub sets to the machine name.
        Assert.Equal(0, Answering("Win32_OperatingSystem", Sub() result = New InformationManager().GETOBJ()))
        Assert.Equal(Environment.MachineName, result("CSName"))

        ' When the WHERE clause matches no process, the result is the empty collection itself, not
        ' Nothing.
        Assert.Equal(0, Answering("Win32_Process Where Name = 'nosuch'", Sub() result = New InformationManager().GETOBJ()))
        Assert.Empty(Assert.IsType(Of ManagementObjectCollection)(result))

        ' An empty reply must bring up one message box and give Nothing.
        Assert.Equal(1, Answering("", Sub() result = New InformationManager().GETOBJ()))
        Assert.Null(result)
    End Sub

    <Fact>
    Public Sub GetNetworkAdaptorNameReturnsAnIPEnabledAdapterOrNothingFound()
        Dim adapter As Object = New InformationManager().GetNetworkAdaptorName()
        ' This condition follows the stub's IPEnabled rule, an adapter that is up and has a
        ' unicast address, so the expected result depends on the machine.
        If NetworkInterface.GetAllNetworkInterfaces().Any(Function(n) n.OperationalStatus = OperationalStatus.Up AndAlso n.GetIPProperties().UnicastAddresses.Any()) Then
            Assert.True(adapter("IPEnabled"))
            Assert.NotEmpty(adapter("IPAddress"))
        Else
            ' With no such adapter, GetNetworkAdaptorName is expected to return an empty string
            ' instead of an object.
            Assert.Equal("", adapter)
        End If
    End Sub

End Class
