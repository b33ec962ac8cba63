Imports System.ComponentModel
Imports System.Reflection
Imports IxviLor.Client.Finders
Imports IxviLor.Client
Imports IxviLor.ClientGlobals
Imports IxviLor.TblDefManager

Namespace IxviLor.Client.MIEditControl
''' <summary>
''' One UserControl that shows a caption label (lbTag) beside exactly one editor, chosen by
''' ControlInfo.controlType, plus an optional finder picture (MIFind). ResetControl picks a Render*
''' method; each one clears Controls, disposes the editors it does not need, lays out label, editor
''' and finder left to right, and records the editor in CurControl. Bind then links the ValueData
''' property to CurSource through a Binding keyed "Table.Field", and the editor change handlers keep
''' mValueData in step with what the user types.
''' </summary>
<System.ComponentModel.Designer(GetType(IxviLor.Client.MIEditControl.ControlDesigner))> _
Public Class MIEditControl
    Implements System.ComponentModel.ISupportInitialize

#Region "Controls Definition"

#Region "Constants"
    ''' <summary>
    ''' Fixed height that every single-line layout forces on the control and the minimum height
    ''' enforced by the design-time resize handler; it is also handed to every new ClassInfo.
    ''' </summary>
    Public Const HConst As Integer = 20
    ''' <summary>
    ''' Minimum editor width: each Render method raises ControlInfo.ChildW to this value when the
    ''' space left after the label is smaller (RenderWithCheck uses 16 instead).
    ''' </summary>
    Public Const WConst As Integer = 20
#End Region

#Region "Members"
    ''' <summary>
    ''' Carries the editor type, table and field names, label length and child size; assigning a new
    ''' one through ControlInfo re-renders the whole control.
    ''' </summary>
    Private mControlInfo As New ClassInfo(HConst, WConst)
    ''' <summary>
    ''' Finder settings; MIFind_Click copies them into a fresh ClassInfoFinder on every click, so
    ''' the dialog never changes this instance.
    ''' </summary>
    Private mControlInfoFinder As New ClassInfoFinder()
    ''' <summary>
    ''' Data source for binding. Nothing means unbound mode: SetFormat then uses scale 0, SetMask
    ''' keeps the designer mask, Load shows the raw field name as caption, and Bind takes its second
    ''' branch.
    ''' </summary>
    Private mCurSource As Object
    Private mFilter As String = ""
    Private mMultiline As Boolean = False
    ''' <summary>
    ''' False only between BeginInit and EndInit; while False the design-time resize handler
    ''' enforces just a 40 x HConst minimum instead of the per-type layout rules.
    ''' </summary>
    Private AllowResize As Boolean = False
    ''' <summary>
    ''' Gate for the NC, MS and cBox change handlers. Bind, SetMoneyFormat and ResetMoneyFormat turn
    ''' it off while they write the editor, so those writes neither raise ValueDataChanged nor run
    ''' the currency back-conversion into mValueData. It starts False, so those handlers ignore all
    ''' changes until one of these methods sets it.
    ''' </summary>
    Private AllowUpdate As Boolean = False
    Private mLateBinding As Boolean = False
    Private mUseLabelText As Boolean = False
    Private mSymbol As String = ""
    ''' <summary>
    ''' -1 means "take the SCALE of the table field"; 7, 8 and 9 are symbolic codes that SetFormat
    ''' replaces with option values; any other value is the digit count itself. After SetFormat runs
    ''' it always holds a resolved digit count.
    ''' </summary>
    Private mPrecision As Integer = -1
    ''' <summary>
    ''' Text handed to GetNumericFormats: either the digit count ("2"), or the option column name
    ''' for codes 7 to 9, prefixed with "+" when PositiveValue is set.
    ''' </summary>
    Private sPrecision As String = "0"
    Private mPositiveValue As Boolean = False
    Private mMask As String = ""
    Private mFormat As String = ""
    ''' <summary>
    ''' Filled by SetPresentsList with ValueHolder or StringHolder items; set to Nothing when the
    ''' definition is missing or malformed, which stops Bind from loading the combo and leaves the
    ''' ValueData setter from writing cBox.
    ''' </summary>
    Private PresentsList As System.Collections.ArrayList
    ''' <summary>
    ''' Run of '*' as long as an all-star field mask, built by SetPassword; Bind shows it in lbBox
    ''' when the control is read-only.
    ''' </summary>
    Private PasswordStr As String = ""
    Private mLabelText As String = ""
    ''' <summary>
    ''' Last value the control knows about. The ValueData setter compares against it to skip
    ''' redundant writes, Load resets it to a per-type default, and the editor change handlers
    ''' overwrite it.
    ''' </summary>
    Private mValueData As Object = New Object
    Private mReadOnly As Boolean = False
    Private mLabelBackColor As Color
    ''' <summary>
    ''' Upper bound enforced by txtBox_TextChanged; SetPassword lowers it to the field's Length when
    ''' the field has a mask.
    ''' </summary>
    Private mMaxTextLength As Integer = Short.MaxValue
    ''' <summary>
    ''' When True, Validated ends the edit on the current data row, the checkbox, combo and date
    ''' close-up run the validating logic at once, and a successful find moves focus to the next
    ''' control.
    ''' </summary>
    Private mAutoEndEdit As Boolean = True

    '  Transformation on control's lbBox (created to display secret things like passwords)
    Private TransformationTxt As String = " * * * * * * * *"

    ''' <summary>
    ''' Applied to lbTag only in Load; Dispose releases it.
    ''' </summary>
    Private mLabelFont As System.Drawing.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))

    'new property "Required Field"
    Private mReqField As Boolean = False

    'new property AllowEmptyDates
    Private mAllowEmptyDates As Boolean = False

    'new property FinderAllowNew
    Private mFinderAllowNew As Boolean = False

    'new property IsISODate
    Private mIsISODate As Boolean = False

    'new property VScroll
    Private mVScroll As Boolean = False

    ''' <summary>
    ''' The editor currently on display (or lbBox in secret mode), set by each Render method and
    ''' again by Bind.
    ''' </summary>
    Public CurControl As Object

    ''' <summary>
    ''' Backing store of mBM; nothing else in this class reads it.
    ''' </summary>
    Private mmBM As String

    'Property for Tab Headers Use
    Public MakeItSecret As Boolean = False

    'Private appearance, of a style shared by the MIEUErr, cBox, NC, txtBox, placed in the SetupAppearance procedure, called from RenderWith*
    Dim appearance As New Infragistics.Win.Appearance
    ''' <summary>
    ''' Assigned to NC.ButtonAppearance in RenderWithNumeric; SetupAppearance copies the editor
    ''' colors into it on every reset.
    ''' </summary>
    Dim buttonAppearance As New Infragistics.Win.Appearance
    'Set To True if MIEditControl is associated with Money Field, False otherwise (string Precision 7 or 8 or 9)
    Dim moneyField As Boolean = False

    'must be set to True by the Client App
    Dim showMoneyFields As Boolean = False

    'if and only if using SetMoneyFormat, the client agent must set Me.moneySrcToFuncX value, 1.0 if source is home currency
    Dim moneySrcToFuncX As Double = 1.0

    'indicates that MIEditControl is associated with Money Field and data source value is stored in source currency (merely property to be set)
    Dim valStoredInSrcCur As Boolean = False
    'indicates that MIEditControl is associated with Money Field and data is displayed in source currency
    'not a property; just controlled in code, initially set to the same as valStoredInSrcCur
    Dim showingInSrcCur As Boolean = True

    ''' <summary>
    ''' The resource set name is "Res" plus the upper-cased three-letter language code of the
    ''' current culture, e.g. "ResENG" under English; it supplies the finder tooltip and the
    ''' required-field messages.
    ''' </summary>
    Dim asm As Assembly = Assembly.GetExecutingAssembly
    Dim resName As String = "Res"
    Dim sLang As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
    Protected rmLocal As New Resources.ResourceManager(resName & sLang, asm)
#End Region

#Region "Events"
    'for dropping-in of ControlsUI with handled Events
    Public args As EventArgs = New EventArgs

    ''' <summary>
    ''' Raised by the editor change handlers before they refresh mValueData; the ValueData getter
    ''' reads the editor itself, so a handler still sees the new value.
    ''' </summary>
    Public Event ValueDataChanged As EventHandler

    ''' <summary>
    ''' A handler sets cancelFind to True to stop the finder dialog from opening.
    ''' </summary>
    Public Shadows Event BeforeFind(ByVal sender As Object, ByVal e As System.EventArgs, ByRef cancelFind As Boolean)
    ''' <summary>
    ''' Raised after the dialog returns OK; setting handled to True skips writing FoundValue(0) into
    ''' the editor and the focus move.
    ''' </summary>
    Public Shadows Event AfterFind(ByVal sender As Object, ByRef foundValues() As Object, ByRef handled As Boolean)

    ''' <summary>
    ''' A handler that sets cancelCheck skips the empty test entirely; OnValidating is still raised
    ''' afterwards.
    ''' </summary>
    Public Event CheckRequired(ByVal sender As Object, ByRef cancelCheck As Boolean)

    ''' <summary>
    ''' Lets a handler rewrite the text before the ValueData setter puts it into MS or txtBox.
    ''' </summary>
    Public Event FormatBoundValue(ByVal sender As Object, ByRef value As String)

    ''' <summary>
    ''' Lets a handler rewrite the displayed text before the ValueData getter returns it to the
    ''' binding.
    ''' </summary>
    Public Event ParseBoundValue(ByVal sender As Object, ByRef value As String)

    ''' <summary>
    ''' Raised whenever the validating editor is empty, whether RequiredField is set or not; setting
    ''' cancelValidation cancels the Validating event so focus stays in the field.
    ''' </summary>
    Public Event RequiredAndEmpty(ByVal sender As Object, ByRef cancelValidation As Boolean)
#End Region

#End Region

    ''' <summary>
    ''' Order matters: InitializeComponent must build ImageList1 first because InitMIControls takes
    ''' its first image for MIFind, and InitDefTextBox styles the txtBox that InitMIControls
    ''' creates.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' SupportsTransparentBackColor is what allows Load to set BackColor to Color.Transparent;
        ' Windows Forms rejects a transparent back color without this style.
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.SupportsTransparentBackColor, True)
        AllowResize = True
        InitMIControls()
        InitDefTextBox()
    End Sub

#Region "Properties"

#Region "Not used in designer"

    <Browsable(False)> Public Property mBM() As String
        Get
            Return mmBM
        End Get

        Set(ByVal Value As String)
            mmBM = Value
        End Set
    End Property

#End Region

#Region "Browsable only being set by hand"

    ''' <summary>
    ''' Copied into the finder settings on each click, so changing it takes effect at the next find.
    ''' </summary>
    <System.ComponentModel.DefaultValue(False)> _
    <Browsable(True)> _
     Public Property FinderAllowNew() As Boolean
        Get
            Return mFinderAllowNew
        End Get
        Set(ByVal value As Boolean)
            mFinderAllowNew = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SetupAppearance to pick the required-field background and by IsRequiredAndEmpty; a
    ''' change shows in the colors only after the next ResetControl.
    ''' </summary>
    <System.ComponentModel.DefaultValue(False)> _
    <Browsable(True)> _
    Public Property RequiredField() As Boolean
        Get
            Return mReqField
        End Get
        Set(ByVal Value As Boolean)
            mReqField = Value
        End Set
    End Property

    ''' <summary>
    ''' Only decides whether the "Invalid date value!" message is suppressed when the rejected value
    ''' is the string "00010101"; it does not change what the date editor accepts.
    ''' </summary>
    <System.ComponentModel.DefaultValue(False)> _
    <Browsable(True)> _
    Public Property AllowEmptyDates() As Boolean
        Get
            Return mAllowEmptyDates
        End Get
        Set(ByVal Value As Boolean)
            mAllowEmptyDates = Value
        End Set
    End Property

    ''' <summary>
    ''' The DefaultValue is a family name while the property type is Font; the font reaches lbTag
    ''' only when Load runs.
    ''' </summary>
    <System.ComponentModel.DefaultValue("Microsoft Sans Serif")> _
     <Browsable(True)> _
    Public Property LabelFont() As System.Drawing.Font
        Get
            Return mLabelFont
        End Get
        Set(ByVal Value As System.Drawing.Font)
            mLabelFont = Value
        End Set
    End Property

#End Region

#Region "Browsable set runtime"

    ''' <summary>
    ''' When True, LabelText wins over the definition's IXVILOR_NAME in Load and Bind; set it
    ''' before LabelText if the caption must change immediately.
    ''' </summary>
    <System.ComponentModel.DefaultValue(False)> _
    <Browsable(False)> _
    Public Property UseLabelText() As Boolean
        Get
            Return mUseLabelText
        End Get
        Set(ByVal Value As Boolean)
            mUseLabelText = Value
        End Set
    End Property


    ''' <summary>
    ''' When True, Load skips Bind, so the caller must set CurSource and call Bind itself.
    ''' </summary>
    <System.ComponentModel.DefaultValue(False)> _
    <Browsable(False)> _
    Public Property LateBinding() As Boolean
        Get
            Return mLateBinding
        End Get
        Set(ByVal Value As Boolean)
            mLateBinding = Value
        End Set
    End Property

    <Browsable(False)> Public Property AutoEndEdit() As Boolean
        Get
            Return mAutoEndEdit
        End Get
        Set(ByVal Value As Boolean)
            mAutoEndEdit = Value
        End Set
    End Property

    ''' <summary>
    ''' Hides the base Enabled: it only inverts ControlReadOnly, so the base Control.Enabled stays
    ''' untouched and the editor picks up the change at the next render. Code holding the control as
    ''' a plain Control still reaches the base property.
    ''' </summary>
    Public Shadows Property Enabled() As Boolean
        Get
            Return Not ControlReadOnly
        End Get
        Set(ByVal Value As Boolean)
            ControlReadOnly = Not Value
        End Set
    End Property

    ''' <summary>
    ''' The setter only stores the flag; the Render methods read it to enable the editor and to
    ''' decide whether the finder picture is shown.
    ''' </summary>
    <Browsable(False)> _
    Public Property ControlReadOnly() As Boolean
        Get
            Return mReadOnly
        End Get
        Set(ByVal Value As Boolean)
            mReadOnly = Value
        End Set
    End Property

    ''' <summary>
    ''' The property the data binding targets. The getter always reads the live editor rather than
    ''' mValueData, converting per type; the setter formats the incoming value into the editor and
    ''' caches it.
    ''' </summary>
    <Browsable(False)> _
    <Bindable(True)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property ValueData() As Object
        Get
            Select Case mControlInfo.controlType
                Case ControlType.CheckBox
                    Return ChBox.Checked
                Case ControlType.DataTimePicker
                    If mIsISODate Then
                        ' With ISO dates the value goes back to the binding as a string made by
                        ' ConvertToISODateString, not as a Date.
                        Return MIGlobalUtils.ConvertToISODateString(CDate(DTPicker.Value), True)
                    Else
                        Return DTPicker.Value
                    End If
                Case ControlType.TextBox
                    Dim cSource As String = txtBox.Text
                    'Changed. Value is a Result of Function.
                    RaiseEvent ParseBoundValue(Me, cSource)
                    Return cSource
                Case ControlType.NumericControl
                    If moneyField Then
                        ' Money fields convert between display and storage currency: when both
                        ' flags match, the editor value is stored as is.
                        If showingInSrcCur = valStoredInSrcCur Then
                            Return Convert.ToDecimal(NC.Value)
                        ElseIf showingInSrcCur Then
                            ' Shown in source currency but stored in functional currency: with
                            ' moneySrcToFuncX = 1.5 a displayed 100 is returned as 150.
                            Return Convert.ToDecimal(NC.Value * moneySrcToFuncX)
                        Else
                            ' Shown in functional currency but stored in source currency: with a
                            ' rate of 1.5 a displayed 150 is returned as 100.
                            Return Convert.ToDecimal(NC.Value / moneySrcToFuncX)
                        End If
                    Else
                        Return Convert.ToDecimal(NC.Value)
                    End If
                Case ControlType.EditControl
                    Dim cSource As String = Me.MS.Text
                    'Changed. Value is a Result of Function.
                    RaiseEvent ParseBoundValue(Me, cSource)
                    Return cSource
                Case ControlType.ComboBox
                    Return cBox.Value
                Case Else
                    Return Nothing
            End Select
        End Get

        'Special control - if set to side DateTimePicker we need transform value to current format
        Set(ByVal Value As Object)
            ' DBNull takes the second branch, which clears the editor and stores a type default in
            ' mValueData.
            If Not IsDBNull(Value) Then
                Select Case MControlInfo.controlType
                    Case ControlType.EditControl
                        ' Compares string forms, so 5 and "5" count as equal and the write is
                        ' skipped; the first write always goes through because mValueData starts
                        ' as a plain Object.
                        If mValueData.ToString = Value.ToString Then Exit Property
                        Dim cValue As String
                        If Value.GetType Is GetType(String) Then
                            ' Strings lose trailing spaces before display, e.g. a fixed-width "AB
                            ' " becomes "AB".
                            cValue = Value.TrimEnd(" ")
                        Else
                            cValue = Value.ToString
                        End If
                        RaiseEvent FormatBoundValue(Me, cValue)
                        ' The cache keeps the raw bound value, not the formatted text put into MS.
                        mValueData = Value
                        MS.Value = cValue
                    Case ControlType.TextBox
                        If mValueData.ToString = Value.ToString Then Exit Property

                        Dim tValue As String = Value.ToString.TrimEnd(CChar(" "))
                        RaiseEvent FormatBoundValue(Me, tValue)
                        txtBox.Text = tValue
                        ' Unlike the masked case, the cache keeps the string form of the value.
                        mValueData = Value.ToString

                    Case ControlType.ComboBox

                        ' The combo is written only when a presents list is loaded; strings are
                        ' set as text, everything else as Int32. Either way mValueData finally
                        ' holds the original Value.
                        If Not PresentsList Is Nothing Then
                            If Value.GetType Is GetType(String) Then
                                cBox.Value = Value.ToString
                            Else
                                cBox.Value = Convert.ToInt32(Value)
                                mValueData = Convert.ToInt32(Value)
                            End If
                        End If
                        mValueData = Value
                    Case ControlType.DataTimePicker
                        ' Date values are written only when the editor is empty or the cached
                        ' value differs, so rebinding the same date does not raise
                        ' ValueDataChanged again.
                        If Value.GetType Is GetType(DateTime) Then
                            If mIsISODate Then
                                ' In ISO mode the cache holds a string, so the incoming date is
                                ' converted before it is compared.
                                If (DTPicker.Value Is Nothing) OrElse (mValueData <> MIGlobalUtils.ConvertToISODateString(CDate(Value), True)) Then
                                    mValueData = MIGlobalUtils.ConvertToISODateString(CType(Value, Date), True)
                                    DTPicker.Value = Value
                                End If
                            Else
                                If (DTPicker.Value Is Nothing) OrElse (mValueData <> Value) Then
                                    mValueData = Value
                                    Try
                                        'CDate("00010101") returns #1/1/1970#. MinDate would adjust accordingly and returned date would appear correctly,
                                        'but if Value was passed to DTPicker as 00010101 and left as such, the returned value would return 1/1/1970
                                        'Hence, Throw exception before passing it to DTPicker.
                                        If (IsDate(Value) AndAlso (DateTime.Parse(Value) < DateTime.Parse(DTPicker.MinDate))) Then DTPicker.MinDate = DateTime.Parse(Value)
                                        ' If the editor rejects the value, the exception is caught
                                        ' and the editor keeps its previous date.
                                        DTPicker.Value = Value
                                    Catch ex As Exception
                                        ' With AllowEmptyDates False the message always shows;
                                        ' with it True it is suppressed only when the rejected
                                        ' value equals "00010101".
                                        If (If(mAllowEmptyDates, (mAllowEmptyDates And (Value <> "00010101")), True)) Then
                                            MsgBox("Invalid date value!")
                                        End If
                                    End Try
                                End If
                            End If
                        ElseIf Value.GetType Is GetType(String) AndAlso mIsISODate Then
                            ' In ISO mode a string value is parsed by ConvertFromISODateString and
                            ' goes through the same failure handling as a Date.
                            If (DTPicker.Value Is Nothing) OrElse (mValueData <> Value) Then
                                mValueData = Value
                                Try
                                    DTPicker.Value = MIGlobalUtils.ConvertFromISODateString(CStr(Value))
                                Catch ex As Exception
                                    If (If(mAllowEmptyDates, (mAllowEmptyDates And (Value <> "00010101")), True)) Then
                                        MsgBox("Invalid date value!")
                                    End If
                                End Try
                            End If
                        Else
                            ' Any other type is refused with a message and leaves both the editor
                            ' and the cache unchanged.
                            MsgBox("Wrong Value type for DateTime Control ")
                        End If

                    Case ControlType.NumericControl
                        ' Skips the write only when both the cache and the editor already equal
                        ' the incoming value; after a currency conversion the editor differs, so
                        ' the value is written again.
                        If (Convert.ToDecimal(mValueData) = Convert.ToDecimal(Value)) AndAlso (Convert.ToDecimal(NC.Value) = Convert.ToDecimal(Value)) Then Exit Property

                        If moneyField Then
                            mValueData = Value
                            If showingInSrcCur = valStoredInSrcCur Then
                                NC.Value = Value
                            ElseIf showingInSrcCur Then
                                ' Stored in functional currency but shown in source: 150 at a rate
                                ' of 1.5 shows as 100, rounded to mPrecision digits. This needs
                                ' mPrecision already resolved to a digit count, because Math.Round
                                ' rejects a negative digit count.
                                NC.Value = Math.Round(Value / moneySrcToFuncX, mPrecision)
                            Else
                                NC.Value = Math.Round(Value * moneySrcToFuncX, mPrecision)
                            End If
                        Else
                            mValueData = Value
                            NC.Value = Value
                        End If
                    Case ControlType.CheckBox
                        ' Only Boolean values are accepted; writing Checked raises
                        ' ChBox_CheckedChanged, which refreshes mValueData again.
                        If Value.GetType Is GetType(Boolean) Then
                            If mValueData.ToString <> Value.ToString Then
                                mValueData = Value
                                If (Not ChBox Is Nothing) Then
                                    ChBox.Checked = Value
                                End If
                            End If
                        Else
                            MsgBox("Wrong Value type for CheckBox ")
                        End If
                End Select
            Else
                ' DBNull clears each editor and stores a type default; a combo is left exactly as
                ' it was.
                Select Case MControlInfo.controlType
                    Case ControlType.EditControl
                        mValueData = ""
                        MS.Value = ""
                    Case ControlType.TextBox
                        txtBox.Text = ""
                        mValueData = ""
                    Case ControlType.ComboBox
                    Case ControlType.DataTimePicker
                        ' The editor shows empty while the cache is set to the current time, so a
                        ' later bound date compares as different and gets written.
                        DTPicker.Value = DBNull.Value

                        If mIsISODate Then mValueData = MIGlobalUtils.ConvertToISODateString(Date.Now, True) Else mValueData = Date.Now
                    Case ControlType.NumericControl
                        ' A null number becomes 0 both in the cache and on screen.
                        mValueData = 0D
                        NC.Value = 0D
                    Case ControlType.CheckBox
                        mValueData = False
                        ChBox.Checked = False
                End Select

            End If
        End Set
    End Property

    ''' <summary>
    ''' SetFormat overwrites it with the session's home currency symbol for precision codes 8 and 9;
    ''' no other code in this class reads it.
    ''' </summary>
    <Browsable(True)> Public Property Symbol() As String
        Get
            Return mSymbol
        End Get
        Set(ByVal Value As String)
            mSymbol = Value
        End Set
    End Property

    ''' <summary>
    ''' When set, SetFormat puts "+" in front of sPrecision before it asks GetNumericFormats for
    ''' format and mask.
    ''' </summary>
    <Browsable(True)> Public Property PositiveValue() As Boolean
        Get
            Return mPositiveValue
        End Get
        Set(ByVal Value As Boolean)
            mPositiveValue = Value
        End Set
    End Property

    ''' <summary>
    ''' The largest Decimal value; its negation is the minimum, and both become NC's range even
    ''' though NC works as Double.
    ''' </summary>
    Public Const CMaxValue As Decimal = 79228162514264337593543950335D


    Public Const CMinValue As Decimal = -(CMaxValue)
    ''' <summary>
    ''' Designer list for the precision: none means "use the field scale", pr_0 to pr_6 are digit
    ''' counts, and the last three are the symbolic codes SetFormat resolves from the options row.
    ''' </summary>
    Public Enum EnPre As Integer
        none = -1
        pr_0 = 0
        pr_1 = 1
        pr_2 = 2
        pr_3 = 3
        pr_4 = 4
        pr_5 = 5
        pr_6 = 6

        qDec = 7
        mDec = 8
        tDec = 9
        ' Names 006's forms set: the default (none), no decimals, and the money precision.
        enDefault = none
        UseGlobal = none
        Unknown = none
        MIINVOICEREF = none
        dec0 = pr_0
        UseRoverPrec = mDec
    End Enum


    ''' <summary>
    ''' Shares mPrecision with Precision; only this one is serialized by the designer, because
    ''' Precision is hidden from serialization.
    ''' </summary>
    <Browsable(True)> _
    <System.ComponentModel.DefaultValue(EnPre.none)> _
    Public Property En_Precision() As EnPre
        Get
            Return mPrecision
        End Get
        Set(ByVal Value As EnPre)
            mPrecision = Value
        End Set
    End Property

    <Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property Precision() As Integer
        Get
            Return mPrecision
        End Get
        Set(ByVal Value As Integer)
            mPrecision = Value
        End Set
    End Property

    ''' <summary>
    ''' The editor receives the format here only in design mode; at run time the Render methods,
    ''' Bind, SetFormat and the money-format methods apply it.
    ''' </summary>
    <Browsable(True)> _
    Public Property Format() As String
        Get
            Return mFormat
        End Get
        Set(ByVal Value As String)
            mFormat = Value
            'Use only in designer mode (Otherwise could be bug in bind cycle)
            If DesignMode Then NC.FormatString = Value
        End Set
    End Property

    ''' <summary>
    ''' As with Format, the editor gets the mask here only in design mode and only for the masked
    ''' and numeric editors; SetMask, SetFormat and SetPassword also write this property.
    ''' </summary>
    <Browsable(True)> _
    Public Property Mask() As String
        Get
            Return mMask
        End Get
        Set(ByVal Value As String)
            'Preliminary versions of other control types are in place. When enhanced, those can be included here
            'and their respective MakeBold functionalities will take care of yet uncovered cases (e.g. Precision).
            mMask = Value
            Select Case mControlInfo.controlType
                Case ControlType.EditControl
                    If DesignMode Then MS.InputMask = Value
                Case ControlType.NumericControl
                    If DesignMode Then NC.MaskInput = Value
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Must work with BindingContext; MIFind_Click also reaches its DS.Tables member late-bound
    ''' when the finder uses the field's own table.
    ''' </summary>
    <Browsable(False)> _
    Public Property CurSource() As Object
        Get
            Return mCurSource
        End Get
        Set(ByVal Value As Object)
            mCurSource = Value
        End Set
    End Property

    ''' <summary>
    ''' Read by RenderWithText and RenderlbBox to keep the control's height; SetPassword turns it
    ''' off for all-star password fields.
    ''' </summary>
    <Browsable(True)> _
    Public Property Multiline() As Boolean
        Get
            Return mMultiline
        End Get
        Set(ByVal Value As Boolean)
            mMultiline = Value
        End Set
    End Property

    ''' <summary>
    ''' Has effect only together with Multiline, when RenderWithText turns on vertical scroll bars.
    ''' </summary>
    <Browsable(True)> _
    Public Property VScrollBars() As Boolean
        Get
            Return mVScroll
        End Get
        Set(ByVal Value As Boolean)
            mVScroll = Value
        End Set
    End Property

    ''' <summary>
    ''' Pushed to lbTag at once, but Load resets lbTag to transparent, so a color set before Load
    ''' does not survive it.
    ''' </summary>
    <Browsable(True)> _
    Public Property LabelBackColor() As Color
        Get
            Return mLabelBackColor
        End Get
        Set(ByVal Value As Color)
            mLabelBackColor = Value
            If Not lbTag Is Nothing Then
                lbTag.BackColor = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The caption is pushed to lbTag only if UseLabelText is already True; otherwise it is used at
    ''' the next Load or Bind.
    ''' </summary>
    <Browsable(True)> _
    Public Property LabelText() As String
        Get
            Return mLabelText
        End Get
        Set(ByVal Value As String)
            mLabelText = Value
            If UseLabelText Then
                lbTag.Text = mLabelText
            End If
        End Set
    End Property

    ''' <summary>
    ''' Also copied into the finder settings, so the next find applies it.
    ''' </summary>
    <Browsable(True)> _
    Public Property Filter() As String
        Get
            Return mFilter
        End Get
        Set(ByVal Value As String)
            mFilter = Value
            ControlInfoFinder.FinderFilter = Value
        End Set
    End Property

    ''' <summary>
    ''' For numeric fields Bind overwrites this from the field's ATTRIBUTES, so a value set earlier
    ''' lasts only until Bind.
    ''' </summary>
    <Browsable(True)> _
   Public Property StoredInSrcCur() As Boolean
        Get
            Return valStoredInSrcCur
        End Get
        Set(ByVal Value As Boolean)
            valStoredInSrcCur = Value
        End Set
    End Property

    ''' <summary>
    ''' SetMoneyFormat and ResetMoneyFormat do nothing unless this is already True.
    ''' </summary>
    <Browsable(True)> _
   Public ReadOnly Property isMoneyField() As Boolean
        Get
            Return moneyField
        End Get
    End Property


    ''' <summary>
    ''' Creates the settings on first access, so it never returns Nothing; Content serialization
    ''' lets the designer persist their members.
    ''' </summary>
    <Category("ControlInfoFinder"), Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    <Description("Provides init information about control")> _
    Public Property ControlInfoFinder() As ClassInfoFinder
        Get
            If mControlInfoFinder Is Nothing Then mControlInfoFinder = New ClassInfoFinder()
            Return mControlInfoFinder
        End Get
        Set(ByVal Value As ClassInfoFinder)
            If mControlInfoFinder Is Nothing Then mControlInfoFinder = New ClassInfoFinder()
            mControlInfoFinder = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter ends with ResetControl, so a new ClassInfo immediately rebuilds the layout for
    ''' its editor type.
    ''' </summary>
    <Category("ControlInfo"), Browsable(True)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    <Description("Provides init information about control")> _
    Public Property ControlInfo() As ClassInfo
        Get
            If mControlInfo Is Nothing Then mControlInfo = New ClassInfo(HConst, WConst)
            Return mControlInfo
        End Get
        Set(ByVal Value As ClassInfo)
            If mControlInfo Is Nothing Then mControlInfo = New ClassInfo(HConst, WConst)
            mControlInfo = Value
            ResetControl()
        End Set
    End Property

#End Region

#End Region

#Region "Methods"

    ''' <summary>
    ''' Each Dispose* helper releases the editor's appearance objects before the editor itself;
    ''' DisposeControl then sets the field to Nothing, which later null checks such as IsEmpty
    ''' depend on.
    ''' </summary>
    Protected Sub DisposelbBox()
        If Not lbBox Is Nothing Then
            If Not lbBox.Appearance Is Nothing Then
                lbBox.Appearance.Dispose()
                lbBox.Appearance = Nothing
            End If
            DisposeControl(lbBox)
        End If
    End Sub

    Protected Sub DisposeDTPicker()
        If Not DTPicker Is Nothing Then
            If Not DTPicker.Appearance Is Nothing Then
                DTPicker.Appearance.Dispose()
                DTPicker.Appearance = Nothing
            End If
            If Not DTPicker.ButtonAppearance Is Nothing Then
                DTPicker.ButtonAppearance.Dispose()
                DTPicker.ButtonAppearance = Nothing
            End If
            DisposeControl(DTPicker)
        End If
    End Sub

    Protected Sub DisposeChBox()
        DisposeControl(ChBox)
    End Sub

    Protected Sub DisposecBox()
        If Not cBox Is Nothing Then
            If Not cBox.Appearance Is Nothing Then
                cBox.Appearance.Dispose()
                cBox.Appearance = Nothing
            End If
            If Not cBox.ButtonAppearance Is Nothing Then
                cBox.ButtonAppearance.Dispose()
                cBox.ButtonAppearance = Nothing
            End If
            DisposeControl(cBox)
        End If
    End Sub

    Protected Sub DisposetxtBox()
        If Not txtBox Is Nothing Then
            If Not txtBox.Appearance Is Nothing Then
                If Not txtBox.Appearance Is appearance Then txtBox.Appearance.Dispose()
                txtBox.Appearance = Nothing
            End If
            DisposeControl(txtBox)
        End If
    End Sub

    Protected Sub DisposeMS()
        If Not MS Is Nothing Then
            If Not MS.Appearance Is Nothing Then
                If Not MS.Appearance Is appearance Then MS.Appearance.Dispose()
                MS.Appearance = Nothing
            End If
            DisposeControl(MS)
        End If
    End Sub

    Protected Sub DisposeNC()
        If Not NC Is Nothing Then
            If Not NC.Appearance Is Nothing Then
                If Not NC.Appearance Is appearance Then NC.Appearance.Dispose()
                NC.Appearance = Nothing
            End If
            If Not NC.ButtonAppearance Is Nothing Then
                If Not NC.ButtonAppearance Is buttonAppearance Then NC.ButtonAppearance.Dispose()
                NC.ButtonAppearance = Nothing
            End If
            DisposeControl(NC)
        End If
    End Sub

    Protected Sub DisposeMIFind()
        If Not MIFind Is Nothing Then
            If Not MIFind.Image Is Nothing Then
                MIFind.Image.Dispose()
                MIFind.Image = Nothing
            End If
            DisposeControl(MIFind)
        End If
    End Sub


    ''' <summary>
    ''' Because c is ByRef, the caller's variable is set to Nothing after disposal, so a second call
    ''' for the same editor does nothing.
    ''' </summary>
    Protected Sub DisposeControl(ByRef c As Control)
        If Not c Is Nothing Then
            If Me.Controls.Contains(c) Then Me.Controls.Remove(c)
            c.Dispose()
            c = Nothing
        End If
    End Sub

    'Default controls don't have own designers, so we will construct user 
    'control from scratch this reasone
    Private Sub InitDefTextBox()
        ' Gives the initial text editor its style and shared appearance so the control looks right
        ' before any render runs.
        Me.SuspendLayout()
        ' txtBox
        Me.txtBox.UseFlatMode = Infragistics.Win.DefaultableBoolean.[True]
        Me.txtBox.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.VisualStudio2005
        Me.txtBox.Location = New System.Drawing.Point(0, 0)
        Me.txtBox.Name = "txtBox"
        Me.txtBox.Size = New System.Drawing.Size(20, 19)
        Me.txtBox.Anchor = (System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Top
        Me.txtBox.TabIndex = 0
        Me.txtBox.Text = ""
        Me.txtBox.Appearance = appearance
        Me.ResumeLayout(False)
    End Sub


    ''' <summary>
    ''' Creates every editor up front so the WithEvents handlers are wired and the Dispose helpers
    ''' find them; only MIFind, lbTag and txtBox are added to Controls, and the Render methods later
    ''' dispose the editors a type does not need.
    ''' </summary>
    Private Sub InitMIControls()
        Me.txtBox = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.lbTag = New System.Windows.Forms.Label
        Me.MIFind = New System.Windows.Forms.PictureBox
        Me.lbBox = New Infragistics.Win.Misc.UltraLabel
        Me.DTPicker = New Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
        Me.cBox = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.MS = New Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit
        Me.NC = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
        Me.SuspendLayout()

        ' Image 0 is the default finder icon; SetFinderIcon can switch to another index.
        Me.MIFind.Image = Me.ImageList1.Images(0)
        Me.MIFind.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.MIFind.Location = New System.Drawing.Point(22, 0)
        Me.MIFind.Name = "MIFind"
        Me.MIFind.Size = New System.Drawing.Size(20, 20)
        Me.MIFind.TabIndex = 2
        Me.MIFind.TabStop = False

        Me.lbTag.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lbTag.Location = New System.Drawing.Point(0, 0)
        Me.lbTag.Name = "lbTag"
        ' Zero width until a Render method sizes the label to ControlInfo.LabelLength.
        Me.lbTag.Size = New System.Drawing.Size(0, 20)
        Me.lbTag.ForeColor = Me.appearance.ForeColor
        Me.lbTag.BackColor = System.Drawing.Color.Transparent
        Me.lbTag.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbTag.TabIndex = 1
        Me.lbTag.Text = "label"
        If Me.LabelText <> "" Then Me.lbTag.Text = Me.LabelText

        Me.Controls.Add(MIFind)
        Me.Controls.Add(Me.lbTag)
        Me.Controls.Add(Me.txtBox)
        Me.Name = "MIEditControl"
        Me.Size = New System.Drawing.Size(44, 20)
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' Called at the start of every ResetControl, so colors follow the current RequiredField
    ''' setting.
    ''' </summary>
    Private Sub SetupAppearance()

        'In the future, these attributes may be exposed at Control or Form level
        'and set during runtime (MIGridControl has exposed some of them previously).
        'This however will require resetting on formation load and/or following updates
        'unless they are runtime persistent.

        appearance.BackColor = SystemColors.ControlLightLight
        If mReqField Then
            Try
                ' The required-field color comes from the "RequiredFieldColor" app setting; any
                ' failure while reading or converting it is swallowed and the default background
                ' stays.
                If MIConfigManager.AppSettings IsNot Nothing AndAlso MIConfigManager.AppSettings.GetAppSetting("RequiredFieldColor", Nothing) IsNot Nothing Then
                    appearance.BackColor = IxviLor.ClientGlobals.MIUtils.ColorFromName(CStr(MIConfigManager.AppSettings.GetAppSetting("RequiredFieldColor", Nothing)))
                End If
            Catch ex As Exception
            End Try
        End If
        appearance.ForeColor = SystemColors.InfoText
        appearance.BackGradientStyle = Infragistics.Win.GradientStyle.None
        appearance.ForeColorDisabled = SystemColors.InfoText

        ' The button background matches the editor, and its disabled color keeps the find button
        ' visible when the editor is disabled.
        buttonAppearance.BackColor = appearance.BackColor
        buttonAppearance.BackColorDisabled = Color.AliceBlue  'Protects FindButton - MakeBold changes backgrounds to lightgray deactivates sideNC
        buttonAppearance.ForeColor = appearance.ForeColor

    End Sub

    '  Defines render an object in Design mode when MakeItSecret property is True
    '  Used like HTML template 
    Private Sub RenderlbBox()

        ' Secret mode: a bordered label showing asterisks takes the editor's place, so the value
        ' is never displayed.
        If lbBox Is Nothing Then lbBox = New Infragistics.Win.Misc.UltraLabel
        Dim LableWidth As Integer, cLableWidth As Integer
        LableWidth = Me.ControlInfo.LabelLength
        ' Editor width is what remains after the label, e.g. 200 - 80 = 120; a 90-wide control
        ' would leave 10, which is raised to WConst = 20.
        Me.ControlInfo.ChildW = Me.Size.Width - LableWidth
        If Me.ControlInfo.ChildW < WConst Then
            Me.ControlInfo.ChildW = WConst
        End If
        Me.ControlInfo.ChildH = Me.Size.Height

        Dim childW, childH As Integer
        childW = Me.ControlInfo.ChildW
        childH = Me.ControlInfo.ChildH
        Me.SuspendLayout()
        ' Clearing Controls only detaches the children; the editors stay allocated for a later
        ' render.
        Me.Controls.Clear()

        ' lbBox
        If Not (Me.lbBox.Font.Name = "Arial" AndAlso Me.lbBox.Font.Size = 8.25! AndAlso Me.lbBox.Font.Style = System.Drawing.FontStyle.Regular) Then
            Me.lbBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        End If
        Me.lbBox.Name = "lbBox"
        Me.lbBox.TabIndex = 0

        Dim appearanceLB As New Infragistics.Win.Appearance

        appearanceLB.BorderColor = SystemColors.Desktop
        appearanceLB.TextHAlign = Infragistics.Win.HAlign.Default
        appearanceLB.TextVAlign = Infragistics.Win.VAlign.Middle

        appearanceLB.BackColor = SystemColors.ControlLightLight
        appearanceLB.ForeColor = SystemColors.InfoText

        If Not Me.lbBox.Appearance Is Nothing Then Me.lbBox.Appearance.Dispose()
        Me.lbBox.Appearance = appearanceLB
        Me.lbBox.BorderStyleInner = Infragistics.Win.UIElementBorderStyle.Solid
        Me.lbBox.Text = TransformationTxt

        Me.lbTag.Size = New System.Drawing.Size(LableWidth, 20)
        Me.lbBox.Anchor = (System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Top
        Me.lbBox.Location = New System.Drawing.Point(LableWidth, 0)
        Me.lbBox.Size = New System.Drawing.Size(childW, childH)

        cLableWidth = childW + LableWidth
        Me.Controls.Add(Me.lbTag)
        Me.Controls.Add(Me.lbBox)
        CurControl = lbBox
        Me.Name = Me.ControlInfo.controlType

        ' MIEditControl
        If Multiline AndAlso (ControlInfo.controlType = ControlType.TextBox) Then
            Me.Size = New System.Drawing.Size(cLableWidth, Me.Size.Height)
        Else
            Me.Size = New System.Drawing.Size(cLableWidth, MIEditControl.HConst)
        End If
        Me.ResumeLayout(False)
    End Sub

    Private Sub RenderWithCheck()

        ' Turns the finder off in ControlInfo itself, so it stays off even if the type is changed
        ' later.
        ControlInfo.ShowFinder = False
        If ChBox Is Nothing Then ChBox = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        Me.Controls.Clear()
        DisposecBox()
        DisposetxtBox()
        DisposeMS()
        DisposeNC()
        DisposeDTPicker()

        Dim LableWidth, cLableWidth As Integer
        LableWidth = Me.ControlInfo.LabelLength
        Me.ControlInfo.ChildW = Me.Size.Width - LableWidth
        ' A checkbox needs only 16 pixels, so its minimum is smaller than WConst.
        If Me.ControlInfo.ChildW < 16 Then
            Me.ControlInfo.ChildW = 16
        End If
        Me.ControlInfo.ChildH = Me.Size.Height

        Dim childW, childH As Integer
        childW = Me.ControlInfo.ChildW
        childH = Me.ControlInfo.ChildH


        'ChBox
        Me.ChBox.ForeColor = SystemColors.ControlText
        Me.ChBox.Name = "CheckBox1"
        Me.ChBox.TabIndex = 0
        Me.ChBox.Size = New System.Drawing.Size(16, 16)

        Me.lbTag.Size = New System.Drawing.Size(LableWidth, 20)
        Me.ChBox.Anchor = (System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Top
        ' Placed two pixels down to center the 16-pixel box in the 20-pixel row.
        Me.ChBox.Location = New System.Drawing.Point(LableWidth, 2)
        ' This overwrites the 16 x 16 size set above with the full remaining area.
        Me.ChBox.Size = New System.Drawing.Size(childW, childH)
        Me.ChBox.Enabled = Not ControlReadOnly

        cLableWidth = childW + LableWidth
        Me.Controls.Add(Me.ChBox)
        Me.Controls.Add(Me.lbTag)
        CurControl = ChBox
        Me.Name = ControlInfo.controlType
        'MIEditControl
        Me.Size = New System.Drawing.Size(cLableWidth, MIEditControl.HConst)
        Me.ResumeLayout(False)
    End Sub

    Private Sub RenderWithDTPicker()


        ' MinDate starts at 1900-01-01; the ValueData setter lowers it when an earlier date
        ' arrives.
        If DTPicker Is Nothing Then DTPicker = New Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
        Me.SuspendLayout()
        Me.Controls.Clear()
        DisposecBox()
        DisposetxtBox()
        DisposeMS()
        DisposeNC()
        DisposeChBox()

        Dim LableWidth As Integer
        Dim cLableWidth As Integer
        LableWidth = Me.ControlInfo.LabelLength
        Me.ControlInfo.ChildW = Me.Size.Width - LableWidth
        If Me.ControlInfo.ChildW < WConst Then Me.ControlInfo.ChildW = WConst
        Me.ControlInfo.ChildH = Me.Size.Height


        Dim childW, childH As Integer
        childW = Me.ControlInfo.ChildW
        childH = Me.ControlInfo.ChildH

        ' DTPicker
        Me.DTPicker.Name = "DTPicker1"
        Me.DTPicker.TabIndex = 0
        Me.DTPicker.MinDate = New Date(1900, 1, 1)

        Me.DTPicker.UseAppStyling = True
        Me.DTPicker.TabNavigation = Infragistics.Win.UltraWinMaskedEdit.MaskedEditTabNavigation.NextControl

        Me.lbTag.Size = New System.Drawing.Size(LableWidth, 20)
        Me.DTPicker.Anchor = (System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Top
        Me.DTPicker.Location = New System.Drawing.Point(LableWidth, 0)
        Me.DTPicker.Size = New System.Drawing.Size(childW, childH)
        Me.DTPicker.Enabled = Not ControlReadOnly
        If Mask <> "" Then
            Me.DTPicker.MaskInput = Mask
        End If

        cLableWidth = childW + LableWidth
        Me.Controls.Add(Me.DTPicker)
        ' Here the editor is not narrowed for the finder: the finder goes two pixels right of the
        ' editor and the control grows by MIFind.Width.
        If ControlInfo.ShowFinder And Not ControlReadOnly Then
            MIFind.Location = New System.Drawing.Point(cLableWidth + 2, 0)
            Me.Controls.Add(Me.MIFind)
            cLableWidth = cLableWidth + MIFind.Width
        End If

        Me.Controls.Add(Me.lbTag)
        CurControl = DTPicker
        Me.Name = ControlInfo.controlType

        ' MIEditControl
        Me.Size = New System.Drawing.Size(cLableWidth, MIEditControl.HConst)
        Me.ResumeLayout(False)
    End Sub

    Private Sub RenderWithCombo()

        ' The DropDown style allows typed text as well as picking from the list.
        If cBox Is Nothing Then cBox = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.SuspendLayout()
        Me.Controls.Clear()
        DisposetxtBox()
        DisposeMS()
        DisposeNC()
        DisposeChBox()
        DisposeDTPicker()

        Dim LableWidth As Integer
        Dim cLableWidth As Integer
        LableWidth = Me.ControlInfo.LabelLength
        Me.ControlInfo.ChildW = Me.Size.Width - LableWidth
        If Me.ControlInfo.ChildW < WConst Then Me.ControlInfo.ChildW = WConst
        Me.ControlInfo.ChildH = Me.Size.Height

        Dim childW, childH As Integer
        childW = Me.ControlInfo.ChildW
        childH = Me.ControlInfo.ChildH

        ' cBox
        Me.cBox.Name = "cBox"
        Me.cBox.TabIndex = 0
        Me.cBox.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown

        Me.cBox.UseAppStyling = True

        Me.lbTag.Size = New System.Drawing.Size(LableWidth, 20)
        Me.cBox.Anchor = (System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Top
        Me.cBox.Location = New System.Drawing.Point(LableWidth, 0)
        Me.cBox.Size = New System.Drawing.Size(childW, childH)
        Me.cBox.Enabled = Not ControlReadOnly
        cLableWidth = childW + LableWidth
        Me.Controls.Add(Me.cBox)
        'Conditions are based on control info now, not MSKFindBO.
        If ControlInfo.ShowFinder And Not ControlReadOnly Then
            MIFind.Location = New System.Drawing.Point(cLableWidth + 2, 0)
            Me.Controls.Add(Me.MIFind)
            cLableWidth = cLableWidth + MIFind.Width
        End If
        Me.Controls.Add(Me.lbTag)
        CurControl = cBox
        Me.Name = ControlInfo.controlType

        ' MIEditControl
        Me.Size = New System.Drawing.Size(cLableWidth, MIEditControl.HConst)
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' Works out a digit count, asks GetNumericFormats for a display format and an input mask, and
    ''' applies both to this control and to NC; codes 8 and 9 also pick up the session's currency
    ''' symbol and money permission.
    ''' </summary>
    Public Sub SetFormat()
        Dim mTO As String       'Editor Format
        Dim mTOmask As String   'Editor Mask
        Dim mScale As Integer   'Provided by Database. If precision = -1

        If mCurSource Is Nothing Then
            mScale = 0
        Else
            ' The field's SCALE becomes the digit count when mPrecision is -1; a missing
            ' definition stops here with a message and changes nothing.
            Dim defRow As DataRow = MITblDefManager.GetFieldDef(mControlInfo.TableName, mControlInfo.FieldName, True)
            If defRow Is Nothing Then
                MessageBox.Show("Format can not be set: no " & mControlInfo.FieldName & " in " & mControlInfo.TableName)
                Exit Sub
            Else
                mScale = CInt(defRow("SCALE"))
            End If
        End If
        ' Example: a field of scale 2 with precision -1 turns into mPrecision = 2 and sPrecision =
        ' "2"; later calls then take the plain branch.
        If mPrecision = EnPre.none Then
            mPrecision = mScale
            sPrecision = mPrecision.ToString
        ElseIf (mPrecision >= EnPre.qDec And mPrecision <= EnPre.tDec) Then
            'i.e., symbolic Precision value passed instead of an integer
            Dim drMC As DataRow = MIConfigManager.Options
            If drMC Is Nothing Then
                MsgBox("There is no Options in a source")
                Exit Sub
            End If
            Select Case mPrecision
                Case EnPre.qDec
                    mPrecision = CInt(drMC("qdec"))
                    sPrecision = "qdec"
                Case EnPre.mDec
                    mPrecision = CInt(drMC("mdec"))
                    sPrecision = "mdec"
                    ' The currency symbol and the ShowMoneyFields permission come from the current
                    ' session only when one exists; otherwise showMoneyFields stays False.
                    If MISession.getCurrentSession IsNot Nothing Then
                        mSymbol = MISession.getCurrentSession.homeCurrencySymbol
                        showMoneyFields = CType(MISession.getCurrentSession, IxviLor.Globals.MISession).PermList(IxviLor.Globals.gPermissions.ShowCosts)
                    End If
                Case EnPre.tDec
                    mPrecision = CInt(drMC("tdec"))
                    sPrecision = "tdec"
                    If MISession.getCurrentSession IsNot Nothing Then
                        mSymbol = MISession.getCurrentSession.homeCurrencySymbol
                        showMoneyFields = CType(MISession.getCurrentSession, IxviLor.Globals.MISession).PermList(IxviLor.Globals.gPermissions.ShowCosts)
                    End If
            End Select
        Else
            sPrecision = mPrecision.ToString
        End If
        ' Example: PositiveValue with two digits gives "+2", and with code 8 gives "+mdec".
        If mPositiveValue Then sPrecision = "+" & sPrecision
        IxviLor.ClientGlobals.MIUtils.GetNumericFormats(sPrecision, mTO, mTOmask, moneyField, Nothing, 0)
        Me.Mask = mTOmask
        Me.Format = mTO
        Me.NC.FormatString = mTO
        Me.NC.MaskInput = mTOmask
        ' A money field without the ShowMoneyFields permission becomes read-only and its numeric
        ' editor is disabled.
        If ((moneyField) And (Not showMoneyFields)) Then
            ControlReadOnly = True
            NC.Enabled = False
        End If
    End Sub

    'Used from Client Level Code (and can be used from this control's SetFormat logic eventually to avoid that the client layer maintain existing code)
    'Particularly, from tabSearch.NumericEditorMgr.CreateEditor and tabSearch.NumericEditorMgr.UpdateNumericEditor
    Public Sub SetMoneyFormat(ByVal decimalPrecision As String, ByRef culture As Globalization.CultureInfo, ByVal srcToFuncX As Double, ByVal showAsSrcCur As Boolean)

        ' Called by the client with a culture and rate to show a money field in source or
        ' functional currency; it reformats NC, converts the cached value for display and
        ' re-renders.
        If isMoneyField Then
            moneyField = True
            Dim mTO As String       'Editor Format
            Dim mTOmask As String   'Editor Mask
            IxviLor.ClientGlobals.MIUtils.GetNumericFormats(decimalPrecision, mTO, mTOmask, moneyField, culture, 0)
            ' Decides which conversion applies on display and in NC_ValueChanged from now on.
            showingInSrcCur = showAsSrcCur
            NC.FormatProvider = culture
            Me.moneySrcToFuncX = srcToFuncX

            Me.Mask = mTOmask
            Me.Format = mTO
            Me.NC.FormatString = mTO
            Me.NC.MaskInput = mTOmask
            If ((moneyField) And (Not showMoneyFields)) Then
                ControlReadOnly = True
                NC.Enabled = False
            End If
            ' Turned off so writing NC does not trigger NC_ValueChanged converting the displayed
            ' value back into mValueData.
            AllowUpdate = False
            If showingInSrcCur = valStoredInSrcCur Then
                NC.Value = mValueData
            ElseIf showingInSrcCur Then
                ' Example: a cached 150 stored in functional currency with a rate of 1.5 shows as
                ' 100 in source currency.
                NC.Value = Math.Round(mValueData / moneySrcToFuncX, mPrecision)
            Else
                NC.Value = Math.Round(mValueData * moneySrcToFuncX, mPrecision)
            End If
            AllowUpdate = True
            ' Re-rendering applies the new Format and Mask through RenderWithNumeric.
            ResetControl()
        End If
    End Sub

    ''' <summary>
    ''' Goes back to functional-currency display with the default format provider and the stored
    ''' precision text, using the new rate for conversion.
    ''' </summary>
    Public Sub ResetMoneyFormat(ByVal srcToFuncX As Double)
        If isMoneyField Then
            moneyField = True
            Dim mTO As String       'Editor Format
            Dim mTOmask As String   'Editor Mask
            IxviLor.ClientGlobals.MIUtils.GetNumericFormats(sPrecision, mTO, mTOmask, moneyField, Nothing, 0)
            showingInSrcCur = False
            NC.FormatProvider = Nothing
            Me.moneySrcToFuncX = srcToFuncX

            Me.Mask = mTOmask
            Me.Format = mTO
            Me.NC.FormatString = mTO
            Me.NC.MaskInput = mTOmask
            If ((moneyField) And (Not showMoneyFields)) Then
                ControlReadOnly = True
                NC.Enabled = False
            End If
            AllowUpdate = False
            If showingInSrcCur = valStoredInSrcCur Then
                NC.Value = mValueData
            ElseIf showingInSrcCur Then
                NC.Value = Math.Round(mValueData / moneySrcToFuncX, mPrecision)
            Else
                NC.Value = Math.Round(mValueData * moneySrcToFuncX, mPrecision)
            End If
            AllowUpdate = True
            ResetControl()
        End If
    End Sub
    ''' <summary>
    ''' Without a data source the designer's Mask is applied with raw data and literal display;
    ''' otherwise the field definition's Mask is used.
    ''' </summary>
    Public Sub SetMask()
        If mCurSource Is Nothing Then
            'Mask can be set at designer mode...
            Me.MS.InputMask = Mask
            Me.MS.PromptChar = " "c
            Me.MS.InsertMode = True
            Me.MS.DataMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw
            Me.MS.DisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals
            Exit Sub
        Else
            Dim defRow As DataRow = MITblDefManager.GetFieldDef(mControlInfo.TableName, mControlInfo.FieldName, True)
            If defRow Is Nothing Then
                MessageBox.Show("Mask can not be set: no " & mControlInfo.FieldName & " in " & mControlInfo.TableName & "_def")
                Exit Sub
            Else
                Dim i As Integer
                Dim m As String
                If defRow.IsNull("Mask") Then
                    m = ""
                    Me.MS.PromptChar = " "c
                Else
                    m = CStr(defRow("Mask"))
                    Dim l As Integer = m.Length
                    Dim AllStars As Boolean = True
                    ' A mask made only of '*' characters, e.g. "****", means a password field, and
                    ' the masked editor refuses that case with a message.
                    For i = 0 To l - 1
                        If m(i) <> "*" Then AllStars = False
                    Next
                    If AllStars Then MessageBox.Show("Masked Edit Control can not be used for a Password")
                End If
                ' Stored in Mask as well, so Bind and later renders reuse it without another
                ' lookup.
                Me.Mask = m
                MS.InputMask = m
                MS.InsertMode = True
            End If
        End If
    End Sub
    Public Sub SetFinderIcon(ByVal imageListIndex As Integer)
        Me.MIFind.Image = Me.ImageList1.Images(imageListIndex)
        ResetControl()
    End Sub

    ''' <summary>
    ''' Sets the text box's maximum length from the field definition and, for an all-star mask,
    ''' turns the box into a single-line password field.
    ''' </summary>
    Public Sub SetPassword()

        Dim defRow As DataRow = MITblDefManager.GetFieldDef(mControlInfo.TableName, mControlInfo.FieldName, True)
        If defRow Is Nothing Then
            MessageBox.Show("Mask can not be set: no " & mControlInfo.FieldName & " in " & mControlInfo.TableName & "_def")
            Exit Sub
        Else
            ' The field Length always limits txtBox input; mMaxTextLength follows it only when the
            ' field has a mask.
            Dim l As Integer = CInt(defRow("Length"))
            Me.txtBox.MaxLength = l
            If Not defRow.IsNull("Mask") Then

                mMaxTextLength = l
                Dim i As Integer
                Dim m As String = CStr(defRow("Mask"))
                l = m.Length
                Dim AllStars As Boolean = True
                For i = 0 To l - 1
                    If m(i) <> "*" Then AllStars = False
                Next
                ' Password mode needs a single line, so Multiline is switched off both on the box
                ' and in the property.
                If AllStars Then
                    txtBox.Multiline = False
                    Multiline = False
                    txtBox.PasswordChar = "*"c
                    ' Example: mask "****" gives PasswordStr "****", a string as long as the mask
                    ' rather than the entered text.
                    Dim ArrChar(l - 1) As Char
                    For k As Short = 0 To l - 1
                        ArrChar(k) = "*"c
                    Next
                    PasswordStr = New String(ArrChar)
                Else
                    PasswordStr = ""
                End If
                ' The mask is cleared so no later render applies it to the text box.
                Me.Mask = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the combo items from two comma-separated definition columns, PRESENTS_LIST for the
    ''' shown text and PRESENTS_VALUES for the stored values; integer fields get ValueHolder items
    ''' and text fields get StringHolder items.
    ''' </summary>
    Public Sub SetPresentsList()
        Dim i As Integer
        Const quote As Char = """"c
        Dim PrList As String, PrValues() As String, PrValuesStr As String
        Dim strB As System.Text.StringBuilder, arrTextArray() As String, arrIntArray() As Integer
        Dim defRow As DataRow = MITblDefManager.GetFieldDef(mControlInfo.TableName, mControlInfo.FieldName, True)
        If defRow Is Nothing Then
            MessageBox.Show("Mask can not be set: no " & mControlInfo.FieldName & " in " & mControlInfo.TableName & "_def")
            PresentsList = Nothing
            Exit Sub
        Else
            If Not defRow.IsNull("PRESENTS_LIST") And Not defRow.IsNull("PRESENTS_VALUES") Then
                PrList = CStr(defRow("PRESENTS_LIST"))
                PrValuesStr = CStr(defRow("PRESENTS_VALUES"))
                PresentsList = New System.Collections.ArrayList

                ' Display entries are split on commas, so an entry cannot itself contain a comma.
                PrValues = PrList.Split(",")

                '   remove all quotes from presence list if they are still present
                i = 0
                Do While PrValues.Length - 1 >= i
                    PrValues(i) = PrValues(i).Trim()
                    PrValues(i) = PrValues(i).Trim(quote)
                    i += 1
                Loop
                'end removing quote (") from presence list

                If InStr(CStr(defRow("TYPE_NAME")), "int") > 0 Then
                    'Integer Presents Values
                    Dim arrPrValues() As String

                    arrPrValues = PrValuesStr.Split(",")
                    ' Integer lists must have as many values as display entries; e.g.
                    ' "Open","Closed" with values 1,2 gives two items, while a count mismatch
                    ' drops the list and shows an error.
                    If arrPrValues.Length <> PrValues.Length Then
                        PresentsList = Nothing
                        MsgBox("Error: Wrong PresentsList")
                        Exit Sub
                    End If

                    ReDim arrIntArray(PrValues.Length - 1)

                    i = 0
                    Do While PrValues.Length - 1 >= i
                        '   remove all quotes from presence value list if they are still present
                        arrPrValues(i) = arrPrValues(i).Trim()
                        arrPrValues(i) = arrPrValues(i).Trim(quote)
                        ' A value that is not an integer makes Convert.ToInt32 throw out of this
                        ' method.
                        arrIntArray(i) = Convert.ToInt32(arrPrValues(i))
                        PresentsList.Add(New ValueHolder(arrIntArray(i), PrValues(i)))
                        i += 1
                    Loop
                Else

                    'Text Presents Values
                    ReDim arrTextArray(PrValues.Length - 1)
                    ' Text values are parsed by hand: e.g. "A","B" loses its outer quotes to
                    ' become A","B, and each pass copies characters up to the next quote, then
                    ' strips the quote, comma, quote before the following value.
                    PrValuesStr = PrValuesStr.Trim(quote)
                    PrValuesStr = PrValuesStr.TrimStart(quote)
                    PrValuesStr = PrValuesStr.TrimEnd(quote)

                    Dim k As Integer
                    For k = 0 To PrValues.Length - 1
                        strB = New System.Text.StringBuilder

                        Dim strBB As New System.Text.StringBuilder(PrValuesStr)

                        Dim j As Integer

                        For j = 0 To strBB.Length - 1
                            If Not (strBB(j) = quote) Then
                                strB.Insert(j, strBB(j), 1)

                                ' Removing the copied character from the front of PrValuesStr
                                ' moves the remainder forward for the next pass of k.
                                PrValuesStr = PrValuesStr.TrimStart(strBB(j))

                            Else
                                PrValuesStr = PrValuesStr.TrimStart(quote)
                                PrValuesStr = PrValuesStr.TrimStart(CChar(","))
                                PrValuesStr = PrValuesStr.TrimStart(quote)
                                Exit For
                            End If
                        Next
                        arrTextArray(k) = strB.ToString
                    Next
                    i = 0
                    Do While PrValues.Length - 1 >= i
                        ' Surrounding blanks are trimmed from each text value before it is stored.
                        arrTextArray(i) = arrTextArray(i).Trim
                        i += 1
                    Loop
                    i = 0
                    Do While PrValues.Length - 1 >= i
                        ' Each item pairs a stored text value with its display text, in the same
                        ' order as the list.
                        PresentsList.Add(New StringHolder(arrTextArray(i), PrValues(i)))
                        i += 1
                    Loop
                End If
            Else
                MessageBox.Show(" No PresentsList for : " & mControlInfo.FieldName & " in " & mControlInfo.TableName & "_def")
                PresentsList = Nothing
            End If
        End If
    End Sub

#Region "Render methods"

    ''' <summary>
    ''' Unlike the date and combo layouts, the numeric layout reserves room for the finder inside
    ''' the current width: 200 wide, label 80, finder 20 leaves 98 for NC and totals 80 + 98 + 22 =
    ''' 200.
    ''' </summary>
    Private Sub RenderWithNumeric()

        If NC Is Nothing Then NC = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
        Me.SuspendLayout()
        Me.Controls.Clear()
        DisposecBox()
        DisposetxtBox()
        DisposeMS()
        DisposeChBox()
        DisposeDTPicker()

        Dim CurrentLocation As Integer = 0
        Dim LableWidth As Integer
        LableWidth = Me.ControlInfo.LabelLength
        'This is design-time warning nuisance - the border may be off some twips, disregarding the visibility of the control
        If (Me.ControlInfo.ShowFinder) And (Not ControlReadOnly) Then
            Me.ControlInfo.ChildW = Me.Size.Width - LableWidth - Me.MIFind.Width - 2
        Else
            Me.ControlInfo.ChildW = Me.Size.Width - LableWidth
        End If


        If Me.ControlInfo.ChildW < WConst Then
            Me.ControlInfo.ChildW = WConst
        End If
        Me.ControlInfo.ChildH = Me.Size.Height

        Dim childW, childH As Integer
        childW = Me.ControlInfo.ChildW
        childH = Me.ControlInfo.ChildH

        ' NC
        Me.NC.Name = "NC"
        Me.NC.TabIndex = 0
        Me.NC.UseFlatMode = Infragistics.Win.DefaultableBoolean.[True]
        ' NC works in Double; the ValueData getter converts its value to Decimal for the binding.
        Me.NC.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double
        Me.NC.MaxValue = CMaxValue
        Me.NC.MinValue = CMinValue
        Me.NC.TabNavigation = Infragistics.Win.UltraWinMaskedEdit.MaskedEditTabNavigation.NextControl
        Me.NC.Font = Me.Font

        ' A Format or Mask set earlier is applied at every render, which is how SetFormat's
        ' results survive ResetControl.
        If Format <> "" Then Me.NC.FormatString = Format
        If Mask <> "" Then Me.NC.MaskInput = Mask

        Me.NC.PromptChar = " "c
        Me.NC.Appearance = appearance
        Me.NC.ButtonAppearance = buttonAppearance

        Me.lbTag.Size = New System.Drawing.Size(LableWidth, 20)
        CurrentLocation = CurrentLocation + LableWidth
        Me.NC.Anchor = (System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Top
        Me.NC.Location = New System.Drawing.Point(CurrentLocation, 0)
        Me.NC.Size = New System.Drawing.Size(childW, childH)
        Me.NC.Enabled = Not ControlReadOnly
        CurrentLocation = CurrentLocation + childW
        Me.Controls.Add(Me.NC)

        If (ControlInfo.ShowFinder) And (Not ControlReadOnly) Then
            Me.MIFind.Location = New System.Drawing.Point(CurrentLocation + 2, 0)
            Me.Controls.Add(Me.MIFind)
            CurrentLocation = CurrentLocation + MIFind.Width + 2
        End If

        Me.Controls.Add(Me.lbTag)
        CurControl = NC
        Me.Name = ControlInfo.controlType

        ' MIEditControl
        Me.Size = New System.Drawing.Size(CurrentLocation, MIEditControl.HConst)
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' The same layout as the numeric editor, but for the masked editor, using raw data mode.
    ''' </summary>
    Private Sub RenderWithMask()


        If Me.MS Is Nothing Then Me.MS = New Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit
        Me.SuspendLayout()
        Me.Controls.Clear()
        DisposecBox()
        DisposetxtBox()
        DisposeNC()
        DisposeChBox()
        DisposeDTPicker()

        Dim CurrentLocation As Integer = 0
        Dim LableWidth As Integer
        LableWidth = Me.ControlInfo.LabelLength

        If (Me.ControlInfo.ShowFinder) And (Not ControlReadOnly) Then
            Me.ControlInfo.ChildW = Me.Size.Width - LableWidth - Me.MIFind.Width - 2
        Else
            Me.ControlInfo.ChildW = Me.Size.Width - LableWidth
        End If

        If Me.ControlInfo.ChildW < WConst Then
            Me.ControlInfo.ChildW = WConst
        End If
        Me.ControlInfo.ChildH = Me.Size.Height

        Dim childW, childH As Integer
        childW = Me.ControlInfo.ChildW
        childH = Me.ControlInfo.ChildH

        ' MS
        Me.MS.Name = "MS"
        Me.MS.TabIndex = 0
        Me.MS.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.VisualStudio2005
        Me.MS.UseFlatMode = Infragistics.Win.DefaultableBoolean.[True]
        Me.MS.EditAs = Infragistics.Win.UltraWinMaskedEdit.EditAsType.UseSpecifiedMask
        Me.MS.InsertMode = True
        ' The prompt shown in unfilled positions; SetMask sets a blank prompt only in its unbound
        ' path or when the field has no mask.
        Me.MS.PromptChar = "_"c
        Me.MS.Appearance = appearance
        Me.MS.TabNavigation = Infragistics.Win.UltraWinMaskedEdit.MaskedEditTabNavigation.NextControl
        ' Raw data mode keeps literals out of Value while the display shows them, so bound data
        ' holds only the typed characters.
        Me.MS.DataMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw
        Me.MS.DisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals
        Me.MS.Font = Me.Font

        Me.lbTag.Size = New System.Drawing.Size(LableWidth, 20)
        Me.lbTag.Enabled = True
        CurrentLocation = CurrentLocation + LableWidth
        Me.MS.Anchor = (System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Top
        Me.MS.Location = New System.Drawing.Point(CurrentLocation, 0)
        Me.MS.Size = New System.Drawing.Size(childW, childH)
        Me.MS.Enabled = Not ControlReadOnly
        If Mask <> "" Then Me.MS.InputMask = Mask
        CurrentLocation = CurrentLocation + childW
        Me.Controls.Add(Me.MS)

        If (ControlInfo.ShowFinder) And (Not ControlReadOnly) Then
            Me.MIFind.Location = New System.Drawing.Point(CurrentLocation + 2, 0)
            Me.Controls.Add(Me.MIFind)
            CurrentLocation = CurrentLocation + MIFind.Width + 2
        End If

        Me.Controls.Add(Me.lbTag)
        CurControl = MS
        Me.Name = ControlInfo.controlType

        ' MIEditControl
        Me.Size = New System.Drawing.Size(CurrentLocation, MIEditControl.HConst)
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' The same layout as the masked editor, plus multiline support: a multiline box keeps the
    ''' control's current height and anchors to the bottom.
    ''' </summary>
    Private Sub RenderWithText()

        ' txtBox and button
        If Me.txtBox Is Nothing Then Me.txtBox = New Infragistics.Win.UltraWinEditors.UltraTextEditor

        Me.SuspendLayout()
        Me.Controls.Clear()
        DisposecBox()
        DisposeMS()
        DisposeNC()
        DisposeChBox()
        DisposeDTPicker()

        Dim CurrentLocation As Integer = 0
        Dim LableWidth As Integer
        LableWidth = Me.ControlInfo.LabelLength
        If (Me.ControlInfo.ShowFinder) And (Not ControlReadOnly) Then
            Me.ControlInfo.ChildW = Me.Size.Width - LableWidth - Me.MIFind.Width - 2
        Else
            Me.ControlInfo.ChildW = Me.Size.Width - LableWidth
        End If
        If Me.ControlInfo.ChildW < WConst Then
            Me.ControlInfo.ChildW = WConst
        End If
        Me.ControlInfo.ChildH = Me.Size.Height

        Dim childW, childH As Integer
        childW = Me.ControlInfo.ChildW
        childH = Me.ControlInfo.ChildH

        ' txtBox
        Me.txtBox.BeginInit()
        Me.txtBox.UseFlatMode = Infragistics.Win.DefaultableBoolean.[True]
        Me.txtBox.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.VisualStudio2005
        Me.txtBox.Name = "txtBox"
        Me.txtBox.TabIndex = 0
        Me.txtBox.Appearance = appearance
        Me.txtBox.Font = Me.Font


        Me.lbTag.Size = New System.Drawing.Size(LableWidth, 20)
        Me.lbTag.Enabled = True
        Me.lbTag.Visible = True
        CurrentLocation = CurrentLocation + LableWidth
        Me.txtBox.Anchor = (System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Top
        Me.txtBox.Location = New System.Drawing.Point(CurrentLocation, 0)
        Me.txtBox.Size = New System.Drawing.Size(childW, childH)

        Me.txtBox.Multiline = Multiline

        'turn Scroll on if the Control is MultiLine
        If Multiline AndAlso VScrollBars Then
            Me.txtBox.ScrollBars = Windows.Forms.ScrollBars.Vertical
        End If

        If Multiline Then
            ' The bottom anchor lets a multiline box grow vertically with the control.
            Me.txtBox.Anchor = Me.txtBox.Anchor Or (System.Windows.Forms.AnchorStyles.Bottom)
        End If
        Me.txtBox.Enabled = Not ControlReadOnly
        CurrentLocation = CurrentLocation + childW

        If (ControlInfo.ShowFinder) And (Not ControlReadOnly) Then
            Me.MIFind.Location = New System.Drawing.Point(CurrentLocation + 2, 0)
            Me.Controls.Add(Me.MIFind)
            CurrentLocation = CurrentLocation + MIFind.Width + 2
        End If
        Me.Controls.Add(Me.lbTag)
        Me.Controls.Add(Me.txtBox)
        CurControl = txtBox
        Me.Name = ControlInfo.controlType
        Me.txtBox.EndInit()

        ' MIEditControl
        If Multiline Then
            Me.Size = New System.Drawing.Size(CurrentLocation, Me.Size.Height)
        Else
            Me.Size = New System.Drawing.Size(CurrentLocation, MIEditControl.HConst)
        End If
        ' The box is sized again after the control resize, because anchoring may have stretched it
        ' when the control's width changed.
        Me.txtBox.Size = New System.Drawing.Size(childW, childH)
        Me.ResumeLayout(False)
    End Sub

#End Region

    ''' <summary>
    ''' Bound mode needs DataSource, TableName and FieldName all set, plus a CurSource; it sets the
    ''' caption, binds ValueData to "Table.Field" and prepares the editor for its type. Otherwise
    ''' only numeric and masked editors get their format or mask.
    ''' </summary>
    Public Sub Bind()
        Dim k As String  'binding key
        Dim drF As DataRow
        Dim i As Integer

        'Check mandatory properties
        If ControlInfo.DataSource <> "" And Me.ControlInfo.TableName <> "" And Me.ControlInfo.FieldName <> "" Then
            If MCurSource Is Nothing Then
                MessageBox.Show("Please, select a DataSource")
                Exit Sub
            Else
                ' Design mode stops here, after the data source check but before any definition
                ' lookup or binding.
                If Me.DesignMode Then Exit Sub
            End If
            drF = MITblDefManager.GetFieldDef(MControlInfo.TableName, MControlInfo.FieldName, True)
            If drF Is Nothing Then
                'It is probably a detail field in SalesOrders (something besides Master)
                MessageBox.Show("Binding error: no " & ControlInfo.FieldName & " in " & ControlInfo.TableName)
                Exit Sub
            End If
            If Not UseLabelText Then
                ' The caption comes from the field definition's IXVILOR_NAME unless UseLabelText
                ' is set.
                Me.lbTag.Text = drF("IXVILOR_NAME")
            Else
                Me.lbTag.Text = LabelText
            End If

            ' The binding member is "Table.Field", e.g. "Orders.Status", resolved against
            ' CurSource.
            k = MControlInfo.TableName & "." & MControlInfo.FieldName
            'take only real fieldname, a detail BO field name causes errors
            Me.DataBindings.Clear()
            Dim y As System.Windows.Forms.Binding
            y = New System.Windows.Forms.Binding("ValueData", CurSource, k)
            If Not y Is Nothing Then Me.DataBindings.Add(y)

            Select Case MControlInfo.controlType
                Case ControlType.NumericControl
                    ' A preset Mask and Format are reused; if either is missing, SetFormat
                    ' computes both from the definition.
                    If Me.Mask <> "" And Me.Format <> "" Then
                        Me.NC.MaskInput = Me.Mask
                        Me.NC.FormatString = Me.Format
                    Else
                        SetFormat()
                        Me.NC.MaskInput = Me.Mask
                        Me.NC.FormatString = Me.Format
                    End If
                    ' An "X" anywhere in the field's ATTRIBUTES marks a value stored in source
                    ' currency; display starts in the same currency, so no conversion applies
                    ' until SetMoneyFormat.
                    valStoredInSrcCur = (CStr(drF("ATTRIBUTES")).LastIndexOf("X") > -1)
                    showingInSrcCur = valStoredInSrcCur
                    Me.NC.Value = mValueData
                    AllowUpdate = True
                    ' lbBox mirrors the formatted text for the secret display.
                    Me.lbBox.Text = NC.Text
                Case ControlType.EditControl
                    AllowUpdate = False
                    If Me.Mask <> "" Then
                        Me.MS.InputMask = Me.Mask
                    Else
                        SetMask()
                        Me.MS.InputMask = Me.Mask
                    End If

                    Me.MS.Value = mValueData.ToString.TrimEnd(" "c)
                    AllowUpdate = True
                    CurControl = MS
                    Me.lbBox.Text = MS.Text
                Case ControlType.TextBox
                    SetPassword()
                    ' A read-only password field shows the star run in lbBox instead of the value.
                    If (Me.ControlReadOnly) AndAlso (PasswordStr <> "") Then Me.lbBox.Text = PasswordStr
                    Me.txtBox.MaxLength = CInt(drF("LENGTH"))

                    CurControl = txtBox
                Case ControlType.ComboBox
                    SetPresentsList()

                    ' Without a list the combo stays empty and AllowUpdate keeps its earlier
                    ' value.
                    If PresentsList Is Nothing Then MessageBox.Show("No PresentsList for this field") : Exit Sub

                    AllowUpdate = False
                    cBox.Items.Clear()
                    For i = 0 To PresentsList.Count - 1
                        ' Each item adds its stored value as the data value and its text as what
                        ' the user sees.
                        cBox.Items.Add(PresentsList.Item(i).ValIndex, PresentsList.Item(i).ValValue)
                    Next i

                    If InStr(CStr(drF("TYPE_NAME")), "int") > 0 Then
                        'Integer Presents Values
                        If CInt(mValueData) <> -1 Then
                            cBox.Value = CInt(mValueData)
                            lbBox.Text = cBox.Text
                        Else
                            cBox.Value = -1
                            lbBox.Text = ""
                        End If
                    Else
                        'Text Presents Values
                        cBox.Value = mValueData.ToString
                        lbBox.Text = cBox.Text
                    End If
                    AllowUpdate = True
                    CurControl = cBox

                Case ControlType.DataTimePicker
                    If mIsISODate Then
                        ' ISO fields keep a string in the cache, which is converted back to a date
                        ' for display.
                        DTPicker.Value = MIGlobalUtils.ConvertFromISODateString(mValueData)
                    End If
                Case ControlType.CheckBox
                    CurControl = ChBox
            End Select
        Else

            ' Unbound mode: only numeric and masked editors need format or mask set up from the
            ' properties.
            Select Case MControlInfo.controlType
                Case ControlType.NumericControl
                    If Me.Mask <> "" And Me.Format <> "" Then
                        Me.NC.MaskInput = Me.Mask
                        Me.NC.FormatString = Me.Format
                    Else
                        SetFormat()
                        Me.NC.MaskInput = Me.Mask
                        Me.NC.FormatString = Me.Format
                    End If
                    Me.NC.Value = mValueData
                    Me.lbBox.Text = NC.Text
                Case ControlType.EditControl
                    AllowUpdate = False
                    If Me.Mask <> "" Then
                        Me.MS.InputMask = Me.Mask
                    Else
                        SetMask()
                        Me.MS.InputMask = Me.Mask
                    End If

                    Me.MS.Value = mValueData.ToString.TrimEnd(" "c)
                    AllowUpdate = True
                    CurControl = MS
                    Me.lbBox.Text = MS.Text
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Load re-renders, resets mValueData to a type default, sets the caption, binds unless
    ''' LateBinding or design mode, then builds the finder tooltip from the caption.
    ''' </summary>
    Private Sub MIEditControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AllowResize = True
        ResetControl()

        mIsISODate = False
        Select Case mControlInfo.controlType
            Case ControlType.DataTimePicker
                ' A date field is treated as an ISO string when its table definition carries
                ' attribute "D"; that lookup happens only when there is a data source and a field
                ' name.
                If (Not mCurSource Is Nothing AndAlso mControlInfo.FieldName.Trim.Length > 0) Then
                    mIsISODate = IxviLor.TblDefManager.MITblDefManager.HasAttribute(mControlInfo.TableName, mControlInfo.FieldName, "D")

                End If
                If mIsISODate Then
                    mValueData = MIGlobalUtils.ConvertToISODateString(Date.Now(), True)
                Else
                    mValueData = Date.Now
                End If
            Case ControlType.ComboBox
                ' -1 matches the no-selection value Bind checks for integer combos.
                mValueData = -1
            Case ControlType.EditControl
                mValueData = "0"
            Case ControlType.NumericControl
                mValueData = 0D
            Case ControlType.TextBox
                mValueData = "0"
            Case ControlType.CheckBox
                mValueData = False
        End Select
        ' Requires the SupportsTransparentBackColor style set in the constructor.
        BackColor = Color.Transparent

        lbTag.BackColor = Color.Transparent
        lbTag.Font = LabelFont

        'Set up UseLabelText
        If UseLabelText Then
            lbTag.Text = LabelText
        Else
            If Not mCurSource Is Nothing Then
                Dim defRow As DataRow = MITblDefManager.GetFieldDef(mControlInfo.TableName, mControlInfo.FieldName, True)
                If defRow Is Nothing Then
                    MessageBox.Show("Load error: no " & mControlInfo.FieldName & " in " & mControlInfo.TableName)
                    Exit Sub
                Else
                    lbTag.Text = defRow("IXVILOR_NAME")
                End If
            Else
                ' Unbound controls show the bare field name as their caption.
                lbTag.Text = mControlInfo.FieldName
            End If
        End If
        'End Setting up UseLabelText

        If Not LateBinding And Not Me.DesignMode Then Bind()

        Dim aFT(0) As String
        aFT(0) = lbTag.Text
        ' The tooltip text is the "MIEditControl.FinderToolTip" resource with the caption put into
        ' it.
        Dim sFT As String = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "MIEditControl.FinderToolTip", aFT)
        If Not MIFind Is Nothing Then ToolTip1.SetToolTip(MIFind, sFT)
    End Sub

    '1 iteration for Parent to Controls
    Public Sub ResetControl()
        Try
            SetupAppearance()
            AllowResize = True

            If mControlInfo Is Nothing Then mControlInfo = New ClassInfo(HConst, WConst)
            'Used To Make Secret Object In Design Mode
            If MakeItSecret Then
                Me.RenderlbBox()
                Exit Sub
            End If

            Select Case mControlInfo.controlType
                Case ControlType.CheckBox
                    RenderWithCheck()
                Case ControlType.NumericControl
                    RenderWithNumeric()
                Case ControlType.EditControl
                    RenderWithMask()
                Case ControlType.TextBox
                    RenderWithText()
                Case ControlType.ComboBox
                    RenderWithCombo()
                Case ControlType.DataTimePicker
                    RenderWithDTPicker()
            End Select

        Catch ex As Exception
            Me.ResumeLayout(False)
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Only in design mode: keeps the control at least label plus WConst wide and HConst high
    ''' (multiline text boxes may be taller), then copies the editor's size into ControlInfo.
    ''' </summary>
    Private Sub MIEditControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Dim minWidth As Integer
        Dim minHeight As Integer = HConst

        If Me.DesignMode Then
            If AllowResize Then
                ' Example: label 80 gives a 100 minimum; a numeric or masked editor with finder
                ' needs 120, a text box with finder 122.
                minWidth = Me.ControlInfo.LabelLength + WConst
                Select Case Me.mControlInfo.controlType
                    Case ControlType.NumericControl
                        If Me.ControlInfo.ShowFinder Then
                            minWidth += minHeight
                        End If
                        If Me.Width < minWidth Then
                            Me.Size = New System.Drawing.Size(minWidth, minHeight)
                        End If
                        If Me.Height <> minHeight Then
                            Me.Size = New System.Drawing.Size(Me.Size.Width, minHeight)
                        End If
                        'fix errors when control on panel
                        Me.mControlInfo.ChildW = NC.Size.Width
                        Me.mControlInfo.ChildH = NC.Size.Height
                    Case ControlType.EditControl
                        If Me.ControlInfo.ShowFinder Then
                            minWidth += minHeight
                        End If
                        If Me.Width < minWidth Then
                            Me.Size = New System.Drawing.Size(minWidth, minHeight)
                        End If
                        If (Me.Height <> minHeight) Then
                            Me.Size = New System.Drawing.Size(Me.Size.Width, minHeight)
                        End If
                        'fix errors when control on panel
                        Me.mControlInfo.ChildW = MS.Size.Width
                        Me.mControlInfo.ChildH = MS.Size.Height
                    Case ControlType.TextBox
                        If Me.ControlInfo.ShowFinder Then
                            minWidth += minHeight + 2
                        End If
                        If Me.Width < minWidth Then
                            Me.Size = New System.Drawing.Size(minWidth, minHeight)
                        End If
                        'If Multiline grow MEC also vertically
                        If Multiline Then
                            If Me.Height < minHeight Then
                                Me.Size = New System.Drawing.Size(Me.Size.Width, minHeight)
                            End If
                        ElseIf Me.Height <> minHeight Then
                            Me.Size = New System.Drawing.Size(Me.Size.Width, minHeight)
                        End If

                        ' The text box height follows the control so a multiline box fills the
                        ' taller area.
                        Me.txtBox.Size = New System.Drawing.Size(Me.txtBox.Size.Width, Me.Size.Height)

                        Me.mControlInfo.ChildW = Me.txtBox.Size.Width
                        Me.mControlInfo.ChildH = Me.txtBox.Size.Height
                    Case ControlType.ComboBox
                        If Me.Width < minWidth Then
                            Me.Size = New System.Drawing.Size(minWidth, minHeight)
                        End If
                        'fix errors when control on panel
                        If Me.Height <> minHeight Then
                            Me.Size = New System.Drawing.Size(Me.Size.Width, minHeight)
                        End If
                        Me.mControlInfo.ChildW = Me.cBox.Size.Width
                        Me.mControlInfo.ChildH = Me.cBox.Size.Height
                    Case ControlType.DataTimePicker
                        If Me.Width < minWidth Then
                            Me.Size = New System.Drawing.Size(minWidth, minHeight)
                        End If
                        'fix errors when control on panel
                        If Me.Height <> minHeight Then
                            Me.Size = New System.Drawing.Size(Me.Size.Width, minHeight)
                        End If
                        Me.mControlInfo.ChildW = Me.DTPicker.Size.Width
                        Me.mControlInfo.ChildH = Me.DTPicker.Size.Height
                End Select
            Else
                ' During designer initialization only a 40 x HConst minimum applies, so loading
                ' serialized sizes is not clipped by the per-type rules.
                minWidth = 40
                minHeight = HConst

                If Me.Width < minWidth Then
                    Me.Size = New System.Drawing.Size(minWidth, minHeight)
                End If
                If Me.Height < minHeight Then
                    Me.Size = New System.Drawing.Size(minWidth, minHeight)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' After any editor validates, the current DataRowView of CurSource and the table is ended,
    ''' committing the edit to the row; this requires the current item to be a DataRowView.
    ''' </summary>
    Private Sub common_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBox.Validated, cBox.Validated, DTPicker.Validated, NC.Validated, MS.Validated, ChBox.Validated
        Dim cTable As String = mControlInfo.TableName
        If AutoEndEdit Then
            If Not CurSource Is Nothing AndAlso cTable.Trim <> "" Then
                If Me.BindingContext(CurSource, cTable).Count > 0 Then CType(Me.BindingContext(CurSource, cTable).Current, DataRowView).EndEdit()
            End If
        End If
    End Sub

    Private Sub common_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtBox.Validating, cBox.Validating, DTPicker.Validating, NC.Validating, MS.Validating, ChBox.Validating
        Dim emptyControl As Boolean = False
        Dim cancelCheck As Boolean = False
        RaiseEvent CheckRequired(Me, cancelCheck)
        If Not cancelCheck Then
            ' Only the masked, text and date editors can count as empty here; numeric, combo and
            ' checkbox are never treated as empty in this handler.
            If TypeOf (sender) Is Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit Then
                If IsDBNull(MS.Value) OrElse MS.Value.Length = 0 Then emptyControl = True
            ElseIf TypeOf (sender) Is Infragistics.Win.UltraWinEditors.UltraTextEditor Then
                If txtBox.Text.Length = 0 Then emptyControl = True
            ElseIf TypeOf (sender) Is Infragistics.Win.UltraWinEditors.UltraDateTimeEditor Then
                If IsDBNull(DTPicker.Value) Then emptyControl = True
            End If

            If emptyControl Then
                Dim cancelValidation As Boolean = False
                RaiseEvent RequiredAndEmpty(Me, cancelValidation)
                If cancelValidation Then
                    e.Cancel = True
                    Return
                End If
            End If
        End If
        ' Raises the control's own Validating so form-level handlers also see it; a cancel from
        ' RequiredAndEmpty returns before this point.
        Me.OnValidating(e)
    End Sub

    ''' <summary>
    ''' False unless RequiredField is set; otherwise the same test as IsEmpty.
    ''' </summary>
    Public Function IsRequiredAndEmpty() As Boolean
        If Not mReqField Then Return False
        Return IsEmpty()

    End Function
    ''' <summary>
    ''' Uses the shadowed Enabled, i.e. Not ControlReadOnly, plus Visible.
    ''' </summary>
    Public Function IsEnabledAndEmpty() As Boolean
        If Not Me.Enabled OrElse Not Me.Visible Then Return False
        Return IsEmpty()
    End Function
    'Overloads doesn't work ValueData overridden in form level, so it is removed.
    Public Function IsEmpty() As Boolean
        'Note, IsDBNull is not treated here. It presumes both the control is empty, and the DataRow will take care of DBNull condition

        If Not Me.MS Is Nothing Then
            ' Tests the first editor that still exists, in the order MS, txtBox, DTPicker, NC;
            ' since rendering disposes and clears the others, that is normally the displayed one,
            ' and a checkbox or combo layout returns False.
            Return (IsDBNull(MS.Value) OrElse MS.Value.Length = 0)
        Else
            If Not Me.txtBox Is Nothing Then
                Return (txtBox.Text.Length = 0)
            Else
                If Not Me.DTPicker Is Nothing Then
                    Return (IsDBNull(DTPicker.Value))
                Else
                    If Not Me.NC Is Nothing Then
                        Select Case Me.NC.NumericType
                            Case Infragistics.Win.UltraWinEditors.NumericType.Decimal
                                ' A numeric value of zero counts as empty, e.g. 0.00 in a required
                                ' amount field.
                                If Me.NC.Value = 0D Then Return True
                            Case Infragistics.Win.UltraWinEditors.NumericType.Double
                                If Me.NC.Value = 0.0 Then Return True
                            Case Infragistics.Win.UltraWinEditors.NumericType.Integer
                                If Me.NC.Value = 0 Then Return True
                        End Select
                    End If
                End If
            End If
        End If
        Return False
    End Function

    'Called from client's EnterDataCheck, which checks all the contained fields in a parent codeUserControl through Find [& Populate]
    Public Overloads Shared Function CheckRequiredFieldsEmpty(ByRef checkControls As Control.ControlCollection) As Boolean
        Dim asm As Assembly = Assembly.GetExecutingAssembly
        Dim sLang As String = Application.CurrentCulture.ThreeLetterISOLanguageName.ToUpper
        ' A shared method cannot use the instance rmLocal, so it builds its own with the same name
        ' rule.
        Dim rmLocal As New Resources.ResourceManager("Res" & sLang, asm)

        Dim emptyReqdFields As String = Nothing
        CheckRequiredFieldsEmpty(checkControls, emptyReqdFields)
        'MIEditControls are scanned in the previous step, and an actual list with Label Tags of required empty fields typecast to a string and passed by reference.

        If emptyReqdFields IsNot Nothing Then
            Dim p(0) As String
            p(0) = emptyReqdFields
            Dim msg As String
            ' A list with ", " in it, e.g. "Name, Code", selects the plural message resource; a
            ' single caption selects the singular one.
            If p(0).LastIndexOf(", ") < 0 Then msg = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "MIEditControl.emptyRequiredField", p) Else msg = IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "MIEditControl.emptyRequiredFields", p)
            MessageBox.Show(msg, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Recursion descends into visible containers only; ctrl.Enabled here is the base Control
    ''' property, and the children of an MIEditControl itself are never searched.
    ''' </summary>
    Private Overloads Shared Sub CheckRequiredFieldsEmpty(ByVal checkControls As Control.ControlCollection, ByRef requiredAndEmptyList As String)
        For Each ctrl As Control In checkControls
            If TypeOf ctrl Is MIEditControl AndAlso ctrl.Visible AndAlso ctrl.Enabled Then
                Dim ctrlMIEC As MIEditControl = CType(ctrl, MIEditControl)
                If ctrlMIEC.IsRequiredAndEmpty Then
                    If requiredAndEmptyList Is Nothing OrElse requiredAndEmptyList.Trim.Length = 0 Then
                        requiredAndEmptyList = ctrlMIEC.lbTag.Text
                    Else
                        ' Captions are joined with ", " in control-collection order.
                        requiredAndEmptyList &= ", " & ctrlMIEC.lbTag.Text
                    End If
                End If
            ElseIf ctrl.Controls.Count > 0 AndAlso ctrl.Visible Then
                CheckRequiredFieldsEmpty(ctrl.Controls, requiredAndEmptyList)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shows the singular message with OK and Cancel so the caller can choose; returns
    ''' DialogResult.None when the field is not required or not empty.
    ''' </summary>
    Public Function ShowRequiredFieldEmpty() As DialogResult
        If IsRequiredAndEmpty Then
            Dim p(0) As String
            p(0) = lbTag.Text
            Return MessageBox.Show(IxviLor.ClientGlobals.MIUtils.MessageReplace(rmLocal, "MIEditControl.emptyRequiredField", p), "", MessageBoxButtons.OKCancel, MessageBoxIcon.Error)
        End If
        Return DialogResult.None
    End Function

    ''' <summary>
    ''' Raises ValueDataChanged, updates the cache and, with AutoEndEdit, runs the validating logic
    ''' at once.
    ''' </summary>
    Private Sub ChBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChBox.CheckedChanged
        'NOTE: Here the calue passed TO the event is not the one entered on the form,
        'it is the binding source content value, prior to the event at hand
        RaiseEvent ValueDataChanged(Me, e)
        mValueData = ChBox.Checked
        ' A fresh CancelEventArgs is passed and its Cancel flag is not read afterwards, so this
        ' only raises the required-field and Validating events.
        If Me.AutoEndEdit Then common_Validating(sender, New System.ComponentModel.CancelEventArgs)
    End Sub

    ''' <summary>
    ''' Converts the displayed amount back to storage currency: showing source and storing
    ''' functional, 100 at a rate of 1.5 is cached as 150.
    ''' </summary>
    Private Sub NC_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NC.ValueChanged
        'NOTE: Here the calue passed TO the event is not the one entered on the form,
        'it is the binding source content value, prior to the event at hand
        If Me.AllowUpdate Then
            RaiseEvent ValueDataChanged(Me, e)
            If showingInSrcCur = valStoredInSrcCur Then
                mValueData = NC.Value
            ElseIf showingInSrcCur Then
                mValueData = NC.Value * moneySrcToFuncX
            Else
                mValueData = NC.Value / moneySrcToFuncX
            End If
        End If
    End Sub

    'Me.AllowUpdate prevents updating the value on the MSBO binding source, 
    'until a valid formatted entry indicates a valid (OK) state is reached.
    Private Sub MS_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MS.ValueChanged
        'NOTE: Here the calue passed TO the event is not the one entered on the form,
        'it is the binding source content value, prior to the event at hand
        If Me.AllowUpdate Then
            RaiseEvent ValueDataChanged(Me, e)
            mValueData = MS.Value
        End If
    End Sub

    ''' <summary>
    ''' Caches the combo value only when AllowUpdate is set, but the AutoEndEdit check runs even
    ''' while AllowUpdate is off.
    ''' </summary>
    Private Sub cBox_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cBox.ValueChanged
        'NOTE: Here the calue passed TO the event is not the one entered on the form,
        'it is the binding source content value, prior to the event at hand
        If Me.AllowUpdate Then
            RaiseEvent ValueDataChanged(Me, e)
            mValueData = cBox.Value
        End If
        If Me.AutoEndEdit Then common_Validating(sender, New System.ComponentModel.CancelEventArgs)
    End Sub

    ''' <summary>
    ''' Not gated by AllowUpdate, so programmatic writes to DTPicker also raise ValueDataChanged.
    ''' </summary>
    Private Sub DTPicker_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DTPicker.ValueChanged
        RaiseEvent ValueDataChanged(Me, e)  'NOTE: Same as above
        If mIsISODate Then
            mValueData = MIGlobalUtils.ConvertToISODateString(CDate(DTPicker.Value), True)
        Else
            mValueData = DTPicker.Value
        End If
    End Sub

    'allowing Null Values to be re-converted to whatever DTPicker.AllowEmpty allows as default value - PrevDate - DateTime.Now...
    'and stored as such
    Private Sub DTPicker_AfterCloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles DTPicker.AfterCloseUp
        ' Closing the drop-down with no value selected fills in today's date.
        If DTPicker.Value Is Nothing Then DTPicker.Value = Date.Today
        If Me.AutoEndEdit Then common_Validating(sender, New System.ComponentModel.CancelEventArgs)
    End Sub

    ''' <summary>
    ''' Text beyond mMaxTextLength is cut and the caret is put back; e.g. a 15-character paste with
    ''' a limit of 10 keeps the first 10. Setting Text raises this handler again, which then passes
    ''' the check.
    ''' </summary>
    Private Sub txtBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBox.TextChanged
        If txtBox.Text.Length > mMaxTextLength Then
            Dim curPos As Integer = txtBox.SelectionStart
            txtBox.Text = Mid(txtBox.Text, 1, mMaxTextLength)
            txtBox.SelectionStart = curPos
        End If
        RaiseEvent ValueDataChanged(Me, e)  'NOTE: Same as above
        mValueData = txtBox.Text
    End Sub

    ''' <summary>
    ''' Builds the key values for the finder from the current row, opens the Finder dialog and, on
    ''' OK, writes the first found value into the editor unless an AfterFind handler stops it.
    ''' </summary>
    Private Sub MIFind_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIFind.Click
        Dim keyFields() As Object = {""}

        Dim cancelFind As Boolean = False
        RaiseEvent BeforeFind(Me, e, cancelFind)
        If cancelFind Then Exit Sub

        ' Key values are filled in only with a data source, a table name and at least one row;
        ' otherwise the finder starts with a single empty key.
        If Not CurSource Is Nothing AndAlso mControlInfo Is Nothing = False AndAlso mControlInfo.TableName Is Nothing = False AndAlso BindingContext(CurSource, mControlInfo.TableName).Count > 0 Then
            'objDataRowView(s) - a table plus (implicitly) a row marker
            Dim curRow As DataRowView = CType(BindingContext(CurSource, mControlInfo.TableName).Current, DataRowView)

            If Not curRow Is Nothing Then
                ' When the finder works on another table, the foreign key list is parsed as
                ' ';'-separated entries of comma-separated fields followed by "@" and the table,
                ' e.g. "CustNo,Branch@Customers".
                If mControlInfoFinder.FinderDataTable <> mControlInfo.TableName Then
                    'Look up the foreign key that points to the finder table
                    Dim keyList() As String = MITblDefManager.GetTableFKList(mControlInfo.TableName).Split(";"c)
                    Dim tblKey As String
                    For Each tblKey In keyList
                        If tblKey.EndsWith("@" & mControlInfoFinder.FinderDataTable, StringComparison.Ordinal) Then
                            Dim FKFields() As String = tblKey.Split("@"c)(0).Split(",")
                            If Array.IndexOf(FKFields, mControlInfo.FieldName) >= 0 Then
                                ' Key values follow the foreign key's field order: this control's
                                ' field takes the editor's text and the other fields come from the
                                ' current row.
                                ReDim keyFields(FKFields.Length - 1)
                                For index As Int32 = 0 To FKFields.Length - 1
                                    ' Fill new keyField dataset
                                    If FKFields(index) = mControlInfo.FieldName Then
                                        Dim sVal As String = ""
                                        Select Case ControlInfo.controlType
                                            Case ControlType.EditControl
                                                sVal = MS.Value.ToString
                                            Case ControlType.TextBox
                                                sVal = txtBox.Text
                                            Case ControlType.ComboBox
                                            Case ControlType.DataTimePicker
                                            Case ControlType.NumericControl
                                                sVal = NC.Value.ToString
                                        End Select
                                        keyFields(index) = sVal
                                    Else
                                        keyFields(index) = curRow(FKFields(index))
                                    End If
                                Next
                                ' Only the first foreign key that contains this field is used.
                                Exit For
                            End If
                        End If
                    Next
                Else
                    'Finder works on the same table: use its primary key
                    Dim pkColumns() As DataColumn = CurSource.DS.Tables(mControlInfo.TableName).PrimaryKey
                    ReDim keyFields(pkColumns.Length - 1)
                    For index As Int32 = 0 To pkColumns.Length - 1
                        If pkColumns(index).ColumnName = mControlInfo.FieldName Then
                            Dim sVal As String = ""
                            Select Case ControlInfo.controlType
                                Case ControlType.EditControl
                                    sVal = MS.Value.ToString
                                Case ControlType.TextBox
                                    sVal = txtBox.Text
                                Case ControlType.ComboBox
                                Case ControlType.DataTimePicker
                                Case ControlType.NumericControl
                                    sVal = NC.Value.ToString
                            End Select
                            keyFields(index) = sVal
                        Else
                            keyFields(index) = curRow(pkColumns(index).ColumnName)
                        End If
                    Next
                End If
            End If
        End If
        ' Settings are copied into a new object so the dialog never changes this control's own
        ' finder settings; FinderAllowNew comes from this control.
        Dim newControlInfoFinder As ClassInfoFinder = New ClassInfoFinder()

        newControlInfoFinder.FinderDataTable = mControlInfoFinder.FinderDataTable
        newControlInfoFinder.FinderFilter = mControlInfoFinder.FinderFilter
        newControlInfoFinder.DisplayFields = mControlInfoFinder.DisplayFields
        newControlInfoFinder.OrderFields = mControlInfoFinder.OrderFields
        newControlInfoFinder.ReturnFields = mControlInfoFinder.ReturnFields
        newControlInfoFinder.SearchFields = mControlInfoFinder.SearchFields
        newControlInfoFinder.LookupFields = mControlInfoFinder.LookupFields
        newControlInfoFinder.FinderAllowNew = FinderAllowNew
        newControlInfoFinder.EnableTogglingClosedOrders = ControlInfoFinder.EnableTogglingClosedOrders
        newControlInfoFinder.AlwaysHideInactiveRecords = ControlInfoFinder.AlwaysHideInactiveRecords

        IxviLor.ClientGlobals.MIUtils.MemCheck("Before Finder New", True)
        Dim frmFind As Finder = New Finder(keyFields, newControlInfoFinder)

        Try
            ' Display form, if user clicks OK, load found value into MIEC (usually MSKEditStd)
            '
            If frmFind.ShowDialog(Me.ParentForm) = DialogResult.OK Then
                Dim cancelAfterFind As Boolean = False
                ' sender is the finder picture, not this control; handlers receive FoundValue
                ' ByRef and can stop the write.
                RaiseEvent AfterFind(sender, frmFind.FoundValue, cancelAfterFind)
                If cancelAfterFind Then Exit Sub
                Select Case ControlInfo.controlType
                    Case ControlType.EditControl
                        MS.Focus()
                        ' Writing the editor raises its change handler, which updates mValueData;
                        ' focusing before and after puts the caret in the field.
                        MS.Value = frmFind.FoundValue(0)
                        MS.Focus()
                        ' Selects only the filled characters so typing replaces the found value.
                        MS.Select(0, MS.Text.TrimEnd().Length)
                    Case ControlType.TextBox
                        txtBox.Focus()
                        txtBox.Text = frmFind.FoundValue(0)
                        txtBox.Focus()
                    Case ControlType.ComboBox
                    Case ControlType.DataTimePicker
                    Case ControlType.NumericControl
                        NC.Focus()
                        NC.Value = frmFind.FoundValue(0)
                        NC.Focus()
                End Select
                ' Moving focus to the next control, or failing that the previous one, makes the
                ' field validate and commit through the Validated handler.
                If AutoEndEdit Then
                    If Me.Parent.GetNextControl(Me, True) Is Nothing Then
                        If Me.Parent.GetNextControl(Me, False) Is Nothing Then
                        Else
                            Me.Parent.GetNextControl(Me, False).Focus()
                        End If
                    Else
                        Me.Parent.GetNextControl(Me, True).Focus()
                    End If
                End If
            Else
                Select Case ControlInfo.controlType
                    Case ControlType.EditControl
                        MS.Focus()
                        MS.Select(0, MS.Text.TrimEnd().Length)
                    Case ControlType.TextBox
                        txtBox.Focus()
                    Case ControlType.ComboBox
                    Case ControlType.DataTimePicker
                    Case ControlType.NumericControl
                        NC.Focus()
                End Select
            End If
        Finally
            ' The dialog is disposed even when an AfterFind handler exits early.
            If Not frmFind Is Nothing Then frmFind.Dispose()
        End Try
        IxviLor.ClientGlobals.MIUtils.MemCheck("After Finder Closed", False)
    End Sub

#End Region

#Region "Implements ISupportInitialize"
    '   VS.NET calls BeginInit() and EndInit() for each controls placed on the form
    '   BeginInit() is calling before initialize the control's properties
    '   (When we are using MIEditControl object are reading the Properties values from
    '   *.Designer.vb file, not from the object's properties datagrid)
    '   EndInit() is calling after add the control to the form Controls collection and
    '   after properties are initialized.

    Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        ' The resize handler then only enforces its basic minimum while the designer sets
        ' properties.
        AllowResize = False
    End Sub

    Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        AllowResize = True
        ' Bindings the designer may have serialized are removed; Bind creates the only binding at
        ' run time.
        Me.DataBindings.Clear()
    End Sub

#End Region

#Region "newCode"

    ''' <summary>
    ''' DisplayChars positions holding ChrW(0) are unfilled; LastChar is one past the last filled
    ''' one. Example: 6 positions with "ABC" gives 3, so autoSelect selects 0 to 3 and a click at
    ''' position 5 puts the caret at 3.
    ''' </summary>
    Private Sub BoundMSSelection(ByVal autoSelect As Boolean)
        'THIS CODE WILL SELECT ONLY THE EXISTING CHARACTERS IN THE MS
        'LastChar determines the last non-null character among the characters presumed by the Mask property
        Dim cStart As Integer = MS.SelectionStart
        Dim cLength As Integer = MS.SelectionLength

        Dim LastChar As Integer
        'set both elements of the MS selection to 0 in case their sum exceeds the new display char count
        'both must be 0 in case the backward fail prudent
        MS.SelectionLength = 0
        MS.SelectionStart = 0
        For k As Integer = MS.DisplayChars.Count - 1 To 0 Step -1

            If Not MS.DisplayChars(k).Char = ChrW(0) Then
                LastChar = k + 1
                Exit For
            End If
        Next


        If autoSelect Then
            cStart = 0
            cLength = LastChar
        Else
            If cStart > LastChar Then
                'If cStart is past the last registered character, cStart = last character position index
                cStart = LastChar
                cLength = 0
            ElseIf cStart + cLength > LastChar Then
                'If the combination forward passes last registered character
                cLength = LastChar - cStart
            End If
        End If
        MS.SelectionStart = cStart
        MS.SelectionLength = cLength
    End Sub


    ''' <summary>
    ''' Works only in edit mode. The scan from the right stops at the first unfilled position, so
    ''' LastChar ends one past the leftmost filled character of the trailing digits; e.g. "  123"
    ''' gives 3, and a click at 0 moves the caret to 2, the first digit.
    ''' </summary>
    Private Sub BoundNCSelection(ByVal autoSelect As Boolean)
        Dim numEd As Infragistics.Win.EditorWithMask = CType(NC.Editor, Infragistics.Win.EditorWithMask)
        If numEd.IsInEditMode Then
            Dim cStart As Integer = numEd.SelectionStart
            Dim cLength As Integer = numEd.SelectionLength
            numEd.SelectionLength = 0
            numEd.SelectionStart = 0

            If autoSelect Then
                cStart = 0
                cLength = numEd.DisplayChars.Count
            End If

            Dim LastChar As Integer
            For k As Int32 = numEd.DisplayChars.Count - 1 To 0 Step -1
                If numEd.DisplayChars(k).Char = ChrW(0) Then Exit For
                LastChar = k + 1
            Next

            If cStart < (LastChar - 1) Then
                cStart = Math.Max(LastChar - 1, 0)
                If Not autoSelect Then
                    cLength = 0
                End If
            ElseIf cLength > LastChar Then
                ' A selection longer than LastChar is cut back to it.
                cLength = LastChar
            End If
            numEd.SelectionStart = cStart
            numEd.SelectionLength = cLength
        End If
    End Sub

    ''' <summary>
    ''' Tabbing in selects exactly the filled characters.
    ''' </summary>
    Private Sub MS_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MS.GotFocus
        'fix selection problem when tabbing into field
        BoundMSSelection(True)
    End Sub

    'resync processing of Numerical selection
    'e.g. selecting current contents and replacing with clicked entry and .SelectionStarting under the mouse
    Private Sub MS_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MS.Click
        ' A click keeps the caret but pulls it back inside the filled characters.
        BoundMSSelection(False)
    End Sub

    Private Sub NC_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NC.Click
        ' A click moves the caret onto the digits when it lands left of them.
        BoundNCSelection(False)
    End Sub

    ''' <summary>
    ''' Tabbing in selects the whole display, still starting no further left than the first digit.
    ''' </summary>
    Private Sub NC_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles NC.GotFocus
        'fix selection problem when tabbing into field
        BoundNCSelection(True)
    End Sub

#End Region
End Class
End Namespace
