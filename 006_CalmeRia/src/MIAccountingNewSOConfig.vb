Imports System
Imports System.Windows.Forms
Imports IxviLor.ClientGlobals

''' <summary>
''' Base panel for new sales-order setup. CreateUI returns the package-specific subclass for a given
''' accounting interface.
''' </summary>
Public Class MIAccountingNewSOConfig
    Inherits System.Windows.Forms.UserControl

    Public salesOrderNumber As String = Nothing
    Public allValidated As Boolean = False

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub


#End Region


    ''' <summary>
    ''' Chooses the subclass from the runtime type of xfc. Any other interface type, or Nothing,
    ''' gives Nothing, so callers must check the result.
    ''' </summary>
    Public Overloads Shared Function CreateUI(ByRef xfc As MIAccountingInterface) As MIAccountingNewSOConfig

        If (TypeOf xfc Is MISPTInterface) Then
            Return New MISPTNewSOConfig(xfc)
        ElseIf (TypeOf xfc Is MIQBOInterface) Then
            Return New MIQBONewSOConfig(xfc)
        End If

        Return Nothing
    End Function

End Class
