''' <summary>
''' Checks what ICViewLdgr shows on opening and how its simple controls behave, starting from
''' LedgerTest's session and ledger rows. The opening tests write saved date files or change session
''' values before Open, since the form reads them as it loads; one passes an item code through
''' sLinkDoc and expects its ledger at once. The navigation and select-button tests click buttons
''' and read the grid through Column. The Enter test shows the form modally with a timer that
''' focuses the item code box, sends a real Return key and then hides the form so that ShowDialog
''' returns.
''' </summary>
Public Class ScreenTests
    Inherits LedgerTest

    <Test>
    Public Sub Open_SetsTitleAccessSavedDatesBranchesAndLocations()
        IO.File.WriteAllText(sStartupPath & "/parameters/datefm.txt", "2026-03-05")
        IO.File.WriteAllText(sStartupPath & "/parameters/dateto.txt", "2026-03-09")
        Open()

        Assert.That(Form.Text, Iz.EqualTo("Stock Ledger @ TEST CO (TESTER) Ver. 1.0.0.0"))
        Assert.That(Form.cmdPrvw.Visible And Form.cmdRecalc.Visible And Form.BranchList.Visible, Iz.True)
        Assert.That({Form.datefm.Value, Form.dateto.Value}, Iz.EqualTo({#3/5/2026#, #3/9/2026#}))
        Assert.That(Form.BranchList.CheckedItems.Cast(Of String)(), Iz.EqualTo({"1 - MAIN"}))
        Assert.That(Form.localist.Items.Cast(Of String)(), Iz.EqualTo({"1 - STORE", "2 - SHOWROOM", "3 - NORTH STORE"}))
    End Sub

    <Test>
    Public Sub Open_HidesPreviewWithoutPrintAccessReCalcForOtherUsersAndASingleBranch()
        sAccess = "1110111"
        sUserType = "U"
        snoofbranches = 1
        Open()

        Assert.That(Form.cmdPrvw.Visible Or Form.cmdRecalc.Visible Or Form.BranchList.Visible Or Form.BranAll.Visible, Iz.False)
    End Sub

    <Test>
    Public Sub Open_WithAnItemCodeHandedIn_ShowsItsLedgerAtOnce()
        sLinkDoc = "101"
        Open()

        ' sbranlist is empty here, so every branch counts.
        Assert.That(Column("vochno"), Iz.EqualTo({"OPENING", "G-1", "G-2", "I-1"}))
    End Sub

    <Test>
    Public Sub ItemDescription_FollowsTheTypedCode()
        Open()
        Form.itemcdfm.Text = "102"
        Assert.That(Form.itemcdfm_desc.Text, Iz.EqualTo("WIRE"))
        Form.itemcdfm.Text = "999"
        Assert.That(Form.itemcdfm_desc.Text, Iz.EqualTo("WIRE"))
    End Sub

    <Test>
    Public Sub Navigation_MovesThroughTheItems()
        Open()
        ShowItem("101")

        Form.BForward.PerformClick()
        Assert.That({Form.itemcdfm.Text, Form.itemcdfm_desc.Text}, Iz.EqualTo({"102", "WIRE"}))
        Assert.That(Column("vochno"), Iz.EqualTo({"G-3"}))
        Form.BBack.PerformClick()
        Assert.That(Form.itemcdfm.Text, Iz.EqualTo("101"))
        ' << takes the lowest item of icitems, with or without transactions.
        Form.BFirst.PerformClick()
        Assert.That({Form.itemcdfm.Text, Form.itemcdfm_desc.Text}, Iz.EqualTo({"100", "NUT"}))
        Assert.That(Form.DataGridView1.Rows.Count, Iz.EqualTo(0))
        Form.BLast.PerformClick()
        Assert.That(Form.itemcdfm.Text, Iz.EqualTo("102"))
    End Sub

    <Test>
    Public Sub SelectButtons_CheckAndUncheckBranchesAndLocations()
        Open()
        Form.BranAll.PerformClick()
        Assert.That(Form.BranchList.CheckedItems.Count, Iz.EqualTo(2))
        Form.BranDefault.PerformClick()
        Assert.That(Form.BranchList.CheckedItems.Cast(Of String)(), Iz.EqualTo({"1 - MAIN"}))
        Form.locaall.PerformClick()
        Assert.That(Form.localist.CheckedItems.Count, Iz.EqualTo(3))
        Form.locanone.PerformClick()
        Assert.That(Form.localist.CheckedItems.Count, Iz.EqualTo(0))
    End Sub

    <Test>
    Public Sub Enter_MovesToTheNextField()
        Form = New ICViewLdgr
        Dim oTimer As New Timer With {.Interval = 100}
        Dim iTicks As Integer
        Dim bPressed As Boolean
        ' A real key press under the form's own message loop, typed once the window manager has
        ' made the form active.
        AddHandler oTimer.Tick,
            Sub()
                iTicks += 1
                If Not bPressed And iTicks < 50 Then
                    If System.Windows.Forms.Form.ActiveForm IsNot Form Then Exit Sub
                    Form.itemcdfm.Focus()
                    Process.Start("xdotool", "key Return").WaitForExit()
                    bPressed = True
                ElseIf Form.ActiveControl IsNot Form.itemcdfm Or iTicks > 50 Then
                    oTimer.Stop()
                    Form.Hide()
                End If
            End Sub
        oTimer.Start()
        Form.ShowDialog()

        Assert.That(Form.ActiveControl, Iz.SameAs(Form.datefm))
    End Sub

    <Test>
    Public Sub CloseExitAndFileExit_CloseTheScreen()
        For i = 0 To 2
            Open()
            Dim oItems As ToolStripItem() = {Form.cmdExt, Form.ExitToolStripMenuItem, Form.ExitToolStripMenuItem2}
            oItems(i).PerformClick()
            Assert.That(Form.IsDisposed, Iz.True)
        Next
    End Sub
End Class
