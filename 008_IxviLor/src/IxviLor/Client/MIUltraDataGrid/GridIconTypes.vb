Namespace IxviLor.Client.MIUltraDataGrid
''' <summary>
''' The button icon of a finder or drill-down column (DataGridCtl.DrillDownIcon and
''' UnboundColumn.DrillDownIcon). MIUltraDataGrid.SortAndCellButtons opens a multi-line text editor for icon 1
''' (edit) and a file picker for icon 4 on custom-field columns; the other numbers only pick the
''' picture in MIUltraDataGrid.ColumnStyles.
''' </summary>
Public Enum DrillDownIconType
    drillDown = 0
    edit = 1
    search = 2
    colCalc = 3
    datetimePicker = 5 ' MIUltraDataGrid.ColumnStyles: shows the edit picture
End Enum

''' <summary>
''' The drill-down icon that AddCustomCols gives a custom-field column by its type: a memo opens
''' the text editor (icon 1), a job-documents field the file picker (icon 4).
''' </summary>
Public Enum MaskMode
    Normal = 0
    Memo = 1
    Jobdocs = 4
End Enum
End Namespace
