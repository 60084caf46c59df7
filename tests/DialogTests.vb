''' <summary>
''' Drives ICViewLdgr's modal windows: the item lookup list opened by F2 or by its button, the
''' voucher lines opened by double-clicking a ledger row, the preview and the Excel export. Each job
''' runs inside Answering, whose answer reads or acts on the dialog while the job's modal loop is
''' still running. Keys are sent as real key presses by an external command, so the dialog's own
''' ProcessCmdKey sees them rather than a simulated event.
''' </summary>
Public Class DialogTests
    Inherits LedgerTest

    ' Keys typed into the dialog once the window manager has made it active.
    Private Shared Sub Press(ByVal oDialog As Form, ByVal sKey As String)
        ' The key goes to whichever window has focus, so this waits for the dialog to become
        ' active first; WaitFor gives up after about two seconds without failing the test.
        WaitFor(Function() System.Windows.Forms.Form.ActiveForm Is oDialog)
        Process.Start("xdotool", "key " & sKey).WaitForExit()
    End Sub

    <Test>
    Public Sub ItemLookup_F2ListsTheItemsAndEnterPicksOne()
        Open()
        Form.itemcdfm.Text = "101"
        Dim oItems As List(Of String) = Nothing
        ' OnKeyDown is protected, so it is called through reflection to raise F2 on the item code
        ' box as if it had been typed; Invoke returns only after the dialog has closed.
        Answering(Sub() GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Form.itemcdfm, {New KeyEventArgs(Keys.F2)}),
            Sub(f)
                Dim oGrid = CType(f, ListDlg).Grid
                oItems = oGrid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("itemcode").Value) & " " & CStr(r.Cells("itemdesc").Value)).ToList()
                ' Row 2 is the third row, 102 WIRE; item 103 is absent from the expected list
                ' because it is stored as cancelled.
                oGrid.CurrentCell = oGrid.Rows(2).Cells(0)
                Press(f, "Return")
            End Sub)

        Assert.That(oItems, Iz.EqualTo({"100 NUT", "101 BOLT", "102 WIRE"}))
        Assert.That({Form.itemcdfm.Text, Form.itemcdfm_desc.Text}, Iz.EqualTo({"102", "WIRE"}))
    End Sub

    <Test>
    Public Sub ItemLookup_ButtonThenEscape_KeepsTheCode()
        Open()
        Form.itemcdfm.Text = "101"
        Answering(Sub() Form.h_itemcdfm.PerformClick(), Sub(f) Press(f, "Escape"))

        Assert.That({Form.itemcdfm.Text, Form.itemcdfm_desc.Text}, Iz.EqualTo({"101", "BOLT"}))
    End Sub

    <Test>
    Public Sub DoubleClickOnARow_ListsTheLinesOfItsVoucher()
        ' Voucher G-1 now has three lines: the setup's line of 50 BOLT in branch 1, this line of 5
        ' WIRE in branch 1 and one in branch 2. Only the branch of the clicked row is expected,
        ' ordered by tranno.
        TestDatabase.Sql("insert into ictran (brancode,vochtype,vochno,vochdate,tranno,itemcode,locacode,qty,drcrsign,costamnt,stcktran) values " &
            "(1,'GRN','G-1','2026-02-10',2,102,2,5,1,30,1),(2,'GRN','G-1','2026-02-10',1,102,3,7,1,42,1)")
        Open()
        ShowItem("101")
        Dim sTitle = ""
        Dim oLines As List(Of String) = Nothing
        ' Row 1 of item 101's ledger (OPENING, G-1, I-1) is the G-1 receipt.
        Answering(Sub() GetType(DataGridView).GetMethod("OnCellDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Form.DataGridView1, {New DataGridViewCellEventArgs(0, 1)}),
            Sub(f)
                sTitle = f.Text
                oLines = CType(f, ListDlg).Grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("itemdesc").Value) & " " & CStr(r.Cells("qty").Value)).ToList()
                f.Close()
            End Sub)

        Assert.That(sTitle, Does.Contain("GRN G-1"))
        Assert.That(oLines, Iz.EqualTo({"BOLT 50.0000", "WIRE 5.0000"}))
    End Sub

    <Test>
    Public Sub Preview_OpensTheReportDialog_OrSaysThereIsNoData()
        Open()
        Assert.That(Answering(Sub() Form.cmdPrvw.PerformClick()), Iz.EqualTo({"Data not exist for selected criteria"}))

        ShowItem("101")
        Dim oDialogs As New List(Of Form)
        ' Mono's WebBrowser has no engine and drops DocumentText, so the report's HTML is read
        ' through Export to Excel below.
        Answering(Sub() Form.cmdPrvw.PerformClick(),
            Sub(f)
                oDialogs.Add(f)
                f.Close()
            End Sub)

        Assert.That(oDialogs.Single(), Iz.InstanceOf(Of ShowHTMLRpt)())
    End Sub

    <Test>
    Public Sub ExportToExcel_SavesTheReportTable_OrSaysThereIsNoData()
        Open()
        Assert.That(Answering(Sub() Form.ExportToExcelToolStripMenuItem.PerformClick()), Iz.EqualTo({"No Data Exist to Export!"}))

        ShowItem("101")
        ' The save dialog's file name box is the editable combo box; setting its text and clicking
        ' Save writes to a path that the test can then read.
        Dim sFile = IO.Path.Combine(sStartupPath, "ledger.xls")
        Answering(Sub() Form.ExportToExcelToolStripMenuItem.PerformClick(),
            Sub(f)
                For Each oControl In Descendants(f)
                    If TypeOf oControl Is ComboBox AndAlso CType(oControl, ComboBox).DropDownStyle = ComboBoxStyle.DropDown Then oControl.Text = sFile
                Next
                Descendants(f).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Save").PerformClick()
            End Sub)

        Assert.That(IO.File.ReadAllText(sFile), Does.Contain("Item : 101 - BOLT").And.Contain(">G-1<").And.Contain(">I-1<"))
        Assert.That(IO.File.ReadAllText(sFile), Does.Contain(">150<").And.Contain(">30<").And.Contain(">120<"))
    End Sub

    Private Shared Function Descendants(ByVal oParent As Control) As IEnumerable(Of Control)
        ' Depth-first: each control comes before its own children, so nested controls inside
        ' panels are found too.
        Return oParent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(Descendants(c)))
    End Function
End Class
