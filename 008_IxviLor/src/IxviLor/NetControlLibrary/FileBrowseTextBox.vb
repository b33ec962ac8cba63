Option Explicit On


Imports System.ComponentModel
Imports System.IO.Path
Imports IxviLor.ClientGlobals

Namespace IxviLor.NetControlLibrary
''' <summary>
''' Provides a labelled file-path box with a browse button and an open button. It is drawn as a
''' borderless TextBox laid over a grey panel and a white panel, which form a one-pixel border. The
''' text box holds the path: each edit raises sPathChanged and copies the text into msPath, and
''' setting sPath from code writes the text box, which feeds back through TextChanged. Browsing
''' shows OpenFileDialog1 and stores only the file name when the chosen file sits directly in
''' DefaultDirectory. LaunchDoc reverses this by putting DefaultDirectory in front of a path with no
''' folder before calling MIUtils.OpenDoc.
''' </summary>
Public Class FileBrowseTextBox
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        ' WinForms accepts a Transparent BackColor only when SupportsTransparentBackColor is set,
        ' so the style must be set before the assignment on the next line.
        SetStyle(ControlStyles.UserPaint Or ControlStyles.SupportsTransparentBackColor, True)
        BackColor = Color.Transparent

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' cmdBrowse is created inside InitializeComponent, so this line must come after that call.
        cmdBrowse.UseAppStyling = True
    End Sub

#End Region

    ' *************************************************************************
    ' DESCRIPTION:  This function will launch the program associated with the
    '   extension on the file path.  
    ' *************************************************************************
    Public Sub LaunchDoc()


        Dim sFile As String
        sFile = Trim(Me.sPath)
        Dim sDir As String

        Try
            ' GetDirectoryName throws when the path is malformed, for example when it holds
            ' invalid characters. In that case nothing is opened.
            sDir = System.IO.Path.GetDirectoryName(sFile)
        Catch ex As Exception
            Exit Sub
        End Try

        ' A bare file name gives an empty folder and is resolved against the default folder. For
        ' example, "report.pdf" with DefaultDirectory "C:\Docs" opens "C:\Docs\report.pdf". The
        ' backslash is appended to myDefaultDir itself, so DefaultDirectory returns "C:\Docs\"
        ' afterwards.
        If IsNothing(sDir) OrElse sDir.Length = 0 Then
            If myDefaultDir.Length > 0 Then
                If Not myDefaultDir(myDefaultDir.Length - 1) = "\" Then
                    myDefaultDir &= "\"
                End If
                sFile = myDefaultDir & sFile
            End If
        End If

        MIUtils.OpenDoc(sFile)

    End Sub

    ''' <summary>
    ''' Starts empty, which means there is no default folder. LaunchDoc and cmdBrowse_Click test its
    ''' Length.
    ''' </summary>
    Private myDefaultDir As String = ""
    Public Property DefaultDirectory() As String
        Get

            DefaultDirectory = myDefaultDir

        End Get
        Set(ByVal Value As String)

            myDefaultDir = Value

        End Set
    End Property

    ''' <summary>
    ''' MaxLength limits only what the user types; text set through sPath or by browsing is not cut
    ''' to this length.
    ''' </summary>
    Public Property FieldLength() As Integer
        Get

            FieldLength = TextBox1.MaxLength

        End Get
        Set(ByVal Value As Integer)

            TextBox1.MaxLength = Value

        End Set
    End Property

    Public Property LblSz() As Integer
        Get

            LblSz = Label1.Size.Width

        End Get
        Set(ByVal Value As Integer)

            ' The border panel is placed after the label and stretches from its own new left edge
            ' to the browse button. The inner panel and the text box sit 1 pixel inside
            ' the border on each side, as in the designer layout (border 96 to 216, inner 97 wide
            ' 118).
            Label1.Width = Value
            panelBorder.Left = Label1.Left + Label1.Width
            panelBorder.Width = cmdBrowse.Left - panelBorder.Left
            panelInner.Left = panelBorder.Left + 1
            panelInner.Width = panelBorder.Width - 2
            TextBox1.Left = panelBorder.Left + 1
            TextBox1.Width = panelBorder.Width - 2

        End Set
    End Property


    Public Property LblTxt() As String
        Get

            LblTxt = Label1.Text

        End Get
        Set(ByVal Value As String)

            Label1.Text = Value

        End Set
    End Property

    ' *************************************************************************
    ' DESCRIPTION: Defined PathChanged event to be called when the Path is changed.
    ' *************************************************************************
    Public Event sPathChanged As System.EventHandler
    Public Event sPathValidated As System.EventHandler

    ''' <summary>
    ''' The backing value for sPath. It starts as Nothing.
    ''' </summary>
    Private msPath As String

    Public Property sPath() As String
        Get
            sPath = msPath
        End Get
        Set(ByVal Value As String)

            ' VB string equality treats Nothing and "" as equal, so setting "" while msPath is
            ' Nothing leaves the text box untouched.
            If msPath = Value Then Exit Property

            ' Writing the text box first raises TextChanged, which calls this setter again with
            ' the same value; that inner call sets msPath. The text box raises no further
            ' TextChanged for identical text, so the recursion ends there.
            TextBox1.Text = Value
            msPath = Value

        End Set
    End Property

    ' *************************************************************************
    ' DESCRIPTION: Property FileFilter of a FileBrowseTextBox w/c equals the filter of the OpenFileDialog
    ' *************************************************************************
    Public Property FileFilter() As String
        Get
            ' This reads and writes OpenFileDialog1.Filter directly. The dialog throws
            ' ArgumentException when a malformed filter is set.
            FileFilter = OpenFileDialog1.Filter
        End Get
        Set(ByVal Value As String)
            OpenFileDialog1.Filter = Value
        End Set
    End Property

    ' *************************************************************************
    ' DESCRIPTION: This function hides the Open button.
    ' *************************************************************************
    Public Sub HideOpenButton()

        ' Only the Open button is hidden. LaunchDoc can still be called from code.
        cmdOpenDoc.Hide()

    End Sub

    ' *************************************************************************
    ' DESCRIPTION:  On load event, ensure the background color was transparent
    '   If not, make it transparent, because background color was reset
    '   for some reason on new parent form...
    ' PARAMETERS: sender, e
    ' RETURN VALUE: none
    ' *************************************************************************
    Private Sub FolderBrowseTextBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Transparency is set again here as well as in the constructor.
        Me.BackColor = Color.Transparent
    End Sub

    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Dim fileDir As String

        Try
            ' A malformed path gives no starting folder instead of stopping the browse.
            fileDir = GetDirectoryName(TextBox1.Text)
        Catch ex As Exception
            fileDir = ""
        End Try

        ' The dialog opens with the current text already in its file name box.
        OpenFileDialog1.FileName = TextBox1.Text

        ' The starting folder is chosen in this order: the folder in the current text, then
        ' DefaultDirectory, otherwise the dialog's existing InitialDirectory.
        If Not IsNothing(fileDir) AndAlso _
           fileDir.Length > 0 Then
            OpenFileDialog1.InitialDirectory = fileDir
        ElseIf myDefaultDir.Length > 0 Then
            OpenFileDialog1.InitialDirectory = myDefaultDir
        End If

        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then

            ' After OK, FileName holds the full path, so GetDirectoryName does not throw here.
            fileDir = GetDirectoryName(OpenFileDialog1.FileName)

            ' FileInfo Class bug - GetDirectoryName does not add a slash
            '   on the end (not even on C:\, which should give C:\)
            '   so add it if it is missing!
            If Not IsNothing(fileDir) AndAlso _
               fileDir.Length > 0 AndAlso _
               Not fileDir(fileDir.Length - 1) = "\" Then
                ' Both folders end in a backslash so that they can be compared. For example,
                ' "C:\Docs\a.pdf" gives "C:\Docs", which becomes "C:\Docs\".
                fileDir = fileDir & "\"
            End If

            ' A copy is used, so browsing never changes myDefaultDir; LaunchDoc, by contrast, does
            ' change it.
            Dim defDir As String = myDefaultDir

            ' FileInfo Class bug - GetDirectoryName does not add a slash
            '   on the end (not even on C:\, which should give C:\)
            '   so add it if it is missing!
            If myDefaultDir.Length > 0 AndAlso _
               Not myDefaultDir(myDefaultDir.Length - 1) = "\" Then
                defDir = defDir & "\"
            End If

            ' Only files directly in the default folder become relative. With DefaultDirectory
            ' "C:\Docs", "C:\Docs\a.pdf" is stored as "a.pdf", but "C:\Docs\Sub\b.pdf" is stored
            ' in full.
            If defDir.Length > 0 AndAlso _
                Not IsNothing(fileDir) AndAlso _
                defDir = fileDir Then
                ' If the directory is the application directory, set the path to
                '   the relative path if the directory is the same.
                ' Then the attached doc will be relative to the application path
                '   allowing moving of the application directory
                TextBox1.Text = GetFileName(OpenFileDialog1.FileName)
            Else
                ' Set the text
                TextBox1.Text = OpenFileDialog1.FileName
            End If

            ' Setting the text above has already raised sPathChanged and updated sPath. Here the
            ' sender is cmdBrowse, and a cancelled dialog raises nothing.
            RaiseEvent sPathValidated(sender, e)
        End If
    End Sub

    Private Sub cmdBrowse_LocationChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.LocationChanged
        ' cmdBrowse is anchored to the right, so it moves when the control is resized. The border,
        ' inner panel and text box are resized to end at the button's left edge, with the inner
        ' two kept 2 pixels narrower.
        panelBorder.Width = cmdBrowse.Left - TextBox1.Left
        panelInner.Width = panelBorder.Width - 2
        TextBox1.Width = panelBorder.Width - 2
    End Sub

    ' *************************************************************************
    ' DESCRIPTION: Fire PathChanged event when into the textbox, sPath filed is typed
    ' *************************************************************************
    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        ' The event is raised before sPath is updated, so a handler that reads sPath still sees
        ' the old value.
        RaiseEvent sPathChanged(sender, e)
        Me.sPath = TextBox1.Text
    End Sub

    ' *************************************************************************
    ' DESCRIPTION:  Launch the document in its associated program
    ' PARAMETERS: sender, e
    ' RETURN VALUE: none
    ' *************************************************************************
    Private Sub cmdOpenDoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpenDoc.Click

        ' This opens whatever sPath holds now, which may be a name relative to DefaultDirectory.
        LaunchDoc()

    End Sub

    ' *************************************************************************
    ' DESCRIPTION: Fire sPathValidated event when the textbox is validated
    ' *************************************************************************
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        ' Validated fires after focus leaves the text box and validation succeeds. Here the sender
        ' is TextBox1, not the browse button.
        RaiseEvent sPathValidated(sender, e)
    End Sub

End Class
End Namespace
