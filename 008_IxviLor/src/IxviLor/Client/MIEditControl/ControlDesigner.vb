Namespace IxviLor.Client.MIEditControl
''' <summary>
''' Designer for MIEditControl that adds a Customize command. The command lets the control be bound
''' to a source component, table and field, then checks the field's type against the chosen control
''' kind.
''' </summary>
Public Class ControlDesigner
    Inherits System.Windows.Forms.Design.ControlDesigner
    ''' <summary>
    ''' Built on the first read of Verbs and reused afterwards, so the designer always sees the same
    ''' single Customize verb.
    ''' </summary>
    Private m_Verbs As ComponentModel.Design.DesignerVerbCollection
    Private MyControl As MIEditControl
    Public Overrides Sub Initialize(ByVal component As System.ComponentModel.IComponent)
        MyBase.Initialize(component)
        ' CType throws InvalidCastException if the designer is attached to anything that is not an
        ' MIEditControl; every later step relies on MyControl being set here.
        MyControl = CType(component, MIEditControl)
    End Sub
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
    Public Overrides ReadOnly Property Verbs() As System.ComponentModel.Design.DesignerVerbCollection
        Get
            If m_Verbs Is Nothing Then
                m_Verbs = New System.ComponentModel.Design.DesignerVerbCollection()
                m_Verbs.Add(New System.ComponentModel.Design.DesignerVerb("Customize", AddressOf Me.OnCustomize))
            End If
            Return m_Verbs
        End Get
    End Property
    ''' <summary>
    ''' Collects the MISourceComponent instances near the control and opens AutoCustom with them. On
    ''' OK it applies the results between OnComponentChanging and OnComponentChanged, so the
    ''' designer sees the control as changed.
    ''' </summary>
    Private Sub OnCustomize(ByVal sender As Object, ByVal args As EventArgs)

        'show customizing form
        Dim ChangeSvISvc As System.ComponentModel.Design.IComponentChangeService
        ChangeSvISvc = CType(Me.GetService(GetType(System.ComponentModel.Design.IComponentChangeService)), System.ComponentModel.Design.IComponentChangeService)

        Dim CustomizeForm As AutoCustom
        Dim info As ClassInfo
        Dim infoFinder As ClassInfoFinder
        Dim sName As String
        ' Keyed by component Name so the DataSource string chosen in the dialog can look the
        ' source up again; two sources with the same name would make Add throw.
        Dim col As New Collection
        Dim ob As Object

        Dim BackColor As System.Drawing.Color

        ' The direct Parent is preferred over ParentForm; whichever is used also supplies the
        ' background colour later copied to the label.
        If MyControl.Parent IsNot Nothing Then
            BackColor = MyControl.Parent.BackColor
            'get source component
            If MyControl.Parent.Container.Components.Count < 1 Then
                MessageBox.Show("Please, add SourceComponent")
                Return
            End If


            'fill collection
            For Each ob In MyControl.Parent.Container.Components
                ' Compares full type-name strings, so a subclass of MISourceComponent has a
                ' different FullName and is not offered.
                If ob.GetType.FullName = GetType(IxviLor.Client.MISourceComponent.MISourceComponent).FullName Then
                    sName = CType(ob, IxviLor.Client.MISourceComponent.MISourceComponent).Name
                    col.Add(ob, sName)
                End If
            Next
        ElseIf MyControl.ParentForm IsNot Nothing Then
            BackColor = MyControl.ParentForm.BackColor
            'get source component
            If MyControl.ParentForm.Container.Components.Count < 1 Then
                MessageBox.Show("Please, add SourceComponent")
                Return
            End If


            'fill collection
            For Each ob In MyControl.ParentForm.Container.Components
                If ob.GetType.FullName = GetType(IxviLor.Client.MISourceComponent.MISourceComponent).FullName Then
                    sName = CType(ob, IxviLor.Client.MISourceComponent.MISourceComponent).Name
                    col.Add(ob, sName)
                End If
            Next
        Else
            MessageBox.Show("Can't find a Parent Form")
            Return
        End If
        'show dialog form
        If MyControl.ControlInfo Is Nothing Then
            CustomizeForm = New AutoCustom(col)
        Else
            CustomizeForm = New AutoCustom(MyControl.ControlInfo, MyControl.ControlInfoFinder, _
                                  MyControl.ControlReadOnly, _
                                             MyControl.AutoEndEdit, _
                                             MyControl.LateBinding, _
                                             MyControl.UseLabelText, _
                                            col)
        End If
        ' Nothing on the control changes unless the dialog returns OK.
        If CustomizeForm.ShowDialog() = DialogResult.OK Then
            ChangeSvISvc.OnComponentChanging(MyControl, Nothing)
            info = CustomizeForm.InfoCreate
            infoFinder = CustomizeForm.InfoFinderCreate
            ' sName is reused here to hold the chosen source's name, the same key the collection
            ' was filled with.
            sName = info.DataSource
            MyControl.AutoEndEdit = CustomizeForm.AutoEndEdit
            MyControl.LateBinding = CustomizeForm.AutoLateBinding
            MyControl.UseLabelText = CustomizeForm.UseLabelText
            MyControl.ControlInfo = info
            MyControl.ControlInfoFinder = infoFinder
            MyControl.ResetControl()
            If sName <> "" Then ' its possible not to change source component
                ' The Collection indexer throws if no collected source has this name.
                MyControl.CurSource = col(sName)
                If info.TableName <> "" And info.FieldName <> "" Then
                    'check FieldName in TableDef
                    Dim row As DataRow
                    ' The returned row supplies TYPE_NAME, LENGTH and IXVILOR_NAME, which the
                    ' checks and label below read; Nothing means the field is unknown and binding
                    ' stops.
                    row = IxviLor.TblDefManager.MITblDefManager.GetFieldDef(info.TableName, info.FieldName, True)
                    If row Is Nothing Then
                        MessageBox.Show("Binding can not be set: no " & info.FieldName & " in " & info.TableName)
                        ChangeSvISvc.OnComponentChanged(MyControl, Nothing, Nothing, Nothing)
                        CustomizeForm.Dispose()
                        Return
                    End If
                    'settings for different controls
                    MyControl.DataBindings.Clear()
                    MyControl.ResetControl()
                    ' These checks only show a warning; the chosen control type and settings stay
                    ' applied even when the field type does not match.
                    Select Case MyControl.ControlInfo.controlType
                        Case ControlType.CheckBox
                            MyControl.Mask = ""
                            ' InStr gives a 1-based position or 0, so "bit" passes while "int"
                            ' gives 0 and triggers the warning.
                            If InStr(row.Item("TYPE_NAME"), "bit") <= 0 Then
                                MsgBox("Wrong Data type for CheckBox")
                            End If
                        Case ControlType.TextBox
                            MyControl.Mask = ""
                            MyControl.SetPassword()
                        Case ControlType.NumericControl
                            ' "umeric" matches both "numeric" and "Numeric", and "int" matches
                            ' "int", "smallint", "bigint" and "tinyint".
                            If InStr(row.Item("TYPE_NAME"), "umeric") > 0 Or InStr(row.Item("TYPE_NAME"), "int") > 0 Then
                                ' A numeric field of LENGTH 80 passes the type test but gets this
                                ' warning.
                                If row.Item("LENGTH") > 64 Then
                                    MsgBox("Field length > 64. Change controlType to TextBox")
                                End If
                            Else
                                MsgBox("Wrong Data type for NumericControl")
                            End If
                        Case ControlType.EditControl
                            If row.Item("LENGTH") > 64 Then
                                MsgBox("Field length > 64. Change controlType to TextBox")
                            End If
                        Case ControlType.ComboBox
                            If InStr(row.Item("TYPE_NAME"), "int") > 0 Then
                                MyControl.Mask = ""
                            ElseIf row.Item("TYPE_NAME") = "char" Or row.Item("TYPE_NAME") = "nvarchar" Then
                                MyControl.Mask = ""
                            Else
                                MsgBox("Wrong Data type for ComboBox: " & row.Item("TYPE_NAME").ToString)
                            End If
                        Case ControlType.DataTimePicker
                            MyControl.Mask = ""
                    End Select
                    ' The label shows the field's IXVILOR_NAME unless the user chose to keep the
                    ' control's own LabelText.
                    If Not MyControl.UseLabelText Then
                        MyControl.lbTag.Text = row.Item("IXVILOR_NAME")
                    Else
                        MyControl.lbTag.Text = MyControl.LabelText
                    End If
                    ' The parent's background is copied to the label only when it is not
                    ' Color.Empty.
                    If Not BackColor.Equals(System.Drawing.Color.Empty) Then
                        MyControl.LabelBackColor = BackColor
                    End If
                End If
            Else
                ' An empty DataSource detaches the control from any source component.
                MyControl.CurSource = Nothing
            End If

            ChangeSvISvc.OnComponentChanged(MyControl, Nothing, Nothing, Nothing)
        End If
        CustomizeForm.Dispose()

    End Sub
End Class
End Namespace
