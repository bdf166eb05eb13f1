' Computes, saves and loads the section properties of a helical anchor shaft whose cross-section
' is picked by SectionType: 0 is a round tube, 1 is a solid square and 2 is a hollow square, each
' sized by Dp and Tp. RecalculateBasicProperties derives the area, inertia, radius of gyration,
' elastic and plastic moduli, perimeter and axial capacity. It then calls RecalcTorsionParameters
' and resizes every plate's effective area. OpenFromXML reads the saved state and rescales it when
' the file's unit system differs from the project's, and SaveXMLFile writes it back. Other members
' build outline paths for drawing and bending envelopes for a concrete section about two axes.
Imports System.Math
Imports System.Windows.Forms
Imports HelixPile.MOD_2Dpolygon
Imports HelixPile.Mod_Functions
Imports HelixPile.MOD_3D_Project
Imports HelixPile.MOD_SectionGeometry
Imports HelixPile.MOD_ConcreteSections
Imports HelixPile.MOD_ConcreteDetailSection
Imports HelixPile.MOD_CircularSegments


Imports HelixPile.MOD_PileFins
Imports HelixPile.RebarSteel
Imports HelixPile.MOD_tables
Imports HelixPile.MOD_NewDrawingFunctions
Imports HelixPile.MOD_SectionDrawFunctions
Imports HelixPile.MOD_3DDraw

Partial Module MOD_Helical
    Partial Public Class Helical_Anchor




        '0----------PIPE
        '1----------SOLID
        '2----HSS

        Function Return_HelixStringSummary(ByVal OptFull As Boolean) As String 'helix
            ' Any runtime error jumps to err_, so a partly built or empty MyStr becomes "N/A". For
            ' example, SectionType 0 with Dp 3.5, Tp 0.3 and RoundDX 2 gives "PP3.5x0.3 " followed
            ' by the text of the parameterless overload.
            Dim MyStr As String
            On Error GoTo err_
            Select Case SectionType
                Case 0
                    MyStr = "PP" & Round(Dp, MOD_3D_Project.Project3D.GeneralInfo.RoundDX) & "x" & Round(Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundDX)
                Case 1
                    MyStr = "SS" & Round(Dp, MOD_3D_Project.Project3D.GeneralInfo.RoundDX)
                Case 2
                    MyStr = "HS" & Round(Dp, MOD_3D_Project.Project3D.GeneralInfo.RoundDX) & "x" & Round(Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundDX)

            End Select
            MyStr = MyStr & " " & Return_HelixStringSummary()

err_:

            ' In VB a Nothing string compares equal to "", so an unset MyStr also falls back to
            ' "N/A".
            If MyStr = "" Then
                MyStr = "N/A"
            End If

            Return MyStr
        End Function


        Public Sub SaveXMLFile(myFile1 As String)
            Dim writer As System.Xml.XmlTextWriter
            Try
                ' Any existing file is removed first, and failures here, such as the file not
                ' existing, are ignored.
                My.Computer.FileSystem.DeleteFile(myFile1)
            Catch ex As Exception

            End Try

            ' The file is UTF-8, and WriteStartDocument(True) marks it standalone.
            writer = New System.Xml.XmlTextWriter(myFile1, System.Text.Encoding.UTF8)
            writer.WriteStartDocument(True)

            ' The whole object is serialized by WriteToXML under an element named after Me.Name,
            ' and Close below flushes it to disk.
            Me.WriteToXML(writer, Me.Name)

            writer.WriteEndDocument()
            writer.Close()
        End Sub
        ''' <summary>
        ''' Returns True only if the read and any unit conversion finish without error, because On
        ''' Error jumps past the assignment at the end. IsCalculated is cleared so earlier results
        ''' are not reused.
        ''' </summary>
        Public Function OpenFromXML(ByRef WorkingDir As String) As Boolean 'open filepath
            On Error GoTo err1
            Dim CompatibilityMode As Integer
            Dim nodelist As System.Xml.XmlNodeList
            Dim myNode As System.Xml.XmlNode
            Dim MyStr As String
            OpenFromXML = False
            IsCalculated = False
            MyStr = "/HelicalSection"
            ' Only nodes named HelicalSection under the document root are passed to ReadFromXML,
            ' which also receives CompatibilityMode for the unit check below.
            nodelist = MOD_DesignSection.ReturnXmlNodeList(WorkingDir, MyStr)
            '---start a check to see if numeric nodes match
            For Each myNode In nodelist
                If myNode.LocalName = "HelicalSection" Then
                    ReadFromXML(myNode, CompatibilityMode)
                End If

            Next myNode

            'resolve unit system
            If CompatibilityMode <> MOD_3D_Project.GeneralInfo.UnitSystem Then
                Dim MyUnitConversion As UnitConversions.UnitConversion
                Dim b As Boolean
                ' UnitConvert is indexed with the unit system minus one, so unit system values
                ' start at 1. The converter maps the file's units to the project's, and
                ' ModifyUnits rescales the loaded values.
                MyUnitConversion = ModMain.DetermineUnitConvertor(UnitConvert(CompatibilityMode - 1), UnitConvert(MOD_3D_Project.GeneralInfo.UnitSystem - 1))
                b = True
                ModifyUnits(MyUnitConversion, b)
            End If


            OpenFromXML = True
err1:
        End Function

        ''' <summary>
        ''' pa carries the full outer area to each plate's RecalculateArea: it is the net area for
        ''' the solid square, Dp^2 for the hollow square, and stays -1 for the tube.
        ''' </summary>
        Public Sub RecalculateBasicProperties()
            Dim myArea As Double
            Dim pa As Double = -1


            Select Case SectionType
                Case 0
                    ' Tube with inner diameter Dp-2Tp. For example, Dp 3.5 and Tp 0.3 give A =
                    ' π/4·(12.25−8.41) ≈ 3.016, I ≈ 3.894 and r ≈ 1.136.
                    myArea = PI / 4 * (Dp ^ 2 - (Dp - 2 * Tp) ^ 2)
                    A = Round(myArea, MOD_3D_Project.Project3D.GeneralInfo.RoundA)
                    myArea = PI * (Dp ^ 4 - (Dp - 2 * Tp) ^ 4) / 64

                    I = Round(myArea, MOD_3D_Project.Project3D.GeneralInfo.RoundIX)
                    myArea = Round(Math.Sqrt(I / A), MOD_3D_Project.Project3D.GeneralInfo.RoundDX)
                    r = myArea

                    ' Equals 2I/Dp, the elastic modulus about the centroid; with the numbers above
                    ' it is about 2.225.
                    myArea = PI * (Dp ^ 4 - (Dp - 2 * Tp) ^ 4) / (32 * Dp)
                    Sxx = Round(myArea, MOD_3D_Project.Project3D.GeneralInfo.RoundIX)

                    ' Plastic modulus of a thin tube, (D³−d³)/6.
                    myArea = ((Dp ^ 3 - (Dp - 2 * Tp) ^ 3) / 6)
                    Zxx = Round(myArea, MOD_3D_Project.Project3D.GeneralInfo.RoundDX)

                    PerimeterUser = Dp * PI

                Case 1
                    ' Solid square of side Dp. For example, Dp 1.5 gives A 2.25, I ≈ 0.4219, r ≈
                    ' 0.433, S ≈ 0.5625 and Z ≈ 0.844.
                    myArea = Dp ^ 2
                    A = Round(myArea, MOD_3D_Project.Project3D.GeneralInfo.RoundA)
                    pa = A
                    myArea = ((Dp) ^ 4) / 12
                    I = Round(myArea, MOD_3D_Project.Project3D.GeneralInfo.RoundIX)
                    myArea = Round(Math.Sqrt(I / A), MOD_3D_Project.Project3D.GeneralInfo.RoundDX)
                    r = myArea

                    myArea = Dp ^ 3 / 6
                    Sxx = Round(myArea, MOD_3D_Project.Project3D.GeneralInfo.RoundIX)
                    myArea = Dp ^ 3 / 4
                    Zxx = Round(myArea, MOD_3D_Project.Project3D.GeneralInfo.RoundIX)
                    PerimeterUser = Dp * 4


                Case 2
                    ' Hollow square, taken as the outer square minus an inner square of side
                    ' Dp−2Tp. Each result is clamped at zero so an oversized Tp cannot give
                    ' negative properties.
                    myArea = Dp ^ 2 - (Dp - 2 * Tp) ^ 2
                    myArea = Math.Max(myArea, 0.0#)
                    A = Round(myArea, MOD_3D_Project.Project3D.GeneralInfo.RoundA)
                    pa = Dp ^ 2
                    myArea = ((Dp) ^ 4) / 12 - (Dp - 2 * Tp) ^ 4 / 12
                    myArea = Math.Max(myArea, 0.0#)
                    I = Round(myArea, MOD_3D_Project.Project3D.GeneralInfo.RoundIX)
                    myArea = Round(Math.Sqrt(I / A), MOD_3D_Project.Project3D.GeneralInfo.RoundDX)
                    r = myArea

                    myArea = Dp ^ 3 / 6 - (Dp - 2 * Tp) ^ 3 / 6
                    myArea = Math.Max(myArea, 0.0#)
                    Sxx = Round(myArea, MOD_3D_Project.Project3D.GeneralInfo.RoundIX)
                    ' With b = Dp−2Tp, the subtracted term b·(b/2)² equals b³/4, so this is the
                    ' outer plastic modulus minus the inner one.
                    myArea = Dp ^ 3 / 4 - (Dp - 2 * Tp) * (0.5 * Dp - Tp) ^ 2
                    myArea = Math.Max(myArea, 0.0#)
                    Zxx = Round(myArea, MOD_3D_Project.Project3D.GeneralInfo.RoundIX)
                    PerimeterUser = Dp * 4

            End Select

            ' Axial shaft capacity is Fy·A·ConvFY; for example, Fy 50, A 3.016 and ConvFY 1 give
            ' about 150.8. QuT takes the same value.
            Qshaft = Round(Fy * A * MOD_3D_Project.GeneralInfo.ConvFY, MOD_3D_Project.Project3D.GeneralInfo.RoundF)
            QuT = Qshaft
            'recalculate plate parameters

            RecalcTorsionParameters(True, True, True)

            ' Must run after A is set, since pa for the solid section is the freshly rounded A.
            For iPlate As Integer = 0 To MyPlates.GetUpperBound(0)
                MyPlates(iPlate).AhelixEffective = MyPlates(iPlate).RecalculateArea(Dp, MOD_3D_Project.Project3D.GeneralInfo, pa)
            Next iPlate
        End Sub
        ''' <summary>
        ''' Returns the gross area inside the outer boundary, ignoring the wall; for example, a tube
        ''' with Dp 3.5 gives about 9.621. Any SectionType other than 0 to 2 returns -1.
        ''' </summary>
        Public Function ReturnFullShaftArea() As Double
            Dim pa As Double = -1
            Dim myarea As Double


            Select Case SectionType
                Case 0
                    pa = Round(PI / 4 * Dp ^ 2, MOD_3D_Project.Project3D.GeneralInfo.RoundA)

                Case 1
                    pa = Round(Dp ^ 2, MOD_3D_Project.Project3D.GeneralInfo.RoundA)
                Case 2
                    myarea = Dp ^ 2
                    myarea = Math.Max(myarea, 0.0#)
                    pa = Round(myarea, MOD_3D_Project.Project3D.GeneralInfo.RoundA)
            End Select
            Return pa
        End Function

        ''' <summary>
        ''' With OptCalcJ set, J and Sxy are recomputed and the Ty and Tplastic from the per-type
        ''' formulas are replaced by Sxy·Fy. The per-type formulas, which use J and Fu, therefore
        ''' only take effect when OptCalcJ is False.
        ''' </summary>
        Public Sub RecalcTorsionParameters(ByRef OptPlastic As Boolean, ByRef OptYield As Boolean, ByRef OptCalcJ As Boolean)
            Select Case SectionType
                Case 0 'hollow section
                    ' Polar moment of the tube, π(D⁴−d⁴)/32, with the torsional modulus J/(Dp/2).
                    If OptCalcJ = True Then J = PI * (Dp ^ 4 - (Dp - 2 * Tp) ^ 4) / 32
                    If OptYield = True Then Ty = Fy * MOD_3D_Project.GeneralInfo.ConvFY * J / (0.5 * Dp) * MOD_3D_Project.GeneralInfo.ConvDX
                    If OptPlastic = True Then Tplastic = Fu * MOD_3D_Project.GeneralInfo.ConvFY * J / (0.5 * Dp) * MOD_3D_Project.GeneralInfo.ConvDX

                    If OptCalcJ = True Then
                        Sxy = J / (0.5 * Dp)
                    Else

                    End If
                Case 1 'solid
                    ' Square-section approximations: J = 2.25·(Dp/2)⁴ and Sxy = 0.208·Dp³. The
                    ' divisor 0.5·Dp/0.707 is about 0.707·Dp, roughly half the diagonal.
                    If OptCalcJ = True Then J = 2.25 * (0.5 * Dp) ^ 4
                    If OptYield = True Then Ty = Fy * MOD_3D_Project.GeneralInfo.ConvFY * J / (0.5 * Dp / 0.707) * MOD_3D_Project.GeneralInfo.ConvDX
                    If OptPlastic = True Then Tplastic = Fu * MOD_3D_Project.GeneralInfo.ConvFY * J / (0.5 * Dp / 0.707) * MOD_3D_Project.GeneralInfo.ConvDX

                    If OptCalcJ = True Then
                        Sxy = 0.208 * Dp ^ 3
                    Else

                    End If
                Case 2 'hss
                    ' Hollow square is treated as the outer solid square minus the inner one.
                    If OptCalcJ = True Then J = 2.25 * ((0.5 * Dp) ^ 4 - (0.5 * (Dp - 2 * Tp)) ^ 4)
                    If OptYield = True Then Ty = Fy * MOD_3D_Project.GeneralInfo.ConvFY * J / (0.5 * Dp / 0.707) * MOD_3D_Project.GeneralInfo.ConvDX
                    If OptPlastic = True Then Tplastic = Fu * MOD_3D_Project.GeneralInfo.ConvFY * J / (0.5 * Dp / 0.707) * MOD_3D_Project.GeneralInfo.ConvDX

                    If OptCalcJ = True Then
                        Sxy = 0.208 * Dp ^ 3 - 0.208 * (Dp - 2 * Tp) ^ 3
                    End If
            End Select
            ' For example, a tube with Dp 3.5 and Tp 0.3 gives J ≈ 7.79 and Sxy ≈ 4.45, so Fy 50
            ' with unit factors of 1 gives Ty ≈ 222.5.
            If OptCalcJ = True Then
                Sxy = Round(Sxy, MOD_3D_Project.Project3D.GeneralInfo.RoundSX)
                Ty = Sxy * Fy * MOD_3D_Project.GeneralInfo.ConvFY * MOD_3D_Project.GeneralInfo.ConvDX
                Tplastic = Ty
            End If

            Ty = Round(Ty, MOD_3D_Project.Project3D.GeneralInfo.RoundM)
            ' Keeps Tplastic from ever being below Ty.
            Tplastic = Math.Max(Ty, Round(Tplastic, MOD_3D_Project.Project3D.GeneralInfo.RoundM))


        End Sub


        ''' <summary>
        ''' Uses the same tube formulas as the shaft for the external pipe, but Sxx and J come from
        ''' the PipeSxx and PipeJ helpers.
        ''' </summary>
        Public Sub RecalculateExternalPipeBasicProperties()
            Dim myarea As Double


            myarea = PI / 4 * (ExternalPipe.Dp ^ 2 - (ExternalPipe.Dp - 2 * ExternalPipe.Tp) ^ 2)


            ExternalPipe.A = Round(myarea, MOD_3D_Project.Project3D.GeneralInfo.RoundA)
            myarea = PI * (ExternalPipe.Dp ^ 4 - (ExternalPipe.Dp - 2 * ExternalPipe.Tp) ^ 4) / 64


            ExternalPipe.I = Round(myarea, MOD_3D_Project.Project3D.GeneralInfo.RoundIX)
            myarea = Round(Math.Sqrt(ExternalPipe.I / ExternalPipe.A), MOD_3D_Project.Project3D.GeneralInfo.RoundDX)
            ExternalPipe.r = myarea

            myarea = PipeSxx(ExternalPipe.Dp, ExternalPipe.Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundIX)
            ExternalPipe.Sxx = Round(myarea, MOD_3D_Project.Project3D.GeneralInfo.RoundIX)

            myarea = ((ExternalPipe.Dp ^ 3 - (ExternalPipe.Dp - 2 * ExternalPipe.Tp) ^ 3) / 6)
            ExternalPipe.Zxx = Round(myarea, MOD_3D_Project.Project3D.GeneralInfo.RoundDX)


            ExternalPipe.J = PipeJ(ExternalPipe.Dp, ExternalPipe.Tp, 6)


        End Sub

        ''' <summary>
        ''' Outline priority is an external pipe, then an external RC section drawn as a circle of
        ''' diameter RC.Height, then the shaft itself. A tube gives a circle, and every other type
        ''' gives a Dp-by-Dp square rotated by THETArad. All sizes are scaled by convDX and placed
        ''' at the offsets, and THETArad affects only the square.
        ''' </summary>
        Public Function ReturnCoordinatePath(ByRef offSetX As Double, ByRef offsetY As Double, ByRef convDX As Double, ByRef THETArad As Double) _
            As List(Of SlabReinforcement.SlabPoint)
            Dim Rp, L As Double
            Dim ExternalPipePath As New List(Of SlabReinforcement.SlabPoint)
            If HasExternalPipe = True Then
                Rp = ExternalPipe.Dp * 0.5 * convDX
                'exteranl pipe
                ExternalPipePath = SetCircularNodePath(Rp, offSetX, offsetY, True)

            ElseIf HasExternalRC = True Then
                Rp = RC.Height * 0.5 * convDX
                'exteranl pipe
                ExternalPipePath = SetCircularNodePath(Rp, offSetX, offsetY, True)

            Else
                Select Case SectionType
                    Case 0
                        Rp = Dp * 0.5 * convDX
                        ExternalPipePath = SetCircularNodePath(Rp, offSetX, offsetY, True)
                    Case Else
                        'solid does not require to subtract tp
                        L = (Dp) * convDX
                        ExternalPipePath = SetPathRect(L, L, offSetX, offsetY, THETArad, True)

                End Select
            End If

            For Each N As SlabReinforcement.SlabPoint In ExternalPipePath

            Next
            Return ExternalPipePath

        End Function

        ''' <summary>
        ''' Builds strain and capacity envelopes for RC about 0 rad in DetailedSection and about π/2
        ''' in DetailedSectionYY, both using the design factor PHI_MAT.
        ''' </summary>
        Public Sub ParametrizationConcreteDetailedSection(ConcCodeIndex As Integer)

            Dim PHI_MAT As Double
            DetailedSection = New SectionAnalysis.SectionState

            PHI_MAT = GFRP_DesignCode.Return_PHI_MAT(True, True) 'to design

            ' Material strengths are set first, then the design strengths of the selected concrete
            ' code, before the section state reads RC.
            RC.SetFcFy(ModMain.Concrete, ModMain.RebarSteel)
            RC.Pass_Fcd_Fyd(ConcreteCodes(ConcCodeIndex))
            DetailedSection.SetFromConcreteSection(RC, 0, True, True, True, 0, True, 2, ModMain.Concrete, ModMain.RebarSteel, MOD_3D_Project.Project3D.GeneralInfo)
            DetailedSection.GenerateEnvelope(ModMain.RebarSteel, ModMain.Concrete, RC, ConcreteCodes(ConcCodeIndex), PHI_MAT, MOD_3D_Project.Project3D.GeneralInfo, False, False, 0)


            ' The Y-Y analysis works on SC, a second ConcreteSection filled by RC.Copy and given
            ' the same strengths.
            Dim SC As SectionModule.ConcreteSection = New SectionModule.ConcreteSection(1)
            Dim Ismatrixarray As Boolean
            RC.Copy(SC)
            SC.SetFcFy(ModMain.Concrete, ModMain.RebarSteel)
            SC.Pass_Fcd_Fyd(ConcreteCodes(ConcCodeIndex))

            DetailedSectionYY = New SectionAnalysis.SectionState
            DetailedSectionYY.SetFromConcreteSection(SC, PI / 2, True, True, True, 0, True, 2,
                                            ModMain.Concrete, ModMain.RebarSteel, MOD_3D_Project.Project3D.GeneralInfo)
            ' When there are no steel beams, or every beam's section type is 1 or 5, the Y-Y
            ' envelope is copied from the X-X arrays. Any other type forces a separate envelope at
            ' π/2.
            Ismatrixarray = True

            If RC.SteelBeams.Count > 0 Then
                If RC.HasSteelBeams = True Then
                    For Each BM As PositionedSteelBeam In RC.SteelBeams
                        If BM.SteelSection.Type <> 1 Then
                            If BM.SteelSection.Type <> 5 Then
                                Ismatrixarray = False

                                Exit For
                            End If
                        End If
                    Next BM
                End If
            End If

            If Ismatrixarray = True Then
                Array_Copy(DetailedSection.Strains, DetailedSectionYY.Strains)
                Array_Copy(DetailedSection.Capacities, DetailedSectionYY.Capacities)
            Else
                DetailedSectionYY.GenerateEnvelope(ModMain.RebarSteel, ModMain.Concrete, SC, ConcreteCodes(ConcCodeIndex), PHI_MAT, MOD_3D_Project.Project3D.GeneralInfo, False, True, Math.PI / 2)
            End If

            ' The X-X strains and capacities are stored into RC's AxialLoads and BarDiametersY
            ' arrays.
            Array_Copy(DetailedSection.Strains, RC.AxialLoads)
            Array_Copy(DetailedSection.Capacities, RC.BarDiametersY)
        End Sub

    End Class

End Module
