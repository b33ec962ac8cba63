' Values MIProcessSalesOrders reads under these names.

''' <summary>
''' How a record search positions the source component. FindByRecSearch takes the value as its
''' page size argument, where 0 keeps the page size.
''' </summary>
Public Enum gFindMode
    firstAfterCurr = 0
End Enum

''' <summary>
''' The numbering options (woIdInc and the other *IdInc): 0 entered by hand, 1 given by the system.
''' </summary>
Public Enum gAutoNumbering
    manual = 0
    automatic = 1
End Enum
