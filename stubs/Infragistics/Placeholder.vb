Namespace Infragistics.Win.UltraWinGrid
End Namespace
