' Computes the shaft's section properties for one of three cross-sections chosen by SectionType,
' derives axial and torsional capacities, and refreshes each helix's effective area; it also loads
' attachments from XML, saves the anchor to XML, builds outline coordinate paths and builds
' concrete interaction envelopes. RecalculateBasicProperties sets area, inertia and moduli first,
' then calls RecalcTorsionParameters and the helix update, because both read the values it has
' just stored. Case 0 is an annulus (π/4·(D²−d²)), case 1 a solid square (D²) and case 2 a hollow
' square (D²−d²), where d = D − 2t. Every stored value is rounded with digit counts from
' CountryLookup.Project3D.GeneralInfo.
Option Explicit On
Imports System.Xml

Partial Module CodeTables


    Partial Public Class HelicalAnchor
#Region "WINDOW"



#End Region 'Window


        ''' <summary>
        ''' Rebuilds Attachments from the children of node. Only children whose LocalName equals the
        ''' Lsection resource string become Attachment objects, and all other children are ignored.
        ''' Index is passed ByRef to each ReadFromXML, so any change made there is seen by the next
        ''' child.
        ''' </summary>
        Private Sub ReadHelicalPileConfigurationsXML(ByRef node As System.Xml.XmlNode, ByRef Index As Integer)
            ' Clearing first makes a reload replace the list rather than append to it.
            Me.Attachments.Clear()
            For Each xNode As System.Xml.XmlNode In node.ChildNodes
                Dim NodeName As String = xNode.LocalName
                Select Case NodeName
                    Case My.Resources.Lsection.ToString
                        Dim Value = New Attachment(Index)
                        Call Value.ReadFromXML(xNode, Index)
                        Call Me.Attachments.Add(Value)
                End Select
            Next


        End Sub


        ''' <summary>
        ''' Writes the whole anchor as a standalone UTF-8 XML document by handing the writer to
        ''' WriteToXML with Name as the element name.
        ''' </summary>
        Public Sub SaveXMLFile(ByVal aFileName As String)
            'Create or open a file for writing


            Try  ' If File exist Delete before write on it
                ' DeleteFile throws when the file is missing; any exception from the delete is
                ' swallowed and writing goes ahead.
                My.Computer.FileSystem.DeleteFile(aFileName)
            Catch exeptionReference As System.Exception
                ' no file to remove
            End Try


            ' The writer creates the file, and Close at the end flushes and releases it.
            Dim w As XmlTextWriter = New XmlTextWriter(aFileName, System.Text.Encoding.UTF8)
            'Begin writing output using w,
            w.WriteStartDocument(True)
            Call WriteToXML(w, Me.Name)
            w.WriteEndDocument()
            w.Close()
        End Sub
        ''' <summary>
        ''' ShaftArea starts from a BinaryResources value. Case 0 and any SectionType outside 0–2
        ''' keep that value, case 1 uses the solid area and case 2 uses the full outer square D².
        ''' The chosen value is later passed to every helix.
        ''' </summary>
        Public Sub RecalculateBasicProperties()
            Dim x0 As Double
            Dim ShaftArea As Double = BinaryResources.GetDouble(3)


            Select Case SectionType


                Case 0
                    ' Example with D=3, t=0.25 (d=2.5): area = π/4·(9−6.25) ≈ 2.160, I =
                    ' π·(81−39.06)/64 ≈ 2.059, r = √(I/A) ≈ 0.976, S = π·41.94/(32·3) ≈ 1.372, Z =
                    ' (27−15.625)/6 ≈ 1.896.
                    x0 = Math.PI / 4 * (PipeDiameter ^ 2 - (PipeDiameter - 2 * PipeThickness) ^ 2)          'Xarea
                    CrossSectionArea = Math.Round(x0, CountryLookup.Project3D.GeneralInfo.Precision)
                    x0 = Math.PI * (PipeDiameter ^ 4.0R - (PipeDiameter - 2 * PipeThickness) ^ 4.0R) / 64.0R  'Ixx [in^4]
                    MomentOfInertia = Math.Round(x0, CountryLookup.Project3D.GeneralInfo.SectionDigits)            'Ixx
                    ' Radius of gyration is computed from the already rounded inertia and area, so
                    ' it carries their rounding.
                    x0 = System.Math.Sqrt(MomentOfInertia / CrossSectionArea)     'radio de giro
                    x0 = Math.Round(x0, CountryLookup.Project3D.GeneralInfo.RadiusDigits)
                    Me.RadiusOfGyration = x0
                    x0 = Math.PI * (PipeDiameter ^ 4.0R - (PipeDiameter - 2 * PipeThickness) ^ 4.0R) / (32.0R * PipeDiameter) 'SxxDUCTILE
                    SectionModulusX = Math.Round(x0, CountryLookup.Project3D.GeneralInfo.SectionDigits)
                    x0 = (PipeDiameter ^ 3.0R - (PipeDiameter - 2 * PipeThickness) ^ 3.0R) / 6.0R
                    ' Plastic modulus here is rounded with RadiusDigits, while cases 1 and 2 use
                    ' SectionDigits.
                    PlasticModulusX = Math.Round(x0, CountryLookup.Project3D.GeneralInfo.RadiusDigits)
                    PerimeterUser = PipeDiameter * Math.PI


                Case 1
                    ' Example with D=2: area 4, I = 16/12 ≈ 1.333, r ≈ 0.577, S = 8/6 ≈ 1.333, Z =
                    ' 8/4 = 2, perimeter 8.
                    x0 = PipeDiameter ^ 2
                    CrossSectionArea = Math.Round(x0, CountryLookup.Project3D.GeneralInfo.Precision)
                    ShaftArea = CrossSectionArea
                    x0 = PipeDiameter ^ 4.0R / 12.0R
                    MomentOfInertia = Math.Round(x0, CountryLookup.Project3D.GeneralInfo.SectionDigits)
                    x0 = System.Math.Sqrt(MomentOfInertia / CrossSectionArea)     'radio de giro
                    x0 = Math.Round(x0, CountryLookup.Project3D.GeneralInfo.RadiusDigits)
                    Me.RadiusOfGyration = x0
                    x0 = PipeDiameter ^ 3.0R / 6.0R
                    SectionModulusX = Math.Round(x0, CountryLookup.Project3D.GeneralInfo.SectionDigits)
                    x0 = PipeDiameter ^ 3.0R / 4.0R
                    PlasticModulusX = Math.Round(x0, CountryLookup.Project3D.GeneralInfo.SectionDigits)
                    PerimeterUser = PipeDiameter * 4.0R


                Case 2
                    ' Example with D=4, t=0.5 (d=3): area 16−9 = 7, ShaftArea 16, I = (256−81)/12
                    ' ≈ 14.58, S = (64−27)/6 ≈ 6.17, Z = 16 − 3·1.5² = 9.25. Each Math.Max keeps a
                    ' result from going below zero.
                    x0 = PipeDiameter ^ 2 - (PipeDiameter - 2 * PipeThickness) ^ 2
                    x0 = Math.Max(x0, 0.0R)
                    CrossSectionArea = Math.Round(x0, CountryLookup.Project3D.GeneralInfo.Precision)
                    ShaftArea = PipeDiameter ^ 2
                    x0 = PipeDiameter ^ 4.0R / 12.0R - (PipeDiameter - 2 * PipeThickness) ^ 4.0R / 12.0R
                    x0 = Math.Max(x0, 0.0R)
                    MomentOfInertia = Math.Round(x0, CountryLookup.Project3D.GeneralInfo.SectionDigits)
                    x0 = System.Math.Sqrt(MomentOfInertia / CrossSectionArea)     'radio de giro
                    x0 = Math.Round(x0, CountryLookup.Project3D.GeneralInfo.RadiusDigits)
                    Me.RadiusOfGyration = x0
                    x0 = PipeDiameter ^ 3.0R / 6.0R - (PipeDiameter - 2 * PipeThickness) ^ 3.0R / 6.0R
                    x0 = Math.Max(x0, 0.0R)
                    SectionModulusX = Math.Round(x0, CountryLookup.Project3D.GeneralInfo.SectionDigits)
                    x0 = PipeDiameter ^ 3.0R / 4.0R - (PipeDiameter - 2 * PipeThickness) * (0.5R * PipeDiameter - PipeThickness) ^ 2
                    x0 = Math.Max(x0, 0.0R)
                    PlasticModulusX = Math.Round(x0, CountryLookup.Project3D.GeneralInfo.SectionDigits)
                    PerimeterUser = PipeDiameter * 4.0R


            End Select
            ' Axial capacity is Fy·A·ResistanceFactor. For example, Fy=50, A=2.16 and factor 0.9
            ' give 97.2, and the tip gets the same value.
            ShaftCapacity = Math.Round(YieldStrength * CrossSectionArea * CountryLookup.GeneralInfo().ResistanceFactor, CountryLookup.Project3D.GeneralInfo.RoundingDigits)
            TipCapacity = ShaftCapacity
            ' All three flags are True, so the final AllowPLASTIC block in RecalcTorsionParameters
            ' sets both torques from ElasticModulusXY.
            Call RecalcTorsionParameters(True, True, True)
            ' GetUpperBound is −1 for an empty array, so the loop is skipped.
            For i As Integer = 0 To Helices.GetUpperBound(0)
                Me.Helices(i).AhelixEffective = Helices(i).RecalculateArea(Me.PipeDiameter, CountryLookup.Project3D.GeneralInfo, ShaftArea)
            Next i
        End Sub
        ''' <summary>
        ''' Gross area of the outline with the hollow ignored: πD²/4 for case 0 and D² for cases 1
        ''' and 2. For example, D=3 in case 0 gives about 7.069. Any other SectionType returns the
        ''' same BinaryResources value that RecalculateBasicProperties starts ShaftArea from.
        ''' </summary>
        Public Function ReturnFullShaftArea() As Double


            Select Case SectionType


                Case 0
                    Return Math.Round(Math.PI / 4 * Math.Pow(PipeDiameter, 2.0R), CountryLookup.Project3D.GeneralInfo.Precision)


                Case 1
                    Return Math.Round(Math.Pow(PipeDiameter, 2.0R), CountryLookup.Project3D.GeneralInfo.Precision)


                Case 2
                    Return Math.Round(Math.Max(Math.Pow(PipeDiameter, 2.0R), 0.0R), CountryLookup.Project3D.GeneralInfo.Precision)


            End Select
            Return BinaryResources.GetDouble(3)
        End Function
        ''' <summary>
        ''' Each flag enables one group of assignments. With AllowPLASTIC False, the torques use
        ''' whatever TorsionalConstant is already stored.
        ''' </summary>
        Public Sub RecalcTorsionParameters(ByRef AllowNONLY_E As Boolean, ByRef AllowE_ELASTIC As Boolean, ByRef AllowPLASTIC As Boolean)
            Select Case SectionType


                Case 0
                    ' For the annulus, J = π(D⁴−d⁴)/32 and the torques are
                    ' stress·φ·J/(D/2)·ShearFactor, with Fy for YieldTorque and Fu for Tplastic.
                    If AllowPLASTIC Then TorsionalConstant = Math.PI * (PipeDiameter ^ 4.0R - (PipeDiameter - 2 * PipeThickness) ^ 4.0R) / 32.0R
                    If AllowE_ELASTIC Then YieldTorque = YieldStrength * CountryLookup.GeneralInfo().ResistanceFactor * TorsionalConstant / (0.5R * PipeDiameter) * CountryLookup.GeneralInfo().ShearFactor
                    If AllowNONLY_E Then Tplastic = UltimateStrength * CountryLookup.GeneralInfo().ResistanceFactor * TorsionalConstant / (0.5R * PipeDiameter) * CountryLookup.GeneralInfo().ShearFactor
                    If AllowPLASTIC Then ElasticModulusXY = TorsionalConstant / (0.5R * PipeDiameter)


                Case 1
                    ' Square cases scale (D/2)⁴ by 2.25 and divide by half the width over a
                    ' BinaryResources factor. The square modulus comes from another resource
                    ' factor times D³.
                    If AllowPLASTIC Then TorsionalConstant = 2.25R * (0.5R * PipeDiameter) ^ 4.0R
                    If AllowE_ELASTIC Then YieldTorque = YieldStrength * CountryLookup.GeneralInfo().ResistanceFactor * TorsionalConstant / (0.5R * PipeDiameter / BinaryResources.GetDouble(743)) * CountryLookup.GeneralInfo().ShearFactor
                    If AllowNONLY_E Then Tplastic = UltimateStrength * CountryLookup.GeneralInfo().ResistanceFactor * TorsionalConstant / (0.5R * PipeDiameter / BinaryResources.GetDouble(743)) * CountryLookup.GeneralInfo().ShearFactor
                    If AllowPLASTIC Then ElasticModulusXY = BinaryResources.GetDouble(4151) * PipeDiameter ^ 3.0R


                Case 2
                    If AllowPLASTIC Then TorsionalConstant = 2.25R * ((0.5R * PipeDiameter) ^ 4.0R - (0.5R * (PipeDiameter - 2 * PipeThickness)) ^ 4.0R)
                    If AllowE_ELASTIC Then YieldTorque = YieldStrength * CountryLookup.GeneralInfo().ResistanceFactor * TorsionalConstant / (0.5R * PipeDiameter / BinaryResources.GetDouble(743)) * CountryLookup.GeneralInfo().ShearFactor
                    If AllowNONLY_E Then Tplastic = UltimateStrength * CountryLookup.GeneralInfo().ResistanceFactor * TorsionalConstant / (0.5R * PipeDiameter / BinaryResources.GetDouble(743)) * CountryLookup.GeneralInfo().ShearFactor
                    If AllowPLASTIC Then ElasticModulusXY = BinaryResources.GetDouble(4151) * PipeDiameter ^ 3.0R - BinaryResources.GetDouble(4151) * (PipeDiameter - 2 * PipeThickness) ^ 3.0R


            End Select


            ' When AllowPLASTIC is True, this block overwrites both torques set above with
            ' ElasticModulusXY·Fy·φ·ShearFactor. For example, D=3 and t=0.25 give J ≈ 4.117 and
            ' modulus ≈ 2.745, and with Fy=50, φ=0.9 and shear 0.6 the torque is about 74.1.
            If AllowPLASTIC Then
                ElasticModulusXY = Math.Round(ElasticModulusXY, CountryLookup.Project3D.GeneralInfo.TorsionModulusDigits)
                YieldTorque = ElasticModulusXY * YieldStrength * CountryLookup.GeneralInfo().ResistanceFactor * CountryLookup.GeneralInfo().ShearFactor
                Tplastic = YieldTorque
            End If
            YieldTorque = Math.Round(YieldTorque, CountryLookup.Project3D.GeneralInfo.TorqueDigits)
            ' Tplastic is never left below YieldTorque; for example, 70 against 74.1 becomes 74.1.
            Tplastic = System.Math.Max(YieldTorque, Math.Round(Tplastic, CountryLookup.Project3D.GeneralInfo.TorqueDigits))


        End Sub
        ''' <summary>
        ''' Applies the annulus formulas of case 0 to ExternalPipe. Section modulus and torsional
        ''' constant are delegated to StrutFunctions, and only RecalculateBasicProperties calls
        ''' RecalcTorsionParameters, so this method leaves torques untouched.
        ''' </summary>
        Public Sub RecalculateExternalPipeBasicProperties()
            Dim x0 As Double


            x0 = Math.PI / 4 * (ExternalPipe.OuterDiameter ^ 2 - (ExternalPipe.OuterDiameter - 2 * ExternalPipe.WallThickness) ^ 2)          'Xarea
            ExternalPipe.Area = Math.Round(x0, CountryLookup.Project3D.GeneralInfo.Precision)
            x0 = Math.PI * (ExternalPipe.OuterDiameter ^ 4.0R - (ExternalPipe.OuterDiameter - 2 * ExternalPipe.WallThickness) ^ 4.0R) / 64.0R  'Ixx [in^4]
            ExternalPipe.MomentOfInertia = Math.Round(x0, CountryLookup.Project3D.GeneralInfo.SectionDigits)            'Ixx
            x0 = System.Math.Sqrt(ExternalPipe.MomentOfInertia / ExternalPipe.Area)     'radio de giro
            x0 = Math.Round(x0, CountryLookup.Project3D.GeneralInfo.RadiusDigits)
            ExternalPipe.RadiusOfGyration = x0
            x0 = StrutFunctions.PipeSxx(ExternalPipe.OuterDiameter, ExternalPipe.WallThickness, CountryLookup.Project3D.GeneralInfo.SectionDigits)
            ExternalPipe.SectionModulusXX = Math.Round(x0, CountryLookup.Project3D.GeneralInfo.SectionDigits)
            x0 = (ExternalPipe.OuterDiameter ^ 3.0R - (ExternalPipe.OuterDiameter - 2 * ExternalPipe.WallThickness) ^ 3.0R) / 6.0R
            ExternalPipe.PlasticModulusXX = Math.Round(x0, CountryLookup.Project3D.GeneralInfo.RadiusDigits)
            ExternalPipe.TorsionalConstant = StrutFunctions.PipeJ(ExternalPipe.OuterDiameter, ExternalPipe.WallThickness, BinaryResources.GetInt(17))
        End Sub
        ''' <summary>
        ''' Picks the outline from the outermost element: ExternalPipe first, then the concrete
        ''' section, and only then the shaft. Every branch assigns the result.
        ''' </summary>
        Public Function ReturnCoordinatePath(ByRef PCylc As Double, ByRef PCylt As Double, _
                                             ByRef B As Double,
                                             ByRef ActualFinalYoffset As Double) As List(Of SlabReinforcement.SlabPoint)
            ReturnCoordinatePath = New List(Of SlabReinforcement.SlabPoint)
            '*****************************************************
            If HasExternalPipe Then
                Dim DpCode As Double


                ' Radius value is half the outer diameter scaled by B; for example, OD 6 and B 1
                ' give 3.
                DpCode = ExternalPipe.OuterDiameter * 0.5R * B
                ReturnCoordinatePath = GeometryHelpers.SetCircularNodePath(DpCode, PCylc, PCylt, False)


            ElseIf HasExternalRC Then
                Dim DpCode As Double


                DpCode = ConcreteSection.Height * 0.5R * B
                ReturnCoordinatePath = GeometryHelpers.SetCircularNodePath(DpCode, PCylc, PCylt, False)


            Else


                Select Case SectionType


                    Case 0
                        Dim DpCode As Double


                        DpCode = PipeDiameter * 0.5R * B
                        ReturnCoordinatePath = GeometryHelpers.SetCircularNodePath(DpCode, PCylc, PCylt, False)


                    ' Any SectionType other than 0, squares included, gets a D×D rectangle offset
                    ' by ActualFinalYoffset instead of a circle.
                    Case Else
                        Dim DpCode As Double


                        DpCode = PipeDiameter
                        ReturnCoordinatePath = GeometryHelpers.SetPathRect(DpCode, DpCode, PCylc, PCylt, ActualFinalYoffset, False)


                End Select


            End If
            '**************************************************


        End Function
        ''' <summary>
        ''' Builds PrimaryEnvelope from ConcreteSection with a zero value in the second argument and
        ''' SecondaryEnvelope from a second section using a BinaryResources value there. It then
        ''' copies the primary results into ConcreteSection's arrays. PHI_MAT is computed once and
        ''' shared by both envelope generations.
        ''' </summary>
        Public Sub ParametrizationConcreteDetailedSection(ByVal iType As Integer, ByRef GData As CountryLookup.ProjectModel)
            Me.PrimaryEnvelope = New SectionAnalysis.SectionState
            Dim PHI_MAT As Double
            PHI_MAT = CodeSettings.CodeSetting.Return_PHI_MAT(True, True)
            Me.ConcreteSection.SetFcFy(GData.Concrete, GData.RebarSteel)
            'Assigns the stress specificated by user to the RC_Frame
            Me.ConcreteSection.Pass_Fcd_Fyd(SlabDesign.MaterialCodes(iType))


            PrimaryEnvelope.SetFromConcreteSection(Me.ConcreteSection, 0.0R, True, True, True, 0, True, BinaryResources.GetInt(3), GData.Concrete, GData.RebarSteel, GData.GeneralInfo, GData)
            PrimaryEnvelope.GenerateEnvelope(GData.RebarSteel, GData.Concrete, Me.ConcreteSection, SlabDesign.MaterialCodes(iType), PHI_MAT, GData.GeneralInfo, False, False, 0.0R)


            Dim RCTension = New SectionModule.ConcreteSection(1)
            ' RCTension is passed to ConcreteSection.Copy and then has its materials and design
            ' stresses set on its own.
            ConcreteSection.Copy(RCTension)


            RCTension.SetFcFy(GData.Concrete, GData.RebarSteel)
            RCTension.Pass_Fcd_Fyd(SlabDesign.MaterialCodes(iType))


            Me.SecondaryEnvelope = New SectionAnalysis.SectionState
            SecondaryEnvelope.SetFromConcreteSection(RCTension, BinaryResources.GetDouble(12), True, True, True, 0, True, BinaryResources.GetInt(3), GData.Concrete, GData.RebarSteel, GData.GeneralInfo, GData)


            Dim CopyEnvelope As Boolean = True


            ' CopyEnvelope stays True when there are no steel beams, when HasSteelBeams is False,
            ' or when every beam's section type is 1 or the resource type. The first other type
            ' stops the loop.
            If ConcreteSection.SteelBeams.Count > 0 Then
                If ConcreteSection.HasSteelBeams Then
                    For Each Psb In ConcreteSection.SteelBeams
                        If Psb.SteelSection.Type <> 1 And Psb.SteelSection.Type <> BinaryResources.GetInt(16) Then CopyEnvelope = False : Exit For
                    Next


                End If
            End If
            If CopyEnvelope Then
                ' Reuses the primary strains and capacities instead of running a second
                ' generation.
                GeometryHelpers.Array_Copy(PrimaryEnvelope.Strains, SecondaryEnvelope.Strains)
                GeometryHelpers.Array_Copy(PrimaryEnvelope.Capacities, SecondaryEnvelope.Capacities)
            Else
                SecondaryEnvelope.GenerateEnvelope(GData.RebarSteel, GData.Concrete, RCTension, SlabDesign.MaterialCodes(iType), PHI_MAT, GData.GeneralInfo, False, True, BinaryResources.GetDouble(12))
            End If


            ' The primary results overwrite the section's AxialLoads and BarDiametersY arrays, so
            ' ConcreteSection changes after this call.
            GeometryHelpers.Array_Copy(Me.PrimaryEnvelope.Strains, Me.ConcreteSection.AxialLoads)
            GeometryHelpers.Array_Copy(Me.PrimaryEnvelope.Capacities, Me.ConcreteSection.BarDiametersY)
        End Sub
    End Class




End Module
