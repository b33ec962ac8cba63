Imports System.Xml.Linq

Public Class GetGLAccountList
    Inherits IntacctFunctionBase

    Dim _numberOfAccounts As Integer

    ''' <summary>
    ''' With no argument, the list is capped at 1000 accounts.
    ''' </summary>
    Public Sub New(Optional ByVal numberOfAccounts As Integer = 1000) 'numberOfAccounts argument is optional
        _numberOfAccounts = numberOfAccounts
    End Sub

    Public Overrides Function GetFunction() As XElement
        ' Asks for four columns per account: number, title, type and status. Unlike GetList,
        ' maxitems is always written here, whatever the cap is.
        Dim getGLAccountFunction As XElement =
            <get_list object="glaccount" maxitems=<%= _numberOfAccounts %>>
                <fields>
                    <field>glaccountno</field>
                    <field>title</field>
                    <field>accounttype</field>
                    <field>status</field>
                </fields>
            </get_list>
        Return getGLAccountFunction
    End Function

    ''' <summary>
    ''' Returning False marks this request as taking no location ID.
    ''' </summary>
    Protected Overrides Function canWriteLocationID() As Boolean
        Return False
    End Function
End Class
