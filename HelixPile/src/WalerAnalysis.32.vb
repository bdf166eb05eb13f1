' Keeps each waler's IsActive array, one entry per stage, in step when stages are added, inserted
' or deleted, and declares the structures that hold waler beam results. HydComponent stores one
' component's lengths, range and joint settings and moves them through three forms: a copy made by
' clone, one XML element per component, and a separator-delimited text line whose optional fields
' depend on a version number. Its getDescription and getTypeAtStartEnd turn the kind constant and
' the isReverse and useTransition flags into display text and an end code. DtmHelper builds a
' terrain model from its lite form and samples elevation at a point. WalerFixity swaps scalar
' fields between two entries.
Imports System.Xml

Partial Module WalerAnalysis
    Partial Class Waler
        ''' <summary>
        ''' Result arrays for one stage, plus scalar maxima and integer indices stored beside them.
        ''' Only the declaration is here, so array lengths and how the maxima relate to the arrays
        ''' are set by the code that fills it.
        ''' </summary>
        Public Structure WalerBeamStageResults
            Public WeightI() As Double
            Public WeightJ() As Double
            Public QL() As Double
            Public MI() As Double
            Public MJ() As Double
            Public VI() As Double
            Public VJ() As Double
            Public CoefficientA() As Double
            Public CoefficientB() As Double
            Public PI() As Double
            Public PJ() As Double
            Public DYI() As Double
            Public DYJ() As Double
            Public McapL() As Double
            Public McapR() As Double
            Public VcapL() As Double
            Public VcapR() As Double
            Public StressCheck() As Double
            Public StressCheckM() As Double
            Public StressCheckV() As Double
            Public MyXML() As FormulaFormatting.FractionBuilder
            Public Lux() As Double
            Public Luy() As Double
            Public Lub() As Double
            Public FS() As Double
            Public DYmax As Double
            Public ImaxDY As Integer
            Public Mmax As Double
            Public ImaxM As Integer
            Public Vmax As Double
            Public ImaxV As Integer
            Public Pmax As Double
            Public Wmax As Double
            Public QLmax As Double
            Public StressCheckMax As Double
            Public StressCheckMaxM As Double
            Public StressCheckMaxV As Double
            Public iSTRmaxM As Integer
            Public iSTRmaxV As Integer
        End Structure
        ''' <summary>
        ''' Applies the same insertion to every waler in the list, so all their IsActive arrays get
        ''' the same new entry and the same final size.
        ''' </summary>
        Public Shared Sub InsertStage(ByRef stage As Integer, ByRef lastStage As Integer, ByRef walers As List(Of Waler))
            For Each item In walers
                item.InsertStage(stage, lastStage)
            Next
        End Sub
        ''' <summary>
        ''' Appends one entry that copies the current last flag, then resizes so the upper bound
        ''' equals lastStage. Example: with indices 0..2 and lastStage 5, index 3 copies index 2,
        ''' then indices 4 and 5 copy index 3. With lastStage 1, the array is cut back to indices
        ''' 0..1.
        ''' </summary>
        Public Sub AddStage(ByRef lastStage As Integer)
            Dim upper As Integer = IsActive.GetUpperBound(0)
            ReDim Preserve IsActive(upper + 1)
            IsActive(upper + 1) = IsActive(upper)
            upper = IsActive.GetUpperBound(0)
            ' The bound is reread after the append, so any extra entries copy the newly appended
            ' flag.
            If lastStage > upper Then

                ReDim Preserve IsActive(lastStage)
                For i = upper + 1 To lastStage
                    IsActive(i) = IsActive(upper)
                Next
            ElseIf lastStage < upper Then
                ReDim Preserve IsActive(lastStage)
            End If
        End Sub
        Public Sub DeleteStage(ByRef stage As Integer)
            ' A stage index past the end leaves the array unchanged instead of removing anything.
            If stage > IsActive.GetUpperBound(0) Then Return
            Array_RemoveItem(IsActive, stage)
        End Sub
        ''' <summary>
        ''' Unlike AddStage, the new entry goes at the stage position and is seeded from the flag
        ''' already there. When stage is past the end, nothing is inserted and only the resize to
        ''' lastStage happens. The resize then pads with the last flag or truncates, just as
        ''' AddStage does.
        ''' </summary>
        Public Sub InsertStage(ByRef stage As Integer, ByRef lastStage As Integer)
            Dim upper As Integer = IsActive.GetUpperBound(0)
            If stage <= upper Then Array_InsertPoint(IsActive, IsActive(stage), stage)

            upper = IsActive.GetUpperBound(0)
            If lastStage > upper Then
                ReDim Preserve IsActive(lastStage)
                For i = upper + 1 To lastStage
                    IsActive(i) = IsActive(upper)
                Next
            ElseIf lastStage < upper Then
                ReDim Preserve IsActive(lastStage)
            End If
        End Sub
        ''' <summary>
        ''' Holds node coordinates, span lengths, one stage-result record per RES entry, and overall
        ''' maxima kept apart from the per-stage maxima.
        ''' </summary>
        Public Structure AnalysisData
            Public CoordX() As Double
            Public CoordY() As Double
            Public SpanLength() As Double
            Public RES() As WalerBeamStageResults
            Public MMax As Double
            Public Vmax As Double
            Public Pmax As Double
            Public Wmax As Double
            Public QLmax As Double
            Public iSTRmax As Integer
            Public StressCheckMax As Double
            Public StressCheckMaxM As Double
            Public StressCheckMaxV As Double
        End Structure
    End Class
    Class HydSegment
        Public Type As Integer
        Public LeftLength As Double
        Public RightLength As Double
        ''' <summary>
        ''' Each segment creates its own start and end Node objects, so segments never share node
        ''' instances.
        ''' </summary>
        Public NodeStart As New NodeTools.Node(False)
        Public NodeEnd As New NodeTools.Node(False)
        Public JointStart_Free As Boolean
        Public JointEnd_Free As Boolean

    End Class
    Class HydComponent
        Public Type As Integer
        ''' <summary>
        ''' The kind constants are the values getDescription and getTypeAtStartEnd compare Type
        ''' against. Type itself is a plain Integer, so any other value falls through their Select
        ''' blocks.
        ''' </summary>
        Public Const KindStandard As Integer = 0
        Public Const KindSloped As Integer = 1
        Public Length As Double
        Public LengthOut As Double
        Public LengthTrans As Double
        Public Const KindTransition As Integer = 4
        Public isReverse As Boolean = False
        Public useTransition As Boolean = False
        Public rangeMin As Double
        Public rangeMax As Double
        Public Const KindOpen As Integer = 99
        Public JointEnd_Free As Boolean
        Public JointStart_Free As Boolean

        Public JointTypeStart As Integer
        Public JointTypeEnd As Integer
        ''' <summary>
        ''' Copies all twelve instance fields by value, so changing the copy leaves the source
        ''' unchanged.
        ''' </summary>
        Public Function clone() As HydComponent
            Dim copy As New HydComponent
            copy.Type = Type
            copy.Length = Length
            copy.LengthOut = LengthOut
            copy.LengthTrans = LengthTrans
            copy.isReverse = isReverse
            copy.useTransition = useTransition
            copy.rangeMin = rangeMin
            copy.rangeMax = rangeMax
            copy.JointEnd_Free = JointEnd_Free
            copy.JointStart_Free = JointStart_Free
            copy.JointTypeEnd = JointTypeEnd
            copy.JointTypeStart = JointTypeStart
            Return copy
        End Function
        ''' <summary>
        ''' Writes a wrapper element carrying the id attribute, with one child element per
        ''' component. The index starts at -1 and is incremented before use, so the children are
        ''' numbered 0, 1, 2 and so on. Each number is converted implicitly to the String ID that
        ''' WriteToXML expects.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef writer As XmlWriter, ByRef elementName As String, ByRef id As String, ByRef items As List(Of HydComponent))
            writer.WriteStartElement(elementName)
            writer.WriteAttributeString(TextDecoder.Decode("", 58115), id)
            Dim index As Integer = -1
            For Each item In items
                index += 1
                item.WriteToXML(writer, TextDecoder.Decode("", 58540), index)
            Next
            writer.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Clears the target list first, so it ends up holding only what the node list yields. Each
        ''' node's children are parsed into a fresh component.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef nodes As XmlNodeList, ByRef items As List(Of HydComponent))
            items.Clear()
            For Each node As XmlNode In nodes
                If node.LocalName = node.LocalName Then
                    Dim item As New HydComponent
                    item.ReadXML(node.ChildNodes)
                    items.Add(item)
                End If
            Next
        End Sub
        ''' <summary>
        ''' The Double, Boolean and Integer fields are passed to WriteElementString through Visual
        ''' Basic's implicit conversion to String. ReadXML converts the text back the same way.
        ''' </summary>
        Public Sub WriteToXML(ByRef wn As XmlWriter, ByRef GENNAME As String, ByRef ID As String)
            wn.WriteStartElement(GENNAME)
            wn.WriteAttributeString(TextDecoder.Decode("", 61712), ID)
            wn.WriteElementString(TextDecoder.Decode("", 60944), Type)
            wn.WriteElementString(TextDecoder.Decode("", 62452), Length)
            wn.WriteElementString(TextDecoder.Decode("", 62193), LengthOut)
            wn.WriteElementString(TextDecoder.Decode("", 58083), LengthTrans)
            wn.WriteElementString(TextDecoder.Decode("", 58274), isReverse)
            wn.WriteElementString(TextDecoder.Decode("", 63535), useTransition)
            wn.WriteElementString(TextDecoder.Decode("", 60101), rangeMin)
            wn.WriteElementString(TextDecoder.Decode("", 60954), rangeMax)
            wn.WriteElementString(TextDecoder.Decode("", 60184), JointEnd_Free)
            wn.WriteElementString(TextDecoder.Decode("", 63439), JointStart_Free)

            wn.WriteElementString(TextDecoder.Decode("", 59706), JointTypeStart)
            wn.WriteElementString(TextDecoder.Decode("", 60346), JointTypeEnd)
            wn.WriteEndElement()

        End Sub
        ''' <summary>
        ''' Each child element is matched by name. Unmatched names are skipped, and any field
        ''' without an element keeps the value it already had, which is the field default for the
        ''' new instance that ReadXMLlist creates.
        ''' </summary>
        Public Sub ReadXML(ByRef nodes As XmlNodeList)
            Dim node As XmlNode
            For Each node In nodes
                Select Case node.LocalName
                    Case TextDecoder.Decode("", 58632) : Type = node.InnerText
                    Case TextDecoder.Decode("", 58119) : Length = node.InnerText
                    Case TextDecoder.Decode("", 58410) : LengthOut = node.InnerText
                    Case TextDecoder.Decode("", 62198) : LengthTrans = node.InnerText
                    Case TextDecoder.Decode("", 57639) : isReverse = node.InnerText
                    Case TextDecoder.Decode("", 57820) : useTransition = node.InnerText
                    Case TextDecoder.Decode("", 63276) : rangeMin = node.InnerText
                    Case TextDecoder.Decode("", 58334) : rangeMax = node.InnerText
                    Case TextDecoder.Decode("", 60337) : JointEnd_Free = node.InnerText
                    Case TextDecoder.Decode("", 60669) : JointStart_Free = node.InnerText
                    Case TextDecoder.Decode("", 60694) : JointTypeStart = node.InnerText
                    Case TextDecoder.Decode("", 61012) : JointTypeEnd = node.InnerText


                End Select
            Next

        End Sub

        ''' <summary>
        ''' Field order here must match FromString exactly. The joint-free pair is written only when
        ''' version reaches the first threshold, and the joint-type pair only when it reaches the
        ''' second. rangeMax always comes last, followed by a terminator instead of the separator.
        ''' </summary>
        Public Function ToString(ByRef version As Double, ByRef separator As String) As String

            Dim text As String = Type & separator & Length & separator & LengthOut & separator & LengthTrans & separator & isReverse & separator & useTransition & separator & rangeMin & separator
            If version >= BinaryResources.GetDouble(435) Then
                text &= JointEnd_Free & separator & JointStart_Free & separator
            End If
            If version >= BinaryResources.GetDouble(436) Then
                text &= JointTypeStart & separator & JointTypeEnd & separator
            End If
            text &= rangeMax & TextDecoder.Decode("", 59152)
            Return text
        End Function
        ''' <summary>
        ''' Reads fields in the same order ToString writes them, gated by the same two version
        ''' thresholds. When a gate is not reached, the skipped fields are reset to False or 0
        ''' rather than left unchanged.
        ''' </summary>
        Public Sub FromString(ByRef position As Integer, ByRef text As String, ByRef separator As String, ByRef version As Double)
            Type = UnitConversions.GetTextToCharNew(text, position, separator)
            Length = UnitConversions.GetTextToCharNew(text, position, separator)
            LengthOut = UnitConversions.GetTextToCharNew(text, position, separator)
            LengthTrans = UnitConversions.GetTextToCharNew(text, position, separator)
            isReverse = UnitConversions.GetTextToCharNew(text, position, separator)
            useTransition = UnitConversions.GetTextToCharNew(text, position, separator)
            rangeMin = UnitConversions.GetTextToCharNew(text, position, separator)
            If version >= BinaryResources.GetDouble(435) Then
                JointEnd_Free = UnitConversions.GetTextToCharNew(text, position, separator)
                JointStart_Free = UnitConversions.GetTextToCharNew(text, position, separator)
            Else
                JointEnd_Free = False
                JointStart_Free = False
            End If
            If version >= BinaryResources.GetDouble(436) Then
                JointTypeStart = UnitConversions.GetTextToCharNew(text, position, separator)
                JointTypeEnd = UnitConversions.GetTextToCharNew(text, position, separator)
            Else
                JointTypeEnd = 0
                JointTypeStart = 0
            End If
            ' rangeMax is read up to a carriage return instead of the separator, matching its
            ' place as the final field before the line terminator.
            rangeMax = UnitConversions.GetTextToCharNew(text, position, ChrW(13))

        End Sub

        ''' <summary>
        ''' Standard and sloped kinds format the Length into text, and the sloped text depends on
        ''' isReverse. The transition kind returns fixed text. Any other Type, including KindOpen,
        ''' returns Nothing.
        ''' </summary>
        Public Function getDescription() As String
            Select Case Type
                Case HydComponent.KindStandard : Return String.Format(TextDecoder.Decode("", 58958), Length)
                Case HydComponent.KindSloped
                    If isReverse Then Return String.Format(TextDecoder.Decode("", 60619), Length) Else Return String.Format(TextDecoder.Decode("", 63661), Length)
                Case HydComponent.KindTransition : Return TextDecoder.Decode("", 62995)
            End Select
            Return Nothing
        End Function
        ''' <summary>
        ''' Side 0 is the start and side 1 the end. Standard gives 0 at both ends. For a sloped
        ''' component, code 2 sits at the start when not reversed and at the end when reversed. The
        ''' opposite end gives 3 if useTransition is set, otherwise 1. Example: sloped, isReverse
        ''' True, useTransition False gives 1 for side 0 and 2 for side 1. Any other Type or side
        ''' returns -1.
        ''' </summary>
        Public Function getTypeAtStartEnd(ByVal side As Integer) As Integer
            Dim result As Integer = -1


            Select Case side
                Case 0
                    Select Case Type
                        Case HydComponent.KindStandard : Return 0
                        Case HydComponent.KindSloped
                            If isReverse Then
                                If useTransition Then Return 3 Else Return 1

                            Else
                                Return 2
                            End If
                    End Select
                Case 1
                    Select Case Type
                        Case HydComponent.KindStandard : Return 0
                        Case HydComponent.KindSloped
                            If isReverse Then
                                Return 2
                            Else
                                If useTransition Then Return 3 Else Return 1
                            End If
                    End Select
            End Select
            Return result
        End Function
    End Class

    Class DtmHelper

        Public Shared Function GetDtmFromDtmLite(ByRef lite As ObbeNiaMark2.Dtm.sDtmLite) As ObbeNiaMark2.Dtm.sDtm
            Dim dtm As New ObbeNiaMark2.Dtm.sDtm

            dtm.importFromDTMlite(lite)
            Return dtm
        End Function


        ''' <summary>
        ''' Returns -9999 with found False when no triangle is found within the model's search
        ''' range. Otherwise it interpolates in the first triangle returned.
        ''' </summary>
        Public Shared Function GetElevationFromDtmAtPoint(ByVal x As Double, ByVal y As Double, ByRef dtm As ObbeNiaMark2.Dtm.sDtm, ByRef found As Boolean) As Double
            Dim elevation As Double = -9999
            found = False
            Dim vertex As New ObbeNiaMark2.Dtm.sDtmVertexL
            vertex.x = x
            vertex.y = y
            Dim TmpTriLIST = dtm.FindTriangleContainingPointInRange(vertex, True, dtm.VertexSearchRange)


            If TmpTriLIST.Count > 0 Then
                elevation = dtm.InterpolatePointElevationInTriangle(x, y, TmpTriLIST(0).id)
                found = True
            End If
            Return elevation
        End Function
    End Class

    Partial Class WalerFixity
        Public GroupId As Integer
        Public MemberIndex As Integer = -1
        Public Length3 As Double
        Public Rank As Integer
        Public EndSide As Integer
        Public Children As New List(Of Integer)
        ''' <summary>
        ''' Swaps five scalar fields with the other entry. Children is not swapped, so each object
        ''' keeps its own list.
        ''' </summary>
        Public Sub SwapValuesWith(ByRef other As WalerFixity)

            SwapValues(other.Length3, Me.Length3)
            SwapValues(other.Rank, Me.Rank)
            SwapValues(other.EndSide, Me.EndSide)
            SwapValues(other.MemberIndex, Me.MemberIndex)
            SwapValues(other.GroupId, Me.GroupId)
        End Sub
    End Class


End Module
