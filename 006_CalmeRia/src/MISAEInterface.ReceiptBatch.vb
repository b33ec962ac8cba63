Option Strict Off
Option Explicit On


Partial Public Class MISAEInterface
    Inherits MIAccountingInterface

    Private Function ICOpenReceiptBatch() As Boolean
        Dim bResult As Boolean = False
        Dim viewsToOpen As Array = CreateAccpacCmpList(2)
        Dim receiptViews As Array = CreateAccpacCmpList(1)

        Try

            ' First get the version
            If msAccpacICVersion.Trim.Length = 0 Then msAccpacICVersion = GetApplicationVersion("IC")

            ' A plain string comparison decides this, so "52A" skips the link and "60A" proceeds.
            If msAccpacICVersion.Trim.Length = 0 OrElse msAccpacICVersion < SAE_VERSION Then

                Exit Try ' we will skip inventory integration

            Else
                ' We are dealing with VERSION 5.3 or up!
                OpenView(mICREEH, "IC0590", True) ' Receipt range
                OpenView(mICREEHO, "IC0595", True) ' open receipt
                OpenView(mICREED, "IC0580", True) ' Detail on receipt rng
                OpenView(mICREEDO, "IC0585", True) ' open receipt det

                ' open the other views that will be needed
                OpenView(mICITEM, "IC0310", True) ' Inventory items
                OpenView(mICUNIT, "IC0750", True) ' Unit of measure
                OpenView(mICCATG, "IC0210", True) ' Item categories
                OpenView(mICLOC, "IC0370", True) ' locations
                OpenView(mICILOC, "IC0290", True) ' Item-loc info

                ' At this point the two-slot list feeds the header composition with the detail and
                ' open-header views.
                viewsToOpen(0) = mICREED
                viewsToOpen(1) = mICREEHO

                receiptViews(0) = mICREEH
                mICREEH.Compose(viewsToOpen)

                mICREEHO.Compose(receiptViews)

                ' The one-slot list is reused: it now holds the detail view for the open-detail
                ' view and for any serial-lot views.
                receiptViews(0) = mICREED
                mICREEDO.Compose(receiptViews)

                ' If we are at VERSION 6.0 or higher, open two more views for serial-lot tracking
                If msAccpacICVersion >= "56A" Then
                    OpenView(mICREEDS, "IC0587", True)
                    OpenView(mICREEDL, "IC0582", True)

                    ' Slots 0 to 6 are filled after the If, so both branches share that code.
                    viewsToOpen = CreateAccpacCmpList(9) ' 7 + 2 more

                    viewsToOpen(7) = mICREEDS
                    viewsToOpen(8) = mICREEDL
                    mICREEDS.Compose(receiptViews)
                    mICREEDL.Compose(receiptViews)

                Else

                    viewsToOpen = CreateAccpacCmpList(7)

                End If
                viewsToOpen(0) = mICREEH
                viewsToOpen(1) = mICITEM
                viewsToOpen(2) = mICUNIT
                viewsToOpen(3) = mICCATG
                viewsToOpen(4) = mICLOC
                viewsToOpen(5) = mICILOC
                viewsToOpen(6) = mICREEDO

                ' The detail view joins the header, the lookups, open-detail and any serial-lot
                ' views.
                mICREED.Compose(viewsToOpen)

                bResult = True
            End If

        Catch ex As Exception
            ReportSAEError(ex)
        End Try

        ' False means the link was skipped or an error was reported.
        Return bResult
    End Function

End Class
