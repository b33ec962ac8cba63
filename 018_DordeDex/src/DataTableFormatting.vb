''' <summary>
''' alternativeBooleanLabels starts as Nothing; once set, it maps True and False to the text shown
''' for each value.
''' </summary>
<CLSCompliant(True)> _
Public Class DataTableFormatting
    'MI currently does not distinguish between data types and can put Boolean data into a Short Text field, etc.
    'Indicates the how to format Boolean data types, i.e. no/yes, true/false, etc.
    Public alternativeBooleanLabels As Dictionary(Of Boolean, String)
End Class
