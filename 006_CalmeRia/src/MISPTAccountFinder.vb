''' <summary>
''' Finder dialog for the accounting package. It overrides UpdateAccounts to log on and confirm the
''' company, then fills the inherited table from an XML export of the package's GL accounts.
''' </summary>
Public Class MISPTAccountFinder

#Region "Custom Code"
    ''' <summary>
    ''' The default constructor passes mode 0 to the base form. It builds rmLocal after
    ''' InitializeComponent, so later lookups read the SPTRes resources for the current culture.
    ''' </summary>
    Public Sub New()
        MyBase.New(0)
        Me.InitializeComponent()
        Dim ci As System.Reflection.Assembly
        ci = Me.GetType.Assembly    'use the namespae for this class to determine the resource file name
        ' The resource base name is the assembly name, then ".SPTRes", then the upper-cased
        ' three-letter ISO language code. For example, an assembly named X under an English
        ' culture gives "X.SPTResENG".
        Dim s As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        Me.rmLocal = New System.Resources.ResourceManager((ci.GetName().Name + ".SPTRes" & s), ci)
    End Sub
    ''' <summary>
    ''' Same setup as the parameterless constructor, except the caller's mode is handed to the base
    ''' form.
    ''' </summary>
    Public Sub New(ByVal mode As Integer)
        MyBase.New(mode)
        Me.InitializeComponent()
        Dim ci As System.Reflection.Assembly
        ci = Me.GetType.Assembly    'use the namespae for this class to determine the resource file name
        Dim s As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        Me.rmLocal = New System.Resources.ResourceManager((ci.GetName().Name + ".SPTRes" & s), ci)
    End Sub
    ''' <summary>
    ''' Holds the exporter that CreateExporter returns. Because it is typed As Object, every call on
    ''' it is late-bound and resolved at run time.
    ''' </summary>
    Private _exporter As Object

    ''' <summary>
    ''' Errors are cleared first, so only this run's errors are shown. A failed logon closes the
    ''' form and reports the error. A failed company check reports without closing. In both cases
    ''' GetResults is never reached.
    ''' </summary>
    Protected Overrides Sub UpdateAccounts()
        acctXfc.ClearErrors()
        If Not (acctXfc.IsLoggedOn) Then
            If Not (acctXfc.LogOn(False, False)) Then
                Me.Close()
                MIAccountingInterface.InsertErrRow(acctXfc.errTable, IxviLor_ERROR_ENUMS.LOGON_FAILED, "", acctXfc.rmLocal.GetString("SPTnoLogin"), 5000, "", "", True)
                IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(acctXfc.errTable, "", True, False, "")
                Return
            End If
        End If
        ' The cast requires acctXfc to be an MISPTInterface; any other connector type throws here.
        If Not CType(acctXfc, MISPTInterface).VerifyCompany(False) Then
            MIAccountingInterface.InsertErrRow(acctXfc.errTable, IxviLor_ERROR_ENUMS.LOGON_FAILED, "", acctXfc.rmLocal.GetString("SPTcompanyChange"), 5000, "", "", True)
            IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(acctXfc.errTable, "", True, False, "")
            Return
        End If
        GetResults()
    End Sub

    ''' <summary>
    ''' The export and the parse share one temporary file name. Errors from both steps pile up in
    ''' acctXfc.errTable and are shown together once, after both have run.
    ''' </summary>
    Private Sub GetResults()
        'temp file to receive XML export
        Dim filename As String
        Dim num As Integer = 0
        filename = IxviLor.ClientGlobals.MIUtils.GetSafeTempFileName(num)
        ' ProcessGLXML runs whether or not the export recorded an error. Its own load failure is
        ' caught and recorded separately.
        GetGlAccounts(filename)
        ProcessGLXML(filename)
        Try
            If System.IO.File.Exists(filename) Then System.IO.File.Delete(filename)
        Catch ex As Exception
        End Try


        'display any errors
        IxviLor.ClientGlobals.MIShowErrors.CheckForErrors(acctXfc.errTable, "", True, False, "")
    End Sub


    Private Sub GetGlAccounts(ByVal filename As String)
        Try
            ' Only the four fields added below are written to the XML. ProcessGLXML reads just the
            ' matching child elements.
            _exporter = CType(Me.acctXfc, MISPTInterface).CreateExporter(TXT_XML_Object_Type_enum.GL_AcctType)

            'Set the fields to be exported
            _exporter.ClearExportFieldList()
            _exporter.AddToExportFieldList(TXT_XML_Header_ACCT_enum.Acct_Num) 'AcctNum
            _exporter.AddToExportFieldList(TXT_XML_Header_ACCT_enum.Acct_Name)  'AcctName
            _exporter.AddToExportFieldList(TXT_XML_Header_ACCT_enum.ActiveFlag)
            _exporter.AddToExportFieldList(TXT_XML_Header_ACCT_enum.AcctType)

            'Set file type
            _exporter.SetFileType(TXT_XML_Output_File_Type_enum.File_Type_xmlfile)

            'Set the export filename
            _exporter.SetFilename(filename)

            'Set any filters desired
            Const InactiveFlagFilter_c As Integer = 5
            ' Both range values are the same string, so the filter on field InactiveFlagFilter_c
            ' matches that one value.
            _exporter.SetFilterValue(InactiveFlagFilter_c, 1, "Yes", "Yes")

            'Do the export
            _exporter.Export()

        Catch ex As Exception
            ' Any failure during setup or export becomes a non-fatal error row with the localized
            ' prefix, and the parse step still runs.
            MIAccountingInterface.InsertErrRow(acctXfc.errTable, IxviLor_ERROR_ENUMS.MI_ERR, "", Me.rmLocal.GetString("sptErrPrefix") & ex.Message, 0, "", "", False)
        End Try
    End Sub

    Private Sub ProcessGLXML(ByVal filename As String)
        Dim dom As New Xml.XmlDocument

        Dim acct As Xml.XmlNode 'loop through accounts
        Dim accts As Xml.XmlNodeList ' to find GL accounts
        Try
            ' Loading the file and looking up the tag share one Try. A missing, locked or
            ' malformed file ends the method, and the file name goes into the message.
            dom.Load(filename)
            accts = dom.GetElementsByTagName("PAW_Account")
        Catch ex As Exception 'probably can't access the file
            Dim msg As String = Me.rmLocal.GetString("sptErrPrefix") & ex.Message & vbCrLf & vbCrLf & "Filename: " & filename
            MIAccountingInterface.InsertErrRow(acctXfc.errTable, IxviLor_ERROR_ENUMS.MI_ERR, "", msg, 0, "", "", False)
            Exit Sub
        End Try

        Try
            For Each acct In accts
                ' Every account starts with empty strings and Active = True. An element that lacks
                ' some child nodes still yields a complete row.
                Dim NewRow As DataRow = table.NewRow
                NewRow("Name") = ""
                NewRow("FullName") = "" 'use accout name as the parent account may not be exported.
                NewRow("AcctNum") = ""
                NewRow("Type") = ""
                NewRow("Active") = True
                For i As Integer = 0 To acct.ChildNodes.Count - 1
                    Select Case acct.ChildNodes(i).Name
                        Case "Description"
                            NewRow("Name") = acct.ChildNodes(i).InnerText
                            NewRow("FullName") = acct.ChildNodes(i).InnerText
                        Case "isInactive"
                            ' Only the exact text "TRUE" marks an account inactive. Any other
                            ' value, including "true", leaves it active.
                            If acct.ChildNodes(i).InnerText = "TRUE" Then
                                NewRow("Active") = False
                            Else
                                NewRow("Active") = True
                            End If
                        Case "ID"
                            NewRow("AcctNum") = acct.ChildNodes(i).InnerText
                        Case "Type"
                            ' The numeric type code becomes display words through the connector.
                            ' Non-numeric text makes CInt throw, and the outer Catch then ends the
                            ' loop while keeping the rows already added.
                            NewRow("Type") = CType(Me.acctXfc, MISPTInterface).getPTAcctTypeWordsfromPTID(CInt(acct.ChildNodes(i).InnerText))
                    End Select
                Next
                ' Rows are appended to the inherited table; this method does not clear it first.
                table.Rows.Add(NewRow)
            Next

        Catch ex As Exception
            MIAccountingInterface.InsertErrRow(acctXfc.errTable, IxviLor_ERROR_ENUMS.MI_ERR, "", Me.rmLocal.GetString("sptErrPrefix") & ex.Message, 0, "", "", False)

        End Try
    End Sub

    Private Sub MIQBAccountFinder_HelpRequested(ByVal sender As System.Object, ByVal helpEvent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        ' show help and set event as handled
        System.Windows.Forms.Help.ShowHelp(Me, IxviLor.ClientGlobals.HelpIndex.HelpFileName, HelpNavigator.TopicId, IxviLor.ClientGlobals.HelpIndex.MISPTAccountFinder_base)
        ' Setting Handled stops the help request from being passed on to parent controls.
        helpEvent.Handled = True
    End Sub


#End Region

End Class
