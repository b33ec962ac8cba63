Imports System.ComponentModel
#Region "WORK ORDER PROCESS ENUMS"
''' <summary>
''' Gives work order headers the implicit states INACTIVE 0, OPEN 1 and CLOSED 2, matching the
''' explicit order status lists. Detail actions are numbered 0 to 4, with NoAction at 0.
''' </summary>
<DescriptionAttribute("MIWOH STATUS ENUMERATION")> _
Public Enum gMIWOHStatus
    INACTIVE
    OPEN
    CLOSED
End Enum
<DescriptionAttribute("MIWOD TYPES ENUMERATION")> _
Public Enum gMIWODAction
    NoAction
    Complete
    Start
    Reserve
    TransferToSales
End Enum

#End Region
