' TunnelSection members load a cross-section from XML child nodes, write and rebuild lists of
' sections, find a section by tag, rescale its lengths, and derive lining ring area, clear
' opening, full outline area, thickness and weight. The lining-based results index a
' caller-supplied lining list by the section's lining ids, with the final lining used for shape 0
' and the wall lining for shape 1. TunnelModel holds a model's placement, stage parameter lists,
' regions and result lists. Its getAnalysisSection finds the model's section by SectionTag, sizes
' the geometry from that section's Geometry.copyme for the timestep count, then pushes region
' activity and stage values into it.
Imports System.Math

Partial Module TunnelData

    Partial Public Class TunnelSection

        ''' <summary>
        ''' Each child's LocalName picks the field that receives its InnerText, relying on implicit
        ''' conversion for non-string fields; unknown names are ignored, and fields absent from the
        ''' XML keep their current values.
        ''' </summary>
        Sub ReadFromXML(ByRef xl As Xml.XmlNodeList)
            For Each x As Xml.XmlNode In xl
                Select Case x.LocalName
                    Case "Name"
                        Name = x.InnerText
                    Case "SHAPE_TYPE"
                        SHAPE_TYPE = x.InnerText
                    Case "Tag"
                        Tag = x.InnerText
                    Case "r"
                        Radius = x.InnerText
                    Case "b"
                        Width = x.InnerText
                    Case "H"
                        Height = x.InnerText
                    Case "rV"
                        RadiusVertical = x.InnerText
                    Case "rH"
                        RadiusHorizontal = x.InnerText
                    Case "HAS_INITIAL_PROP"
                        HAS_INITIAL_PROP = x.InnerText
                    Case "HAS_hor_base"
                        HAS_hor_base = x.InnerText
                    Case "LiningId_final"
                        LiningId_final = x.InnerText
                    Case "LiningId_base"
                        LiningId_base = x.InnerText
                    Case "LiningId_Initial"
                        LiningId_Initial = x.InnerText
                    Case "LiningId_roof"
                        LiningId_roof = x.InnerText
                    Case "LiningId_wall"
                        LiningId_wall = x.InnerText
                    Case "NextTagNumber"
                        NextTagNumber = x.InnerText
                    Case "Permeability"
                        Permeability = x.InnerText
                    Case "genericSection"
                        ' The genericSection and TunnelFiller elements carry nested data, so their
                        ' child nodes are handed to the geometry's and filler's own readers rather
                        ' than read as text.
                        Geometry.ReadFromXML(x.ChildNodes)
                    Case "HasTunnelFiller"
                        HasTunnelFiller = x.InnerText
                    Case "TunnelFiller"
                        TunnelFiller.ReadXML(x.ChildNodes)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Writes a TunnelSectionArray element with a count attribute, then each section with its
        ''' position; i starts at -1 and is incremented before use, so the first section is written
        ''' with 0.
        ''' </summary>
        Shared Sub WriteListToXML(ByRef writer As System.Xml.XmlWriter, ByRef sections As List(Of TunnelSection))
            writer.WriteStartElement("TunnelSectionArray")
            writer.WriteAttributeString("count", sections.Count)
            Dim i As Integer = -1
            For Each x In sections
                i += 1
                x.WriteToXML(writer, i)
            Next
            writer.WriteEndElement()
        End Sub

        ''' <summary>
        ''' The list is cleared first, so reading replaces its contents; only TunnelSection children
        ''' become sections, and the count attribute is not consulted.
        ''' </summary>
        Shared Sub ReadXMLlist(ByRef nodes As Xml.XmlNodeList, ByRef sections As List(Of TunnelSection))
            sections.Clear()
            For Each x As Xml.XmlNode In nodes
                Select Case x.LocalName
                    Case "TunnelSection"
                        Dim ts As New TunnelSection(False)
                        ts.ReadFromXML(x.ChildNodes)
                        sections.Add(ts)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Returns the first section whose Tag matches, so with duplicate tags later ones are never
        ''' found; returns Nothing when none match, and getAnalysisSection relies on SectionTag
        ''' matching.
        ''' </summary>
        Shared Function ReturnBasedOnTag(ByRef searchTag As String, ByRef sections As List(Of TunnelSection)) As TunnelSection
            For Each x As TunnelSection In sections
                If x.Tag = searchTag Then Return x
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' Scans in the same order as ReturnBasedOnTag, so both agree on which duplicate wins; -1
        ''' means no match.
        ''' </summary>
        Shared Function ReturnIndexBasedOnTag(ByRef searchTag As String, ByRef sections As List(Of TunnelSection)) As Integer
            Dim i As Integer = -1
            For Each x As TunnelSection In sections
                i += 1
                If x.Tag = searchTag Then Return i
            Next
            Return -1
        End Function


        ''' <summary>
        ''' U.L scales every length field, e.g. U.L = 1000 turns Radius 3.5 into 3500;
        ''' updategenericsection runs after the scaling so it receives the converted values, and
        ''' DoRound is passed only to the filler.
        ''' </summary>
        Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)

            Radius *= U.L
            Width *= U.L
            Height *= U.L
            RadiusHorizontal *= U.L
            RadiusVertical *= U.L
            updategenericsection(Me)
            If SHAPE_TYPE = 15 Then
                Geometry.UpdateUnits(U.L)
            End If
            TunnelFiller.ModifyUnits(U, DoRound)
        End Sub

        ''' <summary>
        ''' SectionModulusEq divided by lining thickness gives a per-volume factor that multiplies
        ''' the ring area; e.g. Radius 3, ti 0.3, wj 7.5 gives area PI·(9 − 7.29) ≈ 5.372 and factor
        ''' 25, so about 134.3. LiningId_final is read for every shape, so it must index the list
        ''' even when 0 is returned. A zero thickness makes the factor infinite or NaN.
        ''' </summary>
        Function ReturnTotalWeigth(ByRef linings As List(Of HelixPile.LiningSection)) As Double
            Dim wj As Double = linings(LiningId_final).SectionModulusEq

            Select Case SHAPE_TYPE
                Case 0
                    Dim ti As Double = linings(LiningId_final).HeightEq
                    Dim rInner As Double = Radius - ti
                    Dim wj_m3 As Double
                    wj_m3 = wj / ti

                    Return PI * (Radius ^ 2 - rInner ^ 2) * wj_m3
                Case 1
                    Dim ti As Double = linings(LiningId_wall).HeightEq
                    ' The inner rectangle is Width − ti by Height − ti; e.g. Width 4, Height 5, ti
                    ' 0.3 gives 20 − 3.7·4.7 = 2.61.
                    Dim thickness As Double = (Width * Height - (Width - ti) * (Height - ti))
                    Dim ww As Double = wj / ti
                    Return thickness * ww

                Case 4
                    Return 0

                Case Else
                    Return 0
            End Select

        End Function

        ''' <summary>
        ''' Same ring areas as ReturnTotalWeigth without the per-volume factor; shapes 2, 3, 4 and
        ''' any other type return the default 0.
        ''' </summary>
        Function ReturnCrossSectionArea(ByRef linings As List(Of HelixPile.LiningSection)) As Double
            Dim wj As Double = linings(LiningId_final).SectionModulusEq
            Dim thickness As Double
            Select Case SHAPE_TYPE
                Case 0
                    Dim ti As Double = linings(LiningId_final).HeightEq
                    Dim rInner As Double = Radius - ti
                    thickness = PI * (Radius ^ 2 - rInner ^ 2)
                Case 1
                    Dim ti As Double = linings(LiningId_wall).HeightEq
                    Dim ww As Double = wj / ti
                    thickness = (Width * Height - (Width - ti) * (Height - ti))
                Case 2
                Case 3
                Case 4
            End Select
            Return thickness
        End Function

        ''' <summary>
        ''' Declared without a return type, so the Double comes back as Object; e.g. Radius 3 and ti
        ''' 0.3 give PI·2.7² ≈ 22.90, and shapes other than 0 and 1 give 0.
        ''' </summary>
        Function ReturnOpeningArea(ByRef linings As List(Of HelixPile.LiningSection))
            Dim OpeningArea As Double = 0
            Select Case SHAPE_TYPE
                Case 0

                    Dim ti As Double = linings(LiningId_final).HeightEq

                    OpeningArea = PI * (Radius - ti) ^ 2
                Case 1

                    Dim ti As Double = linings(LiningId_wall).HeightEq

                    OpeningArea = (Width - ti) * (Height - ti)
                Case 2
                Case 3

                Case 4

            End Select
            Return OpeningArea
        End Function

        ''' <summary>
        ''' For shapes 0 and 1 this equals ReturnOpeningArea plus ReturnCrossSectionArea, since both
        ''' subtract the same inner area.
        ''' </summary>
        Function ReturnFullArea(ByRef linings As List(Of HelixPile.LiningSection)) As Double
            Dim FullArea As Double
            Select Case SHAPE_TYPE
                Case 0

                    Dim ti As Double = linings(LiningId_final).HeightEq

                    FullArea = PI * Radius ^ 2
                Case 1

                    Dim ti As Double = linings(LiningId_wall).HeightEq

                    FullArea = Width * Height
                Case 2
                Case 3

                Case 4

            End Select
            Return FullArea
        End Function

        ''' <summary>
        ''' Shapes other than 0, 1 and 4 reach the end without a Return and yield the Double default
        ''' 0.
        ''' </summary>
        Function ReturnThickness(ByRef linings As List(Of HelixPile.LiningSection)) As Double
            Select Case SHAPE_TYPE
                Case 0

                    Return linings(LiningId_final).HeightEq

                Case 1
                    Return linings(LiningId_wall).HeightEq
                Case 4
                    Return 0
            End Select

        End Function

    End Class

    Partial Public Class TunnelModel
        Public Name As String
        Public Tag As String

        Public CenterX As Double, BaseElevation As Double

        Public Rinter As Double = 50

        Public SectionTag As String
        Public StageParam As New List(Of TunnelInstanceStageProperties)
        Public AltStageParam As New List(Of TunnelInstanceStageProperties)
        Public ExtraStageParam As New List(Of TunnelInstanceStageProperties)

        Public Regions As New List(Of TunnelModelRegion)

        ''' <summary>
        ''' Filled by getAnalysisSection only when ResetResults is True, one entry per qualifying
        ''' region in region order.
        ''' </summary>
        Public SegmentResults As New List(Of HelixPile.TunnelSegmentResults)

        Public ExtraValues As New List(Of Double)
        Public InflowFactors As New List(Of Double)

        Public WaterBoundaries As Integer = 0
        Public Const KindNone As Integer = 0
        Public Const CodeOne As Integer = 1
        Public Const CodeTwo As Integer = 2

        Public Rings As New List(Of SegmentalJointTools.TunnelRing2D)
        Public InternalRings As New List(Of SegmentalJointTools.RingCheckResults)

        Public TBM_PROFILE_TAG As String
        Public CalculateCrackWidths As Boolean

        Public GasketOffsets As New List(Of Double)
        Public GasketRelaxationPercent As Double = 87
        Public GasketMaxDXSLS As Double = 0.003
        Public SpecifyTrackBaseRotation As Boolean = False
        Public UserDefinedTrackBaseRotation As Double = 0
        Public Trains As New List(Of RailwayModel.StageHolder)
        Public FireOptions As New List(Of FireOption)
        Public MinSegmentOffsetDX As Double = 0.003
        Public InternalLineLoads As New List(Of LineLoad)

        ''' <summary>
        ''' Returns the prepared geometry as Object; ResetResults decides whether SegmentResults is
        ''' rebuilt, while ExtraValues and InflowFactors are always reset.
        ''' </summary>
        Function getAnalysisSection(ByVal NumberofTimesteps As Integer, ByRef AllTunnelSections As List(Of TunnelSection), ByVal ResetResults As Boolean)

            Dim ts As HelixPile.genericTunnelSection = TunnelSection.ReturnBasedOnTag(SectionTag, AllTunnelSections).Geometry.copyme
            ' The geometry is sized for the timestep count before any region state or stage data
            ' is written into it.
            ts.redimStg(NumberofTimesteps)
            If ResetResults Then SegmentResults.Clear()
            ExtraValues.Clear()
            InflowFactors.Clear()
            ' The loop runs 0 to NumberofTimesteps inclusive, so N = 3 gives 4 zeros, one more
            ' than the stage indices 0 to N − 1 used below.
            For ip = 0 To NumberofTimesteps
                ExtraValues.Add(0)
                InflowFactors.Add(0)
            Next
            For imr = 0 To Regions.Count - 1
                ' Regions whose Type is 15 get neither state nor result entries.
                If Regions(imr).Type <> 15 Then

                    ' Late-bound Object, so setstate and setdata are resolved at run time.
                    Dim reg As Object = ts.ModelToGenericObject(imr, 0, False)

                    For itt = 0 To NumberofTimesteps - 1
                        reg.setstate(itt) = Regions(imr).IsActive(itt)
                    Next
                    If ResetResults Then
                        ' Only region indices past the last entry of ts.Areas get a result entry;
                        ' e.g. with 2 areas, regions 2 onward do, so SegmentResults indices do not
                        ' match region indices.
                        If imr > ts.Areas.Count - 1 Then
                            SegmentResults.Add(New HelixPile.TunnelSegmentResults)
                            ' Called with True and the new entry's sectionId, this returns mesh
                            ' nodes whose count sizes the result arrays and whose positions are
                            ' copied in.
                            Dim rgs As List(Of HelixPile.MeshNode) = ts.ModelToGenericObject(imr, SegmentResults(SegmentResults.Count - 1).sectionId, True)
                            SegmentResults(SegmentResults.Count - 1).RedimTunnelResults(NumberofTimesteps, rgs.Count)
                            SegmentResults(SegmentResults.Count - 1).addXYcoordinates(rgs)
                            For itt = 0 To NumberofTimesteps - 1
                                SegmentResults(SegmentResults.Count - 1).IsActive(itt) = Regions(imr).IsActive(itt)
                            Next
                        End If
                    End If
                End If
            Next
            ' Stage entries whose StageNumber is NumberofTimesteps or higher are skipped.
            For t = 0 To StageParam.Count - 1
                Dim ts1 = StageParam(t).StageNumber
                If ts1 < NumberofTimesteps Then
                    Dim reg As Object = ts.ModelToGenericObject(StageParam(t).ModelArea, 0, False)

                    ' Area indices write InternalPressure, then with partial deactivation
                    ' PorePressureRatio into the same stage slot and mark that stage active.
                    If StageParam(t).ModelArea <= ts.Areas.Count - 1 Then
                        reg.setdata(ts1) = StageParam(t).InternalPressure

                        If StageParam(t).hasPartialDeactivation Then
                            reg.setdata(ts1) = StageParam(t).PorePressureRatio
                            reg.setstate(ts1) = True
                        End If
                    Else
                        ' For other indices values are written only when the returned object is
                        ' not numeric; with contraction active SoilLossPercent follows
                        ' InternalPressure in the same stage slot.
                        If IsNumeric(reg) = False Then
                            reg.setdata(ts1) = StageParam(t).InternalPressure

                            If StageParam(t).hasActivateContraction Then
                                reg.setdata(ts1) = StageParam(t).SoilLossPercent
                                reg.setstate(ts1) = True
                            End If
                        End If
                    End If
                End If
            Next


            Return ts

        End Function

    End Class

End Module
