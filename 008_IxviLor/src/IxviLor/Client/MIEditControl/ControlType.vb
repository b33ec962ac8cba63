Namespace IxviLor.Client.MIEditControl
''' <summary>
''' The editor kinds an MIEditControl renders (ClassInfo.controlType); stored as its number by
''' InfoConverter, listed by name in AutoCustom. Order follows AutoCustom's Select.
''' </summary>
Public Enum ControlType
    NumericControl
    EditControl
    TextBox
    ComboBox
    DataTimePicker
    CheckBox
    ' Names 006's option, finder and invoice forms set, by the editor they mean.
    EditSingleLineText = EditControl
    TextEdit = EditControl
    EDIT_FIELD = EditControl
    MIEDIT = EditControl
    MIEDITBASE = EditControl
    Standard = EditControl
    Text = TextBox
    TextType = TextBox
    StringType = TextBox
    SingleLineText = TextBox
    Label = TextBox
    Numeric = NumericControl
    NumberType = NumericControl
    EditCurrency = NumericControl
    Combo = ComboBox
    ComboType = ComboBox
    DROP_DOWN_LIST = ComboBox
    MIDROPDOWNLOOKUP = ComboBox
    LookupBox = ComboBox
    Finder = ComboBox
    BusinessPartnerWithFinder = ComboBox
    DateType = DataTimePicker
    CheckBoxControl = CheckBox
    Invalid = -1 ' no editor: 006 MISPTItemFinder
End Enum
End Namespace
