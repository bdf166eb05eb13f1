' Converts ground-investigation data into analysis inputs: it maps geology main codes to integer
' soil types and back, expands secondary-code abbreviations into readable names, turns free-text
' soil descriptions into soil layer parameters, builds pore-pressure profiles from piezometric
' readings, and loads SPT records into a project model. The soil adjustment routine is a chain of
' independent If blocks run in source order, so each later block that matches overwrites fields an
' earlier one set. The final sand block can change the type and stiffness of a layer already set
' as clay or gravel.
Imports DeepExCore
Imports HelixPile.ModMain
Imports HelixPile.MODenums


Partial Module MOD_ImportDingo
Partial Public Class DingoImporter

    ''' <summary>
    ''' Matching is exact and case-sensitive. Several codes share a value: TOP and MGR both give 15,
    ''' and HEAD and HEHI both give 49. RTD, ALV, ITDU and UEXG give 0, the same as an unrecognised
    ''' code or Nothing.
    ''' </summary>
    Public Shared Function GetGeologyKnownSoil(mainCode As String) As Integer

        Select Case mainCode
            Case "TOP" : Return 15
            Case "MGR" : Return 15
            Case "HEAD" : Return 49
            Case "TRD" : Return 45
            Case "RTD" : Return 0
            Case "ALV" : Return 0
            Case "ITDU" : Return 0
            Case "BOC" : Return 35
            Case "SUPD" : Return 15
            Case "LTILL" : Return 20
            Case "TILL" : Return 14
            Case "GLT" : Return 21
            Case "WHCK" : Return 22
            Case "CRAG" : Return 23
            Case "HOM" : Return 24
            Case "LC" : Return 8
            Case "MMG" : Return 25
            Case "UEXG" : Return 0
            Case "TAB" : Return 19
            Case "LMBE" : Return 32
            Case "LMBE_WRB" : Return 29
            Case "LMBE_UPR" : Return 30
            Case "LMBE_C" : Return 31
            Case "ULGS" : Return 33
            Case "COLV" : Return 34
            Case "HEHI" : Return 49
            Case "OXC" : Return 36
            Case "LGS" : Return 37
            Case "AMC" : Return 38
            Case "COD" : Return 39
            Case "TPGR" : Return 40
            Case "KC" : Return 41
            Case "TFD" : Return 42
            Case "BA" : Return 43
            Case "EN" : Return 44
            Case "HEHI_OSB" : Return 53
            Case "HEHI_FIS" : Return 50
            Case "HEHI_NLT" : Return 52
            Case "HEHI_CLF" : Return 51
        End Select

        ' A return of 0 cannot be told apart from the codes that map to 0 on purpose.
        Return 0

    End Function

    ''' <summary>
    ''' This is not a full inverse of GetGeologyKnownSoil. For example, "HEHI" gives 49 but 49 gives
    ''' back "HEAD". 15 always gives "TOP", never "MGR". 0 always gives "RTD", even when it came
    ''' from ALV, ITDU, UEXG or an unknown code.
    ''' </summary>
    Public Shared Function GetMainCodeFromKnownSoil(soilType As Integer) As String
        Select Case soilType
            Case 15 : Return "TOP"
            Case 49 : Return "HEAD"
            Case 45 : Return "TRD"
            Case 0 : Return "RTD"
            Case 35 : Return "BOC"
            Case 20 : Return "LTILL"
            Case 14 : Return "TILL"
            Case 21 : Return "GLT"
            Case 22 : Return "WHCK"
            Case 23 : Return "CRAG"
            Case 24 : Return "HOM"
            Case 8 : Return "LC"
            Case 25 : Return "MMG"
            Case 19 : Return "TAB"
            Case 32 : Return "LMBE"
            Case 29 : Return "LMBE_WRB"
            Case 30 : Return "LMBE_UPR"
            Case 31 : Return "LMBE_C"
            Case 33 : Return "ULGS"
            Case 34 : Return "COLV"
            Case 36 : Return "OXC"
            Case 37 : Return "LGS"
            Case 38 : Return "AMC"
            Case 39 : Return "COD"
            Case 40 : Return "TPGR"
            Case 41 : Return "KC"
            Case 42 : Return "TFD"
            Case 43 : Return "BA"
            Case 44 : Return "EN"
            Case 53 : Return "HEHI_OSB"
            Case 50 : Return "HEHI_FIS"
            Case 52 : Return "HEHI_NLT"
            Case 51 : Return "HEHI_CLF"
        End Select
        ' Any type missing from the list, such as 1 or 2, comes back as "UNK".
        Return "UNK"
    End Function


    ''' <summary>
    ''' The input is upper-cased before matching, so "_w" and "_W" both give "Weathered". "G" is
    ''' accepted with or without the leading underscore. Any other suffix gives an empty string.
    ''' </summary>
    Public Function GetGeologySecondaryCode(v As String) As String
        Select Case v.ToUpper
            Case "_W" : Return "Weathered"
            Case "_C" : Return "Cohesive"
            Case "_G", "G" : Return "Granular"
            Case "_P" : Return "Peat"
            Case "_R" : Return "Reworked"
            Case "_OSB" : Return "Osbourne beds"
            Case "_FIS" : Return "Fishbourne beds"
            Case "_NLT" : Return "Nettlestone member"
            Case "_CLF" : Return "Cliff end member"
            Case "_UPR" : Return "Upnor formation"
            Case "_WRB" : Return "Woolwich and reading beds"
        End Select

        Return ""

    End Function


    ''' <summary>
    ''' Fields are changed on the caller's layer in place. Because secondaryCode is ByRef, the
    ''' trailing-dot trim below also changes the caller's string. The optional arguments supply the
    ''' defaults for the clay, sand and gravel blocks; the fixed-value blocks ignore them.
    ''' </summary>
    Public Shared Sub AdjustSoilForSecondaryCode(ByRef s As EarthPressure.SoilLayer2, ByRef secondaryCode As String, Optional FRsand As Double = 32, Optional FRclay As Double = 26, Optional FRsiltyClay As Double = 22, Optional FRgravel As Double = 40, Optional Su As Double = 40, Optional SuSiltyClay As Double = 35, Optional Esand As Double = 30000, Optional Eclay As Double = 20000, Optional Egravel As Double = 60000)

        ' When no description is given, the layer is left exactly as it came in.
        If secondaryCode Is Nothing Then Exit Sub

        ' TrimEnd removes every trailing dot, so "stiff clay.." becomes "stiff clay".
        If secondaryCode.EndsWith(".") Then secondaryCode = secondaryCode.TrimEnd(Chr(46))

        ' A code made only of dots trims to empty and also leaves the layer untouched.
        If secondaryCode = "" Then Exit Sub

        'Soil peroperties for Initial Analysis (Apply Parameters in order to overwrite codes)

        If secondaryCode.Contains("CLAY") Or secondaryCode.ToLower.StartsWith("clay") Or secondaryCode.ToLower.EndsWith("clay") Or secondaryCode.ToLower.EndsWith("clay.") Or
            secondaryCode.ToLower.Contains("stiff clay") Or secondaryCode.ToLower.Contains("firm clay") Then
            'Cohesive soil undrained with Pa and Y and FR...
            s.SoilType = 1
            ' Generic clay values come from the arguments, so by default Su is 40 and E is 20000.
            ' The "CLAY" test is case-sensitive, while the other tests use lower case. "clayey
            ' gravel" and "clayey sand" also land here because they start with "clay".
            s.UndrainedShearStrength = Su
            s.ElasticModulus = Eclay
            s.ModulusExponent = 1.0
            s.FrictionAngle = FRclay
            s.ModulusExponent = 0.8
            s.IsUndrained = True
            s.PYmodel = PYmodels.Matlock1970SoftClay
            s.e50 = 0.02

        End If

        ' This block also sets Cohesion to Su/10, which is 4 with the default Su of 40. The later
        ' "sandy clay" block does not reset Cohesion, so that value survives.
        If secondaryCode.ToLower.StartsWith("sandy clay") Then
            'Cohesive soil undrained with Pa and Y
            s.SoilType = 1
            s.UndrainedShearStrength = Su
            s.Cohesion = Su / 10
            s.ElasticModulus = Eclay
            s.ModulusExponent = 1.0
            s.FrictionAngle = FRclay
            s.IsUndrained = True
            s.PYmodel = PYmodels.Matlock1970SoftClay
            s.e50 = 0.02

        End If

        ' Organic clay uses fixed values (Su 15, E 5000, e50 0.06) that ignore the optional
        ' arguments.
        If secondaryCode.ToLower.StartsWith("organic clay") Then
            'Cohesive soil undrained with Pa and Y and FR...
            s.SoilType = 1
            s.UndrainedShearStrength = 15
            s.ElasticModulus = 5000
            s.ModulusExponent = 1.0
            s.FrictionAngle = 20
            s.IsUndrained = True
            s.PYmodel = PYmodels.Matlock1970SoftClay
            s.e50 = 0.06

        End If

        ' Peat is the only case that sets SoilType 2, kReese, both unit weights (14) and Model.
        If secondaryCode.ToLower.StartsWith("peat") Then
            'Cohesive soil undrained with Pa and Y and FR...
            s.SoilType = 2
            s.UndrainedShearStrength = 15
            s.ElasticModulus = 2500
            s.ModulusExponent = 0.8
            s.FrictionAngle = 10
            s.IsUndrained = True
            s.PYmodel = PYmodels.PeatMatlock1970
            s.kReese = 2000
            s.e50 = 0.06
            s.UnitWeightTotal = 14
            s.UnitWeightDry = 14
            s.Model = 1

        End If


        If secondaryCode.ToLower.StartsWith("sandy clay") Then
            'Cohesive soil undrained with Pa and Y and FR...
            s.SoilType = 1
            s.UndrainedShearStrength = Su
            s.ElasticModulus = Eclay
            s.ModulusExponent = 1.0
            s.FrictionAngle = FRclay
            s.IsUndrained = True
            s.PYmodel = PYmodels.Matlock1970SoftClay
            s.e50 = 0.02

        End If

        ' Soft clay uses fixed Su 22 and E 8000.
        If secondaryCode.ToLower.StartsWith("soft clay") Or secondaryCode.ToLower.StartsWith("soft silty clay") Then 'Soft...
            'Cohesive soil undrained with Pa and Y and FR...
            s.SoilType = 1
            s.UndrainedShearStrength = 22
            s.ElasticModulus = 8000
            s.ModulusExponent = 1.0
            s.FrictionAngle = 20
            s.IsUndrained = True
            s.PYmodel = PYmodels.Matlock1970SoftClay
            s.e50 = 0.04

        End If

        ' This is the looser form of the soft test: "clay, soft" matches as well as "soft clay".
        If secondaryCode.ToLower.Contains("soft") And secondaryCode.ToLower.Contains("clay") Then 'Soft...
            'Cohesive soil undrained with Pa and Y and FR...
            s.SoilType = 1
            s.UndrainedShearStrength = 22
            s.ElasticModulus = 8000
            s.ModulusExponent = 1.0
            s.FrictionAngle = 20
            s.IsUndrained = True
            s.PYmodel = PYmodels.Matlock1970SoftClay
            s.e50 = 0.04

        End If

        ' This block runs after the soft blocks, so "soft to firm clay" ends with Su 45, not 22.
        If secondaryCode.ToLower.Contains("soft to firm") Then 'Soft...
            'Cohesive soil undrained with Pa and Y and FR...
            s.SoilType = 1
            s.UndrainedShearStrength = 45
            s.ElasticModulus = 12000
            s.ModulusExponent = 1.0
            s.FrictionAngle = FRclay
            s.IsUndrained = True
            s.PYmodel = PYmodels.Matlock1970SoftClay
            s.e50 = 0.02

        End If

        ' Stiff clay switches to the FieldStiffClay model, with Su 150, OCR 1.5 and e50 0.001.
        If secondaryCode.ToLower.Contains("stiff clay") Then 'Clay with Nc , Pa , y and FR , overwrites earlier cases too !!!
            'Cohesive soil undrained with Pa and Y
            s.SoilType = 1
            s.UndrainedShearStrength = 150
            s.ElasticModulus = Eclay
            s.ModulusExponent = 1.0
            s.FrictionAngle = FRclay
            s.IsUndrained = True
            s.OCR = 1.5
            s.PYmodel = PYmodels.FieldStiffClay
            s.e50 = 0.001

        End If

        ' This is the looser stiff test. "firm to stiff clay" first gets Su 150 here, then the
        ' firm-to-stiff block lowers it to 100.
        If secondaryCode.ToLower.Contains("stiff") And secondaryCode.ToLower.Contains("clay") Then 'Clay with Nc , Pa , y and FR , overwrites earlier cases too !!!
            'Cohesive soil undrained with Pa and Y
            s.SoilType = 1
            s.UndrainedShearStrength = 150
            s.ElasticModulus = Eclay
            s.ModulusExponent = 1.0
            s.FrictionAngle = FRclay
            s.IsUndrained = True
            s.OCR = 1.5
            s.PYmodel = PYmodels.FieldStiffClay
            s.e50 = 0.001

        End If

        ' Only a description naming gault clay reaches this block; it sets Su 60 and OCR 1.4.
        If secondaryCode.ToLower.Contains("firm") And secondaryCode.ToLower.Contains("gault clay") Then 'Clay with Nc , Pa , y and FR , overwrites earlier cases too !!!
            'Cohesive soil undrained with Pa and Y
            s.SoilType = 1
            s.UndrainedShearStrength = 60
            s.ElasticModulus = Eclay
            s.ModulusExponent = 1.0
            s.FrictionAngle = FRclay
            s.IsUndrained = True
            s.OCR = 1.4
            s.PYmodel = PYmodels.Matlock1970SoftClay
            s.e50 = 0.02

        End If

        ' This block sits after the stiff blocks so that its Su of 100 wins for "firm to stiff"
        ' descriptions.
        If secondaryCode.ToLower.Contains("firm to stiff") And secondaryCode.ToLower.Contains("clay") Then 'Clay with Nc , Pa , y and FR , overwrites earlier cases too !!!
            'Cohesive soil undrained with Pa and Y
            s.SoilType = 1
            s.UndrainedShearStrength = 100
            s.ElasticModulus = Eclay
            s.ModulusExponent = 1.0
            s.FrictionAngle = FRclay
            s.IsUndrained = True
            s.OCR = 1.5
            s.PYmodel = PYmodels.FieldStiffClay
            s.e50 = 0.001

        End If

        ' Hard clay raises E to 1.5 times Eclay, which is 30000 by default, with Su 250 and OCR 2.
        If secondaryCode.ToLower.Contains("hard clay") Then 'Clay with Nc , Pa , y and FR , overwrites earlier cases too !!!
            'Cohesive soil undrained with Pa and Y
            s.SoilType = 1
            s.UndrainedShearStrength = 250
            s.ElasticModulus = Eclay * 1.5
            s.ModulusExponent = 1.0
            s.FrictionAngle = FRclay
            s.IsUndrained = True
            s.OCR = 2
            s.PYmodel = PYmodels.FieldStiffClay
            s.e50 = 0.001

        End If

        If secondaryCode.ToLower.Contains("hard") And secondaryCode.ToLower.Contains("clay") Then 'Clay with Nc , Pa , y and FR , overwrites earlier cases too !!!
            'Cohesive soil undrained with Pa and Y
            s.SoilType = 1
            s.UndrainedShearStrength = 250
            s.ElasticModulus = Eclay * 1.5
            s.ModulusExponent = 1.0
            s.FrictionAngle = FRclay
            s.IsUndrained = True
            s.OCR = 2
            s.PYmodel = PYmodels.FieldStiffClay
            s.e50 = 0.001

        End If

        ' Gravel changes only the type, stiffness, friction and exponent, and caps any existing
        ' cohesion at 5. Undrained settings and the p-y model from an earlier clay match stay in
        ' place. For example, "clayey gravel" keeps IsUndrained True from the first clay block.
        If secondaryCode.ToLower.StartsWith("gravel") Or secondaryCode.ToLower.EndsWith("gravel") Or secondaryCode.ToLower.EndsWith("gravels") Or secondaryCode.ToLower.EndsWith("gravel.") Then
            s.SoilType = 3 '<= 2mm to 50mm 
            s.ElasticModulus = Egravel
            s.FrictionAngle = FRgravel
            s.Cohesion = Math.Min(s.Cohesion, 5) 'a value within range
            s.ModulusExponent = 0.5

        End If

        ' For clayey gravel, this block then fixes cohesion at 3, unit weight at 19 and the
        ' exponent at 0.4.
        If secondaryCode.ToLower.Contains("clayey gravel") Then
            s.SoilType = 3 '<= 2mm to 50mm 
            s.ElasticModulus = Egravel
            s.FrictionAngle = FRgravel
            s.Cohesion = 3
            s.UnitWeightTotal = 19
            s.ModulusExponent = 0.4

        End If

        'OVERRIDE for sandy nature...
        If (secondaryCode.ToLower.StartsWith("sand") Or secondaryCode.ToLower.EndsWith("sand")) AndAlso Not secondaryCode.ToLower.StartsWith("sandy") Then
            ' Text that starts or ends with "sand", but not with "sandy", becomes SoilType 0 with
            ' FRsand (32) and Esand (30000). "clayey sand" therefore ends as sand, yet it keeps
            ' IsUndrained and Su from the clay block. "sandy clay" is excluded.
            s.SoilType = 0 '<= 2mm to 50mm sand assumed
            s.FrictionAngle = FRsand
            s.ElasticModulus = Esand
            s.ModulusExponent = 0.5
        End If

        s.Name = s.Name

    End Sub


    ''' <summary>
    ''' Builds one profile per location. Each reading becomes a point with pore pressure (head -
    ''' depth) * gw on X and elevation on Y. Empty input gives an empty list.
    ''' </summary>
    Public Function GeneratePressureEnvelopes(piezometricData As List(Of DingoPiezometricHead), groundElevation As Double, Optional gw As Double = 10) As List(Of UnitConversions.PressureProfile)

        Dim pressureEnvelopes As New Dictionary(Of String, UnitConversions.PressureProfile)

        ' Rows with no location, no depth or no head are dropped before grouping. Grouping uses
        ' ordinary string equality, so location IDs that differ only in case form separate
        ' profiles.
        Dim groupedData = piezometricData.Where(Function(p) p.LocationId IsNot Nothing AndAlso p.TopDepth.HasValue AndAlso p.PiezometricHead.HasValue) _
        .GroupBy(Function(p) p.LocationId)


        ' Each group has a distinct key, so the dictionary Add below never meets a duplicate.
        For Each pzgroup In groupedData

            Dim locationId As String = pzgroup.Key
            Dim envelope As New UnitConversions.PressureProfile()
            envelope.Name = locationId

            ' Sort the data for this location ID and iterate over it
            For Each datarow In pzgroup.OrderBy(Function(p) p.TopDepth.Value)

                ' Points are added in order of increasing depth, so elevation falls along the
                ' profile.
                Dim depth As Double = datarow.TopDepth.Value
                Dim pph As Double = datarow.PiezometricHead.Value
                Dim ground As Double = -depth
                ' For example, depth 3 with head 5 and gw 10 gives uW (5-3)*10 = 20. With
                ' groundElevation 50, the point is plotted at Y 47.
                Dim uW As Double = (pph - depth) * gw

                envelope.Points.Add(New GraphDrawing2.DataPoint With {.X = uW, .Y = ground + groundElevation})

            Next

            pressureEnvelopes.Add(locationId, envelope) ' Add the pressure envelope to the dictionary

        Next

        ' Convert the dictionary values to a list before returning
        Return pressureEnvelopes.Values.ToList()

    End Function


    ''' <summary>
    ''' The project's SPT list is replaced on every call, not appended to.
    ''' </summary>
    Public Sub ImporSPTrecordsToDeepFND(ByRef d As DingoFile, ByRef P3 As CountryLookup.ProjectModel)


        ' The list is reset first, so a file with no SPT results leaves an empty list rather than
        ' records from an earlier import.
        P3.SptRecords = New List(Of SptAnalysis.BoringRecord)
        ' The parser runs only when the file has at least one SPT result.
        If d.SPTResults IsNot Nothing AndAlso d.SPTResults.Count <> 0 Then
            P3.SptRecords = ParseSPTDataFromDingo(d.SPTResults)
        End If

    End Sub

End Class

End Module
