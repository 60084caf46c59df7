''' <summary>
''' Checks the ledger that Show builds for one item and the costs it writes back to ictran. With the
''' February range and branch 1, item 101 has an opening of 100 at 1250 (rate 12.5). A receipt of 50
''' at 700 brings it to 150 worth 1950 at 13, and an issue of 30 is re-costed to 30 × 13 = 390,
''' leaving 120 worth 1560. Other tests cover branch and location filters, refused input, a balance
''' falling to zero, a failed write-back forced by a check constraint, and ReCalc answered No and
''' then Yes.
''' </summary>
Public Class ShowLedgerTests
    Inherits LedgerTest

    <Test>
    Public Sub Show_ListsTheLedgerRecostsAndSavesTheDates()
        Open()
        Assert.That(ShowItem("101"), Iz.Empty)

        ' Branch 1 only: the opening (100 at 1250), a receipt of 50 at 700, and an issue of 30
        ' stored at 400 that its document type re-costs to the running average of 13.
        Assert.That(Column("vochno"), Iz.EqualTo({"OPENING", "G-1", "I-1"}))
        Assert.That(Column("balqty"), Iz.EqualTo({"100", "150", "120"}))
        Assert.That(Column("crrate")(2), Iz.EqualTo("13"))
        Assert.That(Column("balamnt")(2), Iz.EqualTo("1560"))
        Assert.That({Form.ttrdr.Text, Form.ttrcr.Text, Form.tclose.Text}, Iz.EqualTo({"150", "30", "120"}))
        Assert.That(TestDatabase.Sql("select costamnt from ictran where vochno='I-1'"), Iz.EqualTo(390D))
        Assert.That(IO.File.ReadAllText(sStartupPath & "/parameters/datefm.txt"), Iz.EqualTo("2026-02-01"))
        Assert.That(IO.File.ReadAllText(sStartupPath & "/parameters/dateto.txt"), Iz.EqualTo("2026-02-28"))
    End Sub

    <Test>
    Public Sub Show_FiltersByTheCheckedBranchesAndLocations()
        Open()
        Form.BranAll.PerformClick()
        Form.localist.SetItemChecked(2, True)
        ShowItem("101")

        Assert.That(Column("vochno"), Iz.EqualTo({"G-2"}))
    End Sub

    <Test>
    Public Sub Show_RefusesNoBranchAnUnknownItemAndAFromDatePastTheLimit_AndFillsABlankCode()
        Open()
        Form.BranchList.SetItemChecked(0, False)
        Assert.That(ShowItem("101"), Iz.EqualTo({"Invalid Branch Selection!"}))
        Form.BranchList.SetItemChecked(0, True)
        Assert.That(ShowItem("999"), Iz.Empty)
        Assert.That(Form.DataGridView1.Rows.Count, Iz.EqualTo(0))

        ShowItem("")
        Assert.That({Form.itemcdfm.Text, Form.itemcdfm_desc.Text}, Iz.EqualTo({"101", "BOLT"}))
        Assert.That(Form.DataGridView1.Rows.Count, Iz.EqualTo(3))

        sReportLimitDays = 30
        Assert.That(ShowItem("102").Single(), Does.StartWith("Please dont use date beyond"))
        Assert.That({Form.datefm.Value.Date, Form.dateto.Value.Date}, Iz.EqualTo({Today.AddDays(-30), Today}))
        Assert.That(Form.itemcdfm_desc.Text, Iz.EqualTo("WIRE"))
        Assert.That(Column("itemcode").Distinct(), Iz.EqualTo({"101"}))
    End Sub

    <Test>
    Public Sub Show_CarriesTheRateThroughAZeroBalance()
        Tran(1, "OP", "OP-2", #1/1/2026#, 100, 1, 10, 1, 50)
        Tran(1, "ISS", "I-2", #2/5/2026#, 100, 1, 10, -1, 60)
        Tran(1, "GRN", "G-4", #2/6/2026#, 100, 1, 4, 1, 28)
        Open()
        ShowItem("100")

        Assert.That(Column("balqty"), Iz.EqualTo({"10", "0", "4"}))
        Assert.That(Column("balrate"), Iz.EqualTo({"5", "0", "7"}))
        Assert.That(TestDatabase.Sql("select costamnt from ictran where vochno='I-2'"), Iz.EqualTo(50D))
    End Sub

    <Test>
    Public Sub Show_WhenTheRecostCannotBeWritten_ShowsTheErrorAndLeavesTheGrid()
        TestDatabase.Sql("alter table ictran add constraint nocalc check (calccost is null)")
        Try
            Open()
            Assert.That(ShowItem("101").Single(), Does.Contain("nocalc").And.Contain(" - update ictran set costamnt=390,"))
            Assert.That(Form.DataGridView1.Rows.Count, Iz.EqualTo(0))
        Finally
            TestDatabase.Sql("alter table ictran drop constraint nocalc")
        End Try
    End Sub

    <Test>
    Public Sub ReCalc_AsksThenRecostsTheYearAndShowsTheLedgerAgain()
        Open()
        Form.itemcdfm.Text = "101"
        Assert.That(Answering(Sub() Form.cmdRecalc.PerformClick(), Sub(f) f.DialogResult = DialogResult.No), Iz.EqualTo({"Are You Sure, Start Recalculate Process?"}))
        Assert.That(TestDatabase.Sql("select costamnt from ictran where vochno='I-1'"), Iz.EqualTo(400D))

        Assert.That(Answering(Sub() Form.cmdRecalc.PerformClick(), Sub(f) f.DialogResult = DialogResult.Yes), Iz.EqualTo({"Are You Sure, Start Recalculate Process?", "Recalcualte Done...!"}))
        ' Every branch shares one average: (1250 + 700 + 300) / 170 = 13.2353 for the issue of 30.
        Assert.That(TestDatabase.Sql("select costamnt from ictran where vochno='I-1'"), Iz.EqualTo(397.06D))
        Assert.That(Column("vochno"), Iz.EqualTo({"OPENING", "G-1", "G-2", "I-1"}))
        Assert.That(Form.itemcdfm.Text, Iz.EqualTo("101"))
    End Sub
End Class
