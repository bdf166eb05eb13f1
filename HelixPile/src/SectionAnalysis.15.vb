' Computes the axial force and moment capacity of a section reinforced with GFRP laminate bars for
' a given strain state. It also holds formula helpers and the plain data structures used for
' slices, nodes and bars. LocateNeutralAxisGFRP drives the work. It finds where strain changes
' sign between two compression nodes and calls GenerateAllSectionStressStrainsGFRP to fill slice,
' rebar and steel-shape stresses. It then integrates force and moment and scales both by a
' resistance factor. The Drawing2D import serves the GraphicsPath fields in the structures.
Imports System.Drawing.Drawing2D

Partial Module SectionAnalysis


    Partial Public Class SectionState


        ''' <summary>
        ''' Returns Ab, the point where strain changes sign between C1 (strain ec) and C2 (strain
        ''' eo). Through ByRef arguments it reports the factored axial force nA0, the moment nM0,
        ''' phi, Balanced and A0, a clone of PlasticPoint.
        ''' </summary>
        Public Function LocateNeutralAxisGFRP(ByRef ec As Double, ByRef eo As Double, ByRef C1 As sNodeCl, ByRef C2 As sNodeCl, ByRef N As Double,
                                              ByRef M As Double, ByRef cplasticmoment As Double, ByRef A0 As sNodeCl, ByRef nA0 As Double, ByRef nM0 As Double, ByRef Balanced As Boolean,
                                              ByRef CF As ConcreteCodeDefaults.ConcreteCode, ByRef prevIsACI As Boolean, ByRef phi As Double,
                                              ByRef ps As SectionModule.ConcreteSection, ByRef con As MaterialRoutines.Material, ByRef pcin As MaterialLibrary.Laminate, ByRef loadPercent As Double) As sNodeCl
            Dim Cb As Double, C01 As Double, C02 As Double
            Dim pc As Double = 1
            Dim Ab As sNodeCl
            phi = 0.85
            Balanced = False
            nA0 = 0

            Ab = New sNodeCl

            A0 = PlasticPoint.clone
            ' Cb carries the section area into the stress generation.
            Cb = Me.Area

            ' Strain changes sign along C1 to C2 only when eo is non-negative and ec negative, so
            ' Find_InterValPoint locates the point where it equals C02 = 0. Both other cases fall
            ' back to the midpoint of C1 and C2.
            If (eo >= 0 And ec < 0) Then
                C02 = 0
                Find_InterValPoint(C02, C1.x, C1.y, ec, C2.x, C2.y, eo, Ab.x, Ab.y)
            ElseIf (eo <= 0 And ec <= 0) Then
                Ab.x = (C2.x + C1.x) / 2
                Ab.y = (C2.y + C1.y) / 2
            Else
                Ab.x = (C2.x + C1.x) / 2
                Ab.y = (C2.y + C1.y) / 2
            End If

            ' Fills slice, rebar and steel-shape stresses for this strain state before the zero
            ' search and the force and moment integrations that follow.
            Call GenerateAllSectionStressStrainsGFRP(con, pcin, CF, ec, eo, C1, C2, Cb, ps, loadPercent)

            Balanced = Find_ZeroValFromNodes(C1, C2, ec, eo, Ab)
            ' PlasticPoint is cloned again after stress generation, so the A0 passed to the force
            ' integration is the post-generation point.
            A0 = PlasticPoint.clone
            nA0 = IntegrateDetermineResultantForce(A0)
            nM0 = IntegrateMoments(CountryLookup.GeneralInfo())

            ' When eo is positive and rebars exist, the moment is zeroed unless at least one rebar
            ' is flagged IsEdge. Finding an edge bar jumps to CONT01 and keeps nM0.
            If (Not Me.Rebars Is Nothing) Then
                If (Me.Rebars.GetUpperBound(0) >= 0) Then
                    If (eo > 0) Then
                        For i = 0 To Me.Rebars.GetUpperBound(0)
                            If (Me.Rebars(i).IsEdge) Then
                                GoTo CONT01
                            End If
                        Next
                        nM0 = 0
                    End If
                End If
            End If
CONT01:
            C01 = eo
            ' The returned factor becomes phi and scales both force and moment.
            pc = ReturnPHI_GFRP(eo, C01, CF)
            phi = pc
            nA0 = nA0 * pc
            nM0 = nM0 * pc

            Dim max_nf As Double
            max_nf = ACI_ReturnMaxCompressionGFRP(con.CompressiveStrength, prevIsACI, ps)

            ' Compression is negative here, so Max limits the factored compressive force to
            ' max_nf. For example, nA0 = -5000 with max_nf = 4000 becomes -4000, while a tensile
            ' nA0 is unchanged.
            nA0 = Math.Max(nA0, -max_nf)


            ' Display colours of slices and rebars are refreshed for the new stress state before
            ' returning.
            Call SetBackColorsToSlices()
            Call SetBackColorsToRebars()
            Return Ab
        End Function


        ''' <summary>
        ''' Fills stresses and strains for concrete slices, GFRP rebars and steel shapes, all from
        ''' one strain field given by ec at FirstCompNode and eo at SecondCompNode.
        ''' </summary>
        Public Sub GenerateAllSectionStressStrainsGFRP(ByRef con As MaterialRoutines.Material, ByRef pcin As MaterialLibrary.Laminate, ByRef CF As ConcreteCodeDefaults.ConcreteCode, ByRef ec As Double, ByRef eo As Double,
                                                       ByRef FirstCompNode As sNodeCl, ByRef SecondCompNode As sNodeCl, ByRef CB As Double, ByRef ps As SectionModule.ConcreteSection, ByRef loadPercent As Double)


            Dim b1 As Double, b As Double, S As MaterialRoutines.Material
            Dim CalculateType As Integer
            CalculateType = 0


            ' b1 and b are block-stress parameters returned by reference and passed to both the
            ' slice and rebar routines.
            Call Set_BlockStress_Parameters(b1, b, con.CompressiveStrength, CF, CountryLookup.GeneralInfo(), ps.Type)
            ' CalculateType is 3 for ACI codes and 0 otherwise.
            If (CF.IsACI) Then
                CalculateType = 3
            End If

            Call GenerateAllSliceStressStrains(con, CF, ec, eo, FirstCompNode, SecondCompNode, CB, b,
                                               b1, CalculateType)


            Call CalculateAllRebarStressesAndStrainsGFRP(pcin, con, CF, ec, eo, FirstCompNode, SecondCompNode, CB, b,
                                                    b1, CalculateType, loadPercent)


            ' Slice i takes its steel properties from ps.SteelBeams(i), so SteelBeams needs at
            ' least as many entries as Slices. E, Fy and the fixed UltimateStrain 0.184 are
            ' written on each pass.
            If (Not Me.Slices Is Nothing) Then
                For i = 0 To Me.Slices.Count - 1
                    S.ElasticModulus = ps.SteelBeams(i).SteelSection.E
                    S.BaseStrength = ps.SteelBeams(i).SteelSection.Fy
                    S.UltimateStrain = 0.184
                    Call Me.CalculatePolySteelStressStrain(Me.Slices(i), S, CF, ec, eo,
                                                           FirstCompNode, SecondCompNode, CB)
                Next
            End If

        End Sub


        ''' <summary>
        ''' Gives linear-elastic stress for tensile strain, capped at hc times the laminate strength
        ''' for loadPercent. Negative strain gives zero. Example: E = 50000, GetFy = 1000 and hc = 1
        ''' give eMax = 0.02, so e1 = 0.01 returns 500 and e1 = 0.03 returns the cap of 1000.
        ''' </summary>
        Public Function Return_GFRPStressAtStrain(ByRef e1 As Double, ByRef hc As Double, ByRef LC As MaterialLibrary.Laminate, ByRef CB As Double, ByRef loadPercent As Double) As Double
            Dim eMax As Double
            Dim fCurrent As Double

            If (e1 < 0) Then
                Return 0
            End If

            eMax = hc * LC.GetFy(loadPercent) / LC.ElasticModulus
            fCurrent = Math.Abs(e1) * LC.ElasticModulus

            ' Both sides are rounded to 15 decimals before comparing, so a strain within rounding
            ' noise of eMax takes the linear branch, which there equals the cap.
            If (Math.Abs(Math.Round(e1, 15)) <= Math.Round(eMax, 15)) Then
                fCurrent = Math.Abs(Math.Min(Math.Abs(e1), eMax)) * LC.ElasticModulus
            Else
                fCurrent = hc * LC.GetFy(loadPercent)
            End If

            Return fCurrent
        End Function

        ''' <summary>
        ''' Returns a resistance factor from ec relative to BO: 0.65 once ec reaches BO, 0.85 when
        ''' ec is at most 0.002 times BO, otherwise 0.9385 minus ec/BO. The tests run in this order,
        ''' so the first that holds wins.
        ''' </summary>
        Public Function ReturnPHI_GFRP(ByRef ec As Double, ByRef BO As Double, ByRef CF As ConcreteCodeDefaults.ConcreteCode) As Double
            ReturnPHI_GFRP = 0.85

            If (ec >= BO) Then
                Return 0.65
            End If

            If (ec <= 0.002 * BO) Then
                Return 0.85
            End If

            ReturnPHI_GFRP = 0.9385 - ec / BO


            Return ReturnPHI_GFRP
        End Function


        ''' <summary>
        ''' Returns 1.1 - 0.07 fx with a floor of 0.65.
        ''' </summary>
        Public Function CSA_ReturnB1(ByRef f As Double, ByRef conSett As ProjectInfoHelper.ProjectInfo2) As Double
            Dim fx As Double

            fx = f

            ' For a non-SI project, f is first scaled by the ratio of the MaterialTable d entry at
            ' index UnitSystem - 1 to the one at index 1.
            If (conSett.UnitSystem <> UnitConversions.UnitConversion.enumUnitSystem.SI) Then
                fx = fx * UnitConversions.MaterialTable(conSett.UnitSystem - 1).d / UnitConversions.MaterialTable(1).d
            End If

            CSA_ReturnB1 = 1.1 - 0.07 * fx
            CSA_ReturnB1 = Math.Max(0.65, CSA_ReturnB1)
        End Function

        ''' <summary>
        ''' Uses the same conversion as CSA_ReturnB1, then 0.85 - 0.0075 fx floored at 0.65. So fx =
        ''' 20 gives 0.70, and fx = 30 gives 0.625, which is raised to 0.65.
        ''' </summary>
        Public Function CSA_ReturnA1(ByRef f As Double, ByRef conSett As ProjectInfoHelper.ProjectInfo2) As Double
            Dim fx As Double

            fx = f

            If (conSett.UnitSystem <> UnitConversions.UnitConversion.enumUnitSystem.SI) Then
                fx = fx * UnitConversions.MaterialTable(conSett.UnitSystem - 1).d / UnitConversions.MaterialTable(1).d
            End If

            CSA_ReturnA1 = 0.85 - 0.0075 * fx
            CSA_ReturnA1 = Math.Max(0.65, CSA_ReturnA1)
        End Function

        ''' <summary>
        ''' Computes factored axial compression capacity from concrete, primary rebar, secondary
        ''' rebar and steel shapes, scaled by conSett.Ratio.
        ''' </summary>
        Public Function CSA_ReturnMaxCompression(ByRef fc As Double, ByRef fy As Double, ByRef Ru As Double, ByRef ps As SectionModule.ConcreteSection, ByRef conSett As ProjectInfoHelper.ProjectInfo2) As Double
            Dim Ast As Double, Asp As Double
            Dim fps As Double
            Dim Phi As Double, A1 As Double, dp As Double, ag As Double

            Ast = 0
            fps = 0
            ' Gross area is taken from the first contour of Me.Slice.
            ag = Me.Slice.Contours(0).calcArea
            A1 = CSA_ReturnA1(fc, conSett)

            If (Not Rebars Is Nothing) Then
                For i = 0 To Rebars.GetUpperBound(0)
                    Ast += Rebars(i).NodeMaterial.SteelArea
                Next
            End If

            ' Asp and dp start at the default zero for locals. dp sums the Compression field of
            ' the secondary bars and is subtracted from the capacity.
            If (Not SecondaryRebars Is Nothing) Then
                For i = 0 To SecondaryRebars.GetUpperBound(0)
                    Asp += SecondaryRebars(i).NodeMaterial.SteelArea
                    dp += SecondaryRebars(i).Compression
                Next
            End If

            If (Me.Slices.Count > 0) Then
                For i = 0 To Me.Slices.Count - 1
                    ' Interior steel shapes contribute (Fy - fc) times their area, offsetting
                    ' concrete that ag still counts over them. Other shapes contribute full Fy
                    ' times area.
                    If (Not ps.SteelBeams(i).IsInterior) Then
                        fps += ps.SteelBeams(i).SteelSection.Fy * ps.SteelBeams(i).SteelSection.A
                    Else
                        fps += (ps.SteelBeams(i).SteelSection.Fy - fc) * ps.SteelBeams(i).SteelSection.A
                    End If
                Next
            End If

            ' Phi is 1 by default and 0.9 when Ru equals 3. Any secondary bar area sets it to
            ' 0.85, overriding the Ru case.
            Phi = 1
            If (Ru = 3) Then
                Phi = 0.9
            End If
            If (Asp > 0) Then
                Phi = 0.85
            End If
            ' Concrete acts on the net area ag - Ast - Asp at 0.66 A1 fc. Primary bars add 0.85 fy
            ' Ast and steel shapes add 0.9 fps.
            CSA_ReturnMaxCompression = (0.66 * A1 * fc * (ag - Ast - Asp) + 0.85 * fy * Ast + 0.9 * fps) * conSett.Ratio - dp

            CSA_ReturnMaxCompression = Phi * CSA_ReturnMaxCompression

        End Function

    End Class

    ''' <summary>
    ''' Per-slice record holding its element nodes with their count, area, owning node, display
    ''' colour and integrated result.
    ''' </summary>
    Public Structure SliceData
        Friend Elements() As NodePoint
        Friend Count As Integer
        Friend area As Double
        Friend Owner As NodePoint
        Public Color As Color
        Public Resultant As SliceResult
    End Structure


    ''' <summary>
    ''' Strain, stress and force stored for one slice.
    ''' </summary>
    Public Structure SliceResult
        Dim Strain As Double
        Dim Stress As Double
        Dim Force As Double
    End Structure

    ''' <summary>
    ''' A named node with coordinates and bar-layout attributes.
    ''' </summary>
    Public Structure NodePoint
        Friend name As String
        Friend x, y, z As Double
        Friend BarCount As Integer
        Friend BarIndex As Integer
        Friend Layer As Integer
        Friend Group As Integer
        Friend IsActive As Boolean
        Dim Diameter As Double
        Dim Spacing As Double
        Dim Load As Double
        Dim Depth As Double
    End Structure

    ''' <summary>
    ''' Per-bar record combining position, bar material, force and moment results and drawing data.
    ''' IsEdge is the flag LocateNeutralAxisGFRP checks before zeroing the moment.
    ''' </summary>
    Public Structure RebarPoint
        Dim X As Double
        Dim Y As Double
        Dim NodeMaterial As SlabDesign.Rebar
        Dim Elongation As Double
        Dim Width As Double
        Dim Height As Double
        Dim Shift As Double
        Dim Factor As Double
        Dim IsEdge As Boolean
        Dim Offset As Double
        Dim Tint As Color
        Dim Tension As Double
        Dim Compression As Double
        Dim Curvature As Double
        Dim Area As Double
        Dim Moment As Double
        Dim Weight As Double
        Dim Path As GraphicsPath
        Dim IsFixed As Boolean
        Dim Describe As String
        Dim Caption As String
        Dim Index As Integer
        Dim Total As Integer
        Dim Order As Integer
        Dim IsSelected As Boolean
    End Structure

    ''' <summary>
    ''' A group of section points with its boundary path, bar material, display flags and scale.
    ''' </summary>
    Public Structure SliceGroup
        Dim POS() As sNodeCl
        Dim Boundary As GraphicsPath
        Dim IsCircular As Boolean
        Dim Material As SlabDesign.Rebar
        Dim IsVisible As Boolean
        Dim Describe As String
        Dim Title As String
        Dim PointCount As Integer
        Dim Scale As Double
    End Structure

    ''' <summary>
    ''' Layout of a set of bars of one material with count, diameter, spacing, grid row and column,
    ''' and position.
    ''' </summary>
    Public Structure BarGeometry

        Dim Material As SlabDesign.Rebar
        Dim nBars As Integer
        Dim Diameter As Double
        Dim Spacing As Double
        Dim Row As Integer
        Dim Column As Integer
        Dim X As Double
        Dim Y As Double

    End Structure

End Module
