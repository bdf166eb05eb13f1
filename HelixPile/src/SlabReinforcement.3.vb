' Sets up, serialises, copies and converts the units of slab cross-section records.
' SetDefaultSlabSectionsRC builds three default sections whose bar lists and material strengths
' come from the CountryLookup tables, so those tables must be filled before it runs.
' WriteSlabSectionToXML writes a section's scalar values as one XML element. Copy gives the target
' its own arrays, ModifyUnits scales lengths, strengths and bar data by a conversion record and
' can round them, and RoundSectionToZeroDecimals rounds only three dimensions.
Partial Module SlabReinforcement
    Partial Class Slab

        ''' <summary>
        ''' Replaces the caller's array with three new sections S1, S2 and S3 that share cover 0.6
        ''' and Beff 9 and differ in height and effective depth. Each bar list is one entry taken
        ''' from CountryLookup.Rebars(24), and the layer, diameter and area arrays get one zero
        ''' entry each so none of them is Nothing.
        ''' </summary>
        Public Sub SetDefaultSlabSectionsRC(ByRef Slabs() As Slab)
            ReDim Slabs(2)
            For i = 0 To 2
                Slabs(i) = New Slab
                Slabs(i).RebarMatIndex = 1
            Next

            Slabs(0).Name = "S1"

            Slabs(0).Height = 0.96
            Slabs(0).EffectiveDepth = 0.85
            Slabs(0).Cover = 0.6
            Slabs(0).Beff = 9

            Slabs(0).OffsetX = 0
            Slabs(0).OffsetY = 0


            Slabs(0).Edge_Is_Fixed = True

            Slabs(0).Type = 0

            Slabs(0).Description = DefaultOcoLabel


            Slabs(0).Direction = 0
            ReDim Slabs(0).BottomRebars(0)
            Slabs(0).BottomRebars(0) = CountryLookup.Rebars(24)

            ReDim Slabs(0).BottomRebars2(0)
            Slabs(0).BottomRebars2(0) = CountryLookup.Rebars(24)

            ReDim Slabs(0).LayerAreaX(0)
            Slabs(0).LayerAreaX(0) = 0

            ReDim Slabs(0).Diameters(0)
            Slabs(0).Diameters(0) = 0

            ReDim Slabs(0).Areas(0)
            Slabs(0).Areas(0) = 0

            Slabs(0).ConcMatIndex = 0
            ' Strengths are copied from the lookup tables at this moment, from the entries at
            ' ConcMatIndex 0 and RebarMatIndex 1, and the Design values start equal to them.
            Slabs(0).ConcreteStrength = CountryLookup.Concrete(Slabs(0).ConcMatIndex).Fc
            Slabs(0).SteelYield = CountryLookup.RebarSteel(Slabs(0).RebarMatIndex).Ft(0)
            Slabs(0).DesignConcreteStrength = CountryLookup.Concrete(Slabs(0).ConcMatIndex).Fc
            Slabs(0).DesignSteelYield = CountryLookup.RebarSteel(Slabs(0).RebarMatIndex).Ft(0)


            Slabs(1).Name = "S2"

            Slabs(1).Height = 8.31
            Slabs(1).EffectiveDepth = 0.95
            Slabs(1).Cover = 0.6
            Slabs(1).Beff = 9

            Slabs(1).Edge_Is_Fixed = True

            Slabs(1).Type = 0


            Slabs(1).Description = DefaultOcoLabel


            Slabs(1).Direction = 0
            ReDim Slabs(1).BottomRebars(0)
            Slabs(1).BottomRebars(0) = CountryLookup.Rebars(24)

            ReDim Slabs(1).BottomRebars2(0)
            Slabs(1).BottomRebars2(0) = CountryLookup.Rebars(24)

            ReDim Slabs(1).LayerAreaX(0)
            Slabs(1).LayerAreaX(0) = 0

            ReDim Slabs(1).Diameters(0)
            Slabs(1).Diameters(0) = 0

            ReDim Slabs(1).Areas(0)
            Slabs(1).Areas(0) = 0
            Slabs(1).ConcMatIndex = 0
            Slabs(1).ConcreteStrength = CountryLookup.Concrete(Slabs(0).ConcMatIndex).Fc
            Slabs(1).SteelYield = CountryLookup.RebarSteel(Slabs(0).RebarMatIndex).Ft(0)
            Slabs(1).DesignConcreteStrength = CountryLookup.Concrete(Slabs(0).ConcMatIndex).Fc
            Slabs(1).DesignSteelYield = CountryLookup.RebarSteel(Slabs(0).RebarMatIndex).Ft(0)

            Slabs(2).Name = "S3"

            Slabs(2).Height = 9.7
            Slabs(2).EffectiveDepth = 9.6
            Slabs(2).Cover = 0.6
            Slabs(2).Beff = 9

            Slabs(2).Type = 0


            Slabs(2).Description = DefaultOcoLabel


            Slabs(2).Direction = 0
            ReDim Slabs(2).BottomRebars(0)
            Slabs(2).BottomRebars(0) = CountryLookup.Rebars(24)

            ReDim Slabs(2).BottomRebars2(0)
            Slabs(2).BottomRebars2(0) = CountryLookup.Rebars(24)

            ReDim Slabs(2).LayerAreaX(0)
            Slabs(2).LayerAreaX(0) = 0

            ReDim Slabs(2).Diameters(0)
            Slabs(2).Diameters(0) = 0

            ReDim Slabs(2).Areas(0)
            Slabs(2).Areas(0) = 0


            Slabs(2).Edge_Is_Fixed = True
            Slabs(2).ConcMatIndex = 0
            Slabs(2).ConcreteStrength = CountryLookup.Concrete(Slabs(0).ConcMatIndex).Fc
            Slabs(2).SteelYield = CountryLookup.RebarSteel(Slabs(0).RebarMatIndex).Ft(0)
            Slabs(2).DesignConcreteStrength = CountryLookup.Concrete(Slabs(0).ConcMatIndex).Fc
            Slabs(2).DesignSteelYield = CountryLookup.RebarSteel(Slabs(0).RebarMatIndex).Ft(0)
            ' RebarMatIndex becomes 2, or the last index of CountryLookup.Project3D.RebarSteel if
            ' that table is shorter: with upper bound 1 it becomes 1, with upper bound 5 it
            ' becomes 2.
            For i = 0 To Slabs.GetUpperBound(0)
                Slabs(i).RebarMatIndex = Math.Min(2, CountryLookup.Project3D.RebarSteel.GetUpperBound(0))
            Next

        End Sub

        ''' <summary>
        ''' Writes one Slabs element with an ID attribute; several values go under other element
        ''' names (Description as ConcreteMat, Height as Thickness, EffectiveDepth as d, OffsetX and
        ''' OffsetY as Dx and Dy, Cover as CBottom), so a reader must use these names. The bar and
        ''' layer arrays are not written here.
        ''' </summary>
        Public Sub WriteSlabSectionToXML(ByRef writer As Xml.XmlWriter, ByRef i As String)
            writer.WriteStartElement("Slabs")
            writer.WriteAttributeString("ID", i)

            writer.WriteElementString("Name", Me.Name)
            writer.WriteElementString("Type", Me.Type)


            writer.WriteElementString("ConcreteMat", Me.Description)

            writer.WriteElementString("Edge_Is_Fixed", Me.Edge_Is_Fixed)

            writer.WriteElementString("Thickness", Me.Height)
            writer.WriteElementString("d", Me.EffectiveDepth)


            writer.WriteElementString("Dx", Me.OffsetX)
            writer.WriteElementString("Dy", Me.OffsetY)

            writer.WriteElementString("Beff", Me.Beff)
            writer.WriteElementString("CBottom", Me.Cover)

            writer.WriteElementString("Fc", Me.ConcreteStrength)
            writer.WriteElementString("Fy", Me.SteelYield)
            writer.WriteElementString("Fcd", Me.DesignConcreteStrength)
            writer.WriteElementString("Fyd", Me.DesignSteelYield)

            writer.WriteElementString("ConcMatIndex", Me.ConcMatIndex)
            writer.WriteElementString("RebarMatIndex", Me.RebarMatIndex)

            writer.WriteEndElement()

        End Sub
        ''' <summary>
        ''' Copies the section values listed here into S2; the five arrays are rebuilt at the
        ''' source's size rather than assigned, so resizing or replacing an array in one section
        ''' afterwards leaves the other section's array untouched.
        ''' </summary>
        Public Sub Copy(ByRef S2 As Slab)

            S2.Name = Me.Name
            S2.Type = Me.Type


            S2.Description = Me.Description

            S2.Edge_Is_Fixed = Me.Edge_Is_Fixed

            S2.Height = Me.Height
            S2.EffectiveDepth = Me.EffectiveDepth
            S2.OffsetX = Me.OffsetX
            S2.OffsetY = Me.OffsetY

            S2.Beff = Me.Beff
            S2.Cover = Me.Cover

            S2.Direction = Me.Direction

            S2.ConcreteStrength = Me.ConcreteStrength
            S2.SteelYield = Me.SteelYield
            S2.DesignConcreteStrength = Me.DesignConcreteStrength
            S2.DesignSteelYield = Me.DesignSteelYield


            S2.ConcMatIndex = Me.ConcMatIndex
            S2.RebarMatIndex = Me.RebarMatIndex

            ' Same pattern for each array: a source that is Nothing makes the target Nothing,
            ' otherwise a new array with the same upper bound is filled element by element, so a
            ' one-entry source gives a one-entry target.
            If Me.BottomRebars Is Nothing Then
                S2.BottomRebars = Nothing
            Else
                Dim Upper As Integer = Me.BottomRebars.GetUpperBound(0)
                ReDim S2.BottomRebars(Upper)
                For i As Integer = 0 To Upper Step +1
                    S2.BottomRebars(i) = Me.BottomRebars(i)
                Next i
            End If

            If Me.BottomRebars2 Is Nothing Then
                S2.BottomRebars2 = Nothing
            Else
                Dim Upper As Integer = Me.BottomRebars2.GetUpperBound(0)
                ReDim S2.BottomRebars2(Upper)
                For i As Integer = 0 To Upper Step +1
                    S2.BottomRebars2(i) = Me.BottomRebars2(i)
                Next i
            End If

            If Me.LayerAreaX Is Nothing Then
                S2.LayerAreaX = Nothing
            Else
                Dim Upper As Integer = Me.LayerAreaX.GetUpperBound(0)
                ReDim S2.LayerAreaX(Upper)
                For i As Integer = 0 To Upper Step +1
                    S2.LayerAreaX(i) = Me.LayerAreaX(i)
                Next i
            End If

            If Me.Diameters Is Nothing Then
                S2.Diameters = Nothing
            Else
                Dim Upper As Integer = Me.Diameters.GetUpperBound(0)
                ReDim S2.Diameters(Upper)
                For i As Integer = 0 To Upper Step +1
                    S2.Diameters(i) = Me.Diameters(i)
                Next i
            End If

            If Me.Areas Is Nothing Then
                S2.Areas = Nothing
            Else
                Dim Upper As Integer = Me.Areas.GetUpperBound(0)
                ReDim S2.Areas(Upper)
                For i As Integer = 0 To Upper Step +1
                    S2.Areas(i) = Me.Areas(i)
                Next i
            End If


        End Sub

        ''' <summary>
        ''' Converts the section in place: lengths are multiplied by U.D, and the bar lists and the
        ''' layer, diameter and area arrays go to the shared conversion helpers. Each call
        ''' multiplies again, so it must run once per unit change; Height 0.96 with U.D = 100
        ''' becomes 96.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            Me.Height *= U.D
            Me.EffectiveDepth *= U.D
            Me.OffsetX *= U.D
            Me.OffsetY *= U.D
            Me.Beff *= U.D
            Me.Cover *= U.D

            ' The bar lists receive the same DoRound flag, so their rounding follows the caller's
            ' choice as well.
            SlabDesign.ModifyUnits_Rebar(Me.BottomRebars, U, DoRound)
            SlabDesign.ModifyUnits_Rebar(Me.BottomRebars2, U, DoRound)

            ' Strengths use U.DensityFactor rather than U.D, so stresses and lengths convert by
            ' separate factors.
            Me.ConcreteStrength *= U.DensityFactor
            Me.SteelYield *= U.DensityFactor
            Me.DesignConcreteStrength *= U.DensityFactor
            Me.DesignSteelYield *= U.DensityFactor


            UnitConversions.UnitsConvertArray(Me.LayerAreaX, U.D, U.i, DoRound)
            UnitConversions.UnitsConvertArray(Me.Diameters, U.D, U.i, DoRound)
            UnitConversions.UnitsConvertArray(Me.Areas, U.D, U.i, DoRound)
            ' Rounding comes after scaling so the decimal counts apply in the new units: lengths
            ' keep U.i decimals and strengths U.n decimals, and Math.Round without a mode sends
            ' halves to the even digit.
            If DoRound = True Then
                Me.Height = Math.Round(Me.Height, U.i)
                Me.EffectiveDepth = Math.Round(Me.EffectiveDepth, U.i)
                Me.OffsetX = Math.Round(Me.OffsetX, U.i)
                Me.OffsetY = Math.Round(Me.OffsetY, U.i)
                Me.Beff = Math.Round(Me.Beff, U.i)
                Me.Cover = Math.Round(Me.Cover, U.i)
                Me.ConcreteStrength = Math.Round(Me.ConcreteStrength, U.n)
                Me.SteelYield = Math.Round(Me.SteelYield, U.n)
                Me.DesignConcreteStrength = Math.Round(Me.DesignConcreteStrength, U.n)
                Me.DesignSteelYield = Math.Round(Me.DesignSteelYield, U.n)
            End If
        End Sub

        ''' <summary>
        ''' Rounds only EffectiveDepth, Height and Cover to whole numbers, halves going to the even
        ''' neighbour (2.5 becomes 2, 3.5 becomes 4); offsets, Beff and strengths keep their
        ''' decimals.
        ''' </summary>
        Public Sub RoundSectionToZeroDecimals()
            Me.EffectiveDepth = Math.Round(Me.EffectiveDepth, 0)
            Me.Height = Math.Round(Me.Height, 0)
            Me.Cover = Math.Round(Me.Cover, 0)
        End Sub
    End Class

End Module
