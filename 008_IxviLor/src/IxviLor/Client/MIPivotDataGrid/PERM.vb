Namespace IxviLor.Client.MIPivotDataGrid
''' <summary>
''' The session permissions (PermList indexes) MIPivotDataGrid reads: NOSECBALANCE lets a user see
''' money columns, as gPermissions.ShowCosts does for MIUtils.GetNumericFormats.
''' </summary>
Public Enum PERM
    NOSECBALANCE = IxviLor.Globals.gPermissions.ShowCosts
End Enum
End Namespace
