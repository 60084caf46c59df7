' What every test starts from: its own PostgreSQL database, built from db/schema.sql and the
' isnull stand-in; the rows of a small ledger; the session values that the menu sets; and a
' reader of the modal windows that a job opens.
<SetUpFixture>
Public Class TestDatabase
    ''' <summary>
    ''' The port comes from PGPORT and falls back to 5433.
    ''' </summary>
    Public Shared ReadOnly ConnStr As String = "Host=127.0.0.1;Port=" & If(Environment.GetEnvironmentVariable("PGPORT"), "5433") & ";Username=postgres;Database=icledger_test"
    ''' <summary>
    ''' Four levels above the test output directory, where db and stubs are expected.
    ''' </summary>
    Public Shared ReadOnly Root As String = IO.Path.GetFullPath(IO.Path.Combine(TestContext.CurrentContext.TestDirectory, "../../../.."))

    <OneTimeSetUp>
    Public Sub Create()
        ' A database can't be dropped while it is connected to, so this connects to the postgres
        ' database to recreate icledger_test from empty.
        Using oConn As New Npgsql.NpgsqlConnection(ConnStr.Replace("icledger_test", "postgres"))
            oConn.Open()
            Call New Npgsql.NpgsqlCommand("drop database if exists icledger_test", oConn).ExecuteNonQuery()
            Call New Npgsql.NpgsqlCommand("create database icledger_test", oConn).ExecuteNonQuery()
        End Using
        ' The schema and the isnull function are run as one batch, so isnull exists before any
        ' screen query uses it.
        Sql(IO.File.ReadAllText(Root & "/db/schema.sql") & IO.File.ReadAllText(Root & "/stubs/isnull.sql"))
    End Sub

    Public Shared Function Sql(ByVal sText As String, ByVal ParamArray vValues() As Object) As Object
        Using oConn As New Npgsql.NpgsqlConnection(ConnStr)
            oConn.Open()
            Dim oCmd As New Npgsql.NpgsqlCommand(sText, oConn)
            For i = 0 To vValues.Length - 1
                oCmd.Parameters.AddWithValue("p" & i, vValues(i))
            Next
            Return oCmd.ExecuteScalar()
        End Using
    End Function
End Class

Public MustInherit Class LedgerTest
    Protected Form As ICViewLdgr

    <SetUp>
    Public Sub StartSession()
        ' Each test starts from the same five tables: two branches, three locations, four items of
        ' which 103 is cancelled, and three document types.
        TestDatabase.Sql("truncate ictran, icitems, icloca, addoctype, adbranch;" &
            "insert into adbranch values (1,'MAIN'),(2,'NORTH');" &
            "insert into icloca (brancode,locacode,locadesc) values (1,1,'STORE'),(1,2,'SHOWROOM'),(2,3,'NORTH STORE');" &
            "insert into icitems values (100,'NUT',0),(101,'BOLT',0),(102,'WIRE',0),(103,'OLD PART',1);" &
            "insert into addoctype values ('OP',1,0),('GRN',2,0),('ISS',3,1)")
        ' Item 101 gets an opening in branch 1 dated before mdatefm, so it shows as the OPENING
        ' row, then a receipt and an issue in branch 1 and a receipt in branch 2; item 102 gets
        ' one receipt.
        Tran(1, "OP", "OP-1", #1/1/2026#, 101, 1, 100, 1, 1250)
        Tran(1, "GRN", "G-1", #2/10/2026#, 101, 1, 50, 1, 700)
        Tran(1, "ISS", "I-1", #2/20/2026#, 101, 1, 30, -1, 400)
        Tran(2, "GRN", "G-2", #2/15/2026#, 101, 3, 20, 1, 300)
        Tran(1, "GRN", "G-3", #2/12/2026#, 102, 2, 10, 1, 60)

        ' These mirror what Menu.Main sets after login, but point at the test database.
        dsnCompType = "Npgsql"
        dsnCompStr = TestDatabase.ConnStr
        sMenudesc = "Stock Ledger"
        sCompName = "TEST CO"
        scompnameprint = "TEST CO"
        sUserId = "TESTER"
        sAccess = "1111111"
        sUserType = "A"
        sBranCode = 1
        dtbranches = getdata(dsnCompType, dsnCompStr, "select brancode,brandesc from adbranch order by brancode")
        snoofbranches = 2
        ' The folder is deleted and rebuilt each time so date files saved by one test can't change
        ' what the next one opens with.
        sStartupPath = IO.Path.Combine(IO.Path.GetTempPath(), "icviewldgr-tests")
        If IO.Directory.Exists(sStartupPath) Then IO.Directory.Delete(sStartupPath, True)
        IO.Directory.CreateDirectory(sStartupPath & "/parameters")
        sComponentPath = TestContext.CurrentContext.TestDirectory
        sYearTag = ""
        sYearFrom = #1/1/2026#
        sReportLimitDays = 0
        ' The date range is a fixed month, so the results don't depend on the day the tests run.
        mdatefm = #2/1/2026#
        mdateto = #2/28/2026#
        sbranlist = ""
        sLinkDoc = ""
    End Sub

    <TearDown>
    Public Sub CloseForm()
        ' Disposing after each test frees the form that Open created, even when an assertion
        ' failed.
        If Form IsNot Nothing Then Form.Dispose()
        Form = Nothing
    End Sub

    Protected Shared Sub Tran(ByVal iBran As Integer, ByVal sType As String, ByVal sNo As String, ByVal dDate As Date, ByVal iItem As Integer, ByVal iLoca As Integer, ByVal dQty As Decimal, ByVal iSign As Integer, ByVal dAmnt As Decimal)
        TestDatabase.Sql("insert into ictran (brancode,vochtype,vochno,vochdate,tranno,itemcode,locacode,qty,drcrsign,costamnt,stcktran) values (@p0,@p1,@p2,@p3,1,@p4,@p5,@p6,@p7,@p8,1)",
            iBran, sType, sNo, dDate, iItem, iLoca, dQty, iSign, dAmnt)
    End Sub

    ''' <summary>
    ''' Show plus DoEvents lets the form's load handling run before the test reads its controls.
    ''' </summary>
    Protected Sub Open()
        Form = New ICViewLdgr
        Form.Show()
        Application.DoEvents()
    End Sub

    Protected Function ShowItem(ByVal sCode As String) As List(Of String)
        Form.itemcdfm.Text = sCode
        ' Returns the texts of any message boxes that Show raised, so an empty list means it ran
        ' without one.
        Return Answering(Sub() Form.cmdShowReport.PerformClick())
    End Function

    Protected Function Column(ByVal sName As String) As List(Of String)
        Return Form.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells(sName).Value.ToString()).ToList()
    End Function

    Protected Shared Sub WaitFor(ByVal bDone As Func(Of Boolean))
        ' Up to 100 tries with 20 ms sleeps, about two seconds in all, then it returns whether or
        ' not bDone became true.
        For i = 1 To 100
            Application.DoEvents()
            If bDone() Then Exit Sub
            Threading.Thread.Sleep(20)
        Next
    End Sub

    ''' <summary>
    ''' Runs a job and hands each modal window that it opens to answer, or without one closes its
    ''' message boxes with OK. Returns the texts of the message boxes.
    ''' </summary>
    Protected Shared Function Answering(ByVal job As Action, Optional ByVal answer As Action(Of Form) = Nothing) As List(Of String)
        Dim texts As New List(Of String)
        Dim seen As New List(Of Form)
        ' The job blocks inside the modal loop of its dialogs; that loop still pumps messages, so
        ' this timer's ticks run and can find and answer the dialogs from within.
        Dim oTimer As New Timer With {.Interval = 50}
        AddHandler oTimer.Tick,
            Sub()
                For Each oForm As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    ' seen keeps each window from being handled twice on later ticks while it is
                    ' closing.
                    If oForm.Modal AndAlso oForm.Visible AndAlso Not seen.Contains(oForm) Then
                        seen.Add(oForm)
                        ' A form with a private msgbox_text field is taken as a message box, and
                        ' its text is recorded in the order the boxes appear.
                        Dim oText = oForm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                        If oText IsNot Nothing Then texts.Add(oText.GetValue(oForm))
                        If answer IsNot Nothing Then
                            answer(oForm)
                        ElseIf oText IsNot Nothing Then
                            oForm.DialogResult = DialogResult.OK
                        End If
                    End If
                Next
            End Sub
        oTimer.Start()
        Try
            job()
        Finally
            ' Stopped in Finally, so the timer can't go on answering windows of a later test if
            ' the job throws.
            oTimer.Stop()
        End Try
        Return texts
    End Function
End Class
