Partial Module PileAnalysisModule2
    Partial Public Class PileModel
        ''' <summary>
        ''' Single-pile 3-D writer to a + b + "output.tcl", then runs it. d selects a soil-material
        ''' scale, and e is the pushover pattern index. Unlike ModelTcl, each soil node gets two
        ''' materials, one per lateral direction. Dx uses PrimaryResults multipliers and Dy uses
        ''' SecondaryResults multipliers. The material and section tag bases ebi and iaa, and the
        ''' transform tag abo, are reused below, so the tags written here must match the ones
        ''' referenced later.
        ''' </summary>
        Public Sub ModelTclsingle3D(ByVal a As String, ByVal b As String, ByRef c As MOD_Helical.Helical_Pile, ByRef d As Double, Optional ByVal e As Integer = 0)
            Dim ebi As Integer
            Dim abo As Integer
            Dim iaa As Integer
            Dim Outputtcl As String = a + b + "output.tcl"
            Try
                FileClose(1)
            Catch ex As Exception
            End Try

            ' Housekeeping
            FileOpen(1, Outputtcl, OpenMode.Output)
            PrintLine(1, "# Program Follows")
            PrintLine(1, "# File Title")
            ' A d of exactly 9999 writes unscaled materials, with factors 1 and 1.
            If d = 9999 Then
                If IsShallow Then
                    For pbi = 1 To Nodes.Count()
                        If Nodes(pbi - 1).z <= GroundLevel Then
                            If PrimaryResults.UsePYmultipliers Then
                                '-means at the right side of the pile and +means at the left side of the pile
                                Dim PileposY = Math.Sqrt((-Nodes(pbi - 1).z + c.Z) ^ 2 + (-Nodes(pbi - 1).x + c.X) ^ 2)

                                ' Node pbi gets two consecutive material tags: ebi + 2(pbi-1) + 1
                                ' for Dx and ebi + 2(pbi-1) + 2 for Dy. For example, pbi = 3 gives
                                ' ebi+5 and ebi+6. The zero-length elements below use the same
                                ' pair.
                                NodeLayers(pbi - 1).MaterialRecorder(ebi + 2 * (pbi - 1) + 1, Nodes(pbi - 1).z, Nodes(pbi - 1).Dx, Nodes(pbi - 1).ProjectionLength, Me.AuxiliaryLength * theta, PrimaryResults.ReturnPYmultsAtDepth(PileposY).P, PrimaryResults.ReturnPYmultsAtDepth(PileposY).y)
                                NodeLayers(pbi - 1).MaterialRecorder(ebi + 2 * (pbi - 1) + 2, Nodes(pbi - 1).z, Nodes(pbi - 1).Dy, Nodes(pbi - 1).ProjectionLength, Me.AuxiliaryLength * theta, SecondaryResults.ReturnPYmultsAtDepth(PileposY).P, SecondaryResults.ReturnPYmultsAtDepth(PileposY).y)
                            Else
                                NodeLayers(pbi - 1).MaterialRecorder(ebi + 2 * (pbi - 1) + 1, Nodes(pbi - 1).z, Nodes(pbi - 1).Dx, Nodes(pbi - 1).ProjectionLength, Me.AuxiliaryLength * theta, 1, 1)
                                NodeLayers(pbi - 1).MaterialRecorder(ebi + 2 * (pbi - 1) + 2, Nodes(pbi - 1).z, Nodes(pbi - 1).Dy, Nodes(pbi - 1).ProjectionLength, Me.AuxiliaryLength * theta, 1, 1)
                            End If
                        End If
                    Next
                Else
                    If PrimaryResults.UsePYmultipliers Then
                        For pbi = 1 To Nodes.Count()
                            For iter = 1 To _layers.Count()
                                ' The double negation reduces to StartDepth >= z. Together with z
                                ' > EndDepth, it picks the first layer containing the node, and
                                ' Exit For keeps it to one pair of materials per node.
                                If (Not (_layers(iter - 1).StartDepth >= Nodes(pbi - 1).z)) = False And Nodes(pbi - 1).z > _layers(iter - 1).EndDepth Then
                                    Dim PileposY = Math.Sqrt((-Nodes(pbi - 1).z + c.Z) ^ 2 + (-Nodes(pbi - 1).x + c.X) ^ 2)

                                    _layers(iter - 1).MaterialRecorder(ebi + 2 * (pbi - 1) + 1, Nodes(pbi - 1).z, Nodes(pbi - 1).Dx, Nodes(pbi - 1).ProjectionLength, Me.AuxiliaryLength * theta, PrimaryResults.ReturnPYmultsAtDepth(PileposY).P, PrimaryResults.ReturnPYmultsAtDepth(PileposY).y)
                                    _layers(iter - 1).MaterialRecorder(ebi + 2 * (pbi - 1) + 2, Nodes(pbi - 1).z, Nodes(pbi - 1).Dy, Nodes(pbi - 1).ProjectionLength, Me.AuxiliaryLength * theta, SecondaryResults.ReturnPYmultsAtDepth(PileposY).P, SecondaryResults.ReturnPYmultsAtDepth(PileposY).y)
                                    Exit For
                                End If
                            Next
                        Next
                    Else
                        For pbi = 1 To Nodes.Count()
                            For iter = 1 To _layers.Count()
                                If (Not (_layers(iter - 1).StartDepth >= Nodes(pbi - 1).z)) = False And Nodes(pbi - 1).z > _layers(iter - 1).EndDepth Then
                                    _layers(iter - 1).MaterialRecorder(ebi + 2 * (pbi - 1) + 1, Nodes(pbi - 1).z, Nodes(pbi - 1).Dx, Nodes(pbi - 1).ProjectionLength, Me.AuxiliaryLength * theta, 1, 1)
                                    _layers(iter - 1).MaterialRecorder(ebi + 2 * (pbi - 1) + 2, Nodes(pbi - 1).z, Nodes(pbi - 1).Dy, Nodes(pbi - 1).ProjectionLength, Me.AuxiliaryLength * theta, 1, 1)
                                    Exit For
                                End If
                            Next
                        Next
                    End If
                End If
            Else
                ' Any other d scales the P side by 9999 / d. For example, d = 4999.5 gives 2. In
                ' the branch without multipliers, the factor itself is passed for P and y stays 1.
                Dim puftou = 9999 / d
                If IsShallow Then
                    For pbi = 1 To Nodes.Count()
                        If Nodes(pbi - 1).z <= GroundLevel Then
                            If PrimaryResults.UsePYmultipliers Then
                                Dim PileposY = Math.Sqrt((-Nodes(pbi - 1).z + c.Z) ^ 2 + (-Nodes(pbi - 1).x + c.X) ^ 2)

                                NodeLayers(pbi - 1).MaterialRecorder(ebi + 2 * (pbi - 1) + 1, Nodes(pbi - 1).z, Nodes(pbi - 1).Dx, Nodes(pbi - 1).ProjectionLength, Me.AuxiliaryLength * theta, puftou * PrimaryResults.ReturnPYmultsAtDepth(PileposY).P, PrimaryResults.ReturnPYmultsAtDepth(PileposY).y)
                                NodeLayers(pbi - 1).MaterialRecorder(ebi + 2 * (pbi - 1) + 2, Nodes(pbi - 1).z, Nodes(pbi - 1).Dy, Nodes(pbi - 1).ProjectionLength, Me.AuxiliaryLength * theta, puftou * SecondaryResults.ReturnPYmultsAtDepth(PileposY).P, SecondaryResults.ReturnPYmultsAtDepth(PileposY).y)
                            Else
                                NodeLayers(pbi - 1).MaterialRecorder(ebi + 2 * (pbi - 1) + 1, Nodes(pbi - 1).z, Nodes(pbi - 1).Dx, Nodes(pbi - 1).ProjectionLength, Me.AuxiliaryLength * theta, puftou, 1)
                                NodeLayers(pbi - 1).MaterialRecorder(ebi + 2 * (pbi - 1) + 2, Nodes(pbi - 1).z, Nodes(pbi - 1).Dy, Nodes(pbi - 1).ProjectionLength, Me.AuxiliaryLength * theta, puftou, 1)
                            End If
                        End If
                    Next
                Else
                    If PrimaryResults.UsePYmultipliers Then
                        For pbi = 1 To Nodes.Count()
                            For iter = 1 To _layers.Count()
                                If (Not (_layers(iter - 1).StartDepth >= Nodes(pbi - 1).z)) = False And Nodes(pbi - 1).z > _layers(iter - 1).EndDepth Then
                                    Dim PileposY = Math.Sqrt((-Nodes(pbi - 1).z + c.Z) ^ 2 + (-Nodes(pbi - 1).x + c.X) ^ 2)

                                    _layers(iter - 1).MaterialRecorder(ebi + 2 * (pbi - 1) + 1, Nodes(pbi - 1).z, Nodes(pbi - 1).Dx, Nodes(pbi - 1).ProjectionLength, Me.AuxiliaryLength * theta, puftou * PrimaryResults.ReturnPYmultsAtDepth(PileposY).P, PrimaryResults.ReturnPYmultsAtDepth(PileposY).y)
                                    _layers(iter - 1).MaterialRecorder(ebi + 2 * (pbi - 1) + 2, Nodes(pbi - 1).z, Nodes(pbi - 1).Dy, Nodes(pbi - 1).ProjectionLength, Me.AuxiliaryLength * theta, puftou * SecondaryResults.ReturnPYmultsAtDepth(PileposY).P, SecondaryResults.ReturnPYmultsAtDepth(PileposY).y)
                                    Exit For
                                End If
                            Next
                        Next
                    Else
                        For pbi = 1 To Nodes.Count()
                            For iter = 1 To _layers.Count()
                                If (Not (_layers(iter - 1).StartDepth >= Nodes(pbi - 1).z)) = False And Nodes(pbi - 1).z > _layers(iter - 1).EndDepth Then
                                    _layers(iter - 1).MaterialRecorder(ebi + 2 * (pbi - 1) + 1, Nodes(pbi - 1).z, Nodes(pbi - 1).Dx, Nodes(pbi - 1).ProjectionLength, Me.AuxiliaryLength * theta, puftou, 1)
                                    _layers(iter - 1).MaterialRecorder(ebi + 2 * (pbi - 1) + 2, Nodes(pbi - 1).z, Nodes(pbi - 1).Dy, Nodes(pbi - 1).ProjectionLength, Me.AuxiliaryLength * theta, puftou, 1)
                                    Exit For
                                End If
                            Next
                        Next
                    End If
                End If
            End If

            '
            '   Define general elements
            For pbi = 2 To Nodes.Count()
                SoilElements(pbi - 1).recordUniaxialMaterials()
            Next
            For iter = 1 To BeamElements.Count()
                BeamElements(iter - 1).recordUniaxialMaterials()
            Next
            '
            '   Define General (not zero length) sections
            '
            If Me.PrimaryResults.NonLinearPile Then
                ' Material tags are offset by ebi and section tags by iaa, and element section
                ' lookups below subtract iaa to match.
                For pbi = 1 To _materials.Count()
                    _materials(pbi - 1).printmaterial(ebi + _materials(pbi - 1).id)
                Next
                For iter = 1 To _sections.Count()
                    _sections(iter - 1).SectionRecorder(iaa + iter)
                Next

            End If
            '
            '   Define nodes
            For pbi = 1 To Nodes.Count()
                Nodes(pbi - 1).recordNode3D()
            Next
            For iter = 1 To FixedNodes.Count()
                FixedNodes(iter - 1).recordNode3D()
            Next

            For iter = 1 To FixedNodes.Count()
                FixedNodes(iter - 1).recordfixity3D(1, 1, 1, 1, 1, 1)
            Next

            ' Free head: only the sixth degree of freedom is fixed. Fixed head: the three
            ' rotational degrees of freedom, four to six, are fixed. Fixed nodes are fully
            ' restrained in all six.
            If PrimaryResults.HeadIsFixedForRotation = False Then
                Nodes(0).recordfixity3D(0, 0, 0, 0, 0, 1)
            Else
                Nodes(0).recordfixity3D(0, 0, 0, 1, 1, 1)
            End If

            For pbi = 1 To SecondaryItems.Count()
                ' Below ground, each zero-length element joins node pbi's Dx and Dy material tags,
                ' which must equal those written above. _rotationAngle orients both the elements
                ' and the above-ground springs.
                If Nodes(pbi - 1).z <= GroundLevel Then
                    SecondaryItems(pbi - 1).recordZeroElement3D(ebi + 2 * (pbi - 1) + 1, ebi + 2 * (pbi - 1) + 2, theta, Me._rotationAngle)
                Else
                    SecondaryItems(pbi - 1).recordZeroSpring3D(theta, Me._rotationAngle)
                End If
            Next

            For pbi = 2 To Nodes.Count()
                ' Rigid soil and beam elements use type argument 3 here, against 2 in the 2-D
                ' writer, and also receive _rotationAngle.
                If SoilElements(pbi - 1).IsRigid Then SoilElements(pbi - 1).recordZeroElement(SoilElements(pbi - 1).matId, 3, theta, Me._rotationAngle)
            Next
            For iter = 1 To BeamElements.Count()
                If BeamElements(iter - 1).IsRigid Then BeamElements(iter - 1).recordZeroElement(BeamElements(iter - 1).matId, 3, theta, Me._rotationAngle)
            Next

            '
            '   Define elements
            '
            If Me.PrimaryResults.IncludePdeltaEffects Then
                PrintLine(1, "# " + "geomTransf PDelta " + CStr(abo) + "endt   ")
            Else
                PrintLine(1, "# " + "geomTransf Linear " + CStr(abo) + "endt   ")
            End If
            For pbi = 1 To Elements.Count()
                ' The section index is Kind minus iaa, clamped to 0 when negative, which matches
                ' the iaa-offset section tags.
                Elements(pbi - 1).recordElement3D(_sections(Math.Max(Elements(pbi - 1).Kind - iaa, 0)), abo)
            Next
            '
            ' displaquarent and load time series and load pattern
            '
            If PrimaryResults.AnalysisType = 0 Then
                PrintLine(1, "# analysisStepscommand ")

                For pbi = 1 To Nodes.Count()
                    Nodes(pbi - 1).recordPointLoad3D()
                Next
                For pbi = 1 To Elements.Count()
                    Elements(pbi - 1).recordtrapezoidalLoad3D()
                Next
                PrintLine(1, "# OutputCommands ")
                AnalysisFileIO.recordStaticANalysis(PrimaryResults.UseCustomTolerance, PrimaryResults.CustomTolerancePercent)

                PrintLine(1, "# Output")
                ' Node recorders cover nodes 1 to Nodes.Count + 1 and 1 to SecondaryItems.Count +
                ' 1, both on DOFs 1 to 3.
                PrintLine(1, "recorder Node -file " + "DispResult.out" + " -time -nodeRange 1 " + CStr(Nodes.Count + 1) + " -dof 1 2 3 disp")
                PrintLine(1, "")
                PrintLine(1, "# OutputCommands ")
                PrintLine(1, "")
                PrintLine(1, "")
                PrintLine(1, "" + CStr(SecondaryItems.Count + 1) + "" + CStr(SecondaryItems.Count + Elements.Count + 1) + " -dof 1 2 3 disp")
                PrintLine(1, "# Reziduals")
                PrintLine(1, "# OutputCommands ")
                PrintLine(1, "")
                PrintLine(1, "")
                PrintLine(1, "recorder Node -file " + "DispResult.out" + " -time -nodeRange 1 " + CStr(SecondaryItems.Count + 1) + " -dof 1 2 3 disp")
                PrintLine(1, "")
                PrintLine(1, "# OutputCommands ")
                PrintLine(1, "")
                FileClose(1)

            ElseIf PrimaryResults.AnalysisType = 1 Then
                ' Pushover recorders are keyed to pattern e + 1. The element ranges end at
                ' SecondaryItems.Count + Elements.Count + 1 and at SecondaryItems.Count + 1.
                Nodes(0).recordDispRecorder(e + 1)

                PrintLine(1, "recorder Node -file " + "DispResult.out" + " -time -nodeRange 1 " + CStr(Nodes.Count + 1))
                PrintLine(1, "recorder Node -file " + "ReactResult.out" + " -time -nodeRange 1 " + CStr(SecondaryItems.Count + 1))
                PrintLine(1, "recorder Element -file " + "EleForces.out" + " -time -eleRange 1 " + CStr(SecondaryItems.Count + Elements.Count + 1))

                PrintLine(1, "recorder Element -file " + "strainstresshead.out" + " -time -eleRange 1 " + CStr(SecondaryItems.Count + 1))

                Dim DY_Value As Single
                Dim DY_Deta As Single
                Try
                    FileClose(2)
                Catch ex As Exception
                End Try
                ' Target displacements go to a + "DY.out" through file number 2, which is closed
                ' first in case it is still open.
                FileOpen(2, a + "DY.out", OpenMode.Output)
                For pbi = 1 To PrimaryResults.DX.GetUpperBound(0) + 1
                    Dim Ds As Double = PrimaryResults.DX(pbi - 1) * CountryLookup.GeneralInfo().x
                    ' A zero target is replaced by a fixed nonzero value, so the file never holds
                    ' a zero entry.
                    If Ds = 0.0 Then Ds = 81.081081081081E-03
                    PrintLine(2, Ds)
                Next
                FileClose(2)

                ' Row numbers for the pushover call, stored as Single. For example, 10 items and 9
                ' elements give 11 and 20.
                DY_Value = SecondaryItems.Count + 1
                DY_Deta = SecondaryItems.Count + Elements.Count + 1

                AnalysisFileIO.recordPushoverANalysis3D(1, e + 1, DY_Value, DY_Deta, PrimaryResults.DX.GetUpperBound(0) + 1, e, PrimaryResults.UseCustomTolerance, PrimaryResults.CustomTolerancePercent)
                FileClose(1)
            ElseIf PrimaryResults.AnalysisType = 2 Then
                PrintLine(1, "# analysisStepscommand ")

                For pbi = 1 To Nodes.Count()
                    Nodes(pbi - 1).recordPointLoad3D()
                Next
                For pbi = 1 To Elements.Count()
                    Elements(pbi - 1).recordtrapezoidalLoad3D()
                Next
                PrintLine(1, "# OutputCommands ")
                AnalysisFileIO.recordStaticANalysis(PrimaryResults.UseCustomTolerance, PrimaryResults.CustomTolerancePercent)

                PrintLine(1, "# Output")
                PrintLine(1, "recorder Node -file " + "DispResult.out" + " -time -nodeRange 1 " + CStr(Nodes.Count + 1) + " -dof 1 2 3 disp")
                PrintLine(1, "")
                PrintLine(1, "# OutputCommands ")
                PrintLine(1, "")
                PrintLine(1, "")
                PrintLine(1, "" + CStr(SecondaryItems.Count + 1) + "" + CStr(SecondaryItems.Count + Elements.Count + 1) + " -dof 1 2 3 disp")
                PrintLine(1, "# Reziduals")
                PrintLine(1, "# OutputCommands ")
                PrintLine(1, "")
                PrintLine(1, "")
                PrintLine(1, "recorder Node -file " + "DispResult.out" + " -time -nodeRange 1 " + CStr(SecondaryItems.Count + 1) + " -dof 1 2 3 disp")
                PrintLine(1, "")
                PrintLine(1, "# OutputCommands ")
                PrintLine(1, "")

                ' Each time-history multiplier is recorded with a 1-based tag and the output
                ' folder a.
                For pbi = 0 To TimeHistoryMultiplierStore.TimeHistoryMultipliers.Count - 1
                    TimeHistoryMultiplierStore.TimeHistoryMultipliers(pbi).record(pbi + 1, a)
                Next

                ' Series tags start at 2 and increase by one per imposed load, so load k (0-based)
                ' uses tag k + 2. Each load's node is written as NodeId + 1.
                Dim seriesTag As Integer = 2
                For pbi = 0 To ImposedLoads.Count - 1

                    'write to tcl file
                    PrintLine(1, "" + CStr(seriesTag) + "" + CStr(ImposedLoads(pbi).NodeId + 1) + "")
                    PrintLine(1, "foreach node " + CStr(Nodes(0).id) + "" + CStr(ImposedLoads(pbi).ForceX) + "" + CStr(ImposedLoads(pbi).ForceY) + "" + CStr(ImposedLoads(pbi).ForceZ) + "" + CStr(ImposedLoads(pbi).MomentXX) + "" + CStr(ImposedLoads(pbi).MomentYY) + "" + CStr(0))
                    PrintLine(1, "# OutputCommands ")
                    seriesTag = seriesTag + 1
                Next

                ' The dynamic analysis uses the tolerance settings plus DYN_dt and DYN_N,
                ' presumably the step size and step count.
                recordDynamicANalysis(PrimaryResults.UseCustomTolerance, PrimaryResults.CustomTolerancePercent, PrimaryResults.DYN_dt, PrimaryResults.DYN_N)

                FileClose(1)

            End If

            ' File 1 has been closed in each of the three analysis branches before the script is
            ' run.
            AnalysisFileIO.RunTcl(a, b, 0)

            ' The exit code is checked only for static and time-history runs, not for pushover.
            If PrimaryResults.AnalysisType = 0 Or PrimaryResults.AnalysisType = 2 Then
                AnalysisFileIO.getExitCode(a, 0)
            End If

        End Sub
    End Class
End Module
