Partial Module SoilReinforcement

    ''' <summary>
    ''' Class that stores the input parameters of a support element used in the construction stages
    ''' </summary>
    Partial Public Class Support

        ''' <summary>
        ''' Builds a name-to-value dictionary that describes this support. The caller's element
        ''' description goes in first, then Type, then fields picked by Type, wall position, spacing
        ''' and element-specific details looked up in project. Dictionary.Add throws
        ''' ArgumentException when a key is already present, so any new entry on a path needs a key
        ''' that path has not added yet. Numeric lengths and angles are rounded to a digit count
        ''' read from BinaryResources.GetInt(2).
        ''' </summary>
        Public Function GetDetailedDescriptionJSON(ByRef project As CountryLookup.ProjectModel, ByRef RetElementDescription As String) As Dictionary(Of String, Object)
            Dim DetailedDescription As New Dictionary(Of String, Object)
            DetailedDescription.Add(TextDecoder.Decode("ਙ", 61498), RetElementDescription)
            DetailedDescription.Add(TextDecoder.Decode("ছ", 61283), Type)
            ' Type picks which geometry fields are written. Types 1, 2 and 3 write Lfree under one
            ' key. Types 7, 8, 9, 10 and the second branch of type 0 write Lfree and Lfix under
            ' two other keys. Types 0, 2 and 7 also add Angle and a fixed unit text. Types 4, 5
            ' and 6 write only a kind label, and any other Type adds nothing in this block.
            Select Case Type
                Case 0
                    ' Each If(cond, 1, 0) turns a wall-index test into 1 or 0 and compares it with
                    ' a resource integer. All three tests on WallIndex and WallIndexEnd must pass
                    ' for the short, label-only branch. Otherwise the angle, the free and fixed
                    ' lengths and the unit text are added as well.
                    If (If(WallIndex < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1)) And (If(WallIndexEnd < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1)) And (If(WallIndexEnd = WallIndex, 1, 0) = BinaryResources.GetInt(1)) Then
                        DetailedDescription.Add(TextDecoder.Decode("抱", 60369), TextDecoder.Decode("塤", 57997))
                    Else
                        DetailedDescription.Add(TextDecoder.Decode("抱", 60369), TextDecoder.Decode("坢", 63367))
                        DetailedDescription.Add(TextDecoder.Decode("泈", 62748), System.Math.Round(Angle, BinaryResources.GetInt(2)))
                        DetailedDescription.Add(TextDecoder.Decode("卑", 57393), System.Math.Round(Lfree, BinaryResources.GetInt(2)))
                        DetailedDescription.Add(TextDecoder.Decode("图", 58390), System.Math.Round(Lfix, BinaryResources.GetInt(2)))
                        DetailedDescription.Add(TextDecoder.Decode("㙴", 63564), TextDecoder.Decode("囘", 60543))
                    End If
                Case 1
                    DetailedDescription.Add(TextDecoder.Decode("抱", 60369), TextDecoder.Decode("䲣", 59283))
                    DetailedDescription.Add(TextDecoder.Decode("䰪", 61474), System.Math.Round(Lfree, BinaryResources.GetInt(2)))
                Case 2
                    DetailedDescription.Add(TextDecoder.Decode("抱", 60369), TextDecoder.Decode("隵", 61765))
                    DetailedDescription.Add(TextDecoder.Decode("䰪", 61474), System.Math.Round(Lfree, BinaryResources.GetInt(2)))
                    DetailedDescription.Add(TextDecoder.Decode("泈", 62748), System.Math.Round(Angle, BinaryResources.GetInt(2)))
                    DetailedDescription.Add(TextDecoder.Decode("㙴", 63564), TextDecoder.Decode("囘", 60543))
                Case 3
                    DetailedDescription.Add(TextDecoder.Decode("抱", 60369), TextDecoder.Decode("芃", 62355))
                    DetailedDescription.Add(TextDecoder.Decode("䰪", 61474), System.Math.Round(Lfree, BinaryResources.GetInt(2)))
                Case 4
                    DetailedDescription.Add(TextDecoder.Decode("抱", 60369), TextDecoder.Decode("鑋", 60723))
                Case 5
                    DetailedDescription.Add(TextDecoder.Decode("抱", 60369), TextDecoder.Decode("鑻", 60771))
                Case 6
                    DetailedDescription.Add(TextDecoder.Decode("抱", 60369), TextDecoder.Decode("唕", 58397))
                Case 7
                    DetailedDescription.Add(TextDecoder.Decode("抱", 60369), TextDecoder.Decode("默", 62168))
                    DetailedDescription.Add(TextDecoder.Decode("卑", 57393), System.Math.Round(Lfree, BinaryResources.GetInt(2)))
                    DetailedDescription.Add(TextDecoder.Decode("图", 58390), System.Math.Round(Lfix, BinaryResources.GetInt(2)))
                    DetailedDescription.Add(TextDecoder.Decode("泈", 62748), System.Math.Round(Angle, BinaryResources.GetInt(2)))
                    DetailedDescription.Add(TextDecoder.Decode("㙴", 63564), TextDecoder.Decode("囘", 60543))
                Case 8
                    DetailedDescription.Add(TextDecoder.Decode("抱", 60369), TextDecoder.Decode("鼝", 61421))
                    DetailedDescription.Add(TextDecoder.Decode("卑", 57393), System.Math.Round(Lfree, BinaryResources.GetInt(2)))
                    DetailedDescription.Add(TextDecoder.Decode("图", 58390), System.Math.Round(Lfix, BinaryResources.GetInt(2)))
                Case 9
                    DetailedDescription.Add(TextDecoder.Decode("抱", 60369), TextDecoder.Decode("闤", 61548))
                    DetailedDescription.Add(TextDecoder.Decode("卑", 57393), System.Math.Round(Lfree, BinaryResources.GetInt(2)))
                    DetailedDescription.Add(TextDecoder.Decode("图", 58390), System.Math.Round(Lfix, BinaryResources.GetInt(2)))
                Case 10
                    DetailedDescription.Add(TextDecoder.Decode("抱", 60369), TextDecoder.Decode("鄛", 60599))
                    DetailedDescription.Add(TextDecoder.Decode("卑", 57393), System.Math.Round(Lfree, BinaryResources.GetInt(2)))
                    DetailedDescription.Add(TextDecoder.Decode("图", 58390), System.Math.Round(Lfix, BinaryResources.GetInt(2)))
            End Select
            ' The heel-block connection flag is written only for the two Type values equal to
            ' BinaryResources.GetInt(1) or GetInt(3).
            If Type = BinaryResources.GetInt(1) Or Type = BinaryResources.GetInt(3) Then
                DetailedDescription.Add(TextDecoder.Decode("趉", 61427), IsConnectedToHeelBlock)
            End If
            ' Elevation and WallIndex are written for every Type, before the Type-dependent
            ' wall-end and detail fields.
            DetailedDescription.Add(TextDecoder.Decode("鬨", 62252), System.Math.Round(Elevation, BinaryResources.GetInt(2)))
            DetailedDescription.Add(TextDecoder.Decode("㙦", 58992), WallIndex)
            ' WallIndex 0 and a WallIndex equal to BinaryResources.GetInt(0) get fixed labels. Any
            ' other wall is labelled with WallIndex shifted by that same resource integer,
            ' followed by a suffix text, so the shown number differs from the stored index.
            Select Case WallIndex
                Case 0
                    DetailedDescription.Add(TextDecoder.Decode("阉", 59809), TextDecoder.Decode("壴", 57840))
                Case BinaryResources.GetInt(0)
                    DetailedDescription.Add(TextDecoder.Decode("阉", 59809), TextDecoder.Decode("蜌", 61900))
                Case Else
                    DetailedDescription.Add(TextDecoder.Decode("阉", 59809), CStr(WallIndex + BinaryResources.GetInt(0)) & TextDecoder.Decode("吅", 60701))
            End Select
            ' End-wall fields are considered only for the three Type values tested here. They are
            ' added when WallIndexEnd passes the same 1/0-comparison style used above, and the end
            ' label is built like the wall label, from the shifted index plus suffix.
            If Type = BinaryResources.GetInt(0) Or Type = BinaryResources.GetInt(2) Or Type = BinaryResources.GetInt(1) Then
                If (If(WallIndexEnd < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1)) And (If(WallIndexEnd = WallIndex, 1, 0) = BinaryResources.GetInt(1)) Then
                    DetailedDescription.Add(TextDecoder.Decode("㽼", 60739), WallIndexEnd)
                    DetailedDescription.Add(TextDecoder.Decode("隮", 61918), CStr(WallIndexEnd + BinaryResources.GetInt(0)) & TextDecoder.Decode("吅", 60701))
                End If
            End If
            ' For the two Type values tested here the slave flag is written. When IsSlave is set,
            ' one more boolean is added, derived from a resource integer being nonzero.
            If Type = BinaryResources.GetInt(0) Or Type = BinaryResources.GetInt(2) Then
                DetailedDescription.Add(TextDecoder.Decode("ছ", 61283), IsSlave)
                If IsSlave Then
                    DetailedDescription.Add(TextDecoder.Decode("牀", 57664), BinaryResources.GetInt(0) <> 0)
                End If
            End If
            ' Spacing and the project's GeneralInfo.pan value are written for every Type.
            DetailedDescription.Add(TextDecoder.Decode("埔", 58860), System.Math.Round(Spacing, BinaryResources.GetInt(2)))
            DetailedDescription.Add(TextDecoder.Decode("輣", 60435), project.GeneralInfo.pan)
            ' This second Type switch attaches details read from project collections by this
            ' support's Index: Slots or ExtraSettings for type 0, Corners, Hangers or Stiffeners
            ' for types 1 and 2, and Slabs for type 3. Index must be valid in whichever collection
            ' is read, or the lookup throws.
            Select Case Type
                Case 0
                    DetailedDescription.Add(TextDecoder.Decode("娀", 63186), IsHelicalAnchor)
                    ' A non-helical anchor gets a nested dictionary holding the tieback
                    ' description from Calculations.ReturnTiebackDescription. A helical anchor
                    ' gets only its ExtraSettings name.
                    If Not IsHelicalAnchor Then
                        Dim TypeOfElementDescriptionJson As New Dictionary(Of String, Object)
                        TypeOfElementDescriptionJson.Add(TextDecoder.Decode("萋", 60219), Calculations.ReturnTiebackDescription(project.Slots(Index), project))
                        DetailedDescription.Add(TextDecoder.Decode("嶾", 63054), TypeOfElementDescriptionJson)
                    Else
                        DetailedDescription.Add(TextDecoder.Decode("灟", 58071), project.ExtraSettings(Index).Name)
                    End If
                Case 1, 2
                    DetailedDescription.Add(TextDecoder.Decode("嶿", 58863), StrutSectionType)
                    ' StrutSectionType 0, 1 and 2 each add a label and a name from a different
                    ' collection. Any other value leaves only the numeric section type written
                    ' just above.
                    Select Case StrutSectionType
                        Case 0
                            DetailedDescription.Add(TextDecoder.Decode("嶫", 58235), TextDecoder.Decode("䎕", 59659))
                            DetailedDescription.Add(TextDecoder.Decode("玓", 60177), project.Corners(Index).name)
                        Case 1
                            DetailedDescription.Add(TextDecoder.Decode("嶫", 58235), TextDecoder.Decode("隨", 62006))
                            DetailedDescription.Add(TextDecoder.Decode("牺", 58546), project.Hangers(Index).Name)
                        Case 2
                            DetailedDescription.Add(TextDecoder.Decode("嶫", 58235), TextDecoder.Decode("咺", 58678))
                            DetailedDescription.Add(TextDecoder.Decode("陒", 61302), project.Stiffeners(Index).Name)
                    End Select
                Case 3
                    Dim TypeOfElementDescriptionJson As New Dictionary(Of String, Object)
                    ' The slab height is rounded with project.GeneralInfo.ah digits rather than
                    ' the resource digit count used for the other lengths.
                    TypeOfElementDescriptionJson.Add(TextDecoder.Decode("蜟", 59802), System.Math.Round(project.Slabs(Index).Height, project.GeneralInfo.ah))
                    TypeOfElementDescriptionJson.Add(TextDecoder.Decode("陠", 61296), project.GeneralInfo.d)
                    DetailedDescription.Add(TextDecoder.Decode("牷", 58551), TypeOfElementDescriptionJson)
            End Select
            Return DetailedDescription
        End Function

        ''' <summary>
        ''' Maps a strut section type to its text label. Values 0, 1 and 2 have their own labels,
        ''' and any other value falls through to a fallback text instead of throwing.
        ''' </summary>
        Public Shared Function GetStrutSectionTypeDescription(ByVal sectionType As Integer) As String
            Select Case sectionType
                Case 0
                    Return TextDecoder.Decode("蒕", 59499)
                Case 1
                    Return TextDecoder.Decode("阁", 62183)
                Case 2
                    Return TextDecoder.Decode("雎", 63299)
            End Select
            Return TextDecoder.Decode("嬀", 58606)
        End Function

        ''' <summary>
        ''' Returns the first stage index, scanning from a resource start index to the upper bound
        ''' of IsActive, whose flag is set. Returns -1 when IsActive is Nothing or no stage in that
        ''' range is active.
        ''' </summary>
        Public Function ReturnInstallationStage() As Integer
            If Me.IsActive Is Nothing Then Return -1
            For i As Integer = BinaryResources.GetInt(1) To Me.IsActive.GetUpperBound(BinaryResources.GetInt(1))
                If Me.IsActive(i) Then Return i
            Next
            Return -1
        End Function


        ''' <summary>
        ''' Writes a boolean, derived from a resource integer, into IsActive from initialstage to
        ''' the last stage. Math.Min clamps the start, so a start past the end still writes the last
        ''' element. IsActive must not be Nothing, and a start below the array's lower bound throws
        ''' IndexOutOfRangeException.
        ''' </summary>
        Public Sub ActivateFrom(ByRef initialstage As Integer)
            For i As Integer = Math.Min(initialstage, Me.IsActive.GetUpperBound(BinaryResources.GetInt(1))) To Me.IsActive.GetUpperBound(BinaryResources.GetInt(1))
                Me.IsActive(i) = BinaryResources.GetInt(0) <> 0
            Next
        End Sub

        ''' <summary>
        ''' stores the soil reinforcement of each stage
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub SetSoilReinfElementsAllStages(ByRef MinElementCount As Integer, ByRef SoilReinfElementLength As Double, ByRef StageCount As Integer, Optional ByVal emptyprevious As Boolean = True)
            ' With emptyprevious True, ChildSupports is cleared and rebuilt with one new
            ' StageArrays per loop index. With False, the existing entries are refilled in place,
            ' so ChildSupports must already hold an item at every index the loop visits, or the
            ' list indexer throws ArgumentOutOfRangeException.
            If emptyprevious Then
                Me.ChildSupports.Clear()
                For i As Integer = BinaryResources.GetInt(1) To StageCount
                    Dim SoilReinfElements As New AnchorModule.StageArrays
                    Me.SetSoilReinfElements(MinElementCount, SoilReinfElementLength, SoilReinfElements)
                    Me.ChildSupports.Add(SoilReinfElements)
                Next
            Else
                For i As Integer = BinaryResources.GetInt(1) To StageCount
                    Me.SetSoilReinfElements(MinElementCount, SoilReinfElementLength, Me.ChildSupports(i))
                Next
            End If
        End Sub
        ''' <summary>
        ''' Discretizes the element into nodes along its axis. The head sits at (BaseOffset,
        ''' Elevation), one node marks the end of the free length, and the fixed length is split
        ''' into equal steps after it. The Widths array carries the vertical coordinate of each node
        ''' here, and later routines read node positions from XValues and Widths.
        ''' </summary>
        Public Sub SetSoilReinfElements(ByRef MinElementCount As Integer, ByRef SoilReinfElementLength As Double, ByRef SoilReinfElementsOfStage As AnchorModule.StageArrays)
            ' CInt rounds to the nearest integer, with halves going to even. For example Lfree 3,
            ' Lfix 7 and an element length of 0.5 give 20 before the minimum-count and resource
            ' adjustments below. An element length of zero makes the quotient infinite and CInt
            ' throws OverflowException.
            Dim n As Integer = CInt((Me.Lfree + Me.Lfix) / SoilReinfElementLength)
            n = System.Math.Max(n, MinElementCount)
            n += BinaryResources.GetInt(0)
            n = System.Math.Max(n, BinaryResources.GetInt(15))
            SoilReinfElementsOfStage.Resize(n)
            ' The head node takes the support's base offset and elevation. Every other node is
            ' placed relative to it.
            SoilReinfElementsOfStage.XValues(BinaryResources.GetInt(1)) = Me.BaseOffset
            SoilReinfElementsOfStage.Widths(BinaryResources.GetInt(1)) = Me.Elevation
            ' The free-length end is Lfree back from the head along the support's direction. Angle
            ' is scaled by the ratio of two resource doubles before Cos and Sin, so the X step
            ' uses the cosine and the vertical step the sine.
            SoilReinfElementsOfStage.XValues(BinaryResources.GetInt(0)) = Me.BaseOffset - Me.Lfree * Math.Cos(Me.Angle * BinaryResources.GetDouble(Support.KindTen) / BinaryResources.GetDouble(90))
            SoilReinfElementsOfStage.Widths(BinaryResources.GetInt(0)) = Me.Elevation - Me.Lfree * Math.Sin(Me.Angle * BinaryResources.GetDouble(Support.KindTen) / BinaryResources.GetDouble(90))
            ' The free-length end is copied to the index the fixed-length loop measures from. The
            ' fixed part therefore starts exactly where the free part ends, giving a zero-length
            ' segment between those two nodes.
            SoilReinfElementsOfStage.XValues(BinaryResources.GetInt(3)) = SoilReinfElementsOfStage.XValues(BinaryResources.GetInt(0))
            SoilReinfElementsOfStage.Widths(BinaryResources.GetInt(3)) = SoilReinfElementsOfStage.Widths(BinaryResources.GetInt(0))
            ' Node i lies at the fraction (i − k)/(n − k) of Lfix beyond the fixed-length start,
            ' where k is the start index. The fraction reaches 1 at i = n, so the last node is the
            ' far end of the element. If n equals k the division gives Infinity or NaN
            ' coordinates.
            For i As Integer = BinaryResources.GetInt(2) To n
                SoilReinfElementsOfStage.XValues(i) = SoilReinfElementsOfStage.XValues(BinaryResources.GetInt(3)) - Me.Lfix * (i - BinaryResources.GetInt(3)) / (n - BinaryResources.GetInt(3)) * Math.Cos(Me.Angle * BinaryResources.GetDouble(Support.KindTen) / BinaryResources.GetDouble(90))
                SoilReinfElementsOfStage.Widths(i) = SoilReinfElementsOfStage.Widths(BinaryResources.GetInt(3)) - Me.Lfix * (i - BinaryResources.GetInt(3)) / (n - BinaryResources.GetInt(3)) * Math.Sin(Me.Angle * BinaryResources.GetDouble(Support.KindTen) / BinaryResources.GetDouble(90))
            Next
        End Sub

        ''' <summary>
        ''' returns the safety factor for pile loads decks or strip grid soil reinforcement elements
        ''' </summary>
        ''' <remarks></remarks>
        Public Function Return_FS_SoilReinforcement(ByRef ImBrokeP1 As SummaryTableBuilder.DesignSection, ByRef soil_parameters As SoilCodeDefaults.SoilCodeSet, ByRef StageIndex As Integer, ByRef project As CountryLookup.ProjectModel) As Object
            ' The factor starts at a resource default and keeps it when Type matches none of the
            ' cases below. The result is returned as Object, and callers convert it with CDbl.
            Dim FS As Double = BinaryResources.GetDouble(9)
            ' With soil-code factors enabled, the factor is read from the first soil-code case,
            ' chosen by element kind and by whether the stage uses earthquake loading (EQ_Use).
            ' Otherwise it is computed from the steel data or the stage.
            If soil_parameters.Cases(BinaryResources.GetInt(1)).UseSoilReinf_FS Then
                Select Case Me.Type
                    Case BinaryResources.GetInt(19)
                        ' For steel elements, Is_SteelGrid on the referenced SteelStrips entry
                        ' chooses between the grid factors and the strip factors.
                        If Not project.SteelStrips(Me.Index).Is_SteelGrid() Then
                            If Not ImBrokeP1.Walls(BinaryResources.GetInt(1)).Stages(StageIndex).EQ_Use Then
                                FS = soil_parameters.Cases(BinaryResources.GetInt(1)).FS_SteelStrip_Static
                            Else
                                FS = soil_parameters.Cases(BinaryResources.GetInt(1)).FS_SteelStrip_Eq
                            End If
                        Else
                            If Not ImBrokeP1.Walls(BinaryResources.GetInt(1)).Stages(StageIndex).EQ_Use Then
                                FS = soil_parameters.Cases(BinaryResources.GetInt(1)).FS_SteelGrid_Static
                            Else
                                FS = soil_parameters.Cases(BinaryResources.GetInt(1)).FS_SteelGrid_Eq
                            End If
                        End If
                    ' Types in this range are treated as geosynthetics, taking their static or
                    ' earthquake factor from the soil-code case.
                    Case BinaryResources.GetInt(20) To BinaryResources.GetInt(20) + BinaryResources.GetInt(0)
                        If Not ImBrokeP1.Walls(BinaryResources.GetInt(1)).Stages(StageIndex).EQ_Use Then
                            FS = soil_parameters.Cases(BinaryResources.GetInt(1)).FS_Geosynthetics_Static
                        Else
                            FS = soil_parameters.Cases(BinaryResources.GetInt(1)).FS_Geosynthetics_Eq
                        End If
                End Select
            Else
                Select Case Me.Type
                    Case BinaryResources.GetInt(19)
                        FS = SteelCodes.CodeRecords(ImBrokeP1.MySupportSteelCodeULT).Yield
                        ' Without soil-code factors, a steel element takes the stage's
                        ' ReturnTiebackSTRfactor, computed from IsPermanent, the design's steel
                        ' code record and the strip's Fy.
                        FS = ImBrokeP1.Walls(BinaryResources.GetInt(1)).Stages(StageIndex).ReturnTiebackSTRfactor(Me.IsPermanent, SteelCodes.CodeRecords(ImBrokeP1.SteelCodeIndex), BinaryResources.GetInt(0), project.SteelStrips(Me.Index).Fy, ImBrokeP1.ProjectInfo)

                    Case BinaryResources.GetInt(20) To BinaryResources.GetInt(20) + BinaryResources.GetInt(0)
                        ' Without soil-code factors, geosynthetic types use the stage's ez value
                        ' as the factor.
                        FS = ImBrokeP1.Walls(BinaryResources.GetInt(1)).Stages(StageIndex).ez
                End Select

            End If
            Return FS
        End Function
    End Class
End Module
