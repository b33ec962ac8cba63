#Region " Imports "

Imports System.Windows.Forms

#End Region

''' <summary>
''' Lets open screens reach the main window through events: the screens call the public methods, and
''' each method raises an event that the main window handles. Query methods pass a local variable by
''' reference, so a handler writes the answer into it, and the method returns its starting value
''' (False or Nothing) when no handler sets it. DesktopContext and the two shared collections are
''' thread-static, so each thread keeps its own values. Once CloseSBMDesktop sets closingDesktop,
''' ChangeContext stops raising events for that instance.
''' </summary>
Public Class ContextManager
#Region " Declarations "
    '5/4/2007 - temporary string collection to hold various "global" values while SBM is up and running; NOT preserved between sessions.
    'Changed to thread specific
    <ThreadStatic()> Public Shared DesktopContext As ContextManager

    <ThreadStatic()> Private Shared _managedForms As Collections.ArrayList
    <ThreadStatic()> Private Shared _tempSettings As Collections.Hashtable

    Public Shared Property ManagedForms() As Collections.ArrayList
        Get
            If _managedForms Is Nothing Then _managedForms = New Collections.ArrayList
            Return _managedForms
        End Get
        Set(ByVal value As Collections.ArrayList)
            _managedForms = value
        End Set
    End Property

    Public Shared Property TempSettings() As Collections.Hashtable
        Get
            If _tempSettings Is Nothing Then _tempSettings = New Collections.Hashtable
            Return _tempSettings
        End Get
        Set(ByVal value As Collections.Hashtable)
            _tempSettings = value
        End Set
    End Property

    ''' <summary>
    ''' Only CloseSBMDesktop sets this, and nothing in this class clears it, so record-change events
    ''' stay off for the rest of this instance's life.
    ''' </summary>
    Public closingDesktop As Boolean = False
    Public passwordChanged As Boolean = False
    Public desktopPanelNames As System.Collections.Hashtable

#End Region
#Region " Observers "

    ' Form closes and navigates to another
    Public Event ContextChanged(ByVal tablename As String, ByVal keys() As Object, ByVal navigate As Boolean, ByVal customFieldsChanged As Boolean, ByVal sourceFormType As System.Type)
    Public Event CloseDesktop(ByVal restartDesktop As Boolean, ByVal passwordChanged As Boolean)
    Public Event NavigatePanelsAndTrees(ByVal panelName As String, ByVal treeNodeTag As String, ByVal fields As Collections.Hashtable)
    ''' <summary>
    ''' The handler writes its answer into result; with several handlers, the last one to write
    ''' wins.
    ''' </summary>
    Public Event CheckAcctXfcCapability(ByVal capability As gAcctXfcCapability, ByRef result As Boolean)
    Public Event CleanupPushAlerts()
    Public Event LogOffAccounting()
    Public Event GetSelectedMenuNodeTag(ByRef tag As String)
    Public Event GetSelectedPanelName(ByRef name As String)
    Public Event NodeHasChildrenNodes(ByVal nodeName As String, ByRef hasNodes As Boolean)
    Public Event AddChildNodesToNode(ByVal nodeName As String, ByRef node As TreeNode)
    Public Event DesktopAddTreeToNode(ByVal treeName As String, ByRef node As TreeNode)


#End Region
#Region " State Change Senders "


    ''' <summary>
    ''' Turns keys into an array before raising the event: Nothing passes through as Nothing, and a
    ''' single string such as "A17" becomes the one-element array {"A17"}. Any other value must
    ''' already be an object array, or CType throws.
    ''' </summary>
    Public Sub ChangeContext(ByVal tablename As String, ByVal keys As Object, ByVal navigate As Boolean, ByVal customFieldsChanged As Boolean, ByVal sourceFormType As System.Type)
        If closingDesktop Then Exit Sub
        If keys Is Nothing Then
            RaiseEvent ContextChanged(tablename, Nothing, navigate, customFieldsChanged, sourceFormType)
        ElseIf TypeOf keys Is String Then
            Dim k(0) As String
            k(0) = CType(keys, String)
            RaiseEvent ContextChanged(tablename, k, navigate, customFieldsChanged, sourceFormType)
        Else
            RaiseEvent ContextChanged(tablename, CType(keys, Object()), navigate, customFieldsChanged, sourceFormType)
        End If
    End Sub

    Public Sub CloseSBMDesktop(Optional ByVal restartDesktop As Boolean = False, Optional ByVal passwordChanged As Boolean = False)
        ' The flag is set before the event is raised, so any ChangeContext call made by a handler
        ' during shutdown is ignored.
        closingDesktop = True
        RaiseEvent CloseDesktop(restartDesktop, passwordChanged)
    End Sub

    Public Sub LogOffAccountingFromSBMDesktop()
        RaiseEvent LogOffAccounting()
    End Sub

    ''' <summary>
    ''' Returns False unless a handler sets hasNodes to True.
    ''' </summary>
    Public Function HasChildrenNodes(ByVal nodeName As String) As Boolean
        Dim hasNodes As Boolean = False
        RaiseEvent NodeHasChildrenNodes(nodeName, hasNodes)
        Return hasNodes
    End Function

    ''' <summary>
    ''' subn is passed by reference, so a handler can add to it or replace the node the caller
    ''' holds.
    ''' </summary>
    Public Sub AddChildNodes(ByVal myShortcut As String, ByRef subn As System.Windows.Forms.TreeNode)
        RaiseEvent AddChildNodesToNode(myShortcut, subn)
    End Sub

    Public Sub AddTreeToNode(ByVal treeName As String, ByRef node As TreeNode)
        RaiseEvent DesktopAddTreeToNode(treeName, node)
    End Sub

#End Region
#Region " Other public methods "

    Public Sub DesktopNavigatePanelsAndTrees(ByVal panelName As String, ByVal treeNodeTag As String, ByVal fields As Collections.Hashtable)
        RaiseEvent NavigatePanelsAndTrees(panelName, treeNodeTag, fields)
    End Sub

    ''' <summary>
    ''' Returns False when no handler answers, so a capability counts as denied by default.
    ''' </summary>
    Public Function AccountingXfcCanDo(ByVal capability As gAcctXfcCapability) As Boolean
        Dim answer As Boolean = False
        RaiseEvent CheckAcctXfcCapability(capability, answer)
        Return answer
    End Function

    Public Sub CleanPushAlerts()
        RaiseEvent CleanupPushAlerts()
    End Sub

    Sub New()
    End Sub

    Public Function DesktopSelectedMenuNodeTag() As String
        ' Stays Nothing when no handler sets it, so callers must allow for a Nothing result.
        Dim tag As String = Nothing
        RaiseEvent GetSelectedMenuNodeTag(tag)
        Return tag
    End Function
    Public Function DesktopSelectedPanelName() As String
        Dim name As String = Nothing
        RaiseEvent GetSelectedPanelName(name)
        Return name
    End Function

#End Region
End Class
