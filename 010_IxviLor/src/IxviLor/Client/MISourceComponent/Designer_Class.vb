Imports IxviLor.Source
Imports System.Security.Permissions
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.ComponentModel.TypeConverter
Imports System.ComponentModel.Design.Serialization
Imports IxviLor.Client.MISourceComponent

Namespace IxviLor.Client.MISourceComponent

    	''' <summary>
    	''' Supplies the design-time support for MISourceComponent: a modal property editor, a
    	''' component designer that adds four verbs, and three type converters used in code
    	''' serialization. Each verb opens a dialog. On OK it writes the dialog's result back into
    	''' the component's ListCollection, and where the change service is called it brackets the
    	''' edit so the designer host records it. The settings verb rebuilds OrderKeyCol, lets
    	''' DVSettings edit it, and then copies each table's chosen sort index and order onto the
    	''' ListCollection item with the same table name. The FullTrust demand makes code access
    	''' security require full trust from the editor's callers.
    	''' </summary>
    	<PermissionSet(SecurityAction.Demand, Name:="FullTrust")> _
    	Public Class ComposeEditor
        	Inherits UITypeEditor
        	''' <summary>
        	''' Modal style makes the property grid show an ellipsis button that calls EditValue.
        	''' </summary>
        	Public Overloads Overrides Function GetEditStyle(ByVal contex As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.Modal
        End Function
        	''' <summary>
        	''' The incoming value is never given to AutoCompose, so the dialog always starts empty.
        	''' The result is ComposeInfo on OK, the original value on cancel, and Nothing when the
        	''' host offers no editor service.
        	''' </summary>
        	Public Overloads Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
            Dim svc As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
			If svc Is Nothing Then Return Nothing
			Dim X As AutoCompose = New AutoCompose
			If svc.ShowDialog(X) = DialogResult.OK Then
                Return X.ComposeInfo
            End If
			Return value
		End Function
	End Class

	Public Class ComposeDesigner
        	Inherits ComponentDesigner
        	''' <summary>
        	''' Built on the first read of Verbs and then reused, so the four verbs are created once
        	''' per designer.
        	''' </summary>
        	Private m_Verbs          As DesignerVerbCollection
        	''' <summary>
        	''' Set in Initialize; every verb handler reads and writes the component through this
        	''' reference.
        	''' </summary>
        	Private MyControl        As MISourceComponent

        	Public Overrides Sub Initialize(ByVal component As IComponent)
            MyBase.Initialize(component)
			MyControl = CType(component, MISourceComponent)
		End Sub
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            MyBase.Dispose(disposing)
        End Sub
        Public Overrides ReadOnly Property Verbs() As DesignerVerbCollection
            Get
                If m_Verbs Is Nothing Then
                    m_Verbs = New DesignerVerbCollection
					m_Verbs.Add(New DesignerVerb("Compose List", AddressOf OnComposeListSelected))
					m_Verbs.Add(New DesignerVerb("FK List", AddressOf OnFKListSelected))
                    m_Verbs.Add(New DesignerVerb("Load DataSet", AddressOf OnLoadDataSetSelected))
                    m_Verbs.Add(New DesignerVerb("Set Settings", AddressOf OnSetDataViewSettings))
                End If
                Return m_Verbs
            End Get
        End Property
        ''' <summary>
        ''' Sort choices are edited in OrderKeyCol rather than ListCollection, so the values are
        ''' read back from the same collection that was handed to DVSettings.
        ''' </summary>
        Private Sub OnSetDataViewSettings(ByVal sender As Object, ByVal args As EventArgs)
			Dim S As SettingsClass
			MyControl.ConstructOrderKeyCol()
			Dim SetCollection As Collection = MyControl.OrderKeyCol
            Dim cs As IComponentChangeService = GetService(GetType(IComponentChangeService))
            Dim x As DVSettings = New DVSettings(SetCollection)
            Dim i As Integer
            If x.ShowDialog() = DialogResult.OK Then
                cs.OnComponentChanging(MyControl, Nothing)
                ' Matching is by table name, and the first item with an equal TableName wins. Only
                ' SelIndex and SelAcs are copied, so the SelString and RowFilter built by the
                ' dialog stay in OrderKeyCol. For example, an Orders entry with SelIndex 2 and
                ' SelAcs False sets that item to KeyIndex 2 and KeyOrder False.
                For Each S In SetCollection
					For i = 0 To MyControl.ListCollection.Count - 1
						If MyControl.ListCollection.Item(i).TableName = S.Tablename Then
							MyControl.ListCollection.Item(i).KeyIndex = S.SelIndex
							MyControl.ListCollection.Item(i).KeyOrder = S.SelAcs
							Exit For
						End If
					Next
                Next
                cs.OnComponentChanged(MyControl, Nothing, Nothing, Nothing)
            End If
            x.Dispose()
        End Sub
        ''' <summary>
        ''' AutoCompose is seeded with the current tables and LateRead when a list exists, and
        ''' starts empty when ListCollection is Nothing.
        ''' </summary>
        Private Sub OnComposeListSelected(ByVal sender As Object, ByVal args As EventArgs)
            Dim changeService As IComponentChangeService = GetService(GetType(IComponentChangeService))
            Dim sc As AutoCompose
            If MyControl.ListCollection Is Nothing Then
                sc = New AutoCompose
            Else
                sc = New AutoCompose(MyControl.ListCollection, MyControl.LateRead)
            End If
            If sc.ShowDialog() = DialogResult.OK Then
                ' Calling Changing before the assignments and Changed after them lets the designer
                ' host track the edit for undo and reserialization.
                changeService.OnComponentChanging(MyControl, Nothing)
                MyControl.ListCollection = sc.ComposeInfo
                MyControl.LateRead = sc.DLateRead
                changeService.OnComponentChanged(MyControl, Nothing, Nothing, Nothing)
            End If
            sc.Dispose()
        End Sub
		''' <summary>
		''' Link editing needs at least one table. On OK, the whole ListCollection is replaced by
		''' the collection that AutoImplicit returns.
		''' </summary>
		Private Sub OnFKListSelected(ByVal sender As Object, ByVal args As EventArgs)
			Dim changeService As IComponentChangeService = GetService(GetType(IComponentChangeService))
			If MyControl.ListCollection Is Nothing OrElse MyControl.ListCollection.Count < 1 Then
				MessageBox.Show("Select ListCollection")
				Exit Sub
			End If
			Dim sc As AutoImplicit = New AutoImplicit(MyControl.ListCollection)
			If sc.ShowDialog() = DialogResult.OK Then
				changeService.OnComponentChanging(MyControl, Nothing)
				MyControl.ListCollection = sc.RetColInfo
				changeService.OnComponentChanged(MyControl, Nothing, Nothing, Nothing)
			End If
			sc.Dispose()
		End Sub
		''' <summary>
		''' Uses the same at-least-one-table guard as the FK verb and raises no change notification.
		''' </summary>
		Private Sub OnLoadDataSetSelected(ByVal sender As Object, ByVal args As EventArgs)
            'create Dataset
            If MyControl.ListCollection Is Nothing OrElse MyControl.ListCollection.Count < 1 Then
                MessageBox.Show("Select ListCollection")
                Exit Sub
            End If
            MyControl.CreateDesignerDS()
		End Sub

    End Class

    ''' <summary>
    ''' All three converters accept InstanceDescriptor as a target and answer with the parameterless
    ''' constructor of a fixed type, ignoring the value. Passing False as isComplete tells the
    ''' serializer that the constructor alone does not rebuild the object, so its properties are
    ''' serialized as well.
    ''' </summary>
    Friend Class ReadOnlyConverter
        Inherits TypeConverter

        ' Overrides CanConvertTo method.
        Public Overloads Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destType As Type) As Boolean
            If destType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) Then
                Return True
            End If
            Return MyBase.CanConvertTo(context, destType)
        End Function


        ' Overrides ConvertTo method.
        Public Overloads Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destType As Type) As Object
            If destType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) Then
                Dim ci As System.Reflection.ConstructorInfo = GetType(MyReadOnlyClass).GetConstructor(System.Type.EmptyTypes)
                Return New InstanceDescriptor(ci, Nothing, False)
            End If

            ' Always call the base to see whether it can perform the conversion.
            Return MyBase.ConvertTo(context, culture, value, destType)
        End Function


    End Class

    ''' <summary>
    ''' Same pattern as ReadOnlyConverter, bound to MyNameClass.
    ''' </summary>
    Friend Class NameConverter
        Inherits TypeConverter

        ' Overrides CanConvertTo method.
        Public Overloads Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destType As Type) As Boolean
            If destType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) Then
                Return True
            End If
            Return MyBase.CanConvertTo(context, destType)
        End Function


        ' Overrides ConvertTo method.
        Public Overloads Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destType As Type) As Object
            If destType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) Then
                Dim ci As System.Reflection.ConstructorInfo = GetType(MyNameClass).GetConstructor(System.Type.EmptyTypes)
                Return New InstanceDescriptor(ci, Nothing, False)
            End If

            ' Always call the base to see whether it can perform the conversion.
            Return MyBase.ConvertTo(context, culture, value, destType)
        End Function


    End Class

    ''' <summary>
    ''' Same pattern for MyStructureClass; this converter is Public, unlike the other two.
    ''' </summary>
    Public Class ListConverter
        Inherits TypeConverter

        ' Overrides CanConvertTo method.
        Public Overloads Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destType As Type) As Boolean
            If destType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) Then
                Return True
            End If
            Return MyBase.CanConvertTo(context, destType)
        End Function


        ' Overrides ConvertTo method.
        Public Overloads Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destType As Type) As Object
            If destType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) Then
                Dim ci As System.Reflection.ConstructorInfo = GetType(MyStructureClass).GetConstructor(System.Type.EmptyTypes)
                Return New InstanceDescriptor(ci, Nothing, False)
            End If

            ' Always call the base to see whether it can perform the conversion.
            Return MyBase.ConvertTo(context, culture, value, destType)
        End Function


    End Class
End Namespace
