Partial Module MOD_Helical
    Partial Public Class Helical_Pile
        ''' <summary>
        ''' Returns the point a distance L along the pile axis from the reference point (X, Y, Z),
        ''' going downward from it. Angle and AnglePlan are taken in degrees, since both pass
        ''' through ToRadians. L is ByRef but only read, so the caller's value is unchanged.
        ''' </summary>
        Public Function getNodeAtL(ByRef L As Double) As HelixPile.FEnode3D
            ' Only x, y and z are overwritten below. The other values passed to the constructor
            ' stay as given here.
            Dim returnValue As New HelixPile.FEnode3D(0, 0.0R, 0.0R, 0.0R, 0)


            ' The vertical branch is taken only on an exact Double match with the stored resource
            ' value. An angle that differs from it even by rounding takes the general branch.
            If Angle = BinaryResources.GetDouble(198) Then
                returnValue.x = X
                returnValue.y = Y
                ' Straight down only z changes, so L = 3 gives (X, Y, Z - 3).
                returnValue.z = Z - L


            Else 'NOT VERTICAL


                ' The horizontal reach L·cos(Angle) is split between x and y by AnglePlan, and the
                ' vertical drop is L·sin(Angle). With Angle = 30, AnglePlan = 0 and L = 2, x drops
                ' by 1.732, y is unchanged and z drops by 1.
                returnValue.x = X - L * Math.Cos(GeometryHelpers.ToRadians(Angle)) * Math.Cos(GeometryHelpers.ToRadians(AnglePlan))
                returnValue.y = Y - L * Math.Cos(GeometryHelpers.ToRadians(Angle)) * Math.Sin(GeometryHelpers.ToRadians(AnglePlan))
                returnValue.z = Z - L * Math.Sin(GeometryHelpers.ToRadians(Angle))


            End If


            Return returnValue
        End Function
        Public BottomEnd As PathDetection.PathShape
        Public Count As Integer
        Public Sub GenerateSummaryCorrosionLosses(ByRef CompiledData(,) As String, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef LoadingStageCorrosion As MOD_HelicalPileResults.HelicalPileResults) 'helical 
            'Columns labels
            Dim i As Integer
            Dim cl As Integer
            Dim j As Integer
            Dim k As Integer

            ' The stage count comes from IsActive. designSection.Stages and the loss arrays of
            ' LoadingStageCorrosion must therefore hold at least cl + 1 entries each.
            cl = IsActive.GetUpperBound(0)

            ' ReDim replaces whatever array the caller passed. The table has six rows and cl + 3
            ' columns: column 0 holds the group label, column 1 the row label, and stage i goes in
            ' column i + 2.
            ReDim CompiledData(5, cl + 2)

            j = 0
            CompiledData(j, 0) = "Stage name"
            CompiledData(j, 1) = "Actions"


            CompiledData(1, 0) = "Design life reached"
            CompiledData(1, 1) = "t [max]"

            j = 2

            CompiledData(j, 0) = "Design life reached"
            CompiledData(j, 1) = "cum.Corr."
            ' UnitSystem 1 labels the cumulative loss in inches. Any other value labels it in
            ' millimetres.
            If CountryLookup.GeneralInfo().UnitSystem = 1 Then
                CompiledData(j, 1) = CompiledData(j, 1) & " [in]"
            Else
                CompiledData(j, 1) = CompiledData(j, 1) & " [mm]"
            End If

            j = 3

            CompiledData(j, 0) = "Design life reached"
            ' The label embeds DesignExponent + 1, so an exponent of 2 shows as "*t3".
            CompiledData(j, 1) = $"cum.Corr.[*t{CountryLookup.GeneralInfo().DesignExponent + 1})]"

            j = 4

            CompiledData(j, 0) = "Estimated capacity loss"
            CompiledData(j, 1) = "Pstr/Pstr,cor."

            j = 5

            CompiledData(j, 0) = "Estimated capacity loss"
            CompiledData(j, 1) = "Necking?"

            'load values
            For i = 0 To cl
                ' k skips the two label columns, so stage 0 lands in column 2.
                k = i + 2
                CompiledData(0, k) = designSection.Stages(i).Name

                ' And evaluates both sides. A stage must both examine design life and be active to
                ' get numbers, otherwise every value row reads "NO".
                If designSection.Stages(i).GeneralInfo.ExamineDesignLife And IsActive(i) Then
                    'write design life
                    CompiledData(1, k) = designSection.Stages(i).GeneralInfo.TimeDesign
                    ' Double results are stored in a String array, so the text follows the current
                    ' culture's number format.
                    CompiledData(2, k) = Math.Round(LoadingStageCorrosion.TlossSteel(i), 2) 'Cum head of steel loss
                    CompiledData(3, k) = Math.Round(LoadingStageCorrosion.CumulativeLossFactored(i), 2) 'Cum head of steel loss
                    ' The ratio is 20000 times the factored loss divided by the plate anchor's Tp,
                    ' capped at 20000 and rounded to two places. With a factored loss of 0.5 and
                    ' Tp = 1000 the cell reads 10. Index selects the entry in
                    ' CountryLookup.HelicalAnchors.
                    CompiledData(4, k) = Math.Round(Math.Min(20000 * LoadingStageCorrosion.CumulativeLossFactored(i) / CountryLookup.HelicalAnchors(Index).Tp, 20000), 2) 'estimate the loss in ultimate strength

                    'check if necking can be doable
                    If LoadingStageCorrosion.CumulativeLossFactored(i) > Math.Sqrt(Math.PI ^ 2 * 60 * CountryLookup.HelicalAnchors(Index).MyPlates(0).Th) Then
                        'define one string to significy the necking of the rod
                        CompiledData(5, k) = "X"
                    Else
                        ' The necking threshold is sqrt(π²·60·Th) of the first plate. With Th =
                        ' 0.5 it is about 17.21, and only a larger factored loss writes "X". Below
                        ' it the row reads "NO", the same text an inactive stage gets, so the two
                        ' cannot be told apart in the table.
                        CompiledData(5, k) = "NO"
                    End If

                Else
                    ' A stage that is inactive or does not examine design life fills all five
                    ' value rows with "NO". Its stage name in row 0 is still written.
                    CompiledData(1, k) = "NO"
                    CompiledData(2, k) = "NO"
                    CompiledData(3, k) = "NO"
                    CompiledData(4, k) = "NO"
                    CompiledData(5, k) = "NO"

                End If
            Next i
        End Sub
        ''' <summary>
        ''' Builds a report table with one column per stage: labels in column 0 and stage n1 in
        ''' column n1 + 1. Rows 0 to 3 are fixed, an optional block of four geotechnical rows
        ''' follows, and every later row is shifted down by ExtraRows.
        ''' </summary>
        Public Sub GenerateSummaryTableAllStagesReportPile(
                                                                    ByRef Table(,) As String,
                                                                    ByRef Design As SummaryTableBuilder.DesignSection,
                                                                    ByRef Renderer As MOD_PileClass.Pile)
            Dim iStageCounter As Integer
            Dim j1 As Integer
            ' Despite the name this is the last index, not a count. A pile with three stages gives
            ' 2, and the stage loop below runs 0 to 2.
            Dim MaxNumberOfStages As Integer = Me.IsActive.GetUpperBound(0)
            Dim ExtraRows As Integer, ContainsGEO As Boolean

            ' ExtraRows becomes 4 as soon as any stage has PallGEO above zero. With no PYcriteria,
            ' or no positive values, it stays 0 and ContainsGEO stays False.
            If Renderer.MyRes.PYcriteria IsNot Nothing Then
                ' This loop is bounded by Renderer.MyRes.IsActive, while the table columns follow
                ' Me.IsActive. PYcriteria must hold an entry for each index of
                ' Renderer.MyRes.IsActive.
                For i = 0 To Renderer.MyRes.IsActive.GetUpperBound(0)
                    If Renderer.MyRes.PYcriteria(i).PallGEO > 0 Then
                        ContainsGEO = True
                        ExtraRows = 4
                        Exit For
                    End If
                Next
            End If

            ' ReDim replaces the caller's array. Rows run 0 to 24 + ExtraRows, and each later
            ' label and value uses the same offset from this base. Adding a row therefore means
            ' changing this bound and both the label and value blocks below.
            ReDim Table(24 + ExtraRows, MaxNumberOfStages + 1)
            Table(0, 0) = GeometryHelpers.ahub

            j1 = 1
            ' Each unit-bearing label joins GeometryHelpers text, a unit from GeneralInfo and
            ' DumText.y, in that order.
            Table(j1, 0) = GeometryHelpers.ValueTxt.x & CountryLookup.GeneralInfo().UnitForce & GeometryHelpers.DumText.y
            j1 = 2
            Table(j1, 0) = GeometryHelpers.ValueTxt.p & CountryLookup.GeneralInfo().UnitForce & GeometryHelpers.DumText.y
            j1 = 3
            Table(j1, 0) = GeometryHelpers.ahud & CountryLookup.GeneralInfo().UnitForce & GeometryHelpers.DumText.y

            If ContainsGEO Then
                j1 += 1
                Table(j1, 0) = GeometryHelpers.ougkx & CountryLookup.GeneralInfo().UnitForce & GeometryHelpers.DumText.y
                j1 += 1
                Table(j1, 0) = GeometryHelpers.pge & CountryLookup.GeneralInfo().Finish & GeometryHelpers.DumText.y
                j1 += 1
                Table(j1, 0) = GeometryHelpers.ougce & CountryLookup.GeneralInfo().UnitForce & GeometryHelpers.DumText.y
                j1 += 1
                Table(j1, 0) = GeometryHelpers.xry & CountryLookup.GeneralInfo().Finish & GeometryHelpers.DumText.y
            End If

            ' From here the row index is set absolutely with ExtraRows added, so it does not
            ' depend on how many optional rows were written above.
            j1 = 4 + ExtraRows
            Table(j1, 0) = GeometryHelpers.ougjx & CountryLookup.GeneralInfo().UnitForce & GeometryHelpers.DumText.y
            j1 = 5 + ExtraRows
            Table(j1, 0) = GeometryHelpers.ougky & CountryLookup.GeneralInfo().UnitForce & GeometryHelpers.DumText.y
            j1 = 6 + ExtraRows
            Table(j1, 0) = GeometryHelpers.ougle & CountryLookup.GeneralInfo().UnitForce & GeometryHelpers.DumText.y
            j1 = 7 + ExtraRows
            Table(j1, 0) = GeometryHelpers.ougld & CountryLookup.GeneralInfo().UnitForce & GeometryHelpers.DumText.y
            j1 = 8 + ExtraRows
            Table(j1, 0) = GeometryHelpers.oulb & CountryLookup.GeneralInfo().UnitForce & GeometryHelpers.DumText.y
            j1 = 9 + ExtraRows
            Table(j1, 0) = GeometryHelpers.ongeo & CountryLookup.GeneralInfo().UnitForce & GeometryHelpers.DumText.y
            j1 = 10 + ExtraRows
            Table(j1, 0) = GeometryHelpers.oubsq
            j1 = 11 + ExtraRows
            Table(j1, 0) = GeometryHelpers.joh
            j1 = 12 + ExtraRows
            Table(j1, 0) = GeometryHelpers.pqa
            j1 = 13 + ExtraRows
            Table(j1, 0) = GeometryHelpers.paho & CountryLookup.GeneralInfo().Panel & GeometryHelpers.DumText.y
            j1 = 14 + ExtraRows
            Table(j1, 0) = GeometryHelpers.lbeo
            j1 = 15 + ExtraRows
            Table(j1, 0) = GeometryHelpers.mvu

            ' Row 15 + ExtraRows takes one of two suffixes: blah when UnitSystem is 1, Texts.gal
            ' otherwise.
            If CountryLookup.GeneralInfo().UnitSystem = 1 Then
                Table(j1, 0) = Table(j1, 0) & GeometryHelpers.blah
            Else
                Table(j1, 0) = Table(j1, 0) & GeometryHelpers.Texts.gal
            End If

            j1 = 16 + ExtraRows
            Table(j1, 0) = GeometryHelpers.xrq & CountryLookup.GeneralInfo().Finish & GeometryHelpers.DumText.y

            j1 = 17 + ExtraRows
            Table(j1, 0) = GeometryHelpers.hqu

            j1 = 18 + ExtraRows
            Table(j1, 0) = GeometryHelpers.pgg

            j1 = 19 + ExtraRows
            Table(j1, 0) = GeometryHelpers.yfu & CountryLookup.GeneralInfo().Finish & GeometryHelpers.DumText.y

            j1 = 20 + ExtraRows
            Table(j1, 0) = GeometryHelpers.opkni & CountryLookup.GeneralInfo().Finish & GeometryHelpers.DumText.y

            j1 = 21 + ExtraRows
            Table(j1, 0) = GeometryHelpers.oubsqo & CountryLookup.GeneralInfo().UnitForce & GeometryHelpers.DumText.y

            j1 = 22 + ExtraRows
            Table(j1, 0) = GeometryHelpers.wsdf & CountryLookup.GeneralInfo().UnitRotation & GeometryHelpers.DumText.y

            j1 = 23 + ExtraRows
            Table(j1, 0) = GeometryHelpers.Texts.it & CountryLookup.GeneralInfo().UnitForce & GeometryHelpers.DumText.y

            j1 = 24 + ExtraRows
            Table(j1, 0) = GeometryHelpers.ougla & CountryLookup.GeneralInfo().UnitRotation & GeometryHelpers.DumText.y

            ' Every stage column gets its stage name. The remaining rows depend on whether the
            ' pile is active in that stage.
            For n1 = 0 To MaxNumberOfStages
                iStageCounter = n1 + 1
                Table(0, iStageCounter) = Design.Stages(n1).Name

                If Renderer.MyPile.IsActive(n1) Then
                    ' Mode 0 reads loads from MyLoads. Any other mode reads the axial force from
                    ' the first PYpileRES entry of the stage's stress points.
                    If Design.DeepFNDanalysisMode = 0 Then
                        j1 = 1
                        Try
                            ' Max with 0 keeps only the positive part, so a negative load shows 0.
                            ' Any exception during the lookup, such as a missing entry, writes
                            ' avtv in place of a number.
                            Table(j1, iStageCounter) = System.Math.Round(System.Math.Max(Renderer.MyLoads.AxialPrimary(n1), 0), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                        Catch ex As Exception
                            Table(j1, iStageCounter) = GeometryHelpers.avtv
                        End Try
                        j1 = 2
                        Try
                            ' Abs of Min with 0 gives the size of the negative part: -7.5 shows
                            ' 7.5, while +7.5 shows 0.
                            Table(j1, iStageCounter) = System.Math.Round(System.Math.Abs(System.Math.Min(Renderer.MyLoads.AxialSecondary(n1), 0)), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                        Catch ex As Exception
                            Table(j1, iStageCounter) = GeometryHelpers.avtv
                        End Try
                    Else
                        j1 = 1
                        Try
                            ' Both rows read the same Paxial, so at most one of them is nonzero.
                            ' Paxial = -12.3 gives 0 here and 12.3 in row 2.
                            Table(j1, iStageCounter) = System.Math.Round(System.Math.Max(Renderer.MyRes.StressPoints(n1).PYpileRES(0).Paxial, 0), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                        Catch ex As Exception
                            Table(j1, iStageCounter) = GeometryHelpers.avtv
                        End Try
                        j1 = 2
                        Try
                            Table(j1, iStageCounter) = System.Math.Round(System.Math.Abs(System.Math.Min(Renderer.MyRes.StressPoints(n1).PYpileRES(0).Paxial, 0)), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                        Catch ex As Exception
                            Table(j1, iStageCounter) = GeometryHelpers.avtv
                        End Try
                    End If

                    j1 = 3
                    ' Unlike rows 1 and 2, this row and the rows after it are not wrapped in Try,
                    ' so an exception here leaves the method.
                    Table(j1, iStageCounter) = System.Math.Round(Renderer.MyRes.PallGEO(n1), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                    If ContainsGEO Then
                        j1 += 1
                        Table(j1, iStageCounter) = System.Math.Round(Renderer.MyRes.PYcriteria(n1).PultGEO, CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                        j1 += 1
                        ' Displacement rows round with DisplacementDigits, force rows with
                        ' RoundingDigits.
                        Table(j1, iStageCounter) = System.Math.Round(Renderer.MyRes.PYcriteria(n1).yUltGEO, CountryLookup.Project3D.GeneralInfo.DisplacementDigits)
                        j1 += 1
                        Table(j1, iStageCounter) = System.Math.Round(Renderer.MyRes.PYcriteria(n1).PallGEO, CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                        j1 += 1
                        Table(j1, iStageCounter) = System.Math.Round(Renderer.MyRes.PYcriteria(n1).yALLGEO, CountryLookup.Project3D.GeneralInfo.DisplacementDigits)
                    End If

                    j1 = 4 + ExtraRows
                    Table(j1, iStageCounter) = System.Math.Round(Renderer.MyRes.UltimateSTR(n1), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                    j1 = 5 + ExtraRows
                    Table(j1, iStageCounter) = System.Math.Round(Renderer.MyRes.PallSTR(n1), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                    j1 = 6 + ExtraRows
                    Table(j1, iStageCounter) = System.Math.Round(Renderer.MyRes.FactoredLoad(n1), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                    j1 = 7 + ExtraRows
                    Table(j1, iStageCounter) = System.Math.Round(Renderer.MyRes.DesignLoad(n1), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                    j1 = 8 + ExtraRows
                    Table(j1, iStageCounter) = System.Math.Round(Renderer.MyRes.GeoCapacity(n1), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                    j1 = 9 + ExtraRows
                    Table(j1, iStageCounter) = System.Math.Round(Renderer.MyRes.StrCapacity(n1), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                    j1 = 10 + ExtraRows
                    ' Ratio rows 10 to 13, plus ExtraRows, always round to three places, whatever
                    ' the project's digit settings.
                    Table(j1, iStageCounter) = System.Math.Round(Renderer.MyRes.StressCheck(n1), 3)
                    j1 = 11 + ExtraRows
                    Table(j1, iStageCounter) = System.Math.Round(Renderer.MyRes.StabilityRatio(n1), 3)
                    j1 = 12 + ExtraRows
                    Table(j1, iStageCounter) = System.Math.Round(Renderer.MyRes.LengthRatio(n1), 3)
                    j1 = 13 + ExtraRows
                    Table(j1, iStageCounter) = System.Math.Round(Renderer.MyRes.CriticalLength(n1), 3)

                    ' Activity for the design-life rows is read from Renderer.MyRes.IsActive,
                    ' while the outer check uses Renderer.MyPile.IsActive.
                    If Design.Stages(n1).GeneralInfo.ExamineDesignLife And Renderer.MyRes.IsActive(n1) Then
                        j1 = 14 + ExtraRows
                        Table(j1, iStageCounter) = Design.Stages(n1).GeneralInfo.TimeDesign
                        j1 += 1
                        Table(j1, iStageCounter) = System.Math.Round(Renderer.MyRes.CorrosionRate(n1), 2)
                        j1 += 1
                        Table(j1, iStageCounter) = System.Math.Round(Renderer.MyRes.TlossSteel(n1), 2)
                        j1 += 1
                        ' Same capped-ratio pattern as in the corrosion summary, but it uses
                        ' TlossSteel rather than the factored loss, and both the multiplier and
                        ' the cap are BinaryResources.GetDouble(88). The pile's Index selects the
                        ' anchor.
                        Table(j1, iStageCounter) = System.Math.Round(System.Math.Min(BinaryResources.GetDouble(88) * Renderer.MyRes.TlossSteel(n1) / CountryLookup.HelicalAnchors(Renderer.MyPile.Index).Tp, BinaryResources.GetDouble(88)), 2)
                        j1 += 1
                        ' This threshold is linear in the first plate's Th, scaled by
                        ' BinaryResources.GetDouble(17), unlike the square-root test in
                        ' GenerateSummaryCorrosionLosses.
                        If Renderer.MyRes.TlossSteel(n1) > BinaryResources.GetDouble(17) * CountryLookup.HelicalAnchors(Renderer.MyPile.Index).MyPlates(0).Th Then
                            Table(j1, iStageCounter) = GeometryHelpers.bhk
                        Else
                            Table(j1, iStageCounter) = GeometryHelpers.avtv
                        End If
                    Else
                        ' The five design-life rows, 14 to 18 plus ExtraRows, are filled with avtv
                        ' together.
                        j1 = 14 + ExtraRows
                        Table(j1, iStageCounter) = GeometryHelpers.avtv
                        Table(j1 + 1, iStageCounter) = GeometryHelpers.avtv
                        Table(j1 + 2, iStageCounter) = GeometryHelpers.avtv
                        Table(j1 + 3, iStageCounter) = GeometryHelpers.avtv
                        Table(j1 + 4, iStageCounter) = GeometryHelpers.avtv
                    End If

                    ' Rows 19 to 24, plus ExtraRows, hold head and tip displacement, shear and
                    ' rotation. Each is rounded with its own digit setting.
                    j1 = 19 + ExtraRows
                    Table(j1, iStageCounter) = System.Math.Round(Renderer.MyRes.HeadResponse(n1).DXreport, CountryLookup.Project3D.GeneralInfo.DisplacementDigits)
                    Table(j1 + 1, iStageCounter) = System.Math.Round(Renderer.MyRes.TipResponse(n1).DXreport, CountryLookup.Project3D.GeneralInfo.DisplacementDigits)
                    Table(j1 + 2, iStageCounter) = System.Math.Round(Renderer.MyRes.HeadResponse(n1).Shear, CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                    Table(j1 + 3, iStageCounter) = System.Math.Round(Renderer.MyRes.HeadResponse(n1).Rotation, CountryLookup.Project3D.GeneralInfo.RotationDigits)
                    Table(j1 + 4, iStageCounter) = System.Math.Round(Renderer.MyRes.TipResponse(n1).Shear, CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                    Table(j1 + 5, iStageCounter) = System.Math.Round(Renderer.MyRes.TipResponse(n1).Rotation, CountryLookup.Project3D.GeneralInfo.RotationDigits)
                Else
                    ' An inactive stage gets avtv in every row from 1 to the last, including the
                    ' optional geotechnical rows.
                    For i1 = 1 To Table.GetUpperBound(0)
                        Table(i1, iStageCounter) = GeometryHelpers.avtv
                    Next
                End If
            Next
        End Sub
        ''' <summary>
        ''' Codes 0 to 8 each select a decoded text. Any other code, negative ones included, falls
        ''' back to the same text as code 0. drilledIn is ByRef but only read.
        ''' </summary>
        Public Shared Function GetDrilledInDescription(ByRef drilledIn As Integer) As String
            Select Case drilledIn
                Case 0 : Return TextDecoder.Decode("", 60809)
                Case 1 : Return TextDecoder.Decode("", 60892)
                Case 2 : Return TextDecoder.Decode("", 63708)
                Case 3 : Return TextDecoder.Decode("", 60796)
                Case 4 : Return TextDecoder.Decode("", 62690)
                Case 5 : Return TextDecoder.Decode("", 60913)
                Case 6 : Return TextDecoder.Decode("", 58724)
                Case 7 : Return TextDecoder.Decode("", 60521)
                Case 8 : Return TextDecoder.Decode("", 58329)
                Case Else : Return TextDecoder.Decode("", 60809)
            End Select
        End Function
        Public PileTypeDD As Integer
        Public Details As PathDetection.PathShape
    End Class
End Module
Partial Module MOD_Helical
    ' Members that only the CodeTables copies of the anchor, its plate and the pile held, under these copies' field names
    Partial Public Class Helical_Anchor
        ''' <summary>
        ''' Returns the highest plate index, so a loop from 0 to this value visits each plate. The
        ''' count comes from MyPlates when UseDifferentPlates is set, otherwise from Nhelix. Zero
        ''' plates gives -1, and such a loop then runs no times.
        ''' </summary>
        Function NumberOfHelixPlatesZeroBased() As Integer
            If UseDifferentPlates Then
                Return MyPlates.Count - 1
            Else
                Return Nhelix - 1
            End If
        End Function
        ''' <summary>
        ''' Maps the anchor's section type to a new SteelBeamSection. PIPE sets Type to 1, while SS
        ''' and type 3 both map to the box profile, and each of the three copies Dp to D. Any other
        ''' section type returns the section with its defaults untouched.
        ''' </summary>
        Function GetSteelBeamForFEM() As SteelBeamXml.SteelBeamSection
            Dim temp As New SteelBeamXml.SteelBeamSection
            If SectionType = SectionType_PIPE Then
                temp.Type = 1
                temp.D = Dp
            ElseIf SectionType = SectionType_SS Then
                temp.Type = SteelBeamXml.SteelBeamSection.Profile.box
                temp.D = Dp
            ElseIf SectionType = 3 Then
                temp.Type = SteelBeamXml.SteelBeamSection.Profile.box
                temp.D = Dp
            End If
            Return temp
        End Function
    End Class
    Partial Public Class Helical_Plate
        ''' <summary>
        ''' Each shape's result is scaled by ref.Span. Shape 0 uses π·Dh, so Dh = 0.3 with Span 1
        ''' gives about 0.942. Rectangular and square shapes use Dh·B, and the two-blade shape adds
        ''' Dh·Bext. Any other shape returns Epsilon.
        ''' </summary>
        Function ReturnPerimeter(ByRef ref As ProjectInfoHelper.ProjectInfo2) As Double
            Select Case Shape
                Case 0
                    Return ref.Span * Math.PI * Dh
                Case SHAPE_RECT, SHAPE_SQUARE
                    Return Dh * B * ref.Span
                Case SHAPE_RECT_TWOBLADE
                    Return (Dh * B + Dh * Bext) * ref.Span
                Case Else
                    Return Epsilon
            End Select
        End Function
    End Class
    Partial Public Class Helical_Pile
        Public Sub GeneratePlatePositions(ByVal placeObj As Boolean, ByRef eS() As Helical_Anchor)
            Dim I = Index
            I = System.Math.Min(I, eS.GetUpperBound(0))
            Dim Lf = eS(I).Return_MinFixedLength()
            ' Lfix can only grow here. It takes the larger of its current value and the anchor's
            ' minimum fixed length, so repeated calls never shorten it.
            Lfix = System.Math.Max(Lfix, Lf)
            Call GeneratePlatePositioned(eS(I), placeObj)
            If GeneralType = 1 Then
                ' This calls a different overload, taking the anchor and the flag, and it runs in
                ' addition to GeneratePlatePositioned, which every call runs first.
                Call GeneratePlatePositions(eS(I), placeObj)
            End If

        End Sub
    End Class
End Module
