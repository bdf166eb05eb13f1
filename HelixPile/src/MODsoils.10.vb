Imports System.Xml.XPath
Imports System.Xml

Partial Module MODsoils


End Module
