Namespace GallaLio
Partial Public Class MIQueryBuilder
    Inherits MIFormEventsBase
    'used for localization
    Private asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
    ''' <summary>
    ''' The resource manager's base name is built by appending the culture code to this prefix, so
    ''' resources must be named to match, for example "Res" followed by "ENG".
    ''' </summary>
    Private resName As String = "Res"
    ''' <summary>
    ''' The three-letter ISO code of the application's current culture is upper-cased, so an English
    ''' culture gives "ENG". It is read once, when the form is built, so later culture changes do
    ''' not affect this instance.
    ''' </summary>
    Private sLang As String = System.Windows.Forms.Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper()
    ''' <summary>
    ''' Field initializers run in declaration order before the constructor body, so asm, resName and
    ''' sLang are already set when this manager is created. Lookups against it only find resources
    ''' whose base name is the prefix plus the language code.
    ''' </summary>
    Protected rmLocal As New System.Resources.ResourceManager(resName & sLang, asm)

    'Used when the query builder is called to built an advanced query string for
    'a field of Type Column used by an MITable.  This variable holds the data control
    'associtiated with that table.
    Public associatedGrid As Object
    ''' <summary>
    ''' Only the table-taking constructor assigns this, so a form built with the parameterless
    ''' constructor has Nothing here.
    ''' </summary>
    Private myTableName As String
    Public mySourceComponent As IxviLor.Client.MISourceComponent.MISourceComponent 'the table for which we are building the query - OPTIONAL; however, it will NOT allow us to select unbound fields
    '   We MUST have a mySourceComponent for it to be possible to add RELATED FIELDS; otherwise they won't show up as Criteria Fields

    Private fieldType As String

    Public queryString As String
    Public QueryCriteria As String

    'used when a dateCompareType clause is selected for a query field 
    Private calculateImmediate As Boolean

    'Used to pass arrays back and forth between the Table Finder, 
    '  the MI Grid and the Query Builder when creating
    '  Relationships, for example.
    Private myTableFinderFields As System.Array

    Public Event FinderClick As FinderClickEventHandler ' MIQueryBuilder.XmlAndExtraFields.vb's String version, which btnFinder_Click raises

    'used when the query result is not visible - caption is translated name of query
    Private tableDisplayNames As New Hashtable

    'determines whether to show the available list data when clauses are added, changed, or deleted from the query
    Public alertQueryMode As Boolean = False

    'used when the query builder is entered via a BACK button click
    Public back As Boolean = False

    'error messages
    Private invalidCustomFieldQueryError As String = "IxviLor Manufacturing does not support this kind of query expression for custom fields!"

    ''' <summary>
    ''' This combo is moved onto testValue's position in the constructor, so it and testValue share
    ''' one spot in the layout.
    ''' </summary>
    Friend WithEvents cmbReportParamNames As Infragistics.Win.UltraWinEditors.UltraComboEditor
    ''' <summary>
    ''' In the constructor only this combo's Y coordinate is aligned with testValue. Its X stays as
    ''' laid out, so it sits on the same row beside the value editor.
    ''' </summary>
    Friend WithEvents cmbReportParamFromTo As Infragistics.Win.UltraWinEditors.UltraComboEditor

    'list that keeps track of all the report parameters that have been imported for a report
    Private reportParameters As System.Collections.Generic.List(Of IxviLor.SharedGlobals.MIQuery.ReportParamInfo) = Nothing

    ''' <summary>
    ''' This editor is also moved to testValue's exact location in the constructor, stacking a third
    ''' control on that spot.
    ''' </summary>
    Friend WithEvents testNumValue As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    Friend WithEvents btnEditFields As Infragistics.Win.Misc.UltraButton


    ''' <summary>
    ''' A default engine is created here for every instance. The table-taking constructor replaces
    ''' it, and because the field is WithEvents, its event handlers move to the new engine.
    ''' </summary>
    Private WithEvents queryEngine As New IxviLor.SharedGlobals.MIQuery.MIQueryEngine
    Friend WithEvents tlpExtraComparisonFieldsLeftSide As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmbExtraFieldsNumOperator As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents btnRemoveExtraComparisonField As System.Windows.Forms.Button
    Friend WithEvents btnAddExtraComparisonField As System.Windows.Forms.Button
    Friend WithEvents pnlExtraComparisonFieldsLeftSide As System.Windows.Forms.Panel
    Friend WithEvents tlpAddRemoveExtraFieldsLeftSide As System.Windows.Forms.TableLayoutPanel
    Private _originalFieldsList As New Dictionary(Of String, String)
    Public Property AddedRelatedTableFieldsList As New System.Collections.Generic.List(Of GallaLio.RelatedTableField)

    Private _extraMathCriteria As New List(Of IxviLor.SharedGlobals.MIQuery.MathCriteria)
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents pnlAddRemoveExtraFieldsLeftSide As System.Windows.Forms.Panel
    ''' <summary>
    ''' This holds the height of the first row style in tlpExtraComparisonFieldsLeftSide, captured
    ''' once in the constructor.
    ''' </summary>
    Private _extraFieldsPanelRowHeight As Single

    Friend WithEvents tlpClauseControls As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnlClauseColumn1Controls As System.Windows.Forms.Panel
    Friend WithEvents pnlClauseColumn2Controls As System.Windows.Forms.Panel
    Friend WithEvents pnlClauseColumn3Controls As System.Windows.Forms.Panel
    Friend WithEvents pnlClauseColumn4Controls As System.Windows.Forms.Panel

    Private Const _maximumMathCriteriaRows As Byte = 5

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbTestChoice As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cmbChoiceOperator As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cmbStringOperator As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cmbNumOperator As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cmbFieldName As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents btnDone As Infragistics.Win.Misc.UltraButton
    Friend WithEvents datePicker As Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
    Friend WithEvents testValue As Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit
    Friend WithEvents cmbBoolChoice As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents btnCancel As Infragistics.Win.Misc.UltraButton
    Friend WithEvents cmbFieldName2 As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cmbCompareType As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cmbDateCompareType As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents todayLabel As System.Windows.Forms.Label
    Friend WithEvents relativeDateValue As Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit
    Friend WithEvents cmbRelativeDateSpan As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents btnModify As Infragistics.Win.Misc.UltraButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents criteriaItems As System.Windows.Forms.ListBox
    Friend WithEvents btnIndentOut As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnIndentIn As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnMoveDown As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnMoveUp As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnRemove As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnAND As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnOR As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnNOT As Infragistics.Win.Misc.UltraButton
    Friend WithEvents queryFilter As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents btnAdd As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnFinder As Infragistics.Win.Misc.UltraButton
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents btnExport As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnImport As Infragistics.Win.Misc.UltraButton
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnBack As Infragistics.Win.Misc.UltraButton

    ''' <summary>
    ''' InitializeComponent must run first: every control touched below is created there, and
    ''' referencing one earlier would fail on a null reference.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        StartPosition = FormStartPosition.CenterScreen
        cmbReportParamNames.Location = testValue.Location
        cmbReportParamFromTo.Location = New System.Drawing.Point(cmbReportParamFromTo.Location.X, testValue.Location.Y)
        testNumValue.Location = testValue.Location
        ' The designer's first-row height is read before anything at run time can change the row
        ' styles, which keeps the stored value equal to the laid-out height.
        _extraFieldsPanelRowHeight = tlpExtraComparisonFieldsLeftSide.RowStyles(0).Height
        ' The relative date editor starts at "0" rather than empty.
        relativeDateValue.Text = "0"
    End Sub

    ''' <summary>
    ''' Me.New() runs first, so all controls exist and are positioned before the table name and
    ''' report parameters are stored. If reportParams is omitted, Nothing is both stored and passed
    ''' on to the engine.
    ''' </summary>
    Public Sub New(ByVal table As String, Optional ByVal reportParams As System.Collections.Generic.List(Of IxviLor.SharedGlobals.MIQuery.ReportParamInfo) = Nothing)
        Me.New()
        myTableName = table
        reportParameters = reportParams
        ' The engine built by the field initializer is discarded here. This one is given the table
        ' name, the same report parameter list (possibly Nothing) and Nothing as its third
        ' argument.
        queryEngine = New IxviLor.SharedGlobals.MIQuery.MIQueryEngine(table, reportParams, Nothing)
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The components container is released only on an explicit Dispose call, where disposing
        ' is True. Managed objects are not touched on the finalizer path.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        'Remove the form from the list of ManagedForms
        If Not IxviLor.ClientGlobals.ContextManager.ManagedForms Is Nothing Then
            ' This removal sits outside the disposing check, so it runs on both the explicit and
            ' finalizer paths. ManagedForms is checked for Nothing first because it may not have
            ' been created.
            IxviLor.ClientGlobals.ContextManager.ManagedForms.Remove(Me)
        End If

        ' The base class is disposed last, after this form's own components and registration have
        ' been dealt with.
        MyBase.Dispose(disposing)
    End Sub

End Class
End Namespace
