' Shows a stock ledger for one inventory item over a chosen date range, branches and locations,
' and can rewrite stored transaction costs while doing so. The Load handler fills the branch and
' location lists and restores the last used dates. The Show, navigation and recalc handlers each
' settle an item code in itemcdfm and then call ShowLedger. ShowLedger queries opening, receipt
' and issue rows, walks them in date order keeping a running weighted-average rate, and binds the
' result to the grid. It reads the shared mdatefm, mdateto, sbranlist and MLocaList, so the Show
' handler must set these first; ConvertToHtmlFile turns the grid into HTML for the preview dialog
' and the Excel export.
Imports System.IO
Imports System.Text

Public Class ICViewLdgr

    ''' <summary>
    ''' Reset to Nothing or VariantType.Empty before a ledger or recalc run, and tested for a
    ''' positive value in RefrPrnt and cmdRecalc_Click.
    ''' </summary>
    Dim misErrors As VariantType
    ''' <summary>
    ''' Single SQL buffer shared by every method here that builds a query; each overwrites it from
    ''' scratch, and the update loops overwrite it again per row, so its value means something only
    ''' right after it is built.
    ''' </summary>
    Dim mQuery As String
    Dim TmpQuery As String
    ''' <summary>
    ''' Text returned by exec_sql; a non-blank value is treated as a failed update and ends the
    ''' valuation loop.
    ''' </summary>
    Dim mErrMessage As String
    ''' <summary>
    ''' Permission flags read from sAccess in the Load handler; a "1" at the flag's character
    ''' position grants it.
    ''' </summary>
    Dim AlowAdd As Boolean
    Dim AlowEdt As Boolean
    Dim AlowDel As Boolean
    Dim AlowPrnt As Boolean
    ''' <summary>
    ''' Ledger rows bound to DataGridView1; ShowLedger replaces it on each run and writes the
    ''' computed rate and balance columns into its rows before binding.
    ''' </summary>
    Dim dtTable As System.Data.DataTable
    ''' <summary>
    ''' Item code being revalued in the current pass of cmdRecalc_Click; it is also copied into
    ''' itemcdfm, so the closing ShowLedger call shows the last item processed.
    ''' </summary>
    Private mitemcode As Integer = 0
    Private AlowExport As Boolean
    Private AlowEmail As Boolean
    ''' <summary>
    ''' Comma-joined location codes from the checked entries of localist, built in
    ''' cmdShowReport_Click; when it is empty, ShowLedger adds no location filter.
    ''' </summary>
    Private MLocaList As String = ""

    ''' <summary>
    ''' Turns Enter into Tab for text boxes, combo boxes and date pickers so the user can move
    ''' through the filter fields with Enter, e.g. Enter in itemcdfm sends {tab} and focus moves on;
    ''' returning True keeps the Enter from reaching the control. Other keys and other control types
    ''' fall through to the base handling.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' The key comes from the message's WParam, which holds the virtual-key code without
        ' modifier bits, so Shift+Enter matches as well.
        Select Case msg.WParam.ToInt32()
            Case Keys.Enter
                ' The control type is matched on its upper-cased class name, so a control derived
                ' from one of these types has a different name and is not matched.
                Dim CtrlType As String = Me.ActiveControl.GetType().Name.Trim().ToUpper()
                Select Case CtrlType
                    Case "TextBox".ToUpper
                        SendKeys.Send("{tab}")
                        Return True
                    Case "ComboBox".ToUpper
                        SendKeys.Send("{tab}")
                        Return True
                    Case "DateTimePicker".ToUpper
                        SendKeys.Send("{tab}")
                        Return True
                End Select
            Case Else
        End Select
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    ''' <summary>
    ''' Prepares the form: window title with the assembly file version, access flags, the last used
    ''' date range, the branch and location lists, and, when an item code was handed over through
    ''' sLinkDoc, an immediate ledger.
    ''' </summary>
    Private Sub ICViewLdgr_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim dtloca As DataTable
        Dim result As Object
        Dim mVerion As String = ""
        Dim dtBrnch As DataTable
        Dim mDll As String
        Dim i, j As Integer

        ' The version is read from the DLL named after this assembly in sComponentPath; if that
        ' file is absent mVerion stays empty and the title ends with "Ver. ".
        mDll = Me.GetType().Assembly.GetName().Name
        mDll = mDll & ".dll"
        If File.Exists(sComponentPath + "\" & mDll) Then
            result = System.Diagnostics.FileVersionInfo.GetVersionInfo(sComponentPath + "\" & mDll)
            mVerion = result.FileVersion.ToString()
        End If
        Me.Text = sMenudesc & " @ " & sCompName & " (" & sUserId & ") Ver. " & mVerion

        ' Each flag is one character of sAccess, e.g. "1011" grants add, delete and print but not
        ' edit; Mid returns an empty string past the end, so a short sAccess leaves the later
        ' flags False.
        AlowAdd = Mid(sAccess, 1, 1) = "1"
        AlowEdt = Mid(sAccess, 2, 1) = "1"
        AlowDel = Mid(sAccess, 3, 1) = "1"
        AlowPrnt = Mid(sAccess, 4, 1) = "1"
        AlowExport = Mid(sAccess, 6, 1) = "1"
        AlowEmail = Mid(sAccess, 7, 1) = "1"
        cmdPrvw.Visible = AlowPrnt

        ' Restores the range saved by cmdShowReport_Click; On Error Resume Next lets a missing
        ' file or text that does not convert leave mdatefm and mdateto unchanged instead of
        ' stopping the load.
        On Error Resume Next
        If File.Exists(sStartupPath & "\parameters\datefm.txt") = True Then
            mdatefm = File.ReadAllText(sStartupPath & "\parameters\datefm.txt")
        End If
        If File.Exists(sStartupPath & "\parameters\dateto.txt") = True Then
            mdateto = File.ReadAllText(sStartupPath & "\parameters\dateto.txt")
        End If
        On Error GoTo 0

        ' The pickers take whatever mdatefm and mdateto hold after the restore, whether read from
        ' the files or left from earlier use.
        datefm.Value = mdatefm
        dateto.Value = mdateto

        BranchList.Enabled = True
        BranchList.Items.Clear()
        ' Branches come from the shared dtbranches table; the user's own branch (sBranCode) starts
        ' checked, so a report can run without touching the list.
        dtBrnch = dtbranches
        For i = 0 To dtBrnch.Rows.Count - 1
            BranchList.Items.Add(dtBrnch.Rows(i).Item("brancode") & " - " & dtBrnch.Rows(i).Item("brandesc"))
            '-------------------- DEFAULT BRANCH BASED ON USER
            If dtBrnch.Rows(i).Item("brancode") = sBranCode Then BranchList.SetItemCheckState(i, CheckState.Checked)
        Next
        ' With a single branch the list and its buttons are hidden, but any entry checked above
        ' still feeds sbranlist when the report runs.
        BranchList.Visible = IIf(snoofbranches > 1, True, False)
        BranAll.Visible = IIf(snoofbranches > 1, True, False)
        BranDefault.Visible = IIf(snoofbranches > 1, True, False)

        localist.Enabled = True
        localist.Items.Clear()
        ' Cancelled locations are excluded; no entry starts checked, which leaves MLocaList empty
        ' and the report unfiltered by location.
        mQuery = "select locacode,locadesc from icloca where isnull(iscancel,0)<=0 order by locacode "
        dtloca = getdata(dsnCompType, dsnCompStr, mQuery)
        For j = 0 To dtloca.Rows.Count - 1
            localist.Items.Add(dtloca.Rows(j).Item("locacode") & " - " & dtloca.Rows(j).Item("locadesc"))
        Next
        ' Recalculation is offered to user types S and A.
        cmdRecalc.Visible = IIf(sUserType = "S" Or sUserType = "A", True, False)
        ' An item code handed over through sLinkDoc fills the box; a positive code then shows its
        ' ledger at once, using the restored dates, whatever sbranlist already holds, and no
        ' location filter, since MLocaList is still empty.
        If Len(Trim(sLinkDoc)) <> 0 Then
            itemcdfm.Text = sLinkDoc
        End If
        If Val(itemcdfm.Text) > 0 Then
            mdatefm = datefm.Value
            mdateto = dateto.Value
            misErrors = Nothing
            ShowLedger()
        End If
    End Sub
    ''' <summary>
    ''' Opens the item lookup through HelpShow, seeded with the current text, then shows the chosen
    ''' item's description from the first row of GetItems; a null description or an empty result
    ''' leaves the description blank.
    ''' </summary>
    Private Sub h_itemcdfm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles h_itemcdfm.Click
        Dim dtItem As DataTable

        itemcdfm.Text = HelpShow("itemcode", Me.Name, itemcdfm.Text, "itemcode", sBranCode, "")
        itemcdfm_desc.Text = ""
        dtItem = GetItems(itemcdfm.Text)
        If dtItem.Rows.Count > 0 Then
            If IsDBNull(dtItem.Rows(0).Item("itemdesc")) Then
            Else
                itemcdfm_desc.Text = Trim(dtItem.Rows(0).Item("itemdesc"))
            End If
        End If
        itemcdfm.Focus()
    End Sub
    ''' <summary>
    ''' F2 in the item box runs the same lookup as the help button.
    ''' </summary>
    Private Sub itemcdfm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles itemcdfm.KeyDown
        Dim dtItem As DataTable

        If e.KeyCode = Keys.F2 Then
            itemcdfm.Text = HelpShow("itemcode", Me.Name, itemcdfm.Text, "itemcode", sBranCode, "")
            itemcdfm_desc.Text = ""
            dtItem = GetItems(itemcdfm.Text)
            If dtItem.Rows.Count > 0 Then
                If IsDBNull(dtItem.Rows(0).Item("itemdesc")) Then
                Else
                    itemcdfm_desc.Text = Trim(dtItem.Rows(0).Item("itemdesc"))
                End If
            End If
            itemcdfm.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Validates the filters, builds sbranlist and MLocaList from the checked lists, settles on an
    ''' item code and its description, and then calls ShowLedger; each failed check exits before the
    ''' grid changes.
    ''' </summary>
    Private Sub cmdShowReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdShowReport.Click
        Dim dsplist As Object
        Dim dsplocalist As Object

        mdatefm = datefm.Value
        mdateto = dateto.Value

        ' The chosen dates are saved in sDtQuery format for the next Load; a failed write is
        ' ignored.
        On Error Resume Next
        File.WriteAllText(sStartupPath & "\parameters\datefm.txt", Format$(mdatefm, sDtQuery))
        File.WriteAllText(sStartupPath & "\parameters\dateto.txt", Format$(mdateto, sDtQuery))
        On Error GoTo 0

        ' When sReportLimitDays is set, a start date too far back is rejected: with limit 90 and a
        ' start 100 days ago, DateDiff gives 100, plus one is 101, over 90, so the start becomes
        ' today minus 90 days and the end 30 days after that. The pickers are updated and nothing
        ' is shown until the user clicks again.
        If sReportLimitDays <> 0 Then
            Dim RepDateDiff As Integer = 0

            RepDateDiff = DateDiff(DateInterval.Day, mdatefm, Now())
            RepDateDiff = RepDateDiff + 1
            If RepDateDiff > sReportLimitDays Then
                mdatefm = Now.AddDays(sReportLimitDays * -1)
                mdateto = mdatefm.AddDays(30)
                MsgBox("Please dont use date beyond { " & Format(mdatefm, sDtFormatMMM) & " } ")
                datefm.Value = mdatefm
                dateto.Value = mdateto
                Exit Sub
            End If
        End If

        ' sbranlist is a shared value that ShowLedger and the navigation buttons also read. Each
        ' checked entry contributes the first character of its text, so "1 - Main" and "2 - North"
        ' give "1,2", which goes unquoted into brancode in(...).
        sbranlist = ""
        For Each dsplist In BranchList.CheckedItems
            If Len(Trim(sbranlist)) <> 0 Then sbranlist += ","
            sbranlist += Microsoft.VisualBasic.Left(UCase(dsplist.ToString), 1)
        Next
        ' With no branch checked the method stops here, before any query.
        If Not Len(Trim(sbranlist)) > 0 Then
            MsgBox("Invalid Branch Selection!")
            Exit Sub
        End If

        ' Each checked location keeps its upper-cased text before the first hyphen, e.g. "w1 -
        ' Store" becomes "W1 " with its trailing space, because the inner loop exits after the
        ' first piece; entries are joined with commas.
        MLocaList = ""
        For Each dsplocalist In localist.CheckedItems
            If Len(Trim(MLocaList)) <> 0 Then MLocaList &= ","
            Dim title As String = UCase(dsplocalist.ToString)

            Dim sSeparator As String() = New String(0) {"-"}
            Dim result As String() = title.Split(sSeparator, StringSplitOptions.RemoveEmptyEntries)

            For Each s As String In result
                MLocaList &= s
                Exit For
            Next
        Next

        misErrors = Nothing

        ' With no positive item code, the lowest code that has non-cancelled stock transactions in
        ' the chosen branches is used. When there is none, MIN returns a single NULL row, the box
        ' is cleared, and the description lookup below searches for code 0.
        If Val(itemcdfm.Text) <= 0 Then
            mQuery = "Select min(itemcode) as itemcode "
            mQuery = mQuery & "from ictran" & sYearTag & " "
            mQuery = mQuery & "where (iscancel is null or iscancel<=0) and stcktran>=1 "
            If Val(itemcdfm.Text) <> 0 Then mQuery = mQuery & "and itemcode=" & Val(itemcdfm.Text) & " "
            If Len(Trim(sbranlist)) > 0 Then
                mQuery = mQuery & "and brancode in(" & sbranlist & ") "
            End If
            Dim dtgetMini As DataTable = getdata(dsnCompType, dsnCompStr, mQuery)
            If dtgetMini.Rows.Count < 1 Then Exit Sub
            itemcdfm.Text = IIf(IsDBNull(dtgetMini.Rows(0).Item("itemcode")), "", dtgetMini.Rows(0).Item("itemcode"))
        End If

        ' The item must exist, not cancelled, in icitems; otherwise the method exits without
        ' refreshing the grid.
        mQuery = "Select itemcode,itemdesc from icitems" & sYearTag & " "
        mQuery = mQuery & "where (iscancel is null or iscancel<=0) "
        mQuery = mQuery & "and itemcode=" & Val(itemcdfm.Text) & " "
        Dim dtgetItemDesc As DataTable = getdata(dsnCompType, dsnCompStr, mQuery)
        If dtgetItemDesc.Rows.Count < 1 Then Exit Sub
        itemcdfm_desc.Text = IIf(IsDBNull(dtgetItemDesc.Rows(0).Item("itemdesc")), "", dtgetItemDesc.Rows(0).Item("itemdesc"))

        ShowLedger()
    End Sub
    ''' <summary>
    ''' Builds the ledger for the item in itemcdfm over mdatefm to mdateto, filtered by sbranlist
    ''' and MLocaList, and computes per-row rates and running balances at a weighted-average cost.
    ''' For voucher types whose addoctype.iccalc is positive, a row whose rate differs from the
    ''' running average is repriced and written back to ictran, so showing a ledger can change
    ''' stored costs.
    ''' </summary>
    Private Sub ShowLedger()
        Dim vItemCode As Integer
        Dim CalcBalAmnt As Double
        Dim CalcBalQty As Double
        Dim CalcDrQty As Double
        Dim CalcDrAmnt As Double
        Dim CalcCrQty As Double
        Dim CalcCrAmnt As Double
        Dim Tbalrate As Double
        Dim TransIcCalc As Integer
        Dim DrCostRate As Double
        Dim CrCostRate As Double
        Dim Tranno As Integer

        Me.Cursor = Cursors.AppStarting
        ' DrRate, CrRate and BalRate are padded as numeric literals with four decimals so the
        ' returned table already has rate columns that the loop below can fill.
        mQuery = "select dt.itemcode,dt.vochdate,x.seqno,dt.brancode,dt.vochtype,dt.vochno,dt.tranno,dt.locacode,dt.locadesc,"
        mQuery = mQuery & "isnull(dt.drqty,0) as DrQty,000000000.0000 as DrRate,isnull(dt.dramnt,0) as DrAmnt,"
        mQuery = mQuery & "isnull(dt.crqty,0) as CrQty,000000000.0000 as CrRate,isnull(dt.cramnt,0) as CrAmnt,"
        mQuery = mQuery & "isnull(dt.balqty,0) as BalQty,000000000.0000 as BalRate,isnull(dt.balamnt,0) as BalAmnt,x.iccalc "
        mQuery = mQuery & "from ("

        '   ---                                OPENING BALANCE
        mQuery = mQuery & "select a.itemcode,a.brancode,a.tranno,a.locacode,c.locadesc,"
        ' Opening rows carry the start date as their voucher date, so they sort at that date and
        ' then by the OP type's seqno among that day's rows.
        mQuery = mQuery & "'" & Format(mdatefm, sDtQuery) & "' as vochdate,'OP' as vochtype,'OPENING' as vochno,"
        mQuery = mQuery & "sum(abs(isnull(a.qty,0))*a.drcrsign) as drqty,"
        mQuery = mQuery & "sum(abs(isnull(a.costamnt,0))*a.drcrsign) as dramnt,"
        mQuery = mQuery & "0.0000 as crqty,0.0000 as cramnt,"
        mQuery = mQuery & "0.0000 as balqty,0.0000 as balamnt "
        mQuery = mQuery & "from ((ictran" & sYearTag & " a "
        mQuery = mQuery & "left join icitems" & sYearTag & " b on b.itemcode=a.itemcode) "
        mQuery = mQuery & "left join icloca" & sYearTag & " c on c.brancode=a.brancode and c.locacode=a.locacode) "
        mQuery = mQuery & "where (a.iscancel is null or a.iscancel<=0) and isnull(a.stcktran,0)=1 "
        mQuery = mQuery & "and ( a.vochtype='OP' or a.vochdate<'" & Format(mdatefm, sDtQuery) & "' ) "
        mQuery = mQuery & "and a.itemcode=" & Val(itemcdfm.Text) & " "
        If Len(Trim(sbranlist)) > 0 Then
            mQuery = mQuery & "and a.brancode in(" & sbranlist & ") "
        End If
        If Len(Trim(MLocaList)) > 0 Then
            mQuery = mQuery & "and a.locacode in(" & MLocaList & ") "
        End If
        mQuery = mQuery & "group by a.itemcode,a.brancode,a.tranno,a.locacode,c.locadesc "

        ' Receipts: rows with drcrsign 1 inside the range, excluding OP, which the opening part
        ' already holds; quantity and cost go to the In columns as absolute values.
        mQuery = mQuery & "union all "
        '   ---                                RECIEPT TRANSACTIONS
        mQuery = mQuery & "select a.itemcode,a.brancode,a.tranno,a.locacode,c.locadesc,"
        mQuery = mQuery & "a.vochdate,a.vochtype,a.vochno,"
        mQuery = mQuery & "(abs(isnull(a.qty,0))),"
        mQuery = mQuery & "(abs(isnull(a.costamnt,0))),"
        mQuery = mQuery & "0,0,0,0 "
        mQuery = mQuery & "from ((ictran" & sYearTag & " a "
        mQuery = mQuery & "left join icitems" & sYearTag & " b on b.itemcode=a.itemcode) "
        mQuery = mQuery & "left join icloca" & sYearTag & " c on c.brancode=a.brancode and c.locacode=a.locacode) "
        mQuery = mQuery & "where (a.iscancel is null or a.iscancel<=0) and isnull(a.stcktran,0)=1 and a.drcrsign=1 "
        mQuery = mQuery & "and a.itemcode=" & Val(itemcdfm.Text) & " "
        mQuery = mQuery & "and a.vochdate between '" & Format(mdatefm, sDtQuery) & "' and '" & Format(mdateto, sDtQuery) & "' "
        mQuery = mQuery & "and a.vochtype<>'OP' "

        If Len(Trim(sbranlist)) > 0 Then
            mQuery = mQuery & "and a.brancode in(" & sbranlist & ") "
        End If
        If Len(Trim(MLocaList)) > 0 Then
            mQuery = mQuery & "and a.locacode in(" & MLocaList & ") "
        End If
        ' Issues: rows with drcrsign -1 inside the range, placed in the Out columns as absolute
        ' values.
        mQuery = mQuery & "union all "

        '   ---                                ISSUE TRANSACTIONS
        mQuery = mQuery & "select a.itemcode,a.brancode,a.tranno,a.locacode,c.locadesc,"
        mQuery = mQuery & "a.vochdate,a.vochtype,a.vochno,0,0,"
        mQuery = mQuery & "(abs(isnull(a.qty,0))),"
        mQuery = mQuery & "(abs(isnull(a.costamnt,0))),"
        mQuery = mQuery & "0,0 "
        mQuery = mQuery & "from ((ictran" & sYearTag & " a "
        mQuery = mQuery & "left join icitems" & sYearTag & " b on b.itemcode=a.itemcode) "
        mQuery = mQuery & "left join icloca" & sYearTag & " c on c.brancode=a.brancode and c.locacode=a.locacode) "
        mQuery = mQuery & "where (a.iscancel is null or a.iscancel<=0) and isnull(a.stcktran,0)=1 and a.drcrsign=-1 "
        mQuery = mQuery & "and a.itemcode=" & Val(itemcdfm.Text) & " "
        mQuery = mQuery & "and a.vochdate between '" & Format(mdatefm, sDtQuery) & "' and '" & Format(mdateto, sDtQuery) & "' "
        mQuery = mQuery & "and a.vochtype<>'OP' "

        If Len(Trim(sbranlist)) > 0 Then
            mQuery = mQuery & "and a.brancode in(" & sbranlist & ") "
        End If
        If Len(Trim(MLocaList)) > 0 Then
            mQuery = mQuery & "and a.locacode in(" & MLocaList & ") "
        End If
        mQuery = mQuery & ") dt "
        ' addoctype supplies seqno, which orders vouchers within a day, and iccalc, which decides
        ' whether a row may be repriced; a voucher type missing from addoctype gets null for both,
        ' and the loop reads a null iccalc as 0.
        mQuery = mQuery & "left join addoctype x on x.vochtype=dt.vochtype "
        mQuery = mQuery & "order by dt.itemcode,dt.vochdate,x.seqno,dt.brancode,dt.vochtype,dt.vochno,dt.tranno "

        ' Totals and the running balance restart on each run; Tbalrate starts at 0 and is the rate
        ' each repriceable row is compared with.
        dtTable = getdata(dsnCompType, dsnCompStr, mQuery)
        ttrdr.Text = 0
        ttrcr.Text = 0
        ' The item code is read once from the box and used in every update statement of this run.
        vItemCode = Val(itemcdfm.Text)
        CalcBalQty = 0
        CalcBalAmnt = 0
        Tbalrate = 0
        ' Worked case: an opening row of 10 units worth 100, of a type without iccalc, sets the
        ' balance to 10 and 100 and Tbalrate to 10. A following issue of 4 valued 48 has
        ' CrCostRate 12; if its type has iccalc above 0, 12 differs from 10, so the amount becomes
        ' 4 × 10 = 40 at rate 10, ictran is updated, and the balance becomes 6 units worth 60 at
        ' rate 10.
        For Each dstRow As Data.DataRow In dtTable.Rows
            Tranno = IIf(IsDBNull(dstRow.Item("Tranno")), 0, Val(dstRow.Item("Tranno")))

            TransIcCalc = IIf(IsDBNull(dstRow.Item("iccalc")), 0, Val(dstRow.Item("iccalc")))
            CalcDrQty = IIf(IsDBNull(dstRow.Item("DrQty")), 0, Val(dstRow.Item("DrQty")))
            CalcCrQty = IIf(IsDBNull(dstRow.Item("CrQty")), 0, Val(dstRow.Item("CrQty")))
            CalcDrAmnt = IIf(IsDBNull(dstRow.Item("DrAmnt")), 0, Val(dstRow.Item("DrAmnt")))
            CalcCrAmnt = IIf(IsDBNull(dstRow.Item("CrAmnt")), 0, Val(dstRow.Item("CrAmnt")))

            ' Each rate is amount over quantity through calcDiv, rounded to four places, and is
            ' compared with the running rate left by the previous row.
            DrCostRate = Math.Round(calcDiv(CalcDrAmnt, CalcDrQty), 4)
            CrCostRate = Math.Round(calcDiv(CalcCrAmnt, CalcCrQty), 4)
            ' A row is repriced only when its type has iccalc above 0, its quantity on that side
            ' is non-zero, and its rate differs from the running rate.
            If TransIcCalc > 0 And Not CalcDrQty = 0 And Not DrCostRate = Tbalrate Then
                CalcDrAmnt = Math.Round(CalcDrQty * Tbalrate, 4)
                DrCostRate = Math.Round(calcDiv(CalcDrAmnt, CalcDrQty), 4)

                ' The stored cost is rounded to two places (2% is an Integer literal) while the
                ' in-memory amount keeps four, so the balance shown can differ slightly from one
                ' recomputed from the table. The row is matched by item, voucher type, voucher
                ' number and tranno, with quotes in the text doubled.
                mQuery = "update ictran" & sYearTag & " set costamnt=" & Math.Round(CalcDrAmnt, 2%) & ","
                mQuery = mQuery & "costrate=" & DrCostRate & ",calccost=1,costdate='" & Format(Now, sDtQuery) & "' where "
                mQuery = mQuery & "itemcode=" & vItemCode & " and vochtype='" & Replace(dstRow.Item("vochtype").ToString(), "'", "''") & "' and vochno='" & Replace(dstRow.Item("vochno").ToString(), "'", "''") & "' and "
                mQuery = mQuery & "tranno=" & Tranno & " "
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                ' A non-blank message from exec_sql stops the run at this row and shows the
                ' failing SQL; the grid is not rebound.
                If Len(Trim(mErrMessage)) > 0 Then
                    Me.Cursor = Cursors.Default
                    MsgBox(mErrMessage & " - " & mQuery)
                    Exit Sub
                End If
            End If
            ' Same repricing for the issue side, again against the running rate from before this
            ' row.
            If TransIcCalc > 0 And Not CalcCrQty = 0 And Not CrCostRate = Tbalrate Then
                CalcCrAmnt = Math.Round(CalcCrQty * Tbalrate, 4)
                CrCostRate = Math.Round(calcDiv(CalcCrAmnt, CalcCrQty), 4)

                mQuery = "update ictran" & sYearTag & " set costamnt=" & Math.Round(CalcCrAmnt, 2%) & ","
                mQuery = mQuery & "costrate=" & CrCostRate & ",calccost=1,costdate='" & Format(Now, sDtQuery) & "' where "
                mQuery = mQuery & "itemcode=" & vItemCode & " and vochtype='" & Replace(dstRow.Item("vochtype").ToString(), "'", "''") & "' and vochno='" & Replace(dstRow.Item("vochno").ToString(), "'", "''") & "' and "
                mQuery = mQuery & "tranno=" & Tranno & " "
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Len(Trim(mErrMessage)) > 0 Then
                    Me.Cursor = Cursors.Default
                    MsgBox(mErrMessage & " - " & mQuery)
                    Exit Sub
                End If
            End If
            ' The balance runs across all branches and locations in the result, in the query's
            ' sort order, and uses the repriced amounts; the next row's Tbalrate is the new
            ' balance amount over the balance quantity.
            CalcBalQty = CalcBalQty + CalcDrQty - CalcCrQty
            CalcBalAmnt = CalcBalAmnt + CalcDrAmnt - CalcCrAmnt
            Tbalrate = Math.Round(calcDiv(CalcBalAmnt, CalcBalQty), 4)
            ' ttrdr and ttrcr keep running In and Out quantity totals as text; the opening row's
            ' net quantity counts as In.
            ttrdr.Text = Val(ttrdr.Text) + CalcDrQty
            ttrcr.Text = Val(ttrcr.Text) + CalcCrQty

            ' These names differ in case from the query aliases (DrRate, BalQty); DataTable column
            ' lookup by name ignores case.
            dstRow.Item("drrate") = DrCostRate
            dstRow.Item("crrate") = CrCostRate
            dstRow.Item("balqty") = CalcBalQty
            dstRow.Item("balamnt") = CalcBalAmnt
            dstRow.Item("balrate") = Tbalrate
        Next
        ' AcceptChanges clears the modified state of the rows edited above, so the computed values
        ' stand as the table's current data.
        dtTable.AcceptChanges()
        ' The grid columns take their names from the query aliases; the name lookups below also
        ' ignore case, e.g. "drqty" finds DrQty.
        DataGridView1.DataSource = dtTable.DefaultView
        With DataGridView1
            .ReadOnly = True ' Setting Read ONLY
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToResizeColumns = True
            .ColumnHeadersVisible = True
            .DefaultCellStyle.WrapMode = DataGridViewTriState.True
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .MultiSelect = True
        End With
        ' The right alignment set here also marks numeric columns for ConvertToHtmlFile, which
        ' right-aligns cells by checking this style.
        With DataGridView1
            .Columns("itemcode").Visible = False
            .Columns("vochdate").Width = 75
            .Columns("brancode").Width = 35
            .Columns("brancode").HeaderText = "Branch"
            .Columns("vochtype").Width = 35
            .Columns("vochtype").HeaderText = "Type"
            .Columns("vochno").Width = 65
            .Columns("tranno").Width = 45
            .Columns("locacode").Visible = False
            .Columns("locadesc").Width = 125
            .Columns("locadesc").HeaderText = "Location"
            .Columns("seqno").Visible = False
            .Columns("iccalc").Visible = False
            .Columns("drqty").Width = 65
            .Columns("dramnt").Width = 65
            .Columns("crqty").Width = 65
            .Columns("cramnt").Width = 65
            .Columns("balqty").Width = 65
            .Columns("balamnt").Width = 65


            .Columns("drqty").HeaderText = "In-Qty"
            .Columns("dramnt").HeaderText = "In-Value"
            .Columns("drrate").HeaderText = "In-@Rate"
            .Columns("crqty").HeaderText = "Out-Qty"
            .Columns("cramnt").HeaderText = "Out-Value"
            .Columns("crrate").HeaderText = "Out-@Rate"
            .Columns("balqty").HeaderText = "Bal-Qty"
            .Columns("balamnt").HeaderText = "Bal-Value"
            .Columns("balrate").HeaderText = "Bal-@Rate"

            .Columns("drqty").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns("dramnt").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns("drrate").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns("crqty").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns("cramnt").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns("crrate").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns("balqty").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns("balamnt").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns("balrate").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        End With
        ' Closing quantity is total In minus total Out, e.g. 10 in and 4 out gives 6; since the
        ' opening net is part of the In total, this equals the final running balance quantity.
        tclose.Text = Val(ttrdr.Text) - Val(ttrcr.Text)

        Me.Cursor = Cursors.Default
        ' Preview is enabled only when the grid has rows; whether the button is visible at all
        ' depends on AlowPrnt.
        If DataGridView1.Rows.Count > 0 Then
            cmdPrvw.Enabled = True
        Else
            cmdPrvw.Enabled = False
        End If

        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Steps to the next lower item code that has non-cancelled stock transactions in the current
    ''' sbranlist, refreshes its description and shows its ledger with the existing dates and
    ''' location filter. With no lower code, MAX yields NULL, the box is cleared, and ShowLedger
    ''' runs for code 0. The date-limit check of cmdShowReport_Click is not repeated.
    ''' </summary>
    Private Sub BBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BBack.Click
        Dim dtgetMaxi As DataTable
        Dim dtgetItemDesc As DataTable

        mQuery = "Select max(itemcode) as itemcode "
        mQuery = mQuery & "from ictran" & sYearTag & " "
        mQuery = mQuery & "where (iscancel is null or iscancel<=0) and stcktran>=1 "
        mQuery = mQuery & "and itemcode<" & Val(itemcdfm.Text) & " "
        If Len(Trim(sbranlist)) > 0 Then
            mQuery = mQuery & "and brancode in(" & sbranlist & ") "
        End If
        dtgetMaxi = getdata(dsnCompType, dsnCompStr, mQuery)
        If dtgetMaxi.Rows.Count >= 1 Then _
           itemcdfm.Text = IIf(IsDBNull(dtgetMaxi.Rows(0).Item("itemcode")), "", dtgetMaxi.Rows(0).Item("itemcode"))

        mQuery = "Select itemcode,itemdesc from icitems" & sYearTag & " "
        mQuery = mQuery & "where (iscancel is null or iscancel<=0) "
        mQuery = mQuery & "and itemcode=" & Val(itemcdfm.Text) & " "
        dtgetItemDesc = getdata(dsnCompType, dsnCompStr, mQuery)
        If dtgetItemDesc.Rows.Count >= 1 Then _
           itemcdfm_desc.Text = IIf(IsDBNull(dtgetItemDesc.Rows(0).Item("itemdesc")), "", dtgetItemDesc.Rows(0).Item("itemdesc"))

        ShowLedger()
    End Sub
    ''' <summary>
    ''' Mirror of BBack_Click: takes the smallest code above the current one, under the same
    ''' filters.
    ''' </summary>
    Private Sub BForward_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BForward.Click
        Dim dtgetMini As DataTable
        Dim dtgetItemDesc As DataTable

        mQuery = "Select min(itemcode) as itemcode "
        mQuery = mQuery & "from ictran" & sYearTag & " "
        mQuery = mQuery & "where (iscancel is null or iscancel<=0) and stcktran>=1 "
        mQuery = mQuery & "and itemcode>" & Val(itemcdfm.Text) & " "
        If Len(Trim(sbranlist)) > 0 Then
            mQuery = mQuery & "and brancode in(" & sbranlist & ") "
        End If
        dtgetMini = getdata(dsnCompType, dsnCompStr, mQuery)
        If dtgetMini.Rows.Count >= 1 Then _
           itemcdfm.Text = IIf(IsDBNull(dtgetMini.Rows(0).Item("itemcode")), "", dtgetMini.Rows(0).Item("itemcode"))

        mQuery = "Select itemcode,itemdesc from icitems" & sYearTag & " "
        mQuery = mQuery & "where (iscancel is null or iscancel<=0) "
        mQuery = mQuery & "and itemcode=" & Val(itemcdfm.Text) & " "
        dtgetItemDesc = getdata(dsnCompType, dsnCompStr, mQuery)
        If dtgetItemDesc.Rows.Count >= 1 Then _
           itemcdfm_desc.Text = IIf(IsDBNull(dtgetItemDesc.Rows(0).Item("itemdesc")), "", dtgetItemDesc.Rows(0).Item("itemdesc"))

        ShowLedger()
    End Sub
    ''' <summary>
    ''' Takes the lowest non-cancelled code from icitems rather than ictran, so unlike the other
    ''' buttons it ignores the branch selection and can land on an item with no transactions.
    ''' </summary>
    Private Sub BFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BFirst.Click
        Dim dtgetMini As DataTable
        Dim dtgetItemDesc As DataTable

        mQuery = "Select min(itemcode) as itemcode from icitems" & sYearTag & " "
        mQuery = mQuery & "where (iscancel is null or iscancel<=0) "
        dtgetMini = getdata(dsnCompType, dsnCompStr, mQuery)
        If dtgetMini.Rows.Count >= 1 Then _
           itemcdfm.Text = IIf(IsDBNull(dtgetMini.Rows(0).Item("itemcode")), "", dtgetMini.Rows(0).Item("itemcode"))

        mQuery = "Select itemcode,itemdesc from icitems" & sYearTag & " "
        mQuery = mQuery & "where (iscancel is null or iscancel<=0) "
        mQuery = mQuery & "and itemcode=" & Val(itemcdfm.Text) & " "
        dtgetItemDesc = getdata(dsnCompType, dsnCompStr, mQuery)
        If dtgetItemDesc.Rows.Count >= 1 Then _
           itemcdfm_desc.Text = IIf(IsDBNull(dtgetItemDesc.Rows(0).Item("itemdesc")), "", dtgetItemDesc.Rows(0).Item("itemdesc"))

        ShowLedger()
    End Sub
    ''' <summary>
    ''' Takes the highest item code with stock transactions in the selected branches, whatever the
    ''' current code is.
    ''' </summary>
    Private Sub BLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BLast.Click
        Dim dtgetMaxi As DataTable
        Dim dtgetItemDesc As DataTable

        mQuery = "Select max(itemcode) as itemcode "
        mQuery = mQuery & "from ictran" & sYearTag & " "
        mQuery = mQuery & "where (iscancel is null or iscancel<=0) and stcktran>=1 "
        If Len(Trim(sbranlist)) > 0 Then
            mQuery = mQuery & "and brancode in(" & sbranlist & ") "
        End If
        dtgetMaxi = getdata(dsnCompType, dsnCompStr, mQuery)
        If dtgetMaxi.Rows.Count >= 1 Then _
           itemcdfm.Text = IIf(IsDBNull(dtgetMaxi.Rows(0).Item("itemcode")), "", dtgetMaxi.Rows(0).Item("itemcode"))

        mQuery = "Select itemcode,itemdesc from icitems" & sYearTag & " "
        mQuery = mQuery & "where (iscancel is null or iscancel<=0) "
        mQuery = mQuery & "and itemcode=" & Val(itemcdfm.Text) & " "
        dtgetItemDesc = getdata(dsnCompType, dsnCompStr, mQuery)
        If dtgetItemDesc.Rows.Count >= 1 Then _
           itemcdfm_desc.Text = IIf(IsDBNull(dtgetItemDesc.Rows(0).Item("itemdesc")), "", dtgetItemDesc.Rows(0).Item("itemdesc"))

        ShowLedger()
    End Sub
    ''' <summary>
    ''' Refreshes the description for a typed code; an unknown code leaves the previous description
    ''' in place.
    ''' </summary>
    Private Sub itemcdfm_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles itemcdfm.LostFocus
        Dim dtgetItemDesc As DataTable

        mQuery = "Select itemcode,itemdesc from icitems" & sYearTag & " "
        mQuery = mQuery & "where (iscancel is null or iscancel<=0) "
        mQuery = mQuery & "and itemcode=" & Val(itemcdfm.Text) & " "
        dtgetItemDesc = getdata(dsnCompType, dsnCompStr, mQuery)
        If dtgetItemDesc.Rows.Count < 1 Then Exit Sub
        itemcdfm_desc.Text = IIf(IsDBNull(dtgetItemDesc.Rows(0).Item("itemdesc")), "", dtgetItemDesc.Rows(0).Item("itemdesc"))
    End Sub
    ''' <summary>
    ''' Runs the same lookup on each change of the text, including changes made by the navigation
    ''' buttons and the recalc loop, so each keystroke costs one query.
    ''' </summary>
    Private Sub itemcdfm_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles itemcdfm.TextChanged
        Dim dtgetItemDesc As DataTable

        mQuery = "Select itemcode,itemdesc from icitems" & sYearTag & " "
        mQuery = mQuery & "where (iscancel is null or iscancel<=0) "
        mQuery = mQuery & "and itemcode=" & Val(itemcdfm.Text) & " "
        dtgetItemDesc = getdata(dsnCompType, dsnCompStr, mQuery)
        If dtgetItemDesc.Rows.Count < 1 Then Exit Sub
        itemcdfm_desc.Text = IIf(IsDBNull(dtgetItemDesc.Rows(0).Item("itemdesc")), "", dtgetItemDesc.Rows(0).Item("itemdesc"))
    End Sub
    ''' <summary>
    ''' Opens the source voucher for the double-clicked row through ShowSourceDoc; header clicks
    ''' (row index -1) and rows without a voucher number are ignored. Opening rows carry the vochno
    ''' 'OPENING', so they are passed on too.
    ''' </summary>
    Private Sub DataGridView1_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles DataGridView1.CellDoubleClick
        If DataGridView1.Rows.Count > 0 Then
            If e.RowIndex >= 0 Then
                Dim vType, vNo As String
                Dim vbrancode As Integer
                vbrancode = 0
                vType = ""
                vNo = ""
                With DataGridView1
                    If IsDBNull(.Rows(e.RowIndex).Cells("brancode").Value) Then
                    Else
                        vbrancode = .Rows(e.RowIndex).Cells("brancode").Value
                    End If
                    If IsDBNull(.Rows(e.RowIndex).Cells("vochtype").Value) Then
                    Else
                        vType = .Rows(e.RowIndex).Cells("vochtype").Value
                    End If
                    If IsDBNull(.Rows(e.RowIndex).Cells("vochno").Value) Then
                    Else
                        vNo = .Rows(e.RowIndex).Cells("vochno").Value
                    End If
                End With
                If Len(Trim(vNo)) > 0 Then
                    ShowSourceDoc(vbrancode, vType, vNo)
                End If
            End If
        End If
    End Sub
    Private Sub cmdPrvw_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPrvw.Click
        Call RefrPrnt(1)
    End Sub
    Private Sub cmdPrnt_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Call RefrPrnt(2)
    End Sub
    ''' <summary>
    ''' Renders the grid as HTML and shows it in a modal ShowHTMLRpt, disposing the dialog once it
    ''' closes; an empty grid gets a message instead.
    ''' </summary>
    Private Sub RefrPrnt(ByVal destout As Integer)
        Dim vHTML As String = ""
        Dim objRpt As ShowHTMLRpt

        misErrors = VariantType.Empty

        If misErrors > 0 Then
            Exit Sub
        End If

        Me.Cursor = Cursors.Default

        If DataGridView1.Rows.Count <= 0 Then
            Me.Cursor = Cursors.Default

            MsgBox("Data not exist for selected criteria")
            Exit Sub
        End If
        Me.Cursor = Cursors.Default
        vHTML = ConvertToHtmlFile()
        Me.Cursor = Cursors.Default
        objRpt = New ShowHTMLRpt
        With objRpt
            .WebBrowser1.DocumentText = vHTML
            .ShowDialog()
            .Dispose()
        End With
    End Sub
    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdExt.Click
        Me.Close()
    End Sub
    Private Sub ICViewLdgr_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub itemcdfm_desc_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
    ''' <summary>
    ''' Saves the same HTML used for the preview under a file name the user picks; cancelling the
    ''' dialog writes nothing.
    ''' </summary>
    Private Sub ExportToExcelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportToExcelToolStripMenuItem.Click
        If DataGridView1.Rows.Count <= 0 Then
            MsgBox("No Data Exist to Export!")
            Exit Sub
        End If
        ' Excel opens the report's HTML table saved as an .xls file.
        Dim dlgSave As New SaveFileDialog
        dlgSave.Filter = "Excel Files (*.xls)|*.xls"
        If dlgSave.ShowDialog() = DialogResult.OK Then File.WriteAllText(dlgSave.FileName, ConvertToHtmlFile())
    End Sub
    Private Sub ExitToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem2.Click
        Me.Close()
    End Sub
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Checks every branch; ClearSelected removes only the highlight and does not change check
    ''' states.
    ''' </summary>
    Private Sub BranAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BranAll.Click
        Dim i As Integer

        BranchList.ClearSelected()
        For i = 0 To BranchList.Items.Count - 1
            BranchList.SetItemCheckState(i, CheckState.Checked)
        Next
    End Sub
    ''' <summary>
    ''' Leaves only the user's branch checked by comparing the numeric value of each entry's first
    ''' character with sBranCode, e.g. with sBranCode 2, "2 - North" stays checked and "1 - Main" is
    ''' unchecked.
    ''' </summary>
    Private Sub BranDefault_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BranDefault.Click
        Dim i As Integer

        BranchList.ClearSelected()
        For i = 0 To BranchList.Items.Count - 1
            BranchList.SelectedItem = i
            If Val(Microsoft.VisualBasic.Left(UCase(BranchList.Items(i).ToString), 1)) = sBranCode Then
                BranchList.SetItemCheckState(i, CheckState.Checked)
            Else
                BranchList.SetItemCheckState(i, CheckState.Unchecked)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Revalues stored costs for the items that GetItems returns for the current code, from
    ''' sYearFrom to today, across all branches and locations. It uses the same query shape and
    ''' repricing loop as ShowLedger, without branch or location filters and without showing rows,
    ''' then shows the ledger of the last item processed.
    ''' </summary>
    Private Sub cmdRecalc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRecalc.Click
        Dim dtgetItem As DataTable
        Dim i As Integer
        Dim msg As MsgBoxResult
        Dim CalcBalAmnt As Double
        Dim CalcBalQty As Double
        Dim CalcDrQty As Double
        Dim CalcDrAmnt As Double
        Dim CalcCrQty As Double
        Dim CalcCrAmnt As Double
        Dim Tbalrate As Double
        Dim TransIcCalc As Integer
        Dim DrCostRate As Double
        Dim CrCostRate As Double
        Dim Tranno As Integer

        ' Nothing runs without a positive item code, and the user must confirm before any update.
        If Val(Trim(itemcdfm.Text)) <= 0 Then Exit Sub

        misErrors = VariantType.Empty
        If misErrors > 0 Then
            Exit Sub
        End If

        msg = MsgBox("Are You Sure, Start Recalculate Process?", MsgBoxStyle.YesNo, "Question")
        If msg <> MsgBoxResult.Yes Then
            Exit Sub
        End If
        Me.Cursor = Cursors.AppStarting
        ' The shared range is overwritten with the year start through today, so the closing
        ' ShowLedger call and later navigation use this range, not the pickers, until the next
        ' Show click.
        mdatefm = Format(sYearFrom, sDTDefaultFMT)
        mdateto = Format(Now, sDTDefaultFMT)

        ' The loop rewrites itemcdfm for each item, so each pass takes its code from mitemcode
        ' rather than from the box.
        dtgetItem = GetItems(itemcdfm.Text)
        For i = 0 To dtgetItem.Rows.Count - 1
            mitemcode = Val(dtgetItem.Rows(i).Item("itemcode"))
            itemcdfm.Text = mitemcode
            ' Progress appears in the description box as pass index over total, e.g. "0 / 3" for
            ' the first of three items; DoEvents lets the form repaint between items.
            itemcdfm_desc.Text = Trim$(Str(i)) & " / " & Trim$(Str(dtgetItem.Rows.Count))
            Application.DoEvents()

            mQuery = "select dt.itemcode,dt.vochdate,x.seqno,dt.brancode,dt.vochtype,dt.vochno,dt.tranno,dt.locacode,dt.locadesc,"
            mQuery = mQuery & "isnull(dt.drqty,0) as DrQty,000000000.0000 as DrRate,isnull(dt.dramnt,0) as DrAmnt,"
            mQuery = mQuery & "isnull(dt.crqty,0) as CrQty,000000000.0000 as CrRate,isnull(dt.cramnt,0) as CrAmnt,"
            mQuery = mQuery & "isnull(dt.balqty,0) as BalQty,000000000.0000 as BalRate,isnull(dt.balamnt,0) as BalAmnt,x.iccalc "
            mQuery = mQuery & "from ("

            '   ---                                OPENING BALANCE
            mQuery = mQuery & "select a.itemcode,a.brancode,a.tranno,a.locacode,c.locadesc,"
            mQuery = mQuery & "'" & Format(mdatefm, sDtQuery) & "' as vochdate,'OP' as vochtype,'OPENING' as vochno,"
            mQuery = mQuery & "sum(abs(isnull(a.qty,0))*a.drcrsign) as drqty,"
            mQuery = mQuery & "sum(abs(isnull(a.costamnt,0))*a.drcrsign) as dramnt,"
            mQuery = mQuery & "0.0000 as crqty,0.0000 as cramnt,"
            mQuery = mQuery & "0.0000 as balqty,0.0000 as balamnt "
            mQuery = mQuery & "from ((ictran" & sYearTag & " a "
            mQuery = mQuery & "left join icitems" & sYearTag & " b on b.itemcode=a.itemcode) "
            mQuery = mQuery & "left join icloca" & sYearTag & " c on c.brancode=a.brancode and c.locacode=a.locacode) "
            mQuery = mQuery & "where (a.iscancel is null or a.iscancel<=0) and isnull(a.stcktran,0)=1 "
            mQuery = mQuery & "and ( a.vochtype='OP' or a.vochdate<'" & Format(mdatefm, sDtQuery) & "' ) "
            mQuery = mQuery & "and a.itemcode=" & mitemcode & " "

            mQuery = mQuery & "group by a.itemcode,a.brancode,a.tranno,a.locacode,c.locadesc "

            mQuery = mQuery & "union all "
            '   ---                                RECIEPT TRANSACTIONS
            mQuery = mQuery & "select a.itemcode,a.brancode,a.tranno,a.locacode,c.locadesc,"
            mQuery = mQuery & "a.vochdate,a.vochtype,a.vochno,"
            mQuery = mQuery & "(abs(isnull(a.qty,0))),"
            mQuery = mQuery & "(abs(isnull(a.costamnt,0))),"
            mQuery = mQuery & "0,0,0,0 "
            mQuery = mQuery & "from ((ictran" & sYearTag & " a "
            mQuery = mQuery & "left join icitems" & sYearTag & " b on b.itemcode=a.itemcode) "
            mQuery = mQuery & "left join icloca" & sYearTag & " c on c.brancode=a.brancode and c.locacode=a.locacode) "
            mQuery = mQuery & "where (a.iscancel is null or a.iscancel<=0) and isnull(a.stcktran,0)=1 and a.drcrsign=1 "
            mQuery = mQuery & "and a.itemcode=" & mitemcode & " "
            mQuery = mQuery & "and a.vochdate between '" & Format(mdatefm, sDtQuery) & "' and '" & Format(mdateto, sDtQuery) & "' "
            mQuery = mQuery & "and a.vochtype<>'OP' "

            mQuery = mQuery & "union all "

            '   ---                                ISSUE TRANSACTIONS
            mQuery = mQuery & "select a.itemcode,a.brancode,a.tranno,a.locacode,c.locadesc,"
            mQuery = mQuery & "a.vochdate,a.vochtype,a.vochno,0,0,"
            mQuery = mQuery & "(abs(isnull(a.qty,0))),"
            mQuery = mQuery & "(abs(isnull(a.costamnt,0))),"
            mQuery = mQuery & "0,0 "
            mQuery = mQuery & "from ((ictran" & sYearTag & " a "
            mQuery = mQuery & "left join icitems" & sYearTag & " b on b.itemcode=a.itemcode) "
            mQuery = mQuery & "left join icloca" & sYearTag & " c on c.brancode=a.brancode and c.locacode=a.locacode) "
            mQuery = mQuery & "where (a.iscancel is null or a.iscancel<=0) and isnull(a.stcktran,0)=1 and a.drcrsign=-1 "
            mQuery = mQuery & "and a.itemcode=" & mitemcode & " "
            mQuery = mQuery & "and a.vochdate between '" & Format(mdatefm, sDtQuery) & "' and '" & Format(mdateto, sDtQuery) & "' "
            mQuery = mQuery & "and a.vochtype<>'OP' "

            mQuery = mQuery & ") dt "
            mQuery = mQuery & "left join addoctype x on x.vochtype=dt.vochtype "
            mQuery = mQuery & "order by dt.itemcode,dt.vochdate,x.seqno,dt.brancode,dt.vochtype,dt.vochno,dt.tranno "

            ' From here the valuation matches ShowLedger, except that the computed rates and
            ' balances land only in dtTable, which the closing ShowLedger call replaces.
            dtTable = getdata(dsnCompType, dsnCompStr, mQuery)
            ttrdr.Text = 0
            ttrcr.Text = 0
            CalcBalQty = 0
            CalcBalAmnt = 0
            Tbalrate = 0
            For Each dstRow As Data.DataRow In dtTable.Rows
                Tranno = IIf(IsDBNull(dstRow.Item("Tranno")), 0, Val(dstRow.Item("Tranno")))

                TransIcCalc = IIf(IsDBNull(dstRow.Item("iccalc")), 0, Val(dstRow.Item("iccalc")))
                CalcDrQty = IIf(IsDBNull(dstRow.Item("DrQty")), 0, Val(dstRow.Item("DrQty")))
                CalcCrQty = IIf(IsDBNull(dstRow.Item("CrQty")), 0, Val(dstRow.Item("CrQty")))
                CalcDrAmnt = IIf(IsDBNull(dstRow.Item("DrAmnt")), 0, Val(dstRow.Item("DrAmnt")))
                CalcCrAmnt = IIf(IsDBNull(dstRow.Item("CrAmnt")), 0, Val(dstRow.Item("CrAmnt")))

                DrCostRate = Math.Round(calcDiv(CalcDrAmnt, CalcDrQty), 4)
                CrCostRate = Math.Round(calcDiv(CalcCrAmnt, CalcCrQty), 4)
                If TransIcCalc > 0 And Not CalcDrQty = 0 And Not DrCostRate = Tbalrate Then
                    CalcDrAmnt = Math.Round(CalcDrQty * Tbalrate, 4)
                    DrCostRate = Math.Round(calcDiv(CalcDrAmnt, CalcDrQty), 4)

                    mQuery = "update ictran" & sYearTag & " set costamnt=" & Math.Round(CalcDrAmnt, 2%) & ","
                    mQuery = mQuery & "costrate=" & DrCostRate & ",calccost=1,costdate='" & Format(Now, sDtQuery) & "' where "
                    mQuery = mQuery & "itemcode=" & mitemcode & " and vochtype='" & Replace(dstRow.Item("vochtype").ToString(), "'", "''") & "' and vochno='" & Replace(dstRow.Item("vochno").ToString(), "'", "''") & "' and "
                    mQuery = mQuery & "tranno=" & Tranno & " "
                    mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                    ' A failed update ends the whole run, leaving the remaining items unprocessed.
                    If Len(Trim(mErrMessage)) > 0 Then
                        MsgBox(mErrMessage & " - " & mQuery)
                        Exit Sub
                    End If
                End If
                If TransIcCalc > 0 And Not CalcCrQty = 0 And Not CrCostRate = Tbalrate Then
                    CalcCrAmnt = Math.Round(CalcCrQty * Tbalrate, 4)
                    CrCostRate = Math.Round(calcDiv(CalcCrAmnt, CalcCrQty), 4)

                    mQuery = "update ictran" & sYearTag & " set costamnt=" & Math.Round(CalcCrAmnt, 2%) & ","
                    mQuery = mQuery & "costrate=" & CrCostRate & ",calccost=1,costdate='" & Format(Now, sDtQuery) & "' where "
                    mQuery = mQuery & "itemcode=" & mitemcode & " and vochtype='" & Replace(dstRow.Item("vochtype").ToString(), "'", "''") & "' and vochno='" & Replace(dstRow.Item("vochno").ToString(), "'", "''") & "' and "
                    mQuery = mQuery & "tranno=" & Tranno & " "
                    mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                    If Len(Trim(mErrMessage)) > 0 Then
                        MsgBox(mErrMessage & " - " & mQuery)
                        Exit Sub
                    End If
                End If
                CalcBalQty = CalcBalQty + CalcDrQty - CalcCrQty
                CalcBalAmnt = CalcBalAmnt + CalcDrAmnt - CalcCrAmnt
                Tbalrate = Math.Round(calcDiv(CalcBalAmnt, CalcBalQty), 4)
                ttrdr.Text = Val(ttrdr.Text) + CalcDrQty
                ttrcr.Text = Val(ttrcr.Text) + CalcCrQty

                dstRow.Item("drrate") = DrCostRate
                dstRow.Item("crrate") = CrCostRate
                dstRow.Item("balqty") = CalcBalQty
                dstRow.Item("balamnt") = CalcBalAmnt
                dstRow.Item("balrate") = Tbalrate
            Next
            Application.DoEvents()
        Next
        Me.Cursor = Cursors.Default
        MsgBox("Recalcualte Done...!")
        ' The final ledger is for the last item's code, over the year-start-to-today range set
        ' above.
        ShowLedger()
    End Sub
    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    Private Sub cmdXLS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If DataGridView1.Rows.Count <= 0 Then
            MsgBox("No Data Exist to Export!")
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Builds an HTML page from the grid as displayed: company name, title, the pickers' period and
    ''' the item heading, then a table with one header cell per visible column, one row per grid
    ''' row, and a closing totals row.
    ''' </summary>
    Private Function ConvertToHtmlFile() As String
        Dim HtmlContent As New StringBuilder()
        Dim i As Integer
        Dim ColNo As Integer

        HtmlContent.Append("<html xmlns='http://www.w3.org/1999/xhtml'>")

        ' heading
        HtmlContent.Append("<head>")
        HtmlContent.Append("<title>")
        HtmlContent.Append("</title>")
        HtmlContent.Append("<style>")
        HtmlContent.Append("p.ex1 {")
        HtmlContent.Append("padding-bottom: 25px;")
        HtmlContent.Append("}")
        HtmlContent.Append("</style>")
        HtmlContent.Append("</head>")

        HtmlContent.Append("<body>")
        HtmlContent.Append("<br />")
        HtmlContent.Append("<center><h1>" & scompnameprint & "</center></h1>")
        HtmlContent.Append("<center><h3>Stock Ledger</center></h3>")
        HtmlContent.Append("<center><h3>" & "For the Period : " & Format(datefm.Value, sDTDefaultFMT) & " - " & Format(dateto.Value, sDTDefaultFMT) & "</center></h3>")
        HtmlContent.Append("<br />")
        HtmlContent.Append("<center><h3>" & "Item : " & itemcdfm.Text & " - " & itemcdfm_desc.Text & "</center></h3>")
        HtmlContent.Append("<br />")

        HtmlContent.Append("<p class='ex1'>")
        HtmlContent.Append("<table width='100%' align='center' border='1px' cellpadding='5' cellspacing='0' ")
        HtmlContent.Append("style='border: solid 1px blue; font-size: x-small;'>")

        HtmlContent.Append("<tr align='center' valign='top'>")
        ' Hidden columns (item code, location code, seqno, iccalc) are left out of both the header
        ' and the body, so the cells stay aligned.
        For ColNo = 0 To DataGridView1.Columns.Count - 1
            If DataGridView1.Columns(ColNo).Visible Then
                HtmlContent.Append("<td align='center' valign='top' style='border: solid 1px blue;'>")
                HtmlContent.Append(DataGridView1.Columns(ColNo).HeaderText)
                HtmlContent.Append("</td>")
            End If
        Next
        HtmlContent.Append("</tr>")

        For i = 0 To DataGridView1.Rows.Count - 1
            HtmlContent.Append("<tr align='left' valign='top'>")
            For ColNo = 0 To DataGridView1.Columns.Count - 1
                If DataGridView1.Columns(ColNo).Visible Then
                    ' Cells are formatted by column: names containing DATE are centred and shown
                    ' as dd-MM-yyyy, right-aligned grid columns stay right-aligned, and all others
                    ' go left. Null or blank cells get a non-breaking space so their borders still
                    ' draw.
                    If DataGridView1.Columns(ColNo).Name.ToUpper.Contains("DATE") Then
                        HtmlContent.Append("<td align='center' valign='top' style='border: solid 1px blue;'>")
                        If IsDBNull(DataGridView1.Rows(i).Cells(ColNo).Value) Then
                            HtmlContent.Append("&nbsp")
                        ElseIf Len(Trim(DataGridView1.Rows(i).Cells(ColNo).Value)) <= 0 Then
                            HtmlContent.Append("&nbsp")
                        Else
                            HtmlContent.Append(Format(DataGridView1.Rows(i).Cells(ColNo).Value, "dd-MM-yyyy"))
                        End If
                        HtmlContent.Append("</td>")

                    ElseIf DataGridView1.Columns(ColNo).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight Then
                        HtmlContent.Append("<td align='right' valign='top' style='border: solid 1px blue;'>")
                        If IsDBNull(DataGridView1.Rows(i).Cells(ColNo).Value) Then
                            HtmlContent.Append("&nbsp")
                        ElseIf Len(Trim(DataGridView1.Rows(i).Cells(ColNo).Value)) <= 0 Then
                            HtmlContent.Append("&nbsp")
                        Else
                            HtmlContent.Append(DataGridView1.Rows(i).Cells(ColNo).Value)
                        End If
                        HtmlContent.Append("</td>")
                    Else
                        HtmlContent.Append("<td align='left' valign='top' style='border: solid 1px blue;'>")
                        If IsDBNull(DataGridView1.Rows(i).Cells(ColNo).Value) Then
                            HtmlContent.Append("&nbsp")
                        ElseIf Len(Trim(DataGridView1.Rows(i).Cells(ColNo).Value)) <= 0 Then
                            HtmlContent.Append("&nbsp")
                        Else
                            HtmlContent.Append(DataGridView1.Rows(i).Cells(ColNo).Value)
                        End If
                        HtmlContent.Append("</td>")
                    End If
                End If
            Next

            HtmlContent.Append("</tr>")
        Next


        ' The totals row is a fixed eight cells: a label, four blanks, then total In quantity,
        ' total Out quantity and closing quantity, however many columns are visible.
        HtmlContent.Append("<tr align='center' valign='top'>")
        HtmlContent.Append("<td align='right' valign='top' style='border: solid 1px blue;'>")
        HtmlContent.Append("Total : ")
        HtmlContent.Append("</td>")
        HtmlContent.Append("<td align='left' valign='top' style='border: solid 1px blue;'>")
        HtmlContent.Append("</td>")
        HtmlContent.Append("<td align='left' valign='top' style='border: solid 1px blue;'>")
        HtmlContent.Append("</td>")
        HtmlContent.Append("<td align='left' valign='top' style='border: solid 1px blue;'>")
        HtmlContent.Append("</td>")
        HtmlContent.Append("<td align='left' valign='top' style='border: solid 1px blue;'>")
        HtmlContent.Append("</td>")
        HtmlContent.Append("<td align='left' valign='top' style='border: solid 1px blue;'>")
        HtmlContent.Append(ttrdr.Text)
        HtmlContent.Append("</td>")
        HtmlContent.Append("<td align='center' valign='top' style='border: solid 1px black;'>")
        HtmlContent.Append(ttrcr.Text)
        HtmlContent.Append("</td>")
        HtmlContent.Append("<td align='right' valign='top' style='border: solid 1px black;'>")
        HtmlContent.Append(tclose.Text)
        HtmlContent.Append("</td>")
        HtmlContent.Append("</tr>")

        HtmlContent.Append("</table>")
        HtmlContent.Append("</p>")
        HtmlContent.Append("</body></html>")
        ConvertToHtmlFile = HtmlContent.ToString()
    End Function

    Private Sub cmdprnt2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call RefrPrnt(3)
    End Sub
    Private Sub locacode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
    Private Sub Label6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Checks every location; the filter takes effect on the next Show click, which rebuilds
    ''' MLocaList.
    ''' </summary>
    Private Sub locaall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles locaall.Click
        Dim i As Integer

        localist.ClearSelected()
        For i = 0 To localist.Items.Count - 1
            localist.SetItemCheckState(i, CheckState.Checked)
        Next
    End Sub

    ''' <summary>
    ''' Unchecking all locations empties MLocaList on the next Show click, which removes the
    ''' location filter rather than excluding every location.
    ''' </summary>
    Private Sub locanone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles locanone.Click
        Dim i As Integer

        localist.ClearSelected()
        For i = 0 To localist.Items.Count - 1
            localist.SetItemCheckState(i, CheckState.Unchecked)
        Next
    End Sub

End Class
