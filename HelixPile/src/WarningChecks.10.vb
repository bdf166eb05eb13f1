Imports System.Xml

Partial Module WarningChecks
    Partial Public Class WarningItem

        ''' <summary>
        ''' Copies each listed field from W1 onto W2 one assignment at a time and never reads Me, so
        ''' it behaves the same whichever instance it is called on. W2 must already exist. A field
        ''' added to the class must also be added here, or copies will keep W2's old value for it.
        ''' </summary>
        Public Sub Copy(ByRef W1 As WarningItem, ByRef W2 As WarningItem)

            W2.BaseID = W1.BaseID
            W2.Type = W1.Type
            W2.Name = W1.Name
            W2.Subject = W1.Subject
            W2.SubjectType = W1.SubjectType
            W2.AnalysisType = W1.AnalysisType
            W2.Description = W1.Description
            W2.Recommend = W1.Recommend
            W2.ActionDirection = W1.ActionDirection
            W2.MyU = W1.MyU
            W2.ValueRec = W1.ValueRec
            W2.UnitType = W1.UnitType
            W2.Comparison = W1.Comparison
            W2.ActionLauches = W1.ActionLauches
            W2.DSindex = W1.DSindex
            W2.WLindex = W1.WLindex
            W2.Index = W1.Index
            W2.StageNo = W1.StageNo
            W2.Value = W1.Value
            W2.Critical = W1.Critical
            W2.Vital = W1.Vital
            W2.IsResolved = W1.IsResolved

        End Sub

        ''' <summary>
        ''' Builds an HTML fragment for one warning row. The branch depends only on
        ''' UnitConversions.StageCount: any value other than 1 gives the English list, and exactly 1
        ''' gives the same sequence of pieces with fixed non-English text. rowNo is only read.
        ''' Example: rowNo 3, Vital True, StageNo 2 and WLindex 0 give "&lt;br/&gt; Row 3  (Vital
        ''' Issue)&lt;ul&gt;&lt;li&gt; Stage #: 2&lt;li&gt; Code Level: Level 1&lt;/ul&gt;", then
        ''' the problem, value and recommendation lines.
        ''' </summary>
        Public Function GenerateReportString(ByRef rowNo As Integer) As String
            Dim bu As String = ""
            If UnitConversions.StageCount <> 1 Then
                bu &= "<br/> Row " & rowNo
                If Vital = True Then
                    bu &= "  (Vital Issue)"
                Else
                    bu &= "  (Important Issue)"
                End If
                bu &= "<ul>"
                ' A negative StageNo means the warning is not tied to a stage, so the stage line
                ' is left out instead of printing a negative number.
                If StageNo >= 0 Then
                    bu &= "<li> Stage #: " & StageNo
                Else
                    bu &= ""
                End If
                ' Only WLindex 0 and 1 produce a level line; any larger value passes this test but
                ' adds nothing.
                If Not WLindex < 0 Then
                    If WLindex = 0 Then bu &= "<li> Code Level: Level 1"
                    If WLindex = 1 Then bu &= "<li> Code Level: Level2"
                Else
                    bu &= ""
                End If

                bu &= "</ul>"
                ' Description, Value, ValueRec and Recommend are joined with &, so non-string
                ' values appear in Visual Basic's default text form, and an empty value still
                ' produces its bullet.
                bu &= "<ul><li>Problem: " & Description & "</ul>"
                bu &= "<ul><li>Evaluated Value: " & Value & "</ul>"
                bu &= "<ul><li>Recommded Value: " & ValueRec & "</ul>"
                bu &= "<ul><li>Recommendation: " & Recommend & "</ul>"
                ' Index follows the same rule as StageNo: below zero, the load condition line is
                ' omitted.
                If Index >= 0 Then bu &= "<ul><li>Load Condition Index: " & Index & "</ul>"
                bu &= "</ul>"
            Else
                ' Mirrors the English branch step for step (row, vital flag, stage, level,
                ' problem, values, index) under the same conditions, so a condition changed in one
                ' branch needs the matching change in the other to keep both outputs in step.
                bu &= "Row No " & rowNo
                If Vital = True Then
                    bu &= "  ( زا ازج تسا )"
                Else
                    bu &= "  ( می مهم  رما  زا ازج تسا )"
                End If
                bu &= ""
                If StageNo >= 0 Then
                    bu &= "<  رد  " & StageNo
                Else
                    bu &= ""
                End If
                If Not WLindex < 0 Then
                    If WLindex = 0 Then bu &= "<  ((ہححی ییاو  حتس  ا  .ا ))ہحق  ."
                    If WLindex = 1 Then bu &= "<  ((ہححی ییاو  حتس  ا  ۰۲  ہح ق  ۰۲ )    ۰ ہ  ۰۲۰ ۰۲ ۰۲  ."
                Else
                    bu &= ""
                End If

                bu &= "</ul>"
                bu &= "  .   ) ۰ ۰ ۰ ۰ ۰ تاططم ۰  لتۀ ح  ۰۰۲      ۰ ۰۰۲  ۲  ۰ ۰ ۰ۀ طملتۀ ح  . ۰۰۲ ۰ ۰  تتۀ ط    ۰۲  ۰۰=" & Description & "</ul>"
                bu &= "  .   ) ۰ ۰ ۰ ۰ ۰ ۰۰۰۰طم  ۰۲      ۰ۀ ۰۰۲۲۰ ۰         ۰ۀ  ۰ۀ عقۀ     ۰۰ۀ  =ؼم  ۰" & Value & "</ul>"
                bu &= "  .   ) ۰ ۰ ۰ ۰ ۰ ۰۰۰۰طم  ۰۲۲۰ ۰      ۰ۀ   ۰ۀ ۰   ۰ۀ عقۀ       ۰۰ۀ  ۰" & ValueRec & "</ul>"
                bu &= "  .   )    ۰۰۲۲۰ تللیمل  ۰ۀ عقۀ        ۰۰ۀ  ۰" & Recommend & "</ul>"
                If Index >= 0 Then bu &= "> ل عمن    " & Index & "</ul>"
            End If

            Return bu
        End Function
        ''' <summary>
        ''' Writes the list as one element named lsName with a fixed Type attribute and writes each
        ''' item inside it through WriteToXML. An empty list still produces the wrapper element. The
        ''' writer must be at a point where an element may start.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef w As System.Xml.XmlWriter, ByRef lss As List(Of WarningItem), ByRef lsName As String)

            w.WriteStartElement(lsName)
            w.WriteAttributeString("Type", "an Action list.")
            ' Starts at -1 and is incremented before use, so the first item gets ID 0 and the IDs
            ' follow list order.
            Dim i As Integer = -1

            For Each ms As WarningItem In lss
                i += 1
                ' The Integer counter is converted to the String that the ID parameter expects.
                ms.WriteToXML(w, i)

            Next
            w.WriteEndElement()

        End Sub
        ''' <summary>
        ''' Rebuilds lss from a node list. The list is emptied first, so the result replaces any
        ''' earlier content even when no node matches.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef ss As XmlNodeList, ByRef lss As List(Of WarningItem))
            lss.Clear()

            For Each xn As XmlNode In ss

                ' Only nodes whose LocalName is exactly "ms.Unused2" become items, each read from
                ' its own child nodes; every other node is skipped without error.
                Select Case xn.LocalName

                    Case "ms.Unused2"

                        Dim readWarning As New WarningItem
                        readWarning.ReadXML(xn.ChildNodes)
                        lss.Add(readWarning)

                End Select
            Next
        End Sub
        ''' <summary>
        ''' Writes one "al" element whose ID attribute identifies the item, then one child element
        ''' per field with an "MS." prefix. ReadXML looks fields up by these same element names, so
        ''' a name changed here must also be changed there.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String)

            w.WriteStartElement("al")
            w.WriteAttributeString("ID", ID)

            ' WriteElementString takes strings, so numeric and Boolean fields are written through
            ' implicit conversion to text; for example, True becomes "True".
            w.WriteElementString("MS.BaseID", Me.BaseID)
            w.WriteElementString("MS.Type", Me.Type)
            w.WriteElementString("MS.Name", Me.Name)
            w.WriteElementString("MS.Subject", Me.Subject)
            w.WriteElementString("MS.SubjectType", Me.SubjectType)
            w.WriteElementString("MS.AnalysisType", Me.AnalysisType)
            w.WriteElementString("MS.Description", Me.Description)
            w.WriteElementString("MS.Recommend", Me.Recommend)
            w.WriteElementString("MS.ActionDirection", Me.ActionDirection)
            w.WriteElementString("MS.MyU", Me.MyU)
            w.WriteElementString("MS.ValueRec", Me.ValueRec)
            w.WriteElementString("MS.UnitType", Me.UnitType)
            w.WriteElementString("MS.Comparison", Me.Comparison)
            w.WriteElementString("MS.ActionLauches", Me.ActionDirection)
            w.WriteElementString("MS.DSindex", Me.DSindex)
            w.WriteElementString("MS.WLindex", Me.WLindex)
            w.WriteElementString("MS.Index", Me.Index)
            w.WriteElementString("MS.StageNo", Me.StageNo)
            w.WriteElementString("MS.Value", Me.Value)
            w.WriteElementString("MS.Critical", Me.Critical)
            w.WriteElementString("MS.Vital", Me.Vital)
            w.WriteElementString("MS.IsResolved", Me.IsResolved)
            w.WriteEndElement()
        End Sub


        ''' <summary>
        ''' Fills Me from child elements by name. Element order therefore does not matter, absent
        ''' elements leave their field unchanged, and unknown names are ignored. Fields that are not
        ''' strings receive InnerText through implicit conversion, which throws if the text cannot
        ''' be converted.
        ''' </summary>
        Public Sub ReadXML(ByRef ss As XmlNodeList)
            For Each xn As XmlNode In ss

                Select Case xn.LocalName

                    Case "MS.BaseID"
                        Me.BaseID = xn.InnerText
                    Case "MS.Type"
                        Me.Type = xn.InnerText
                    Case "MS.Name"
                        Me.Name = xn.InnerText
                    Case "MS.Subject"
                        Me.Subject = xn.InnerText
                    Case "MS.SubjectType"
                        Me.SubjectType = xn.InnerText
                    Case "MS.AnalysisType"
                        Me.AnalysisType = xn.InnerText
                    Case "MS.Description"
                        Me.Description = xn.InnerText
                    Case "MS.Recommend"
                        Me.Recommend = xn.InnerText
                    Case "MS.ActionDirection"
                        Me.ActionDirection = xn.InnerText
                    Case "MS.MyU"
                        Me.MyU = xn.InnerText
                    Case "MS.ValueRec"
                        Me.ValueRec = xn.InnerText
                    Case "MS.UnitType"
                        Me.UnitType = xn.InnerText
                    Case "MS.Comparison"
                        Me.Comparison = xn.InnerText
                    Case "MS.ActionLauches"
                        Me.ActionDirection = xn.InnerText
                    Case "MS.DSindex"
                        Me.DSindex = xn.InnerText
                    Case "MS.WLindex"
                        Me.WLindex = xn.InnerText
                    Case "MS.Index"
                        Me.Index = xn.InnerText
                    Case "MS.StageNo"
                        Me.StageNo = xn.InnerText
                    Case "MS.Value"
                        Me.Value = xn.InnerText
                    Case "MS.Critical"
                        Me.Critical = xn.InnerText
                    Case "MS.Vital"
                        Me.Vital = xn.InnerText
                    Case "MS.IsResolved"
                        Me.IsResolved = xn.InnerText

                End Select

            Next


        End Sub
    End Class
End Module
