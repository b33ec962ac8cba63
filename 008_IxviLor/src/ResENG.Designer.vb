Option Strict On
Option Explicit On

Imports System

'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
Friend Class ResENG
    
    Private Shared resourceMan As Global.System.Resources.ResourceManager
    
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo
    
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
    Friend Sub New()
        MyBase.New
    End Sub
    
    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("ResENG", GetType(ResENG).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property
    
    '''<summary>
    '''  Overrides the current thread's CurrentUICulture property for all
    '''  resource lookups using this strongly typed resource class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set
            resourceCulture = value
        End Set
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to All Fields.
    '''</summary>
    Friend Shared ReadOnly Property allFieldsComboChoice() As String
        Get
            Return ResourceManager.GetString("allFieldsComboChoice", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Appearance4_Image() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Appearance4.Image", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to The parent record has been saved. Go to the next row to enter child data..
    '''</summary>
    Friend Shared ReadOnly Property askTabNewRow() As String
        Get
            Return ResourceManager.GetString("askTabNewRow", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Save.
    '''</summary>
    Friend Shared ReadOnly Property caption_Save() As String
        Get
            Return ResourceManager.GetString("caption.Save", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Copy.
    '''</summary>
    Friend Shared ReadOnly Property contextMenuItem_copy() As String
        Get
            Return ResourceManager.GetString("contextMenuItem.copy", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Cut.
    '''</summary>
    Friend Shared ReadOnly Property contextMenuItem_cut() As String
        Get
            Return ResourceManager.GetString("contextMenuItem.cut", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Paste.
    '''</summary>
    Friend Shared ReadOnly Property contextMenuItem_paste() As String
        Get
            Return ResourceManager.GetString("contextMenuItem.paste", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Data Entry Error.
    '''</summary>
    Friend Shared ReadOnly Property dataErrorCaption() As String
        Get
            Return ResourceManager.GetString("dataErrorCaption", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to NEW RECORDS WITH DUPLICATE KEYS MUST BE CORRECTED BY THE USER.
    '''</summary>
    Friend Shared ReadOnly Property dupKeyError() As String
        Get
            Return ResourceManager.GetString("dupKeyError", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Your query criteria does not match any records. The query is empty..
    '''</summary>
    Friend Shared ReadOnly Property EmptyQuery() As String
        Get
            Return ResourceManager.GetString("EmptyQuery", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Select a row first..
    '''</summary>
    Friend Shared ReadOnly Property Finder_selectRowFirst() As String
        Get
            Return ResourceManager.GetString("Finder.selectRowFirst", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Value Not Found.
    '''</summary>
    Friend Shared ReadOnly Property FindToolbar_notFound() As String
        Get
            Return ResourceManager.GetString("FindToolbar.notFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to &lt;--------------------------------------------&gt;.
    '''</summary>
    Friend Shared ReadOnly Property fixedLineNums() As String
        Get
            Return ResourceManager.GetString("fixedLineNums", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Select a cell first..
    '''</summary>
    Friend Shared ReadOnly Property GridListToolbar_selectCellFirst() As String
        Get
            Return ResourceManager.GetString("GridListToolbar.selectCellFirst", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Invalid cell selection for paste operation..
    '''</summary>
    Friend Shared ReadOnly Property invalidCellPaste() As String
        Get
            Return ResourceManager.GetString("invalidCellPaste", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Invalid or corrupted Insight query file..
    '''</summary>
    Friend Shared ReadOnly Property InvalidQueryImportFile() As String
        Get
            Return ResourceManager.GetString("InvalidQueryImportFile", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to This Insight query cannot be imported because some of its fields are not available in the current table..
    '''</summary>
    Friend Shared ReadOnly Property InvalidQueryImportTable() As String
        Get
            Return ResourceManager.GetString("InvalidQueryImportTable", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Unable to validate version.
    '''</summary>
    Friend Shared ReadOnly Property InvalidQueryImportVersion() As String
        Get
            Return ResourceManager.GetString("InvalidQueryImportVersion", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Your Insight criteria is not valid. Modify it and try again..
    '''</summary>
    Friend Shared ReadOnly Property InvalidQueryLogic() As String
        Get
            Return ResourceManager.GetString("InvalidQueryLogic", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Invalid query operator for mulichoice field..
    '''</summary>
    Friend Shared ReadOnly Property invalidQueryOpForMultichoiceParam() As String
        Get
            Return ResourceManager.GetString("invalidQueryOpForMultichoiceParam", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Line.
    '''</summary>
    Friend Shared ReadOnly Property lineCaption() As String
        Get
            Return ResourceManager.GetString("lineCaption", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Open.
    '''</summary>
    Friend Shared ReadOnly Property MICustomFieldsPanel_Open() As String
        Get
            Return ResourceManager.GetString("MICustomFieldsPanel.Open", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Send.
    '''</summary>
    Friend Shared ReadOnly Property MICustomFieldsPanel_Send() As String
        Get
            Return ResourceManager.GetString("MICustomFieldsPanel.Send", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Enter or select a value..
    '''</summary>
    Friend Shared ReadOnly Property MIDualDataGrid_status() As String
        Get
            Return ResourceManager.GetString("MIDualDataGrid.status", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to This field requires data entry.
    '''</summary>
    Friend Shared ReadOnly Property MIEditControl_emptyRequiredField() As String
        Get
            Return ResourceManager.GetString("MIEditControl.emptyRequiredField", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to This record cannot be saved unless some required fields are filled in with appropriate data. .Please correct your entries and click on Save to save these data..
    '''</summary>
    Friend Shared ReadOnly Property MIEditControl_emptyRequiredFields() As String
        Get
            Return ResourceManager.GetString("MIEditControl.emptyRequiredFields", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Click here to broaden your search and obtain data entry choices..
    '''</summary>
    Friend Shared ReadOnly Property MIEditControl_FinderToolTip() As String
        Get
            Return ResourceManager.GetString("MIEditControl.FinderToolTip", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to You cannot leave this field blank..
    '''</summary>
    Friend Shared ReadOnly Property MIFindToolbar_invalidFindValue() As String
        Get
            Return ResourceManager.GetString("MIFindToolbar.invalidFindValue", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Cannot indent out again; Math equations are limited to only one set of parentheses..
    '''</summary>
    Friend Shared ReadOnly Property MIQueryBuilder_IndentOutParenError() As String
        Get
            Return ResourceManager.GetString("MIQueryBuilder.IndentOutParenError", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Maximum number of math equation rows reached; delete a row before adding another..
    '''</summary>
    Friend Shared ReadOnly Property MIQueryBuilder_MaximumMathCriteriaRowsReached() As String
        Get
            Return ResourceManager.GetString("MIQueryBuilder.MaximumMathCriteriaRowsReached", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to IxviLor Manufacturing.
    '''</summary>
    Friend Shared ReadOnly Property IxviLorManufacturing() As String
        Get
            Return ResourceManager.GetString("IxviLorManufacturing", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Software\W3Schools.
    '''</summary>
    Friend Shared ReadOnly Property IxviLorWebbrowserKey() As String
        Get
            Return ResourceManager.GetString("IxviLorWebbrowserKey", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to The IxviLor web browser Registry key cannot be written to the Registry..
    '''</summary>
    Friend Shared ReadOnly Property IxviLorWebBrowserKeyCannotBeWritten() As String
        Get
            Return ResourceManager.GetString("IxviLorWebBrowserKeyCannotBeWritten", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to The IxviLor web browser Registry key has been successfully written to the Registry.
    '''Please restart your application and try your web browser again..
    '''</summary>
    Friend Shared ReadOnly Property IxviLorWebBrowserSuccessRestart() As String
        Get
            Return ResourceManager.GetString("IxviLorWebBrowserSuccessRestart", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to System.Web threw an error without an Exception; cannot write to key..
    '''</summary>
    Friend Shared ReadOnly Property IxviLorWebBrowserUnknownError() As String
        Get
            Return ResourceManager.GetString("IxviLorWebBrowserUnknownError", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Integer value cannot contain any non-decimal digits..
    '''</summary>
    Friend Shared ReadOnly Property MIUltraDataGrid_invalidDate() As String
        Get
            Return ResourceManager.GetString("MIUltraDataGrid.invalidDate", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Integer value cannot contain any non-decimal digits..
    '''</summary>
    Friend Shared ReadOnly Property MIUltraDataGrid_invalidInteger() As String
        Get
            Return ResourceManager.GetString("MIUltraDataGrid.invalidInteger", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Invalid value entered for this field..
    '''</summary>
    Friend Shared ReadOnly Property MIUltraDataGrid_invalidValue() As String
        Get
            Return ResourceManager.GetString("MIUltraDataGrid.invalidValue", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to No.
    '''</summary>
    Friend Shared ReadOnly Property noFieldStr() As String
        Get
            Return ResourceManager.GetString("noFieldStr", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Alt (Display name).
    '''</summary>
    Friend Shared ReadOnly Property preferredCaption() As String
        Get
            Return ResourceManager.GetString("preferredCaption", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to IxviLor Insight Query Builder.
    '''</summary>
    Friend Shared ReadOnly Property queryBuilderTitle() As String
        Get
            Return ResourceManager.GetString("queryBuilderTitle", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to SQL Error.
    '''</summary>
    Friend Shared ReadOnly Property QueryErrorTitle() As String
        Get
            Return ResourceManager.GetString("QueryErrorTitle", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Select a row first..
    '''</summary>
    Friend Shared ReadOnly Property selectRowFirst() As String
        Get
            Return ResourceManager.GetString("selectRowFirst", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Yes.
    '''</summary>
    Friend Shared ReadOnly Property yesFieldStr() As String
        Get
            Return ResourceManager.GetString("yesFieldStr", resourceCulture)
        End Get
    End Property
End Class
