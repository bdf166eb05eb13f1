Imports System.Math
Imports System.Drawing.Drawing2D
Imports Newtonsoft
Imports System.Xml
Imports System.Windows.Forms.DataVisualization.Charting

Partial Module CodeTables

    Partial Public Class PileModel

        ''' <summary>
        ''' Resets a few defaults, then makes one pass over the children of XL and dispatches on
        ''' LocalName. Unknown names are ignored, and a repeated name overwrites the earlier value.
        ''' After the pass it adjusts PileInstallMethod by GeneralType, makes sure Sections is not
        ''' empty, and regenerates plate positions. CBool, CInt and CDbl throw on malformed text and
        ''' nothing here catches them, so a bad element ends the load with only some fields already
        ''' set.
        ''' </summary>
        Public Sub ReadFromXML(ByRef XL As XmlNode)
            ' These defaults are set before the loop so that a document without the matching
            ' elements still leaves defined values. A matching element found later replaces them.
            kUnbraced = BinaryResources.GetDouble(9)

            ShaftGrout_Offset = BinaryResources.GetDouble(9)
            ShaftGroutLimitLength = False

            Lexternal = BinaryResources.GetDouble(9)
            GeneralType = 0
            ' The -1 default is raised to at least 1 after the pass when GeneralType ends up 0.
            ' For other types it stays -1 unless an element sets it.
            PileInstallMethod = -1
            Section = New HelixPlate2
            GeneralType = 1
            For Each xSection As XmlNode In XL.ChildNodes
                Dim i, ii As Integer
                Select Case xSection.LocalName
                    Case "Name" : Name = xSection.InnerText
                    Case "IncludeShaftFriction" : IncludeShaftFriction = CBool(xSection.InnerText)
                    Case "IsGrout" : ShaftIsGrouted = CBool(xSection.InnerText)
                    Case "GroutDiameter" : ShaftGroutDiameter = CDbl(xSection.InnerText)
                    Case "GeneralType" : GeneralType = CInt(xSection.InnerText)
                    Case "Type" : [Type] = CInt(xSection.InnerText)
                    Case "Index" : Index = CInt(xSection.InnerText)
                    Case "Z" : CoordZ = CDbl(xSection.InnerText)
                    Case "X" : CoordX = CDbl(xSection.InnerText)
                    ' X and X2 both fill CoordX, so whichever appears later in the document wins.
                    Case "X2" : CoordX = CDbl(xSection.InnerText)
                    Case "AllowTension" : AllowTension = CBool(xSection.InnerText)
                    Case "IsPile" : IsPile = CBool(xSection.InnerText)
                    Case "IsPermanent" : IsPermanent = CBool(xSection.InnerText)
                    Case "PileInstallMethod" : PileInstallMethod = CInt(xSection.InnerText)
                    Case "PrecastTypeDriven" : PrecastTypeDriven = CInt(xSection.InnerText)
                    Case "PileDriveConditions" : PileDriveConditions = CInt(xSection.InnerText)
                    ' Boolean form: True sets the code to 1, and False leaves the current value
                    ' unchanged rather than resetting it to 0. The integer form on the next line
                    ' sets the code directly. If both elements appear, the later one wins.
                    Case "PileTipPlugCondition"
                        If CBool(xSection.InnerText) = True Then PileTipPlugCondition = 1
                    Case "PileTipPlugCondition2" : PileTipPlugCondition = CInt(xSection.InnerText)
                    ' Only a true value acts. It forces GeneralType 1 and install method -1, and a
                    ' GeneralType or PileInstallMethod element appearing later can override
                    ' either.
                    Case "IsConcrete"
                        If CBool(xSection.InnerText) = True Then
                            GeneralType = 1
                            PileInstallMethod = -1
                        End If
                    Case "PileTypeDD" : PileTypeDD = CInt(xSection.InnerText)
                    Case "Li"
                        ' ii is capped by the number of children, and the list is rebuilt with ii
                        ' + 1 blank sections, indexes 0 to ii. Count 3 with 5 children gives 4
                        ' sections. Count 5 with 2 children gives 3. Count -1 gives none, which
                        ' the check after the loop handles. A missing Count attribute throws.
                        ii = CInt(xSection.Attributes("Count").InnerText)
                        ii = Min(ii, xSection.ChildNodes.Count)
                        Sections.Clear()
                        For i = 0 To ii
                            Sections.Add(New Lsection(0, 0))
                        Next
                        ' Every child must carry a Count attribute, because it is read before the
                        ' name is checked.
                        For Each xLi As XmlNode In xSection
                            i = CInt(xLi.Attributes("Count").InnerText)
                            Select Case xLi.LocalName
                                Case "Lsection"
                                    ' Children whose index falls outside the rebuilt list are
                                    ' skipped. Continue For moves on to the next child of the Li
                                    ' element.
                                    If i < 0 OrElse i >= Sections.Count Then Continue For
                                    For Each param As XmlNode In xLi.ChildNodes
                                        Select Case param.LocalName
                                            Case "IsTampered" : Sections(i).IsTampered = CBool(param.InnerText)
                                            Case "PreviousSection" : Sections(i).PreviousSection = CInt(param.InnerText)
                                            Case "NonHelicalIndex"
                                                Sections(i).NonHelicalIndex = CInt(param.InnerText)
                                                ' Negative section indexes are clamped to 0.
                                                Sections(i).NonHelicalIndex = Max(Sections(i).NonHelicalIndex, 0)
                                            ' The three lengths are parsed with CSng, so they pass
                                            ' through single precision.
                                            Case "dL" : Sections(i).Increment = CSng(param.InnerText)
                                            Case "Lf" : Sections(i).UpperBound = CSng(param.InnerText)
                                            Case "Li" : Sections(i).LowerBound = CSng(param.InnerText)
                                        End Select
                                    Next
                            End Select
                        Next
                    Case "NSupports"
                        ii = CInt(xSection.InnerText)
                        ' A negative support count is treated as 0 before Redim_Support_Nstages is
                        ' called.
                        ii = Max(ii, 0)
                        Redim_Support_Nstages(ii)
                    Case "SupportList"
                        ii = CInt(xSection.Attributes("Count").InnerText)
                        For Each x As XmlNode In xSection
                            ' Each Levels child writes into IsActive(i), IsPrestressed(i) and
                            ' Prestress(i) without a bounds check. Those arrays must already reach
                            ' index i when this element is read, or the assignment throws. The
                            ' order of NSupports and SupportList in the document therefore
                            ' matters.
                            i = CInt(x.Attributes("Count").InnerText)
                            Select Case x.LocalName
                                Case "Levels"
                                    For Each param As XmlNode In x.ChildNodes
                                        Select Case param.LocalName
                                            Case "IsActive" : IsActive(i) = CBool(param.InnerText)
                                            Case "IsPrestressed" : IsPrestressed(i) = CBool(param.InnerText)
                                            Case "Prestress" : Prestress(i) = CDbl(param.InnerText)
                                        End Select
                                    Next
                            End Select
                        Next
                    Case "UseProtection" : UseProtection = CBool(xSection.InnerText)
                    Case "Tgalvanize" : Tgalvanize = CDbl(xSection.InnerText)
                    Case "ProtectionType" : ProtectionType = CInt(xSection.InnerText)
                    Case "Angle" : Angle = CDbl(xSection.InnerText)
                    Case "AnglePlan" : AnglePlan = CDbl(xSection.InnerText)
                    Case "EI" : FlexuralRigidity = CDbl(xSection.InnerText)
                    Case "EA" : AxialRigidity = CDbl(xSection.InnerText)
                    Case "Kv" : Spacing = CDbl(xSection.InnerText)
                    Case "Lfree" : Lfree = CDbl(xSection.InnerText)
                    Case "Lfix" : Lfix = CDbl(xSection.InnerText)
                    Case "Lexternal" : Lexternal = CDbl(xSection.InnerText)
                    Case "LrcONLY" : LrcONLY = CDbl(xSection.InnerText)
                    Case "Rfix" : Rfix = CDbl(xSection.InnerText)
                    Case "LuH" : UltimateHorizontalLoad = CDbl(xSection.InnerText)
                    Case "LuV" : UltimateVerticalLoad = CDbl(xSection.InnerText)
                    Case "UseCustomUnbraced" : UseCustomUnbraced = CBool(xSection.InnerText)
                    Case "UnbracedMainShaftNotUse"
                        UnbracedMainShaftDoNotUse = CBool(xSection.InnerText)
                    Case "kUnbraced" : kUnbraced = CDbl(xSection.InnerText)
                    Case "ShaftGroutLimitLength" : ShaftGroutLimitLength = CBool(xSection.InnerText)
                    Case "ShaftGrout_Offset" : ShaftGrout_Offset = CDbl(xSection.InnerText)
                    Case "UseBelledCaisson" : UseBelledCaisson = CBool(xSection.InnerText)
                    Case "BelledDiam" : BelledDiam = CDbl(xSection.InnerText)
                    Case "BelledTbase" : BelledTbase = CDbl(xSection.InnerText)
                    Case "BelledHeight" : BelledHeight = CDbl(xSection.InnerText)
                    Case "IsNotRedundant" : IsNotRedundant = CBool(xSection.InnerText)
                    Case "Fin_list" : PileFinModule.PileFinArrangement.ReadListXML(xSection.ChildNodes, MyFins)
                    Case "BottomCleanOutMethod" : BottomCleanOutMethod = CInt(xSection.InnerText)
                    Case "ConcretePlacementMethod" : ConcretePlacementMethod = CInt(xSection.InnerText)
                    Case "ConstructionCodeMethod" : ConstructionCodeMethod = CInt(xSection.InnerText)
                    Case "DeepFoundationTypeCode" : DeepFoundationTypeCode = CInt(xSection.InnerText)
                    Case "DisplacementLocation" : DisplacementLocation = CInt(xSection.InnerText)
                    Case "DriveSequenceCode" : DriveSequenceCode = CInt(xSection.InnerText)
                    Case "DriveSequence2Code" : DriveSequence2Code = CInt(xSection.InnerText)
                    Case "PileTipTreatment" : PileTipTreatment = CInt(xSection.InnerText)
                    Case "DrillingFluid" : DrillingFluid = CInt(xSection.InnerText)
                End Select
            Next
            ' Type 0 turns an unset or low install method into at least 1: -1 becomes 1, and an
            ' explicit 3 stays 3. Types 1 and 2, and any other value, keep what was read.
            Select Case GeneralType
                Case 0
                    PileInstallMethod = Max(PileInstallMethod, 1)
                Case 1

                Case 2

            End Select


            ' Makes sure Sections has at least one entry, for example after a Li element with
            ' Count -1, so later code that falls back to Sections(0) has an entry to use.
            If Sections.Count = 0 Then
                Dim x As New Lsection(BinaryResources.GetInt(26), 0)
                Sections.Add(x)
            End If

            ' Called last so that plate positions are generated from the fully loaded values.
            Call GeneratePlatePositions(True, CountryLookup.Project3D.ExtraSettings)
        End Sub

    End Class
End Module
