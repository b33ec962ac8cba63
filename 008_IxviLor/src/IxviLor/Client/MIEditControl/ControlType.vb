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
End Enum
End Namespace
