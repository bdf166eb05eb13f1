Partial Module WallDesign
    ''' <summary>
    ''' Runs an arching check for an SPTC wall. The gap between pile sections sets an arch span
    ''' archWidth; three points fitted by a helper give an inner radius, and the arch thickness
    ''' added to it gives the outer radius. Curved-section properties, concrete strengths, a shear
    ''' capacity and a section modulus are computed once. Then, for each active stage, the peak
    ''' lateral stress gives a span ratio and a combined bending-plus-thrust fibre-stress ratio.
    ''' Each ratio is scaled by the stage safety factor and stored in solver.RES. wallIndex picks
    ''' the wall in section.Walls, and progress goes to logWriter when one is given.
    ''' </summary>
    Public Sub SPTC_Wall_CheckArching(ByRef wallData As Wall, ByRef section As SummaryTableBuilder.DesignSection, ByRef solver As WallAnalysis.WallSolver, ByRef logWriter As FileUtilities.LogFile, ByRef project As CountryLookup.ProjectModel, ByRef wallIndex As Integer)
        Dim leftX, midX, rightX, leftY, midY, rightY, centerX, centerY, innerRadius, outerRadius As Double
        Dim depthOP, centroidRadius, neutralRadius, eccentricity, sectionArea, outerFiber, innerFiber As Double
        Dim lateralStress, bendingMoment, axialForce, minStress, maxStress, archAngle As Double
        Dim tensileStrength, compressiveStrength, shearStrength, shearCapacity, wallWidth, sectionModulus, factorOfSafety As Double
        Dim archWidth As Double
        Dim message As String = ""
        archWidth = wallData.S
        message = "Define Radius of Arching of loose Cohisionless Soil" & ControlChars.NewLine
        message &= "Radius of Arching = Natural repose of side soil" & ControlChars.NewLine
        message &= "          --> 45+Angle of friction /2" & ControlChars.NewLine
        ' Span archWidth is S less the member width scaled by project.GeneralInfo.x. The member
        ' width is the diameter D for beam type 1, the flange width bf otherwise, or bf plus
        ' ChannelOffset for a double channel. S = 3, D = 1 and x = 1 give 2. The span is also
        ' stored in solver.RES.cv.
        If wallData.UseDoubleChannel = False Then
            If wallData.Beam.Type = 1 Then
                archWidth = archWidth - (wallData.Beam.D) * project.GeneralInfo.x
                message &= "Width of diameter = " & Math.Round(archWidth, 3) & project.GeneralInfo.pan & " ft"
            Else
                archWidth = archWidth - (wallData.Beam.bf) * project.GeneralInfo.x
                message &= "Width of diameter = " & Math.Round(archWidth, 3) & project.GeneralInfo.pan & " ft"
            End If
        Else
            archWidth = archWidth - (wallData.Beam.bf + wallData.ChannelOffset) * project.GeneralInfo.x
            message &= "Width of diameter = " & Math.Round(archWidth, 3) & project.GeneralInfo.pan & " ft"
        End If
        If logWriter IsNot Nothing Then logWriter.WriteMSG(message)
        ' leftX and rightX are equal and opposite, so the end points sit symmetrically about midX.
        leftX = -archWidth / BinaryResources.GetDouble(11)
        midX = BinaryResources.GetDouble(8)
        rightX = archWidth / BinaryResources.GetDouble(11)
        solver.RES.cv = archWidth
        Dim archThickness As Double = wallData.Width * BinaryResources.GetDouble(248)
        ' Arch thickness depends on the beam type. Type 1 uses the wall width less the diameter,
        ' both scaled by the same constant, capped at that multiple of the width. Other types use
        ' D less the flanges times x, capped by another multiple of the width, and also set the
        ' end depth leftY. For type 1, leftY keeps its Double default of 0, so both end points lie
        ' on the x axis.
        Select Case wallData.Beam.Type
            Case 1
                archThickness = BinaryResources.GetDouble(17) * wallData.Width - BinaryResources.GetDouble(17) * wallData.Beam.D * section.ProjectInfo.x
                archThickness = Math.Min(archThickness, BinaryResources.GetDouble(17) * wallData.Width)
            Case Else
                archThickness = (wallData.Beam.D - wallData.Beam.tf * BinaryResources.GetDouble(11)) * section.ProjectInfo.x
                archThickness = Math.Min(archThickness, BinaryResources.GetDouble(234) * wallData.Width)
                leftY = -((wallData.Beam.D / BinaryResources.GetDouble(11)) - wallData.Beam.tf) * section.ProjectInfo.x
        End Select
        ' midY is the width over a fixed constant less the arch thickness, and rightY copies leftY
        ' so the two end points mirror each other.
        midY = wallData.Width / BinaryResources.GetDouble(11) - archThickness
        rightY = leftY
        If logWriter IsNot Nothing Then logWriter.WriteMSG("Coordinates Before Rotation:")
        message = "1. " & Math.Round(leftX, 3) & section.ProjectInfo.pan & "," & Math.Round(leftY, 3) & section.ProjectInfo.pan & " ft"
        message &= "2. " & Math.Round(leftX, 3) & section.ProjectInfo.pan & "," & Math.Round(midY, 3) & section.ProjectInfo.pan & " ft"
        message &= "3. " & Math.Round(leftX, 3) & section.ProjectInfo.pan & "," & Math.Round(rightY, 3) & section.ProjectInfo.pan
        If logWriter IsNot Nothing Then logWriter.WriteMSG(message)
        ' Here the helper's last three arguments fill innerRadius, centerX and centerY, in a
        ' different order from the secant check. centerX is then overwritten with a fixed constant
        ' before the angle is found.
        GeometryHelpers.Circle_FindRadiusAndCenterFrom3Points(leftX, leftY, midX, midY, rightX, rightY, innerRadius, centerX, centerY)
        centerX = BinaryResources.GetDouble(8)
        message = "Center of Arching Lies in " & Math.Round(centerY, 3) & section.ProjectInfo.pan & "," & Math.Round(innerRadius, 3) & section.ProjectInfo.pan
        If logWriter IsNot Nothing Then logWriter.WriteMSG(message)
        ' outerRadius adds the thickness, so depthOP equals archThickness up to rounding and also
        ' serves as the section area. The neutral radius follows depthOP/ln(outer/inner), and the
        ' fibre distances run from it to each face. For example, innerRadius 2 and thickness 1
        ' give a neutral radius of about 2.466.
        outerRadius = innerRadius + archThickness
        message = "Radius of Arching" & Math.Round(outerRadius, 3) & section.ProjectInfo.pan
        If logWriter IsNot Nothing Then logWriter.WriteMSG(message)
        depthOP = outerRadius - innerRadius
        centroidRadius = (outerRadius + innerRadius) / BinaryResources.GetDouble(11)
        neutralRadius = depthOP / Math.Log(outerRadius / innerRadius)
        eccentricity = centroidRadius - neutralRadius
        sectionArea = depthOP
        Math.Exp(BinaryResources.GetDouble(9))
        outerFiber = outerRadius - neutralRadius
        innerFiber = neutralRadius - innerRadius
        message = "OP = " & Math.Round(depthOP, 3) & section.ProjectInfo.pan & " ft"
        message = message & "  PQ = " & Math.Round(centroidRadius, 3) & section.ProjectInfo.pan & " ft"
        message = message & "  OA = " & Math.Round(neutralRadius, 3) & section.ProjectInfo.pan & " ft"
        message = message & "" & Math.Round(eccentricity, 3) & section.ProjectInfo.pan & " ft"
        message = message & "  AQ = " & Math.Round(outerFiber, 3) & section.ProjectInfo.pan & " ft"
        message = message & "  Lateral Translation = " & Math.Round(innerFiber, 3) & section.ProjectInfo.pan
        If logWriter IsNot Nothing Then logWriter.WriteMSG(message)
        ' archAngle is taken at the right end point about the centre, and the thrust is later
        ' divided by Cos(archAngle).
        archAngle = GeometryHelpers.FindAnglefromX(rightX, rightY, centerX, centerY)
        ' tensileStrength scales the compression strength by FcTP and divides by a fixed constant;
        ' each stage picks between the two strengths by the sign of minStress.
        tensileStrength = SlabDesign.MaterialCodes(section.ConcCodeIndex).AllowCompression * project.Concrete(wallData.ConcMatIndex).Fc * project.Concrete(wallData.ConcMatIndex).FcTP / BinaryResources.GetDouble(88)
        compressiveStrength = SlabDesign.MaterialCodes(section.ConcCodeIndex).AllowCompression * project.Concrete(wallData.ConcMatIndex).Fc
        message = "" & Math.Round(SlabDesign.MaterialCodes(section.ConcCodeIndex).AllowCompression, 3) & "" & Math.Round(project.Concrete(wallData.ConcMatIndex).Fc, 3) & "" & Math.Round(compressiveStrength, 3) & section.ProjectInfo.m & " ft"
        message = message & "" & Math.Round(SlabDesign.MaterialCodes(section.ConcCodeIndex).AllowCompression, 3) & "" & Math.Round(project.Concrete(wallData.ConcMatIndex).Fc, 3) & "" & Math.Round(project.Concrete(wallData.ConcMatIndex).FcTP, 3) & "" & Math.Round(tensileStrength, 3) & section.ProjectInfo.m & " ft"
        If logWriter IsNot Nothing Then logWriter.WriteMSG(message)
        shearStrength = SlabDesign.ShearStrengthAci318(0, wallData.Fc, BinaryResources.GetDouble(234), section.ProjectInfo.UnitSystem, section.ProjectInfo, True, True)
        message = "" & Math.Round(shearStrength, 3) & section.ProjectInfo.b & "" & section.ProjectInfo.d & ""
        If logWriter IsNot Nothing Then logWriter.WriteMSG(message)
        wallWidth = wallData.Width
        ' shearCapacity is a constant times the wall width, the ACI 318 shear strength from
        ' SlabDesign and ProjectInfo.z squared; it is the same for every stage.
        shearCapacity = BinaryResources.GetDouble(11) * wallWidth * section.ProjectInfo.z * shearStrength * section.ProjectInfo.z
        message = "" & Math.Round(wallWidth, 3) & section.ProjectInfo.pan & " ft"
        message = message & "" & section.ProjectInfo.pan & "" & section.ProjectInfo.d & ""
        message = message & "" & Math.Round(wallWidth, 3) & "" & Math.Round(shearStrength, 4) & "" & Math.Round(section.ProjectInfo.z, 7) & "" & Math.Round(shearCapacity, 3) & section.ProjectInfo.b & "" & section.ProjectInfo.pan
        If logWriter IsNot Nothing Then logWriter.WriteMSG(message)
        ' The section modulus from RectSxx for the arch thickness divides the bending moment in
        ' the fibre stresses.
        sectionModulus = SteelBeamXml.RectSxx(BinaryResources.GetDouble(9), archThickness)
        ' Only stages flagged in solver.ActiveFlags are checked, from 0 through GetNumberOfStages
        ' inclusive; each stores its results at index stage in the solver.RES arrays.
        For stage As Integer = 0 To section.GetNumberOfStages()
            If solver.ActiveFlags(stage) Then
                factorOfSafety = section.ReturnWallFS_STR(stage)
                factorOfSafety = section.SPTCarchingStructuralFS(factorOfSafety, stage)
                message = "" & stage & " ft"
                Dim checkElevation As Boolean = section.LimitSPTClaggingCheckElevation()
                Dim limitElevation As Double
                ' The elevation limit comes from the selected wall's stage.
                ' FindMaxTotalLateralStress keeps only nodes at or above it when checkElevation is
                ' set, and returns 0 if none qualify.
                limitElevation = section.LimitSPTClaggingCheckReturnElevation(section.Walls(wallIndex).Stages(stage))
                lateralStress = FindMaxTotalLateralStress(solver, stage, checkElevation, limitElevation)
                solver.RES.cu(stage) = lateralStress
                ' Span ratio cq = archWidth × p / shearCapacity × factorOfSafety; archWidth = 2, p
                ' = 3, shearCapacity = 12 and a factor of 1.5 give cs = 6 and cq = 0.75.
                solver.RES.cs(stage) = archWidth * lateralStress
                solver.RES.co(stage) = shearCapacity
                solver.RES.cq(stage) = solver.RES.cs(stage) / solver.RES.co(stage) * factorOfSafety
                message = message & "" & Math.Round(lateralStress, 3) & section.ProjectInfo.c & " ft"
                message = message & "" & Math.Round(archWidth, 3) & section.ProjectInfo.pan & "" & Math.Round(lateralStress, 3) & section.ProjectInfo.c & "" & Math.Round(solver.RES.cs(stage), 3) & section.ProjectInfo.b & "" & section.ProjectInfo.pan & " ft"
                message = message & "" & Math.Round(solver.RES.cs(stage), 3) & "" & Math.Round(solver.RES.co(stage), 3) & "" & Math.Round(solver.RES.cq(stage), 3) & " ft"
                If logWriter IsNot Nothing Then logWriter.WriteMSG(message)
                ' The bending moment is p times the span raised to a fixed power, over a constant.
                ' The thrust is p × archWidth scaled by a constant and divided by Cos(archAngle).
                bendingMoment = lateralStress * Math.Pow(archWidth, BinaryResources.GetDouble(11)) / BinaryResources.GetDouble(93)
                axialForce = lateralStress * archWidth * BinaryResources.GetDouble(17) / Math.Cos(archAngle)
                solver.RES.cr(stage) = bendingMoment
                solver.RES.ct(stage) = axialForce
                message = "" & Math.Round(lateralStress, 3) & "" & Math.Round(archWidth, 3) & "" & Math.Round(solver.RES.cr(stage), 3) & section.ProjectInfo.r & "" & section.ProjectInfo.pan & " ft"
                message = message & "" & Math.Round(lateralStress, 3) & "" & Math.Round(archWidth, 3) & "" & Math.Round(archAngle * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), 2) & "" & Math.Round(solver.RES.ct(stage), 3) & section.ProjectInfo.b & "" & section.ProjectInfo.pan & " ft"
                If logWriter IsNot Nothing Then logWriter.WriteMSG(message)
                ' Fibre stresses combine bending and thrust: M/S is subtracted for minStress and
                ' added for maxStress, each plus N/A. Both are then scaled by one factor built
                ' from ProjectInfo.z, s and t.
                minStress = -bendingMoment / sectionModulus + axialForce / sectionArea
                maxStress = bendingMoment / sectionModulus + axialForce / sectionArea
                maxStress *= BinaryResources.GetDouble(9) / (Math.Pow(section.ProjectInfo.z, BinaryResources.GetDouble(11)) * section.ProjectInfo.s * section.ProjectInfo.t)
                minStress *= BinaryResources.GetDouble(9) / (Math.Pow(section.ProjectInfo.z, BinaryResources.GetDouble(11)) * section.ProjectInfo.s * section.ProjectInfo.t)
                message = "" & Math.Round(minStress, 5) & section.ProjectInfo.m & " ft"
                message = message & "" & Math.Round(maxStress, 5) & section.ProjectInfo.m & " ft"
                If logWriter IsNot Nothing Then logWriter.WriteMSG(message)
                solver.RES.bs(stage) = maxStress
                solver.RES.br(stage) = minStress
                ' A minStress at or above the fixed threshold is checked against compressive
                ' strength, otherwise against tensile strength; maxStress is always compared with
                ' compression through bt.
                If solver.RES.br(stage) >= BinaryResources.GetDouble(8) Then
                    solver.RES.bu(stage) = compressiveStrength
                    message = "" & Math.Round(compressiveStrength, 3) & " ft"
                Else
                    solver.RES.bu(stage) = tensileStrength
                    message = "" & Math.Round(tensileStrength, 3) & " ft"
                End If
                solver.RES.bt(stage) = compressiveStrength
                ' cp is the worse of the two fibre ratios times the stage factor: maxStress = 300,
                ' minStress = -20, strengths 1000 and 50, and a factor of 1.5 give max(0.3, 0.4) ×
                ' 1.5 = 0.6.
                solver.RES.cp(stage) = Math.Max(maxStress / solver.RES.bt(stage), Math.Abs(minStress) / solver.RES.bu(stage)) * factorOfSafety
                message = message & "" & Math.Round(solver.RES.cp(stage), 3) & " ft"
                If logWriter IsNot Nothing Then logWriter.WriteMSG(message)
            End If
        Next
        ' An empty message ends this check's block in the log.
        message = ""
        message &= ""
        If logWriter IsNot Nothing Then logWriter.WriteMSG(message)
    End Sub
End Module
