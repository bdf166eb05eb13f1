''' <summary>
''' Represents one depth interval of a layered ground profile. The input routines and the
''' resistance, deflection and recorder methods are empty overridable hooks here, so the numeric
''' work depends on a derived class supplying UltimateResistance. Rult integrates that resistance
''' over a depth range in equal slices. Both newtonRapshon overloads call Rult repeatedly to find
''' the end depth at which the integrated resistance reaches a target. BottomStress reads only the
''' shared fields, so StartDepth, EndDepth, the unit weights, UnderWater and stressZ must be set
''' before it is called.
''' </summary>
Public Class Layer
    ''' <summary>
    ''' Does nothing in the base; its parameters are untyped, so callers' values arrive as Object
    ''' with no conversion or check here.
    ''' </summary>
    Public Overridable Sub inputSandAPI(ByVal gw,
                                        ByVal startingDepth,
                                        ByVal endingDepth,
                                        ByVal angle,
                                        ByVal Vstress,
                                        ByVal specificWeight, ByVal cyclic, Optional Ksub = 0)

    End Sub
    Public SurfaceDepth As Single
    ''' <summary>
    ''' Chooses which unit weight BottomStress multiplies by the layer thickness.
    ''' </summary>
    Public UnderWater As Boolean
    Public StartDepth As Single
    ''' <summary>
    ''' EndDepth minus StartDepth is the thickness that BottomStress multiplies by a unit weight.
    ''' </summary>
    Public EndDepth As Single
    Public GeostaticZ As Double
    Public SoilUnitWeight As Single
    Public WaterUnitWeight As Single
    ''' <summary>
    ''' BottomStress starts from this value and subtracts the layer's weight from it.
    ''' </summary>
    Public stressZ As Single
    Public Overridable Sub inputClayMatlock(ByVal gw,
                                            ByVal startingDepth,
                                            ByVal endingDepth,
                                            ByVal cu,
                                            ByVal Vstress,
                                            ByVal specificWeight,
                                            ByVal J,
                                            ByVal e50, ByVal cyclic)

    End Sub
    Public Overridable Sub inputSandReese(ByVal gw,
                                          ByVal startingDepth,
                                          ByVal endingDepth,
                                          ByVal angle,
                                          ByVal Vstress,
                                          ByVal specificWeight, ByVal cyclic, Optional K = 0)

    End Sub
    Public Overridable Sub inputSiltReese(ByVal gw,
                                          ByVal startingDepth,
                                          ByVal endingDepth,
                                          ByVal angle,
                                          ByVal Cu,
                                          ByVal Vstress,
                                          ByVal specificWeight, ByVal cyclic, Optional K = 0)

    End Sub
    Public Overridable Sub inputweakRockReese(ByVal gw,
                                              ByVal startingDepth,
                                              ByVal endingDepth,
                                              ByVal qu,
                                              ByVal Vstress,
                                              ByVal specificWeight,
                                              ByVal E,
                                              ByVal RQD, ByVal krm)

    End Sub
    Public Overridable Sub inputStiffClayW(ByVal gw,
                                           ByVal startingDepth,
                                           ByVal endingDepth,
                                           ByVal cu,
                                           ByVal Vstress,
                                           ByVal specificWeight,
                                           ByVal e50, ByVal cyclic)

    End Sub

    Public Overridable Sub inputStiffClayNW(ByVal gw,
                                            ByVal startingDepth,
                                            ByVal endingDepth,
                                            ByVal cu,
                                            ByVal Vstress,
                                            ByVal specificWeight,
                                            ByVal J,
                                            ByVal e50, ByVal cyclic, Optional N = 1)

    End Sub
    ''' <summary>
    ''' The base version returns an unset Object; Rult and both newtonRapshon overloads call this
    ''' polymorphically, so their results rest on an override.
    ''' </summary>
    Public Overridable Function UltimateResistance(z, D, theta)
        Dim sw
        Return sw
    End Function
    ''' <summary>
    ''' z is ByRef, so an override may change the caller's depth variable.
    ''' </summary>
    Public Overridable Function DeflectionAtHalfStrength(ByRef z, D)
        Dim sw
        Return sw
    End Function
    ''' <summary>
    ''' Subtracts thickness times unit weight from stressZ. When submerged, the weight is the larger
    ''' of SoilUnitWeight - WaterUnitWeight and WaterUnitWeight, so it never falls below
    ''' WaterUnitWeight. With stressZ 100, thickness 2, soil 18 and water 10, the submerged result
    ''' is 100 - 2*max(8,10) = 80 and the dry result is 100 - 2*18 = 64.
    ''' </summary>
    Public Function BottomStress()
        If UnderWater = True Then
            Return (stressZ - (EndDepth - StartDepth) * Math.Max(SoilUnitWeight - WaterUnitWeight, WaterUnitWeight))
        Else
            Return (stressZ - (EndDepth - StartDepth) * SoilUnitWeight)
        End If
    End Function
    Public Overridable Sub MaterialRecorder(ByVal materialId, ByRef z, ByVal D, ByVal L, ByVal a, Optional Pmult = 1, Optional Umult = 1)
    End Sub
    ''' <summary>
    ''' Both arrays and zz are ByRef, so an override can replace or fill the caller's storage.
    ''' </summary>
    Public Overridable Sub MaterialRecorderDeepFEM(ByRef Pfem(), ByRef Ufem(), ByVal materialId, ByRef zz, ByVal D, ByVal L, ByVal a, Optional Pmult = 1, Optional Umult = 1)
    End Sub
    ''' <summary>
    ''' Splits zinit to zfinal into stp equal slices and, starting from a resource constant,
    ''' accumulates a term built from UltimateResistance at both ends of each slice; a larger stp
    ''' means more slices and more resistance calls.
    ''' </summary>
    Public Function Rult(ByVal zinit As Double, ByVal zfinal As Double, ByVal D As Double, ByVal theta As Double, Optional ByVal stp As Single = 40) As Object
        Dim result As Double = BinaryResources.GetDouble(8)
        Dim Pp(CInt(stp - BinaryResources.GetFloat(0)) + BinaryResources.GetInt(0) - 1) As Double
        Dim z(CInt(stp - BinaryResources.GetFloat(0)) + BinaryResources.GetInt(0) - 1) As Double
        Dim step_counter As Single = stp - BinaryResources.GetFloat(0)
        For i As Single = BinaryResources.GetFloat(20) To step_counter Step BinaryResources.GetFloat(0)
            ' Slice edges are fractions of the range: with zinit 0, zfinal 10 and stp 40, i = 4
            ' gives zo = 10*4/40 = 1.0.
            Dim zo As Double = zinit + (zfinal - zinit) * i / stp
            Dim zf As Double = zinit + (zfinal - zinit) * (i + BinaryResources.GetFloat(0)) / stp

            UltimateResistance(zo, D, theta)
            ' Each slice adds the sum of its two end resistances times its thickness, divided by a
            ' resource constant.
            result += (UltimateResistance(zf, D, theta) + UltimateResistance(zo, D, theta)) * (zf - zo) / BinaryResources.GetInt(3)
            Pp(i) = zf
            z(i) = result


        Next
        Return result
    End Function
    ''' <summary>
    ''' Newton iteration on Rult(zin, z) - Ru: starting at zf, it moves the end depth until the
    ''' integrated resistance from zin matches Ru, and it returns the last depth even when the
    ''' iteration cap stops it first.
    ''' </summary>
    Public Function newtonRapshon(ByVal zin As Double, ByVal zf As Double, Ru As Double, D As Double) As Object
        Dim exf As Double = zf
        Dim fz As Double = Rult(zin, exf, D, BinaryResources.GetDouble(8), BinaryResources.GetFloat(16))
        Dim zik As Double = Rult(zin, exf, D, BinaryResources.GetDouble(8), BinaryResources.GetFloat(16)) - Ru
        Dim afz As Double
        Dim i As Integer = BinaryResources.GetInt(1)

        ' The tolerance or the iteration counter ends this loop.
        While Math.Abs(zik) > BinaryResources.GetDouble(240) And i < BinaryResources.GetInt(45)
            ' The slope of the integral with respect to its end depth is the resistance at that
            ' depth, so UltimateResistance serves as the derivative without a second integration.
            afz = UltimateResistance(exf, D, BinaryResources.GetInt(1))
            ' A zero resistance makes this step infinite instead of throwing, because Double
            ' division does not raise; if zik becomes NaN, the loop test is false and iteration
            ' ends.
            exf -= (zik) / afz
            zik = Rult(zin, exf, D, BinaryResources.GetDouble(8), BinaryResources.GetFloat(16)) - Ru
            i += BinaryResources.GetInt(0)
        End While
        Return exf
    End Function
    ''' <summary>
    ''' Runs the same iteration with the start depth fixed to the resource value that is also passed
    ''' as theta, for callers that give only the end depth.
    ''' </summary>
    Public Function newtonRapshon(ByVal zf As Double, Ru As Double, D As Double) As Object
        Dim exf As Double = zf
        Dim fz As Double = Rult(BinaryResources.GetDouble(8), exf, D, BinaryResources.GetDouble(8), BinaryResources.GetFloat(16))
        Dim zik As Double = Rult(BinaryResources.GetDouble(8), exf, D, BinaryResources.GetDouble(8), BinaryResources.GetFloat(16)) - Ru
        Dim afz As Double
        Dim i As Integer = BinaryResources.GetInt(1)
        While Math.Abs(zik) > BinaryResources.GetDouble(240) And i < BinaryResources.GetInt(45)
            afz = UltimateResistance(exf, D, BinaryResources.GetInt(1))
            exf -= (zik) / afz
            zik = Rult(BinaryResources.GetDouble(8), exf, D, BinaryResources.GetDouble(8), BinaryResources.GetFloat(16)) - Ru
            i += BinaryResources.GetInt(0)
        End While

        Return exf
    End Function

End Class
