Imports IxviLor.ClientGlobals
Imports IxviLor.NetControlLibrary
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinEditors
Imports System.Data.SqlClient
Imports MISAEUI
Imports System.Globalization.CultureInfo
Imports Simply.UI
Partial Public Class MISAEInterface
    Inherits MIAccountingInterface

#Region "AP Invoices"

#Region "Overides"

    ''' <summary>
    ''' Gets a string to indicate the invoice number label.
    ''' </summary>
    Public Overrides ReadOnly Property InvoiceNumLabel() As String
        Get
            Return rmLocal.GetString("lblDocNo")
        End Get
    End Property

#End Region


#Region "Variables"

#End Region

#Region "Methods"


    ''' <summary>
    ''' Fills the AP Invoice Batch
    ''' </summary>
    Private Sub OpenAPInvoiceBatch()
        Dim aPIBCCols As Array ' AP0020
        Dim aPIBCHCols As Array ' AP0021
        Dim aPIBCHODCols As Array ' AP0022
        Dim aPIBCDOCols As Array ' AP0401
        ' Each array is sized to the exact number of views that are later placed in it.
        aPIBCCols = CreateAccpacCmpList(1)
        aPIBCHCols = CreateAccpacCmpList(4)
        aPIBCHODCols = CreateAccpacCmpList(3)
        aPIBCDOCols = CreateAccpacCmpList(1)
        OpenView(mAPIBC, "AP0020", True)
        OpenView(mAPIBH, "AP0021", True)
        OpenView(mAPIBHO, "AP0402", True)
        OpenView(mAPIBD, "AP0022", True)
        OpenView(mAPIBDO, "AP0401", True)
        OpenView(mAPIBS, "AP0023", True)
        OpenView(mAPIBT, "AP0024", True)
        OpenView(mAPIVPT, "AP0039", True)
        '---------------------------------------------
        aPIBCCols(0) = mAPIBH
        mAPIBC.Compose(aPIBCCols)
        '----------------------------------------------
        aPIBCHCols(0) = mAPIBC
        aPIBCHCols(1) = mAPIBD
        aPIBCHCols(2) = mAPIBS
        aPIBCHCols(3) = mAPIBHO
        mAPIBH.Compose(aPIBCHCols)
        '----------------------------------------------
        aPIBCDOCols(0) = mAPIBH
        mAPIBHO.Compose(aPIBCDOCols)
        '----------------------------------------------
        aPIBCHODCols(0) = mAPIBH
        aPIBCHODCols(1) = mAPIBC
        aPIBCHODCols(2) = mAPIBDO
        mAPIBD.Compose(aPIBCHODCols)
        '-----------------------------------------------
        mAPIBS.Compose(aPIBCHODCols)
        '------------------------------------------------
        aPIBCDOCols(0) = mAPIBD
        mAPIBDO.Compose(aPIBCDOCols)
    End Sub


    ''' <summary>
    ''' Creates a Batch in Accpac
    ''' </summary>
    Private Function CreateAPBatch() As Boolean
        Dim bResult As Boolean = False
        Dim batchFound As Boolean = False
        ' This returns False only when an exception is raised. Whether an open batch was reused or
        ' a new one was inserted, the result is True.
        Try
            ' When the option is "0", an existing open MI batch is reused. With any other value, a
            ' new batch is always created.
            If MIConfigManager.GetOptionXML("SAEPostAPInvoice") = "0" Then
                '----Find the open batch for MI.  If found fetch it and update it.
                Dim rFltr As String
                rFltr = "SRCEAPPL = ""MI"" AND BTCHTYPE = 3 AND BTCHSTTS = 1"
                ' The cursor is moved before the filtered browse is set up. The first record that
                ' Fetch returns is then taken as the batch to use.
                Me.mAPIBC.GoBottom()
                Me.mAPIBC.Browse(rFltr, False)
                If Me.mAPIBC.Fetch(False) Then
                    'found the open batch - use it.
                    batchFound = True
                End If
            End If
            If Not batchFound Then
                ' RecordGenerate sets up a fresh batch record before its source, description and
                ' type are set and it is inserted.
                mAPIBC.RecordGenerate(False)

                mAPIBC.Fields.FieldByName("SRCEAPPL").SetValue("MI", True)
                mAPIBC.Fields.FieldByName("BTCHDESC").SetValue(rmLocal.GetString("APIBCDesc"), True)
                mAPIBC.Fields.FieldByName("BTCHTYPE").SetValue(3, True) 'Standard  Batch Type
                mAPIBC.Insert()
            End If
            bResult = True
        Catch ex As Exception
            Me.ReportSAEError(ex)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Gets the due date from a batch of AP Invoice.
    ''' </summary>
    ''' <param name="vendorName"></param>
    ''' <param name="txnDate"></param>
    ''' <param name="termsDesc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GetInvoiceDueDate(ByVal vendorName As String, ByVal txnDate As Date, ByRef termsDesc As String) As Date
        Return ComputeInvoiceDueDate(vendorName, txnDate, termsDesc)
    End Function
    ''' <summary>
    ''' Populates the Accpac view variable with AP0012 which contains the relevant 
    ''' tables having field TERMSCODE and CODEDESC is defined. 
    ''' Sets the Acpac view based on TERMSCODE.
    ''' </summary>
    ''' <param name="id"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ReadAPRTA(ByVal id As String) As Boolean
        Dim bRet As Boolean = False
        Dim x As Object
        Try
            ' The view is opened the first time it is needed and kept for later calls.
            If (Me.mAPRTA Is Nothing) Then
                OpenView(Me.mAPRTA, "AP0012", True)
            End If
            Me.mAPRTA.Init()
            '-- This loads empty record buffer so we can set fields to look for
            x = Me.mAPRTA.Fields.FieldByName("TERMSCODE")
            x.SetValue(id, False)
            ' Exists checks the key before Read loads the full record. A missing terms code or an
            ' exception leaves the result False.
            If Me.mAPRTA.Exists() Then
                bRet = Me.mAPRTA.Read(False)
                '--- Try to get a found record
            End If
        Catch ex As Exception
            Me.ReportSAEError(ex)
        Finally
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Computes the dues duate based on from AP Invoice indicated in the Batch but instead of posting it
    ''' would get the due date and deletes the invoice and batch
    ''' </summary>
    ''' <param name="vendorName"></param>
    ''' <param name="txnDate"></param>
    ''' <param name="termsDesc"></param>
    ''' <returns></returns>
    ''' <remarks>This is important because the credit lines that is associated with Accpac are displayed in the UI where the amount is calculated 
    ''' based on the due date of Vendors to consider which is the credit line will be used in the invoice </remarks>
    Private Function ComputeInvoiceDueDate(ByVal vendorName As String, ByVal txnDate As Date, ByRef termsDesc As String) As Date
        ' If logon fails, the caller gets txnDate back as the due date.
        Dim dueDate As Date = txnDate
        Dim logonByThis As Boolean = False
        If Not Me.IsLoggedOn Then
            If Not LogOn(False, False) Then Return dueDate
            logonByThis = True
        End If
        Try
            Me.OpenAPInvoiceBatch()
            '****COMMENT: This section of code creates an invoice and then sets its due date.  

            Me.dbCmpLnk.TransactionBegin()
            If Me.CreateVendor(vendorName) Then
                Me.mAPVEN.Read(False)

                ' termsDesc gets the terms description when the vendor's code is found. Otherwise
                ' it gets the raw code, as long as that code is not null. If the code is null,
                ' termsDesc keeps whatever value the caller passed in.
                If ReadAPRTA(mAPVEN.Fields.FieldByName("TERMSCODE").Value) Then
                    termsDesc = mAPRTA.Fields.FieldByName("CODEDESC").Value
                ElseIf Not IsDBNull(mAPVEN.Fields.FieldByName("TERMSCODE").Value) Then
                    termsDesc = mAPVEN.Fields.FieldByName("TERMSCODE").Value
                End If
                If Me.CreateAPBatch() Then
                    ' An invoice header is generated but never inserted. Its fields are set only
                    ' so the due date can be read back after the vendor, terms code and invoice
                    ' date are in place.
                    mAPIBH.RecordGenerate(False)

                    mAPIBH.Fields.FieldByName("IDVEND").SetValue(vendorName, True)
                    mAPIBH.Fields.FieldByName("TEXTTRX").SetValue(1, True)  'Invoice
                    mAPIBH.Fields.FieldByName("TERMCODE").SetValue(mAPVEN.Fields.FieldByName("TERMSCODE").Value, True)
                    mAPIBH.Fields.FieldByName("DATEINVC").SetValue(txnDate, True)
                    dueDate = mAPIBH.Fields.FieldByName("DATEDUE").Value
                    'NOTE: It is not known why the duedate could be empty intially.
                    'however, it is suspected that the vendor Setup defaults could cause this.
                    If dueDate = Nothing Then
                        Me.mAPIBS.Init()
                        Me.mAPIBS.Browse("", True)
                        If Me.mAPIBS.Fetch(False) Then
                            dueDate = Me.mAPIBS.Fields.FieldByName("DATEDUE").Value
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Me.ReportSAEError(ex)
        End Try
        ' The rollback runs whether or not an exception was caught, but only when a transaction is
        ' still open.
        If Me.dbCmpLnk.TransactionGetLevel() <> 0 Then
            Me.dbCmpLnk.TransactionRollback()
        End If
        ' The method logs off only if it logged on itself, so a session that was already open is
        ' left as it was.
        If logonByThis Then Me.LogOff(False)
        Return dueDate
    End Function
    ''' <summary>
    ''' Reports the Batch Number of APBATCH
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ReportAPBatchNo()
        ' Reads the batch number from mAPIBC's current record. A batch must already be fetched or
        ' inserted there, or the number will not belong to the batch that was used.
        Dim args(0) As String ' Error message parameters
        Dim msg As String ' Error message.
        args(0) = mAPIBC.Fields.FieldByName("CNTBTCH").Value
        msg = MIUtils.MessageReplace(rmLocal, "APBatchMsg", args)
        ' The batch number is added to errTable as an instruction row, not raised as an error.
        InsertErrRow(errTable, MsgType.Instruc, "", msg, 0, "", "", False)
    End Sub


    ''' <summary>
    ''' Check if the force listing feature is turned on for each entity.  
    ''' If so post an error message to alert that posting of invoice will be made after end of day
    ''' </summary>
    ''' <remarks></remarks>
    Private Function CheckAPForceListing() As Boolean
        Dim bRet As Boolean = False
        Dim args(0) As String ' Error message parameters
        Dim msg As String ' Error message.

        Try
            ' This reads the first options record. If none can be fetched, the method returns
            ' False without adding a message.
            OpenView(mAPP01, "AP0001", True)
            mAPP01.Init()

            If Not mAPP01.Fetch(False) Then Exit Try

            If Me.mAPP01.Fields.FieldByName("SWFRCLST").Value = 1 Then
                bRet = True
                ' Like ReportAPBatchNo, this depends on mAPIBC already being on the batch in use.
                args(0) = mAPIBC.Fields.FieldByName("CNTBTCH").Value
                msg = MIUtils.MessageReplace(rmLocal, "APForceBatchListingMsg", args)
                InsertErrRow(errTable, MsgType.Instruc, "", msg, 0, "", "", False)
            End If
        Catch ex As Exception
            Me.ReportSAEError(ex)

        End Try
        Return bRet
    End Function

#End Region

#End Region

#Region "Item Creation"

    ''' <summary>
    ''' Job classes and classes cannot be created through this interface. The class-creation stub
    ''' below always returns False.
    ''' </summary>
    Public Overrides Function CanCreateJobClasses() As Boolean
        Return False
    End Function
    Protected Overrides Function CreateClass(ByVal className As String) As Boolean
        Return False
    End Function

    Public Overrides Function AddInventoryItem(ByVal itemName As String, ByVal descr As String, ByVal cost As Decimal, ByVal unitOfMeasure As String, ByVal templateItem As String, ByVal modifyExisting As Boolean, Optional extendedDescription As String = "") As String
        ' Item creation is not supported here. Callers always get Nothing back instead of an item
        ' reference.
        Return Nothing
    End Function

    ''' <summary>
    ''' Exporting items is not supported through this interface.
    ''' </summary>
    Public Overrides Function CanExportItem() As Boolean
        Return False
    End Function

#End Region

#Region "Check Item Exists in SAE"

    ''' <summary>
    ''' Check item exists in SAE
    ''' </summary>
    ''' <param name="sbmItem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Overrides Function CheckItemExists(ByVal sbmItem As String, ByVal salesItem As String) As Boolean
        Dim bRet As Boolean = False
        Try
            ' The item view is opened again on every call, and Init clears the buffer so that only
            ' ITEMNO is set as the key.
            OpenView(mICITEM, "IC0310", True)
            Me.mICITEM.Init()
            ' Only the first part that SplitItemRef returns for salesItem is used as the item
            ' number. The result is False if that number is missing or an exception occurs.
            Me.mICITEM.Fields.FieldByName("ITEMNO").SetValue(SplitItemRef(salesItem, 0), False)
            bRet = mICITEM.Exists
        Catch ex As Exception
            Me.ReportSAEError(ex)
        Finally
        End Try
        Return bRet
    End Function

#End Region

End Class
