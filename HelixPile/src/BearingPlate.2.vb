Partial Module SlopeStability2
    Partial Public Class BearingPlate
        ''' <summary>
        ''' Reads the plate from XML child elements: each node's LocalName is matched against the
        ''' decoded names and its InnerText converted with CBool, CDbl or CInt into one field.
        ''' Unmatched nodes are skipped and absent elements leave their fields as they were. Text
        ''' that does not convert throws InvalidCastException, and fields already read stay set.
        ''' </summary>
        Public Sub ReadXML(ByRef c As Xml.XmlNodeList)
            For Each p As Xml.XmlNode In c
                Select Case p.LocalName
                    Case TextDecoder.Decode("", 60968)
                        Name = p.InnerText
                    Case TextDecoder.Decode("", 63655)
                        IsConcrete = CBool(p.InnerText)
                    Case TextDecoder.Decode("", 63549)
                        Thickness = CDbl(p.InnerText)
                    Case TextDecoder.Decode("", 59783)
                        Width = CDbl(p.InnerText)
                    Case TextDecoder.Decode("", 62756)
                        Btop = CDbl(p.InnerText)
                    Case TextDecoder.Decode("", 59528)
                        HasOpening = CBool(p.InnerText)
                    Case TextDecoder.Decode("", 59708)
                        Dopen = CDbl(p.InnerText)
                    Case TextDecoder.Decode("", 58242)
                        SteelMatIndex = CInt(p.InnerText)
                    Case TextDecoder.Decode("", 62060)
                        ConcMatIndex = CInt(p.InnerText)
                    Case TextDecoder.Decode("", 62906)
                        SectionModulus = CDbl(p.InnerText)
                    Case TextDecoder.Decode("", 58039)
                        TAG = p.InnerText
                    Case TextDecoder.Decode("", 62481)
                        ShapeType = CInt(p.InnerText)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Discards what bs holds and refills it with a grid of default plates: the outer loop
        ''' steps Factor to widen the plate and the inner loop steps i to thicken it, so every width
        ''' meets every thickness. Bp_type chooses one of two sets of base values.
        ''' </summary>
        Public Sub SetDefault(ByRef bs As List(Of BearingPlate), ByRef Bp_type As Integer, ByVal c As Boolean)
            bs.Clear()
            Dim Factor, i, k As Integer
            Dim B0, Btop0, Btop1, HPlusOffset, t1 As Double
            Dim Factor_B_t As Double = BinaryResources.GetDouble(9)
            If Bp_type = BinaryResources.GetInt(0) Then
                B0 = BinaryResources.GetDouble(93)
                Btop0 = BinaryResources.GetDouble(11)
                Btop1 = BinaryResources.GetDouble(9)
                t1 = BinaryResources.GetDouble(17)
                HPlusOffset = BinaryResources.GetDouble(1)
            Else
                B0 = BinaryResources.GetDouble(288)
                Btop0 = BinaryResources.GetDouble(60)
                Btop1 = BinaryResources.GetDouble(11)
                t1 = BinaryResources.GetDouble(9)
                HPlusOffset = BinaryResources.GetDouble(17)
                If Bp_type > BinaryResources.GetInt(3) Then
                    ' Bp_type also selects a MaterialTable entry, Bp_type - GetInt(0). The ratio
                    ' of entry GetInt(0)'s Dx to that entry's Dx rescales all five base values
                    ' before any plate is built.
                    Factor_B_t = UnitConversions.MaterialTable(BinaryResources.GetInt(0)).Dx / UnitConversions.MaterialTable(Bp_type - BinaryResources.GetInt(0)).Dx
                    B0 *= Factor_B_t
                    Btop0 *= Factor_B_t
                    Btop1 *= Factor_B_t
                    t1 *= Factor_B_t
                    HPlusOffset *= Factor_B_t
                End If
            End If
            ' k starts below the first index and is advanced before each Add, so bs(k) names the
            ' entry just appended.
            k = -1
            Factor = BinaryResources.GetInt(1)
            Do
                i = BinaryResources.GetInt(1)
                Do
                    k += BinaryResources.GetInt(0)

                    bs.Add(New BearingPlate(CBool(BinaryResources.GetInt(1))))

                    ' The placeholder added just above is overwritten here, so c decides what each
                    ' default plate starts from.
                    bs(k) = New BearingPlate(c)

                    ' Width grows linearly with Factor: if B0 were 200 and Btop0 50, Factor 2
                    ' would give 300. Btop is set equal to Width on every default plate.
                    bs(k).Width = B0 + Factor * Btop0
                    bs(k).Btop = bs(k).Width
                    bs(k).ShapeType = BinaryResources.GetInt(1)
                    bs(k).Thickness = t1 + i * HPlusOffset
                    ' The name shows the width twice and the thickness in their default string
                    ' form, after any Factor_B_t scaling.
                    bs(k).Name = TextDecoder.Decode("", 60525) & bs(k).Width & TextDecoder.Decode("", 57803) & bs(k).Width & TextDecoder.Decode("", 57803) & bs(k).Thickness

                    i += BinaryResources.GetInt(0)
                Loop While i <= BinaryResources.GetInt(16)
                Factor += BinaryResources.GetInt(0)
            Loop While Factor <= BinaryResources.GetInt(3)
        End Sub
        ''' <summary>
        ''' Multiplies the four length fields by U.Dx. With DoRound set, it then rounds them to U.j
        ''' places, and Math.Round's default rounds midpoints to even. Rounding after scaling acts
        ''' on converted values, and a second call applies U.Dx again.
        ''' </summary>
        Public Sub ModifyUnits(ByRef BP As BearingPlate, ByRef U As UnitConversions.UnitConversion, ByVal DoRound As Boolean)
            BP.Thickness *= U.Dx
            BP.Width *= U.Dx
            BP.Btop *= U.Dx
            BP.Dopen *= U.Dx
            If DoRound Then
                BP.Thickness = Math.Round(BP.Thickness, U.j)
                BP.Width = Math.Round(BP.Width, U.j)
                BP.Btop = Math.Round(BP.Btop, U.j)
                BP.Dopen = Math.Round(BP.Dopen, U.j)
            End If
        End Sub
        ''' <summary>
        ''' Writes one text record. It holds Name and a decoded terminator, then six fields joined
        ''' by Delimeter_ and a terminator. From version GetDouble(6) it adds HasOpening and TAG,
        ''' and from GetDouble(3253) ShapeType, each group closed the same way. FromString reads in
        ''' this order, so both must change together.
        ''' </summary>
        Public Overloads Function ToString(ByRef Delimeter_ As String, ByRef versno As Double) As String
            Dim r As String
            ' The default is stored in Name itself, so writing a plate also changes it.
            If Name = "" Then Name = TextDecoder.Decode("", 58428)
            r = r & Name & TextDecoder.Decode("", 61872)
            r = r & IsConcrete & Delimeter_ & Thickness & Delimeter_ & Width & Delimeter_ & Btop & Delimeter_ & SteelMatIndex & Delimeter_ & ConcMatIndex & TextDecoder.Decode("", 61872)

            If versno >= BinaryResources.GetDouble(6) Then
                r = r & HasOpening & Delimeter_ & TAG & TextDecoder.Decode("", 61872)
            End If

            If versno >= BinaryResources.GetDouble(3253) Then
                r = r & ShapeType & TextDecoder.Decode("", 61872)
            End If

            Return r
        End Function
        ''' <summary>
        ''' Reads a ToString record from s at CurrentIndex, which is advanced by reference so the
        ''' next record starts where this ends. Reads without D line up with fields ToString closes
        ''' with the terminator. versno must match the writer's version or every later field shifts.
        ''' </summary>
        Public Overloads Sub FromString(ByRef s As String, ByRef CurrentIndex As Integer, ByRef D As String, ByRef versno As Double)
            Name = UnitConversions.GetTextToCharNew(s, CurrentIndex)
            IsConcrete = CBool(UnitConversions.GetTextToCharNew(s, CurrentIndex, D))
            Thickness = CDbl(UnitConversions.GetTextToCharNew(s, CurrentIndex, D))
            Width = CDbl(UnitConversions.GetTextToCharNew(s, CurrentIndex, D))
            Btop = CDbl(UnitConversions.GetTextToCharNew(s, CurrentIndex, D))
            SteelMatIndex = CInt(UnitConversions.GetTextToCharNew(s, CurrentIndex, D))
            ConcMatIndex = CInt(UnitConversions.GetTextToCharNew(s, CurrentIndex))
            If versno >= BinaryResources.GetDouble(6) Then
                HasOpening = CBool(UnitConversions.GetTextToCharNew(s, CurrentIndex, D))
                TAG = UnitConversions.GetTextToCharNew(s, CurrentIndex)
            Else
                ' Text older than GetDouble(6) has no TAG, so one is made from the project's next
                ' available bearing plate index. HasOpening keeps its prior value.
                TAG = LegacyProjectImporter.ProjectHelpers.GetBearingPlateTag(CountryLookup.Project3D.GetNextAvailableBearingPlateIndex())
            End If
            If versno >= BinaryResources.GetDouble(3253) Then
                ShapeType = CInt(UnitConversions.GetTextToCharNew(s, CurrentIndex))
            Else
                ShapeType = BinaryResources.GetInt(1)
            End If
        End Sub

        ''' <summary>
        ''' Returns the design resistance VRD. It also sets VRDmin and Area by reference and appends
        ''' a report to full, with lines prefixed by g. When ConcCodeIndex is at or below GetInt(0),
        ''' VRD is worked out here. Otherwise Calculate_Slab_VRD1 does the work.
        ''' </summary>
        Public Function PunchingStrengthConcrete(ByRef dat As SectionModule.ConcreteSection, ByRef Nd As Double, ByRef BP As SummaryTableBuilder.DesignSection, ByRef VRDmin As Double, ByRef Area As Double, ByRef full As String, ByRef g As String, ByRef concrete() As MaterialRoutines.Material) As Double
            Dim MinValue, VRD As Double
            Dim sigmacp As Double
            Dim u As Integer = BP.ProjectInfo.UnitSystem
            full = g & TextDecoder.Decode("", 62009)

            full &= g & TextDecoder.Decode("", 63628) & Math.Round(Me.Width, BP.ProjectInfo.Alignment) & BP.ProjectInfo.Finish & TextDecoder.Decode("", 57494) & Math.Round(Nd / BP.ProjectInfo.Span, BP.ProjectInfo.Alignment) & BP.ProjectInfo.Finish & TextDecoder.Decode("", 61631)

            If BP.ConcCodeIndex <= BinaryResources.GetInt(0) Then
                full &= g & TextDecoder.Decode("", 60893)
                MinValue = (Me.Width + Nd / BP.ProjectInfo.Span) * BinaryResources.GetDouble(15)
                full &= g & g & TextDecoder.Decode("", 62363) & Math.Round(MinValue, BP.ProjectInfo.Alignment) & BP.ProjectInfo.Finish & TextDecoder.Decode("", 61631)
                ' VRDmin is taken before MinValue is converted below, so it stays in the project's
                ' units, as printed.
                VRDmin = MinValue
                Area = (Me.Width + Nd * BP.ProjectInfo.Scale) ^ BinaryResources.GetDouble(11)
                full &= g & g & TextDecoder.Decode("", 60759) & Math.Round(Area, BP.ProjectInfo.Precision) & BP.ProjectInfo.Texture & TextDecoder.Decode("", 61631)

                sigmacp = MinValue * Nd * BP.ProjectInfo.Scale
                full &= g & g & TextDecoder.Decode("", 63470) & Math.Round(sigmacp, BP.ProjectInfo.Precision) & BP.ProjectInfo.Texture & TextDecoder.Decode("", 61631)
                ' sigmacp is printed first and only then converted from MaterialTable entry u -
                ' GetInt(0) to entry GetInt(1), raised to the same exponent as Area.
                sigmacp *= (UnitConversions.MaterialTable(u - BinaryResources.GetInt(0)).Dx / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).Dx) ^ BinaryResources.GetDouble(11)
                MinValue *= UnitConversions.MaterialTable(u - BinaryResources.GetInt(0)).Dx / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).Dx
                ' Fck goes to entry GetInt(1) through DensityFactor, so the root and constants act
                ' in that entry's units. The later PoissonRatio ratio takes VRD back toward entry
                ' u - GetInt(0) before printing.
                Dim Fck As Double = concrete(dat.ConcMatIndex).CompressiveStrength * UnitConversions.MaterialTable(u - BinaryResources.GetInt(0)).DensityFactor / UnitConversions.MaterialTable(BinaryResources.GetInt(1)).DensityFactor
                Fck *= BinaryResources.GetDouble(86)
                VRD = BinaryResources.GetDouble(15) * Math.Sqrt(Fck) * sigmacp
                VRD *= BinaryResources.GetDouble(240)
                VRD *= UnitConversions.MaterialTable(BinaryResources.GetInt(1)).PoissonRatio / UnitConversions.MaterialTable(u - BinaryResources.GetInt(0)).PoissonRatio
                VRD *= SlabDesign.MaterialCodes(BinaryResources.GetInt(1)).AllowShear
                full &= g & g & TextDecoder.Decode("", 63600) & Math.Round(VRD, BP.ProjectInfo.Style) & BP.ProjectInfo.Material & TextDecoder.Decode("", 61631)
            Else
                full &= g & TextDecoder.Decode("", 57620)
                MinValue = BinaryResources.GetDouble(15) * Me.Width + BinaryResources.GetDouble(3254) * Nd / BP.ProjectInfo.Span
                full &= g & g & TextDecoder.Decode("", 63655) & Math.Round(MinValue, BP.ProjectInfo.Alignment) & BP.ProjectInfo.Finish & TextDecoder.Decode("", 61631)

                Area = Me.Width ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(234) * Nd * BP.ProjectInfo.Scale * Me.Width * BinaryResources.GetDouble(15) + BinaryResources.GetDouble(10) * (BinaryResources.GetDouble(234) * Nd * BP.ProjectInfo.Scale) ^ BinaryResources.GetDouble(11)
                full &= g & g & TextDecoder.Decode("", 60534) & Math.Round(Area, BP.ProjectInfo.Precision) & BP.ProjectInfo.Texture & TextDecoder.Decode("", 61631)

                Dim pNd As Double = Nd / BP.ProjectInfo.Span
                VRDmin = MinValue

                ' Nd / Span and the MinValue printed above go to Calculate_Slab_VRD1, which
                ' appends its own lines to full and yields VRD.
                VRD = Calculate_Slab_VRD1(dat, pNd, MinValue, BP.ProjectInfo, CBool(BinaryResources.GetInt(0)), full, g)
            End If
            Return VRD
        End Function
    End Class
End Module
