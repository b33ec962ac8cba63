Imports IxviLor.Client
Namespace IxviLor.NetControlLibrary
Public Class FolderBrowseTextBox
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Raised on every change to TextBox1's text, whether from typing, from the dialog or from the
    ''' sPath setter.
    ''' </summary>
    Public Event sPathChanged As EventHandler
    ''' <summary>
    ''' Holds the last path written through sPath. The setter compares against it to skip repeated
    ''' writes.
    ''' </summary>
    Private msPath As String

    Public Sub New()
        MyBase.New()
        'To remove the border of the control when no longer updated
        'but still visible on the screen.
        SetStyle(ControlStyles.UserPaint, True)
        ' A transparent BackColor needs this style to be set first.
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.BackColor = Color.Transparent

        InitializeComponent()
    End Sub

    Public Property FieldLength() As Integer
        Get
            FieldLength = Me.TextBox1.MaxLength
        End Get
        Set(ByVal Value As Integer)
            Me.TextBox1.MaxLength = Value
        End Set
    End Property

    ''' <summary>
    ''' Moves the framed area to start right after the label. The inner panel and the text box sit 1
    ''' pixel inside the LightGray border panel, which shows as a 1-pixel frame. For example, LblSz
    ''' 80 puts the border at Left 80 and the inner panel and text box at Left 81.
    ''' </summary>
    Public Property LblSz() As Integer
        Get
            LblSz = Me.Label1.Size.Width
        End Get
        Set(ByVal Value As Integer)
            Me.Label1.Width = Value
            Me.panelBorder.Left = Me.Label1.Left + Me.Label1.Width
            Me.panelBorder.Width = Me.cmdBrowse.Left - (Me.panelBorder.Left + 1)
            Me.panelInner.Left = Me.panelBorder.Left + 1
            Me.panelInner.Width = Me.panelBorder.Width - 2
            Me.TextBox1.Left = Me.panelBorder.Left + 1
            Me.TextBox1.Width = Me.panelBorder.Width - 2
        End Set
    End Property

    Public Property LblTxt() As String
        Get
            LblTxt = Me.Label1.Text
        End Get
        Set(ByVal Value As String)
            Me.Label1.Text = Value
        End Set
    End Property

    Public Property sPath() As String
        Get
            sPath = Me.msPath
        End Get
        Set(ByVal Value As String)
            ' Writing TextBox1.Text raises TextChanged, which calls this setter again with the
            ' text. This early exit ends that round trip once msPath holds the same value.
            If msPath = Value Then
                Exit Property
            Else
                Me.TextBox1.Text = Value
                Me.msPath = Value
            End If
        End Set
    End Property

    Private Sub FolderBrowseTextBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' InitializeComponent sets BackColor to SystemColors.Control after the constructor made it
        ' transparent, so Load sets it back to transparent.
        Me.BackColor = Color.Transparent
    End Sub

    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Me.FolderBrowserDialog1.SelectedPath = Me.TextBox1.Text

        If Me.FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            Me.TextBox1.Text = Me.FolderBrowserDialog1.SelectedPath
        End If
    End Sub

    ''' <summary>
    ''' Keeps the frame ending at the button after it moves, with the inner panel and text box 2
    ''' pixels narrower. With the designer values the button is at 216 and the text box at 97, which
    ''' gives a border width of 119 and 117 for the other two.
    ''' </summary>
    Private Sub cmdBrowse_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBrowse.LocationChanged
        Me.panelBorder.Width = Me.cmdBrowse.Left - Me.TextBox1.Left
        Me.panelInner.Width = Me.panelBorder.Width - 2
        Me.TextBox1.Width = Me.panelBorder.Width - 2
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        ' The event fires before msPath is updated, so a handler that reads sPath still gets the
        ' previous value.
        RaiseEvent sPathChanged(sender, e)
        Me.sPath = Me.TextBox1.Text
    End Sub
End Class
End Namespace
