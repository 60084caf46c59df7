' Stand-in for the ERP's main menu: it does the menu's part after login and no more. It sets the
' session values from App.config, loads the branches, takes an optional item code as sLinkDoc
' and opens the stock ledger.
Module Menu

    Sub Main(ByVal args() As String)
        Dim oCfg = ConfigurationManager.AppSettings

        dsnCompType = oCfg("dsnCompType")
        sCompName = oCfg("sCompName")
        scompnameprint = sCompName
        sUserId = oCfg("sUserId")
        sAccess = oCfg("sAccess")
        sUserType = oCfg("sUserType")
        sBranCode = oCfg("sBranCode")
        sYearTag = oCfg("sYearTag")
        sYearFrom = oCfg("sYearFrom")
        sReportLimitDays = oCfg("sReportLimitDays")
        sMenudesc = oCfg("sMenudesc")
        dtbranches = getdata(dsnCompType, dsnCompStr, "select brancode,brandesc from adbranch order by brancode")
        snoofbranches = dtbranches.Rows.Count
        sStartupPath = Application.StartupPath
        sComponentPath = Application.StartupPath
        IO.Directory.CreateDirectory(IO.Path.Combine(sStartupPath, "parameters"))
        If args.Length > 0 Then sLinkDoc = args(0)
        Application.Run(New ICViewLdgr)
    End Sub

End Module
