Public Enum gSourceCodes
    COST_ADJUST = 0
    SALES_TRANSFER = 1
    PHYSICAL_INVENTORY = 2
    PO_TRANSFER = 3
    STK_TRANSFER = 4
    SUPPLIER_TRSNAFER = 5
    ''' <summary>
    ''' Negative, so it lies outside the range 0 to 5 that the other sources use.
    ''' </summary>
    UNCONSOLIDATED = -1
End Enum

Public Enum gHistStack
    HIST_LEVELS = 9
    ''' <summary>
    ''' HIST_LEVELS minus one, the last zero-based index of nine levels.
    ''' </summary>
    HIST_BOTTOM = 8
End Enum

Public Enum gLifoFifoStack
    LEVELS = 5
    ''' <summary>
    ''' LEVELS minus one, so slots run from TOP 0 to BOTTOM 4.
    ''' </summary>
    BOTTOM = 4
    TOP = 0
End Enum

Public Enum gTransDir
    MT_NORM = 1
    MT_REV = 0
End Enum
