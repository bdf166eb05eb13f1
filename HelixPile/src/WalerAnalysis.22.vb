Partial Module WalerAnalysis
    Partial Public Class Waler



        ''' <summary>
        '''  Performs Capacity checks for Single Hydwale for a list of Piles specified by INDEX below:
        ''' </summary>
        ''' <param name="INDEX">Index for the Piles data to be </param>
        ''' <param name="MyPierData">Pile data foir which the checks are to be completed</param>
        ''' <param name="SectionIndex">When running </param>
        Public Sub PerformCapacityHYDwaleChecks(ByRef INDEX As Integer,
                                              ByRef MyPierData As SummaryTableBuilder.DesignSection, ByRef MyModule As BeamJackModule.JackBeam,
                                              ByRef SectionIndex As Integer, ByRef mydeep As CountryLookup.ProjectModel,
                                              ByVal bBuckling As Boolean)

            ' One BeamChecker instance runs the Mall_SteelBeam capacity check at every joint of
            ' the loop below.
            Dim myCapacity As New SteelDesignChecks.BeamChecker
            Dim YCapNumY As Integer = -1

            Dim ActualJoint() As Integer, ActualSeg() As Integer
            Dim SupportSeg() As Double
            Dim ActualArray1() As Integer
            Dim ActualArray2() As Integer
            Dim Lub() As Double, Lux() As Double, Luy() As Double, Minor() As Double
            ' GenerateUnbracedLengthsAndIndexes fills the per-joint arrays Lub, Lux, Luy and
            ' Minor, which the loop indexes by k. Each must have at least as many entries as
            ' Results.CoordX, or the loop throws when it indexes past their ends.
            GenerateUnbracedLengthsAndIndexes(SupportSeg, ActualArray1, ActualArray2, ActualJoint, ActualSeg,
                                              YCapNumY, SectionIndex, INDEX, Lub, Lux, mydeep, bBuckling, Luy, Minor)
            ' SnapTolerance is only used by IsAtJoint below, to decide whether a joint's span
            ' length falls on one of the joint positions. It is Toler by default and 0.05 when
            ' UnitSystem is greater than 1.
            Dim SnapTolerance As Double = Toler
            If MyPierData.ProjectInfo.UnitSystem > 1 Then SnapTolerance = 0.05



            Dim AtJoints As New List(Of Double)
            Dim X As Double = MyModule.x
            Dim ModulesonPier As Integer = 0
            Dim FinalCheck As Double
            Dim CapacityOut As Double
            Dim JointList1 As List(Of Integer) = Nothing
            Dim JointList2 As List(Of Integer) = Nothing
            ' ModulesonPier is 0, so getJoints is called with False. The positions it returns are
            ' compared with Results.SpanLength(k) for the joint check.
            AtJoints = getJoints(X, CBool(ModulesonPier), JointList1, JointList2)
            ' PierCheck is created once and is not reset inside the loop. StressCheck,
            ' Utilization, IsSwayFrame and the lengths set in Case 2 therefore carry over from one
            ' joint into the next.
            Dim PierCheck As New SteelBeamXml.BeamCheckData
            PierCheck.Kx = 1
            PierCheck.Ky = 1
            PierCheck.FlexuralCapacity = 1
            PierCheck.ShearCapacity = 1
            PierCheck.Eccentricity = 1
            Dim REinforcementX As Double = 1
            Dim REinforcementY As Double = 1
            ' With multiple beams, capacities are multiplied by nBeams (REinforcementX) and
            ' applied forces by 1/nBeams (REinforcementY). For example, nBeams = 2 gives factors 2
            ' and 0.5.
            If MyModule.UseMultipleBeams Then
                REinforcementX = MyModule.nBeams
                REinforcementY = 1 / MyModule.nBeams
            End If
            PierCheck.PhiFactor = 0.9
            PierCheck.IsSwayFrame = True
            ' FY is the structural factor from GetFS_Structural. For a service (allowable-stress)
            ' code it is forced to 1, so every later multiplication or division by FY has no
            ' effect.
            Dim FY As Double = GetFS_Structural(SectionIndex, MyPierData)
            If SteelCodes.CodeRecords(MyPierData.MySteelCode).IsService Then
                FY = 1
            End If
            ' REinforcementY now holds both the per-beam share and FY. For example, nBeams = 2 and
            ' FY = 1.6 give 0.5 × 1.6 = 0.8, and PJ and MI are scaled by this before the check.
            REinforcementY = REinforcementY * FY
            Dim k As Integer
            ' For each joint k, the unbraced lengths and FS are stored for section SectionIndex,
            ' and a report is written into MyXML(k).
            For k = 0 To Me.Results.CoordX.GetUpperBound(0)
                PierCheck.Lb = Lub(k)
                PierCheck.Lx = Lux(k)
                PierCheck.Ly = Luy(k)

                Results.RES(SectionIndex).Lux(k) = Lux(k)
                Results.RES(SectionIndex).Luy(k) = PierCheck.Ly
                Results.RES(SectionIndex).Lub(k) = Lub(k)
                Results.RES(SectionIndex).FS(k) = FY
                Me.Results.RES(SectionIndex).MyXML(k).Add_SimpleText("Considering Steel Beam for Pier " & Name)
                Me.Results.RES(SectionIndex).MyXML(k).Add_SimpleText("Results for Joint " & k & " and Pier Section " & SectionIndex)

                Me.Results.RES(SectionIndex).MyXML(k).Add_SimpleText("X Coordinate of Joint in Input file = " & Math.Round((Me.Results.CoordX(k)), 2) & MyPierData.ProjectInfo.pan)
                Me.Results.RES(SectionIndex).MyXML(k).Add_SimpleText("Y Coordinate of Joint in Input file = " & Math.Round((Me.Results.CoordY(k)), 2) & MyPierData.ProjectInfo.pan)

                ' highestbend is the larger absolute end shear of VI(k) and VJ(k). It is passed to
                ' Mall_SteelBeam.
                Dim highestbend As Double = Math.Max(Math.Abs(Me.Results.RES(SectionIndex).VI(k)), Math.Abs(Me.Results.RES(SectionIndex).VJ(k)))
                highestbend = Math.Max(Math.Abs(Me.Results.RES(SectionIndex).VI(k)), Math.Abs(Me.Results.RES(SectionIndex).VJ(k)))
                ' The segment type picks which beam is checked: -1 or 0 checks PrimaryBeam, 1
                ' checks JackBeamB, 2 checks JackBeamA and 3 checks SecondaryBeam. Any other value
                ' matches no case, and FinalCheck keeps its value from the previous joint.
                Dim bSegType As Integer = getSegmentTypeAt(Results.SpanLength(k), Segments)
                ' A NaN axial force is written back into Results as 0, so it cannot spread into
                ' the ratios computed from PJ.
                If Double.IsNaN(Results.RES(SectionIndex).PJ(k)) Then
                    Results.RES(SectionIndex).PJ(k) = 0

                End If
                Select Case bSegType
                    Case -1, 0
                        FinalCheck = myCapacity.Mall_SteelBeam(MyModule.PrimaryBeam, SteelCodes.CodeRecords(MyPierData.MySteelCode), PierCheck,
                                                               REinforcementY * Results.RES(SectionIndex).PJ(k),
                                                               MyPierData.ProjectInfo.UnitSystem, REinforcementY * Results.RES(SectionIndex).MI(k), Minor(k), False, -1, Results.RES(SectionIndex).MyXML(k), highestbend, MyPierData.ProjectInfo, CapacityOut, Nothing)
                    Case 1
                        FinalCheck = myCapacity.Mall_SteelBeam(MyModule.JackBeamB, SteelCodes.CodeRecords(MyPierData.MySteelCode), PierCheck,
                                                               REinforcementY * Results.RES(SectionIndex).PJ(k),
                                                               MyPierData.ProjectInfo.UnitSystem, REinforcementY * Results.RES(SectionIndex).MI(k), Minor(k), False, -1, Results.RES(SectionIndex).MyXML(k), highestbend, MyPierData.ProjectInfo, CapacityOut, Nothing)
                        ' The reference value myb is RamMoment under a service code and RamForce
                        ' otherwise. In both cases it is echoed to the report as "b".
                        Dim myb As Double = 0
                        If SteelCodes.CodeRecords(MyPierData.MySteelCode).IsService Then
                            myb = MyModule.RamMoment
                            Me.Results.RES(SectionIndex).MyXML(k).Add_SimpleEqual("b", "=", System.Math.Round(myb, MyPierData.ProjectInfo.aj), MyPierData.ProjectInfo.r)
                        Else
                            myb = MyModule.RamForce
                            Me.Results.RES(SectionIndex).MyXML(k).Add_SimpleEqual("b", "=", System.Math.Round(myb, MyPierData.ProjectInfo.aj), MyPierData.ProjectInfo.r)
                        End If
                        ' The ratio is formed only when myb is positive, which avoids dividing by
                        ' zero. For example, MI = 40, REinforcementY = 1 and myb = 80 give 0.5. If
                        ' that exceeds the current StressCheck, it becomes the governing ratio and
                        ' SlendernessRatio records myb.
                        If myb > 0 Then
                            Dim MyFractb As Double = Math.Abs(REinforcementY * Results.RES(SectionIndex).MI(k)) / myb
                            Me.Results.RES(SectionIndex).MyXML(k).Add_FractionTwoByOne("f", "=", "M", "", "", "b", "", "", "P", "b", "", System.Math.Round(MyFractb, 2), "")
                            If MyFractb > PierCheck.StressCheck Then
                                PierCheck.StressCheck = MyFractb
                                PierCheck.SlendernessRatio = myb
                                Me.Results.RES(SectionIndex).MyXML(k).Add_SimpleText("For End Plates, With Minimum Bolt Spacing of 5 inches")
                            End If
                        End If

                    Case 2
                        ' For JackBeamA the frame is treated as non-sway and all three unbraced
                        ' lengths are set to XW. These values stay on PierCheck for the joints
                        ' that follow.
                        PierCheck.IsSwayFrame = False
                        PierCheck.Ly = XW
                        PierCheck.Lx = XW
                        PierCheck.Lb = XW
                        FinalCheck = myCapacity.Mall_SteelBeam(MyModule.JackBeamA, SteelCodes.CodeRecords(MyPierData.MySteelCode), PierCheck,
                                                   REinforcementY * Results.RES(SectionIndex).PJ(k),
                                                   MyPierData.ProjectInfo.UnitSystem, REinforcementY * Results.RES(SectionIndex).MI(k), Minor(k), False, -1, Results.RES(SectionIndex).MyXML(k), highestbend, MyPierData.ProjectInfo, CapacityOut, Nothing)
                    Case 3
                        FinalCheck = myCapacity.Mall_SteelBeam(MyModule.SecondaryBeam, SteelCodes.CodeRecords(MyPierData.MySteelCode), PierCheck,
                                                               REinforcementY * Results.RES(SectionIndex).PJ(k),
                                                               MyPierData.ProjectInfo.UnitSystem, REinforcementY * Results.RES(SectionIndex).MI(k), Minor(k), False, -1, Results.RES(SectionIndex).MyXML(k), highestbend, MyPierData.ProjectInfo, CapacityOut, Nothing)
                End Select

                ' Segment types 1 and 3 also get an axial stress ratio against an allowable area
                ' term ax. Under a service code ax is RamSectionAreaAlt; otherwise it is
                ' RamSectionArea / FY.
                If bSegType = 1 Or bSegType = 3 Then
                    Dim ax As Double
                    If SteelCodes.CodeRecords(MyPierData.MySteelCode).IsService Then
                        ax = MyModule.RamSectionAreaAlt
                        Me.Results.RES(SectionIndex).MyXML(k).Add_SimpleEqual("f", "=", System.Math.Round(ax, MyPierData.ProjectInfo.ai),
    MyPierData.ProjectInfo.b & "   allowable value")
                    Else
                        ax = MyModule.RamSectionArea / FY
                        Me.Results.RES(SectionIndex).MyXML(k).Add_TwoParameterFractionExtended("f", "=", "P", "A",
        "", " 0.6 F", "y", "", System.Math.Round(ax, MyPierData.ProjectInfo.ai), MyPierData.ProjectInfo.b & " ",
        System.Math.Round(MyModule.RamSectionArea, MyPierData.ProjectInfo.ai), 0, 0,
        System.Math.Round(FY, 2))

                    End If

                    ' The per-beam axial force is divided by ax. For example, PJ = 60 with nBeams
                    ' = 2 gives 30 per beam; with ax = 100 the ratio is 0.3. It governs only if it
                    ' exceeds the StressCheck so far.
                    Dim asuppress As Double = Math.Abs(Me.Results.RES(SectionIndex).PJ(k) / REinforcementX) / ax
                    Me.Results.RES(SectionIndex).MyXML(k).Add_TwoParameterFractionExtended("Combined Bending and Compression: f", "=",
"P", "A", "", "f", "=", "", System.Math.Round(asuppress, 2), "",
System.Math.Round(Math.Abs(Me.Results.RES(SectionIndex).PJ(k) / REinforcementX), 2), 0, 0, System.Math.Round(ax, MyPierData.ProjectInfo.ai))
                    If asuppress > PierCheck.StressCheck Then
                        Results.RES(SectionIndex).StressCheck(k) = asuppress
                        Results.RES(SectionIndex).StressCheckM(k) = asuppress
                        PierCheck.StressCheck = asuppress
                        Me.Results.RES(SectionIndex).MyXML(k).Add_SimpleText("Joint is located on a Braced Segment Only Slenderness Ratio Is Checked")
                    End If
                End If
                ' Type -1 skips the joint and the hidden-module checks. Types 0 to 3 go on to the
                ' test of whether the point lies on a joint.
                If bSegType >= 0 Then

                    If IsAtJoint(AtJoints, Results.SpanLength(k), SnapTolerance) Then
                        Dim MyJoint As String = " "
                        Me.Results.RES(SectionIndex).MyXML(k).Add_SimpleEqual("L", "=", System.Math.Round(Results.SpanLength(k), 2),
                                                                     MyPierData.ProjectInfo.pan & "  is at a Joint. Therefore Check with full Inplane Unbraced Length: " & System.Math.Round(SnapTolerance, 2))


                        ' Vstar is the bending allowable at the joint. Under a service code it is
                        ' SecondaryMoment, or SecondaryStress when MJ is negative. Otherwise it is
                        ' PrimaryMoment or PrimaryStress divided by FY. A negative MJ also sets
                        ' the " non-sideway " label.
                        Dim Vstar As Double
                        If SteelCodes.CodeRecords(MyPierData.MySteelCode).IsService Then
                            Vstar = MyModule.SecondaryMoment
                            If Results.RES(SectionIndex).MJ(k) < 0 Then
                                Vstar = MyModule.SecondaryStress
                                MyJoint = " non-sideway "
                            End If
                            Me.Results.RES(SectionIndex).MyXML(k).Add_SimpleEqual("M", "b" & MyJoint,
                                                              System.Math.Round(Vstar, MyPierData.ProjectInfo.ai),
                                                              MyPierData.ProjectInfo.r & "  in")
                        Else
                            Vstar = MyModule.PrimaryMoment / FY
                            If Results.RES(SectionIndex).MJ(k) < 0 Then
                                Vstar = MyModule.PrimaryStress / FY
                                MyJoint = " non-sideway "
                            End If
                            Me.Results.RES(SectionIndex).MyXML(k).Add_TwoParameterFractionExtended("M", "b" & MyJoint, "M",
                                                                  "b", "", "0.9 F", "y", "", System.Math.Round(Vstar, MyPierData.ProjectInfo.aj),
                                                                  "", System.Math.Round(MyModule.PrimaryMoment, MyPierData.ProjectInfo.ai),
                                                                  0, 0, System.Math.Round(FY, 2))

                        End If

                        Dim JointCheck As Double = Math.Abs(Me.Results.RES(SectionIndex).MJ(k) / REinforcementX) / Vstar
                        Me.Results.RES(SectionIndex).MyXML(k).Add_TwoParameterFractionExtended("f", "=" & MyJoint, "M", "0.9F", "", "y", "b", "", System.Math.Round(JointCheck, 2), "",
    System.Math.Round(Math.Abs(Me.Results.RES(SectionIndex).MJ(k) / REinforcementX), 2), 0, 0, System.Math.Round(Vstar, MyPierData.ProjectInfo.aj))
                        If JointCheck > PierCheck.StressCheck Then
                            Results.RES(SectionIndex).StressCheck(k) = JointCheck
                            Me.Results.RES(SectionIndex).MyXML(k).Add_SimpleText("Joint Governs")
                            PierCheck.StressCheck = JointCheck
                            FinalCheck = Vstar * FY
                        End If


                        ' For hidden modules an extra capacity capn is computed. Under a service
                        ' code it is AuxiliaryOffsetA; otherwise it is AuxiliaryOffsetB / FY.
                        ' Utilization is then lowered to capn × FY whenever that is smaller, and
                        ' the report shows the value before and after.
                        If MyModule.IsHidden Then
                            Me.Results.RES(SectionIndex).MyXML(k).Add_SimpleText("Additional Check for ETABS")
                            Dim capn As Double = 0

                            If SteelCodes.CodeRecords(MyPierData.MySteelCode).IsService Then
                                Me.Results.RES(SectionIndex).MyXML(k).Add_SimpleEqual("C", "=", System.Math.Round(MyModule.AuxiliaryOffsetA, MyPierData.ProjectInfo.ai), MyPierData.ProjectInfo.b & "   default allowable value")
                                capn = MyModule.AuxiliaryOffsetA
                            Else

                                Me.Results.RES(SectionIndex).MyXML(k).Add_SimpleEqual("C", "n", System.Math.Round(MyModule.AuxiliaryOffsetB, MyPierData.ProjectInfo.ai), MyPierData.ProjectInfo.b & "   default allowable value")
                                capn = MyModule.AuxiliaryOffsetB / FY
                                Me.Results.RES(SectionIndex).MyXML(k).Add_TwoParameterFractionExtended("C", "=", "C", "n", "",
"F", "y", "", System.Math.Round(capn, MyPierData.ProjectInfo.ai), MyPierData.ProjectInfo.b & "   default allowable value", System.Math.Round(Math.Abs(capn), MyPierData.ProjectInfo.ai), 0, 0, System.Math.Round(FY, 2))

                            End If
                            Me.Results.RES(SectionIndex).MyXML(k).Add_SimpleEqual("C", "min", System.Math.Round(PierCheck.Utilization, MyPierData.ProjectInfo.ai), MyPierData.ProjectInfo.b & " ")
                            Me.Results.RES(SectionIndex).MyXML(k).Add_SimpleEqual("F", "", System.Math.Round(FY, 2), "y")
                            PierCheck.Utilization = Math.Min(PierCheck.Utilization, capn * FY)
                            Me.Results.RES(SectionIndex).MyXML(k).Add_TwoParameterMinComma("C", "=", "C", "min", "n", "=",
                                System.Math.Round(PierCheck.Utilization, MyPierData.ProjectInfo.ai), "")


                        End If

                    End If


                End If

                ' The capacity is scaled up to all beams and divided by FY for storage. For
                ' example, FinalCheck = 100, nBeams = 2 and FY = 1.6 give 200 / 1.6 = 125 for both
                ' McapL and McapR.
                FinalCheck = FinalCheck * REinforcementX
                Results.RES(SectionIndex).McapL(k) = FinalCheck / FY
                Results.RES(SectionIndex).McapR(k) = FinalCheck / FY
                Results.RES(SectionIndex).StressCheck(k) = PierCheck.StressCheck
                Results.RES(SectionIndex).StressCheckM(k) = PierCheck.StressCheck
                ' The shear capacity is Utilization × REinforcementX / FY. The shear ratio divides
                ' the larger end shear by it, but only when Utilization is positive; otherwise
                ' StressCheckV is set to XW.
                Results.RES(SectionIndex).VcapL(k) = PierCheck.Utilization * REinforcementX / FY
                Results.RES(SectionIndex).VcapR(k) = PierCheck.Utilization * REinforcementX / FY
                If PierCheck.Utilization > 0 Then
                    PierCheck.StressCheckV = Math.Max(Math.Abs(Results.RES(SectionIndex).VI(k)), Math.Abs(Results.RES(SectionIndex).VJ(k))) / Results.RES(SectionIndex).VcapL(k)
                Else
                    PierCheck.StressCheckV = XW
                End If
                Results.RES(SectionIndex).StressCheckV(k) = PierCheck.StressCheckV
            Next


        End Sub

    End Class
End Module
