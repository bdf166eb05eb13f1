Imports DeepExLinkCsharp
Imports DeepEx2

Partial Module ShearDesign
    Partial Public Class ShearCalculator

        Public Const AlternateCount As Integer = 6


        ''' <summary>
        ''' Divides the area from Return_Asw by the value that Temp_Val_For_Shear_Reinf_Calculations
        ''' writes into tempValue through its ByRef argument. Both helpers append to report before
        ''' this method adds its own line, so the text appears in call order. If tempValue is left
        ''' at zero, the quotient is Infinity, or NaN when the area is also zero. That value is
        ''' printed and returned unchanged.
        ''' </summary>
        Public Function Return_S_Rv(ByRef concreteSection As SectionModule.ConcreteSection, ByRef shearForce As Double, ByRef report As String, ByRef project As ProjectInfoHelper.ProjectInfo2,
                                    ByRef builder As FormulaFormatting.FractionBuilder, ByRef factor As Double, ByRef code As ConcreteCodeDefaults.ConcreteCode) As Double
            Dim asw As Double
            asw = Return_Asw(concreteSection, report, project, builder)

            Dim tempValue As Double
            Temp_Val_For_Shear_Reinf_Calculations(concreteSection, shearForce, factor, tempValue, report, code.gSteel, code, project)
            Dim spacing As Double = asw / tempValue

            report = report & "<br> " & " s<sub>" & "</sub>   = " & Math.Round(spacing, 3) & " in<sup>2</sup>" & project.Finish & " <br>"

            ' The formula entry is added only when IsActive is set; the HTML report line above is
            ' written either way.
            If IsActive Then
                builder.Formulas.Add("$ #" & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2859)) & "#A<sub>s</sub>  " & " = " & Math.Round(spacing, 3) & "in<sup>2</sup> " & "#")
            End If

            Return spacing
        End Function

        ''' <summary>
        ''' Picks a shear magnitude from the element's loads by Type. For Type 0 only load cases 0
        ''' and 2 are read, from the matching BottomLoads entry, and any other case returns 0. For
        ''' Type 1 the load case is ignored and the larger magnitude of c and odj in TopLoads(1) is
        ''' used, so c = -12 and odj = 9 give 12. Any other Type returns 0.
        ''' </summary>
        Public Function Return_VED(ByRef element As SectionXmlHelper.ConcreteElement, ByRef loadCase As Integer) As Double


            Dim shearForce As Double
            Select Case element.Type

                Case 0
                    If loadCase = 0 Then
                        shearForce = Math.Abs(element.BottomLoads(0).c)
                    ElseIf loadCase = 2 Then
                        shearForce = Math.Abs(element.BottomLoads(2).c)
                    End If

                Case 1
                    shearForce = Math.Max(Math.Abs(element.TopLoads(1).c), Math.Abs(element.TopLoads(1).odj))

            End Select

            Return shearForce
        End Function

        ''' <summary>
        ''' Computes the spacing through Return_S_Rv, then overwrites the caller's spacing with that
        ''' value floored to a multiple of a unit-dependent increment, and returns the placement
        ''' text. The increment is one stored constant for unit system 1 and another for system 2.
        ''' For any other system, the system-2 constant is rescaled by the ratio of MaterialTable
        ''' entry 1 to that system's entry.
        ''' </summary>
        Public Function Return_Calculated_Spacing_String(ByRef concreteSection As SectionModule.ConcreteSection, ByRef shearForce As Double, ByRef spacing As Double,
                                                         ByRef report As String, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef builder As FormulaFormatting.FractionBuilder, ByRef factor As Double, ByRef code As ConcreteCodeDefaults.ConcreteCode) As String

            spacing = Return_S_Rv(concreteSection, shearForce, report, project, builder, factor, code)
            Dim placeText As String
            Dim placedSpacing As Double
            Dim increment As Double = BinaryResources.GetDouble(85)

            If project.UnitSystem = 1 Then
                increment = BinaryResources.GetDouble(9)
            ElseIf project.UnitSystem = 2 Then
                increment = BinaryResources.GetDouble(85)
            Else
                increment = BinaryResources.GetDouble(85) * UnitConversions.MaterialTable(1).D / UnitConversions.MaterialTable(project.UnitSystem - 1).D
            End If

            ' Int floors toward negative infinity, so with an increment of 0.5 a spacing of 7.3
            ' becomes Int(14.6) * 0.5 = 7.0; this floored value is what the caller receives
            ' through spacing.
            spacing = Int(spacing / increment) * increment
            ' The printed value is the floored spacing multiplied once more by the increment, so
            ' the example above would show 7.0 * 0.5 = 3.5; placedSpacing is not written back to
            ' spacing.
            placedSpacing = spacing * increment

            placeText = "#Place " & concreteSection.ShearRebar.Name & " @ " & placedSpacing

            report = report & placeText & " <br>"

            Dim logText As String = "$ " & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2860)) & " "
            logText = logText & " " & concreteSection.ShearRebar.Name & " "
            logText = logText & " at an additional " & placedSpacing & "$ "
            ' Unlike the other report helpers here, this formula entry is added whether or not
            ' IsActive is set.
            builder.Formulas.Add(logText)

            Return placeText
        End Function

        ''' <summary>
        ''' Returns a stored coefficient times the square root of the concrete strength divided by
        ''' the steel yield strength, after bringing both strengths into the units of system 2.
        ''' </summary>
        Public Function Return_pw_min(ByRef concreteSection As SectionModule.ConcreteSection, ByRef report As String, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef builder As FormulaFormatting.FractionBuilder) As Double

            Dim ratio As Double

            Dim yieldStrength As Double
            Dim concreteStrength As Double

            yieldStrength = concreteSection.SteelYieldStrength
            concreteStrength = concreteSection.ConcreteStrength

            ' In a single-line If, every statement after a colon belongs to the Then part, so both
            ' strengths are rescaled only when the unit system is not 2. Both get the same ratio
            ' r, so the result changes by sqrt(r) / r rather than cancelling; for r = 4 the ratio
            ' halves.
            If project.UnitSystem <> 2 Then ratio = UnitConversions.MaterialTable(project.UnitSystem - 1).d / UnitConversions.MaterialTable(1).d : yieldStrength = yieldStrength * ratio : concreteStrength = concreteStrength * ratio


            Dim minRatio As Double = BinaryResources.GetDouble(828) * Math.Sqrt(concreteStrength) / yieldStrength


            report = report & "<br> "
            report = report & " = " & Math.Round(minRatio, 3) & "                            ##Where Fy is specified yield strength of reinforcement, psi# ;        " & "  #and Fc′is specified compressive strength of concrete, psi. <br> # "

            If IsActive Then
                builder.Formulas.Add("$ #" & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2861)) & " # $ ")


                builder.Formulas.Add("$ # " & Math.Round(minRatio, 3) & " # $ ")
            End If

            Return minRatio

        End Function

        ''' <summary>
        ''' Computes area / (spacing * width * sin(angle)), where angle is Alpha scaled by a ratio
        ''' of two stored constants before Math.Sin, which takes radians. A zero spacing, width or
        ''' sine gives Infinity or NaN, which is rounded into the report and returned.
        ''' </summary>
        Public Function Return_pw(ByRef concreteSection As SectionModule.ConcreteSection, ByRef area As Double, ByRef spacing As Double, ByRef sectionWidth As Double, ByRef limit As Double,
                                  ByRef report As String, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef builder As FormulaFormatting.FractionBuilder) As Double

            Dim angle As Double = concreteSection.Alpha * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            Dim ratio As Double = area / (spacing * sectionWidth * Math.Sin(angle))


            report = report & "<br> "
            report = report & " = " & Math.Round(ratio, 3) & "            "

            If IsActive Then
                builder.Formulas.Add("$ #" & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2862)) & "              #$ ")
                builder.Formulas.Add("$ =#" & Math.Round(ratio, 3) & "              #$ ")
            End If

            Return ratio
        End Function

        ''' <summary>
        ''' Evaluates the same expression as Return_pw, area / (width * spacing * sin(angle)), so
        ''' the caller decides what the spacing argument means; the result is labelled with
        ''' project.Finish.
        ''' </summary>
        Public Function Return_Calculated_maximum_Spacing(ByRef concreteSection As SectionModule.ConcreteSection, ByRef area As Double, ByRef spacing As Double,
                                                          ByRef sectionWidth As Double, ByRef report As String, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef builder As FormulaFormatting.FractionBuilder) As Double

            Dim angle As Double = concreteSection.Alpha * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            Dim maxSpacing As Double = area / (sectionWidth * spacing * Math.Sin(angle))
            report = report & "<br> "

            report = report & "smax =   " & Math.Round(maxSpacing, 3) & " " & project.Finish & " <br>"

            If IsActive Then

                builder.Formulas.Add("$ #" & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2863)) & "# © ")

                builder.Formulas.Add("$ " & Math.Round(maxSpacing, 3) & " © ")
            End If

            Return maxSpacing
        End Function

        ''' <summary>
        ''' The allowed maximum is a stored coefficient times the depth that Return_D gives for this
        ''' section.
        ''' </summary>
        Public Function Return_Maximum_Spacing(ByRef concreteSection As SectionModule.ConcreteSection, ByRef report As String, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef builder As FormulaFormatting.FractionBuilder) As Double
            Dim sectionDepth As Double = Return_D(concreteSection)

            Dim maxSpacing As Double = BinaryResources.GetDouble(234) * sectionDepth

            report = report & "<br> "
            report = report & "Maximum Allowed Spacing = " & Math.Round(maxSpacing, 3) & "        "
            If IsActive Then

                builder.Formulas.Add("$ #" & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2864)) & " $ ")
                builder.Formulas.Add("$ ~" & Math.Round(maxSpacing, 3) & project.Finish & " $ ")
            End If

            Return maxSpacing
        End Function

        ''' <summary>
        ''' Both maxima are computed first, so their report lines are appended before the result is
        ''' chosen. The result is the smallest of the caller's limit, the calculated maximum, the
        ''' allowed maximum and a stored cap. For example, limit 10, calculated 12, allowed 9 and
        ''' cap 24 give 9.
        ''' </summary>
        Public Function Return_Final_Spacing(ByRef concreteSection As SectionModule.ConcreteSection, ByRef area As Double,
                                             ByRef spacing As Double, ByRef sectionWidth As Double, ByRef limit As Double, ByRef extra As Double,
                                             ByRef report As String, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef builder As FormulaFormatting.FractionBuilder) As Double

            Dim calculatedMax As Double = Return_Calculated_maximum_Spacing(concreteSection, area, spacing, sectionWidth, report, project, builder)
            Dim allowedMax As Double = Return_Maximum_Spacing(concreteSection, report, project, builder)

            Return Math.Min(Math.Min(Math.Min(limit, calculatedMax), allowedMax), BinaryResources.GetDouble(98))
        End Function
        ''' <summary>
        ''' Sizes ties from the first bottom bar, so concreteSection.RSbot needs at least one entry.
        ''' Tie spacing is the smaller of the scaled limit and a bar-diameter limit, which is itself
        ''' capped by a stored constant. ShearSpacingHorizontal and Sh_crit are written onto the
        ''' section, both floored with Int and divided by the constant that scales the limit.
        ''' Multiplying Sh_crit back by that constant therefore gives the floored critical spacing
        ''' shown in the text.
        ''' </summary>
        Public Function Return_Final_Spacing_Columns(ByRef concreteSection As SectionModule.ConcreteSection, ByRef area As Double,
                                                     ByRef spacing As Double, ByRef sectionWidth As Double, ByRef limit As Double, ByRef extra As Double, ByRef report As String,
                                                     ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef builder As FormulaFormatting.FractionBuilder) As Double
            Dim tieSpacing As Double

            Dim maxSpacing As Double

            Dim barDiameter As Double

            barDiameter = concreteSection.RSbot(0).Bar.Diameter
            'calculated max spacing
            maxSpacing = Math.Min(BinaryResources.GetDouble(97) * barDiameter, BinaryResources.GetDouble(359)) ' max spacing

            'Note we ignore Av' bars here . as they are included with Ag column area

            tieSpacing = Math.Min(limit * BinaryResources.GetDouble(85), maxSpacing) ' At spacing in inches
            concreteSection.ShearSpacingHorizontal = Int(tieSpacing) / BinaryResources.GetDouble(85) ' for output
            concreteSection.Sh_crit = Int(BinaryResources.GetDouble(111) * tieSpacing) / BinaryResources.GetDouble(85)
            Dim criticalSpacing As Double = concreteSection.Sh_crit * BinaryResources.GetDouble(85)

            Dim mainText As String = concreteSection.ShearRebar.Name & " @" & tieSpacing 'MAIN LONGITUDINAL SPACING
            Dim tiedText As String = concreteSection.ShearRebar.Name & " @" & criticalSpacing          'TIED SPACING

            report = report & "<br> Provide Ties " & tiedText & "  Region.  <br>"
            report = report & "Provide Ties (Main Longitudinal Rebar Spacing ) " & mainText & "  Region.  <br>"

            Dim logText As String = "$ #" & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2865)) & "#"
            logText = logText & " = " & concreteSection.ShearRebar.Name & " @ " & criticalSpacing & " inches$"
            builder.Formulas.Add(logText)

            logText = "$ #" & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2866)) & "#"
            logText = logText & " = " & concreteSection.ShearRebar.Name & " @ " & tieSpacing & " inches$"
            builder.Formulas.Add(logText)

            Return tieSpacing

        End Function

        ''' <summary>
        ''' Dispatches on mode. Mode 0 uses Return_Final_Spacing and stores its unrounded result in
        ''' Sv_crit before flooring. Mode 1 hands off to the column routine, which writes its own
        ''' report and formulas, and then exits, so the function returns Nothing. Any other mode
        ''' leaves finalSpacing at 0, so the text reads the bar name followed by @ 0 and limit
        ''' becomes 0.
        ''' </summary>
        Public Function Return_Placed_Shear_Reinf_String(ByRef concreteSection As SectionModule.ConcreteSection, ByRef area As Double, ByRef spacing As Double,
                                                         ByRef sectionWidth As Double, ByRef limit As Double, ByRef extra As Double, ByRef report As String, ByRef project As ProjectInfoHelper.ProjectInfo2, ByRef builder As FormulaFormatting.FractionBuilder,
                                                         ByRef mode As Integer) As String
            Dim finalSpacing As Double
            Select Case mode
                Case 0

                    finalSpacing = Return_Final_Spacing(concreteSection, area, spacing, sectionWidth, limit, extra, report, project, builder)
                    concreteSection.Sv_crit = finalSpacing

                Case 1
                    finalSpacing = Return_Final_Spacing_Columns(concreteSection, area, spacing, sectionWidth, limit, extra, report, project, builder)
                    Exit Function

            End Select
            ' Int floors the spacing before it is scaled by a stored constant. limit is then set
            ' to that value divided by the same constant, which is the floored spacing, so the
            ' caller sees the rounded figure through its ByRef argument.
            finalSpacing = Int(finalSpacing) * BinaryResources.GetDouble(85)
            limit = finalSpacing / BinaryResources.GetDouble(85)
            Dim placedText As String = concreteSection.ShearRebar.Name & " @ " & finalSpacing

            report = report & " use #" & placedText & " <br>"

            If IsActive Then

                Dim logText As String = "$ " & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2867)) & " "
                logText = logText & " " & concreteSection.ShearRebar.Name & " bars will be taken as " & finalSpacing & " $ "
                builder.Formulas.Add(logText)

            End If

            Return placedText
        End Function


    End Class
End Module
