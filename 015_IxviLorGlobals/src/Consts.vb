Public Enum gSourceCodes
    COST_ADJUST = 0
    SALES_TRANSFER = 1
    PHYSICAL_INVENTORY = 2
    PO_TRANSFER = 3
    STK_TRANSFER = 4
    SUPPLIER_TRSNAFER = 5
    UNCONSOLIDATED = -1
End Enum

Public Enum gTransDir
    MT_NORM = 1
    MT_REV = 0
End Enum

Public Enum gLifoFifoStack
    LEVELS = 5
    ''' <summary>
    ''' With LEVELS = 5, BOTTOM is 4 and TOP is 0, so stack slots run from index 0 to 4.
    ''' </summary>
    BOTTOM = LEVELS - 1
    TOP = LEVELS - LEVELS
End Enum

Public Enum gHistStack
    HIST_LEVELS = 9
    ''' <summary>
    ''' HIST_BOTTOM is 8, the last index of nine history slots.
    ''' </summary>
    HIST_BOTTOM = HIST_LEVELS - 1
End Enum
