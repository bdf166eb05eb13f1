Partial Module ShearDesign

    Partial Public Class ShearCalculator


#Region "Design -> Section Design -> Columns"
#Region "Calculations"

#Region "ACI"

#Region "Circular Section"

#Region "Shear"

        ''' <summary>
        ''' Returns the design shear capacity of a column section and writes each step to
        ''' ReportGenerator. It works on a unit-converted copy and builds concrete and steel
        ''' contributions, then checks their total and the stirrup spacing against limits. PmLeft
        ''' marks a failed check, RotateNeeded a failed spacing check, and _DBElementWarning
        ''' collects failure text. PMracted is rewritten from the flag handed to ACI_Vs_COL, and
        ''' MinCbRotation receives the spacing limit. A zero return with PmLeft set means the
        ''' combined capacity check failed.
        ''' </summary>
        Public Function ACI_Vu_CIRCOL_19(ByRef MySection As SectionModule.ConcreteSection, Pu As Double, Mu As Double, ByRef PMracted As Boolean, ByRef PmLeft As Boolean,
                                         ByRef _DBElementWarning As String, ByVal DesignCode As Integer, ByRef MinCbRotation As Double, ByRef RotateNeeded As Boolean,
                                         ByRef Vud As ConcreteCodeDefaults.ConcreteCode, ByVal FcPrime As Double, ByRef CapacityCheckFail As Boolean, ByRef ReportGenerator As FormulaFormatting.FractionBuilder, ByRef SectionDesignGeneralData As ProjectInfoHelper.ProjectInfo2) As Double

            ' Avf holds the vertical shear spacing, not an area. It is scaled by the length factor
            ' and compared with the spacing limits below.
            Dim Avf As Double = MySection.ShearSpacingVertical
            Dim Lamda As Double
            Dim CurrentUnits As UnitConversions.UnitConversion
            Dim tmpSection As SectionModule.ConcreteSection

            Dim phi_v As Double
            Dim phi_f As Double
            Dim phi_vn As Double
            Dim SectionDepth As Double
            ' BotVu is the upper limit used for the required steel shear, and TopVu the ceiling on
            ' the reduced total.
            Dim BotVu As Double, TopVu As Double
            ' Vs holds an effective depth in this method, not a steel force.
            Dim Vs As Double
            Dim SecArea As Double
            ' Keeps its default False unless the prestress test below assigns it; it is passed to
            ' the concrete stress routine.
            Dim FailureIdentifier As Boolean
            ' Reset before it is passed to ACI_AvMin and to the concrete stress routine.
            Dim AnalysisPreparationsOutputs As ProjectInfoHelper.ProjectInfo2

            ' Stays zero on paths that apply no spacing limit, and so does MinCbRotation.
            Dim MaxSpacing As Double
            Dim ShearCapacity As Double
            Dim AswWarning As String
            Dim ShearArea As Double
            Dim fyv As Double
            Dim ShearStress As Double
            Dim VsRequired As Double
            Dim RhoW As Double
            Dim Asw As Double
            Dim AvMin As Double
            Dim Vc As Double
            Dim Vn As Double

            ' Conversion goes to tmpSection, so MySection is only read. Its shear bar area and
            ' spacing are scaled separately in the block below.
            tmpSection = New SectionModule.ConcreteSection(BinaryResources.GetInt(1))
            MySection.Copy(tmpSection)
            ProjectInfoHelper.ResetProjectInfo(AnalysisPreparationsOutputs, BinaryResources.GetInt(0))

            SecArea = MySection.ShearRebar.SteelArea * BinaryResources.GetDouble(DepthDivisor)

            ' The same test guards the scaling back at the end, and DesignCode does not change in
            ' between, so CurrentUnits is always assigned wherever it is used.
            If DesignCode >= BinaryResources.GetInt(3) Then
                CurrentUnits = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(DesignCode - BinaryResources.GetInt(0)), UnitConversions.MaterialTable(BinaryResources.GetInt(1)))
                tmpSection.ModifyUnits(CurrentUnits, CBool(BinaryResources.GetInt(1)))
                ' Mu and FcPrime take one factor and Pu another. These values feed the concrete
                ' stress routine and the Mu test below, so each must match its quantity.
                Mu *= CurrentUnits.PoissonRatio
                FcPrime *= CurrentUnits.PoissonRatio
                Pu *= CurrentUnits.Moment
                Avf *= CurrentUnits.Dx
                SecArea *= CurrentUnits.CrossSectionArea
            End If

            phi_v = Vud.AllowShear
            phi_f = Vud.AllowShear
            fyv = tmpSection.SteelYieldStrength
            ' Stirrup yield is capped at a resource constant before it reaches ACI_Vs_COL and the
            ' report.
            fyv = Math.Min(fyv, BinaryResources.GetDouble(98))

            ReportGenerator.Add_TwoParameterMultiply("Maximum area of steel required within section boundaries", " =  ", " ", "", MySection.ShearRebar.Name, "", System.Math.Round(SecArea, BinaryResources.GetInt(IndexFifteen)), " m&sup2;")
            ReportGenerator.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo, " = ", System.Math.Round(phi_v, BinaryResources.GetInt(2)), "")
            ReportGenerator.Add_SimpleEqual(TextDecoder.Decode("", 58516), " = ", System.Math.Round(fyv, BinaryResources.GetInt(2)), " MPa")

            ' Effective depth: height less a resource multiple of the centre coordinate of the bar
            ' from RStop. The Max below raises it to a fixed fraction of the height when that is
            ' larger.
            Vs = tmpSection.Height - BinaryResources.GetDouble(DepthDivisor) * tmpSection.RStop(BinaryResources.GetInt(1)).CentreCoord

            ReportGenerator.Add_TwoParameterSubtract("Dv", " = ", "h ", "", "0.9h , ", "", System.Math.Round(Vs, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59359))
            Vs = Math.Max(Vs, BinaryResources.GetDouble(155) * tmpSection.Height)

            ReportGenerator.Add_TwoParameterMaxComma("Dv",
                                                    " = ", "max(", "", " = ", "", System.Math.Round(Vs, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58423))

            ' This ShearArea reaches only the report. ACI_ReturnConcreteShearArea replaces it
            ' before any calculation uses it.
            ShearArea = BinaryResources.GetDouble(10) * Math.Pow(Vs, BinaryResources.GetDouble(DepthDivisor)) / BinaryResources.GetDouble(IndexFifteen)
            ReportGenerator.Add_SimpleEqual(TextDecoder.Decode("", 61485), " = ", System.Math.Round(ShearArea, BinaryResources.GetInt(3)), " m&sup2;")

            ' When RhoW equals the resource constant at index 8, SecArea is set to that same
            ' constant, which changes the stirrup area passed to ACI_Vs_COL.
            RhoW = tmpSection.Return_ACI_pw(Vs)

            ' Asw and AswWarning are filled by Return_Asw; Asw then feeds the concrete stress
            ' routine.
            Asw = Return_Asw(tmpSection, AswWarning, SectionDesignGeneralData, ReportGenerator)

            If RhoW = BinaryResources.GetDouble(8) Then
                SecArea = BinaryResources.GetDouble(8)
                ReportGenerator.Add_SimpleText("For calculation of ultimate shear force, minimum concrete shear area is taken as follow:")
            End If

            ShearArea = ACI_ReturnConcreteShearArea(tmpSection, CBool(BinaryResources.GetInt(1)), ReportGenerator, SectionDesignGeneralData)
            ReportGenerator.Add_SimpleEqual("Minimum concrete area for ultimate shear capacity of section ", " = ",
                                            System.Math.Round(ShearArea, BinaryResources.GetInt(2)), " m&sup2;")

            AvMin = ACI_AvMin(tmpSection.ConcreteStrength, ReportGenerator, ShearArea, Vud, tmpSection.ShearSpacingVertical, tmpSection.SteelYieldStrength, Vs, Vs, AnalysisPreparationsOutputs)
            ' SectionDepth, the height divided by a resource constant, is passed to the stress
            ' routine.
            SectionDepth = tmpSection.Height / BinaryResources.GetDouble(DepthDivisor)

            ' For a prestress type above the resource integer, FailureIdentifier is taken from
            ' another resource integer; otherwise it keeps its default False.
            If MySection.PrestressType() > BinaryResources.GetInt(1) Then
                FailureIdentifier = CBool(BinaryResources.GetInt(0))
            End If

            ' Returns a stress; multiplying it by ShearArea gives the nominal concrete force Vc.
            ShearStress = ACI_318_Shear_stress_vc _
            (tmpSection.ConcreteStrength, ReportGenerator, Asw, AvMin,
             FcPrime, tmpSection.Area, RhoW, Vs, Vud, AnalysisPreparationsOutputs, FailureIdentifier, SectionDepth, Pu, Mu, CBool(BinaryResources.GetInt(1)))

            Vc = ShearStress * ShearArea

            ReportGenerator.Add_TwoParameterMultiply(TextDecoder.Decode("", 60045), " = ", TextDecoder.Decode("", 60634), " = ",
                                                     TextDecoder.Decode("", 57770), " = ", System.Math.Round(Vc, BinaryResources.GetInt(3)), " kN")

            ' ShearStress is reused from here on to hold the reduced concrete force, phi_v times
            ' Vc, not a stress. Every later comparison and sum uses it in that sense.
            ShearStress = phi_v * Vc

            ReportGenerator.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 60045), TextDecoder.Decode("", 62338),
                                                     System.Math.Round(phi_v, BinaryResources.GetInt(2)), "",
                                                     System.Math.Round(Vc, BinaryResources.GetInt(2)), "",
                                                     System.Math.Round(ShearStress, BinaryResources.GetInt(2)), " kN")

            ' Steel shear counts only when the spacing exceeds the resource constant at index 8.
            ' Otherwise phi_vn stays zero and the capacity rests on concrete alone.
            If Avf > BinaryResources.GetDouble(8) Then
                ' Lamda is minus one when PMracted, read as one, exceeds the resource integer,
                ' otherwise zero. After ACI_Vs_COL, PMracted is rebuilt by comparing Lamda with
                ' the constant at index 8.
                Lamda = If(CUInt(If(PMracted, 1, 0)) > CUInt(BinaryResources.GetInt(1)), -1, 0)

                Dim ss As Double = ACI_Vs_COL(Avf, SecArea, fyv, Vs, Lamda, ReportGenerator)

                PMracted = (If(Lamda = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1))
                phi_vn = phi_f * ss
            End If

            ReportGenerator.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 60045), TextDecoder.Decode("", 63550),
                                                     System.Math.Round(phi_f, BinaryResources.GetInt(2)), "",
                                                     TextDecoder.Decode("", 60045), TextDecoder.Decode("", 63550),
                                                     System.Math.Round(phi_vn, BinaryResources.GetInt(2)), " kN")

            ' The same constant multiplies the concrete strength inside the square root and
            ' divides the product outside it. The result scales with ShearArea and carries the
            ' strength factor phi_v.
            BotVu = phi_v * BinaryResources.GetDouble(93) * Math.Sqrt(tmpSection.ConcreteStrength * BinaryResources.GetDouble(86)) *
                    ShearArea / BinaryResources.GetDouble(86)
            ReportGenerator.Add_ThreeParameterMerge(TextDecoder.Decode("", 60045), " ", GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 57784),
                                                    "", "", "", "", TextDecoder.Decode("", 60634), TextDecoder.Decode("", 62338), TextDecoder.Decode("", 61861),
                                                    "", TextDecoder.Decode("", 57770), " = ", "", "",
                                                    System.Math.Round(BotVu, BinaryResources.GetInt(3)), " kN")

            ' TopVu adds the nominal, unreduced Vc to BotVu, while Vn below adds reduced values.
            TopVu = Vc + BotVu

            ReportGenerator.Add_TwoParameterAdd(TextDecoder.Decode("", 60045), " = ", GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 60045), TextDecoder.Decode("", 62338),
                                                TextDecoder.Decode("", 60045), " ", System.Math.Round(TopVu, BinaryResources.GetInt(3)), " kN")

            Vn = phi_vn + ShearStress

            ReportGenerator.Add_TwoParameterAdd(TextDecoder.Decode("", 60045), " = ", GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 60045), TextDecoder.Decode("", 62338),
                                                GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 60045), TextDecoder.Decode("", 63550), System.Math.Round(Vn, BinaryResources.GetInt(3)), " kN")


            ' When the reduced total exceeds TopVu, PmLeft is set and the warning appended.
            ' ShearCapacity and MaxSpacing then stay zero, so the method returns zero and
            ' MinCbRotation is zero.
            If phi_vn + ShearStress > TopVu Then

                PmLeft = CBool(BinaryResources.GetInt(1))

                ReportGenerator.Add_SimpleEqual(TextDecoder.Decode("", 63480) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 60045), " = ",
                                                Math.Round(Vn, BinaryResources.GetInt(2)), " kN < ")

                ReportGenerator.Add_SimpleText("The requirement is not met and expression will be considered unsafe.")
                _DBElementWarning = _DBElementWarning & " V<SUB>n</SUB> Fail in shear. "

            Else
                ShearCapacity = phi_vn + ShearStress

                ' Spacing limits apply only when |Mu| exceeds the reduced concrete force divided
                ' by the resource constant.
                If Math.Abs(Mu) > ShearStress / BinaryResources.GetDouble(DepthDivisor) Then

                    ReportGenerator.Add_SimpleText(TextDecoder.Decode("", 62137) &
                                                           Math.Round(Mu, BinaryResources.GetInt(2)) & " > V<SUB>p</SUB> ")

                    ' Example: with |Mu| at 120 and the scaled concrete force at 80, VsRequired
                    ' starts at 40. The Max below then raises it to the floor from ShearArea if
                    ' that floor is larger.
                    VsRequired = Math.Abs(Mu) - ShearStress / BinaryResources.GetDouble(DepthDivisor)

                    ReportGenerator.Add_TwoParameterSubtract(TextDecoder.Decode("", 60338), TextDecoder.Decode("", 59304), TextDecoder.Decode("", 60045), TextDecoder.Decode("", 63628),
                                                             TextDecoder.Decode("", 63489) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 60045), TextDecoder.Decode("", 62338),
                                                             Math.Round(VsRequired, BinaryResources.GetInt(2)), " kN")

                    VsRequired = Math.Max(VsRequired, BinaryResources.GetDouble(69) * ShearArea)

                    ReportGenerator.Add_TwoParameterMaxComma(TextDecoder.Decode("", 60045), TextDecoder.Decode("", 59517), TextDecoder.Decode("", 60045), TextDecoder.Decode("", 59304),
                                                             TextDecoder.Decode("", 60496), TextDecoder.Decode("", 62338),
                                                             Math.Round(VsRequired, BinaryResources.GetInt(2)), " kN")

                    ' Below BotVu the limit uses depth over one divisor and one cap; otherwise it
                    ' uses a different divisor and cap.
                    If VsRequired < BotVu Then
                        MaxSpacing = Math.Min(Vs / BinaryResources.GetDouble(DepthDivisor), BinaryResources.GetDouble(306))

                        ReportGenerator.Add_TwoParameterMinComma(TextDecoder.Decode("", 58801),
                                                                 " = ", "Min(", "", "4", "", Math.Round(MaxSpacing, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62956))

                        ' For example, if MaxSpacing resolves to 250 and Avf is 300, the spacing
                        ' fails. PmLeft and RotateNeeded are set, and the capacity drops to phi_vn
                        ' plus the scaled concrete force.
                        If Avf > MaxSpacing Then

                            PmLeft = CBool(BinaryResources.GetInt(1))
                            RotateNeeded = CBool(BinaryResources.GetInt(1))
                            ShearCapacity = phi_vn + ShearStress / BinaryResources.GetDouble(DepthDivisor)
                            _DBElementWarning = _DBElementWarning & " s Fail. "

                            ReportGenerator.Add_SimpleText("Minimum transverse steel requirement spacing for ACI Sectional Shear is more than maximum allowable steel spacing ")
                            ReportGenerator.Add_SimpleText("The requirement is not met and expression will be considered unsafe.")

                        End If

                    Else

                        MaxSpacing = Math.Min(Vs / BinaryResources.GetDouble(IndexFifteen), BinaryResources.GetDouble(95))

                        ReportGenerator.Add_TwoParameterMinComma(TextDecoder.Decode("", 58801),
                                                                 " = ", "Min(", "", "5", "", Math.Round(MaxSpacing, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62956))


                        If Avf > MaxSpacing Then

                            PmLeft = CBool(BinaryResources.GetInt(1))
                            RotateNeeded = CBool(BinaryResources.GetInt(1))
                            ShearCapacity = phi_vn + ShearStress
                            ' This branch replaces _DBElementWarning instead of appending to it,
                            ' so earlier warnings are dropped.
                            _DBElementWarning = TextDecoder.Decode("", 61048)
                            ReportGenerator.Add_SimpleText("According to specification minimum transverse steel requirement " _
                                                    & "neglected in determining nominal shear capacity for ACI Sectional Shear.")
                            ReportGenerator.Add_SimpleText("The requirement is not met and expression will be considered unsafe.")

                        End If
                    End If

                    ' Repeats the spacing comparison against whichever limit was just chosen, so
                    ' on each path only one of the fail block and this pass block runs. The pass
                    ' block clears PmLeft and restores the full reduced sum.
                    If Not (Avf > MaxSpacing) Then
                        PmLeft = CBool(BinaryResources.GetInt(0))
                        ShearCapacity = phi_vn + ShearStress

                        ReportGenerator.Add_TwoParameterAdd(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 60045), " = ",
                                                            GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 60045), TextDecoder.Decode("", 63550),
                                                            GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 60045), TextDecoder.Decode("", 62338),
                                                            System.Math.Round(ShearCapacity, BinaryResources.GetInt(2)), " kN")
                    End If

                Else

                    ' Small |Mu| needs no spacing check: MaxSpacing stays zero and PmLeft is
                    ' cleared.
                    ReportGenerator.Add_SimpleText(TextDecoder.Decode("", 62137) &
                                                           Math.Round(Mu, BinaryResources.GetInt(2)) & " > V<SUB>p</SUB>, minimum transverse steel is not required.")
                    ShearCapacity = phi_vn + ShearStress
                    PmLeft = CBool(BinaryResources.GetInt(0))

                    ReportGenerator.Add_TwoParameterAdd(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 60045), " = ", TextDecoder.Decode("", 60045), TextDecoder.Decode("", 63550),
                                                        TextDecoder.Decode("", 60045), TextDecoder.Decode("", 62338), System.Math.Round(ShearCapacity, BinaryResources.GetInt(2)), " kN")
                End If

            End If


            ' MinCbRotation takes MaxSpacing before conversion. It is then scaled by the length
            ' factor ratio, and ShearCapacity by the force factor ratio.
            MinCbRotation = MaxSpacing
            If DesignCode >= BinaryResources.GetInt(3) Then

                ShearCapacity *= BinaryResources.GetDouble(9) / CurrentUnits.PoissonRatio

                MinCbRotation *= (BinaryResources.GetDouble(9) / CurrentUnits.Dx)

                ReportGenerator.Add_SimpleEqual(TextDecoder.Decode("", 57749), " = ",
                                                Math.Round(MaxSpacing, SectionDesignGeneralData.Alignment), SectionDesignGeneralData.Finish)

                ReportGenerator.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 60045), " = ",
                                                System.Math.Round(ShearCapacity, BinaryResources.GetInt(2)), SectionDesignGeneralData.Material)

            End If

            Return ShearCapacity

        End Function

#End Region

#End Region

#End Region

#End Region

#End Region

    End Class

End Module
