' Generates OpenSees Tcl input for one pile and reads back its pushover results. ModelTcl writes a
' complete 2D model to file number 1: soil materials, nodes, fixities, zero-length springs and
' beam elements. It then adds either a static load case with result dumps or a
' displacement-controlled pushover, and runs the script. ModelTclPilegroupFEM and
' Pushover3DFEMsingle instead append a 3D pile and its pushover commands to a file 1 the caller
' keeps open, and section ids advance by reference so that successive calls do not reuse them.
' Element numbering always puts PY elements first (1..PYElements.Count) and pile beam elements
' after them, and the Tcl loops rely on this.
Imports HelixPile.modUserDefinedFunctionsGen
Imports HelixPile.MOD_Helical

Partial Module MOD_PyPile


    Partial Public Class PyPile

        ''' <summary>
        ''' Returns an array holding getD * ConvDX / 2 of the Li segment at elevation z, where
        ''' segment v spans from Lop - LowerBound down to Lop - UpperBound. A node on a joint
        ''' between two segments of different diameter gets both values, upper segment first. All
        ''' comparisons round to 4 decimals so that floating noise in node elevations still matches.
        ''' Example: Lop = 10, Li(0) spans 0..4 and Li(1) spans 4..9 with a different D. Then z = 8
        ''' returns one value, and z = 6 returns two.
        ''' </summary>
        Function getPerimeterAtZ(z As Double)

            ' Interior points only: both inequalities are strict, so segment ends fall through to
            ' the exact-match checks below.
            For v = 0 To Li.Count - 1
                If Math.Round(Lop - Li(v).LowerBound, 4) > Math.Round(z, 4) And Math.Round(Lop - Li(v).UpperBound, 4) < Math.Round(z, 4) Then
                    getPerimeterAtZ = {ModMain.NonHelicalSections(Li(v).NonHelicalIndex).getD * MOD_3D_Project.GeneralInfo.ConvDX / 2}
                    Exit Function
                End If
            Next
            ' The pile top (upper end of the first segment) and the bottom (lower end of the last)
            ' have only one neighbouring segment, so they return a single value.
            If Math.Round(Lop - Li(0).LowerBound, 4) = Math.Round(z, 4) Then
                getPerimeterAtZ = {ModMain.NonHelicalSections(Li(0).NonHelicalIndex).getD * MOD_3D_Project.GeneralInfo.ConvDX / 2}
            ElseIf Math.Round(Lop - Li.Last.UpperBound, 4) = Math.Round(z, 4) Then
                getPerimeterAtZ = {ModMain.NonHelicalSections(Li.Last.NonHelicalIndex).getD * MOD_3D_Project.GeneralInfo.ConvDX / 2}
            Else
                ' Checks each internal joint, i.e. the lower end of segment v, which is shared
                ' with segment v + 1.
                For v = 0 To Li.Count - 2
                    If Math.Round(Lop - Li(v).UpperBound, 4) = Math.Round(z, 4) Then
                        ' Equal diameters on both sides of a joint collapse to a single value so
                        ' that callers see no step in section.
                        If Math.Round(ModMain.NonHelicalSections(Li(v).NonHelicalIndex).getD, 4) = Math.Round(ModMain.NonHelicalSections(Li(v + 1).NonHelicalIndex).getD, 4) Then
                            getPerimeterAtZ = {ModMain.NonHelicalSections(Li(v).NonHelicalIndex).getD * MOD_3D_Project.GeneralInfo.ConvDX / 2}
                        Else
                            getPerimeterAtZ = {ModMain.NonHelicalSections(Li(v).NonHelicalIndex).getD * MOD_3D_Project.GeneralInfo.ConvDX / 2, ModMain.NonHelicalSections(Li(v + 1).NonHelicalIndex).getD * MOD_3D_Project.GeneralInfo.ConvDX / 2}
                        End If


                        Exit Function
                    End If
                Next
                ' When z matches no segment, the user is warned, no value is assigned and the
                ' function returns Nothing.
                MsgBox("error: node not on pile.", vbCritical)
            End If
        End Function

        ''' <summary>
        ''' Appends 3D pushover commands to file 1, which must already be open. Direction
        ''' pushoverdir is 0-based, and recorders use pushoverdir + 1.
        ''' </summary>
        Sub Pushover3DFEMsingle(tclsavedir As String, pushoverdir As Integer)
            PileNodes(0).recordDispRecorder(pushoverdir + 1)


            ' These Tcl variables are exclusive upper bounds for script loops. Nodes run 1..Count,
            ' PY elements 1..PY.Count, and pile elements PY.Count+1..PY.Count+Pile.Count. Example:
            ' with 3 PY and 2 pile elements, numpile1 = 4 and numpile2 = 6.
            PrintLine(1, "set numdisp " & PileNodes.Count + 1)
            PrintLine(1, "set numpile1 " & PYElements.Count + 1)
            PrintLine(1, "set numpile2 " & PYElements.Count + PileElements.Count + 1)
            PrintLine(1, "set numpy " & PYElements.Count + 1)

            Dim pileele1 As Single
            Dim pileele2 As Single

            ' FileClose throws if handle 2 is not open, so the error is swallowed to guarantee a
            ' fresh handle.
            Try
                FileClose(2)
            Catch ex As Exception
            End Try
            FileOpen(2, tclsavedir & "disphist.out", OpenMode.Output)
            ' Writes one scaled target displacement per DX entry, one per line. Exact zeros become
            ' 1e-7, so no step in the history is a zero displacement.
            For u = 1 To lateralinfo.DX.GetUpperBound(0) + 1
                Dim dd As Double = lateralinfo.DX(u - 1) * MOD_3D_Project.GeneralInfo.ConvDX
                If dd = 0 Then
                    dd = 0.0000001
                End If
                PrintLine(2, dd)
            Next
            FileClose(2)

            pileele1 = PYElements.Count + 1
            pileele2 = PYElements.Count + PileElements.Count + 1
            AnalysisFileIO.recordPushoverANalysis3D(1, pushoverdir + 1, pileele1, pileele2, lateralinfo.DX.GetUpperBound(0) + 1, pushoverdir, lateralinfo.UseCustomTolerance, lateralinfo.CustomTolerancePercent)


        End Sub
        ''' <summary>
        ''' Waits on the pushover output and the first stress file before parsing, then fills PY
        ''' through getPushoverFY. Afterwards it deletes stressPile1..stressPile{PY.Length} and the
        ''' pushover output so the next run cannot read stale files. The deletion count comes from
        ''' PY.Length after parsing, so PY must be sized to the number of stress files written.
        ''' </summary>
        Public Sub GetResultspushover3DfemSingle(tclsavedir As String, ByRef PY() As LateralPilePushOverResult, ByRef pushdir As Integer)
            DefaultLog.WriteMSG("j.1 Read Pushover results: " & tclsavedir & "PushOver.out")
            ModMain.WaitFileToOpen(tclsavedir & "PushOverOut.out", 0.1, 1.5)
            ModMain.WaitIfFileExists(tclsavedir & "PushOverOut.out", 0.1, 1.5)

            DefaultLog.WriteMSG("j.1 Read pile stresses: " & tclsavedir & "stressPile.txt")
            ModMain.WaitFileToOpen(tclsavedir & "stressPile" & 1 & ".txt", 0.1, 2.5)
            ModMain.WaitIfFileExists(tclsavedir & "stressPile" & 1 & ".txt", 0.1, 2.5)

            OpenSeesOperator.getPushoverFY(tclsavedir, PY, pushdir)

            Dim lenx As Integer = PY.Length
            For ij = 1 To lenx
                My.Computer.FileSystem.DeleteFile(tclsavedir & "stressPile" & ij & ".txt")
            Next

            My.Computer.FileSystem.DeleteFile(tclsavedir & "PushoverOut.out")
        End Sub

        ''' <summary>
        ''' Appends one 3D pile to the open file 1 and returns the id of its head node. Material ids
        ''' are offset by matid, and section ids by sectionid, so each pile's ids stay distinct.
        ''' </summary>
        Function ModelTclPilegroupFEM(ByRef pile As MOD_Helical.Helical_Pile, ByRef matid As Integer, ByRef sectionid As Integer,
                                      ByRef geotrid As Integer, ByRef FS_RES As Double)

            ' Nonlinear sections are numbered sectionid + 1 .. sectionid + Count.
            If lateralinfo.NonLinearPile = True Then
                Dim lenx As Integer = materials.Count
                For u = 1 To lenx
                    materials(u - 1).printmaterial(matid + materials(u - 1).id)
                Next

                Dim lenx1 As Integer = PileSections.Count
                For u = 1 To lenx1
                    PileSections(u - 1).SectionRecorder(sectionid + u)
                Next
            End If

            For w = 1 To PileNodes.Count
                PileNodes(w - 1).recordNode3D()
            Next

            ' The head node is restrained only in the sixth degree of freedom.
            PileNodes(0).recordfixity3D(0, 0, 0, 0, 0, 1)
            ' The vecxz vector of the transformation is rotated by planAngle, given in degrees and
            ' converted to radians. Example: planAngle = 90 gives roughly (-1, 0, 0), while 0
            ' gives (0, 1, 0).
            If planAngle = 0 Then
                PrintLine(1, "geomTransf Linear " & geotrid & " " & 0 & " 1 " & 0)
            Else
                PrintLine(1, "geomTransf Linear " & geotrid & " " & -Math.Sin(planAngle / 360 * 2 * Math.PI) & " " & Math.Cos(planAngle / 360 * 2 * Math.PI) & " " & 0)
            End If

            For ij = 1 To PileElements.Count
                ' Converts the element's global sectionId back to a list index. Max clamps a
                ' negative result to 0, which happens for elements whose section id is below the
                ' current offset.
                PileElements(ij - 1).recordElement3D(PileSections(Math.Max(PileElements(ij - 1).sectionId - sectionid, 0)), geotrid)
            Next

            ' Advances the caller's section offset by this pile's section count, so the next call
            ' starts above every id written here.
            sectionid = sectionid + PileSections.Count
            Return PileNodes(0).id
        End Function
        ''' <summary>
        ''' Builds and runs a 2D (3 DOF per node) pile model. The order of sections in the script
        ''' follows OpenSees rules: materials before elements that use them, nodes before fixities
        ''' and elements.
        ''' </summary>
        Sub ModelTcl(tclSaveDir As String, tclfileName As String, ByRef pile As MOD_Helical.Helical_Pile, ByRef FS_RES As Double)
            Dim tclfile = tclSaveDir & tclfileName & ".tcl"

            ' FileClose throws if no file 1 is open, so the error is ignored to guarantee a clean
            ' open.
            Try
                FileClose(1)
            Catch ex As Exception
            End Try

            FileOpen(1, tclfile, OpenMode.Output)

            ' Soil resistance is divided by FS_RES through this factor. FS_RES = 1 leaves springs
            ' unscaled, and FS_RES = 2 halves the p-multiplier.
            Dim SFFR As Double = 1 / FS_RES
            PrintLine(1, "model BasicBuilder -ndm 2 -ndf 3")
            ' A near-zero-stiffness elastic material with a reserved id, available to elements
            ' that need a placeholder.
            PrintLine(1, "uniaxialMaterial Elastic 10000001 0.0001")

            ' Stress-point mode gives each node its own soil object, indexed by node. Only nodes
            ' at or below Depth0 (z <= Depth0) get a material, and the material id equals the node
            ' number p.
            If UseSoilPropertiesFromStressPoints Then
                For p = 1 To PileNodes.Count
                    If PileNodes(p - 1).z <= Depth0 Then
                        If lateralinfo.UsePYmultipliers Then
                            ' The p/y multipliers depend on the in-plane distance from the node to
                            ' the point (pile.X, pile.Z). Only the p-multiplier is scaled by SFFR.
                            Dim dz = Math.Sqrt((-PileNodes(p - 1).z + pile.Z) ^ 2 + (-PileNodes(p - 1).x + pile.X) ^ 2)
                            SoilLayersBySTP(p - 1).MaterialRecorder(p, PileNodes(p - 1).z, PileNodes(p - 1).D, PileNodes(p - 1).ProjectionLength, thetaSign * theta,
                                                                    SFFR * lateralinfo.ReturnPYmultsAtDepth(dz).P, lateralinfo.ReturnPYmultsAtDepth(dz).y)
                        Else
                            If SFFR = 1 Then
                                SoilLayersBySTP(p - 1).MaterialRecorder(p, PileNodes(p - 1).z, PileNodes(p - 1).D, PileNodes(p - 1).ProjectionLength, thetaSign * theta,
                                                                        1, 1)

                            Else
                                SoilLayersBySTP(p - 1).MaterialRecorder(p, PileNodes(p - 1).z, PileNodes(p - 1).D, PileNodes(p - 1).ProjectionLength, thetaSign * theta,
                                                                        SFFR, 1)

                            End If
                        End If
                    End If
                Next
            Else
                ' Layer mode takes the first layer satisfying StartDepth >= z > EndDepth, so a
                ' node exactly on a boundary belongs to the layer below it. Example: for a layer
                ' spanning 0..-5, z = 0 is inside it and z = -5 is not. Exit For keeps each node
                ' to one material, and a node in no layer gets none.
                If lateralinfo.UsePYmultipliers = True Then
                    For p = 1 To PileNodes.Count
                        For j = 1 To SoilLayers.Count
                            If SoilLayers(j - 1).StartDepth >= PileNodes(p - 1).z And PileNodes(p - 1).z > SoilLayers(j - 1).EndDepth Then
                                Dim dz = Math.Sqrt((-PileNodes(p - 1).z + pile.Z) ^ 2 + (-PileNodes(p - 1).x + pile.X) ^ 2)
                                SoilLayers(j - 1).MaterialRecorder(p, PileNodes(p - 1).z, PileNodes(p - 1).D, PileNodes(p - 1).ProjectionLength, thetaSign * theta,
                                                                   SFFR * lateralinfo.ReturnPYmultsAtDepth(dz).P, lateralinfo.ReturnPYmultsAtDepth(dz).y)
                                Exit For
                            End If
                        Next
                    Next
                Else
                    If SFFR = 1 Then
                        For p = 1 To PileNodes.Count
                            For j = 1 To SoilLayers.Count
                                If SoilLayers(j - 1).StartDepth >= PileNodes(p - 1).z And PileNodes(p - 1).z > SoilLayers(j - 1).EndDepth Then
                                    SoilLayers(j - 1).MaterialRecorder(p, PileNodes(p - 1).z, PileNodes(p - 1).D, PileNodes(p - 1).ProjectionLength, thetaSign * theta,
                                                                        1, 1)
                                    Exit For
                                End If
                            Next
                        Next
                    Else
                        For p = 1 To PileNodes.Count
                            For j = 1 To SoilLayers.Count
                                If SoilLayers(j - 1).StartDepth >= PileNodes(p - 1).z And PileNodes(p - 1).z > SoilLayers(j - 1).EndDepth Then
                                    SoilLayers(j - 1).MaterialRecorder(p, PileNodes(p - 1).z, PileNodes(p - 1).D, PileNodes(p - 1).ProjectionLength, thetaSign * theta,
                                                                  SFFR, 1)

                                    Exit For
                                End If
                            Next
                        Next

                    End If
                End If
            End If

            ' Index 0 (the head node) is skipped for PZ elements, both here and where their
            ' elements are written below.
            For p = 2 To PileNodes.Count
                PZElements(p - 1).recordUniaxialMaterials()
            Next
            For p = 1 To PZPlateElements.Count
                PZPlateElements(p - 1).recordUniaxialMaterials()
            Next
            If lateralinfo.NonLinearPile = True Then
                For u = 1 To materials.Count
                    materials(u - 1).printmaterial(materials(u - 1).id)
                Next
                For owu = 1 To PileSections.Count
                    PileSections(owu - 1).SectionRecorder(owu)
                Next
            End If
            For v = 1 To PileNodes.Count
                PileNodes(v - 1).recordNode()
            Next
            For vv = 1 To restrictedNodes.Count
                restrictedNodes(vv - 1).recordNode()
            Next

            For vvv = 1 To restrictedNodes.Count
                restrictedNodes(vvv - 1).recordfixity(1, 1, 1)
            Next

            ' Fixes only the head rotation, leaving both translations free.
            If lateralinfo.HeadIsFixedForRotation Then
                PileNodes(0).recordfixity(0, 0, 1)
            End If

            ' Each PY element pairs with the node of the same index. Nodes at or below Depth0 get
            ' a zero-length element in direction 1 using material pz, which is the id written for
            ' that node above. Nodes above Depth0 get a zero spring instead.
            For pz = 1 To PYElements.Count
                If PileNodes(pz - 1).z <= Depth0 Then
                    PYElements(pz - 1).recordZeroElement(pz, 1, theta, 0)
                Else
                    PYElements(pz - 1).recordZeroSpring(theta)
                End If

            Next
            For pz = 2 To PileNodes.Count
                If PZElements(pz - 1).enable Then
                    PZElements(pz - 1).recordZeroElement(PZElements(pz - 1).matId, 2, theta, 0)
                End If

            Next

            For pz = 1 To PZPlateElements.Count
                If PZPlateElements(pz - 1).enable Then
                    PZPlateElements(pz - 1).recordZeroElement(PZPlateElements(pz - 1).matId, 2, theta, 0)
                End If
            Next
            PrintLine(1, "geomTransf Linear 1")
            For p = 1 To PileElements.Count
                ' Unlike the 3D path, sectionId is used directly as the list index here.
                PileElements(p - 1).recordElement(PileSections(PileElements(p - 1).sectionId))
            Next
            ' Type 0 is a static load case followed by result dumps. Type 1 is a
            ' displacement-controlled pushover. File 1 is closed inside each branch so the script
            ' is complete before RunTcl reads it.
            If lateralinfo.AnalysisType = 0 Then
                PrintLine(1, "pattern" & vbTab & "Plain 1 Linear {")
                For p = 1 To PileNodes.Count
                    PileNodes(p - 1).recordPointLoad()
                Next
                For p = 1 To PileElements.Count
                    PileElements(p - 1).recordtrapezoidalLoad()
                Next
                PrintLine(1, "}")
                AnalysisFileIO.recordStaticANalysis(lateralinfo.UseCustomTolerance, lateralinfo.CustomTolerancePercent)
                PrintLine(1, "set Disp  [ open " & Chr(34) & "disp.txt" & Chr(34) & " w+]")
                PrintLine(1, "for {set i 1} {$i < " & PileNodes.Count + 1 & "} {incr i} {")
                PrintLine(1, "puts $Disp [nodeDisp $i]")
                PrintLine(1, "}")
                PrintLine(1, "close $Disp")

                PrintLine(1, "set stressPile  [ open " & Chr(34) & "stressPile.txt" & Chr(34) & " w+]")
                ' The stress dump loop covers exactly the pile beam elements, because they are
                ' numbered after the PY elements.
                PrintLine(1, "for {set i " & PYElements.Count + 1 & "} {$i < " & PYElements.Count + PileElements.Count + 1 & "} {incr i} {")
                PrintLine(1, "puts $stressPile [eleResponse $i  localForces]")
                PrintLine(1, "}")
                PrintLine(1, "close $stressPile")

                PrintLine(1, "set stressPY  [ open " & Chr(34) & "StressPY.txt" & Chr(34) & " w+]")
                PrintLine(1, "for {set i 1} {$i < " & PYElements.Count + 1 & "} {incr i} {")
                PrintLine(1, "puts $stressPY [eleResponse $i  localForces]")
                PrintLine(1, "}")
                PrintLine(1, "close $stressPY")

                FileClose(1)


            ElseIf lateralinfo.AnalysisType = 1 Then
                PileNodes(0).recordDispRecorder(1)
                PrintLine(1, "set numdisp " & PileNodes.Count + 1)
                PrintLine(1, "set numpile1 " & PYElements.Count + 1)
                PrintLine(1, "set numpile2 " & PYElements.Count + PileElements.Count + 1)
                PrintLine(1, "set numpy " & PYElements.Count + 1)
                Dim pileele1 As Single
                Dim pileele2 As Single


                ' Unlike the 3D pushover, zero target displacements are written as is.
                FileOpen(2, tclSaveDir & "disphist.out", OpenMode.Output)
                For u = 1 To lateralinfo.DX.GetUpperBound(0) + 1
                    PrintLine(2, lateralinfo.DX(u - 1) * MOD_3D_Project.GeneralInfo.ConvDX)
                Next
                FileClose(2)

                pileele1 = PYElements.Count + 1
                pileele2 = PYElements.Count + PileElements.Count + 1
                AnalysisFileIO.recordPushoverANalysis(1, 1, pileele1, pileele2, lateralinfo.DX.GetUpperBound(0) + 1)
                FileClose(1)
            End If

            ' Runs the generated script from tclSaveDir, then collects its exit code.
            AnalysisFileIO.RunTcl(tclSaveDir, tclfileName, 0)
            AnalysisFileIO.getExitCode(tclSaveDir, 0)

        End Sub


    End Class
End Module
