Option Explicit On
Option Strict On

Imports System
Imports System.Web
Imports Infragistics.Shared
Imports Infragistics.Win
Imports Infragistics.Win.Misc
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinMaskedEdit
Imports Infragistics.Win.UltraWinToolbars
Imports IxviLor.SharedGlobals


Namespace GallaLio
Partial Public Class MIQueryBuilder
    Inherits MIFormEventsBase


End Class
End Namespace
