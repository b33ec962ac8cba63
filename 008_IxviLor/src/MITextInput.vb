''' <summary>
''' Prompts for one line or a block of text and returns it through inputText. The mode chosen in the
''' constructor fixes which box is shown and read. Both buttons carry a designer-set DialogResult,
''' so in a modal dialog either one ends it. Ok first copies the visible box into the stored text,
''' while Cancel clears it to Nothing.
''' </summary>
Public Class MITextInput

    Public Enum textInputMode
        singleLine
        multiLine
    End Enum
    ''' <summary>
    ''' Fixed at construction; both the setter and Ok use it to pick which text box to touch.
    ''' </summary>
    Dim myMode As textInputMode
    ''' <summary>
    ''' Holds only what Ok copied or the setter assigned, never live typing.
    ''' </summary>
    Dim myText As String
    Public Sub New(ByVal mode As textInputMode, ByVal title As String, Optional ByVal defaultText As String = "", Optional ByVal caption As String = "Text")

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Text = title
        Me.myMode = mode
        If mode = textInputMode.singleLine Then
            Me.multilineText.Hide()
            Me.Label1.Text = caption
            Me.TextBox1.Text = defaultText
        Else
            Me.Label1.Hide()
            Me.TextBox1.Hide()
            Me.multilineText.Text = defaultText
            ' The multi-line form doubles its height, e.g. 138 becomes 276, giving the anchored
            ' box room to grow.
            Me.Size = New Size(Me.Width, Me.Height * 2)
        End If
        StartPosition = FormStartPosition.CenterParent

    End Sub

    Public Property inputText() As String
        Get
            Return myText
        End Get

        Set(ByVal Value As String)
            myText = Value
            ' The setter writes the stored value and the box for the current mode, so reading
            ' before Ok still returns it.
            If myMode = textInputMode.singleLine Then
                Me.TextBox1.Text = Value
            Else
                multilineText.Text = Value
            End If
        End Set
    End Property
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Nothing lets a caller tell a cancel apart from an empty entry.
        myText = Nothing
        Me.Close()
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        If myMode = textInputMode.singleLine Then
            myText = TextBox1.Text
        Else
            myText = multilineText.Text
        End If
    End Sub

End Class
