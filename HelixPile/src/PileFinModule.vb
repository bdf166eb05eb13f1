' Holds two cooperating data classes for fins attached to a pile. PileFinConfiguration stores one
' fin's dimensions, profile and section type. PileFinArrangement places a configuration along the
' pile by offset, angle and anchoring, and refers to it only through its TAG string. Tags come
' from a shared counter, and ReturnIndexFromTag resolves an arrangement's ConfigTag back to an
' entry of CountryLookup.Project3D.PileFinConfigs, so tags must survive Clone and the XML round
' trip unchanged. Each class serialises through paired WriteToXML/ReadXML and list-level
' WriteListXML/ReadListXML methods whose element names must match, and the configuration class
' also computes perimeters, lengths and the outline points used for drawing.
Imports System.Xml

'********************************************************************************************
'부속 구조물 정의 클래스
'********************************************************************************************
Friend Module PileFinModule


    ''' <summary>
    '''     부속 구조물(Pile-Fin) 치수 정의 클래스
    ''' </summary>
    ''' <remarks></remarks>
    Public Class PileFinConfiguration

#Region "Properties"

        ''' <summary>
        ''' 부속 구조물의 명칭
        ''' </summary>
        ''' <remarks></remarks>
        Public NAME As String

        ''' <summary>
        ''' 부속 구조물의 고유ID TAG가 부여됨
        ''' </summary>
        ''' <remarks></remarks>
        Public TAG As String

        ''' <summary>
        '''     부속구조물 단위개체를 구성하는 파일알제의수
        '''     (부속구조물의 평면 형태는 N파일 알대칭축을 기준으로 설정된다)
        ''' </summary>
        ''' <remarks></remarks>
        Public NPLATES As Integer

        ''' <summary>
        '''     부속 구조물 단면 형상의 종류를 나타내는 변수
        ''' </summary>
        ''' <remarks></remarks>
        Public PROFILE_TYPE As Integer

        ''' <summary>
        '''     부속구조물 단면 형상의 선택
        ''' </summary>
        ''' <remarks></remarks>
        Public Const ProfileTypeLinear As Integer = 0
        ''' <summary>
        ''' Values stored in PROFILE_TYPE; every Select Case on PROFILE_TYPE below handles only
        ''' these two, so any other value makes those methods fall through to their defaults or
        ''' return nothing useful.
        ''' </summary>
        Public Const ProfileTypePointed As Integer = 1

        ''' <summary>
        '''     (직사각형 단면일경우) 부속 구조물의 전단길이
        '''     (원호형 단면일 경우) 부속구조물의 코드길이
        ''' </summary>
        ''' <remarks></remarks>
        Public WebThickness As Double

        ''' <summary>
        '''     (직사각형 단면일경우) 부속 구조물의 경간길이
        ''' </summary>
        ''' <remarks></remarks>
        Public Length As Double

        ''' <summary>
        '''     (직사각형 단면일경우) 부속 구조물의 폭
        ''' </summary>
        ''' <remarks></remarks>
        Public Diameter As Double

        ''' <summary>
        '''     2017.10.22 추가
        '''     부속 구조물의 단면 형태
        ''' </summary>
        ''' <remarks></remarks>
        Public SECTION_TYPE As Integer

        ''' <summary>
        '''     2017.10.22 추가
        '''     단면의 형태에 따른 파일단면과의 기하학적 관계에 따른 분류
        '''     솔리드지느러미
        '''     플랜지지느러미
        ''' </summary>
        ''' <remarks></remarks>
        Public Const SectionTypePlate As Integer = 0
        ''' <summary>
        ''' Values stored in SECTION_TYPE; the perimeter methods only add a fin term for these two,
        ''' so any other value leaves just the base term (or the Double default 0 where Result is
        ''' not preset).
        ''' </summary>
        Public Const SectionTypeFlanged As Integer = 1

        ''' <summary>
        '''     2017.10.22 추가
        '''     플렌지가 존재하는 경우 반지름 방향으로 플랜지가 차지능길이
        ''' </summary>
        ''' <remarks></remarks>
        Public FlangeWidth As Double

        ''' <summary>
        '''     (사용자정의 단면일 경우) 폭방향 면적
        ''' </summary>
        ''' <remarks></remarks>
        Public ProfilePoints As List(Of SlabReinforcement.SlabPoint)

#End Region

#Region "Methods"

        ''' <summary>
        ''' A new instance starts as a plate section with the linear profile, NPLATES from
        ''' GetInt(3), FlangeWidth from GetDouble(8) and an empty (not Nothing) ProfilePoints list,
        ''' so ReadXML and ModifyUnits can iterate it right away.
        ''' </summary>
        Public Sub New(Optional AddTag As Boolean = False)
            NPLATES = BinaryResources.GetInt(3)
            PROFILE_TYPE = ProfileTypeLinear
            SECTION_TYPE = SectionTypePlate
            FlangeWidth = BinaryResources.GetDouble(8)

            ProfilePoints = New List(Of SlabReinforcement.SlabPoint)

            ' Only when AddTag is True does the shared counter advance; instances made for cloning
            ' or XML reading pass False so they do not consume tags they will overwrite.
            If AddTag Then TAG = GetNextTag()

        End Sub

        ''' <summary>
        '''     고유 태그 생성
        ''' </summary>
        ''' <remarks></remarks>
        Public Shared TagCounter As Integer = -1
        ''' <summary>
        ''' TagCounter is Shared, so every configuration in the process draws from one sequence;
        ''' because it starts at -1 and is incremented before use, the first tag issued is "0", the
        ''' next "1", and so on.
        ''' </summary>
        Public Shared Function GetNextTag() As String

            TagCounter += 1
            ' Concatenating with an empty string turns the integer into its decimal text, which is
            ' the form compared by ReturnIndexFromTag.
            Return "" & TagCounter

        End Function

        ''' <summary>
        '''     리스트의 복제
        ''' </summary>
        ''' <param name="Lst"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function CloneList(ByRef Lst As List(Of PileFinConfiguration)) _
            As List(Of PileFinConfiguration)

            ' Builds an independent copy of every item with its tag kept (Clone(True)), so
            ' PileFinArrangement.ConfigTag values that point at the originals still resolve
            ' against the copies.
            Dim Result As New List(Of PileFinConfiguration)

            For Each itm In Lst
                Result.Add(itm.Clone(True))
            Next

            Return Result

        End Function

        ''' <summary>
        '''     인스턴스 횡단면 자료구조의 복제
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Clone(Optional AddTag As Boolean = True) As PileFinConfiguration

            ' Passing False keeps the constructor from drawing a fresh tag; the result's TAG stays
            ' Nothing unless AddTag asks for the source tag to be copied.
            Dim Result As New PileFinConfiguration(False)

            Result.NAME = NAME
            If AddTag Then
                Result.TAG = TAG
            End If
            Result.NPLATES = NPLATES
            Result.PROFILE_TYPE = PROFILE_TYPE
            Result.WebThickness = WebThickness
            Result.Length = Length
            Result.Diameter = Diameter
            Result.FlangeWidth = FlangeWidth
            Result.SECTION_TYPE = SECTION_TYPE
            ' ProfilePoints is copied through SlabPoint.CloneList rather than assigned, so the
            ' clone gets its own list object instead of sharing the source's.
            Result.ProfilePoints = SlabReinforcement.SlabPoint.CloneList(ProfilePoints)

            Return Result

        End Function

        ''' <summary>
        '''     리스트 데이터구조를 XML파일로 출력
        ''' </summary>
        ''' <remarks></remarks>
        Public Shared Sub WriteListXML(ByRef w As XmlWriter, ByRef Lst As List(Of PileFinConfiguration),
                                       ByRef ID As String, Optional GENNAME As String = "PileFinConfigurationList")

            ' The ID is given as the namespace argument of WriteStartElement and also written as
            ' an ID attribute; ReadListXML matches children by LocalName, so the namespace does
            ' not affect reading.
            w.WriteStartElement(GENNAME, ID)
            w.WriteAttributeString("ID", ID)
            ' The current value of the shared tag counter is saved with the list so ReadListXML
            ' can restore it and later tags continue after the saved ones.
            w.WriteElementString("iTAG", TagCounter)
            Dim iUpperID As Integer = -1

            ' A Nothing list still writes the wrapper element and the counter, giving an empty but
            ' readable list on load.
            If Not (Lst Is Nothing) Then
                For Each itm As PileFinConfiguration In Lst
                    ' Items get positional IDs 0, 1, 2 … in list order; the integer is converted
                    ' implicitly to the String parameter of WriteToXML.
                    iUpperID += 1
                    itm.WriteToXML(w, iUpperID)
                Next
            End If

            w.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Reads the children of a list element written by WriteListXML, replacing whatever lst
        ''' referred to with a new list.
        ''' </summary>
        Public Shared Sub ReadListXML(ByRef Nodes As XmlNodeList, ByRef lst As List(Of PileFinConfiguration))

            lst = New List(Of PileFinConfiguration)

            For Each CHILDNODE As XmlNode In Nodes

                Select Case CHILDNODE.LocalName
                    Case "iTAG"
                        ' Restores the shared tag counter; the text is converted implicitly to
                        ' Integer, so non-numeric content throws an InvalidCastException.
                        TagCounter = CHILDNODE.InnerText
                    Case Else
                        ' Every child that is not iTAG is treated as a configuration regardless of
                        ' its element name, read into an instance built without a new tag so the
                        ' tag read from XML is kept.
                        Dim NEW_INST As New PileFinConfiguration(False)
                        NEW_INST.ReadXML(CHILDNODE.ChildNodes)
                        lst.Add(NEW_INST)
                End Select

            Next

        End Sub

        ''' <summary>
        '''     개체 데이터의 출력
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String, Optional GENNAME As String = "PileFinConfiguration")

            ' Writes one configuration; the short element names t, L, D and Bf must stay identical
            ' to the Case labels in ReadXML or those fields will not load.
            w.WriteStartElement(GENNAME, ID)
            w.WriteAttributeString("ID", ID)

            w.WriteElementString("NAME", NAME)
            w.WriteElementString("TAG", TAG)
            w.WriteElementString("NPLATES", NPLATES)
            w.WriteElementString("PROFILE_TYPE", PROFILE_TYPE)
            w.WriteElementString("t", WebThickness)
            w.WriteElementString("L", Length)
            w.WriteElementString("D", Diameter)
            w.WriteElementString("Bf", FlangeWidth)
            w.WriteElementString("SECTION_TYPE", SECTION_TYPE)

            '2018.06.16 - 추가
            'FROM LIST OBJECT COMPLETED
            If Not (ProfilePoints Is Nothing) Then SlabReinforcement.SlabPoint.WriteListToXML(w, ProfilePoints, "PT")

            w.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Fills this instance from the child elements of one configuration element; unknown names
        ''' are ignored and missing ones leave the constructor defaults in place.
        ''' </summary>
        Public Sub ReadXML(ByRef Nodes As XmlNodeList)
            For Each CHILDNODE As XmlNode In Nodes

                Dim STRNAME As String = CHILDNODE.LocalName
                Select Case STRNAME
                    Case "NAME"
                        NAME = CHILDNODE.InnerText
                    Case "TAG"
                        TAG = CHILDNODE.InnerText
                    Case "NPLATES"
                        ' Numeric fields are assigned straight from InnerText and rely on VB's
                        ' implicit conversion, so badly formed numbers throw instead of being
                        ' skipped.
                        NPLATES = CHILDNODE.InnerText
                    Case "PROFILE_TYPE"
                        PROFILE_TYPE = CHILDNODE.InnerText
                    Case "t"
                        WebThickness = CHILDNODE.InnerText
                    Case "L"
                        Length = CHILDNODE.InnerText
                    Case "D"
                        Diameter = CHILDNODE.InnerText
                    Case "Bf"
                        FlangeWidth = CHILDNODE.InnerText
                    Case "SECTION_TYPE"
                        SECTION_TYPE = CHILDNODE.InnerText
                    Case "PT"
                        ' ProfilePoints is passed ByRef, so the list the constructor created is
                        ' what SlabPoint.ReadXMLlist receives.
                        SlabReinforcement.SlabPoint.ReadXMLlist(CHILDNODE.ChildNodes, ProfilePoints)
                End Select

            Next

        End Sub

        ''' <summary>
        ''' Linear search returning the index of the first configuration whose TAG equals the given
        ''' one; with duplicate tags only the first is ever found, and -1 signals a Nothing list, an
        ''' empty list or no match, so callers test for &gt;= 0 before indexing.
        ''' </summary>
        Public Shared Function ReturnIndexFromTag(ByRef lst As List(Of PileFinConfiguration), ByRef TAG As String) As Integer
            If lst Is Nothing Then
                Return -1
            ElseIf lst.Count = 0 Then
                Return -1
            Else
                For i As Integer = 0 To lst.Count - 1
                    If lst.Item(i).TAG = TAG Then
                        Return i
                    End If
                Next
                Return -1
            End If
        End Function


        ''' <summary>
        ''' Total perimeter of the pile cross section plus fins: a base term GetDouble(10) × Lf,
        ''' then a per-fin term multiplied by NPLATES, which Math.Max clamps so a negative plate
        ''' count adds nothing.
        ''' </summary>
        Public Function ReturnPerimeterFull(ByRef Lf As Double, ByRef Arc As Double) As Double
            Dim Result As Double = BinaryResources.GetDouble(10) * Lf
            Select Case SECTION_TYPE
                Case SectionTypePlate
                    ' For a plate fin each fin contributes Arc scaled by GetDouble(11), so the
                    ' added amount grows linearly with both the fin count and Arc.
                    Result += Math.Max(NPLATES, 0) * Arc * BinaryResources.GetDouble(11)
                Case SectionTypeFlanged
                    ' A flanged fin also contributes its flange: FlangeWidth scaled by
                    ' GetDouble(11) minus WebThickness, floored at GetDouble(8) by Math.Max so a
                    ' flange narrower than the web cannot reduce the perimeter.
                    Result += Math.Max(NPLATES, 0) * (Arc * BinaryResources.GetDouble(11) + Math.Max(FlangeWidth * BinaryResources.GetDouble(11) - WebThickness, _
                                                                BinaryResources.GetDouble(8)))
            End Select

            Return Result

        End Function


        ''' <summary>
        ''' Same layout as ReturnPerimeterFull, except that Lf is used as is for the base term and
        ''' the flange excess is scaled by Nh.Span before the floor is applied.
        ''' </summary>
        Public Function ReturnPerimeterFullNH(ByRef Lf As Double, ByRef Arc As Double, ByRef Nh As ProjectInfoHelper.ProjectInfo2) As Double
            Dim Result As Double = Lf
            Select Case SECTION_TYPE
                Case SectionTypePlate
                    Result += Math.Max(NPLATES, 0) * Arc * BinaryResources.GetDouble(11)
                Case SectionTypeFlanged
                    Result += Math.Max(NPLATES, 0) * (Arc * BinaryResources.GetDouble(11) + Math.Max((FlangeWidth * BinaryResources.GetDouble(11) - WebThickness) * Nh.Span, _
                                                                BinaryResources.GetDouble(8)))
            End Select

            Return Result

        End Function


        ''' <summary>
        ''' Perimeter of the envelope around the fins with project scaling, chosen by the fin count
        ''' relative to GetInt(3): fewer fins keep only Lf, exactly that many use the same sums as
        ''' ReturnPerimeterFullNH, and more fins use a chord construction around the pile.
        ''' </summary>
        Public Function ReturnPerimeterArroundFinsNH(ByRef Lf As Double, ByRef Arc As Double, ByRef Nh As ProjectInfoHelper.ProjectInfo2) As Double
            Dim Result As Double

            ' A SECTION_TYPE outside the two constants leaves Result at the Double default 0 in
            ' the two inner Select blocks.
            Select Case NPLATES
                Case < BinaryResources.GetInt(3)
                    Result = Lf

                Case BinaryResources.GetInt(3)
                    ' Hexágono
                    Select Case SECTION_TYPE
                        Case SectionTypePlate
                            Result = Lf + Arc * NPLATES * BinaryResources.GetDouble(11)
                        Case SectionTypeFlanged
                            Result = Lf + (Arc * BinaryResources.GetDouble(11) + Math.Max((FlangeWidth * BinaryResources.GetDouble(11) - WebThickness) * Nh.Span, _
                                                                          BinaryResources.GetDouble(8))) * NPLATES
                    End Select
                Case Else
                    Select Case SECTION_TYPE
                        Case SectionTypePlate
                            ' stepTheta is the angular step between adjacent fins, so it halves
                            ' when NPLATES doubles.
                            Dim stepTheta As Double = BinaryResources.GetDouble(10) / NPLATES
                            ' iRW1 recovers a radius from Lf by dividing by the same GetDouble(10)
                            ' factor that ReturnPerimeterFull multiplies Lf by.
                            Dim iRW1 As Double = Lf / BinaryResources.GetDouble(10)
                            ' Each fin contributes a chord: the scaled radius plus the fin's Arc,
                            ' times Sin(stepTheta) and GetDouble(11); the total is that chord
                            ' times NPLATES.
                            Result = (BinaryResources.GetDouble(17) * iRW1 + Arc) * Math.Sin(stepTheta) * BinaryResources.GetDouble(11) * NPLATES

                        Case SectionTypeFlanged
                            Dim cSt As Double = BinaryResources.GetDouble(10) / NPLATES
                            Dim cWidthSEC As Double = NPLATES * FlangeWidth
                            Dim Rinner As Double = Lf / BinaryResources.GetDouble(10)

                            ' R_M is the hypotenuse of two legs, the span-scaled flange width and
                            ' the radial distance to the fin tip (scaled radius plus Arc), i.e.
                            ' the distance from the centre to a flange corner.
                            Dim R_M As Double = Math.Sqrt((BinaryResources.GetDouble(17) * FlangeWidth * Nh.Span) ^ BinaryResources.GetDouble(11) + (BinaryResources.GetDouble(17) * Rinner + Arc) ^ BinaryResources.GetDouble(11))
                            ' ALPHA is the angle that flange leg subtends seen from the centre,
                            ' taken with Atan of the same two legs used for R_M.
                            Dim ALPHA As Double = Math.Atan((BinaryResources.GetDouble(17) * FlangeWidth * Nh.Span) / (BinaryResources.GetDouble(17) * Rinner + Arc))
                            ' beta is the angle left between neighbouring flanges after removing
                            ' GetDouble(11) × ALPHA from the fin step.
                            Dim beta As Double = cSt - BinaryResources.GetDouble(11) * ALPHA
                            ' DeltaArc is the chord across that remaining angle at radius R_M,
                            ' computed from the sine of beta / GetDouble(11).
                            Dim DeltaArc As Double = R_M * Math.Sin(beta / BinaryResources.GetDouble(11)) * BinaryResources.GetDouble(11)
                            ' Each fin adds cWidthSEC (already NPLATES × FlangeWidth) plus the gap
                            ' chord, and the sum is again multiplied by NPLATES.
                            Result = (cWidthSEC + DeltaArc) * NPLATES
                    End Select

            End Select

            Return Result

        End Function

        ''' <summary>
        ''' Unscaled counterpart of ReturnPerimeterArroundFinsNH: Lf is used directly as the radius
        ''' in the chord branch, the base perimeter is GetDouble(10) × Lf, and the flange terms are
        ''' not multiplied by a span.
        ''' </summary>
        Public Function ReturnPerimeterArroundFins(ByRef Lf As Double, ByRef Arc As Double) As Double
            Dim Result As Double

            Select Case NPLATES
                Case < BinaryResources.GetInt(3)
                    Result = BinaryResources.GetDouble(10) * Lf

                Case BinaryResources.GetInt(3)
                    ' Hexágono
                    Dim Sin_Ra As Double = Lf * BinaryResources.GetDouble(10)

                    Select Case SECTION_TYPE
                        Case SectionTypePlate
                            Result = Sin_Ra + Arc * NPLATES * BinaryResources.GetDouble(11)
                        Case SectionTypeFlanged
                            Result = Sin_Ra + (Arc * BinaryResources.GetDouble(11) + _
                                                     Math.Max(FlangeWidth * BinaryResources.GetDouble(11) - WebThickness, _
                                                              BinaryResources.GetDouble(8))) * NPLATES
                    End Select

                Case Else
                    Select Case SECTION_TYPE
                        Case SectionTypePlate
                            Dim stepTheta As Double = BinaryResources.GetDouble(10) / NPLATES
                            ' Same chord formula as the NH version, but Lf enters directly where
                            ' the NH version first divides it by GetDouble(10).
                            Result = (BinaryResources.GetDouble(17) * Lf + Arc) * Math.Sin(stepTheta) * BinaryResources.GetDouble(11) * NPLATES

                        Case SectionTypeFlanged
                            Dim cSt As Double = BinaryResources.GetDouble(10) / NPLATES
                            Dim cWidthSEC As Double = NPLATES * FlangeWidth

                            ' R_M, ALPHA, beta and DeltaArc follow the NH branch step by step,
                            ' with FlangeWidth not multiplied by a span.
                            Dim R_M As Double = Math.Sqrt((BinaryResources.GetDouble(17) * FlangeWidth) ^ BinaryResources.GetDouble(11) + (BinaryResources.GetDouble(17) * Lf + Arc) ^ BinaryResources.GetDouble(11))
                            Dim ALPHA As Double = Math.Atan((BinaryResources.GetDouble(17) * FlangeWidth) / (BinaryResources.GetDouble(17) * Lf + Arc))
                            Dim beta As Double = cSt - BinaryResources.GetDouble(11) * ALPHA
                            Dim DeltaArc As Double = R_M * Math.Sin(beta / BinaryResources.GetDouble(11)) * BinaryResources.GetDouble(11)
                            Result = (cWidthSEC + DeltaArc) * NPLATES
                    End Select

            End Select

            Return Result

        End Function

        ''' <summary>
        ''' Width of the fin at a given depth, nonzero only inside the band from Rb to Rb plus the
        ''' fin's scaled length; ISNH switches the width multiplier from GetDouble(9) to
        ''' GetDouble(9) / Rw.
        ''' </summary>
        Public Function ReturnFinAtDepth(ByRef Depth As Double, ByRef Rw As Double, ByRef Rb As Double, ByVal ISNH As Boolean) As Double

            ' BOTTOM DEPTH
            If Depth < Rb Then
                ' Depths above the fin's start (smaller than Rb) give the GetDouble(8) value.
                Return BinaryResources.GetDouble(8)
            End If

            ' TOP DEPTH
            Dim Htail As Double = BinaryResources.GetDouble(9) / Rw
            ' Htail is the scale passed to GetLength, so the fin extends from Rb to Rb + Ltail;
            ' deeper depths give GetDouble(8) as well.
            Dim Ltail As Double = GetLength(Htail)
            If Depth > Rb + Ltail Then
                Return BinaryResources.GetDouble(8)
            End If

            Dim MultW As Double = BinaryResources.GetDouble(9)
            If ISNH Then MultW = BinaryResources.GetDouble(9) / Rw

            Select Case PROFILE_TYPE
                Case ProfileTypeLinear
                    ' A linear profile has constant width, so Diameter is returned for every depth
                    ' inside the band.
                    Return Diameter * MultW
                Case ProfileTypePointed
                    ' Atail maps the depth back into profile units by multiplying the distance
                    ' below Rb by Rw, to be compared with the ProfilePoints X values.
                    Dim Atail As Double = (Depth - Rb) * Rw
                    ' Looks for the first point whose X reaches Atail and passes it and its
                    ' predecessor to Find_VALinBetweenX; for X values 0, 2, 4 and Atail 3 the pair
                    ' at indices 1 and 2 is used, and Atail exactly 2 uses indices 0 and 1.
                    For i = 1 To ProfilePoints.Count - 1
                        If Atail <= ProfilePoints.Item(i).X Then
                            Return GeometryHelpers.Find_VALinBetweenX(Atail, ProfilePoints.Item(i - 1).X, ProfilePoints.Item(i - 1).Z,
                                                   ProfilePoints.Item(i).X, ProfilePoints.Item(i).Z) * MultW
                        End If
                    Next

                    ' Reached when Atail lies beyond the last point's X, or when the list has
                    ' fewer than two points so the loop never runs.
                    Return BinaryResources.GetDouble(8)

            End Select
        End Function

        '''<summary>
        ''' 부속구조물의 길이(La값을 구하는 것)
        '''</summary>
        '''<param name="HTAIL">단면의 높이방향 높이</param>
        Public Function GetLength(ByRef HTAIL As Double) As Double

            ' Fin length for a given scale: a linear profile uses Length × HTAIL, a pointed
            ' profile uses the X of the last profile point × HTAIL, so the points are expected in
            ' increasing X order.
            Select Case PROFILE_TYPE
                Case ProfileTypeLinear
                    Return Length * HTAIL
                Case ProfileTypePointed
                    ' Nothing or an empty point list gives GetDouble(8); any other PROFILE_TYPE
                    ' reaches End Function and returns the Double default 0.
                    If Me.ProfilePoints Is Nothing Then
                        Return BinaryResources.GetDouble(8)
                    ElseIf Me.ProfilePoints.Count = 0 Then
                        Return BinaryResources.GetDouble(8)
                    Else
                        Return Me.ProfilePoints.Item(Me.ProfilePoints.Count - 1).X * HTAIL
                    End If
            End Select

        End Function

        ''' <summary>
        ''' Builds the flat fin outline with GenerateDrawNodePositionsNHfull and then places it:
        ''' compresses X by Cos(Beta + Angle), rotates about (yCenter, zCenter) by rc −
        ''' GetDouble(12), and finally shifts by (Cx, Cy); the order matters because the rotation
        ''' works around the unshifted origin.
        ''' </summary>
        Public Function GenerateDrawNodesPileNH(ByRef PosList As List(Of SlabReinforcement.SlabPoint), ByRef Cx As Double, ByRef Cy As Double, ByRef rc As Double, ByVal Beta As Double, _
                                                ByRef R_PW As Double, ByRef NH As ProjectInfoHelper.ProjectInfo2, _
                                                Optional Angle As Double = 0) As List(Of SlabReinforcement.SlabPoint)

            'GENERAR PUNTOS BASE
            Dim Nodebuff As List(Of SlabReinforcement.SlabPoint) = GenerateDrawNodePositionsNHfull(PosList, NH, R_PW, Angle)
            ' A pointed profile with fewer than two points yields Nothing, which is passed
            ' straight back to the caller.
            If Nodebuff Is Nothing Then Return Nodebuff

            'ROTAR 
            If (Beta + Angle) <> BinaryResources.GetDouble(8) Then
                ' Scaling only X by the cosine projects a fin turned by Beta + Angle onto the
                ' drawing plane; with Beta + Angle equal to GetDouble(8) the step is skipped.
                For Each p In Nodebuff
                    p.X *= Math.Cos(Beta + Angle)
                Next
            End If

            'ROTAR A POSICIÓN CENTRAL
            If Math.Round(rc, BinaryResources.GetInt(15)) <> Math.Round(BinaryResources.GetDouble(12), BinaryResources.GetInt(15)) Then
                ' The rotation runs only when rc and GetDouble(12), rounded to GetInt(15)
                ' decimals, differ, so tiny floating differences do not trigger it; Vanglebuf is
                ' the angle handed to Rotate_CoordinatesMult.
                Dim Vanglebuf As Double = rc - BinaryResources.GetDouble(12)
                Dim cRm As Double = Math.Cos(Angle)
                Dim xCenter As Double = BinaryResources.GetDouble(9)
                Dim yCenter As Double = BinaryResources.GetDouble(8)
                Dim zCenter As Double = BinaryResources.GetDouble(8)
                GeometryHelpers.Rotate_CoordinatesMult(Nodebuff, yCenter, zCenter, Vanglebuf)
            End If

            'MOVER PUNTO
            For Each p In Nodebuff
                ' The translation is applied to the same point objects the builder created, so the
                ' returned list is modified in place rather than copied.
                p.X += Cx
                p.Y += Cy
            Next

            Return Nodebuff

        End Function
        ''' <summary>
        ''' Builds the closed outline of one fin in local coordinates, with X as width and Y as
        ''' height, both scaled by NH.Span; it then shifts Y by lc, inserts vertices where flange
        ''' breakpoints fall, scales Y by GetDouble(3) and widens X by the flange profile at each
        ''' height.
        ''' </summary>
        Public Function GenerateDrawNodePositionsNHfull(ByRef FlangePT As List(Of SlabReinforcement.SlabPoint), ByRef NH As ProjectInfoHelper.ProjectInfo2, ByRef lc As Double, _
                                                        Optional Angle As Double = 0) As List(Of SlabReinforcement.SlabPoint)
            Dim Lst As New List(Of SlabReinforcement.SlabPoint)
            Dim LstWMethod As List(Of Double)

            Select Case PROFILE_TYPE
                Case ProfileTypeLinear
                    ' The linear profile is a rectangle traced from the origin: Diameter × Span
                    ' wide and Length × Span high.
                    Lst.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(8)})
                    Lst.Add(New SlabReinforcement.SlabPoint With {.X = Diameter * NH.Span, .Y = BinaryResources.GetDouble(8)})
                    Lst.Add(New SlabReinforcement.SlabPoint With {.X = Diameter * NH.Span, .Y = Length * NH.Span})
                    Lst.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = Length * NH.Span})
                Case ProfileTypePointed
                    ' A pointed profile needs at least two points to form an edge; with fewer the
                    ' method returns Nothing and the callers stop.
                    If ProfilePoints.Count <= 1 Then
                        Return Nothing
                    End If

                    ' If the first profile point sits off the axis (Z above GetDouble(8)), a point
                    ' on the axis at the same height is added first so the outline closes against
                    ' it.
                    If Me.ProfilePoints.Item(0).Z > BinaryResources.GetDouble(8) Then
                        Lst.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = Me.ProfilePoints.Item(0).X * NH.Span})
                    End If

                    For Each pd In Me.ProfilePoints
                        ' Profile Z becomes drawing X and profile X becomes drawing Y, so a point
                        ' (X 2, Z 0.5) with Span 3 is drawn at (1.5, 6).
                        Lst.Add(New SlabReinforcement.SlabPoint With {.X = pd.Z * NH.Span, .Y = pd.X * NH.Span})
                    Next

                    Dim LASTITME As Integer = ProfilePoints.Count - 1
                    ' The closing point at the last height is added only when the last point is
                    ' also off the axis, mirroring the check at the start.
                    If Me.ProfilePoints.Item(LASTITME).Z > BinaryResources.GetDouble(8) Then
                        Lst.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = Me.ProfilePoints.Item(LASTITME).X * NH.Span})
                    End If

            End Select

            'LOOP 이용 버블링 TEST
            LstWMethod = New List(Of Double)
            ' LstWMethod mirrors the Y values of Lst index for index; every later insertion goes
            ' into both lists at the same position so the two stay aligned.
            For Each p In Lst
                p.Y += lc
                LstWMethod.Add(p.Y)
            Next

            ' Walks the flange breakpoints with FlangePT(i).X as a height; the body reads
            ' FlangePT(i + 1), so the upper bound has to stay below the last index.
            For i As Integer = 0 To FlangePT.Count - BinaryResources.GetInt(3)
                Dim StartY As Double = FlangePT(i).X

                ' indexBase is the outline vertex that Find_StartPointInX returns for StartY; a
                ' negative result means no position and nothing is inserted.
                Dim indexBase As Integer = GeometryHelpers.Find_StartPointInX(LstWMethod, StartY)

                ' A vertex is inserted only when StartY does not already coincide (at GetInt(15)
                ' decimals) with that vertex's height, so repeated calls do not create duplicates.
                If indexBase >= 0 AndAlso Math.Round(StartY, BinaryResources.GetInt(15)) <> Math.Round(LstWMethod(indexBase), BinaryResources.GetInt(15)) Then
                    Dim indexCalc As Integer = i + 1
                    Dim EndY As Double = FlangePT(indexCalc).X

                    ' The insertion is also skipped when the base vertex lies at the next
                    ' breakpoint's height.
                    If Math.Round(LstWMethod(indexBase), BinaryResources.GetInt(15)) <> Math.Round(EndY, BinaryResources.GetInt(15)) Then
                        'Creo el punto
                        Dim NewBubble As New SlabReinforcement.SlabPoint
                        NewBubble.Y = StartY
                        ' The new vertex's width comes from Find_VALinBetweenX over the heights
                        ' and widths of vertices indexBase and indexBase + 1.
                        NewBubble.X = GeometryHelpers.Find_VALinBetweenX(StartY, LstWMethod(indexBase), Lst(indexBase).X, LstWMethod(indexBase + 1), Lst(indexBase + 1).X)

                        ' Inserting right after indexBase keeps both lists in the same order as
                        ' before, with the new height placed between its neighbours.
                        LstWMethod.Insert(indexBase + 1, StartY)
                        Lst.Insert(indexBase + 1, NewBubble)
                    End If
                End If

            Next

            'Block to find the width of the fin profile
            For Each p In Lst
                ' All heights are multiplied by GetDouble(3) after insertion, so the breakpoint
                ' comparisons above use the unscaled heights and the flange lookup below uses the
                ' scaled ones.
                p.Y *= BinaryResources.GetDouble(3)
            Next

            'MODIFY WIDTH PER INTERSECTIONS
            For i = 0 To Lst.Count - 1
                ' The absolute height is compared with the absolute FlangePT X values, so the
                ' lookup works whatever sign the GetDouble(3) scaling gives.
                Dim ReqY As Double = Math.Abs(Lst(i).Y)

                For j = 0 To FlangePT.Count - BinaryResources.GetInt(3)
                    ' Both ends are inclusive, and Exit For stops at the first match, so a vertex
                    ' exactly on a shared breakpoint takes the lower segment's value.
                    Dim IsBetwenY As Boolean = ReqY >= Math.Abs(FlangePT(j).X) And ReqY <= Math.Abs(FlangePT(j + 1).X)
                    If IsBetwenY Then
                        ' The flange value at that height comes from Find_VALinBetweenX over the
                        ' segment's (X, Y) pairs and is added to the width scaled by
                        ' GetDouble(17); vertices outside every segment keep their width.
                        Dim MultNH As Double = GeometryHelpers.Find_VALinBetweenX(ReqY, FlangePT(j).X, FlangePT(j).Y, FlangePT(j + 1).X, FlangePT(j + 1).Y)
                        Lst(i).X += BinaryResources.GetDouble(17) * MultNH
                        Exit For
                    End If
                Next
            Next

            'ASIGNACIÓN DEL RESULTADO
            Return Lst

        End Function

        ''' <summary>
        ''' Same pipeline as GenerateDrawNodePositionsNHfull, but it builds only the outer edge of
        ''' the fin instead of a closed outline, which GenerateDrawNodesPileTFlangeExact then
        ''' thickens into a band.
        ''' </summary>
        Public Function GenerateDrawNodePositionsNHEndPlate(ByRef FlangePT As List(Of SlabReinforcement.SlabPoint), ByRef NH As ProjectInfoHelper.ProjectInfo2, ByRef lc As Double, _
                                                        Optional Angle As Double = 0) As List(Of SlabReinforcement.SlabPoint)
            Dim Lst As New List(Of SlabReinforcement.SlabPoint)
            Dim LstWMethod As List(Of Double)

            Select Case PROFILE_TYPE
                ' For a linear profile the edge is two points at width Diameter × Span, running
                ' from height GetDouble(8) to Length × Span.
                Case ProfileTypeLinear
                    Lst.Add(New SlabReinforcement.SlabPoint With {.X = Diameter * NH.Span, .Y = BinaryResources.GetDouble(8)})
                    Lst.Add(New SlabReinforcement.SlabPoint With {.X = Diameter * NH.Span, .Y = Length * NH.Span})
                Case ProfileTypePointed
                    If ProfilePoints.Count <= 1 Then
                        Return Nothing
                    End If

                    ' A pointed profile keeps its own points with no closing points on the axis,
                    ' so the polyline starts and ends wherever the profile does.
                    For Each pd In Me.ProfilePoints
                        Lst.Add(New SlabReinforcement.SlabPoint With {.X = pd.Z * NH.Span, .Y = pd.X * NH.Span})
                    Next

            End Select

            'LOOP 이용 버블링 TEST
            LstWMethod = New List(Of Double)
            For Each p In Lst
                p.Y += lc
                LstWMethod.Add(p.Y)
            Next

            ' Breakpoint insertion, Y scaling and flange widening below work exactly as in
            ' GenerateDrawNodePositionsNHfull, on this shorter point list.
            For i As Integer = 0 To FlangePT.Count - BinaryResources.GetInt(3)
                Dim StartY As Double = FlangePT(i).X

                Dim indexBase As Integer = GeometryHelpers.Find_StartPointInX(LstWMethod, StartY)

                If indexBase >= 0 AndAlso Math.Round(StartY, BinaryResources.GetInt(15)) <> Math.Round(LstWMethod(indexBase), BinaryResources.GetInt(15)) Then
                    Dim indexCalc As Integer = i + 1
                    Dim EndY As Double = FlangePT(indexCalc).X

                    If Math.Round(LstWMethod(indexBase), BinaryResources.GetInt(15)) <> Math.Round(EndY, BinaryResources.GetInt(15)) Then
                        'Creo el punto
                        Dim NewBubble As New SlabReinforcement.SlabPoint
                        NewBubble.Y = StartY
                        NewBubble.X = GeometryHelpers.Find_VALinBetweenX(StartY, LstWMethod(indexBase), Lst(indexBase).X, LstWMethod(indexBase + 1), Lst(indexBase + 1).X)

                        LstWMethod.Insert(indexBase + 1, StartY)
                        Lst.Insert(indexBase + 1, NewBubble)
                    End If
                End If

            Next

            'Block to find the width of the fin profile
            For Each p In Lst
                p.Y *= BinaryResources.GetDouble(3)
            Next

            'MODIFY WIDTH PER INTERSECTIONS
            For i = 0 To Lst.Count - 1
                Dim ReqY As Double = Math.Abs(Lst(i).Y)

                For j = 0 To FlangePT.Count - BinaryResources.GetInt(3)
                    Dim IsBetwenY As Boolean = ReqY >= Math.Abs(FlangePT(j).X) And ReqY <= Math.Abs(FlangePT(j + 1).X)
                    If IsBetwenY Then
                        Dim MultNH As Double = GeometryHelpers.Find_VALinBetweenX(ReqY, FlangePT(j).X, FlangePT(j).Y, FlangePT(j + 1).X, FlangePT(j + 1).Y)
                        Lst(i).X += BinaryResources.GetDouble(17) * MultNH
                        Exit For
                    End If
                Next
            Next

            'ASIGNACIÓN DEL RESULTADO
            Return Lst

        End Function


        ''' <summary>
        ''' Draws a flanged fin as a closed band: takes the edge polyline from
        ''' GenerateDrawNodePositionsNHEndPlate, projects and rotates it like
        ''' GenerateDrawNodesPileNH, then adds an offset copy of the edge in reverse order and
        ''' shifts everything by (Cx, Cy).
        ''' </summary>
        Public Function GenerateDrawNodesPileTFlangeExact(ByRef PosList As List(Of SlabReinforcement.SlabPoint), ByRef Cx As Double, ByRef Cy As Double, ByRef rc As Double, ByVal Beta As Double, _
                                                ByRef R_PW As Double, ByRef NH As ProjectInfoHelper.ProjectInfo2, ByRef ConfigSTD As PileFinConfiguration, _
                                                          Optional Angle As Double = 0) As List(Of SlabReinforcement.SlabPoint)

            'GENERAR PUNTOS BASE
            Dim Nodebuff As List(Of SlabReinforcement.SlabPoint) = GenerateDrawNodePositionsNHEndPlate(PosList, NH, R_PW, Angle)
            ' Nothing from the edge builder (a pointed profile with fewer than two points) is
            ' returned unchanged.
            If Nodebuff Is Nothing Then Return Nodebuff

            'ROTAR 
            If (Beta + Angle) <> BinaryResources.GetDouble(8) Then
                For Each p In Nodebuff
                    p.X *= Math.Cos(Beta + Angle)
                Next
            End If

            'ROTAR A POSICIÓN CENTRAL
            If Math.Round(rc, BinaryResources.GetInt(15)) <> Math.Round(BinaryResources.GetDouble(12), BinaryResources.GetInt(15)) Then
                Dim Vanglebuf As Double = rc - BinaryResources.GetDouble(12)
                Dim cRm As Double = Math.Cos(Angle)
                Dim xCenter As Double = BinaryResources.GetDouble(9)
                Dim yCenter As Double = BinaryResources.GetDouble(8)
                Dim zCenter As Double = BinaryResources.GetDouble(8)
                GeometryHelpers.Rotate_CoordinatesMult(Nodebuff, yCenter, zCenter, Vanglebuf)
            End If

            ' AngleCalc measures Beta against the GetDouble(12) reference and decides how the
            ' thickness shows up in the drawing.
            Dim AngleCalc As Double = Beta - BinaryResources.GetDouble(12)
            Dim NodebuffComplete As New List(Of SlabReinforcement.SlabPoint)
            ' When |Cos(AngleCalc)|, rounded to GetInt(2) decimals, equals GetDouble(8), the band
            ' is drawn with thickness WebThickness × Span × Sin(AngleCalc) in X only.
            If Math.Round(Math.Abs(Math.Cos(AngleCalc)), BinaryResources.GetInt(2)) = BinaryResources.GetDouble(8) Then
                NodebuffComplete.AddRange(Nodebuff)
                ' Walking the edge backwards after adding it forwards makes the point sequence go
                ' out along one side and back along the other, so it forms a ring without crossing
                ' itself.
                For i As Integer = Nodebuff.Count - 1 To 0 Step -1

                    NodebuffComplete.Add(New SlabReinforcement.SlabPoint With {.X = Nodebuff.Item(i).X - _
                                                             WebThickness * NH.Span * Math.Sin(AngleCalc), .Y = Nodebuff.Item(i).Y})
                Next
            Else
                ' Otherwise the band width comes from the flange: FlangeWidth / GetDouble(11),
                ' scaled by NH.Span.
                Dim WidthSection As Double = (FlangeWidth / BinaryResources.GetDouble(11)) * NH.Span

                ' The forward side is the edge moved by −Sin(rc) in X and +Cos(rc) in Y, times
                ' WidthSection × Cos(AngleCalc).
                For i As Integer = 0 To Nodebuff.Count - 1
                    NodebuffComplete.Add(New SlabReinforcement.SlabPoint With {.X = Nodebuff.Item(i).X - _
                                                             WidthSection * Math.Cos(AngleCalc) * Math.Sin(rc), _
                                                        .Y = Nodebuff.Item(i).Y + _
                                                             WidthSection * Math.Cos(AngleCalc) * Math.Cos(rc)})
                Next

                ' The return side is the edge moved the same distance in the opposite direction,
                ' added in reverse order to close the ring.
                For i As Integer = Nodebuff.Count - 1 To 0 Step -1
                    NodebuffComplete.Add(New SlabReinforcement.SlabPoint With {.X = Nodebuff.Item(i).X + _
                                                             WidthSection * Math.Cos(AngleCalc) * Math.Sin(rc), _
                                                        .Y = Nodebuff.Item(i).Y - _
                                                             WidthSection * Math.Cos(AngleCalc) * Math.Cos(rc)})
                Next

            End If

            'MOVER PUNTO
            For Each p In NodebuffComplete
                ' Translation happens last, after both sides exist, so the offsets above are
                ' measured from the unshifted edge.
                p.X += Cx
                p.Y += Cy
            Next

            Return NodebuffComplete

        End Function
        ''' <summary>
        ''' Variant of GenerateDrawNodePositionsNHfull whose linear outline is a rectangle centred
        ''' on X = 0, spanning ± FlangeWidth / GetDouble(11) × Span, from height GetDouble(8) to
        ''' Length × Span.
        ''' </summary>
        Public Function GenerateDrawNodePositionsNHfullFlange(ByRef FlangePT As List(Of SlabReinforcement.SlabPoint), ByRef NH As ProjectInfoHelper.ProjectInfo2, ByRef lc As Double, _
                                                        Optional Angle As Double = 0) As List(Of SlabReinforcement.SlabPoint)
            Dim Lst As New List(Of SlabReinforcement.SlabPoint)
            Dim LstWMethod As List(Of Double)

            Select Case PROFILE_TYPE
                Case ProfileTypeLinear
                    Lst.Add(New SlabReinforcement.SlabPoint With {.X = -FlangeWidth / BinaryResources.GetDouble(11) * NH.Span, .Y = BinaryResources.GetDouble(8)})
                    Lst.Add(New SlabReinforcement.SlabPoint With {.X = FlangeWidth / BinaryResources.GetDouble(11) * NH.Span, .Y = BinaryResources.GetDouble(8)})
                    Lst.Add(New SlabReinforcement.SlabPoint With {.X = FlangeWidth / BinaryResources.GetDouble(11) * NH.Span, .Y = Length * NH.Span})
                    Lst.Add(New SlabReinforcement.SlabPoint With {.X = -FlangeWidth / BinaryResources.GetDouble(11) * NH.Span, .Y = Length * NH.Span})
                Case ProfileTypePointed

                    ' A pointed profile adds its points without the count check or the closing
                    ' points used by the other builders, so an empty list gives an empty outline.
                    For Each pd In Me.ProfilePoints
                        Lst.Add(New SlabReinforcement.SlabPoint With {.X = pd.Z * NH.Span, .Y = pd.X * NH.Span})
                    Next

            End Select

            'LOOP 이용 버블링 TEST
            LstWMethod = New List(Of Double)
            For Each p In Lst
                p.Y += lc
                LstWMethod.Add(p.Y)

            Next

            ' Breakpoint insertion, Y scaling and flange widening follow
            ' GenerateDrawNodePositionsNHfull exactly.
            For i As Integer = 0 To FlangePT.Count - BinaryResources.GetInt(3)
                Dim StartY As Double = FlangePT(i).X

                Dim indexBase As Integer = GeometryHelpers.Find_StartPointInX(LstWMethod, StartY)

                If indexBase >= 0 AndAlso Math.Round(StartY, BinaryResources.GetInt(15)) <> Math.Round(LstWMethod(indexBase), BinaryResources.GetInt(15)) Then
                    Dim indexCalc As Integer = i + 1
                    Dim EndY As Double = FlangePT(indexCalc).X

                    If Math.Round(LstWMethod(indexBase), BinaryResources.GetInt(15)) <> Math.Round(EndY, BinaryResources.GetInt(15)) Then
                        'Creo el punto
                        Dim NewBubble As New SlabReinforcement.SlabPoint
                        NewBubble.Y = StartY
                        NewBubble.X = GeometryHelpers.Find_VALinBetweenX(StartY, LstWMethod(indexBase), Lst(indexBase).X, LstWMethod(indexBase + 1), Lst(indexBase + 1).X)

                        LstWMethod.Insert(indexBase + 1, StartY)
                        Lst.Insert(indexBase + 1, NewBubble)
                    End If
                End If

            Next

            'Block to find the width of the fin profile
            For Each p In Lst
                p.Y *= BinaryResources.GetDouble(3)
            Next

            'MODIFY WIDTH PER INTERSECTIONS
            For i = 0 To Lst.Count - 1
                Dim ReqY As Double = Math.Abs(Lst(i).Y)

                For j = 0 To FlangePT.Count - BinaryResources.GetInt(3)
                    Dim IsBetwenY As Boolean = ReqY >= Math.Abs(FlangePT(j).X) And ReqY <= Math.Abs(FlangePT(j + 1).X)
                    If IsBetwenY Then
                        Dim MultNH As Double = GeometryHelpers.Find_VALinBetweenX(ReqY, FlangePT(j).X, FlangePT(j).Y, FlangePT(j + 1).X, FlangePT(j + 1).Y)
                        Lst(i).X += BinaryResources.GetDouble(17) * MultNH
                        Exit For
                    End If
                Next
            Next

            'ASIGNACIÓN DEL RESULTADO
            Return Lst

        End Function


        ''' <summary>
        ''' Places the helical fin outline from GenerateDrawNodePositionsHelical: scales X by Cos(lc
        ''' + Angle), rotates by Nf − GetDouble(12) about (cosf, Sinf), and translates by Dc in X
        ''' and DR in Y; here lc acts as an angle, not as the height offset it is in the NH
        ''' builders.
        ''' </summary>
        Public Function GenerateDrawNodePositionsHelicalFull(ByRef R_PW As Double, ByRef R_Pb As Double, ByRef NH As ProjectInfoHelper.ProjectInfo2, _
                                                         ByRef Nf As Double, ByRef DR As Double, ByRef Dc As Double, ByRef CX As Double, ByRef Vb As Double, _
                                                         ByVal lc As Double, Optional Angle As Double = 0) As List(Of SlabReinforcement.SlabPoint)

            'GENERAR PUNTOS BASE
            Dim Nodebuff As List(Of SlabReinforcement.SlabPoint) = GenerateDrawNodePositionsHelical(R_PW, R_Pb, NH, CX, Vb)
            If Nodebuff Is Nothing Then Return Nodebuff


            'ROTAR 
            If (lc + Angle) <> BinaryResources.GetDouble(8) Then
                For Each p In Nodebuff
                    ' As in the other placement methods, only X is scaled, which foreshortens the
                    ' fin width for the given angle.
                    p.X *= Math.Cos(lc + Angle)
                Next
            End If

            'ROTAR A POSICIÓN CENTRAL
            If Math.Round(Nf, BinaryResources.GetInt(15)) <> Math.Round(BinaryResources.GetDouble(12), BinaryResources.GetInt(2)) Then
                ' The guard compares Nf rounded to GetInt(15) decimals with GetDouble(12) rounded
                ' to GetInt(2) decimals before rotating.
                Dim Vanglebuf As Double = Nf - BinaryResources.GetDouble(12)
                Dim cosf As Double = BinaryResources.GetDouble(8)
                Dim Sinf As Double = BinaryResources.GetDouble(8)
                GeometryHelpers.Rotate_CoordinatesMult(Nodebuff, cosf, Sinf, Vanglebuf)
            End If

            'MOVER PUNTO
            For Each p In Nodebuff
                ' Translation comes last so the rotation above works around the outline's local
                ' origin.
                p.X += Dc
                p.Y += DR
            Next

            Return Nodebuff

        End Function
        ''' <summary>
        ''' Builds the helical fin outline pointing down: heights are negated, shifted by −CX, and
        ''' then either moved sideways by a penetration amount or given border points at depth R_PW.
        ''' </summary>
        Public Function GenerateDrawNodePositionsHelical(ByRef R_PW As Double, ByRef R_Pb As Double, ByRef NH As ProjectInfoHelper.ProjectInfo2, ByRef CX As Double, ByRef Vb As Double) As List(Of SlabReinforcement.SlabPoint)

            Dim Lst As New List(Of SlabReinforcement.SlabPoint)
            Select Case PROFILE_TYPE
                Case ProfileTypeLinear
                    Lst.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(8)})
                    Lst.Add(New SlabReinforcement.SlabPoint With {.X = Diameter * NH.Span, .Y = BinaryResources.GetDouble(8)})
                    ' The linear rectangle is mirrored downwards compared with the NH builder: Y
                    ' runs from GetDouble(8) to −Length × Span.
                    Lst.Add(New SlabReinforcement.SlabPoint With {.X = Diameter * NH.Span, .Y = -Length * NH.Span})
                    Lst.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = -Length * NH.Span})
                Case ProfileTypePointed
                    If ProfilePoints.Count <= 1 Then
                        Return Nothing
                    End If

                    ' As in the NH builder, an axis point is added before the first profile point
                    ' when that point's Z is above GetDouble(8).
                    If Me.ProfilePoints.Item(0).Z > BinaryResources.GetDouble(8) Then
                        Lst.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8), .Y = -Me.ProfilePoints.Item(0).X * NH.Span})
                    End If

                    'PUNTOA DE REFERENCIA DEL VECTOR
                    For Each pd In Me.ProfilePoints
                        Lst.Add(New SlabReinforcement.SlabPoint With {.X = pd.Z * NH.Span, .Y = -pd.X * NH.Span})
                    Next
                    Dim LASTITME As Integer = Me.ProfilePoints.Count - 1
                    If Me.ProfilePoints.Item(LASTITME).Z > BinaryResources.GetDouble(8) Then
                        ' The closing point here repeats the last point's width (Z × Span) at its
                        ' depth, where the NH builder puts it on the axis.
                        Lst.Add(New SlabReinforcement.SlabPoint With {.X = Me.ProfilePoints.Item(LASTITME).Z * NH.Span, .Y = -Me.ProfilePoints.Item(LASTITME).X * NH.Span})
                    End If
            End Select

            'TRASLADAR PUNTOS A ORIGEN
            For Each p In Lst
                ' Every height moves by −CX, so the outline starts at −CX instead of 0.
                p.Y += -CX
            Next

            'NO RECORTAR LA PIEZA SI...
            '1)la longitud de socavación es 0
            If R_PW <= BinaryResources.GetDouble(8) Or R_Pb = BinaryResources.GetDouble(8) Then
                ' When R_PW is at or below GetDouble(8), or R_Pb equals it, the outline is not
                ' trimmed; it is moved in X by Vb × GetDouble(17) × NH.Span and returned.
                Dim PENETRACION As Double = Vb * BinaryResources.GetDouble(17) * NH.Span
                For Each p In Lst
                    p.X += PENETRACION
                Next
                Return Lst
            End If

            ' FIN CONFIGURACIÓN CORRECTA  
            Dim intPENETRACIONIndex As Integer = ProfilePoints.Count - 1
            ' No border point is needed when R_PW is at or beyond the depth of the point at index
            ' ProfilePoints.Count − 1, or shallower than the first point; the outline then comes
            ' back as built.
            If R_PW >= Math.Abs(Lst(intPENETRACIONIndex).Y) Or R_PW < Math.Abs(Lst(0).Y) Then
                Return Lst
            End If

            For i = 1 To Lst.Count - 1
                ' At a vertex whose depth reaches R_PW, the edge width at exactly that depth is
                ' taken from the previous vertex and this one with Find_VALinBetweenX.
                If R_PW <= Math.Abs(Lst(i).Y) Then
                    'ENCONTRAR PUNTO BORDE
                    Dim LineX As Double = GeometryHelpers.Find_VALinBetweenX(R_PW, Math.Abs(Lst(i - 1).Y), Lst(i - 1).X,
                                                                            Math.Abs(Lst(i).Y), Lst(i).X)

                    Dim PBorde As New SlabReinforcement.SlabPoint With {.X = LineX, .Y = -R_PW}

                    ' The border point goes in at index i, before the vertex that crossed R_PW,
                    ' with Y = −R_PW to match the downward sign used above.
                    Lst.Insert(i, PBorde)
                End If
            Next

            Return Lst

        End Function


        ''' <summary>
        ''' List_Ls holds each fin's start position and listConfig the matching configurations at
        ''' the same indices; the first fin whose range from Ls to Ls + GetLength(NH.Span) contains
        ''' LengthAt is returned, otherwise -1.
        ''' </summary>
        Public Shared Function ReturnFinConfigIndexAtLength(ByRef List_Ls As List(Of Double), ByRef listConfig As List(Of PileFinConfiguration), ByRef LengthAt As Double, ByRef NH As ProjectInfoHelper.ProjectInfo2) As Integer
            Dim RtgIndex As Integer = -1
            For Each Ls As Double In List_Ls
                RtgIndex += 1
                ' For example, starts 0 and 5 with Length 2 and Span 1.5 give ranges 0–3 and 5–8;
                ' LengthAt 4 returns -1 and LengthAt 5 returns 1.
                Dim newL As Double = Ls + listConfig.Item(RtgIndex).GetLength(NH.Span)

                ' Both ends are inclusive, so where one range ends exactly at the next start the
                ' earlier index wins.
                If LengthAt >= Ls And LengthAt <= newL Then
                    Return RtgIndex
                End If
            Next

            Return -1
        End Function

        ''' <summary>
        ''' Widens MaxWidthX and MaxWidthY to the fin set's extent in X and Y at rotation theta (in
        ''' degrees); the two ByRef values only ever grow, so callers can gather the maximum over
        ''' several configurations.
        ''' </summary>
        Public Sub SetWidthXY(ByVal theta As Double, ByRef Rw As Double, ByRef R_Pb As Double, _
                              ByRef MaxWidthX As Double, ByRef MaxWidthY As Double)
            ' For exactly GetInt(3) fins the extent is one radius, GetDouble(11) × Rw + R_Pb,
            ' projected onto each axis.
            If NPLATES = BinaryResources.GetInt(3) Then
                Dim R As Double = BinaryResources.GetDouble(11) * Rw + R_Pb
                Dim WidthX As Double = Math.Abs(R * Math.Cos(GeometryHelpers.ToRadians(theta)))
                Dim WidthY As Double = Math.Abs(R * Math.Sin(GeometryHelpers.ToRadians(theta)))

                MaxWidthX = Math.Max(MaxWidthX, WidthX)
                MaxWidthY = Math.Max(MaxWidthY, WidthY)

                Exit Sub
            End If

            ' Otherwise the tips are swept around the pile starting from theta, stepping by
            ' GetDouble(397) / NPLATES each time.
            Dim Rad As Double = GeometryHelpers.ToRadians(theta)
            Dim sepang As Double = BinaryResources.GetDouble(397) / NPLATES

            Dim R1 As Double = R_Pb + BinaryResources.GetDouble(11) * Rw
            Dim xcoorMin As Double, xcoorMax As Double
            ' These four min/max values start at the Double default 0, so the measured span always
            ' includes the pile centre.
            Dim ycoorMin As Double, ycoorMax As Double

            ' The loop runs NPLATES + 1 times, from 0 to NPLATES inclusive.
            For i As Integer = 0 To NPLATES

                ' Each tip lies at radius R1 scaled by GetDouble(17) in the current direction.
                Dim xcoor As Double = BinaryResources.GetDouble(17) * R1 * Math.Cos(Rad)
                Dim Ycoor As Double = BinaryResources.GetDouble(17) * R1 * Math.Sin(Rad)

                xcoorMin = Math.Min(xcoor, xcoorMin)
                xcoorMax = Math.Max(xcoor, xcoorMax)

                ycoorMin = Math.Min(Ycoor, ycoorMin)
                ycoorMax = Math.Max(Ycoor, ycoorMax)

                Rad += sepang

            Next
            ' The width is the spread between the extreme tip coordinates, compared with whatever
            ' the caller already holds.
            MaxWidthX = Math.Max(MaxWidthX, Math.Abs(xcoorMax - xcoorMin))
            MaxWidthY = Math.Max(MaxWidthY, Math.Abs(ycoorMax - ycoorMin))

        End Sub

        ''' <summary>
        ''' Converts the stored dimensions to other units by multiplying by convDX, optionally
        ''' rounding each result to iRDX decimals.
        ''' </summary>
        Public Sub ModifyUnits(ByRef convDX As Double, ByVal DoRound As Boolean, ByVal iRDX As Integer)

            WebThickness *= convDX
            Diameter *= convDX
            Length *= convDX

            ' Every profile point coordinate is scaled as well, so ProfilePoints must not be
            ' Nothing or the loop throws NullReferenceException.
            For Each pt In ProfilePoints
                pt.X *= convDX
                pt.Y *= convDX
                pt.Z *= convDX
            Next

            ' Rounding is done after scaling, so with convDX 25.4 and iRDX 1 a WebThickness of 0.5
            ' becomes 12.7.
            If DoRound Then
                WebThickness = Math.Round(WebThickness, iRDX)
                Diameter = Math.Round(Diameter, iRDX)
                Length = Math.Round(Length, iRDX)

                For Each pt In ProfilePoints
                    pt.X = Math.Round(pt.X, iRDX)
                    pt.Y = Math.Round(pt.Y, iRDX)
                    pt.Z = Math.Round(pt.Z, iRDX)
                Next
            End If

        End Sub

        ''' <summary>
        ''' Builds a table for display with column headers in row 0 and one row per profile point,
        ''' holding its number, height (X) and width (Z) rounded to UI.Alignment decimals.
        ''' </summary>
        Public Function GenerateUserPTtable(ByRef UI As ProjectInfoHelper.ProjectInfo2) As String(,)

            Dim nR As Integer = ProfilePoints.Count
            ' The array is indexed (column, row) with rows 0 to nR, one header row plus one per
            ' point; with no points only the header row is filled.
            Dim Arr(BinaryResources.GetInt(2) - 1, nR) As String

            Dim i As Integer = 0

            Arr(0, i) = "User PP table"
            Arr(1, i) = "Height " & UI.Finish & TextDecoder.Decode("", 62541)
            Arr(BinaryResources.GetInt(3), i) = "Width " & UI.Finish & TextDecoder.Decode("", 62541)

            For Each ptt In ProfilePoints
                i += 1
                ' Numbers are stored through implicit conversion to String, with row numbers
                ' starting at 1 under the header.
                Arr(0, i) = i
                Arr(1, i) = Math.Round(ptt.X, UI.Alignment)
                Arr(BinaryResources.GetInt(3), i) = Math.Round(ptt.Z, UI.Alignment)
            Next

            Return Arr

        End Function

#End Region

    End Class


    '''<summary>
    '''     부속구조물 용도 구조물 클래스(List 형태 변수 선언 용도)
    '''</summary>
    '''<remarks></remarks>
    Public Class PileFinArrangement

#Region "Properties"
        '''<summary>
        '''     첫번째 부속구조물의 시작위치
        '''</summary>
        '''<remarks></remarks>
        Public Offset As Double

        '''<summary>
        '''     선택된 부속구조물의 TAG
        '''     - PileFinConfiguration에서 선언된 TAG 변수값과 연결됨
        '''</summary>
        '''<remarks></remarks>
        Public ConfigTag As String

        ''' <summary>
        ''' Angular position of the arrangement in degrees, saved and loaded under the same element
        ''' name and shown rounded in GenerateTable.
        ''' </summary>
        Public THETA_DEG As Double

        ''' <summary>
        '''     lstart값이 다음으로 위치한 부속 구조물의 Lstart와 연결되는지 확인하는 논리변수
        ''' </summary>
        ''' <remarks></remarks>
        Public IsAnchored As Boolean = True

#End Region

#Region "Methods"
        ''' <summary>
        ''' Copies each arrangement with Clone; the copies keep the same ConfigTag strings, so they
        ''' still point at the same configurations.
        ''' </summary>
        Public Shared Function CloneList(ByRef Lst As List(Of PileFinArrangement)) As List(Of PileFinArrangement)

            Dim Result As New List(Of PileFinArrangement)
            For Each itm In Lst
                Result.Add(itm.Clone)
            Next

            Return Result

        End Function

        ''' <summary>
        ''' All four fields are value types or a String, so the copy can be changed without touching
        ''' the original.
        ''' </summary>
        Public Function Clone() As PileFinArrangement

            Dim cp As New PileFinArrangement
            cp.Offset = Offset
            cp.ConfigTag = ConfigTag
            cp.THETA_DEG = THETA_DEG
            cp.IsAnchored = IsAnchored

            Return cp

        End Function

        ''' <summary>
        ''' The XML names differ from the field names: Offset is written as Lstart, ConfigTag as
        ''' TAGConfig and IsAnchored as Continuous, and ReadXML expects exactly those names.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String, Optional GENNAME As String = "PileFinArrangement")

            ' The default element name "PileFinArrangement" is the one ReadListXML filters on, so
            ' a custom GENNAME produces elements that list reading skips.
            w.WriteStartElement(GENNAME, ID)
            w.WriteAttributeString("ID", ID)

            w.WriteElementString("Lstart", Offset)
            w.WriteElementString("TAGConfig", ConfigTag)
            w.WriteElementString("THETA_DEG", THETA_DEG)
            w.WriteElementString("Continuous", IsAnchored)

            w.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Fills the four fields from child elements by name; each value is converted implicitly
        ''' from text, so bad content throws, and a missing Continuous leaves IsAnchored at its True
        ''' default.
        ''' </summary>
        Public Sub ReadXML(ByRef Nodes As XmlNodeList)

            For Each CHILDNODE As XmlNode In Nodes

                Select Case CHILDNODE.LocalName
                    Case "Lstart"
                        Offset = CHILDNODE.InnerText
                    Case "TAGConfig"
                        ConfigTag = CHILDNODE.InnerText
                    Case "THETA_DEG"
                        THETA_DEG = CHILDNODE.InnerText
                    Case "Continuous"
                        IsAnchored = CHILDNODE.InnerText
                End Select

            Next

        End Sub


        ''' <summary>
        ''' Unlike the configuration list, no tag counter is written here, since arrangements only
        ''' hold references to tags.
        ''' </summary>
        Public Shared Sub WriteListXML(ByRef w As XmlWriter, ByRef Lst As List(Of PileFinArrangement),
                                       ByRef ID As String, Optional GENNAME As String = "PileFinArrangementList")

            w.WriteStartElement(GENNAME, ID)
            w.WriteAttributeString("ID", ID)

            ' Items get positional IDs 0, 1, 2 … which serve only as attributes and namespaces and
            ' play no part in reading.
            Dim iUpperID As Integer = -1

            If Not (Lst Is Nothing) Then
                For Each itm As PileFinArrangement In Lst
                    iUpperID += 1
                    itm.WriteToXML(w, iUpperID)
                Next
            End If

            w.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Replaces lst with a new list holding one arrangement per child element named
        ''' PileFinArrangement, in document order; other children are ignored.
        ''' </summary>
        Public Shared Sub ReadListXML(ByRef Nodes As XmlNodeList, ByRef lst As List(Of PileFinArrangement))

            lst = New List(Of PileFinArrangement)

            For Each CHILDNODE As XmlNode In Nodes

                If CHILDNODE.LocalName = "PileFinArrangement" Then
                    Dim NEW_INST As New PileFinArrangement
                    NEW_INST.ReadXML(CHILDNODE.ChildNodes)
                    lst.Add(NEW_INST)
                End If

            Next

        End Sub

        ''' <summary>
        ''' Start position of this arrangement: an unanchored one uses Offset directly, an anchored
        ''' one is measured back from previousLstart.
        ''' </summary>
        Public Function GetLstart(ByRef previousLstart As Double, ByVal firstone As Double) As Double
            ' For example, with IsAnchored False and Offset 4 the result is 4 whatever
            ' previousLstart is.
            If IsAnchored = False Then Return Offset
            ' When firstone differs from GetDouble(8), the anchored result previousLstart − Offset
            ' is floored at GetDouble(8).
            If firstone <> BinaryResources.GetDouble(8) Then Return Math.Max(previousLstart - Offset, BinaryResources.GetDouble(8))

            ' Otherwise the difference is returned as is, so previousLstart 10 with Offset 3 gives
            ' 7, and Offset 12 gives −2.
            Return previousLstart - Offset
        End Function
        ''' <summary>
        ''' Builds a display table (column, row) with a header row and one row per arrangement:
        ''' offset, anchoring label, angle and the name of the referenced configuration.
        ''' </summary>
        Public Shared Function GenerateTable(ByRef lst As List(Of PileFinArrangement), ByRef UI As ProjectInfoHelper.ProjectInfo2) As String(,)
            Dim nR As String = lst.Count
            ' The count is held in a String and converted back with CInt to size the row
            ' dimension, giving lst.Count + 1 rows.
            Dim Arr(BinaryResources.GetInt(15) - 1, CInt(nR)) As String

            Dim iRow As Integer = 0
            Arr(0, iRow) = TextDecoder.Decode("", 61985) & UI.Panel & TextDecoder.Decode("", 59266)
            Arr(1, iRow) = TextDecoder.Decode("", 61596)
            Arr(BinaryResources.GetInt(3), iRow) = GeometryHelpers.ConfigTextThirteen & TextDecoder.Decode("", 59901)
            Arr(BinaryResources.GetInt(2), iRow) = TextDecoder.Decode("", 63063)

            For Each Etapa In lst
                iRow += 1

                ' Offset is rounded to GetInt(2) decimals and the angle to GetInt(3) decimals
                ' before being stored as text.
                Arr(0, iRow) = Math.Round(Etapa.Offset, BinaryResources.GetInt(2))
                If Etapa.IsAnchored Then
                    Arr(1, iRow) = TextDecoder.Decode("", 61934)
                Else
                    Arr(1, iRow) = TextDecoder.Decode("", 60090)
                End If
                Arr(BinaryResources.GetInt(3), iRow) = Math.Round(Etapa.THETA_DEG, BinaryResources.GetInt(3))
                ' The name is looked up in the project's shared configuration list by tag; an
                ' unknown tag gets the fallback label in the else branch.
                Dim index As Integer = PileFinConfiguration.ReturnIndexFromTag(CountryLookup.Project3D.PileFinConfigs, Etapa.ConfigTag)
                If index >= 0 Then

                    Arr(BinaryResources.GetInt(2), iRow) = CountryLookup.Project3D.PileFinConfigs(index).NAME
                Else
                    Arr(BinaryResources.GetInt(2), iRow) = TextDecoder.Decode("", 63452)
                End If

                Arr(BinaryResources.GetInt(15), iRow) = "END ROW"
            Next


            Return Arr

        End Function

        ''' <summary>
        ''' Returns each distinct ConfigTag that resolves in CountryLookup.Project3D.PileFinConfigs,
        ''' in the order first seen; a Nothing or empty input returns Nothing rather than an empty
        ''' list.
        ''' </summary>
        Public Shared Function GenerateTagListOfUsedConfigs(ByRef ListSTRT As List(Of PileFinArrangement)) As List(Of String)

            If ListSTRT Is Nothing Then Return Nothing
            If ListSTRT.Count = 0 Then Return Nothing

            Dim ListTags As New List(Of String)
            For Each R In ListSTRT
                ' Tags that point at no configuration are dropped, so the result can be shorter
                ' than the number of distinct tags in the input.
                If PileFinConfiguration.ReturnIndexFromTag(CountryLookup.Project3D.PileFinConfigs, R.ConfigTag) >= 0 Then
                    If Not ListTags.Contains(R.ConfigTag) Then
                        ListTags.Add(R.ConfigTag)
                    End If
                End If
            Next

            Return ListTags

        End Function

        ''' <summary>
        ''' Like GenerateTagListOfUsedConfigs, but returns the configuration objects; ListTags only
        ''' serves to skip tags already added.
        ''' </summary>
        Public Shared Function GenerateListOfUsedConfigs(ByRef ListSTRT As List(Of PileFinArrangement)) As List(Of PileFinConfiguration)

            If ListSTRT Is Nothing Then Return Nothing
            If ListSTRT.Count = 0 Then Return Nothing

            Dim ListTags As New List(Of String)
            Dim ListConfig As New List(Of PileFinConfiguration)

            For Each R In ListSTRT
                Dim index As Integer = PileFinConfiguration.ReturnIndexFromTag(CountryLookup.Project3D.PileFinConfigs, R.ConfigTag)

                If index >= 0 Then
                    If Not ListTags.Contains(R.ConfigTag) Then
                        ListTags.Add(R.ConfigTag)
                        ' The object from the shared project list itself is added, not a Clone, so
                        ' changes to the returned items change the project's configurations.
                        ListConfig.Add(CountryLookup.Project3D.PileFinConfigs(index))
                    End If
                End If

            Next

            Return ListConfig

        End Function


#End Region

    End Class
End Module
