Imports System.ComponentModel
Imports System.Math
Imports System.Runtime.CompilerServices
Imports MathNet.Numerics

Partial Module SegmentalJointTools

    Partial Public Class Panel2

        Public Name As String
        ''' <summary>
        ''' Identifier that ReturnFromTag, ReturnIndexFromTag and the segments' joint links look up.
        ''' The constructor sets it from the shared counter only when asked to. Otherwise it stays
        ''' Nothing until it is assigned or read from XML.
        ''' </summary>
        Public TAG As String
        Public Category As Integer
        ''' <summary>
        ''' The other Category codes (0 to 2 and 4) are declared with the remaining constants of the
        ''' class, so 3 here completes the set.
        ''' </summary>
        Public Const CategoryHoneyComb = 3
        Public width As Double
        Public Thickness As Double
        Public LarcStartOut As Double
        Public LarcEndOut As Double
        Public LarcStartIn As Double
        Public LarcEndIn As Double

        ''' <summary>
        ''' Selects the formula GetOuterRadius uses. 0 and 1 are RadiusFixed and RadiusVariable. 2
        ''' is RadiusOther, which GetOuterRadius matches by its literal value.
        ''' </summary>
        Public RADIUS_TYPE As Integer
        Public Const RadiusOther = 2
        Public BaseRadius As Double
        Public Shape As Integer
        Public Const ShapeStraight = 0
        Public Const ShapeCurved = 1
        Public Const ShapeTapered = 2
        Public Const ShapeOther = 3
        ''' <summary>
        ''' Decides whether FindMatchingSectionForTapers compares taperAngleLeft/Right or
        ''' taperOffsetLeft/Right.
        ''' </summary>
        Public TAPER_DEFINITION As Integer = 0
        Public Const TaperByAngle = 0
        Public Const TaperByOffset = 1
        Public taperAngleLeft As Double
        Public taperAngleRight As Double
        Public taperOffsetLeft As Double
        Public taperOffsetRight As Double
        Public GroupId As Integer
        Public Const CenterNone = 0
        Public Const CenterStart = 1
        Public Const CenterEnd = 2
        Public CenterOffsetFromStart As Double
        Public taperLongStart As Double
        Public taperLongEnd As Double
        Public taperVerticalStart As Double
        Public taperVerticalEnd As Double
        ''' <summary>
        ''' Angle the section spans, in degrees. GetWeight converts it to radians for the sector
        ''' area, and FindMatchingSectionForTapers compares it by exact equality.
        ''' </summary>
        Public THETA_DEG As Double
        Public HoneyCombOffset As Double
        Public TAG_JOINT_LEFT As String
        Public TAG_JOINT_RIGHT As String
        Public RADIAL_SLANT_TYPE As Integer = 0
        Public Const SlantNone = 0
        Public Const SlantFixed = 1
        Public Const SlantVariable = 2
        Public Weight As Double = 0.9
        Public Height As Double
        Public ConcMatIndex As Integer = 0
        ''' <summary>
        ''' Shared by every Panel2 and restored by ReadXMLlist from a "uid" node. Starting at -1
        ''' makes the first tag "0".
        ''' </summary>
        Public Shared TagCounter As Integer = -1
        ''' <summary>
        ''' Passing True consumes the next tag number. False leaves TAG unset and the counter
        ''' untouched.
        ''' </summary>
        Sub New(Optional ByVal GetNextTag As Boolean = False)
            If GetNextTag = True Then TAG = Panel2.GetNextTag
        End Sub
        ''' <summary>
        ''' Pre-increments the shared counter and returns it as text. For example, -1 becomes 0 and
        ''' "0" is returned; the next call returns "1".
        ''' </summary>
        Shared Function GetNextTag() As String
            Panel2.TagCounter += 1
            Return "" & CStr(Panel2.TagCounter)
        End Function
        ''' <summary>
        ''' Builds a new instance without drawing a tag, then copies the fields one by one. With
        ''' KeepTAG False the copy's TAG stays Nothing rather than getting a fresh value, so the
        ''' caller must assign one before tag lookups can find the copy.
        ''' </summary>
        Function Clone(Optional KeepTAG As Boolean = True) As Panel2
            Dim D = New Panel2(CBool(0))
            D.HoneyCombOffset = HoneyCombOffset
            D.LarcEndIn = LarcEndIn
            D.LarcEndOut = LarcEndOut
            D.LarcStartOut = LarcStartOut
            D.LarcStartIn = LarcStartIn
            D.RADIAL_SLANT_TYPE = RADIAL_SLANT_TYPE
            D.RADIUS_TYPE = RADIUS_TYPE
            D.Height = Height
            D.Weight = Weight
            D.Shape = Shape
            D.CenterOffsetFromStart = CenterOffsetFromStart
            D.Thickness = Thickness
            D.BaseRadius = BaseRadius
            D.Name = Name
            If KeepTAG = True Then D.TAG = TAG
            D.taperAngleLeft = taperAngleLeft
            D.taperAngleRight = taperAngleRight
            D.taperLongEnd = taperLongEnd
            D.taperLongStart = taperLongStart
            D.taperOffsetLeft = taperOffsetLeft
            D.taperOffsetRight = taperOffsetRight
            D.taperVerticalEnd = taperVerticalEnd
            D.taperVerticalStart = taperVerticalStart
            D.TAG_JOINT_LEFT = TAG_JOINT_LEFT
            D.TAG_JOINT_RIGHT = TAG_JOINT_RIGHT
            D.TAPER_DEFINITION = TAPER_DEFINITION
            D.THETA_DEG = THETA_DEG
            D.width = width
            D.GroupId = GroupId
            D.ConcMatIndex = ConcMatIndex
            Return D
        End Function
        ''' <summary>
        ''' Scales the stored lengths in place: BaseRadius by U.L and the section dimensions by U.D,
        ''' while angles and integer codes are left as they are. Calling it twice scales twice. With
        ''' DoRound, each value is then rounded to U.i decimal places.
        ''' </summary>
        Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            HoneyCombOffset = HoneyCombOffset * U.D
            LarcEndIn = LarcEndIn * U.D
            LarcEndOut = LarcEndOut * U.D
            LarcStartOut = LarcStartOut * U.D
            LarcStartIn = LarcStartIn * U.D
            Height = Height * U.D
            CenterOffsetFromStart = CenterOffsetFromStart * U.D
            Thickness = Thickness * U.D
            BaseRadius = BaseRadius * U.L
            taperLongEnd = taperLongEnd * U.D
            taperLongStart = taperLongStart * U.D
            taperOffsetLeft = taperOffsetLeft * U.D
            taperOffsetRight = taperOffsetRight * U.D
            taperVerticalEnd = taperVerticalEnd * U.D
            taperVerticalStart = taperVerticalStart * U.D
            If DoRound = True Then
                HoneyCombOffset = Math.Round(HoneyCombOffset, U.i)
                LarcEndIn = Math.Round(LarcEndIn, U.i)
                LarcEndOut = Math.Round(LarcEndOut, U.i)
                LarcStartOut = Math.Round(LarcStartOut, U.i)
                LarcStartIn = Math.Round(LarcStartIn, U.i)
                Height = Math.Round(Height, U.i)
                CenterOffsetFromStart = Math.Round(CenterOffsetFromStart, U.i)
                Thickness = Math.Round(Thickness, U.i)
                BaseRadius = Math.Round(BaseRadius, U.i)
                taperLongEnd = Math.Round(taperLongEnd, U.i)
                taperLongStart = Math.Round(taperLongStart, U.i)
                taperOffsetLeft = Math.Round(taperOffsetLeft, U.i)
                taperOffsetRight = Math.Round(taperOffsetRight, U.i)
                taperVerticalEnd = Math.Round(taperVerticalEnd, U.i)
                taperVerticalStart = Math.Round(taperVerticalStart, U.i)
                width = Math.Round(width, U.i)
            End If
        End Sub


        ''' <summary>
        ''' Writes the list inside one wrapper element. The shared tag counter comes first, so
        ''' reading it back can continue numbering. Each panel follows through WriteToXML, with its
        ''' zero-based position as its ID.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef w As System.Xml.XmlWriter, ByRef SegListe As List(Of Panel2), ByRef INSTRUCTION As String, Optional ByRef GENNAME As String = "SegmentalLiningList")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("", INSTRUCTION)
            w.WriteElementString("", CStr(Panel2.TagCounter))
            Dim i As Integer = -1
            For Each item In SegListe
                i += 1
                item.WriteToXML(w, i, "")
            Next
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Reads a flat node list. A "uid" node restores the shared tag counter, each "Seg" node
        ''' becomes a new panel appended to SegList, and any other node is ignored.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef xmlNodlist As System.Xml.XmlNodeList, ByRef SegList As List(Of Panel2))
            For Each Node In xmlNodlist
                Dim nam As String = Node.LocalName
                Select Case nam
                    Case "uid"
                        Panel2.TagCounter = CInt(Node.InnerText)
                End Select

                If nam <> "Seg" Then Continue For
                ' Built with True, so the counter advances once per segment before ReadXML
                ' overwrites TAG with any stored value. If "uid" comes first, the restored counter
                ' ends up raised by the number of segments read.
                Dim s = New Panel2(CBool(1))
                s.ReadXML(Node.ChildNodes)
                SegList.Add(s)
            Next
        End Sub
        ''' <summary>
        ''' Emits the fields as child elements in a fixed order. Numeric values go through CStr, so
        ''' they take the current culture's number format.
        ''' </summary>
        Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "SegmentalLining")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("", ID)
            w.WriteElementString("", Name)
            w.WriteElementString("", CStr(Category))
            w.WriteElementString("", CStr(HoneyCombOffset))
            w.WriteElementString("", CStr(LarcEndIn))
            w.WriteElementString("", CStr(LarcEndOut))
            w.WriteElementString("", CStr(LarcStartOut))
            w.WriteElementString("", CStr(LarcStartIn))
            w.WriteElementString("", CStr(RADIAL_SLANT_TYPE))
            w.WriteElementString("", CStr(RADIUS_TYPE))
            w.WriteElementString("", CStr(Shape))
            w.WriteElementString("", CStr(Thickness))
            w.WriteElementString("", TAG)
            w.WriteElementString("", CStr(taperAngleLeft))
            w.WriteElementString("", CStr(taperAngleRight))
            w.WriteElementString("", CStr(taperLongEnd))
            w.WriteElementString("", CStr(taperLongStart))
            w.WriteElementString("", CStr(taperOffsetLeft))
            w.WriteElementString("", CStr(taperOffsetRight))
            w.WriteElementString("", CStr(taperVerticalEnd))
            w.WriteElementString("", CStr(taperVerticalStart))
            w.WriteElementString("", TAG_JOINT_LEFT)
            w.WriteElementString("", TAG_JOINT_RIGHT)
            w.WriteElementString("", CStr(TAPER_DEFINITION))
            w.WriteElementString("", CStr(THETA_DEG))
            w.WriteElementString("", CStr(width))
            w.WriteElementString("", CStr(CenterOffsetFromStart))
            w.WriteElementString("", CStr(BaseRadius))
            w.WriteElementString("", CStr(ConcMatIndex))
            w.WriteEndElement()
        End Sub


    End Class

End Module
