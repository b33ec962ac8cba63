Imports IxviLor.ClientGlobals

''' <summary>
''' None of the fields has an initializer, so the arrays, the Object members and the strings start
''' as Nothing and order starts at 0 until filled.
''' </summary>
<CLSCompliant(True)> _
Public Class CustomFieldMetadata
    ' User defined fields for screens. 
    Public id As String ' CUSTOM_COLUMNS.COLUMN_ID
    Public defaultValue As Object ' a default value for the field, if any is defined
    Public type As gCustomFieldTypes ' LOOKUP_TABLE_DETAILS.TABT_LKTDT's enumeration.
    Public description As String 'Description for the field
    Public presentsList As String() 'Present options from lookup table defined at design time.
    ''' <summary>
    ''' Here both preset collections are arrays, unlike the sequences in CustomFieldInfo.
    ''' </summary>
    Public presentsValues As Integer()
    Public mask As String 'Input mask defined in CUSTOM_COLUMNS. (Check system for values.)
    Public formatting As Object 'MI gives users the option of displaying formatted # for a numeric field with filters.
    Public order As Integer 'Describes ordering for user-defined screens.
End Class
