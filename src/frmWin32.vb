' Browses WMI classes listed in a CSV file. On load, LineUp builds a two-level tree of group and
' class names. Selecting a leaf builds a searcher for that class, and FillObjects runs it and
' lists one index per returned instance. Picking an index shows that instance in the property
' grid. MOS and queryCollection carry state between these steps.
Imports System.Management
Imports System.IO
Imports System.Linq

Public Class frmWin32

    Dim MOS As ManagementObjectSearcher
    Dim queryCollection As ManagementObjectCollection

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LineUp()
    End Sub

    Private Sub LineUp()

        ' The path is relative to the current directory, and nothing here catches a missing file.
        Using StrmIN As New System.IO.FileStream("WMIs.csv", IO.FileMode.Open, IO.FileAccess.Read)

            Using SR As New StreamReader(StrmIN)

                While SR.Peek > -1

                    Dim Line As String = SR.ReadLine
                    ' Each line is "group;class". Lines with fewer than two fields are skipped,
                    ' and any extra fields are ignored.
                    Dim Cols() As String = Line.Split(";"c)
                    If Cols.Length < 2 Then Continue While

                    Dim parentNode As TreeNode
                    ' Branches are keyed by Name, so repeated group values share one top node.
                    ' Duplicate leaves are still added.
                    If Me.twWMIs.Nodes.ContainsKey(Cols(0)) = False Then

                        Dim myBranch As TreeNode = New TreeNode(Cols(0))
                        myBranch.Name = Cols(0)
                        Me.twWMIs.Nodes.Add(myBranch)
                        parentNode = myBranch
                    Else
                        parentNode = Me.twWMIs.Nodes.Find(Cols(0), False)(0)
                    End If

                    Dim myLeaf As TreeNode = New TreeNode(Cols(1))
                    myLeaf.Name = Cols(1)
                    parentNode.Nodes.Add(myLeaf)

                End While

            End Using

        End Using

    End Sub

    Private Sub twWMIs_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles twWMIs.AfterSelect

        ' Only childless nodes are treated as class names.
        If e.Node.GetNodeCount(True) > 0 Then
            Exit Sub
        End If

        ' The grid is cleared first so that a failed query shows no leftover instance.
        Me.pgObject.SelectedObject = Nothing

        MOScreator(e.Node.Text)
        FillObjects()

    End Sub

    Private Sub MOScreator(ByVal WMIname As String)

        Dim query As String
        query = String.Format("SELECT * FROM {0}", WMIname)
        Try
            MOS = New ManagementObjectSearcher(query)
        Catch Ex As Exception
            ' Nothing here makes FillObjects return without querying.
            MOS = Nothing
            MsgBox(Ex.Message)
        End Try

    End Sub

    Private Sub FillObjects()

        If MOS Is Nothing Then Exit Sub

        Try
            queryCollection = MOS.Get()

            Me.cmObjects.Items.Clear()

            ' The items are only positions: three results give "0", "1", "2".
            For c As Integer = 0 To queryCollection.Count - 1
                Me.cmObjects.Items.Add(c.ToString())
            Next

            ' Setting the index raises SelectedIndexChanged, which shows the first instance.
            If Me.cmObjects.Items.Count > 0 Then Me.cmObjects.SelectedIndex = 0

        Catch Ex As Exception
            MsgBox(Ex.Message)
        End Try

    End Sub


    Private Sub cmObjects_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmObjects.SelectedIndexChanged
        ' Cast re-enumerates queryCollection and picks the instance at the chosen position.
        Me.pgObject.SelectedObject = queryCollection.Cast(Of Object)()(Me.cmObjects.SelectedIndex)
    End Sub
End Class
