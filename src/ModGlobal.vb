''' <summary>
''' Session values that the ERP's main menu sets after login, and the shared calls of the screens:
''' database access, division, item lookup and voucher view.
''' </summary>
Public Module ModGlobal

    Public sMenudesc As String = ""
    Public sCompName As String = ""
    Public scompnameprint As String = ""
    Public sUserId As String = ""
    Public sAccess As String = ""
    Public sUserType As String = ""
    Public sBranCode As Integer
    Public snoofbranches As Integer
    Public dtbranches As DataTable
    Public sStartupPath As String = ""
    Public sComponentPath As String = ""
    Public dsnCompType As String = "System.Data.SqlClient"
    Public dsnCompStr As String = My.MySettings.Default.MyConnStr
    Public sYearTag As String = ""
    Public sYearFrom As Date
    Public sReportLimitDays As Integer
    ' The screens read dates made with these formats back into Date variables, so both must parse.
    Public sDtQuery As String = "yyyy-MM-dd"
    Public sDTDefaultFMT As String = "dd/MMM/yyyy"
    Public sDtFormatMMM As String = "dd/MMM/yyyy"
    Public mdatefm As Date = Today
    Public mdateto As Date = Today
    Public sbranlist As String = ""
    Public sLinkDoc As String = ""

    ''' <summary>
    ''' Returns the rows of a query, run through the provider that sCompType names. Values, where
    ''' given, go in as the parameters @p0, @p1 and so on.
    ''' </summary>
    Public Function getdata(ByVal sCompType As String, ByVal sConnStr As String, ByVal sQuery As String, ByVal ParamArray vValues() As Object) As DataTable
        Dim dtData As New DataTable
        Dim oFactory As Common.DbProviderFactory = Common.DbProviderFactories.GetFactory(sCompType)
        Dim oAdapter As Common.DbDataAdapter = oFactory.CreateDataAdapter()
        Dim i As Integer

        Using oConn As Common.DbConnection = oFactory.CreateConnection()
            oConn.ConnectionString = sConnStr
            oAdapter.SelectCommand = oConn.CreateCommand()
            oAdapter.SelectCommand.CommandText = sQuery
            For i = 0 To vValues.Length - 1
                Dim oParam As Common.DbParameter = oAdapter.SelectCommand.CreateParameter()
                oParam.ParameterName = "@p" & i
                oParam.Value = vValues(i)
                oAdapter.SelectCommand.Parameters.Add(oParam)
            Next
            oAdapter.Fill(dtData)
        End Using
        Return dtData
    End Function

    ''' <summary>
    ''' Runs one statement. Returns "" on success and the error text on failure.
    ''' </summary>
    Public Function exec_sql(ByVal sCompType As String, ByVal sConnStr As String, ByVal sSql As String) As String
        Try
            Using oConn As Common.DbConnection = Common.DbProviderFactories.GetFactory(sCompType).CreateConnection()
                oConn.ConnectionString = sConnStr
                oConn.Open()
                Dim oCmd As Common.DbCommand = oConn.CreateCommand()
                oCmd.CommandText = sSql
                oCmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            Return ex.Message
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' a / b, and 0 when b is 0.
    ''' </summary>
    Public Function calcDiv(ByVal a As Double, ByVal b As Double) As Double
        If b = 0 Then Return 0
        Return a / b
    End Function

    ''' <summary>
    ''' The icitems row of one item code, with itemcode and itemdesc.
    ''' </summary>
    Public Function GetItems(ByVal sItemCode As String) As DataTable
        Return getdata(dsnCompType, dsnCompStr, "select itemcode,itemdesc from icitems" & sYearTag & " where itemcode=@p0", Val(sItemCode))
    End Function

    ''' <summary>
    ''' Item lookup: a modal list of the items that are not cancelled, in code order. Returns the
    ''' sField column of the picked row, or sValue unchanged when the list closes without a pick.
    ''' </summary>
    Public Function HelpShow(ByVal sHelpType As String, ByVal sFormName As String, ByVal sValue As String, ByVal sField As String, ByVal sBranch As Integer, ByVal sFilter As String) As String
        Dim dtHelp As DataTable = getdata(dsnCompType, dsnCompStr, "select itemcode,itemdesc from icitems" & sYearTag & " where (iscancel is null or iscancel<=0) order by itemcode")

        Using oList As New ListDlg("Items", dtHelp)
            oList.ShowDialog()
            If oList.PickedRow Is Nothing Then Return sValue
            Return oList.PickedRow.Item(sField).ToString()
        End Using
    End Function

    ''' <summary>
    ''' Voucher view: a modal, read-only list of the lines of one voucher of a branch.
    ''' </summary>
    Public Sub ShowSourceDoc(ByVal vbrancode As Integer, ByVal vType As String, ByVal vNo As String)
        Dim mQuery As String

        mQuery = "select a.tranno,a.itemcode,b.itemdesc,c.locadesc,a.qty,a.costrate,a.costamnt "
        mQuery = mQuery & "from ((ictran" & sYearTag & " a "
        mQuery = mQuery & "left join icitems" & sYearTag & " b on b.itemcode=a.itemcode) "
        mQuery = mQuery & "left join icloca" & sYearTag & " c on c.brancode=a.brancode and c.locacode=a.locacode) "
        mQuery = mQuery & "where (a.iscancel is null or a.iscancel<=0) and a.brancode=@p0 and a.vochtype=@p1 and a.vochno=@p2 "
        mQuery = mQuery & "order by a.tranno"
        Using oList As New ListDlg("Voucher " & vType & " " & vNo & " - Branch " & vbrancode, getdata(dsnCompType, dsnCompStr, mQuery, vbrancode, vType, vNo))
            oList.ShowDialog()
        End Using
    End Sub

End Module
