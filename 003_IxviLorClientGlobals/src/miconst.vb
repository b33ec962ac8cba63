#If Not Crystal Then
Option Compare Binary

Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.IO.Compression
Imports System.Reflection

''' <summary>
''' Holds the shared numbers and texts the client reads by name. These include a run of image
''' indexes for modules and status flags, prefixes for alert and chart-layout IDs, browser
''' user-agent strings, default file names, placeholder display texts and two numeric limits.
''' Members are module-level, so code in the namespace can use them without qualifying them. The
''' module is compiled only when the Crystal symbol is not defined. Most image indexes are
''' Public variables, not constants, so they are shared mutable state that any caller can
''' reassign; only the Const members are fixed.
''' </summary>
Public Module miconst
    ''' <summary>
    ''' This is a Public field, not a Const, so its 17 can be changed at run time, and every
    ''' reader afterwards sees the new value.
    ''' </summary>
    Public MAX_ACCOUNTS As Integer = 17

    ''' <summary>
    ''' This is declared as a Const, apart from the index run below. Its 93 fills the slot
    ''' between IDS_REDFLAG (92) and IDS_INFOICON (94), which keeps the three plain flags
    ''' contiguous.
    ''' </summary>
    Public Const IDS_YELLOWFLAG = 93
    ''' <summary>
    ''' 107 comes right after IDS_YELLOWFLAG_MAIL (106), so it is the highest index in the set;
    ''' a new index should start at 108 so that no two names share a slot.
    ''' </summary>
    Public Const IDS_VIEWCHART = 107 'chart & layout form

    ''' <summary>
    ''' As a Const, this count of 10 is compiled into the code that references it, so changing
    ''' it means rebuilding every assembly that uses it.
    ''' </summary>
    Public Const AutoBackupThresholdForClosingMultipleOrdersAtOnce As Integer = 10
    ''' <summary>
    ''' The three prefixes differ, and none is the start of another, so checking which prefix an
    ''' ID begins with matches exactly one kind.
    ''' </summary>
    Public Const DefaultAlertIDPrefix As String = "DefaultAlert"
    Public Const CustomAlertIDPrefix As String = "CustomAlert"
    Public Const CustomChartLayoutIDPrefix As String = "CustomChartLayout"

    ''' <summary>
    ''' There is one fixed user-agent string per browser family; as constants they always hold
    ''' exactly the text shown and are not read from the running system.
    ''' </summary>
    Public Const BrowserUserAgentString_IE As String = "Mozilla/5.0 (Windows NT 6.1; Trident/7.0; rv:11.0) like Gecko"
    Public Const BrowserUserAgentString_Firefox As String = "Mozilla/5.0 (Windows NT 6.1; rv:67.0) Gecko/20100101 Firefox/67.0"
    Public Const BrowserUserAgentString_Edge As String = "Mozilla/5.0 (Windows NT 6.1) AppleWebKit/537.36 (KHTML, like Gecko) Chrome/64.0.3282.140 Safari/537.36 Edge/18.17763"

    ''' <summary>
    ''' These are bare file names with no folder part, so they resolve against whatever
    ''' directory the caller combines them with.
    ''' </summary>
    Public Const DefaultInfoCenterFilename As String = "default_infocenter.htm"
    Public Const IxviLorLogoFilename As String = "misyslogo.png"

    ''' <summary>
    ''' Both placeholders are wrapped in parentheses, which sets them apart from ordinary field
    ''' text shown in the same place.
    ''' </summary>
    Public Const UnselectedFieldDisplayText As String = "(Unselected)"
    Public Const EmptyFieldDisplayText As String = "(Empty)"

    ''' <summary>
    ''' This is a plain Integer of 15000 with no unit carried in its type; its meaning comes
    ''' from the code that reads it.
    ''' </summary>
    Public Const BackupRestoreStatusInterval As Integer = 15000


    ''' <summary>
    ''' Up to 73 the indexes come in pairs. The _N member is even and its _R partner is the next
    ''' odd number; for example, IDS_MIBOOKS_N is 10 and IDS_MIBOOKS_R is 11. The run from 0 to
    ''' 73 has no gaps.
    ''' </summary>
    Public IDS_MIBATCH1_N As Integer = 0
    Public IDS_MIBATCH1_R As Integer = 1
    Public IDS_MIBATCH2_N As Integer = 2
    Public IDS_MIBATCH2_R As Integer = 3
    Public IDS_MIBLDGS_N As Integer = 4
    Public IDS_MIBLDGS_R As Integer = 5
    Public IDS_MIBLDG_N As Integer = 6
    Public IDS_MIBLDG_R As Integer = 7
    Public IDS_MIBOOKENTRY_N As Integer = 8
    Public IDS_MIBOOKENTRY_R As Integer = 9
    Public IDS_MIBOOKS_N As Integer = 10
    Public IDS_MIBOOKS_R As Integer = 11
    Public IDS_MIBOXES_N As Integer = 12
    Public IDS_MIBOXES_R As Integer = 13
    Public IDS_MICALENDAR_N As Integer = 14
    Public IDS_MICALENDAR_R As Integer = 15
    Public IDS_MICARDS_N As Integer = 16
    Public IDS_MICARDS_R As Integer = 17
    Public IDS_MICART_N As Integer = 18
    Public IDS_MICART_R As Integer = 19
    Public IDS_MICLIPBD_N As Integer = 20
    Public IDS_MICLIPBD_R As Integer = 21
    Public IDS_MICOMPANY_N As Integer = 22
    Public IDS_MICOMPANY_R As Integer = 23
    Public IDS_MICURRENCY_N As Integer = 24
    Public IDS_MICURRENCY_R As Integer = 25
    Public IDS_MICURRNCY2_N As Integer = 26
    Public IDS_MICURRNCY2_R As Integer = 27
    Public IDS_MIDESIGN_N As Integer = 28
    Public IDS_MIDESIGN_R As Integer = 29
    Public IDS_MIDESKCAL_N As Integer = 30
    Public IDS_MIDESKCAL_R As Integer = 31
    Public IDS_MIFOLDER_N As Integer = 32
    Public IDS_MIFOLDER_R As Integer = 33
    Public IDS_MIFORM1_N As Integer = 34
    Public IDS_MIFORM1_R As Integer = 35
    Public IDS_MIINTEGRTY_N As Integer = 36
    Public IDS_MIINTEGRTY_R As Integer = 37
    Public IDS_MILIST1_N As Integer = 38
    Public IDS_MILIST1_R As Integer = 39
    Public IDS_MILIST2_N As Integer = 40
    Public IDS_MILIST2_R As Integer = 41
    Public IDS_MILIST3_N As Integer = 42
    Public IDS_MILIST3_R As Integer = 43
    Public IDS_MILISTDEL_N As Integer = 44
    Public IDS_MILISTDEL_R As Integer = 45
    Public IDS_MILOCATIONS_N As Integer = 46
    Public IDS_MILOCATIONS_R As Integer = 47
    Public IDS_MIPAPERS_N As Integer = 48
    Public IDS_MIPAPERS_R As Integer = 49
    Public IDS_miREMIND_N As Integer = 50
    Public IDS_miREMIND_R As Integer = 51
    Public IDS_MIREPORTS_N As Integer = 52
    Public IDS_MIREPORTS_R As Integer = 53
    Public IDS_MISCALES_N As Integer = 54
    Public IDS_MISCALES_R As Integer = 55
    Public IDS_MISCHED_N As Integer = 56
    Public IDS_MISCHED_R As Integer = 57
    Public IDS_MISETUP_N As Integer = 58
    Public IDS_MISETUP_R As Integer = 59
    Public IDS_MITABLE_N As Integer = 60
    Public IDS_MITABLE_R As Integer = 61
    Public IDS_MITAX_N As Integer = 62
    Public IDS_MITAX_R As Integer = 63
    Public IDS_MITIMEFLDR_N As Integer = 64
    Public IDS_MITIMEFLDR_R As Integer = 65
    Public IDS_MITIMESHT_N As Integer = 66
    Public IDS_MITIMESHT_R As Integer = 67
    Public IDS_MITRUCK_N As Integer = 68
    Public IDS_MITRUCK_R As Integer = 69
    Public IDS_MIUSERS_N As Integer = 70
    Public IDS_MIUSERS_R As Integer = 71
    Public IDS_MIUSER_N As Integer = 72
    Public IDS_MIUSER_R As Integer = 73
    ''' <summary>
    ''' From 74 on there is a single index per module area, each line adding one to the count.
    ''' </summary>
    Public IDS_ACCOUNTING As Integer = 74
    Public IDS_ADMIN As Integer = 75
    Public IDS_BINTRACKING As Integer = 76
    Public IDS_COSTING As Integer = 77
    Public IDS_MAINTENANCE As Integer = 78
    Public IDS_MASTERFILES As Integer = 79
    Public IDS_SCEDULING As Integer = 80
    Public IDS_PHYSICAL_INVENTORY As Integer = 81
    Public IDS_PLANNING As Integer = 82
    Public IDS_PRODUCTION As Integer = 83
    Public IDS_PURCHASING As Integer = 84
    Public IDS_REPORTS As Integer = 85
    Public IDS_SLTRACKING As Integer = 86
    Public IDS_STOCKCHECK As Integer = 87
    Public IDS_STOCKTRANSFER As Integer = 88
    ''' <summary>
    ''' The options pair sits inside the single run, so here _N is odd (89) and _R is 90; the
    ''' even/odd rule holds only below 74.
    ''' </summary>
    Public IDS_MIOPTIONS_N As Integer = 89
    Public IDS_MIOPTIONS_R As Integer = 90
    ''' <summary>
    ''' 91 and 92 sit directly before the Const IDS_YELLOWFLAG at 93.
    ''' </summary>
    Public IDS_GREENFLAG As Integer = 91
    Public IDS_REDFLAG As Integer = 92
    Public IDS_INFOICON As Integer = 94
    Public IDS_JOBS As Integer = 95
    Public IDS_MFG_ORDERS As Integer = 96
    Public IDS_OPBATCH As Integer = 97
    Public IDS_SHOPOPS As Integer = 98
    Public IDS_TOOLS As Integer = 99
    Public IDS_WORK_ORDERS As Integer = 100 'add March-01-05
    Public IDS_WORK_CENTER As Integer = 101 '   March-01-05
    Public IDS_TRANSFER_SALES As Integer = 102 'transfers form
    Public IDS_BLANK As Integer = 103
    ''' <summary>
    ''' The mail variants 104 to 106 follow the plain flags in the same green, red, yellow
    ''' order.
    ''' </summary>
    Public IDS_GREENFLAG_MAIL As Integer = 104
    Public IDS_REDFLAG_MAIL As Integer = 105
    Public IDS_YELLOWFLAG_MAIL As Integer = 106

    ''' <summary>
    ''' Mark of a money field: as the first character of a decimal-precision name ("$mdec") it
    ''' keeps the amount shown to users without cost permission, and in an input mask it stands
    ''' for the currency symbol. MIUtils.GetNumericFormats reads both.
    ''' </summary>
    Public Const gMoney As Char = "$"c
    ''' <summary>
    ''' Opens the part of an input mask whose separators and currency symbol follow the user's
    ''' locale, as in "{LOC}mm/dd/yyyy".
    ''' </summary>
    Public Const gLangStartMarker As String = "{LOC}"

End Module
#End If
