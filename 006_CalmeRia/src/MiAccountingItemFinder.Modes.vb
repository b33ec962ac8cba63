' The finder modes the item finders compare fmode with: mode 1 imports the picked items (several
' rows, the AsAssembly column), any other mode selects one item.
Partial Class MIAccountingItemFinder

    Public Enum FinderMODE
        fmPickItems = 1
    End Enum

    Public Enum ItemFinderMode
        Import = 1
    End Enum

End Class
