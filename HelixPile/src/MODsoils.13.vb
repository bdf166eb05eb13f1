Option Strict Off
Option Explicit On

Imports DeepExLinkCSharp
Imports System.Math
Imports HelixPile.ModMain
Imports SAP2000v1
Imports DevExpress.XtraReports.UI
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Text.Json

Partial Module MODsoils
End Module
