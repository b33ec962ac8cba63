Imports Toolkit

Public Class Project

    Public Sub New(ByVal id As String, ByVal name As String, ByVal category As ProjectCategories)
        Me.ID = id
        Me.Name = name
        ' Category keeps the enum's StringValue text, so Internal_Billable is stored as "Internal
        ' Billable"; because the property is a String, it can later be set to any text.
        Me.Category = category.GetStringValue()
    End Sub

    Public Property ID As String = ""
    Public Property Name As String = ""
    Public Property Category As String = ""
    ''' <summary>
    ''' The constructor does not set LocationID, so it stays empty until assigned.
    ''' </summary>
    Public Property LocationID As String = ""

    Public Enum ProjectCategories
        <StringValue("Contract")> Contract
        <StringValue("Capitalized")> Capitalized
        <StringValue("Internal Non-billable")> Internal_Non_Billable
        <StringValue("Internal Billable")> Internal_Billable
        <StringValue("Contract")> Job = Contract ' 006 MIIntacctInterface.ChecksAndPOBill (a project made from a job)
    End Enum
End Class
