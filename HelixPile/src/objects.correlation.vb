' Gives soil layer objects their starting values, a text label for each soil code, and "SS-" tags.
' Most numeric and flag defaults are read from indexed BinaryResources lookups rather than written
' as literals. Tags come from one counter shared by every layer, so the order of calls decides
' which tag each layer gets. A layer either takes a tag when it is built with GetNextID set, or
' gets one later from SetEmptyTags, which fills in only the layers whose tag is still empty.
Partial Module EarthPressure

    Partial Public Class SoilLayer2





        ''' <summary>
        ''' Set in the constructor from BinaryResources.GetDouble(247); no other code here reads or
        ''' changes it.
        ''' </summary>
        Public RFhs As Double



        ''' <summary>
        ''' Shared, so it can label a code without a layer instance. Codes 0 through 66 each map to
        ''' fixed text, and some codes share the same text, for example 14 and 43. Because of this,
        ''' a label cannot always be turned back into one code.
        ''' </summary>
        Public Shared Function ASTMcodeDescription(ByVal code As Integer) As String
            Select Case code
                Case 0
                    Return "Gravel"
                Case 1
                    Return "Sand"
                Case 2
                    Return "Silt"
                Case 3
                    Return "Clay"
                Case 4
                    Return "Organic"
                Case 5
                    Return "Sorganic solid"
                Case 6
                    Return "Stratified soil"
                Case 7
                    Return "Gravel and sand separated by silt or clay"
                Case 8
                    Return "Silt and clay in thin alternating layers"
                Case 9
                    Return "Gravels and sands interbedded with silts and clays"
                Case 10
                    Return "poorly sorted gravel"
                Case 11
                    Return "sorted gravels"
                Case 12
                    Return "Snad contains silt"
                Case 13
                    Return "poorly sorted sands"
                Case 14
                    Return "Well sorted sands"
                Case 15
                    Return "low plasticity silts"
                Case 16
                    Return "missing SM in original version-sp"
                Case 17
                    Return "Well sorted sands with silt"
                Case 18
                    Return "clay and silt mixtures"
                Case 19
                    Return "Hydraulic fill"
                Case 20
                    Return "Organic silts"
                Case 21
                    Return "Low plastic clay with silt or Sand"
                Case 22
                    Return "Low plasticity qround up clay"
                Case 23
                    Return "Missing 23 in original version-slpb"
                Case 24
                    Return "Organic clay-wooden fibers"
                Case 25
                    Return "Organic silt-with sand"
                Case 26
                    Return "Gravelly sand"
                Case 27
                    Return "Gravelly sandyclay"
                Case 28
                    Return "Clay silt gravel mixture"
                Case 29
                    Return "Sandy clays"
                Case 30
                    Return "Gap graded gravels"
                Case 31
                    Return "Highly plastic clay"
                Case 32
                    Return "Low plastic clay -LO"
                Case 33
                    Return "Sandy gravels"
                Case 34
                    Return "Clays with gravel"
                Case 35
                    Return "Silty gravels sand-silts mixtures"
                Case 36
                    Return "Silty sand"
                Case 37
                    Return "Clayey gravels"
                Case 38
                    Return "Clayey sand"
                Case 39
                    Return "well graded sands"
                Case 40
                    Return "Poorly graded  sands"
                Case 41
                    Return "Silt with sand"
                Case 42
                    Return "Silt with gravel"
                Case 43
                    Return "Well sorted sands"
                Case 44
                    Return "Silt show cohesion"
                Case 45
                    Return "Thin laminated clay and silt layers"
                Case 46
                    Return "Silty gravels and sand-silt mixture"
                Case 47
                    Return "Silty sand mixture"
                Case 48
                    Return "Clayie gravels, grav- clay -slit mixture"
                Case 49
                    Return "Clay matrix-no cohesion when dry"
                Case 50
                    Return "clay matrix "
                Case 51
                    Return "Poorly graded quartz gravels"
                Case 52
                    Return "lean silty clay"
                Case 53
                    Return "sorted gravel"
                Case 54
                    Return "Similar to SP but contains clay  sorted gravel"
                Case 55
                    Return "Low plastic clay with wheels and sand"
                Case 56
                    Return "clayey silt with sand"
                Case 57
                    Return "Similar to ML but contains clay"
                Case 58
                    Return "Plastic clays with sand"
                Case 59
                    Return "Similar to SP but contains clay"
                Case 60
                    Return "silty sands and clayey "
                Case 61
                    Return "clay gravel mixture"
                Case 62
                    Return "peat"
                Case 63
                    Return "Well graded sand, clay, gravel mixture"
                Case 64
                    Return "Sandy silt with gravel"
                Case 65
                    Return "Lean clay"
                Case 66
                    Return "Organic clayey with sand"
                ' Negative codes and codes above 66 both end here, so callers get a placeholder
                ' string instead of an exception.
                Case Else
                    Return "Not available in database"
            End Select
        End Function


        ''' <summary>
        ''' Most defaults below come from BinaryResources by index, so changing an index changes
        ''' every new layer's default. A tag is drawn only when GetNextID is True.
        ''' </summary>
        Public Sub New(Optional ByVal GetNextID As Boolean = False)

            ' Text fields start empty and both IDs start at -1, so a new layer has real values
            ' only after a caller assigns them.
            Name = ""
            DatabaseID = -1
            ProjectID = -1
            Description = ""

            ' Each flag is stored as a Boolean by testing whether the looked-up integer is
            ' nonzero.
            UseInVariation = BinaryResources.GetInt(0) <> 0
            ' RockQt, nSPTmin and nSPTmax all read index 3, so they start with the same value
            ' until they are set one by one.
            RockQt = BinaryResources.GetDouble(3)
            nSPTmin = BinaryResources.GetDouble(3)
            nSPTmax = BinaryResources.GetDouble(3)

            userDefinedFEMmodel = BinaryResources.GetInt(1) <> 0
            FemModelIndex = BinaryResources.GetInt(0)
            RFhs = BinaryResources.GetDouble(247)

            SandCharacter = BinaryResources.GetInt(1)
            KnownSoilType = BinaryResources.GetInt(1)
            AnisotropyMode = BinaryResources.GetInt(1)

            ' AnisotropyRatio and AnisotropyAngle read different indices, 9 and 8, so they do not
            ' start from the same looked-up value.
            AnisotropyRatio = BinaryResources.GetDouble(9)
            AnisotropyAngle = BinaryResources.GetDouble(8)
            ' Starts as an empty list, so callers can add AngleBand items without a null check.
            SoilSublayers = New List(Of AngleBand)

            SoilDescriptionFHWADFLT2 = BinaryResources.GetInt(1)
            SoilPlasticityDescribe = BinaryResources.GetInt(1)
            SoilDescriptionFHWADFLT2_FULL = BinaryResources.GetInt(1)
            SoilDescriptionFHWADFLT2_Secondary = BinaryResources.GetInt(1)
            USCS_Code = BinaryResources.GetInt(1)

            ColorCode = BinaryResources.GetInt(1)
            ClassCode = BinaryResources.GetInt(1)

            ' Every descriptor code and BottomIndex starts at -1, while the description and class
            ' codes above read index 1.
            DescriptorCodeY = -1
            DescriptorCodeZ = -1
            DescriptorCodeAA = -1
            BottomIndex = -1
            DescriptorCodeAC = -1
            DescriptorCodeAD = -1
            DescriptorCodeAE = -1

            FlagAF = BinaryResources.GetInt(1) <> 0

            ' When this is False, TAG keeps whatever value the class gives it elsewhere, and
            ' SetEmptyTags can assign a tag later.
            If GetNextID Then
                TAG = GetNextTag()
            End If
        End Sub
        ''' <summary>
        ''' TagCounter is shared by all layers, so each call moves it forward for every later
        ''' caller. The tag text is the counter value after the step is added.
        ''' </summary>
        Public Shared Function GetNextTag() As String
            ' The step is read from BinaryResources index 0 on each call, not fixed here. If the
            ' counter is 4 and the lookup returns s, the tag is "SS-" followed by 4 + s.
            TagCounter = TagCounter + BinaryResources.GetInt(0)
            Return "SS-" & TagCounter
        End Function

        ''' <summary>
        ''' Changes the layers in the list, not the list itself, so giving TAG a value inside the
        ''' For Each loop is allowed. Tags are handed out in list order.
        ''' </summary>
        Public Shared Sub SetEmptyTags(ByRef SS As List(Of SoilLayer2))
            For Each sample In SS
                ' VB string equality treats Nothing as equal to "", so a layer whose TAG was never
                ' set also gets a new tag here.
                If sample.TAG = "" Then
                    sample.TAG = GetNextTag()

                End If
            Next
        End Sub

    End Class

End Module
