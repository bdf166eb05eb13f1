' Answers point queries on a layered soil profile for slope and earth-pressure work, and also
' supplies a colour ramp for plotting values. Ground level at an X comes from a piecewise-linear
' surface in the stage settings. Soil layers come from a boring whose layer tops EL(1..Nlayers)
' fall with depth. The public SVE, SoilAt_XYZ, soilIDAt_XYZ, LayerAt_XYZ and LayerOCR_At_XYZ entry
' points first pick a boring: the one passed in, or, in custom-line mode, an equivalent boring
' built at X from DS.SurfaceLines(0). They then hand off to a matching _BASE routine. SVE_BASE
' sums column weight from the ground down to Y, corrects it for the water table and pore pressure,
' and can add field surcharges from QfieldSuchargesAtX.
Partial Module ModMain
    ''' <summary>
    ''' Maps a 0..1 factor onto a fixed three-stop ramp that runs blue, green, red. For example,
    ''' 0.75 falls in the green-to-red band at a local position of 0.5, so the result is
    ''' ARGB(255,128,128,0).
    ''' </summary>
    Public Function interpolatedColor(ByVal factor As Double) As Color
        ' The stops sit evenly spaced over 0..1, so with three stops each band spans half of the
        ' range.
        Dim colors(2) As Color
        colors(0) = Color.FromArgb(255, 0, 0, 255)
        colors(1) = Color.FromArgb(255, 0, 255, 0)
        colors(2) = Color.FromArgb(255, 255, 0, 0)

        'just in case less than 0% or greater than 100%
        If factor <= 0.0# Then Return colors(colors.GetLowerBound(0))
        ' Factors at or outside 0..1 return the end stops without blending, so the index and
        ' modulo steps below only ever see 0 < factor < 1.
        If factor >= 1.0# Then Return colors(colors.GetUpperBound(0))

        'find out between which two colors we are:
        Dim colorIndex = CInt(Decimal.Floor(CDec((CDbl(colors.GetUpperBound(0)) - CDbl(colors.GetLowerBound(0))) * factor)) + colors.GetLowerBound(0))
        Dim lowerBoundary = colors(colorIndex)

        ' The upper stop is the next colour after the band's lower stop.
        Dim upperBoundary As Color
        If colorIndex < colors.GetUpperBound(0) Then
            upperBoundary = colors(colorIndex + 1)
        Else
            ' This guard only matters if rounding pushes the index onto the last stop. The blend
            ' then collapses to that single colour.
            upperBoundary = lowerBoundary
        End If

        'calculate the linear interpolation between lower and upper boundary as a value between 0 and 1
        Dim smallerIncrement = 1.0# / (colors.GetUpperBound(0) - colors.GetLowerBound(0))
        'do a very basic modulo to get the value of this color band
        'with a small error (if factor falls exactly on one of the colors)
        Do While (factor >= smallerIncrement)
            ' Repeated subtraction strips whole bands from the factor. For example, 0.75 − 0.5
            ' leaves 0.25 as the offset inside band 1.
            factor -= smallerIncrement
        Loop
        ' Dividing by the band width rescales the offset to 0..1 within the band, so 0.25 / 0.5 =
        ' 0.5.
        factor /= smallerIncrement

        ' Each channel is a straight weighted mix of the two stops, and alpha is fixed at 255.
        ' CInt rounds halves to even, so 127.5 becomes 128.
        Dim finalColor = Color.FromArgb(255,
                                        CInt(upperBoundary.R * factor + lowerBoundary.R * (1.0 - factor)),
                                        CInt(upperBoundary.G * factor + lowerBoundary.G * (1.0 - factor)),
                                        CInt(upperBoundary.B * factor + lowerBoundary.B * (1.0 - factor)))
        Return finalColor
    End Function

    ''' <summary>
    ''' Uses the same banded blend, but over a caller-supplied list of stops of any length. The
    ''' array is only read. A missing or empty array returns black, and a single stop is returned as
    ''' it is.
    ''' </summary>
    Public Function interpolatedColor(ByVal factor As Double, ByRef colors As Color()) As Color
        If colors Is Nothing Then Return Color.Black
        If colors.Length = 0 Then Return Color.Black
        If colors.Length = 1 Then Return colors(colors.GetLowerBound(0))

        'just in case less than 0% or greater than 100%
        If factor <= 0.0# Then Return colors(colors.GetLowerBound(0))
        If factor >= 1.0# Then Return colors(colors.GetUpperBound(0))

        'find out between which two colors we are:
        Dim colorIndex = CInt(Decimal.Floor(CDec((CDbl(colors.GetUpperBound(0)) - CDbl(colors.GetLowerBound(0))) * factor)) + colors.GetLowerBound(0))
        Dim lowerBoundary = colors(colorIndex)

        Dim upperBoundary As Color
        ' When the index is the last stop there is no next colour, so the last stop is used for
        ' both ends.
        If colorIndex < colors.GetUpperBound(0) Then
            upperBoundary = colors(colorIndex + 1)
        Else
            upperBoundary = lowerBoundary
        End If

        'calculate the linear interpolation between lower and upper boundary as a value between 0 and 1
        Dim smallerIncrement = 1.0# / (colors.GetUpperBound(0) - colors.GetLowerBound(0))
        'do a very basic modulo to get the value of this color band
        'with a small error (if factor falls exactly on one of the colors)
        Do While (factor >= smallerIncrement)
            factor -= smallerIncrement
        Loop
        factor /= smallerIncrement

        Dim finalColor = Color.FromArgb(255,
                                        CInt(upperBoundary.R * factor + lowerBoundary.R * (1.0 - factor)),
                                        CInt(upperBoundary.G * factor + lowerBoundary.G * (1.0 - factor)),
                                        CInt(upperBoundary.B * factor + lowerBoundary.B * (1.0 - factor)))
        Return finalColor
    End Function

    ''' <summary>
    ''' Gives the ground elevation at X by linear interpolation along MyST.LeftSurface. Segments are
    ''' tested in array order, which assumes the points run in ascending X. Any X that falls in no
    ''' segment, such as one left of the first point, keeps the first point's Y.
    ''' </summary>
    Public Function Y_Surface(MyN As Integer, ByVal X As Double, ByRef MyST As StageListHelpers.StageSettings) As Double

        Dim upb As Integer = MyST.LeftSurface.GetUpperBound(0)

        Dim i As Integer
        ' The first point's Y is the fallback result when no segment claims X.
        Dim Y_Surf As Double = MyST.LeftSurface(0).Y
        Dim slope As Double
        For i = 0 To upb - 1
            ' Each segment covers the half-open range (Xi, Xi+1]. A vertical segment can never
            ' pass this test, so the slope never divides by zero. The first matching segment wins.
            ' For points (0,8),(5,8),(5,10) and X = 5, segment 0 matches and returns 8.
            If X > MyST.LeftSurface(i).X And X <= MyST.LeftSurface(i + 1).X Then
                slope = (MyST.LeftSurface(i + 1).Y - MyST.LeftSurface(i).Y) /
                    (MyST.LeftSurface(i + 1).X - MyST.LeftSurface(i).X)
                Y_Surf = (MyST.LeftSurface(i).Y + (slope * (X - MyST.LeftSurface(i).X)))
                Exit For
            ElseIf MyST.LeftSurface(i).X = MyST.LeftSurface(i + 1).X And MyST.LeftSurface(i).X = X Then
                ' This vertical-step rule is reached only when no earlier segment contained X, for
                ' example a step at the very first point. For (0,10),(0,12),(5,12) and X = 0, the
                ' higher value 12 is returned. A vertical pair with equal Ys falls through and the
                ' search continues.
                If MyST.LeftSurface(i).Y <> MyST.LeftSurface(i + 1).Y Then
                    Y_Surf = Math.Max(MyST.LeftSurface(i).Y, MyST.LeftSurface(i + 1).Y)
                    Exit For
                End If
            End If
        Next i

        Return Y_Surf

    End Function

    ''' <summary>
    ''' Same surface interpolation as the overload above, for callers that have no stage number.
    ''' </summary>
    Public Function Y_Surface(ByVal X As Double, ByRef MyST As StageListHelpers.StageSettings) As Double

        Dim upb As Integer = MyST.LeftSurface.GetUpperBound(0)

        Dim i As Integer
        Dim Y_Surf As Double = MyST.LeftSurface(0).Y
        Dim slope As Double
        For i = 0 To upb - 1
            If X > MyST.LeftSurface(i).X And X <= MyST.LeftSurface(i + 1).X Then
                slope = (MyST.LeftSurface(i + 1).Y - MyST.LeftSurface(i).Y) /
                    (MyST.LeftSurface(i + 1).X - MyST.LeftSurface(i).X)
                Y_Surf = (MyST.LeftSurface(i).Y + (slope * (X - MyST.LeftSurface(i).X)))
                Exit For
            ElseIf MyST.LeftSurface(i).X = MyST.LeftSurface(i + 1).X And MyST.LeftSurface(i).X = X Then
                If MyST.LeftSurface(i).Y <> MyST.LeftSurface(i + 1).Y Then
                    Y_Surf = Math.Max(MyST.LeftSurface(i).Y, MyST.LeftSurface(i + 1).Y)
                    Exit For
                End If
            End If
        Next i

        Return Y_Surf

    End Function

    ''' <summary>
    ''' Looks up the stage settings for stage MyN in the design section and returns the ground
    ''' elevation from that stage's surface.
    ''' </summary>
    Public Function Y_SurfaceGeneral(ByRef MyN As Integer,
                             ByRef X As Double,
                             ByRef DS As SummaryTableBuilder.DesignSection) As Double

        Return Y_Surface(MyN, X, DS.Stages(MyN))

    End Function

    ''' <summary>
    ''' Same forwarding as Y_SurfaceGeneral, exposed under the Y_Surface name for callers that hold
    ''' a DesignSection.
    ''' </summary>
    Public Function Y_Surface(ByRef MyN As Integer,
                             ByRef X As Double,
                             ByRef DS As SummaryTableBuilder.DesignSection) As Double

        Return Y_Surface(MyN, X, DS.Stages(MyN))

    End Function

    ''' <summary>
    ''' Returns vertical effective stress at (X,Y). In custom-line mode the layering comes from an
    ''' equivalent boring built at X with CountryLookup.Project3D. Otherwise the supplied boring is
    ''' used. The surcharge switch is passed straight through.
    ''' </summary>
    Public Function SVE(ByVal MyN As Integer,
                         ByVal X As Double,
                         ByVal Y As Double,
                         ByVal ELW As Double,
                         ByVal u As Double,
                         ByRef MyST As StageListHelpers.StageSettings,
                         ByRef MyB As BoringHelpers.Boring,
                         ByVal AddWaterAboveY As Boolean,
                         ByVal MyU As Integer,
                         ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                         ByRef DS As SummaryTableBuilder.DesignSection,
                     ByRef IncludeFieldSurchargesB As Boolean,
                     ByRef UseCustomLines As Boolean,
                     ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet,
                        ByRef IncludeSlabsB As Boolean) As Double

        If UseCustomLines Then
            ' A fresh boring receives the generated layers, so the caller's MyB is left as it was.
            Dim My_BX As BoringHelpers.Boring = New BoringHelpers.Boring(False)
            DS.SurfaceLines(0).GenerateEquivalentBoringAtX(MyN, X, DS, My_BX, MySoils, CountryLookup.Project3D)
            Return SVE_BASE(MyN, X, Y, ELW, u, MyST, My_BX, AddWaterAboveY, MyU, MySoils, DS, IncludeFieldSurchargesB)
        Else
            Return SVE_BASE(MyN, X, Y, ELW, u, MyST, MyB, AddWaterAboveY, MyU, MySoils, DS, IncludeFieldSurchargesB)
        End If

    End Function


    ''' <summary>
    ''' Works like the first overload, but takes the project model as P3 and always leaves field
    ''' surcharges out.
    ''' </summary>
    Public Function SVE(ByVal MyN As Integer,
                         ByVal X As Double,
                         ByVal Y As Double,
                         ByVal ELW As Double,
                         ByVal u As Double,
                         ByRef MyST As StageListHelpers.StageSettings,
                         ByRef MyB As BoringHelpers.Boring,
                         ByVal AddWaterAboveY As Boolean,
                         ByVal MyU As Integer,
                         ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                         ByRef DS As SummaryTableBuilder.DesignSection,
                     ByRef UseCustomLines As Boolean,
                     ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet,
                        ByRef IncludeSlabsB As Boolean,
                        ByRef P3 As CountryLookup.ProjectModel) As Double

        If UseCustomLines Then
            Dim My_BX As BoringHelpers.Boring = New BoringHelpers.Boring(False)
            DS.SurfaceLines(0).GenerateEquivalentBoringAtX(MyN, X, DS, My_BX, MySoils, P3)
            Return SVE_BASE(MyN, X, Y, ELW, u, MyST, My_BX, AddWaterAboveY, MyU, MySoils, DS, False)
        Else
            Return SVE_BASE(MyN, X, Y, ELW, u, MyST, MyB, AddWaterAboveY, MyU, MySoils, DS, False)
        End If

    End Function

    ''' <summary>
    ''' Takes the stage settings from DS.Stages(MyN) instead of a separate argument. Any exception
    ''' in the stress calculation yields 0.
    ''' </summary>
    Public Function SVE(ByVal MyN As Integer,
                         ByVal X As Double,
                         ByVal Y As Double,
                         ByVal ELW As Double,
                         ByVal u As Double,
                         ByRef MyB As BoringHelpers.Boring,
                         ByVal AddWaterAboveY As Boolean,
                         ByVal MyU As Integer,
                         ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                         ByRef DS As SummaryTableBuilder.DesignSection,
                         ByRef IncludeFieldSurchargesB As Boolean,
                         ByRef UseCustomLineMode As Boolean,
                         ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet,
                         ByRef IncludeSlabsB As Boolean,
                         ByRef P3 As CountryLookup.ProjectModel) As Double

        If UseCustomLineMode Then
            Dim My_BX As BoringHelpers.Boring = New BoringHelpers.Boring(False)
            DS.SurfaceLines(0).GenerateEquivalentBoringAtX(MyN, X, DS, My_BX, MySoils, P3)
            Try
                Return SVE_BASE(MyN, X, Y, ELW, u, DS.Stages(MyN), My_BX, AddWaterAboveY, MyU, MySoils, DS, IncludeFieldSurchargesB)
            Catch ex As Exception
                ' A failed calculation returns 0, the same value given for a point at or above the
                ' ground.
                Return 0.0#
            End Try
        Else
            Try
                Return SVE_BASE(MyN, X, Y, ELW, u, DS.Stages(MyN), MyB, AddWaterAboveY, MyU, MySoils, DS, IncludeFieldSurchargesB)
            Catch ex As Exception
                Return 0.0#
            End Try
        End If

    End Function
    ''' <summary>
    ''' Builds the result as the total column weight from ground level down to Y, minus (total − dry
    ''' unit weight) over the part of the column above the water table, all times F, minus u. Layers
    ''' are 1-based: EL(k) is the top of layer k and EL(k+1) is its bottom. Water above the ground
    ''' and field surcharges are added last, when requested.
    ''' </summary>
    Public Function SVE_BASE(ByVal MyN As Integer,
                ByVal X As Double,
                        ByVal Y As Double,
                        ByVal ELW As Double,
                        ByVal u As Double,
                        ByRef MyST As StageListHelpers.StageSettings,
                        ByRef MyB As BoringHelpers.Boring,
                        ByVal AddWaterAboveY As Boolean, ByVal MyU As Integer,
                        ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                        ByRef DS As SummaryTableBuilder.DesignSection,
                        ByRef IncludeFieldSurchargesB As Boolean) As Double
        'vertical effective stress in kPa at location X and Y

        'this routine calculates vertical effective stress at point X,Y based on looking above y
        Dim TotalWeight, ColumnWeight, Column_B, Column_T, F As Double
        Dim BoringIndex, Layer1, layer2, layer3 As Integer
        Dim gFieldSurchargesAtX As Double
        Dim cellwidth As Double

        ' F scales unit weight × height into the stress units of the result.
        F = DS.ProjectInfo.ConvG

        BoringIndex = MyB.Nlayers()

        ' Ground level comes from the stage surface, not the boring top. The branches below handle
        ' a ground level that lies above or below EL(1).
        Column_B = Y_Surface(MyN, X, MyST)

        ' A point at or above the ground carries no soil weight, but ponded water and surcharges
        ' below can still add to the result.
        If Y >= Column_B Then 'point is at or above the ground surface
            TotalWeight = 0.0#

        ElseIf BoringIndex = 1 Then 'there is only one layer overlying actual point Y
            ' With one layer, take ground 10, Y 4, water table 7, γt 20, γd 18, F 1 and u 30. The
            ' column weight is 6×20 = 120. Subtracting 3×2 for the dry part gives 114, and
            ' subtracting u gives 84.
            TotalWeight = (Column_B - Y) * MySoils(MyB.Layers(1).SoilTypeIndex).UnitWeightTotal * F

            If ELW < Column_B And Y < ELW Then
                TotalWeight = TotalWeight - ((Column_B - ELW) * (MySoils(MyB.Layers(1).SoilTypeIndex).UnitWeightTotal - MySoils(MyB.Layers(1).SoilTypeIndex).UnitWeightDry) * F)
            End If

            ' When the water table lies below the point, the whole column down to Y counts at dry
            ' weight.
            If ELW < Y Then
                TotalWeight = TotalWeight - ((Column_B - Y) * (MySoils(MyB.Layers(1).SoilTypeIndex).UnitWeightTotal - MySoils(MyB.Layers(1).SoilTypeIndex).UnitWeightDry) * F)
            End If

            TotalWeight = TotalWeight - u

        Else 'more than one layer
            ' These hold the deepest layer whose top is at or above ground level, the deepest
            ' whose top is above Y, and the deepest whose top is above the water table. Each
            ' defaults to layer 1.
            Dim Layer1Above, LayerYabove, Layer3Above As Integer
            Layer1Above = 1
            Layer3Above = 1
            LayerYabove = 1
            ' The loop overwrites on every match, and tops fall with depth, so each variable ends
            ' on the deepest qualifying layer.
            For Layer1 = 1 To BoringIndex
                Column_T = MyB.EL(Layer1)
                'find layer containing Column_B
                If Column_B <= Column_T Then Layer1Above = Layer1

                'find layer containing Y
                If Y < Column_T Then LayerYabove = Layer1

                If ELW < Column_T Then Layer3Above = Layer1
            Next Layer1

            TotalWeight = 0.0#

            'total weight for column below Column_B
            If LayerYabove > 1 Then
                ' Sums the full layers above the layer that holds Y, then adds the part of that
                ' layer down to Y, all at total weight from EL(1). With tops 10 and 6, γt 19 and
                ' 20 and Y = 2, this gives 4×19 + 4×20 = 156.
                For layer2 = 1 To LayerYabove - 1
                    TotalWeight = TotalWeight + ((MyB.EL(layer2) - MyB.EL(layer2 + 1)) * MySoils(MyB.Layers(layer2).SoilTypeIndex).UnitWeightTotal)
                Next

                ''then layer containing Y
                TotalWeight = TotalWeight + ((MyB.EL(LayerYabove) - Y) * MySoils(MyB.Layers(LayerYabove).SoilTypeIndex).UnitWeightTotal)
            Else
                TotalWeight = TotalWeight + ((MyB.EL(LayerYabove) - Y) * MySoils(MyB.Layers(LayerYabove).SoilTypeIndex).UnitWeightTotal)
            End If


            ' Ground above the boring top is filled with layer-1 material over the extra height.
            If Column_B > MyB.EL(1) Then 'ground surface above the top layer
                TotalWeight = TotalWeight + ((Column_B - MyB.EL(1)) * MySoils(MyB.Layers(1).SoilTypeIndex).UnitWeightTotal)
            End If

            'total weight for column above Column_B
            ColumnWeight = 0.0#
            ' Ground below the boring top means the column from EL(1) down to ground level must be
            ' taken away again. It is built the same way as the sum down to Y.
            If Column_B < MyB.EL(1) Then
                'first layer containing Column_B
                If Layer1Above > 1 Then
                    For layer2 = 1 To Layer1Above - 1
                        ColumnWeight = ColumnWeight + ((MyB.EL(layer2) - MyB.EL(layer2 + 1)) * MySoils(MyB.Layers(layer2).SoilTypeIndex).UnitWeightTotal)
                    Next layer2
                    ColumnWeight = ColumnWeight + ((MyB.EL(Layer1Above) - Column_B) * MySoils(MyB.Layers(Layer1Above).SoilTypeIndex).UnitWeightTotal)
                Else
                    ColumnWeight = ColumnWeight + ((MyB.EL(Layer1Above) - Column_B) * MySoils(MyB.Layers(Layer1Above).SoilTypeIndex).UnitWeightTotal)
                End If
                TotalWeight = TotalWeight - ColumnWeight
            End If

            'finally, calculate differences between total weight accounting for gt and the same without the unit weight of water
            ColumnWeight = 0.0#
            ' The water correction applies only when the water table and the point both lie below
            ' ground.
            If ELW < Column_B And Y < Column_B Then
                layer3 = MyB.Nlayers
                For layer2 = 1 To Layer3Above
                    If layer2 < layer3 Then
                        ' The overlap of layer k with the dry band runs from the lower of its top
                        ' and the ground to the highest of its bottom, the water table and Y. With
                        ' layer 1 from 10 to 6, ground 10, water table 7 and Y 2, the width is 10
                        ' − 7 = 3.
                        cellwidth = Math.Min(MyB.EL(layer2), Column_B) - Math.Max(Math.Max(ELW, MyB.EL(layer2 + 1)), Y)
                    Else
                        ' The bottom layer has no lower boundary, so only the water table and Y
                        ' bound the band.
                        cellwidth = Math.Min(MyB.EL(layer2), Column_B) - Math.Max(ELW, Y)
                    End If
                    ' A layer lying wholly below the band gives a negative width. Clamping to 0
                    ' stops it from adding weight back.
                    cellwidth = Math.Max(cellwidth, 0.0#)
                    ColumnWeight = ColumnWeight + (cellwidth * (MySoils(MyB.Layers(layer2).SoilTypeIndex).UnitWeightTotal - MySoils(MyB.Layers(layer2).SoilTypeIndex).UnitWeightDry))
                Next

                'ground surface above the top layer
                If Column_B > MyB.EL(1) Then
                    ColumnWeight = ColumnWeight + ((Column_B - MyB.EL(1)) * (MySoils(MyB.Layers(1).SoilTypeIndex).UnitWeightTotal - MySoils(MyB.Layers(1).SoilTypeIndex).UnitWeightDry))
                End If

            End If
            TotalWeight = TotalWeight - ColumnWeight

            ' Here F is applied once to the whole sum, whereas the single-layer branch applies it
            ' to each term. Both scale the weights the same way.
            TotalWeight = TotalWeight * F - u

        End If

        'add weight of ELW column above Y if ELW is above Y
        If AddWaterAboveY And ELW > Column_B And Y <= Column_B Then
            TotalWeight = TotalWeight + ((ELW - Column_B) * DS.Water.Height * F)
        End If

        If IncludeFieldSurchargesB Then
            If DS.Surcharges IsNot Nothing Then
                'do not include fixed surcharges at this stage because it is too early to instantiate the multiplier for a particular location
                'Only do it in locations where multi is already instantiated, such as with new critical slip charts
                gFieldSurchargesAtX = QfieldSuchargesAtX(MyN, X, DS.Surcharges)
                ' The surcharge pressure is added as returned, without F.
                TotalWeight = TotalWeight + gFieldSurchargesAtX
            End If
        End If
        Return TotalWeight

    End Function

    ''' <summary>
    ''' Sums the pressures of every surface field surcharge that is active in stage MyN and whose
    ''' span covers X. An exception ends the loop and returns the total gathered so far, so a
    ''' missing list gives 0.
    ''' </summary>
    Public Function QfieldSuchargesAtX(ByRef MyN As Integer, ByRef X As Double, ByRef S As List(Of SurchargeCalculations.Surcharge)) As Double

        Dim I As Integer
        Dim addP As Double
        Dim sumP As Double = 0.0#

        Try

            Dim cnt1 As Integer = S.Count - 1
            For I = 0 To cnt1
                If S(I).Stages(MyN).IsActive Then

                    'for now only surface field surcharges
                    If S(I).IsSurface And S(I).IsFieldSurcharge Then
                        ' The span test includes both ends. The pressure at X comes from
                        ' Find_VALinBetweenX using the end pressures qZ1 and qZ2.
                        If X >= S(I).X1 And X <= S(I).X2 Then
                            addP = Find_VALinBetweenX(X, S(I).X1, S(I).Stages(MyN).qZ1, S(I).X2, S(I).Stages(MyN).qZ2)
                            sumP += addP
                        End If
                    End If
                End If
            Next I
        Catch ex As Exception

        End Try

        Return sumP

    End Function


    ''' <summary>
    ''' Returns the soil properties at (X,Z) through the DesignSection form of SoilAt_XYZ_BASE. In
    ''' custom-line mode it uses an equivalent boring built at X. Afterwards, clays flagged
    ''' UseClaySVEslope can have their cohesion replaced by a depth-dependent strength.
    ''' </summary>
    Public Function SoilAt_XYZ(ByRef MyN As Integer,
                              ByRef X As Double,
                              ByRef Z As Double,
                              ByRef DS As SummaryTableBuilder.DesignSection,
                              ByRef MyB As BoringHelpers.Boring,
                              ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                              ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet,
                              ByRef UseRadians As Boolean,
                              ByRef UseCustomLineMode As Boolean,
                              ByRef UseSlopeCodeB As Boolean,
                              ByRef ForceNailMassParametersB As Boolean,
                              ByRef P3 As CountryLookup.ProjectModel) As EarthPressure.SoilLayer2

        Dim MySoil As EarthPressure.SoilLayer2 = New EarthPressure.SoilLayer2

        If Not UseCustomLineMode Then
            MySoil = SoilAt_XYZ_BASE(MyN, X, Z, DS, MyB, MySoils, tempUserCode, UseRadians, UseSlopeCodeB, ForceNailMassParametersB)
        Else
            Dim My_BX As BoringHelpers.Boring = New BoringHelpers.Boring(False)
            DS.SurfaceLines(0).GenerateEquivalentBoringAtX(MyN, X, DS, My_BX, MySoils, P3)
            MySoil = SoilAt_XYZ_BASE(MyN, X, Z, DS, My_BX, MySoils, tempUserCode, UseRadians, UseSlopeCodeB, ForceNailMassParametersB)
        End If

        ' When the stage's UndrainedAnalysis is not 3, the cohesion from the base call is
        ' overwritten with the value from DS.SoilSuAt_XYZ.
        If MySoil.SoilType = 1 And MySoil.UseClaySVEslope Then
            If Not DS.Stages(MyN).UndrainedAnalysis = 3 Then 'not effective stress
                MySoil.Cohesion = DS.SoilSuAt_XYZ(MyN, X, Z, DS.Stages(MyN), MyB, MySoils, tempUserCode, True, UseSlopeCodeB, MySoil, DS)
                'possibly need to adjust with depth if there are Su profiles defined
                If DS.SuProfileTags.Count > 0 Then
                    ' Su profiles are applied only when Z falls in a positive layer index and the
                    ' soil counts as undrained for this stage's analysis mode.
                    Dim tempLindex As Integer = LayerIndexAtEL(MyB, Z)
                    If tempLindex > 0 And MySoil.IsUndrainedState(DS.Stages(MyN).UndrainedAnalysis) Then
                        AdjustForSoilSuProfiles(MySoil, MyB.Layers(tempLindex).SoilTypeIndex, MyN, MyB, DS, Z, CountryLookup.Project3D.SuProfiles)
                    End If
                End If
            End If
        End If

        Return MySoil

    End Function
    ''' <summary>
    ''' Works like the DesignSection overload, but takes explicit stage settings and calls the base
    ''' form that receives DS.SuProfileTags.
    ''' </summary>
    Public Function SoilAt_XYZ(ByVal MyN As Integer,
                              ByVal X As Double,
                              ByVal Z As Double,
                              ByRef MyST As StageListHelpers.StageSettings,
                              ByRef MyB As BoringHelpers.Boring,
                              ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                              ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet,
                              ByRef UseRadians As Boolean,
                              ByRef DS As SummaryTableBuilder.DesignSection,
                              ByRef UseCustomLineMode As Boolean,
                              ByRef UseSlopeCodeB As Boolean,
                              ByRef ForceNailMassParametersB As Boolean,
                              ByRef P3 As CountryLookup.ProjectModel) As EarthPressure.SoilLayer2

        Dim MySoil As EarthPressure.SoilLayer2 = New EarthPressure.SoilLayer2

        If Not UseCustomLineMode Then
            MySoil = SoilAt_XYZ_BASE(MyN, X, Z, MyST, MyB, MySoils, tempUserCode, UseRadians, UseSlopeCodeB, DS.SuProfileTags)
        Else
            Dim My_BX As BoringHelpers.Boring = New BoringHelpers.Boring(False)
            DS.SurfaceLines(0).GenerateEquivalentBoringAtX(MyN, X, DS, My_BX, MySoils, P3)
            MySoil = SoilAt_XYZ_BASE(MyN, X, Z, MyST, My_BX, MySoils, tempUserCode, UseRadians, UseSlopeCodeB, DS.SuProfileTags)
        End If

        If MySoil.SoilType = 1 And MySoil.UseClaySVEslope Then
            If Not DS.Stages(MyN).UndrainedAnalysis = 3 Then 'not effective stress
                MySoil.Cohesion = DS.SoilSuAt_XYZ(MyN, X, Z, DS.Stages(MyN), MyB, MySoils, tempUserCode, True, UseSlopeCodeB, MySoil, DS)
                'possibly need to adjust with depth if there are Su profiles defined
                If DS.SuProfileTags.Count > 0 Then
                    Dim tempLindex As Integer = LayerIndexAtEL(MyB, Z)
                    If tempLindex > 0 And MySoil.IsUndrainedState(DS.Stages(MyN).UndrainedAnalysis) Then
                        AdjustForSoilSuProfiles(MySoil, MyB.Layers(tempLindex).SoilTypeIndex, MyN, MyB, DS, Z, CountryLookup.Project3D.SuProfiles)
                    End If
                End If
            End If
        End If

        Return MySoil

    End Function

    Public Function SoilAt_XYZ(ByRef MyN As Integer,
                              ByRef X As Double,
                              ByRef Z As Double,
                              ByRef MyST As StageListHelpers.StageSettings,
                              ByRef MyB As BoringHelpers.Boring,
                              ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                              ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet,
                              ByRef UseRadians As Boolean,
                              ByRef DS As SummaryTableBuilder.DesignSection,
                              ByRef UseCustomLineMode As Boolean,
                              ByRef UseSlopeCodeB As Boolean,
                              ByRef ForceNailMassParametersB As Boolean) As EarthPressure.SoilLayer2

        ' Forwards with the stage settings for MyN and MOD_3D_Project.Project3D as the project
        ' model.
        Return SoilAt_XYZ(MyN, X, Z, DS.Stages(MyN), MyB, MySoils, tempUserCode, UseRadians, DS, UseCustomLineMode, UseSlopeCodeB, ForceNailMassParametersB, MOD_3D_Project.Project3D)

    End Function

    ''' <summary>
    ''' Returns the soil id from soilIDAt_XYZ_BASE. The start value of −1 is replaced by whichever
    ''' base call runs.
    ''' </summary>
    Public Function soilIDAt_XYZ(ByVal MyN As Integer,
                              ByVal X As Double,
                              ByVal Z As Double,
                              ByRef MyST As StageListHelpers.StageSettings,
                              ByRef MyB As BoringHelpers.Boring,
                              ByRef DS As SummaryTableBuilder.DesignSection,
                              ByRef UseCustomLineMode As Boolean) As Integer

        Dim tempID As Integer = -1
        If Not UseCustomLineMode Then
            tempID = soilIDAt_XYZ_BASE(MyN, X, Z, MyST, MyB)
        Else
            Dim My_BX As BoringHelpers.Boring = New BoringHelpers.Boring(False)
            DS.SurfaceLines(0).GenerateEquivalentBoringAtX(MyN, X, DS, My_BX, CountryLookup.Project3D.Sleeves, CountryLookup.Project3D)
            tempID = soilIDAt_XYZ_BASE(MyN, X, Z, MyST, My_BX)
        End If
        Return tempID

    End Function

    ''' <summary>
    ''' Shortcut that takes the stage and the custom-line flag from the design section itself.
    ''' </summary>
    Public Function LayerAt_XYZ_Simple(ByVal MyN As Integer,
                                       ByVal X As Double,
                                       ByVal Z As Double,
                                       ByRef MyB As BoringHelpers.Boring,
                                       ByRef DS As SummaryTableBuilder.DesignSection) As Integer

        Return LayerAt_XYZ(MyN, X, Z, DS.Stages(MyN), MyB, DS, DS.UseCustomLineMode)

    End Function

    ''' <summary>
    ''' Returns the layer index at (X,Z) from LayerAt_XYZ_BASE. In custom-line mode the boring is
    ''' generated at X first.
    ''' </summary>
    Public Function LayerAt_XYZ(ByVal MyN As Integer,
                                  ByVal X As Double,
                                  ByVal Z As Double,
                                  ByRef MyST As StageListHelpers.StageSettings,
                                  ByRef MyB As BoringHelpers.Boring,
                                  ByRef DS As SummaryTableBuilder.DesignSection,
                                  ByRef UseCustomLineMode As Boolean) As Integer

        Dim tempLayerIndex As Integer = -1
        If Not UseCustomLineMode Then
            tempLayerIndex = LayerAt_XYZ_BASE(MyN, X, Z, MyST, MyB)
        Else
            Dim My_BX As BoringHelpers.Boring = New BoringHelpers.Boring(False)
            DS.SurfaceLines(0).GenerateEquivalentBoringAtX(MyN, X, DS, My_BX, CountryLookup.Project3D.Sleeves, CountryLookup.Project3D)
            tempLayerIndex = LayerAt_XYZ_BASE(MyN, X, Z, MyST, My_BX)
        End If
        Return tempLayerIndex

    End Function

    ''' <summary>
    ''' Returns the OCR of the layer at (X,Z), or 1 when no layer index at or above 0 is found.
    ''' </summary>
    Public Function LayerOCR_At_XYZ(ByVal MyN As Integer,
                                  ByVal X As Double,
                                  ByVal Z As Double,
                                  ByRef MyST As StageListHelpers.StageSettings,
                                  ByRef MyB As BoringHelpers.Boring,
                                  ByRef DS As SummaryTableBuilder.DesignSection,
                                  ByRef UseCustomLineMode As Boolean) As Integer

        Dim tempOCR As Double = 1.0#
        Dim tempLayerIndex As Integer = -1
        If Not UseCustomLineMode Then
            tempLayerIndex = LayerAt_XYZ_BASE(MyN, X, Z, MyST, MyB)
            If tempLayerIndex >= 0 Then tempOCR = MyB.OCR(tempLayerIndex)
        Else
            Dim My_BX As BoringHelpers.Boring = New BoringHelpers.Boring(False)
            DS.SurfaceLines(0).GenerateEquivalentBoringAtX(MyN, X, DS, My_BX, CountryLookup.Project3D.Sleeves, CountryLookup.Project3D)
            tempLayerIndex = LayerAt_XYZ_BASE(MyN, X, Z, MyST, My_BX)
            If tempLayerIndex >= 0 Then tempOCR = My_BX.OCR(tempLayerIndex)
        End If
        ' CInt rounds the OCR to a whole number with halves going to even, so 2.5 gives 2 and 1.6
        ' gives 2.
        Return CInt(tempOCR)

    End Function

    ''' <summary>
    ''' Finds the layer holding Z and clones its soil. It sets cohesion and friction for the stage's
    ''' drained or undrained mode, then may divide strengths by partial factors. Angles are
    ''' converted to radians only at the end.
    ''' </summary>
    Public Function SoilAt_XYZ_BASE(ByRef MyN As Integer,
                              ByRef X As Double,
                              ByRef Z As Double,
                              ByRef DS As SummaryTableBuilder.DesignSection,
                              ByRef MyB As BoringHelpers.Boring,
                              ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                              ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet,
                              ByRef UseRadians As Boolean,
                                ByRef UseSlopeSearchCode As Boolean,
                                 ByRef UseSoilNailMassB As Boolean) As EarthPressure.SoilLayer2
        'note that in this routine I use local MyN, as FORMATION.N changes when the slips are reversed

        Dim tempSoil As EarthPressure.SoilLayer2 = New EarthPressure.SoilLayer2
        ' These zeroed properties are what a point above ground level receives.
        tempSoil.Cohesion = 0.0#
        tempSoil.FrictionAngle = 0.0#
        tempSoil.UnitWeightDry = 0.0#
        tempSoil.UnitWeightTotal = 0.0#

        Dim BoringIndex, ff, Layer1 As Integer
        Dim MyY_Surf As Double
        tempSoil.Cohesion = 0.0

        Dim tempCu As Double

        Dim UndrainedSoil As Boolean = False

        ' Ground level here comes from the stage surface in DS, not from the boring.
        MyY_Surf = Y_SurfaceGeneral(MyN, X, DS)

        ' A point exactly at ground level still receives the soil below it.
        If Z > MyY_Surf Then Return tempSoil

        ' ff ends on the deepest layer whose top is above Z. Points above EL(1) default to layer
        ' 1.
        ff = 1
        BoringIndex = MyB.Nlayers()
        For Layer1 = 1 To BoringIndex
            If Z < MyB.EL(Layer1) Then ff = Layer1
        Next Layer1

        ' Cloning means the changes below never touch the shared soil list.
        tempSoil = MySoils(MyB.Layers(ff).SoilTypeIndex).Clone(False)

        If MySoils(MyB.Layers(ff).SoilTypeIndex).SoilType = 1 Then
            'means clays are present
            Select Case DS.Stages(MyN).UndrainedAnalysis
                ' Mode 0 keeps the drained cohesion and friction angle.
                Case 0
                    tempSoil.Cohesion = MySoils(MyB.Layers(ff).SoilTypeIndex).Cohesion
                    tempSoil.FrictionAngle = MySoils(MyB.Layers(ff).SoilTypeIndex).FrictionAngle
                ' Mode 1 treats every clay as undrained, with no friction and cohesion equal to
                ' Su.
                Case 1
                    tempSoil.FrictionAngle = 0.0
                    tempSoil.Cohesion = MySoils(MyB.Layers(ff).SoilTypeIndex).UndrainedShearStrength
                    UndrainedSoil = True
                ' Mode 2 switches only soils flagged IsUndrained to Su. Other clays keep their
                ' drained values.
                Case 2
                    If MySoils(MyB.Layers(ff).SoilTypeIndex).IsUndrained Then
                        'setting su to zero and phi to 0.0 should cause mixed cells to have only phi properties
                        tempSoil.FrictionAngle = 0.0
                        tempSoil.Cohesion = MySoils(MyB.Layers(ff).SoilTypeIndex).UndrainedShearStrength
                        UndrainedSoil = True
                    Else
                        ' tempfr & tempc remain as they are
                    End If
                ' Mode 3 pairs FRu with Su and does not set the undrained flag, so the Su profile
                ' step below skips it.
                Case 3
                    tempSoil.FrictionAngle = MySoils(MyB.Layers(ff).SoilTypeIndex).FRu
                    tempSoil.Cohesion = MySoils(MyB.Layers(ff).SoilTypeIndex).UndrainedShearStrength
            End Select

            ' Su profiles adjust only soils set undrained by mode 1 or mode 2.
            If DS.SuProfileTags.Count > 0 Then
                If UndrainedSoil Then
                    AdjustForSoilSuProfiles(tempSoil, MyB.Layers(ff).SoilTypeIndex, MyN, MyB, DS, Z, CountryLookup.Project3D.SuProfiles)
                End If
            End If

        End If

        Dim F_Fr, F_c As Double
        Dim F_Su As Double
        Dim F_PL As Double

        ' The factored path applies only when a single code is in use. It is entered either when
        ' the slope-search code is requested, or when the soil takes part in variation and the
        ' stage enables its soil code.
        If (Not DS.Stages(0).UseMultipleCodes AndAlso UseSlopeSearchCode) OrElse (tempSoil.UseInVariation And DS.Stages(MyN).SoilCode_Use And Not DS.Stages(0).UseMultipleCodes) Then
            ' Each factor starts at 1 and is then read from the stage's code column and case. The
            ' nail-mass variants replace friction, cohesion and Su, while F_PL always uses the
            ' standard value.
            If DS.Stages(0).UseMultipleCodes OrElse Not UseSlopeSearchCode Then
                F_Fr = 1.0#
                F_c = 1.0#
                F_PL = 1.0#
                F_Su = 1.0#
                tempCu = 1.0#

                If Not UseSoilNailMassB Then
                    F_Fr = SoilCodeDefaults.Columns(DS.Stages(MyN).SoilCode_Index).Cases(DS.Stages(MyN).SoilCode_Case).F_Fr
                    F_c = SoilCodeDefaults.Columns(DS.Stages(MyN).SoilCode_Index).Cases(DS.Stages(MyN).SoilCode_Case).F_C
                    F_Su = SoilCodeDefaults.Columns(DS.Stages(MyN).SoilCode_Index).Cases(DS.Stages(MyN).SoilCode_Case).F_Su
                    F_PL = SoilCodeDefaults.Columns(DS.Stages(MyN).SoilCode_Index).Cases(DS.Stages(MyN).SoilCode_Case).F_PL
                Else
                    F_Fr = SoilCodeDefaults.Columns(DS.Stages(MyN).SoilCode_Index).Cases(DS.Stages(MyN).SoilCode_Case).F_FrNailM
                    F_c = SoilCodeDefaults.Columns(DS.Stages(MyN).SoilCode_Index).Cases(DS.Stages(MyN).SoilCode_Case).F_CnailM
                    F_Su = SoilCodeDefaults.Columns(DS.Stages(MyN).SoilCode_Index).Cases(DS.Stages(MyN).SoilCode_Case).F_SuNailM
                    F_PL = SoilCodeDefaults.Columns(DS.Stages(MyN).SoilCode_Index).Cases(DS.Stages(MyN).SoilCode_Case).F_PL
                End If
            End If

            ' For clays, the cohesion divisor follows stage 0's mode: F_c when drained, F_Su when
            ' undrained. In mode 2 with a drained soil, or in mode 3, the divisor stays 1 and
            ' cohesion is not reduced.
            If MySoils(MyB.Layers(ff).SoilTypeIndex).SoilType = 1 Then
                'means clays are present
                Select Case DS.Stages(0).UndrainedAnalysis
                    Case 0
                        tempCu = F_c
                    Case 1
                        tempCu = F_Su
                    Case 2
                        If MySoils(MyB.Layers(ff).SoilTypeIndex).IsUndrained Then
                            'setting su to zero and phi to 0.0 should cause mixed cells to have only phi properties
                            tempCu = F_Su
                        End If
                End Select
                ' Angles are factored on their tangent. For 30° with F_Fr 1.25, tan 30° = 0.577
                ' becomes 0.462, which gives 24.8°.
                tempSoil.ConstantVolumeFrictionAngle = Math.Atan(Math.Tan(tempSoil.ConstantVolumeFrictionAngle * Math.PI / 180.0#) / F_Fr) * 180.0# / Math.PI
                tempSoil.FRpeak = Math.Atan(Math.Tan(tempSoil.FRpeak * Math.PI / 180.0#) / F_Fr) * 180.0# / Math.PI
            Else
                'is a rock or structural
                tempCu = F_c
                ' For non-clay materials, both derived angles are rebuilt from the factored main
                ' friction angle, which replaces their own values.
                tempSoil.ConstantVolumeFrictionAngle = Math.Atan(Math.Tan(tempSoil.FrictionAngle * Math.PI / 180.0#) / F_Fr) * 180.0# / Math.PI
                tempSoil.FRpeak = Math.Atan(Math.Tan(tempSoil.FrictionAngle * Math.PI / 180.0#) / F_Fr) * 180.0# / Math.PI
            End If

            ' The main angle is factored last, so the non-clay lines above still read its
            ' unfactored value. A cohesion of 20 with a divisor of 1.4 becomes 14.3.
            tempSoil.FrictionAngle = Math.Atan(Math.Tan(tempSoil.FrictionAngle * Math.PI / 180.0#) / F_Fr) * 180.0# / Math.PI
            tempSoil.Cohesion = tempSoil.Cohesion / tempCu

            'adhesion can be reduced in the same manner as friction
            tempSoil.PL = tempSoil.PL / F_PL

        Else
            ' With multiple codes active, only soils used in variation are factored, and the
            ' factors come from the first case of the user code. F_PL stays 1 here and PL is not
            ' reduced.
            If tempSoil.UseInVariation And DS.Stages(0).UseMultipleCodes Then
                F_Fr = 1.0#
                F_c = 1.0#
                F_PL = 1.0#
                F_Su = 1.0#
                tempCu = 1.0#

                If Not UseSoilNailMassB Then
                    F_Fr = tempUserCode.Cases(0).F_Fr
                    F_c = tempUserCode.Cases(0).F_C
                    F_Su = tempUserCode.Cases(0).F_Su
                Else
                    F_Fr = tempUserCode.Cases(0).F_FrNailM
                    F_c = tempUserCode.Cases(0).F_CnailM
                    F_Su = tempUserCode.Cases(0).F_SuNailM
                End If

                If MySoils(MyB.Layers(ff).SoilTypeIndex).SoilType = 1 Then
                    'means clays are present
                    Select Case DS.Stages(0).UndrainedAnalysis
                        Case 0
                            tempCu = F_c
                        Case 1
                            tempCu = F_Su
                        Case 2
                            If MySoils(MyB.Layers(ff).SoilTypeIndex).IsUndrained Then
                                'setting su to zero and phi to 0.0 should cause mixed cells to have only phi properties
                                tempCu = F_Su
                            End If
                    End Select
                    tempSoil.ConstantVolumeFrictionAngle = Math.Atan(Math.Tan(tempSoil.ConstantVolumeFrictionAngle * Math.PI / 180.0#) / F_Fr) * 180.0# / Math.PI
                    tempSoil.FRpeak = Math.Atan(Math.Tan(tempSoil.FRpeak * Math.PI / 180.0#) / F_Fr) * 180.0# / Math.PI
                Else
                    'is a rock or structural
                    tempCu = F_c
                    tempSoil.ConstantVolumeFrictionAngle = Math.Atan(Math.Tan(tempSoil.FrictionAngle * Math.PI / 180.0#) / F_Fr) * 180.0# / Math.PI
                    tempSoil.FRpeak = Math.Atan(Math.Tan(tempSoil.FrictionAngle * Math.PI / 180.0#) / F_Fr) * 180.0# / Math.PI
                End If

                tempSoil.FrictionAngle = Math.Atan(Math.Tan(tempSoil.FrictionAngle * Math.PI / 180.0#) / F_Fr) * 180.0# / Math.PI
                tempSoil.Cohesion = tempSoil.Cohesion / tempCu

            End If
        End If

        ' The conversion to radians comes after all factoring, because the tangent steps work in
        ' degrees.
        If UseRadians Then
            tempSoil.FrictionAngle = tempSoil.FrictionAngle * (Math.PI / 180.0#)
            tempSoil.ConstantVolumeFrictionAngle = tempSoil.ConstantVolumeFrictionAngle * (Math.PI / 180.0#)
            tempSoil.FRpeak = tempSoil.FRpeak * (Math.PI / 180.0#)
        End If

        Return tempSoil

    End Function


End Module
