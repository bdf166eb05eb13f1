Partial Friend Module SteelDesignChecks


    ''' <summary> These methods for packaging sub-methods for each individual class.
    ''' </summary> 
    Partial Public Class BeamChecker

        ''' <summary>
        ''' Picks a replacement member from the section database. Candidates are loaded and pruned
        ''' by an area estimate, all are checked together, those within the stress-ratio window
        ''' (and, when required, the depth band) are kept, and one is chosen. The choice comes from
        ''' a form when WithCheck is set, otherwise it is the first row after sorting. Returns True
        ''' only when BeamSec and Ls were replaced.
        ''' </summary>
        Public Function Optimize_Steel_Beam(ByRef BeamSec As SteelBeamXml.SteelBeamSection, ByRef FL As BeamLoadFunctions.BeamLoad, ByRef Ls As SteelBeamXml.BeamCheckData, ByRef PropName As String, ByRef SP As SteelCodes.SteelCode, ByVal UseBeamLibrary As Boolean, ByVal SymmetryC As Boolean, ByVal IntersectionDepthNeg As Double, ByVal IntersectionDepthPos As Double, ByVal County As Int32, ByRef GE As ProjectInfoHelper.ProjectInfo2, ByRef Layer As Int32, ByRef Tag As Int32, ByRef Angle As Double, ByRef Superstructures() As MaterialRoutines.Material, ByRef TotalUpdate As Int32, ByVal WithCheck As Boolean, Optional ByVal allowableForces As List(Of Double) = Nothing, Optional ByVal assumedEffectiveLength As Double = -1) As Boolean
            Dim ArrSteelPropName() As String
            Dim ArrSteelPropWidth() As Double
            Dim ArrSteelPropWeight() As Double
            Dim ArrSteelPropArea() As Double
            Dim ArrSteelPropSubType() As Integer
            Dim newPropName As String
            Dim DoneUpdating As Boolean = False
            ' The unit converter is first set from MaterialTable(0) to itself. It is then replaced
            ' when County needs another table: design mode converts from MaterialTable(1) and
            ' skips a different County value.
            UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(0), UnitConversions.MaterialTable(0))




            If Not UnitConversions.IsDesignMode Then
                If County <> 1 Then UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(0), UnitConversions.MaterialTable(County - 1))
            Else
                If County <> BinaryResources.GetInt(3) Then UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(1), UnitConversions.MaterialTable(County - 1))
            End If
            Dim MaxDepth As Double
            Dim MinDepth As Double
            Dim trueLayer As Int32 = Layer
            ' For TotalUpdate at or below the stored bound, or equal to one of three other stored
            ' values, the database is searched with layer 0 instead of Layer.
            If TotalUpdate <= BinaryResources.GetInt(15) Or TotalUpdate = BinaryResources.GetInt(17) Or TotalUpdate = BinaryResources.GetInt(70) Or TotalUpdate = BinaryResources.GetInt(71) Then trueLayer = 0
            Dim searchFactor As Integer = 0
            ' Sections whose Type equals GetInt(2) search with searchFactor -1; every other type
            ' uses 0.
            If BeamSec.Type = BinaryResources.GetInt(2) Then searchFactor = -1

            Dim searchList As List(Of Double)
            searchList = Nothing
            ' Each allowable force is scaled by GE.Scale before being passed on. With no list
            ' given, searchList stays Nothing for the database lookup.
            If Not allowableForces Is Nothing Then
                searchList = New List(Of Double)
                For i As Integer = 0 To allowableForces.Count - 1
                    searchList.Add(allowableForces(i) * GE.Scale)
                Next
            End If
            ' When assumedEffectiveLength is below GetDouble(8), the plain lookup fills the five
            ' parallel arrays. Otherwise the variant that also receives Ls and the effective
            ' length is used.
            If assumedEffectiveLength < BinaryResources.GetDouble(8) Then
                Call SteelBeamXml.UpdateBeamListFromDataBase_ARRAY(ArrSteelPropName, ArrSteelPropWidth, ArrSteelPropWeight, ArrSteelPropArea, ArrSteelPropSubType, trueLayer, UnitConversions.IsDesignMode, searchFactor, County, UnitConversions.ReadCanadianSteelMemberDatabase, searchList)
            Else
                Call SteelBeamXml.UpdateBeamListFromDataBase_ARRAY_WithBeamCheckAndKLR(ArrSteelPropName, ArrSteelPropWidth, ArrSteelPropWeight, ArrSteelPropArea, ArrSteelPropSubType, trueLayer, UnitConversions.IsDesignMode, searchFactor, County, UnitConversions.ReadCanadianSteelMemberDatabase, Ls, assumedEffectiveLength, searchList)
            End If
            Dim nRows As Int32 = ArrSteelPropName.GetUpperBound(0)
            ' An empty first name is replaced by the last row, and every array shrinks by one. For
            ' example, names "", A, B, C become C, A, B.
            If ArrSteelPropName(0) = "" Then
                ArrSteelPropName(0) = ArrSteelPropName(nRows)
                ArrSteelPropWidth(0) = ArrSteelPropWidth(nRows)
                ArrSteelPropWeight(0) = ArrSteelPropWeight(nRows)
                ArrSteelPropArea(0) = ArrSteelPropArea(nRows)
                ArrSteelPropSubType(0) = ArrSteelPropSubType(nRows)
                nRows = nRows - 1
                ReDim Preserve ArrSteelPropName(nRows), ArrSteelPropWidth(nRows), ArrSteelPropWeight(nRows), ArrSteelPropArea(nRows), ArrSteelPropSubType(nRows)
            End If
            ' With a moment present, a minimum-area estimate is built: GetDouble(17)·MomentX /
            ' (Stresses(0)·Width·Height), then multiplied by GetDouble(9)/Span. Rows whose area
            ' falls below it are removed from the name list, scanning from the end so removals do
            ' not shift rows not yet visited.
            If FL.MomentX <> BinaryResources.GetDouble(8) Then
                Dim newmxFactor As Double = BinaryResources.GetDouble(17) * FL.MomentX / (Superstructures(Tag).Stresses(0) * GE.Width * GE.Height)
                newmxFactor = newmxFactor * (BinaryResources.GetDouble(9) / GE.Span)
                For j As Int32 = nRows To 0 Step -1
                    If ArrSteelPropArea(j) < newmxFactor Then Call GeometryHelpers.Array_RemoveItem(ArrSteelPropName, j)
                Next

            End If

            ' The count is read again after pruning, and every per-candidate array is sized from
            ' it.
            nRows = ArrSteelPropName.GetUpperBound(0)
            Dim oldSteelMember(nRows) As String
            Dim ArrSteelPropP(nRows) As SteelBeamXml.SteelBeamSection
            Dim ArrSteelFO(nRows) As SteelBeamXml.BeamCheckData
            Dim ArrDeadLoad(nRows) As Double
            Dim ArrAnalysisRun(nRows) As Boolean
            Dim ArrFL(nRows) As BeamLoadFunctions.BeamLoad
            Dim ArrSuperStructCount(nRows) As Int32
            Dim ArrSuperstructures(nRows) As Int32
            Dim I_Row As Int32
            Dim dlExpression As Double
            Dim AnalysisMessages() As String = Nothing
            Dim AnalysisChecks() As Boolean
            Dim AnalysisFractions() As FormulaFormatting.FractionBuilder
            Dim ArrNumberProps() As Integer
            Dim ArrStressRatio() As Double
            Dim QualifiedList() As String

            For i As Int32 = 0 To nRows
                ArrSuperstructures(i) = i
                ArrSuperStructCount(i) = Tag
                ' Each remaining name is loaded into a full section record. Its load and check
                ' data are then copied, as in the pipe search, so the batch analysis has
                ' independent records.
                Call SteelBeamXml.GetSteelBeamFromDataBaseNew(ArrSteelPropName(i), ArrSteelPropP(i), UnitConversions.IsDesignMode, County, False)
                ' For sections not of Type GetInt(2), an area is rebuilt from tf, bf, D and tw. It
                ' replaces A when that area times GetDouble(155) exceeds the database area.
                If ArrSteelPropP(i).Type <> BinaryResources.GetInt(2) Then
                    dlExpression = BinaryResources.GetDouble(11) * ArrSteelPropP(i).tf * ArrSteelPropP(i).bf + (ArrSteelPropP(i).D - BinaryResources.GetDouble(11) * ArrSteelPropP(i).tf) * ArrSteelPropP(i).tw
                    If dlExpression * BinaryResources.GetDouble(155) > ArrSteelPropP(i).A Then ArrSteelPropP(i).A = dlExpression
                End If
                oldSteelMember(i) = ArrSteelPropName(i)
                ArrFL(i).MomentX = FL.MomentX
                ArrFL(i).MomentY = FL.MomentY
                ArrFL(i).AxialForce = FL.AxialForce
                ArrFL(i).ShearX = FL.ShearX
                ArrFL(i).ShearY = FL.ShearY
                ArrFL(i).AxialForce = FL.AxialForce
                ArrSteelFO(i).Ltotal = Ls.Ltotal
                ArrSteelFO(i).Ly = Ls.Ly
                ArrSteelFO(i).Lx = Ls.Lx
                ArrSteelFO(i).Lb = Ls.Lb
                ArrSteelFO(i).Kx = Ls.Kx
                ArrSteelFO(i).Ky = Ls.Ky
                ArrSteelFO(i).IsSwayFrame = Ls.IsSwayFrame
                ArrSteelFO(i).GoverningClause = Ls.GoverningClause
                ArrSteelFO(i).CheckCode = Ls.CheckCode
                ArrSteelFO(i).IsBraced = Ls.IsBraced
                ArrSteelFO(i).AppliedLoad = Ls.AppliedLoad
                ArrSteelFO(i).PhiFactor = Ls.PhiFactor
                ArrSteelFO(i).Eccentricity = Ls.Eccentricity
                ArrSteelFO(i).FlexuralCapacity = Ls.FlexuralCapacity
                ArrSteelFO(i).ShearCapacity = Ls.ShearCapacity
                ArrSteelPropP(i).Rotation = BeamSec.Rotation
                ' For sway frames, the self-weight term uses the section's W scaled by GE.Radius
                ' and Angle.
                If Ls.IsSwayFrame Then Call SteelBeamXml.DL_Moments(ArrSteelFO(i), ArrSteelPropP(i).W * GE.Radius * Angle, ArrFL(i).Offset, ArrFL(i).Spacing)

                ' Weight and depth are refreshed from the loaded record. The depth band filter
                ' below compares ArrSteelPropWidth against D.
                ArrSteelPropWeight(i) = ArrSteelPropP(i).W
                ArrSteelPropWidth(i) = ArrSteelPropP(i).D
                ' The working name becomes the index followed by the first GetInt(3) characters of
                ' the database name, and the name list then holds i + 1. The original database
                ' name survives only in oldSteelMember, which supplies the labels and the final
                ' section name.
                ArrSteelPropP(i).Name = i & oldSteelMember(i).Substring(0, BinaryResources.GetInt(3))
                ArrSteelPropName(i) = ArrSteelPropP(i).Name
                ArrSteelPropP(i).DES = ArrSteelPropP(i).Name
                ArrSteelPropP(i).IsFlat = BeamSec.IsFlat
                ArrSteelPropName(i) = i + 1
            Next


            ' A single batch analysis fills StressCheck for every candidate before any filtering.
            Call Analyze_SteelBeamsMultiple(ArrSteelPropP, ArrFL, ArrSteelFO, AnalysisMessages, SP, GE.UnitSystem, ArrSuperStructCount, False, AnalysisChecks, AnalysisFractions, Superstructures, GE)


            Dim MinWeight As Double = BinaryResources.GetDouble(252)
            Dim LocMinWeight As Int32 = -1
            Dim lastRow As Int32 = ArrSteelFO.GetUpperBound(0)
            Dim QualifiedSteelSections As Int32 = -1
            ' There are three filters. The plain filter keeps a matching Type within the
            ' stress-ratio window. SymmetryC adds a depth band around BeamSec.D. UseBeamLibrary
            ' always applies the band and sets the local SymmetryC copy, which does not reach the
            ' caller because it is ByVal.
            If Not UseBeamLibrary Then
                If Not SymmetryC Then
                    For I_Row = 0 To lastRow
                        ' Passing rows append their index, their area (stored in ArrStressRatio
                        ' and used as the sort key), and a label of name plus the rounded ratio.
                        ' MinWeight tracks the lightest one, and ties go to the later row.
                        If ArrSteelFO(I_Row).StressCheck <= BinaryResources.GetDouble(9) And ArrSteelFO(I_Row).StressCheck > BinaryResources.GetDouble(8) And ArrSteelPropP(I_Row).Type = BeamSec.Type Then
                            QualifiedSteelSections = QualifiedSteelSections + 1
                            ReDim Preserve ArrNumberProps(QualifiedSteelSections), ArrStressRatio(QualifiedSteelSections), QualifiedList(QualifiedSteelSections)
                            ArrNumberProps(QualifiedSteelSections) = I_Row
                            ArrStressRatio(QualifiedSteelSections) = ArrSteelPropP(I_Row).A
                            QualifiedList(QualifiedSteelSections) = oldSteelMember(I_Row) & "," & Math.Round(ArrSteelFO(I_Row).StressCheck, BinaryResources.GetInt(2))
                            Try
                                If ArrSteelPropWeight(I_Row) <= MinWeight Then
                                    MinWeight = ArrSteelPropWeight(I_Row)
                                    LocMinWeight = I_Row
                                End If
                            Catch ex As Exception
                            End Try
                        End If
                    Next
                Else
                    ' The band runs from D − IntersectionDepthPos to D + IntersectionDepthNeg,
                    ' both ends included. For example, D = 400 with 50 and 30 accepts depths from
                    ' 350 to 430.
                    MinDepth = BeamSec.D - IntersectionDepthPos
                    MaxDepth = BeamSec.D + IntersectionDepthNeg
                    For I_Row = 0 To lastRow
                        If ArrSteelPropWidth(I_Row) >= MinDepth And ArrSteelPropWidth(I_Row) <= MaxDepth Then
                            If ArrSteelPropP(I_Row).Type = BeamSec.Type Then
                                If ArrSteelFO(I_Row).StressCheck <= BinaryResources.GetDouble(9) And ArrSteelFO(I_Row).StressCheck > BinaryResources.GetDouble(8) Then
                                    QualifiedSteelSections = QualifiedSteelSections + 1
                                    ReDim Preserve ArrNumberProps(QualifiedSteelSections), ArrStressRatio(QualifiedSteelSections), QualifiedList(QualifiedSteelSections)
                                    ArrNumberProps(QualifiedSteelSections) = I_Row
                                    ArrStressRatio(QualifiedSteelSections) = ArrSteelPropP(I_Row).A
                                    QualifiedList(QualifiedSteelSections) = oldSteelMember(I_Row) & "," & Math.Round(ArrSteelFO(I_Row).StressCheck, BinaryResources.GetInt(2))
                                    Try
                                        If ArrSteelPropWeight(I_Row) <= MinWeight Then
                                            MinWeight = ArrSteelPropWeight(I_Row)
                                            LocMinWeight = I_Row
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If
                            End If
                        End If
                    Next
                End If
            Else
                ' Library mode ignores the incoming SymmetryC and always restricts candidates to
                ' the depth band.
                SymmetryC = True
                MinDepth = BeamSec.D - IntersectionDepthPos
                MaxDepth = BeamSec.D + IntersectionDepthNeg
                For I_Row = 0 To lastRow
                    If ArrSteelPropWidth(I_Row) >= MinDepth And ArrSteelPropWidth(I_Row) <= MaxDepth Then
                        If ArrSteelPropP(I_Row).Type = BeamSec.Type Then
                            If ArrSteelFO(I_Row).StressCheck <= BinaryResources.GetDouble(9) And ArrSteelFO(I_Row).StressCheck > BinaryResources.GetDouble(8) Then
                                QualifiedSteelSections = QualifiedSteelSections + 1
                                ReDim Preserve ArrNumberProps(QualifiedSteelSections), ArrStressRatio(QualifiedSteelSections), QualifiedList(QualifiedSteelSections)
                                ArrNumberProps(QualifiedSteelSections) = I_Row
                                ArrStressRatio(QualifiedSteelSections) = ArrSteelPropP(I_Row).A
                                QualifiedList(QualifiedSteelSections) = oldSteelMember(I_Row) & "," & Math.Round(ArrSteelFO(I_Row).StressCheck, BinaryResources.GetInt(2))
                                Try
                                    If ArrSteelPropWeight(I_Row) <= MinWeight Then
                                        MinWeight = ArrSteelPropWeight(I_Row)
                                        LocMinWeight = I_Row
                                    End If
                                Catch ex As Exception
                                End Try
                            End If
                        End If
                    End If
                Next
            End If

            Dim sortlist() As String = Nothing
            Dim orderNumber As Int32
            ' LocMinWeight is non-negative only if some section passed. Its value decides whether
            ' a selection happens but not which section is picked.
            If LocMinWeight >= 0 Then
                orderNumber = BinaryResources.GetInt(21)
                ' The qualified rows are sorted by area through SortListRedesignList, which also
                ' builds the display list sortlist.
                Call SteelBeamXml.SortListRedesignList(ArrStressRatio, ArrNumberProps, QualifiedList, orderNumber, GE, sortlist, False)


                ' With WithCheck, the form's MyVAL picks a sorted row. Otherwise the first sorted
                ' row is taken, and either way ArrNumberProps maps the row back to a candidate
                ' index.
                If WithCheck Then
                    Dim FRM_OptimizeSlabsSelect As New HelixPile.FRM_OptimizeSlabsSelect(ArrNumberProps, ArrStressRatio, sortlist)
                    LocMinWeight = ArrNumberProps(FRM_OptimizeSlabsSelect.MyVAL)
                Else
                    LocMinWeight = ArrNumberProps(0)
                End If

                If LocMinWeight >= 0 Then
                    ' Ls and BeamSec receive the chosen candidate, keeping the caller's Type and
                    ' MyColor. Section, DES and Name are set to the original database name.
                    Ls = ArrSteelFO(LocMinWeight)
                    newPropName = oldSteelMember(LocMinWeight)
                    ArrSteelPropP(LocMinWeight).Type = BeamSec.Type
                    ArrSteelPropP(LocMinWeight).Section = newPropName
                    ArrSteelPropP(LocMinWeight).MyColor = BeamSec.MyColor
                    BeamSec = ArrSteelPropP(LocMinWeight)
                    BeamSec.Section = newPropName
                    BeamSec.DES = newPropName
                    BeamSec.Name = newPropName
                    DoneUpdating = True
                End If
            Else
                ' When no section qualifies, a decoded message is shown and DoneUpdating stays
                ' False, so BeamSec and Ls are unchanged.
                newPropName = TextDecoder.Decode("", 62188)
                MsgBox(newPropName, MsgBoxStyle.OkOnly, TextDecoder.Decode("", 59697))
            End If
            Return DoneUpdating

        End Function

    End Class


End Module
