Imports IxviLor.Client

Namespace IxviLor.NetControlLibrary
Public Class FolderBrowseMIEditControl

    ''' <summary>
    ''' Once the designer layout exists, this hides the finder, navigation and new buttons and makes
    ''' the field single-line. It then widens the edit field so that it ends where the browse button
    ''' starts.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()

        With Me.MiEditControl1
            With .ControlInfo
                .ShowFinder = False
                .ShowNav = False
                .ShowNew = False
            End With

            .Multiline = False
            ' With the designer values, the edit field's Left is 0 and the button's Left is 248,
            ' so the width becomes 248 and the two controls meet with no gap or overlap.
            .Width = Me.cmdBrowse.Left - Me.MiEditControl1.Left
        End With
    End Sub

    ''' <summary>
    ''' DataSource, TableName and FieldName keep no value of their own. Each one reads and writes
    ''' the inner control's ControlInfo directly.
    ''' </summary>
    Public Property DataSource() As String
        Get
            DataSource = Me.MiEditControl1.ControlInfo.DataSource
        End Get
        Set(ByVal Value As String)
            Me.MiEditControl1.ControlInfo.DataSource = Value
        End Set
    End Property

    Public Property TableName() As String
        Get
            TableName = Me.MiEditControl1.ControlInfo.TableName
        End Get
        Set(ByVal Value As String)
            Me.MiEditControl1.ControlInfo.TableName = Value
        End Set
    End Property

    Public Property FieldName() As String
        Get
            FieldName = Me.MiEditControl1.ControlInfo.FieldName
        End Get
        Set(ByVal Value As String)
            Me.MiEditControl1.ControlInfo.FieldName = Value
        End Set
    End Property

    ''' <summary>
    ''' The path is the inner control's Text, so a folder picked in the dialog is returned here
    ''' without any further copy.
    ''' </summary>
    Public Property sPath() As String
        Get
            sPath = Me.MiEditControl1.Text
        End Get
        Set(ByVal Value As String)
            Me.MiEditControl1.Text = Value
        End Set
    End Property

    Public Property LblSz() As Integer
        Get
            LblSz = Me.MiEditControl1.ControlInfo.LabelLength
        End Get
        Set(ByVal Value As Integer)
            Me.MiEditControl1.ControlInfo.LabelLength = Value
            ' Both label setters call ResetControl right after writing the new value into the
            ' inner control.
            Me.MiEditControl1.ResetControl()
        End Set
    End Property

    Public Property LblTxt() As String
        Get
            LblTxt = Me.MiEditControl1.LabelText
        End Get
        Set(ByVal Value As String)
            Me.MiEditControl1.LabelText = Value
            Me.MiEditControl1.ResetControl()
        End Set
    End Property

    ''' <summary>
    ''' The button is anchored top-right, so it moves when this control is resized. For example,
    ''' widening the control from 272 to 372 moves the button to 348, and the edit field width
    ''' becomes 348.
    ''' </summary>
    Private Sub cmdBrowse_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBrowse.LocationChanged
        Me.MiEditControl1.Width = Me.cmdBrowse.Left - Me.MiEditControl1.Left
    End Sub

    ''' <summary>
    ''' The dialog opens at the current text. The text is replaced only on OK, so Cancel leaves it
    ''' unchanged.
    ''' </summary>
    Private Sub cmdBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Me.FolderBrowserDialog1.SelectedPath = Me.MiEditControl1.Text

        If Me.FolderBrowserDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Me.MiEditControl1.Text = Me.FolderBrowserDialog1.SelectedPath
        End If
    End Sub
End Class
End Namespace
