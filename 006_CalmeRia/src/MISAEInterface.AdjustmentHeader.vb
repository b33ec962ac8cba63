Partial Public Class MISAEInterface
	Inherits MIAccountingInterface

    ''' <summary>
    ''' Returns a Boolean boxed as Object. It is True only when the item key exists and the read
    ''' succeeds; an exception is reported and yields False.
    ''' </summary>
    Private Function ReadSalesItem(ByVal salesId As Object) As Object

        Dim itemExists As Boolean = False

        Try
            mICITEM.Init()
            ' The key is set after Init, so Exists and Read look up this item number.
            mICITEM.Fields.FieldByName("ITEMNO").SetValue(salesId, False)
            If mICITEM.Exists Then
                itemExists = mICITEM.Read(False)
            End If
        Catch ex As Exception
            ReportSAEError(ex)
        End Try

        Return itemExists

    End Function

    ''' <summary>
    ''' Steps run in a fixed order: open and compose the views, find a free batch entry, process,
    ''' then fill the header fields. Any early exit returns False.
    ''' </summary>
    Private Function CreateICAdjustmentHeader(ByVal transDate As DateTime, ByVal sdesc As String, ByVal sref As String) As Boolean
        Dim sdocnum As String
        Dim succeeded As Boolean = False

        Try
            If Not ICOpenAdjustmentBatch Then Exit Function

            ' Initialize the IC Adjustment batch file.
            If Not InitICAdjustmentBatch() Then Exit Function

            ' Process runs before the header fields are written, so the values below are set after
            ' it.
            mICADEH.Fields.FieldByName("PROCESSCMD").SetValue(1, False)
            mICADEH.Process()

            ' The document number is the current date and time as text. Its format follows the
            ' current culture.
            sdocnum = Now().ToString
            mICADEH.Fields.FieldByName("DOCNUM").SetValue(sdocnum, True)
            mICADEH.Fields.FieldByName("HDRDESC").SetValue(sdesc, False)
            mICADEH.Fields.FieldByName("TRANSDATE").SetValue(transDate, True)
            mICADEH.Fields.FieldByName("REFERENCE").SetValue(sref, False)

            succeeded = True
        Catch ex As Exception
            ReportSAEError(ex)
        End Try

        Return succeeded
    End Function

    Private Function ICOpenAdjustmentBatch() As Boolean
        Dim succeeded As Boolean = False
        ' Arrays are sized to the number of views passed to each Compose call.
        Dim hdrRecArray As Array = CreateAccpacCmpList(2)
        Dim detRecArray As Array = CreateAccpacCmpList(1)

        Try
            If msAccpacICVersion.Trim.Length = 0 Then
                msAccpacICVersion = GetApplicationVersion("IC")
            End If

            If msAccpacICVersion.Trim.Length = 0 Then Exit Function

            ' This is an ordinal string comparison, not a numeric one.
            If msAccpacICVersion < SAE_VERSION Then Exit Function

            OpenView(mICADEH, "IC0120", True)
            OpenView(mICADEHO, "IC0125", True)
            OpenView(mICADED, "IC0110", True)
            OpenView(mICADEDO, "IC0115", True)
            OpenView(mICITEM, "IC0310", True)
            OpenView(mICUNIT, "IC0750", True)
            OpenView(mICCOST, "IC0260", True)
            OpenView(mICLOC, "IC0370", True)
            OpenView(mICILOC, "IC0290", True)
            OpenView(mGLAMF, "GL0001", True)

            ' The header is composed with the detail and header optional-field views. The header
            ' optional-field view is composed back to the header.
            hdrRecArray(0) = mICADED
            hdrRecArray(1) = mICADEHO
            detRecArray(0) = mICADEH
            mICADEH.Compose(hdrRecArray)
            mICADEHO.Compose(detRecArray)
            ' detRecArray is reused. It must change only after mICADEHO.Compose has taken the
            ' header, and it then holds the detail view for the detail optional-field, serial and
            ' lot views.
            detRecArray(0) = mICADED
            mICADEDO.Compose(detRecArray)

            Dim detailRecArray As Array

            '
            ' Need to also attach IC0117 (adjustment serial numbers) and IC0113 (adjustment lots
            ' if the SAE version is 2008 (5.6A) or greater.
            '
            If msAccpacICVersion >= "56A" Then
                OpenView(mICADEDS, "IC0117", True)
                OpenView(mICADEDL, "IC0113", True)
                ' Slots 8 and 9 exist only in the 10-element array. Older versions get 8 slots,
                ' filled 0 to 7 below.
                detailRecArray = CreateAccpacCmpList(10)
                detailRecArray(8) = mICADEDS
                detailRecArray(9) = mICADEDL
                mICADEDS.Compose(detRecArray)
                mICADEDL.Compose(detRecArray)
            Else
                detailRecArray = CreateAccpacCmpList(8)
            End If

            detailRecArray(0) = mICADEH
            detailRecArray(1) = mICITEM
            detailRecArray(2) = mICLOC
            detailRecArray(3) = mICILOC
            detailRecArray(4) = mICUNIT
            detailRecArray(5) = mGLAMF
            detailRecArray(6) = mICCOST
            detailRecArray(7) = mICADEDO

            ' The detail view is composed with every related view, including the serial and lot
            ' views when present.
            mICADED.Compose(detailRecArray)

            succeeded = True
        Catch ex As Exception
            ReportSAEError(ex)
        End Try

        Return succeeded
    End Function

    ''' <summary>
    ''' Succeeds when a free ADJENSEQ entry is found.
    ''' </summary>
    Private Function InitICAdjustmentBatch() As Boolean

        Dim succeeded As Boolean = False
        Dim blnFirst As Boolean = True
        Dim lngFirstBatchNo As Integer
        Dim lngBatchNo As Integer = 0

        ' lngBatchNo advances by one on each pass until no header exists for it. If it comes
        ' back to the first number tried, the overflow is logged and False is returned.
        Do
            mICADEH.Fields.FieldByName("ADJENSEQ").SetValue(lngBatchNo, True)
            mICADEH.Init()
            If Not mICADEH.Exists Then
                succeeded = True
                Exit Do
            Else
                If blnFirst Then
                    lngFirstBatchNo = lngBatchNo
                    blnFirst = False
                Else
                    If (lngBatchNo = lngFirstBatchNo) Then
                        ' Adds a localized overflow message to errTable.
                        MIAccountingInterface.InsertErrRow(errTable, 1, "", rmLocal.GetString("ICAdjustmentSeqNoOverflow"), 0, "", "", False)
                        Exit Do
                    End If
                End If
                lngBatchNo += 1
            End If
        Loop

        Return succeeded

    End Function

End Class
