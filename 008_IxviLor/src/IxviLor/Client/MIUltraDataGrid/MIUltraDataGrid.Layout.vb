Imports Infragistics.Win.UltraWinGrid
Imports System.Data
Imports System.Data.SQLClient
Imports IxviLor.Client
Imports IxviLor.ClientGlobals
Imports IxviLor.Client.MISourceComponent
Imports Microsoft.VisualBasic
Imports System.Collections.Generic
Imports System.Reflection
Imports System.IO
Imports System.Web
Imports Infragistics.Win

Namespace IxviLor.Client.MIUltraDataGrid

    Partial Public Class MIUltraDataGrid
        Inherits Infragistics.Win.UltraWinGrid.UltraGrid

#Region "Declarations"

        ' The grid calls layoutChanged () when the layout changes.
        ' It also occurs when we programmatically change the sort order,
        ' or regroup. We need a way of detecting these changes to
        ' skip the function. Otherwise the app gets into a vicious loop.


        'Control components added at runtime via code


        'must protect this from concurrent operations

#End Region

#Region "Layout/Sort Persistence"

        ''' <summary>
        ''' Writes the width and visible position of each visible band-0 column, and the band's sort
        ''' list, into the shared layout XML. Entries are keyed by form name, grid Name, table name
        ''' and Tag, the same keys GetGridLayoutInfo and HasGridLayoutInfo match on. Hidden columns
        ''' are skipped, so the values already stored for them stay as they were.
        ''' </summary>
        Private Sub SetGridLayoutInfo()
            ' set the layout info for this grid in DataGridInfo
            ' make sure we have parents and that we're not just initializing
            If initializingLayout Then Return

            ' A form name is needed as the top-level key. The grid's own top-level control wins,
            ' and the default parent is used only when the grid is not yet on a form.
            If Not Me.TopLevelControl Is Nothing OrElse Not String.IsNullOrEmpty(_defaultParent) Then

                Dim parentForm As String
                If Me.TopLevelControl Is Nothing Then
                    parentForm = _defaultParent
                Else
                    parentForm = Me.TopLevelControl.Name
                End If
                Dim tableName As String = Me.DataMember
                ' When DataMember is Nothing, the name of a bound DataTable is used instead. With
                ' no DataMember and no DataTable there is no table key, so nothing is saved.
                If tableName Is Nothing AndAlso Not Me.DataSource Is Nothing AndAlso TypeOf Me.DataSource Is DataTable Then
                    tableName = CType(Me.DataSource, DataTable).TableName
                ElseIf tableName Is Nothing Then
                    Return
                End If

                Dim layoutinfo As IxviLor.ClientGlobals.UILayoutInfo = IxviLor.ClientGlobals.MIConfigManager.LayoutInfo
                Dim column As UltraGridColumn

                For Each column In Me.DisplayLayout.Bands(0).Columns
                    If column.Hidden Then Continue For

                    Dim nd As Xml.XmlElement = layoutinfo.FindColumnNode(parentForm, Me.Name, tableName, Me.Tag, column.Key, True)
                    If nd Is Nothing Then Continue For

                    ' Both values are stored as text. GetGridLayoutInfo converts them back with
                    ' CType to Integer when it restores the layout.
                    nd.SetAttribute("position", column.Header.VisiblePosition.ToString)
                    nd.SetAttribute("width", column.Width.ToString)

                Next

                ' Now write out the sort info.
                Dim sortInfo As String = ""

                ' Builds a comma-separated list of "key direction" pairs in sort order. For
                ' example, partId ascending then qty descending gives "partId ASC, qty DEC".
                ' GetGridLayoutInfo splits this on commas and then on the space, and treats only
                ' "DEC" as descending.
                For Each COL As UltraGridColumn In Me.DisplayLayout.Bands(0).SortedColumns
                    If sortInfo.Length > 0 Then sortInfo &= ", "

                    sortInfo &= COL.Key

                    If COL.SortIndicator = SortIndicator.Ascending Then
                        sortInfo &= " ASC"
                    Else
                        sortInfo &= " DEC"
                    End If

                Next

                ' The sort attribute is written only when at least one column is sorted. When
                ' nothing is sorted, the stored value is left as it was.
                If sortInfo.Length > 0 Then

                    Dim nd As Xml.XmlElement = layoutinfo.FindGridNode(parentForm, Me.Name, tableName, Me.Tag, True)
                    If Not nd Is Nothing Then

                        nd.SetAttribute("sort", sortInfo)

                    End If

                End If

            End If

        End Sub

        ''' <summary>
        ''' Reports whether the layout XML holds a grid entry matching this grid's form, Name, table
        ''' and Tag. It uses the same key rules as GetGridLayoutInfo, but it searches every "grids"
        ''' element under the form node, not just the first one.
        ''' </summary>
        Public Function HasGridLayoutInfo() As Boolean
            If Me.TopLevelControl Is Nothing And String.IsNullOrEmpty(_defaultParent) Then Return False

            Dim parentForm As String
            If Me.TopLevelControl Is Nothing Then
                parentForm = _defaultParent
            Else
                parentForm = Me.TopLevelControl.Name
            End If
            Dim sctl As String = Me.Name
            Dim tableName As String = Me.DataMember
            If tableName Is Nothing AndAlso Not Me.DataSource Is Nothing AndAlso TypeOf Me.DataSource Is DataTable Then
                tableName = CType(Me.DataSource, DataTable).TableName
            ElseIf tableName Is Nothing Then
                Return False
            End If
            ' The False argument is passed here and in GetGridLayoutInfo when only looking up
            ' existing entries. SetGridLayoutInfo passes True to its lookups.
            Dim FormNode As System.Xml.XmlElement = IxviLor.ClientGlobals.MIConfigManager.LayoutInfo.FindFormNode(parentForm, False)
            If FormNode Is Nothing Then Return False

            Dim nd As Xml.XmlElement, gr As Xml.XmlElement
            For Each nd In FormNode.ChildNodes()
                If nd.Name = "grids" Then
                    For Each gr In nd.ChildNodes
                        Dim tag As String = gr.GetAttribute("tag")
                        ' A missing tag attribute is compared as an empty string, so an entry
                        ' without a tag can match a grid whose Tag compares equal to "".
                        If tag Is Nothing Then tag = ""
                        If gr.Name = "grid" AndAlso _
                           gr.GetAttribute("name") = sctl AndAlso _
                           gr.GetAttribute("table") = tableName AndAlso _
                           tag = Me.Tag Then

                            Return True
                        End If
                    Next
                End If
            Next

            Return False
        End Function
        ''' <summary>
        ''' Sets initializingLayout around the restore. Widths, positions and sorts applied by
        ''' GetGridLayoutInfo raise layout changes, and SetGridLayoutInfo returns early on this flag
        ''' instead of writing those values straight back.
        ''' </summary>
        Public Sub ReloadGridLayout(Optional restoreSorts As Boolean = False)
            initializingLayout = True
            GetGridLayoutInfo(restoreSorts)
            initializingLayout = False
        End Sub

        ''' <summary>
        ''' Restores widths, positions and, when asked, sorts from the first grid entry matching
        ''' this grid's form, Name, table and Tag. The lookup keys are built the same way
        ''' SetGridLayoutInfo builds them when saving.
        ''' </summary>
        Private Sub GetGridLayoutInfo(Optional ByVal restoreSorts As Boolean = False)
            If Me.TopLevelControl Is Nothing And String.IsNullOrEmpty(_defaultParent) Then Return

            Dim parentForm As String
            If Me.TopLevelControl Is Nothing Then
                parentForm = _defaultParent
            Else
                parentForm = Me.TopLevelControl.Name
            End If

            Dim sctl As String = Me.Name
            Dim tableName As String = Me.DataMember

            If tableName Is Nothing AndAlso Not Me.DataSource Is Nothing AndAlso TypeOf Me.DataSource Is DataTable Then
                tableName = CType(Me.DataSource, DataTable).TableName
            ElseIf tableName Is Nothing Then
                Return
            End If

            Dim FormNode As System.Xml.XmlElement = IxviLor.ClientGlobals.MIConfigManager.LayoutInfo.FindFormNode(parentForm, False)
            If FormNode Is Nothing Then Return

            Dim nd As Xml.XmlElement, gr As Xml.XmlElement
            For Each nd In FormNode.ChildNodes()
                If nd.Name = "grids" Then
                    For Each gr In nd.ChildNodes
                        ' find grid information
                        Dim tag As String = gr.GetAttribute("tag")
                        If tag Is Nothing Then tag = ""
                        If gr.Name = "grid" AndAlso _
                           gr.GetAttribute("name") = sctl AndAlso _
                           gr.GetAttribute("table") = tableName AndAlso _
                           tag = Me.Tag Then

                            Dim cols As Xml.XmlElement = CType(gr.SelectSingleNode("columns"), Xml.XmlElement)
                            If Not cols Is Nothing Then
                                ' Keyed by saved position, so positions are applied in ascending
                                ' order after every width has been set. For example, saved
                                ' positions 2, 0, 1 are applied as 0, 1, 2.
                                Dim positions As New SortedList(Of Integer, String)
                                Dim cnd As Xml.XmlElement
                                For Each cnd In cols.ChildNodes
                                    ' Each column is handled on its own. An unknown column name,
                                    ' or a value that is not a number, skips only that column. The
                                    ' width is set before the position is recorded, so a column
                                    ' whose position fails to parse still keeps its restored
                                    ' width.
                                    Try
                                        Dim fname As String = cnd.GetAttribute("name")
                                        Me.DisplayLayout.Bands(0).Columns(fname).Width = CType(cnd.GetAttribute("width"), Integer)
                                        ' SortedList.Add throws on a duplicate key. A second
                                        ' column saved with the same position is therefore caught
                                        ' and left where it is.
                                        positions.Add(CType(cnd.GetAttribute("position"), Integer), fname)
                                    Catch ex As Exception
                                    End Try
                                Next

                                For Each pos As KeyValuePair(Of Integer, String) In positions
                                    Try
                                        Me.DisplayLayout.Bands(0).Columns(pos.Value).Header.VisiblePosition = pos.Key
                                    Catch ex As Exception
                                    End Try
                                Next
                            End If

                            ' set sort info
                            Dim sortInfo As String = gr.GetAttribute("sort")
                            ' Sorts are restored only when the caller asks for them and the stored
                            ' attribute is not blank. ResetGridLayout passes False, so a reset
                            ' keeps the sort-clearing it has just done.
                            If restoreSorts AndAlso (Not sortInfo Is Nothing AndAlso sortInfo.Trim.Length > 0) Then
                                ' clear any sorts currently in place
                                Me.DisplayLayout.Bands(0).SortedColumns.Clear()
                                Dim sortings As String() = sortInfo.Split(","c)
                                Dim sort As String
                                For Each sort In sortings
                                    ' Each entry such as "qty DEC" becomes the pieces key and
                                    ' direction. An entry without a direction throws on pieces(1),
                                    ' and that column is skipped.
                                    Dim pieces As String() = sort.Trim.Split(" "c)
                                    Try
                                        ' On an error, this might be a grid from a previous version of the grid.xml file
                                        Dim column As Infragistics.Win.UltraWinGrid.UltraGridColumn = Me.DisplayLayout.Bands(0).Columns(pieces(0))
                                        ' The second argument is the descending flag, so any text
                                        ' other than "DEC" sorts ascending. The third argument,
                                        ' False, adds the column without grouping by it.
                                        Me.DisplayLayout.Bands(0).SortedColumns.Add(column, pieces(1) = "DEC", False)
                                    Catch ex As Exception
                                    End Try
                                Next
                            End If

                            ' Stops at the first matching grid entry. Any later duplicates are
                            ' never read.
                            Return
                        End If
                    Next

                    ' Only the first "grids" element under the form is searched. If it has no
                    ' match, the method returns without looking at any other "grids" element.
                    Return
                End If
            Next

        End Sub

#End Region

#Region "Layout Resetting"

        ''' <summary>
        ''' Raised at the end of ResetGridLayout, after the default widths and positions are back
        ''' and the new snapshot has been taken.
        ''' </summary>
        Public Event LayoutReset As LayoutResetEventHandler

        ''' <summary>
        ''' Returns the grid to the snapshot taken by SetDefaultLayoutInfo. It clears sorts, pinning
        ''' and grouping, reapplies stored widths and positions without sorts, reapplies the
        ''' access-based hiding, and then forces each snapshot column back to its default position
        ''' and width.
        ''' </summary>
        Overridable Shadows Sub ResetGridLayout()
            If defaultLayoutInfo Is Nothing Then Return

            initializingLayout = True
            ' Saves the previous rendering flag so the caller's state is restored afterwards, not
            ' simply set to False.
            Dim saveRendering As Boolean = _rendering
            _rendering = True ' don't respond to InitializeLayout calls while we do this.

            ApplyVisibilityFromLayout()
            Me.DisplayLayout.Bands(0).SortedColumns.Clear()
            ' True keeps the saved pinning attribute in the layout XML, so only the grid on screen
            ' loses its fixed columns.
            ClearPinning(True)
            ClearGrouping(True)

            GetGridLayoutInfo(False)

            initializingLayout = False

            ' Default values don't know about permissions. So call the following now that initializing is turned off and 
            ' we are no longer receiving calls to InitializeLayout

            RemoveRestrictedFieldsFromChooser()
            HideNoAccessColumns()

            Me.SuspendLayout()

            For Each c As GridColumnLayoutInfo In defaultLayoutInfo
                ' There is no Try here. A snapshot column that no longer exists in band 0 throws
                ' out of the reset, and the flag restore, new snapshot and LayoutReset event after
                ' this loop are then skipped.
                Me.DisplayLayout.Bands(0).Columns(c.name).Header.VisiblePosition = c.position
                Me.DisplayLayout.Bands(0).Columns(c.name).Width = c.width
            Next

            _rendering = saveRendering

            ' Takes a fresh snapshot after the access-based hiding. Columns hidden at this point
            ' are left out, so later resets do not position or size them.
            SetDefaultLayoutInfo()

            RaiseEvent LayoutReset()
            Me.ResumeLayout()

        End Sub

        ''' <summary>
        ''' Finds the table_col entry whose mapping matches the column key in invariant upper case.
        ''' SingleOrDefault returns Nothing when nothing matches and throws when more than one entry
        ''' matches.
        ''' </summary>
        Private Sub ApplyColumnStyle(ByVal c As UltraGridColumn)


            ' Convert the column styles to fields
            Dim column As IxviLor.ClientGlobals.DataGridCtl = (From gridcolumn In table_col
                                                             Where gridcolumn.ColumnName.ToUpper(System.Globalization.CultureInfo.InvariantCulture) = c.Key.ToUpper(System.Globalization.CultureInfo.InvariantCulture)).SingleOrDefault


            ' When no definition exists, one is built from the field's display format for this
            ' DataMember and the column's current width. Otherwise only the existing definition's
            ' preferred width is updated to the current width.
            If column Is Nothing Then
                Dim t_ds As String = IxviLor.ClientGlobals.MIUtils.FieldDispFormat(Me.DataMember, c.Key)
                column = New IxviLor.ClientGlobals.DataGridCtl(Me.DataMember, c.Key, t_ds, False, Nothing, Nothing, Nothing, Nothing, Nothing, "", True, c.Width, False, "", Nothing, False, 0, False, Nothing, False, False, True, False)
            Else
                column.PreferredColumnWidth = c.Width
            End If

            SetDatagridColumnStyle(column)

        End Sub

        ''' <summary>
        ''' Records key, visible position and width for every visible band-0 column, replacing any
        ''' earlier snapshot. Hidden columns are left out.
        ''' </summary>
        Private Sub SetDefaultLayoutInfo()

            defaultLayoutInfo = New ArrayList
            Dim column As UltraGridColumn
            For Each column In Me.DisplayLayout.Bands(0).Columns
                If column.Hidden = True Then Continue For

                defaultLayoutInfo.Add(New GridColumnLayoutInfo(column.Key, column.Header.VisiblePosition, column.Width))
            Next

        End Sub

        ''' <summary>
        ''' Hides columns based on licence checks, the bound table and the hosting form or parent
        ''' control. The whole body is in one Try with an empty Catch, so any failure, such as a
        ''' missing top-level control below, silently skips every hide after that point.
        ''' </summary>
        Public Sub HideNoAccessColumns()

            Try

                Dim assy As Assembly
                Dim fi As FileInfo
                Dim param As Object()

                ' Locates the folder of the running assembly. The extra assembly is used only when
                ' its file sits in that same folder.
                fi = New FileInfo(Assembly.GetExecutingAssembly.Location)


                'hack for the build which has the SOApp which executes in production with IxviLorProduction but with
                'sources checked out we need to check for the existence of the mitablemaintenance assembly and not rely on Client.Sources
                If (New FileInfo(fi.DirectoryName & "\mitablemaintenance.dll")).Exists Then

                    assy = System.Reflection.Assembly.Load("mitablemaintenance")
                    param = Nothing
                    ' The instance is held as Object, so HideNoAccessColumns on it is resolved by
                    ' late binding at run time and receives this grid.
                    Dim obj As Object = Activator.CreateInstance(assy.GetType("GallaLio.MIFormUtils"), param)
                    obj.HideNoAccessColumns(Me)
                End If


                ' Hide some columns if no access.
                ' We should have a better way of doing this

                ' If not authorized as an Admin, Supervisor or Licensed user, then you can't look at the prices.
                Dim Access As Integer = 3
                Dim AllowWebQuery As Boolean = False
                Dim sMsgLic As String = Nothing

                ' When the licence check fails, price-related columns are hidden. Names that are
                ' not keys in band 0 are ignored by HideColumn, so one shared list covers every
                ' table.
                If Not IxviLor.ClientGlobals.MIPermissions.CheckLicense(Access, AllowWebQuery, sMsgLic) Then
                    'Access denied.
                    HideColumn("pohId")
                    HideColumn("xvarPOId") 'common column in MIPOH, PODTL, MIPOD, MIPOC
                    HideColumn("poId")
                    ' Keys containing "@", ">" or "," are matched literally against column keys,
                    ' exactly as written.
                    HideColumn("tranDate,userId,entry@MILOGH>xvarPOId")
                    HideColumn("poDtl")
                    HideColumn("mipodc")
                    HideColumn("mipodcSansS")
                    HideColumn("CEA")
                    HideColumn("suplPref")
                    HideColumn("supl_0")
                    HideColumn("poUOfM")
                    HideColumn("ordLstDate")
                    HideColumn("ordLstDt")
                    HideColumn("entry")
                    HideColumn("podQty")
                    'Additional columns can be added via select case below per table:

                End If

                ' These per-table hides run whether or not the licence check passed.
                Select Case Me.DataMember
                    Case "MIILOC"
                        HideColumn("itemId@MIITEM>sales")
                    Case "MIITEM"
                        HideColumn("sales")
                    Case "MILOGH"
                        HideColumn("xvarSOId")
                    Case "MIMOH"
                        HideColumn("oeOrdNo")
                        If Not _canReadSalesOrders Then HideColumn("oeOrdNo_unbound")
                        HideColumn("buildSales")

                    Case "MIWOH"
                        HideColumn("oeOrdNo")
                        'Show this column only when there are Sales Orders present.
                        If _canReadSalesOrders Then
                            'Do not call hide it again.
                        Else
                            HideColumn("oeOrdNo_unbound")
                        End If
                    Case "MIWOD"
                        HideColumn("oeOrdNo")
                        HideColumn("partId@MIITEM>sales")
                        HideColumn("icLoc")
                    Case "MISLHIST"
                        HideColumn("xvarSOId")
                        ' Reading Name throws when the grid has no top-level control. The
                        ' exception is caught by the outer Catch and skips the remaining hides.
                        Select Case Me.TopLevelControl.Name
                            Case "MISLNumbers"
                                Select Case Me.Name
                                    Case "WhereUsedDataGrid"
                                        HideColumn("xvarSOId_unbound")
                                End Select
                        End Select
                    Case "MIPOD"
                        HideColumn("cInvoiced")
                        HideColumn("invoiced")

                        Dim parentToplevelName As String = Me.TopLevelControl.Name
                        ' Matches on the full type name of the grid's immediate parent control. A
                        ' grid placed inside a Panel on a form therefore falls into the Panel
                        ' case, not the form's case.
                        Dim gridParentName As String = Me.Parent.GetType.FullName

                        ' ordered stays visible only on the listed forms and on the overdue-PO
                        ' dashboard parent. Every other host hides it.
                        If Not parentToplevelName.Equals("Finder") AndAlso Not parentToplevelName.Equals("MIBuyRequirement") AndAlso _
                           Not parentToplevelName.Equals("MIItemDetails") AndAlso Not parentToplevelName.Equals("MIJobDetails") AndAlso _
                           gridParentName <> "IxviLorDashboards.MICustomAlert1Dashboard" Then
                            HideColumn("ordered")
                        End If

                        Select Case gridParentName     'via the parent control's namespace
                            Case "GallaLio.MIPOReceive"
                                HideColumn("received")
                                HideColumn("jobId")
                                HideColumn("locId")
                                HideColumn("qInvoiced")
                            Case "GallaLio.MIPOExpedite"
                                HideColumn("received")
                                HideColumn("qInvoiced")
                            Case "GallaLio.MIPOClose"
                                HideColumn("received")
                                HideColumn("closeAddCostSrc")
                                HideColumn("adCost")
                                HideColumn("qInvoiced")
                            Case "GallaLio.MIPOInvoice"
                                HideColumn("invoicedPOUnits")
                                HideColumn("amtToInvoiceSrc")
                                HideColumn("taxAmtToInvoiceSrc")
                            Case "System.Windows.Forms.Panel"
                                HideColumn("dStatus")
                                HideColumn("received")
                                HideColumn("unitWgt")
                                HideColumn("adCost")
                                HideColumn("qInvoiced")
                            Case "IxviLorDashboards.MICustomAlert1Dashboard" 'Overdue POs
                                HideColumn("podId")
                                HideColumn("pohRev")

                        End Select
                    Case "MIPOC"
                        HideColumn("amtInvoiced")
                        HideColumn("descr")
                        HideColumn("poDate")
                        HideColumn("poDate_dateunbound")
                    Case "MISCHAUT"
                        HideColumn("SOId")
                    Case "MIMTBD"
                        HideColumn("xvarICId")
                End Select


            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' IndexOf returns -1 for a key that is not in band 0. In that case nothing happens instead
        ''' of the indexer throwing.
        ''' </summary>
        Public Sub HideColumn(ByVal columnName As String)
            If Me.DisplayLayout.Bands(0).Columns.IndexOf(columnName) <> -1 Then
                Me.DisplayLayout.Bands(0).Columns(columnName).Hidden = True
            End If
        End Sub

        ''' <summary>
        ''' Counterpart of HideColumn, with the same rule that unknown keys are ignored.
        ''' </summary>
        Public Sub ShowColumn(ByVal columnName As String)
            If Me.DisplayLayout.Bands(0).Columns.IndexOf(columnName) <> -1 Then
                Me.DisplayLayout.Bands(0).Columns(columnName).Hidden = False
            End If
        End Sub

        ''' <summary>
        ''' Deletes the active or first selected row through the grid and the binding's
        ''' CurrencyManager. It then renumbers lineNbr when the table has one, reselects a nearby
        ''' row, and raises the after-delete and count events.
        ''' </summary>
        Public Sub DeleteSelectedGridRow()
            ' Delete command
            Dim cancel As Boolean = False
            ' Handlers can set cancel to stop the delete before anything is changed.
            RaiseEvent BeforeDeleteLine(Me, cancel)

            If cancel Then Exit Sub
            If Me.Selected.Rows.Count > 0 Then
                ' The first selected row becomes the active row, so the deletion below acts on the
                ' row the user picked.
                Me.ActiveRow = Me.Selected.Rows(0)
            End If

            If Me.ActiveRow Is Nothing Then
                MsgBox(rmLocal.GetString("selectRowFirst"), MsgBoxStyle.Information)
                Exit Sub
            End If

            Dim dmTable As String = Me.DataMember
            Dim cm As CurrencyManager = CType(Me.BindingContext(mySource, dmTable), CurrencyManager)
            ' Commits any pending edit before the delete runs.
            cm.EndCurrentEdit()
            Me.PerformAction(UltraGridAction.DeleteRows)

            Dim r As DataRowView
            Dim [rem] As Integer
            Dim il As Integer
            If cm.Count <> 0 Then
                r = CType(cm.Current, DataRowView)
                [rem] = cm.Position
                ' The current CurrencyManager row and the grid index of the active row are
                ' captured before RemoveAt. r is passed to AfterDeleteLine, and il is used to
                ' reselect a row afterwards.
                il = Me.ActiveRow.Index
                cm.RemoveAt([rem])

                'A criteria to avoid the change in position parameters for the line number.  This complicates every form and so I made it elegant by fixing the main Datagrid
                'component
                If mySource.DS.Tables(dmTable).Columns.Contains("lineNbr") AndAlso cm.Count > 0 Then
                    Dim v As DataView = CType(cm.List, DataView)
                    v.Sort = "lineNbr"
                    ' Source events for this table are switched off while lineNbr values change,
                    ' and switched back on once renumbering is done.
                    mySource.EnabledEvents(dmTable, False)
                    Dim drs(cm.Count - 1) As DataRowView
                    ' The rows are copied into an array first. Changing lineNbr, which is the
                    ' view's sort key, would otherwise reorder the view while the loop is still
                    ' walking it.
                    v.CopyTo(drs, 0)
                    For i As Integer = 0 To cm.Count - 1
                        drs(i)("lineNbr") = i + 1
                    Next
                    mySource.EnabledEvents(dmTable, True)
                End If

                cm.EndCurrentEdit()

                Dim code As Integer = 1
                ' In VB, True converts to -1 and 1 And -1 is 1, so this branch runs exactly when
                ' rows remain.
                If ((1 And (cm.Count > 0)) <> 0) Then
                    ' Keeps the index within the remaining rows. For example, deleting index 4 of
                    ' 5 rows leaves 4 rows, so il becomes 3.
                    If il > Me.Rows.Count - 1 Then il = Me.Rows.Count - 1 ' Grid is zero based
                    Me.ActiveRow = Me.Rows(il)
                    Me.Rows(il).Selected = True
                End If

                ' code is set to 1 just above, so both events fire whenever the CurrencyManager
                ' had rows to remove.
                If code Then
                    RaiseEvent AfterDeleteLine(Me, r)
                    RaiseEvent CountChanged(Me)
                End If
            End If
        End Sub

#End Region

#Region "Control Cleanup"

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                ' Controls added at run time are disposed only on an explicit dispose, not during
                ' finalization.
                DisposeAddedComponents()
                myCM = Nothing
            End If

            MyBase.Dispose(disposing)
        End Sub

        Public Sub DisposeAddedComponents()
            ' Clearing the list after disposing means a second call finds nothing and does not
            ' dispose the same controls twice.
            For Each ctl As Control In addedComponents
                ctl.Dispose()
            Next
            addedComponents.Clear()
        End Sub

#End Region

#Region "Clear Column Pinning"

        ''' <summary>
        ''' Unfixes every fixed header in band 0. When preserveSaved is False, it also blanks the
        ''' stored pinning attribute for this grid's form, Name, DataMember and Tag.
        ''' </summary>
        Public Sub ClearPinning(Optional preserveSaved As Boolean = True)
            ' gets rid of any fixed columns
            Dim rendering As Boolean = _rendering
            ' The rendering flag is held True while headers change and restored to its previous
            ' value afterwards.
            _rendering = True
            For Each column As UltraGridColumn In From column1 As UltraGridColumn In Me.DisplayLayout.Bands(0).Columns Where column1.Header.Fixed
                column.Header.Fixed = False
            Next
            ' The stored attribute is changed only when the caller asks for it and a form name is
            ' available as the key.
            If Not preserveSaved AndAlso (Not Me.TopLevelControl Is Nothing OrElse Not String.IsNullOrEmpty(_defaultParent)) Then
                ' Save info to config
                Dim sctl As String = Me.Tag
                Dim parentform As String = If(Me.TopLevelControl Is Nothing, _defaultParent, Me.TopLevelControl.Name)
                ' Uses the same form-name fallback as the other layout methods.
                IxviLor.ClientGlobals.MIConfigManager.LayoutInfo.FindGridNode(parentform, Me.Name, Me.DataMember, sctl, True).SetAttribute("pinning", "")
            End If

            _rendering = rendering

        End Sub

#End Region

    End Class

End Namespace
