Option Explicit On
Imports System.Xml
Imports ZedGraph
Imports System.Math
Imports System.ComponentModel
Imports DeepExCloud
Imports System.Text.Json
Imports System.Text.Json.Serialization
Imports System.Text.Encodings.Web
Imports System.Text.Unicode
Imports Microsoft.Office.Interop
Imports System.Windows.Forms

Partial Module MODsoils
End Module
