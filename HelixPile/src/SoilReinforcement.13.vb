Partial Module SoilReinforcement
    Partial Public Class Support

        Public Function GetDescription(Optional ByVal showDepth As Boolean = True) As String
            Dim description As String = ""
            ' Types 0 to 10 each pick a decoded label. Any other Type leaves description empty,
            ' but the suffixes below are still appended.
            Select Case Type
                Case 0
                    description = TextDecoder.Decode("", 59033)
                Case 1
                    description = TextDecoder.Decode("", 62436)
                Case 2
                    description = TextDecoder.Decode("", 60323)
                Case 3
                    description = TextDecoder.Decode("", 58157)
                Case 4
                    description = TextDecoder.Decode("", 63432)
                Case 5
                    description = TextDecoder.Decode("", 59036)
                Case 6
                    description = TextDecoder.Decode("", 61651)
                Case 7
                    description = TextDecoder.Decode("", 60559)
                Case 8
                    description = TextDecoder.Decode("", 61561)
                Case 9
                    description = TextDecoder.Decode("", 59588)
                Case 10
                    description = TextDecoder.Decode("", 60919)
            End Select

            ' The heel-block suffix needs Type to match one of the integers at resource indices 1
            ' or 3 and IsConnectedToHeelBlock to be set. Or evaluates both comparisons, while
            ' AndAlso skips the flag check when neither matches.
            If (Type = BinaryResources.GetInt(1) Or Type = BinaryResources.GetInt(3)) AndAlso IsConnectedToHeelBlock Then description &= TextDecoder.Decode("", 58394)

            If showDepth Then
                ' Elevation is rounded to the digit count held at resource int 2.
                description &= TextDecoder.Decode("", 58940) & Math.Round(Elevation, BinaryResources.GetInt(2))
                ' WallIndex 0 and WallIndex equal to resource int 0 each get a fixed suffix. Any
                ' other index prints WallIndex + GetInt(0) as a number. Because + binds tighter
                ' than &, the addition happens before concatenation.
                Select Case WallIndex
                    Case 0 : description &= TextDecoder.Decode("", 57669)
                    Case BinaryResources.GetInt(0) : description &= TextDecoder.Decode("", 60015)
                    Case Else : description &= TextDecoder.Decode("", 62225) & WallIndex + BinaryResources.GetInt(0) & TextDecoder.Decode("", 58254)
                End Select
            End If
            Return description
        End Function

        Public Function GetDetailedDescription(ByRef project As CountryLookup.ProjectModel, Optional ByVal showDepth As Boolean = True) As String
            Dim description As String = ""

            Select Case Type
                Case 0
                    description = TextDecoder.Decode("", 61530)
                    ' Each If(...,1,0) turns a condition into a 0/1 flag that is compared with
                    ' resource int 1. The replacement label is used only when all three tests
                    ' pass, and plain And evaluates all three. Otherwise the Angle text is
                    ' appended.
                    If (If(WallIndex < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1)) And (If(WallIndexEnd < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1)) And (If(WallIndexEnd = WallIndex, 1, 0) = BinaryResources.GetInt(1)) Then
                        description = TextDecoder.Decode("", 59787)
                    Else
                        ' Angle is rounded to resource-int-2 digits and placed between two decoded
                        ' strings. Types 2 and 7 append it the same way.
                        description &= TextDecoder.Decode("", 61294) & Math.Round(Angle, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 58258)
                    End If
                Case 1
                    description = TextDecoder.Decode("", 61662)
                Case 2
                    description = TextDecoder.Decode("", 62585)
                    description &= TextDecoder.Decode("", 61294) & Math.Round(Angle, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 58258)
                Case 3
                    description = TextDecoder.Decode("", 59161)
                Case 4
                    description = TextDecoder.Decode("", 61521)
                Case 5
                    description = TextDecoder.Decode("", 60124)
                Case 6
                    description = TextDecoder.Decode("", 60698)
                Case 7
                    description = TextDecoder.Decode("", 57517)
                    description &= TextDecoder.Decode("", 61294) & Math.Round(Angle, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 58258)
                Case 8
                    description = TextDecoder.Decode("", 59331)
                Case 9
                    description = TextDecoder.Decode("", 60068)
                Case 10
                    description = TextDecoder.Decode("", 61467)
            End Select

            If (Type = BinaryResources.GetInt(1) Or Type = BinaryResources.GetInt(3)) AndAlso IsConnectedToHeelBlock Then description &= TextDecoder.Decode("", 59012)

            If showDepth Then
                description &= TextDecoder.Decode("", 63191) & Math.Round(Elevation, BinaryResources.GetInt(2))
                Select Case WallIndex
                    Case 0 : description &= TextDecoder.Decode("", 62717)
                    Case BinaryResources.GetInt(0) : description &= TextDecoder.Decode("", 57967)
                    Case Else : description &= TextDecoder.Decode("", 60030) & WallIndex + BinaryResources.GetInt(0) & TextDecoder.Decode("", 62172)
                End Select

                ' The end-wall suffix applies to the three types at resource ints 0, 2 and 1. It
                ' uses the same flag-to-resource comparisons, with WallIndexEnd shifted by
                ' resource int 0 like WallIndex above.
                If (Type = BinaryResources.GetInt(0) Or Type = BinaryResources.GetInt(2) Or Type = BinaryResources.GetInt(1)) AndAlso (If(WallIndexEnd < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) And If(WallIndexEnd = WallIndex, 1, 0) = BinaryResources.GetInt(1)) Then
                    description &= TextDecoder.Decode("", 58596) & WallIndexEnd + BinaryResources.GetInt(0)
                End If

                If (Type = BinaryResources.GetInt(0) Or Type = BinaryResources.GetInt(2)) AndAlso IsSlave Then
                    description &= TextDecoder.Decode("", 60269)
                End If

                ' Spacing is rounded like Elevation and followed by the project's pan unit text.
                description &= TextDecoder.Decode("", 59680) & Math.Round(Spacing, BinaryResources.GetInt(2)) & project.GeneralInfo.pan

                ' The section name comes from a project list indexed by this support's Index, so
                ' Index must be valid in the list that is read. For type 0 it is Slots through
                ' ReturnTiebackDescription, or ExtraSettings when IsHelicalAnchor is set. For
                ' types 1 and 2, StrutSectionType chooses among Corners, Hangers and Stiffeners.
                Select Case Type
                    Case 0
                        If Not IsHelicalAnchor Then
                            description &= TextDecoder.Decode("", 58109) & Calculations.ReturnTiebackDescription(project.Slots(Index), project)
                        Else
                            description &= TextDecoder.Decode("", 61383) & project.ExtraSettings(Index).Name
                        End If
                    Case 1, 2
                        Select Case StrutSectionType
                            Case 0
                                description &= TextDecoder.Decode("", 62874) & project.Corners(Index).name
                            Case 1
                                description &= TextDecoder.Decode("", 62521) & project.Hangers(Index).Name
                            Case 2
                                description &= TextDecoder.Decode("", 61536) & project.Stiffeners(Index).Name
                        End Select
                    Case 3
                        ' Slab height is rounded to GeneralInfo.ah digits and followed by the unit
                        ' text GeneralInfo.d. Types 4 to 10 add no section text.
                        description &= TextDecoder.Decode("", 62173) & Math.Round(project.Slabs(Index).Height, project.GeneralInfo.ah) & TextDecoder.Decode("", 58109) & project.GeneralInfo.d
                End Select
            End If

            Return description
        End Function
    End Class

End Module
