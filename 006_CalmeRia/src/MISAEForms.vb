' The Accpac (SAE) finder and account-check forms that MIAccountingInterface creates for the
' Solution module, modelled on their siblings for the other connectors. Each reads its Accpac view
' through MISAEInterface.OpenView (GL0001 accounts, AR0024 customers, IC0370 locations) and fills
' the base form's table; the SAERes resources give the connector's own texts.

''' <summary>
''' Accpac variant of the matching-accounts check: the constructors forward to
''' MICheckMatchingGLAccounts unchanged and point rmLocal at the SAERes resources.
''' </summary>
Public Class MISAECheckMatchingGLAccounts
    Inherits MICheckMatchingGLAccounts

    ''' <summary>
    ''' Every constructor calls setResources after the base constructor, so the SAERes manager
    ''' replaces whatever rmLocal the base set.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        setResources()
    End Sub

    Public Sub New(ByRef subledgerDS As DataSet, Optional ByRef useXFC As MIAccountingInterface = Nothing)
        MyBase.New(subledgerDS, useXFC)
        setResources()
    End Sub

    Public Sub New(ByRef procTbl As DataTable, Optional ByRef useXFC As MIAccountingInterface = Nothing)
        MyBase.New(procTbl, useXFC)
        setResources()
    End Sub

    Public Sub New(ByVal acctId As String, ByVal acctName As String, Optional ByRef useXFC As MIAccountingInterface = Nothing)
        MyBase.New(acctId, acctName, useXFC)
        setResources()
    End Sub

    Private Sub setResources()
        Me.Name = "MISAECheckMatchingGLAccounts"
        Dim appAss As System.Reflection.Assembly = Me.GetType().Assembly
        Dim lang As String = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        ' The resource name is the assembly name plus ".SAERes" plus the upper-cased three-letter
        ' language code, for example "ENG" under English.
        rmLocal = New System.Resources.ResourceManager(appAss.GetName.Name & ".SAERes" & lang, appAss)
    End Sub

    Private Sub MISAECheckMatchingGLAccounts_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The interface's display name is appended to the button caption only when an accounting
        ' interface was given.
        If acctXfc IsNot Nothing Then Me.btnCreateInAccounting.Text &= acctXfc.InterfaceDisplayName()
    End Sub

End Class

''' <summary>
''' Accpac GL accounts (view GL0001): account number, description, type and active flag.
''' </summary>
Public Class MISAEAccountFinder
    Inherits MIAccountingAccountFinder

    Public Sub New(ByVal mode As Integer)
        MyBase.New(mode)
        Me.Name = "MISAEAccountFinder"
        Dim ourAssembly As System.Reflection.Assembly = Me.GetType.Assembly
        Dim lang As String = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        rmLocal = New System.Resources.ResourceManager(ourAssembly.GetName.Name & ".SAERes" & lang, ourAssembly)
    End Sub

    ''' <summary>
    ''' This logs on for each refresh and closes the form if logon fails. The catch records the
    ''' error instead of rethrowing, so the error display and the logoff after it run whether or not
    ''' reading the view failed.
    ''' </summary>
    Protected Overrides Sub UpdateAccounts()
        If Not acctXfc.LogOn(False, False) Then
            Me.Close()
            Return
        End If
        Try
            Dim glView As Object = Nothing
            CType(acctXfc, MISAEInterface).OpenView(glView, "GL0001", True)
            ' The empty filter browses the view unfiltered. Fetch(False) is then called until it
            ' returns False.
            glView.Browse("", True)
            Do While glView.Fetch(False)
                Dim row As DataRow = table.NewRow
                row("AcctNum") = glView.Fields.FieldByName("ACCTID").Value
                row("Name") = glView.Fields.FieldByName("ACCTDESC").Value
                ' Accpac accounts get FullName equal to their description.
                row("FullName") = row("Name")
                row("Type") = glView.Fields.FieldByName("ACCTTYPE").Value
                row("Active") = CBool(glView.Fields.FieldByName("ACTIVESW").Value)
                table.Rows.Add(row)
            Loop
        Catch ex As Exception
            MIAccountingInterface.InsertErrRow(acctXfc.errTable, 0, "", ex.Message, 0, "", "", False)
        End Try
        MIShowErrors.CheckForErrors(acctXfc.errTable, Me.Text)
        acctXfc.LogOff(False)
    End Sub

End Class

''' <summary>
''' Accpac customers (view AR0024), the first page and the name searches of the customer finder.
''' </summary>
Public Class MISAECustomerFinder
    Inherits MIAccountingCustomerFinder

    Public Sub New(Optional ByVal dialogTitle As String = Nothing)
        MyBase.New()
        Me.Name = "MISAECustomerFinder"
        If Not IxviLor.ClientGlobals.MIUtils.RunningInDesignMode() Then
            Dim at As System.Reflection.Assembly = Me.GetType().Assembly
            Dim culture As String = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper()
            rmLocal = New System.Resources.ResourceManager(at.GetName().Name & ".SAERes" & culture, at)
            If dialogTitle IsNot Nothing Then Me.Text = dialogTitle
        End If
    End Sub

    Protected Overrides Sub GetFirst()
        readCustomers("")
    End Sub

    ''' <summary>
    ''' The search matches the customer id (IDCUST), not the name. Double quotes are removed because
    ''' the value is placed inside double quotes; for example, typing ab"c with StartsWith gives
    ''' IDCUST LIKE "abc%". An empty search gives the same empty filter as GetFirst.
    ''' </summary>
    Protected Overrides Sub DoFind()
        Dim findStr As String = Me.findText.Text.Trim().Replace("""", "")
        Dim filter As String = ""
        If findStr.Length > 0 Then
            Select Case Me.findType.Value
                Case "StartsWith"
                    filter = String.Format("IDCUST LIKE ""{0}%""", findStr)
                Case "Contains"
                    filter = String.Format("IDCUST LIKE ""%{0}%""", findStr)
                Case "EndsWith"
                    filter = String.Format("IDCUST LIKE ""%{0}""", findStr)
            End Select
        End If
        readCustomers(filter)
    End Sub

    ''' <summary>
    ''' Fills myTable with up to MAX_RETURNED customers that match the Accpac browse filter.
    ''' </summary>
    Private Sub readCustomers(ByVal filter As String)
        ' The table is cleared before logon, so a failed logon leaves it empty.
        myTable.Clear()
        ' This logs on only when not already logged on. Unlike the account and location finders,
        ' it does not log off afterwards.
        If Not (acctXfc.IsLoggedOn OrElse acctXfc.LogOn(False, False)) Then Return
        Try
            Dim arView As Object = Nothing
            CType(acctXfc, MISAEInterface).OpenView(arView, "AR0024", True)
            arView.Browse(filter, True)
            ' The row count is checked before Fetch, so once MAX_RETURNED rows are held no further
            ' record is fetched.
            Do While myTable.Rows.Count < MAX_RETURNED AndAlso arView.Fetch(False)
                Dim dr As DataRow = myTable.NewRow()
                dr("Name") = arView.Fields.FieldByName("IDCUST").Value
                dr("Company") = arView.Fields.FieldByName("NAMECUST").Value
                dr("Address1") = arView.Fields.FieldByName("TEXTSTRE1").Value
                dr("Address2") = arView.Fields.FieldByName("TEXTSTRE2").Value
                dr("Address3") = arView.Fields.FieldByName("TEXTSTRE3").Value
                dr("Address4") = arView.Fields.FieldByName("TEXTSTRE4").Value
                dr("City") = arView.Fields.FieldByName("NAMECITY").Value
                dr("State") = arView.Fields.FieldByName("CODESTTE").Value
                dr("Zip") = arView.Fields.FieldByName("CODEPSTL").Value
                dr("Country") = arView.Fields.FieldByName("CODECTRY").Value
                dr("Phone") = arView.Fields.FieldByName("TEXTPHON1").Value
                dr("Fax") = arView.Fields.FieldByName("TEXTPHON2").Value
                dr("Contact") = arView.Fields.FieldByName("NAMECTAC").Value
                dr("Email") = arView.Fields.FieldByName("EMAIL2").Value
                myTable.Rows.Add(dr)
            Loop
        Catch ex As Exception
            ' Here errors are shown inside the catch, so the error display runs only when reading
            ' fails.
            MIAccountingInterface.InsertErrRow(acctXfc.errTable, 0, "", ex.Message, 0, "", "", False)
            MIShowErrors.CheckForErrors(acctXfc.errTable, Me.Text)
        End Try
    End Sub

End Class

''' <summary>
''' Accpac inventory locations (view IC0370): code, description and active flag.
''' </summary>
Public Class MISAELocFinder
    Inherits MIAccountingLocFinder

    Public Sub New()
        MyBase.New()
        Me.Name = "MISAELocFinder"
    End Sub

    Protected Overrides Sub GetFirst()
        ' The base GetFirst runs first, before logon and before this method adds Accpac rows to
        ' salesLocTable.
        MyBase.GetFirst()
        If Not acctXfc.LogOn(False, False) Then
            Me.Close()
            Exit Sub
        End If
        Try
            Dim locView As Object = Nothing
            CType(acctXfc, MISAEInterface).OpenView(locView, "IC0370", True)
            locView.Browse("", True)
            Do While locView.Fetch(False)
                Dim myRow As DataRow = salesLocTable.NewRow
                myRow("Location") = locView.Fields.FieldByName("LOCATION").Value
                ' Location and Name both take the location code; the description goes to Descr.
                myRow("Name") = locView.Fields.FieldByName("LOCATION").Value
                myRow("Descr") = locView.Fields.FieldByName("DESC").Value
                ' Accpac stores an inactive flag, so it is negated into Active.
                myRow("Active") = Not CBool(locView.Fields.FieldByName("INACTIVE").Value)
                salesLocTable.Rows.Add(myRow)
            Loop
        Catch ex As Exception
            MIAccountingInterface.InsertErrRow(acctXfc.errTable, 0, "", ex.Message, 0, "", "", False)
            MIShowErrors.CheckForErrors(acctXfc.errTable, Me.Text)
        End Try
        ' Logoff follows even when reading failed, because the catch above does not leave the
        ' method.
        acctXfc.LogOff(False)
    End Sub

End Class
