' Finds stored reference projects whose soil layers resemble the current project's, and turns the
' ones the user picks into a text message. CreateMessage first asks for any missing location and
' soil descriptions. GetSimilarityList then exports the current project to JSON and loads its
' layers and location into instance fields through getProjectData. Next it streams every record of
' an encrypted JSON-lines file through Append_Similarity_List, which stores each record's layer
' similarity times a distance factor in Projects_Similarity_check. The top ids are fetched in full
' by a second pass in createsimilarprojects, shown in FRM_SoilProfilesCheck, and the picks are
' serialized into the message, while EncryptedJsonlReader checks an HMAC over each file before
' decrypting it with AES line by line.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
''' <summary>
''' Most members keep per-search state in instance fields that CreateMessage fills in order.
''' GetNewLatLong, CalculateFromLatLongDistance, the key and the two string helpers are shared by
''' every instance.
''' </summary>
Public Class SoilParametersGeneration
    ''' <summary>
    ''' Candidate projects for the picker form. CreateMessage replaces this with the result of
    ''' GetSimilarityList, ordered by descending Similarity. It is Nothing when the current project
    ''' exported as {} or Nothing.
    ''' </summary>
    Public similarproj As New List(Of SoilParametersGeneration.ProjectInputForGpt)
    Public locationproj As New List(Of SoilParametersGeneration.ProjectInputForGpt)
    ''' <summary>
    ''' Layers of the current project, rebuilt by getProjectData from its own JSON export and then
    ''' stripped of matching duplicates. getSimilarityVal compares candidate layers against it, and
    ''' CreateProjectMessage serializes it into the message.
    ''' </summary>
    Public My_Project_SoilData_AI As New List(Of Soil_Train_In)

    ''' <summary>
    ''' Only chooses the heading line that CreateProjectMessage puts before the serialized layers;
    ''' the layer data is the same for every member.
    ''' </summary>
    Public Enum UserCertainty
        Uncertain_0
        MostlyUncertain_25
        SomewhatCertain_50
        Certain_75
    End Enum
    ''' <summary>
    ''' The members take the default values 0 to 3, so the default stored here is 2; the numbers in
    ''' the member names are not their values.
    ''' </summary>
    Public UserCert As Integer = UserCertainty.SomewhatCertain_50

    Public Shared GetNewLatLong As Boolean = False
    Public Shared CalculateFromLatLongDistance As Boolean = False

    ''' <summary>
    ''' Password handed to EncryptedJsonlReader for both data files. The reader stretches it with
    ''' each file's own salt and iteration count, so the same password gives different keys per
    ''' file.
    ''' </summary>
    Private Shared EncryptionKey As String = "ENCRYPTION_KEY_PLACEHOLDER"


    ''' <summary>
    ''' One soil layer as exchanged with the similarity data: identity text, strength values kept as
    ''' strings, rock and bond data, and the ratio and source it was fitted from.
    ''' </summary>
    Public Class Soil_Train_In
        Public Property Name As String
        Public Property Type As String
        Public Property Description As String
        Public Property SoilTrain_out As SoilVariables
        Public Property RockProfile As RockProfile
        Public Property BondParameters As BondParameters
        Public Property FittedSoilRatio As Double
        Public Property ProjectSource As String

        ''' <summary>
        ''' Compares Name, Description and Type, ignoring case, in that order; a field that is
        ''' Nothing on either side is not compared. For example, Name Clay against clay, with one
        ''' Description Nothing and equal types, gives True. AllowOnlyUniqueSoils uses this to drop
        ''' duplicates.
        ''' </summary>
        Public Function IsMatchTo(ByRef s As Soil_Train_In) As Boolean
            ' VB string equality treats Nothing as empty, so a layer with an empty or Nothing Name
            ' never matches anything, not even another unnamed layer.
            If Name = "" Then Return False

            ' Compare Name
            If Name IsNot Nothing And s.Name IsNot Nothing Then
                If Name.ToLower <> s.Name.ToLower Then Return False
            End If
            ' Compare Description
            If Description IsNot Nothing And s.Description IsNot Nothing Then
                If Description.ToLower <> s.Description.ToLower Then Return False
            End If

            ' If we passed name & description check the type. That could also mean some errors if user misses some tpy in Name or description.
            If Type IsNot Nothing And s.Type IsNot Nothing Then
                If Type.ToLower <> s.Type.ToLower Then Return False
            End If


            Return True
        End Function


        ''' <summary>
        ''' Converts this layer between unit systems U1 and U2 with the coefficient set from
        ''' UnitConversions.DetermineUnitConvertor. Cohesion and SU share the cohesion coefficient,
        ''' GammaTot uses the gravity one, E_soil the modulus one, rock strength the section-modulus
        ''' one and the three bonds the pressure ratio. Phi, Ko and MFactor are left as they are.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U1 As Integer, ByRef U2 As Integer)
            Dim d = UnitConversions.DetermineUnitConvertor(U1, U2)
            Dim s As String
            ' Each part is converted only when present, so a layer without rock or bond data still
            ' gets its soil values converted. Values that do not parse as numbers stay unchanged,
            ' because MultiplyStringValue returns them as they are.
            If SoilTrain_out IsNot Nothing Then
                s = SoilTrain_out.Cohesion : MultiplyStringValue(s, d.CohesionCoefficient) : SoilTrain_out.Cohesion = s
                s = SoilTrain_out.SU : MultiplyStringValue(s, d.CohesionCoefficient) : SoilTrain_out.SU = s
                s = SoilTrain_out.GammaTot : MultiplyStringValue(s, d.Gravity) : SoilTrain_out.GammaTot = s
                s = SoilTrain_out.E_soil : MultiplyStringValue(s, d.E) : SoilTrain_out.E_soil = s
            End If

            If RockProfile IsNot Nothing Then
                ' The Double fields pass through the string helper by implicit conversion to text
                ' and back, so they are scaled in the same way as the string fields.
                s = RockProfile.unconfined_compressive_strength : MultiplyStringValue(s, d.SectionModulus) : RockProfile.unconfined_compressive_strength = s
            End If

            If BondParameters IsNot Nothing Then
                s = BondParameters.tieback_bond : MultiplyStringValue(s, d.PressureRatio) : BondParameters.tieback_bond = s
                s = BondParameters.concrete_bond : MultiplyStringValue(s, d.PressureRatio) : BondParameters.concrete_bond = s
                s = BondParameters.soil_nail_bond : MultiplyStringValue(s, d.PressureRatio) : BondParameters.soil_nail_bond = s
            End If

        End Sub

    End Class

    ''' <summary>
    ''' Rock data of a layer; GenerateSoilFromJson sets Exists by comparing RockTypeName with
    ''' NotAvailable.
    ''' </summary>
    Public Class RockProfile
        Public Property RockTypeName As String
        Public Property RockType As Integer
        Public Property rqd As Double
        Public Property rock_quality As Double
        Public Property Exists As Boolean
        Public Property unconfined_compressive_strength As Double
    End Class

    Public Class BondParameters
        Public Property tieback_bond As Double
        Public Property soil_nail_bond As Double
        Public Property concrete_bond As Double
    End Class
    ''' <summary>
    ''' Soil values are held as text, so a blank or non-numeric entry survives scaling: each helper
    ''' that changes them parses with Double.TryParse and leaves unparsable text untouched. Numbers
    ''' assigned from the JSON arrays become text through VB's implicit conversion.
    ''' </summary>
    Public Class SoilVariables
        Public Property E_soil As String
        Public Property SU As String
        Public Property Phi As String
        Public Property Cohesion As String
        Public Property Ko As String
        Public Property GammaTot As String
        Public Property MFactor As String

        ''' <summary>
        ''' Scales SU and Cohesion linearly by ratio, and Phi through MultiplyStringValueTanToDeg.
        ''' For example, ratio 1.2 turns SU 40 into 48, Cohesion 10 into 12 and Phi 30 into 36. Phi
        ''' is scaled only when SU is Nothing or parses to a positive number, so a layer with SU 0
        ''' or a negative SU keeps its friction angle.
        ''' </summary>
        Public Sub AdjustStrengthParameters(ByRef ratio As Double)
            Dim s As String = SU : SoilParametersGeneration.MultiplyStringValue(s, ratio) : SU = s
            ' SU has already been through MultiplyStringValue here, which never turns Nothing into
            ' a value, so this test still sees the original Nothing.
            If SU Is Nothing Then
                s = Phi : SoilParametersGeneration.MultiplyStringValueTanToDeg(s, ratio) : Phi = s
            Else
                Dim su_out As Double
                If Double.TryParse(SU, su_out) Then
                    If su_out > 0 Then
                        s = Phi : SoilParametersGeneration.MultiplyStringValueTanToDeg(s, ratio) : Phi = s
                    End If
                End If
            End If

            s = Cohesion : SoilParametersGeneration.MultiplyStringValue(s, ratio) : Cohesion = s


        End Sub
    End Class

    Public Class Soil_GPT_Out
        Public Property Name As String
        Public Property Type As String
        Public Property Description As String
        Public Property ProjectUsed As String
        Public Property UsedSoilIndex As String
        Public Property SoilTrain_out As SoilVariables
        Public Property RockProfile As RockProfile
        Public Property BondParameters As BondParameters
        Public Property FittedSoilRatio As Double
        Public Property Note As String
        Public Property FoundSoilMatch As Boolean

    End Class


    ''' <summary>
    ''' Chooses the scoring branch in getSimilarityVal and getSimilarityToProj, using the
    ''' SimilarityMode_ constants below. The default 2 is the exact-type, averaged branch; any value
    ''' outside 0 to 2 leaves the score at 0.
    ''' </summary>
    Public similarityMode As Integer = 2


    ''' <summary>
    ''' Candidate project shown to the user, built by createProjectFromjson. Similarity and Distance
    ''' come from the first scoring pass, and Distance holds the kilometre value converted to text.
    ''' </summary>
    Public Class ProjectInputForGpt
        Public Property Country As String
        Public Property State As String
        Public Property City As String
        Public Property Address As String
        Public Property Name As String
        Public Property Distance As String
        Public Property Similarity As Double
        Public Property Soils As List(Of Soil_Train_In)
    End Class
    ''' <summary>
    ''' When True, Append_Similarity_List skips records farther than MaxDistanceKM before scoring
    ''' them. A distance exactly at the limit is kept, and records without coordinates, which
    ''' getDistance reports as 999999, are skipped.
    ''' </summary>
    Public LimitDistance As Boolean = False
    Public MaxDistanceKM As Double = 99

    ''' <summary>
    ''' Upper count of top-scoring records that GetSimilarityList keeps. It is held as Object, so
    ''' its comparison with the loop index is late bound.
    ''' </summary>
    Public maxNumberOfProjects As Object = 42
    ''' <summary>
    ''' Limits on the fitted ratio in getSimilarityVal. A ratio at or below 0, or above
    ''' MaxPrefRatio, rejects the record with score 3. Between MinPrefRationForMinRatio and
    ''' MinPrefRatio, the layers are scaled up by MinPrefRatio over the ratio when
    ''' AllowAdjustmentBelowMinRatio is True; otherwise the record is rejected.
    ''' PenaltyForAdjustmentBelowMinRatio also multiplies every final score.
    ''' </summary>
    Public MinPrefRatio As Double = 1.55
    Public MaxPrefRatio As Double = 5.02
    Public AllowAdjustmentBelowMinRatio As Boolean = True
    Public MinPrefRationForMinRatio As Double = 0.17
    Public PenaltyForAdjustmentBelowMinRatio As Double = 0.17


    Public ControlSuWithinToleranceValues As Boolean = True
    Public ToleranceForSuGoodData As Double = 4.29

    ''' <summary>
    ''' Location and pile data of the current project, filled by getProjectData from the exported
    ''' JSON. getDistance measures from Proj_Latitude and Proj_Longitude, and the pile-type filter
    ''' compares against Proj_installation_method.
    ''' </summary>
    Public Proj_Country As String
    Public Proj_State As String
    Public Proj_City As String
    Public Proj_Latitude As Double
    Public Proj_Longitude As Double
    Public Proj_Address As String
    Public Proj_installation_method As String
    Public Proj_tip_plugged As Boolean
    Public Proj_L As Double
    Public Proj_EA As Double
    Public Proj_A_toe As Double
    Public Proj_P_shaft As Double
    Public Proj_Deq As Double
    Public Proj_L_over_D As Double
    Public Proj_water_elevation As Double
    Public Proj_Pile_Elevation As Double
    Public Proj_ground_elevation As Double

    ''' <summary>
    ''' When True, a record whose compared pile-type text differs from Proj_installation_method is
    ''' rejected with score 3. When False, every record is kept but its score is multiplied by 0.51.
    ''' </summary>
    Public AllowOnlyExactPileType As Boolean = True

    ''' <summary>
    ''' GetDistanceKm overwrites this with its own label each time it runs, so the initial text
    ''' lasts only until the first distance is computed.
    ''' </summary>
    Public UnitDistanceFromPoint As String = "Km"
    ''' <summary>
    ''' Values for similarityMode: 0 counts layers whose types match position by position, 1 sums
    ''' best description scores under loose type matching, and 2 averages best description scores
    ''' under exact type matching.
    ''' </summary>
    Public Const SimilarityMode_BasicDescription As Integer = 0
    Public Const SimilarityMode_DetailedDescriptionOnly As Integer = 1
    Public Const SimilarityMode_DetainedDescriptionWithGoodGeotechData As Integer = 2
    ' Key of the fitted-soil block in the soil parameter service's JSON, and prefix of its array keys; as in map_params, the value is its name.
    Private Const OneDArrayLocationFittedSoilDeg As String = "OneDArrayLocationFittedSoilDeg"
    ' Rock name that the service gives a layer without rock (the column reader below counts "" as no rock).
    Private Const NotAvailable As String = ""

    Public SimilarLocationProjects As New List(Of String)
    Public ListOfLocationProjectsnames As New List(Of String)
    Public ListOfLocationProjectsDistance As New List(Of String)
    Public ListOfSimilarProjectsnames As New List(Of String)
    ''' <summary>
    ''' Project names added by addtosoiols, kept in step with SoilData. getSimilarityToProj appends
    ''' location text to the last entry, so the list needs at least one entry whenever a location
    ''' part is non-empty.
    ''' </summary>
    Public ListOfProjectsnames As New List(Of String)
    ''' <summary>
    ''' Readable list of the profiles the user picked, one line each with name, country and city,
    ''' set by CreateMessage alongside the text it returns.
    ''' </summary>
    Public FoundProjects As String

    ''' <summary>
    ''' Parses value as a Double and returns -1 when it is Nothing or does not parse, so 1.25 gives
    ''' 1.25 and n/a gives -1. It has no declared return type, so callers receive an Object.
    ''' </summary>
    Private Function GetRatio(value As String)
        Dim val As Double
        If value IsNot Nothing Then
            If Double.TryParse(value.ToString, val) Then
                Return (val)
            End If
        End If
        Return -1
    End Function
    ''' <summary>
    ''' Full JSON text of the current project, stored by getProjectData.
    ''' </summary>
    Public myproject As String = ""
    'Returns list Of lat$ long Of projects ID in soil project

    Public Shared Function GetAllLatLong() As List(Of SoilParametersGeneration.MapExcavationPoints)
        ' Reads every map point from the encrypted file LatLong in the project folder. An
        ' unreadable or altered file makes ReadEncryptedJsonlLines throw, and that exception is
        ' not caught here; a single bad line is only logged and skipped.
        Dim filePath As String = UnitConversions.ProjectFolder & "\" & "LatLong"
        Dim ListOfMapExcavationPoints As New List(Of SoilParametersGeneration.MapExcavationPoints)
        Dim UniqieLocations As New List(Of SoilParametersGeneration.MapExcavationPoints)

        Dim r As New EncryptedJsonlReader
        r.ReadEncryptedJsonlLines(filePath, EncryptionKey, Sub(line)
                                                               Try
                                                                   ' Each decrypted line is one MapExcavationPoints
                                                                   ' object; a line that deserializes to Nothing is
                                                                   ' dropped without a message.
                                                                   Dim MapPoint = JsonConvert.DeserializeObject(Of SoilParametersGeneration.MapExcavationPoints)(line)
                                                                   If MapPoint IsNot Nothing Then
                                                                       ListOfMapExcavationPoints.Add(MapPoint)

                                                                   End If
                                                               Catch ex As Exception
                                                                   Console.WriteLine($"Error parsing line: {ex.Message}")
                                                               End Try
                                                           End Sub)

        For i = 0 To ListOfMapExcavationPoints.Count - 1
            If UniqieLocations.Count = 0 Then
                UniqieLocations.Add(ListOfMapExcavationPoints(i))
            Else
                For j = 0 To UniqieLocations.Count - 1
                    If UniqieLocations(j).GetValidLatitude = ListOfMapExcavationPoints(i).GetValidLatitude And
                    ListOfMapExcavationPoints(i).GetValidLongitude = UniqieLocations(j).GetValidLongitude Then
                        GoTo skip
                    End If
                Next
                UniqieLocations.Add(ListOfMapExcavationPoints(i))
            End If
skip:
        Next
        Return ListOfMapExcavationPoints
    End Function
    ''' <summary>
    ''' Produces the current project as JSON text by passing the output of PileJsonWriter.CreateJson
    ''' for CountryLookup.Project3D through PileDataTransformer.TransformAll with 0.
    ''' GetSimilarityList treats {} or Nothing from here as no project to compare.
    ''' </summary>
    Private Function GetCurrentJsonObject()
        If CountryLookup.Project3D.GeneralInfo.UnitSystem = 2 Then
        Else
            UnitConversions.DetermineUnitConvertor(CountryLookup.Project3D.GeneralInfo.UnitSystem, 2)
            ConvertProject3DtoUnitSystem2(CountryLookup.Project3D)
        End If

        Return PileDataTransformer.TransformAll(PileJsonExport.PileJsonWriter.CreateJson(CountryLookup.Project3D, False, False), 0)
    End Function

    ''' <summary>
    ''' Works on the value returned by Project3D.Clone. That value goes through ModifyUnitsNew from
    ''' UnitSystem − 1 to 0 when UnitSystem is not 2, and is returned as cloned when it is 2.
    ''' </summary>
    Private Function ConvertProject3DtoUnitSystem2(ByRef Project3D As ProjectModel) As ProjectModel
        Dim Ret As ProjectModel = Project3D.Clone
        If Project3D.GeneralInfo.UnitSystem <> 2 Then


            Ret.ModifyUnitsNew(Project3D.GeneralInfo.UnitSystem - 1, 0, UnitConversions.MaterialTable, False, False) 'Return all to mks

        End If

        Return Ret
    End Function
    ''' <summary>
    ''' We modify soils in the dt3
    ''' </summary>
    Private Function getSoils(ByRef project As ProjectModel) As List(Of EarthPressure.SoilLayer2)
        ' Layers of the selected design section's boring, in boring order, each looked up in
        ' Sleeves by its SoilTypeIndex. Two layers that share a soil type give the same Sleeves
        ' entry twice.
        Dim sec = project.DesignSections(UnitConversions.SelectedLoadCase)
        Dim bor = project.Borings(sec.BoringIndex)
        Dim s As New List(Of EarthPressure.SoilLayer2)
        For I = 0 To bor.Layers.Count - 1
            s.Add(project.Sleeves(bor.Layers(I).SoilTypeIndex))
        Next

        Return s
    End Function
    ''' <summary>
    ''' We modify soils in the dt3
    ''' </summary>
    Private Sub SetSoils(ByRef project As ProjectModel, ByRef soils As List(Of EarthPressure.SoilLayer2))
        ' Writes soils back by the same mapping, so soils must be in getSoils order and hold at
        ' least one entry per boring layer. When two layers share a SoilTypeIndex, the entry for
        ' the later layer is what remains in Sleeves.
        Dim sec = project.DesignSections(UnitConversions.SelectedLoadCase)
        Dim bor = project.Borings(sec.BoringIndex)

        For I = 0 To bor.Layers.Count - 1
            project.Sleeves(bor.Layers(I).SoilTypeIndex) = soils(I)
        Next

    End Sub
    Public Similar As Object
    Public LocationString As String = ""

    ''' <summary>
    ''' Runs the whole search and returns the message text. The location and description prompts run
    ''' first because GetSimilarityList exports CountryLookup.Project3D as it stands, so edits made
    ''' in them reach the scoring. Returns empty text when the export is empty, nothing is found,
    ''' the dialog is cancelled or no profile is picked.
    ''' </summary>
    Public Function CreateMessage() As String
        LocationDataSearch()
        GetDescriptionData()

        similarproj.Clear()

        similarproj = GetSimilarityList()

        If similarproj Is Nothing Then
            Return ""
        End If

        If similarproj.Count = 0 Then
            ' With no candidates the user is told so, and the method falls through to return empty
            ' text.
            MsgBox("No similar soil profiles were found.")
        Else

            ' FRM_SoilProfilesCheck receives all candidates. Its shared SoilProfilesReturn holds
            ' the ones the user kept and is read only when GetVals returns True.
            Dim Fnfrm As New FRM_SoilProfilesCheck(similarproj)
            If Fnfrm.GetVals Then
                If FRM_SoilProfilesCheck.SoilProfilesReturn.Count > 0 Then
                    ' FoundProjects is filled here, but the returned text is built separately from
                    ' CreateProjectMessage and the serialized picks.
                    FoundProjects = "System generated " & FRM_SoilProfilesCheck.SoilProfilesReturn.Count.ToString & " soil profiles below. Only Those with similar soil profiles were selected."
                    FoundProjects += vbCrLf
                    For I = 0 To FRM_SoilProfilesCheck.SoilProfilesReturn.Count - 1
                        FoundProjects = FoundProjects & FRM_SoilProfilesCheck.SoilProfilesReturn(I).Name & "; Country: " & FRM_SoilProfilesCheck.SoilProfilesReturn(I).Country & "; City: " & FRM_SoilProfilesCheck.SoilProfilesReturn(I).City & vbCrLf

                    Next
                    If similarproj IsNot Nothing Then
                        Dim s As String = CreateProjectMessage()
                        s += vbCrLf & "Soil Profiles:" & vbCrLf
                        For Each l In FRM_SoilProfilesCheck.SoilProfilesReturn


                            ' Each picked profile becomes one compact JSON-like line: spaces,
                            ' double quotes and closing braces are removed, while opening braces
                            ' and brackets stay. For example, {"Name": "A"} becomes {Name:A
                            ' followed by a semicolon.
                            s = s & JsonConvert.SerializeObject(l).Replace(" ", "").Replace("""", "").Replace(" ", "").Replace("}", "") & ";" & vbCrLf

                        Next
                        Return s
                    End If
                End If

            End If
        End If

        Return ""

    End Function

    ''' <summary>
    ''' Builds the first part of the message: a fixed lead line, a heading chosen by UserCert, then
    ''' My_Project_SoilData_AI serialized with the same stripping as the picked profiles. Indented
    ''' formatting keeps line breaks in that text. A UserCert outside the four members matches no
    ''' Case, and the method returns empty text, lead line included.
    ''' </summary>
    Private Function CreateProjectMessage() As String
        Dim s As String = "System collected the following Soil Pforile(s) リust use one of them to calculate Kh: " & vbCrLf
        Dim Certainty As String = ""
        Select Case UserCert
            Case UserCertainty.Uncertain_0
                Dim l As String = JsonConvert.SerializeObject(My_Project_SoilData_AI, Newtonsoft.Json.Formatting.Indented)
                l = l.Replace(" ", "").Replace("""", "").Replace(" ", "").Replace("}", "")
                Certainty = s & "Profile used in calculation: " & vbCrLf
                Certainty += l


            Case UserCertainty.MostlyUncertain_25
                Dim l As String = JsonConvert.SerializeObject(My_Project_SoilData_AI, Newtonsoft.Json.Formatting.Indented)
                l = l.Replace(" ", "").Replace("""", "").Replace(" ", "").Replace("}", "")
                Certainty = s & "My_Project_SoilData_AI:" & vbCrLf
                Certainty += l

            Case UserCertainty.SomewhatCertain_50
                Dim l As String = JsonConvert.SerializeObject(My_Project_SoilData_AI, Newtonsoft.Json.Formatting.Indented)
                l = l.Replace(" ", "").Replace("""", "").Replace(" ", "").Replace("}", "")
                Certainty = s & "Soil Profile Used in calculation:" & vbCrLf
                Certainty += l

            Case UserCertainty.Certain_75
                Dim l As String = JsonConvert.SerializeObject(My_Project_SoilData_AI, Newtonsoft.Json.Formatting.Indented)
                l = l.Replace(" ", "").Replace("""", "").Replace(" ", "").Replace("}", "")
                Certainty = s & "Soil Profile(s) used in calculation: " & vbCrLf
                Certainty += l
        End Select

        Return Certainty
    End Function
    Public Function CreateMessageold() As String
    End Function
    ''' <summary>
    ''' Offers to complete soil descriptions when NoDescrData reports any sleeve with an empty or
    ''' basic one-word description. On Yes and a confirmed form, the new descriptions go into the
    ''' boring's soils and are stored back through SetSoils.
    ''' </summary>
    Private Sub GetDescriptionData()
        Dim result = NoDescrData()
        If result IsNot Nothing Then
            Dim ress = MessageBox.Show("Some of your soil Descriptions need details. Would you like to enter details now? This information is necessary for the analysis.", "Soil Descriptions", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

            If ress = vbYes Then

                Dim soils = getSoils(CountryLookup.Project3D)
                Dim nfrm As New FRM_Complete_Soil_Description(soils, result)

                If nfrm.GetVals Then
                    For I = 0 To nfrm.SoilNames.Count - 1
                        ' Descriptions are matched to soils by position, so the form's lists must
                        ' follow getSoils order.
                        soils(I).Description = nfrm.newDescriptions(I)
                    Next
                    SetSoils(CountryLookup.Project3D, soils)


                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Returns one code per Sleeves entry after a leading 2, so sleeve k's code sits at index k +
    ''' 1: 2 for an empty description, 1 for exactly one of the seven basic words, 0 for anything
    ''' else. The list is returned only when some sleeve scored above 0; for example, sleeves "" and
    ''' "Soft grey clay" give [2, 2, 0] with sum 2. Nothing means every sleeve has a detailed
    ''' description, or there are no sleeves.
    ''' </summary>
    Private Function NoDescrData() As List(Of Integer)
        Dim nodescr As New List(Of Integer)

        Dim s = 0
        nodescr.Add(2) 'description is needed
        For I = 0 To CountryLookup.Project3D.Sleeves.Count - 1
            Select Case CountryLookup.Project3D.Sleeves(I).Description
                Case ""
                    nodescr.Add(2) 'description is needed
                Case "Clay"
                    nodescr.Add(1) 'has basic description
                Case "Sand"
                    nodescr.Add(1) 'has basic description
                Case "Silt"
                    nodescr.Add(1) 'has basic description

                Case "Gravel"
                    nodescr.Add(1) 'has basic description

                Case "Cobbles"
                    nodescr.Add(1) 'has basic description

                Case "Boulders"
                    nodescr.Add(1) 'has basic description
                Case "Rock"
                    nodescr.Add(1) 'has basic description

                Case Else

                    nodescr.Add(0)

            End Select
            ' The sum covers only the sleeve codes, not the leading 2, so it is zero exactly when
            ' all descriptions are detailed.
            s += nodescr(nodescr.Count - 1)
        Next
        If s > 0 Then
            Return nodescr
        End If

        Return Nothing
    End Function
    ''' <summary>
    ''' Opens the map form only when NoMapData finds no location and the user agrees. Each entered
    ''' value goes to MapRef and is mirrored into GeneralInfo and the section 0 geometry: city to
    ''' Remarks, state to Keywords, country to Reference and street to Comments. NoMapData and the
    ''' check below read those same fields.
    ''' </summary>
    Private Sub LocationDataSearch()
        If NoMapData() Then
            Dim allProjLoc = GetAllLatLong()
            Dim m As New FRM_MapLocateNew(False, allProjLoc)
            If m.GetVals Then
                ' Longitude and latitude share one Try, so text that fails CDbl for longitude also
                ' leaves latitude unchanged, and such failures raise no message.
                Try
                    If m.LongitudeTextBox.Text IsNot Nothing Then
                        CountryLookup.Project3D.MapRef.RefLongitude = CDbl(m.LongitudeTextBox.Text)
                    End If
                    If m.LatitudeTextBox.Text IsNot Nothing Then
                        CountryLookup.Project3D.MapRef.RefLatitude = CDbl(m.LatitudeTextBox.Text)
                    End If

                Catch ex As Exception
                End Try

                If m.CityTextBox.Text IsNot Nothing Then
                    CountryLookup.Project3D.MapRef.City = m.CityTextBox.Text
                    CountryLookup.Project3D.GeneralInfo.Remarks = m.CityTextBox.Text
                    CountryLookup.Project3D.DesignSections(0).Geometry.Remarks = m.CityTextBox.Text
                End If
                If m.StateTextBox.Text IsNot Nothing Then
                    CountryLookup.Project3D.MapRef.State = m.StateTextBox.Text
                    CountryLookup.Project3D.GeneralInfo.Keywords = m.StateTextBox.Text
                    CountryLookup.Project3D.DesignSections(0).Geometry.Keywords = m.StateTextBox.Text
                End If
                If m.CountryTextBox.Text IsNot Nothing Then
                    CountryLookup.Project3D.MapRef.Country = m.CountryTextBox.Text
                    CountryLookup.Project3D.GeneralInfo.Reference = m.CountryTextBox.Text
                    CountryLookup.Project3D.DesignSections(0).Geometry.Reference = m.CountryTextBox.Text
                End If
                If m.StreetTextBox.Text IsNot Nothing Then
                    CountryLookup.Project3D.MapRef.Address = m.StreetTextBox.Text
                    CountryLookup.Project3D.GeneralInfo.Comments = m.StreetTextBox.Text
                    CountryLookup.Project3D.DesignSections(0).Geometry.Comments = m.StreetTextBox.Text
                End If
            End If

            ' Asks again if the four section 0 geometry fields are still empty after the form, for
            ' example when the form was cancelled; Yes runs HandleProjectInfoChange.
            If CountryLookup.Project3D.DesignSections(0).Geometry.Comments = "" And CountryLookup.Project3D.DesignSections(0).Geometry.Remarks = "" And CountryLookup.Project3D.DesignSections(0).Geometry.Reference = "" And CountryLookup.Project3D.DesignSections(0).Geometry.Keywords = "" Then

                Dim result = MessageBox.Show("Some of your NEW soil Project have no Location Information. Would you like to enter details now? This information is necessary to forcast similarity to other profiles. The system will search for for profiles in 100 mile radius. If less than 3 profiles are found, more profiles will be searched for. User can customize the search range. This can be located at the settings utility. ", "Soil Locations", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

                If result = vbYes Then
                    HandleProjectInfoChange()
                End If
            End If

        End If
    End Sub
    ''' <summary>
    ''' Gives the selected design section a default description when it has none and copies it to
    ''' GeneralInfo and every section. It also copies location data through ProjectInfoHelper and
    ''' converts all sections when the selected section's unit system differs from section 0's. A
    ''' failure during conversion or rebar setup raises no message.
    ''' </summary>
    Private Sub HandleProjectInfoChange()
        ' The unit system of section 0 is read first and serves as the source system for the
        ' conversion below.
        Dim unit = CountryLookup.Project3D.DesignSections(0).Geometry.UnitSystem
        Dim index As Integer
        With CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Geometry
            Dim sectionData As New ProjectData(CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Geometry, UnitConversions.SelectedLoadCase)
            ' An empty description gets the fixed text "Project Developed on " before it is copied
            ' everywhere.
            If CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Geometry.Description = "" Then CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Geometry.Description = "Project Developed on "
            CountryLookup.Project3D.GeneralInfo.Description = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Geometry.Description


            ProjectInfoHelper.CopyProjectInfoLocationData(CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Geometry, CountryLookup.Project3D.GeneralInfo)
            For index = 0 To CountryLookup.Project3D.DesignSections.GetUpperBound(0)

                CountryLookup.Project3D.DesignSections(index).Geometry.Description = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Geometry.Description
                CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).ProjectInfo.Description = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Geometry.Description
            Next

            Try
                If CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Geometry.UnitSystem <> unit Then
                    ' Unit systems are passed as index minus one; after converting, default rebars
                    ' are set up again for the project.
                    UnitConversions.ModifyUnitsNew(unit - 1, CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Geometry.UnitSystem - 1, UnitConversions.MaterialTable, True, CountryLookup.Project3D.DesignSections, True)
                    SlabDesign.SetUpAllDefaultRebars(CountryLookup.Rebars(), CountryLookup.Project3D.GeneralInfo, CountryLookup.Project3D)
                End If
            Catch ex As Exception

            End Try


        End With
    End Sub

    ''' <summary>
    ''' True only when all eight location fields, in MapRef and the section 0 geometry, are empty
    ''' and the user answers Yes; any location text or a No returns False. VB string equality treats
    ''' Nothing as empty, so unset fields count as empty.
    ''' </summary>
    Private Function NoMapData() As Boolean


        'Bring All Map in File Excluding Lat Long
        If CountryLookup.Project3D.MapRef.City = "" And CountryLookup.Project3D.MapRef.State = "" And CountryLookup.Project3D.MapRef.Address = "" And CountryLookup.Project3D.MapRef.Country = "" And
            CountryLookup.Project3D.DesignSections(0).Geometry.Remarks = "" And
            CountryLookup.Project3D.DesignSections(0).Geometry.Keywords = "" And CountryLookup.Project3D.DesignSections(0).Geometry.Reference = "" And CountryLookup.Project3D.DesignSections(0).Geometry.Comments = "" Then
            Dim result As DialogResult = MessageBox.Show("Some of your proect has no location Information. Would you like to enter details now? This information is necessary to forcast similarity to other profiles. The system will search for for profiles in 100 mile radius. If less than 3 profiles are found, more profiles will be searched for. User can customize the search range. this can be located at the settings utility", "Soil Locations Issue", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If result = DialogResult.Yes Then
                Return True

            Else
                Return False
            End If
        End If
        Return False
    End Function
    ' This program returns the most similar projects between project A (user project) and projects in the database. 
    'The locations and other info for project B are in global datatable


    Private Function GetSimilarityList() As List(Of SoilParametersGeneration.ProjectInputForGpt)
        'the lat and long of the file

        Dim filePath As String = UnitConversions.ProjectFolder & "\" & "MinProjLatLong.jsonl"
        ' The same reader instance is passed on to createsimilarprojects for the second pass.
        Dim s As New EncryptedJsonlReader
        Dim count As Integer = 0
        Dim projectlist As String = GetCurrentJsonObject()
        ' An empty export stops the search before any file is read.
        If projectlist = "{}" Or projectlist Is Nothing Then
            Return Nothing
        End If

        Dim jsonVariable As JObject = JObject.Parse(projectlist)

        ' Must run before the records are streamed, because scoring reads the Proj_* fields and
        ' My_Project_SoilData_AI that it sets.
        getProjectData(jsonVariable)
        'Get New project
        If File.Exists(filePath) Then

            ' The reader verifies the file's HMAC before handing over any line, so a wrong key or
            ' an altered file fails before any record is scored. The catch below turns that into a
            ' message, and the method then continues with the scores the list already holds.
            Try
                'Rather than reading lines first and then decrypting them I put decrytion within the reading lines worked.


                s.ReadEncryptedJsonlLines(filePath, EncryptionKey, Sub(line)
                                                                       ' count numbers the lines received, so the error
                                                                       ' message points at the record that failed; a record
                                                                       ' that throws while parsing or scoring is skipped.
                                                                       count += 1
                                                                       If Not String.IsNullOrWhiteSpace(line) Then
                                                                           Try


                                                                               Dim jsonObject As JObject = JObject.Parse(line)
                                                                               Append_Similarity_List(jsonObject)



                                                                           Catch ex As Exception
                                                                               Console.Error.WriteLine($"Error parsing line {count}: {ex.Message}")
                                                                           End Try

                                                                       End If
                                                                   End Sub)



            Catch ex As Exception
                MsgBox("No File containing Project similarity data in the Folder")



            End Try
        Else
            MsgBox("No File containing Project similarity data in " & filePath)
        End If

        ' Highest similarity comes first; OrderByDescending is stable, so equal scores keep file
        ' order.
        Projects_Similarity_check = Projects_Similarity_check.OrderByDescending(Function(p) p.similarity).ToList()

        Dim NewSimilarList As New List(Of Project_Similarity)

        Dim index = 0
        For Each line In Projects_Similarity_check
            ' Keeps up to maxNumberOfProjects records with positive similarity, in sorted order.
            ' With 50 positive scores only the first 42 survive, and zero scores, such as those
            ' from a distance factor of 0, are dropped.
            If index < maxNumberOfProjects And line.similarity > 0 Then
                NewSimilarList.Add(line)
                index += 1
            End If
        Next
        ' A second pass over the same file collects the full records for the kept ids, since the
        ' first pass stored only scores.
        Return createsimilarprojects(NewSimilarList, s, filePath, EncryptionKey)

    End Function

    ''' <summary>
    ''' Rebuilds full candidate projects for the entries in b. Each decrypted record is matched to b
    ''' by id and design section index through checkproject, then converted by createProjectFromjson
    ''' with the first pass's similarity and distance. The result is sorted by descending
    ''' Similarity, and a record that appears twice in the file yields two candidates.
    ''' </summary>
    Private Function createsimilarprojects(ByVal b As List(Of Project_Similarity), s As EncryptedJsonlReader, filepath As String, key As String) As List(Of SoilParametersGeneration.ProjectInputForGpt)
        Dim NewSimilarList As New List(Of SoilParametersGeneration.ProjectInputForGpt)

        If File.Exists(filepath) Then
            Try
                'Rather than reading lines first and then decrypting them I put decrytion within the reading lines worked.

                s.ReadEncryptedJsonlLines(filepath, key, Sub(line)
                                                             If Not String.IsNullOrWhiteSpace(line) Then
                                                                 Try


                                                                     Dim jsonObject As JObject = JObject.Parse(line)

                                                                     Dim TAg = checkproject(jsonObject, b)
                                                                     If TAg > -1 Then
                                                                         Dim ProjectInputForGpt = createProjectFromjson(jsonObject, b(TAg))
                                                                         NewSimilarList.Add(ProjectInputForGpt)
                                                                     End If

                                                                 Catch ex As Exception
                                                                     ' A record that fails to parse or convert is skipped
                                                                     ' and logged without its line number.
                                                                     Console.Error.WriteLine("Error parsing line createsimilarprojects Function ")
                                                                 End Try

                                                             End If
                                                         End Sub)

            Catch ex As Exception
                MsgBox("Unable to access list of projects for similarity search. If this is the first time you run this function then please copy csv. file'DistributedProjLatLong' to 'Documents/Soilprojects' of your computer in order to collect projects for profile generation")

            End Try
        Else
            MsgBox("Unable to access list of projects for similarity search. first Ensure that the following file '" & filepath)

        End If
        NewSimilarList = NewSimilarList.OrderByDescending(Function(p) p.Similarity).ToList
        Return NewSimilarList
    End Function


    ''' <summary>
    ''' Linear search for the record's id and design section index in b; returns the first matching
    ''' position, or -1 when the record was not kept.
    ''' </summary>
    Private Function checkproject(json As JObject, b As List(Of Project_Similarity)) As Integer

        Dim id = json.Value(Of Integer)(map_params.project_Id)
        Dim design_section_index = json.Value(Of Integer)(map_params.design_section_index)
        For I = 0 To b.Count - 1
            If id = b(I).id And design_section_index = b(I).design_section_index Then
                Return I
            End If
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Layers come from GenerateSoilFromJson. Name and location are read inside a Try, so a failure
    ''' at one field leaves that field and the ones after it as Nothing, and the project is still
    ''' returned.
    ''' </summary>
    Private Function createProjectFromjson(json As JObject, b As Project_Similarity) As SoilParametersGeneration.ProjectInputForGpt
        Dim s = GenerateSoilFromJson(json)
        ' Create a Dictionary to hold the project details
        Dim project As New SoilParametersGeneration.ProjectInputForGpt() With {
       .Similarity = b.similarity,
           .Distance = b.distance,
       .Soils = s
   }

        Try
            project.Name = json.Value(Of String)(InputMapParams.Project_Name)
            project.Country = json.Value(Of String)(InputMapParams.Project_Country)
            project.State = json.Value(Of String)(InputMapParams.Project_State)
            project.City = json.Value(Of String)(InputMapParams.Project_City)
            project.Address = json.Value(Of String)(InputMapParams.Project_Address)
        Catch ex As Exception

        End Try



        Return project
    End Function
    ''' <summary>
    ''' Turns one record's fitted-soil block into layers. Every field is a parallel array under a
    ''' key built from OneDArrayLocationFittedSoilDeg, indexed by position in the Description array.
    ''' Two builds exist, and the test below picks one of them from the record's two ratios.
    ''' </summary>
    Private Function GenerateSoilFromJson(json As JObject) As List(Of Soil_Train_In)
        'Note this is not well developed yet. In our case we will have a user defined soil always. Thus we do not need to go through all this.
        'in which case we wil not even need the jason object


#Region "Initial soil list"
        Dim listofsoil As New List(Of Soil_Train_In)
        ' A top-level value under the array key name, read as text; used only as ProjectSource in
        ' the first build, and empty when absent.
        Dim InputDataBoxID As String = json.Value(Of String)(OneDArrayLocationFittedSoilDeg & "SoilName")
        If InputDataBoxID Is Nothing Then
            InputDataBoxID = ""
        Else
            InputDataBoxID = InputDataBoxID
        End If

        ' A record without this block makes the next line throw. Inside the reader callbacks that
        ' is caught and the record is skipped, but for the current project it propagates out of
        ' getProjectData.
        Dim SoilInfo = json(OneDArrayLocationFittedSoilDeg)
        Dim SoilName = SoilInfo(OneDArrayLocationFittedSoilDeg & "SoilName").ToObject(Of String())
        Dim Description = SoilInfo(map_params.Soil_Description).ToObject(Of String())
        Dim SoilTypeString = SoilInfo(OneDArrayLocationFittedSoilDeg & "soilType").ToObject(Of String())
        ' Numbers are read as Double arrays and later assigned to the string properties of
        ' SoilVariables, which turns them into text.
        Dim phi = SoilInfo(OneDArrayLocationFittedSoilDeg & "Phi").ToObject(Of Double())
        Dim sub_su = SoilInfo(OneDArrayLocationFittedSoilDeg & "Su").ToObject(Of Double())
        Dim sub_app_cohesion = SoilInfo(OneDArrayLocationFittedSoilDeg & "App_Cohesion").ToObject(Of Double())
        Dim subGammaTot = SoilInfo(OneDArrayLocationFittedSoilDeg & "GammaTot").ToObject(Of Double())
        Dim Soil_E = SoilInfo(OneDArrayLocationFittedSoilDeg & "E_Soil").ToObject(Of Double())
        Dim sub_trueco = SoilInfo(OneDArrayLocationFittedSoilDeg & "E_Soils").ToObject(Of Double())
        Dim So = SoilInfo(OneDArrayLocationFittedSoilDeg & "K_o").ToObject(Of Double())
        Dim Mfact = SoilInfo(OneDArrayLocationFittedSoilDeg & "K_o").ToObject(Of Double())
        Dim RockType = SoilInfo(OneDArrayLocationFittedSoilDeg & "RockType").ToObject(Of Integer())
        Dim Rockname = SoilInfo(OneDArrayLocationFittedSoilDeg & "RockTypeName").ToObject(Of String())
        Dim rock_quality = SoilInfo(OneDArrayLocationFittedSoilDeg & map_params.rock_quality).ToObject(Of Double())
        Dim rqd = SoilInfo(OneDArrayLocationFittedSoilDeg & map_params.rqd).ToObject(Of Double())
        Dim unconfined_compressive_strength = SoilInfo(OneDArrayLocationFittedSoilDeg & map_params.UnconfinedCompressiveStrength).ToObject(Of Double())
        ' The three bond arrays use map_params keys without the OneDArrayLocationFittedSoilDeg
        ' prefix.
        Dim tieback_bond = SoilInfo(map_params.tieback_bond).ToObject(Of Double())
        Dim soil_nail_bond = SoilInfo(map_params.soil_nail_bond).ToObject(Of Double())
        Dim concrete_bond = SoilInfo(map_params.concrete_bond).ToObject(Of Double())

        Dim soil1 = json(map_params.Fitted_Soil1)
        ' These two ratios from the Fitted_Soil1 block decide which build runs.
        Dim FittedSoilRatio = soil1.Value(Of Double)(map_params.fitted_soil_ratio)
        Dim depthRatio As Double = soil1.Value(Of Double)(map_params.soil_layer_depth_modification_ratio)
#End Region


        ' This build runs when the fitted ratio is at least as near 1 as the depth ratio, and its
        ' layers carry depthRatio and the ProjectSource. For example, fitted 1.1 and depth 1.5
        ' take this build with FittedSoilRatio 1.5, while fitted 2.0 and depth 1.2 skip it, and
        ' the later build stores 2.0.
        If Not (Math.Abs(1 - FittedSoilRatio) > Math.Abs(1 - depthRatio)) Then
            Try
                Dim secondlayer = json(map_params.Main_Soil)
                Dim SoilName2 = SoilInfo(OneDArrayLocationFittedSoilDeg & "SoilName").ToObject(Of String())
                Dim Description2 = SoilInfo(map_params.Soil_Description).ToObject(Of String())
                Dim SoilTypeString2 = SoilInfo(OneDArrayLocationFittedSoilDeg & "soilType").ToObject(Of String())
                Dim phi2 = SoilInfo(OneDArrayLocationFittedSoilDeg & "Phi").ToObject(Of Double())
                Dim sub_su2 = SoilInfo(OneDArrayLocationFittedSoilDeg & "Su").ToObject(Of Double())
                Dim sub_app_cohesion2 = SoilInfo(OneDArrayLocationFittedSoilDeg & "App_Cohesion").ToObject(Of Double())
                Dim subGammaTot2 = SoilInfo(OneDArrayLocationFittedSoilDeg & "GammaTot").ToObject(Of Double())
                Dim Soil_E2 = SoilInfo(OneDArrayLocationFittedSoilDeg & "E_Soil").ToObject(Of Double())
                Dim sub_trueco2 = SoilInfo(OneDArrayLocationFittedSoilDeg & "E_Soils").ToObject(Of Double())
                Dim So2 = SoilInfo(OneDArrayLocationFittedSoilDeg & "K_o").ToObject(Of Double())
                Dim Mfact2 = SoilInfo(OneDArrayLocationFittedSoilDeg & "K_o").ToObject(Of Double())
                Dim RockType2 = SoilInfo(OneDArrayLocationFittedSoilDeg & "RockType").ToObject(Of Integer())
                Dim Rockname2 = SoilInfo(OneDArrayLocationFittedSoilDeg & "RockTypeName").ToObject(Of String())
                Dim rock_quality2 = SoilInfo(OneDArrayLocationFittedSoilDeg & map_params.rock_quality).ToObject(Of Double())
                Dim rqd2 = SoilInfo(OneDArrayLocationFittedSoilDeg & map_params.rqd).ToObject(Of Double())
                Dim unconfined_compressive_strength2 = SoilInfo(OneDArrayLocationFittedSoilDeg & map_params.UnconfinedCompressiveStrength).ToObject(Of Double())
                Dim tieback_bond2 = SoilInfo(map_params.tieback_bond).ToObject(Of Double())
                Dim soil_nail_bond2 = SoilInfo(map_params.soil_nail_bond).ToObject(Of Double())
                Dim concrete_bond2 = SoilInfo(map_params.concrete_bond).ToObject(Of Double())

                ' An exception from a short array ends this loop inside the Try. Layers already
                ' added stay, and the check below returns such a non-empty partial list.
                For I = 0 To Enumerable.Count(Description) - 1

                    Dim soil_out As New Soil_Train_In With {
                        .Name = SoilName2(I),
                 .Description = Description2(I),
                        .FittedSoilRatio = depthRatio,
                        .Type = SoilTypeString2(I),
                        .ProjectSource = InputDataBoxID,
                        .SoilTrain_out = New SoilVariables With {
                       .E_soil = Soil_E2(I),
                             .SU = sub_su2(I),
                             .Phi = phi2(I),
                             .Cohesion = sub_app_cohesion2(I),
                             .Ko = So2(I),
                             .GammaTot = subGammaTot2(I),
                             .MFactor = Mfact2(I)
                             },
                         .RockProfile = New RockProfile With {
                             .Exists = Rockname2(I) <> NotAvailable,
                             .RockType = RockType2(I),
                             .RockTypeName = Rockname2(I),
                             .rqd = rqd2(I),
                             .rock_quality = rock_quality2(I),
                         .unconfined_compressive_strength = unconfined_compressive_strength2(I)},
                             .BondParameters = New BondParameters With {
                        .tieback_bond = tieback_bond2(I),
                        .soil_nail_bond = soil_nail_bond2(I),
                        .concrete_bond = concrete_bond2(I)
                 }
                }

                    listofsoil.Add(soil_out)

                Next
            Catch ex As Exception
            End Try

        End If

        ' The second build runs only when the first was skipped or produced no layers.
        If listofsoil.Count > 0 Then
            Return listofsoil
        End If

        listofsoil.Clear()

        ' There is no Try here, so a parallel array shorter than Description throws to the caller;
        ' ProjectSource stays Nothing in this build.
        For I = 0 To Enumerable.Count(Description) - 1

            Dim soil_out As New Soil_Train_In With {
                    .Name = SoilName(I),
                .Description = Description(I),
                    .FittedSoilRatio = FittedSoilRatio,
                    .Type = SoilTypeString(I),
             .SoilTrain_out = New SoilVariables With {
                    .E_soil = Soil_E(I),
                    .SU = sub_su(I),
                    .Phi = phi(I),
                    .Cohesion = sub_app_cohesion(I),
                    .Ko = So(I),
                    .GammaTot = subGammaTot(I),
                    .MFactor = Mfact(I)
                    },
                .RockProfile = New RockProfile With {
                    .Exists = Rockname(I) <> NotAvailable,
                    .RockType = RockType(I),
                    .RockTypeName = Rockname(I),
                    .rqd = rqd(I),
                    .rock_quality = rock_quality(I),
                    .unconfined_compressive_strength = unconfined_compressive_strength(I)},
                .BondParameters = New BondParameters With {
              .tieback_bond = tieback_bond(I),
              .soil_nail_bond = soil_nail_bond(I),
              .concrete_bond = concrete_bond(I)
               }
                }

            listofsoil.Add(soil_out)

        Next
        Return listofsoil


    End Function

    ''' <summary>
    ''' One layer list per project, added by addtosoiols at the same index as its name in
    ''' ListOfProjectsnames.
    ''' </summary>
    Public SoilData As New List(Of List(Of Soil_Train_In))


    ''' <summary>
    ''' Scores one record and appends it to Projects_Similarity_check: the soil similarity is
    ''' multiplied by GetDistanceFactor of its distance, and the flag records whether that factor is
    ''' positive. For example, similarity 0.8 at 10 km gives a factor of 10.1 − 4.3·ln 10 ≈ 0.199
    ''' and a stored score of about 0.159.
    ''' </summary>
    Public Sub Append_Similarity_List(InputObject As JObject)
        ' With LimitDistance the distance is checked first, so records beyond MaxDistanceKM are
        ' never scored; without it every record is scored.
        If LimitDistance Then
            Dim d = getDistance(InputObject)
            If d <= MaxDistanceKM Then
                Dim s = getSimilarityVal(InputObject)
                Dim DistanceFactor = GetDistanceFactor(d)
                Dim DistanceSim = GetDistanceFactor(d) > 0
                Dim id_in = InputObject.Value(Of Integer)("id")
                Dim design_section_index = InputObject.Value(Of Integer)(".design_section_index")
                s = s * DistanceFactor
                Projects_Similarity_check.Add(New Project_Similarity(id_in, design_section_index, s, d, DistanceSim))
            End If

        Else

            Dim s = getSimilarityVal(InputObject)
            Dim d = getDistance(InputObject)
            Dim DistanceFactor = GetDistanceFactor(d)
            Dim DistanceSim = GetDistanceFactor(d) > 0
            Dim id_in = InputObject.Value(Of Integer)("id")
            Dim design_section_index = InputObject.Value(Of Integer)(".design_section_index")
            s = s * DistanceFactor
            Projects_Similarity_check.Add(New Project_Similarity(id_in, design_section_index, s, d, DistanceSim))
        End If
    End Sub

    ''' <summary>
    ''' Scores from the first pass; GetSimilarityList sorts this list by descending similarity and
    ''' picks the leading entries.
    ''' </summary>
    Public Projects_Similarity_check As New List(Of Project_Similarity)


    ''' <summary>
    ''' Haversine distance in km from the record's coordinates to the current project's. Returns
    ''' 999999 when the coordinates cannot be read or either point is exactly (0, 0). VB's And binds
    ''' tighter than Or, so the test below reads as record at (0, 0) Or project at (0, 0).
    ''' </summary>
    Private Function getDistance(json As JObject) As Double
        Dim lat As Double = 0
        Dim lon As Double = 0
        Try
            lat = json.Value(Of Double)(map_params.Proj_Latitude)
            lon = json.Value(Of Double)(map_params.Project_Longitude)
        Catch ex As Exception
            Return 999999
        End Try


        'Compare Long Lat For grading
        If lat = lon And lat = 0 Or Proj_Latitude = Proj_Longitude And Proj_Longitude = 0 Then Return 999999
        Dim ProjectId = json.Value(Of String)("Project_Id")

        Dim distance = GetDistanceKm(lat, lon, Proj_Latitude, Proj_Longitude)

        Return distance
    End Function

    ''' <summary>
    ''' Soil similarity of one record to the current project, before distance weighting. It returns
    ''' 0 when any layer's GammaTot exceeds 15000, and 3 for an out-of-range fitted ratio or a
    ''' differing pile type. Otherwise it may rescale the record's layer strengths toward the
    ''' preferred ratio range, scores layers by similarityMode, and scales the result by the
    ''' pile-type modifier and PenaltyForAdjustmentBelowMinRatio.
    ''' </summary>
    Private Function getSimilarityVal(json As JObject) As Double
        Dim x As Double
        Dim ProjectId As String


        Dim step1 = json(map_params.Project_Data)
        ProjectId = step1.Value(Of String)(map_params.Project_Id)
        Dim tie_backdata As Boolean = step1.Value(Of Boolean)(map_params.tie_back_data)
        Dim latitude As Double = step1.Value(Of Double)(map_params.Proj_Latitude)
        Dim longitude As Double = step1.Value(Of Double)(map_params.Proj_Longitude)
        Dim pileType As Double = step1.Value(Of Double)(map_params.Proj_Pile_Type)
        Dim pileDepth As Double = step1.Value(Of Double)(map_params.Proj_Pile_Depth)
        Dim pileElevation As Double = step1.Value(Of Double)(map_params.Proj_Pile_Elevation)
        Dim groundElevation As Double = step1.Value(Of Double)(map_params.Proj_Ground_Elevation)
        Dim pileArea As Double = step1.Value(Of Double)(map_params.Proj_Pile_Area)
        Dim pilePerimeter As Double = step1.Value(Of Double)(map_params.Proj_Pile_Perimeter)


        ' Layers are built fresh from the record here, so the rescaling below changes only these
        ' new objects.
        Dim SoilList = GenerateSoilFromJson(json)
        If Not SoilList Is Nothing Then
            ' Any layer whose GammaTot parses above 15000 gives score 0; values that do not parse
            ' are ignored.
            Dim step2 As Double = 15000
            For Each I In SoilList
                Dim gamma As Double
                If Double.TryParse(I.SoilTrain_out.GammaTot, gamma) Then
                    If gamma > step2 Then Return 0
                End If
            Next
        End If
        ' Of the two best-fit ratios, the one farther from 1 is kept: ratio1 0.5 and ratio2 1.2
        ' give ratio2 = 0.5, and on a tie ratio2 stays.
        Dim ratio1 = step1.Value(Of Double)(map_params.BestFitlayer1)
        Dim ratio2 = step1.Value(Of Double)(map_params.BestFitlayer2)
        If Math.Abs(1 - ratio1) > Math.Abs(1 - ratio2) Then ratio2 = ratio1

        ' These rejections return 3 before any scoring, for example for ratio 0, or for 6.0 with
        ' the default MaxPrefRatio of 5.02.
        If ratio2 <= 0 Then Return 3
        If ratio2 > MaxPrefRatio Then Return 3

        ' Below MinPrefRatio the layers are scaled up by MinPrefRatio over the ratio. Ratio 1.0
        ' gives a factor of 1.55, so Cohesion, SU and E_soil grow by 1.55 and Phi follows the
        ' angle rule of MultiplyStringValueTanToDeg. Ratios under MinPrefRationForMinRatio, such
        ' as 0.1, are rejected.
        If ratio2 < MinPrefRatio Then
            If AllowAdjustmentBelowMinRatio Then
                If ratio2 < MinPrefRationForMinRatio Then Return 3

                Dim ratio_adj = MinPrefRatio / ratio2
                For Each soil_sent In SoilList
                    If soil_sent.SoilTrain_out IsNot Nothing Then
                        Dim s As String
                        s = soil_sent.SoilTrain_out.Cohesion : MultiplyStringValue(s, ratio_adj) : soil_sent.SoilTrain_out.Cohesion = s
                        s = soil_sent.SoilTrain_out.SU : MultiplyStringValue(s, ratio_adj) : soil_sent.SoilTrain_out.SU = s
                        s = soil_sent.SoilTrain_out.E_soil : MultiplyStringValue(s, ratio_adj) : soil_sent.SoilTrain_out.E_soil = s
                        s = soil_sent.SoilTrain_out.Phi : MultiplyStringValueTanToDeg(s, ratio_adj) : soil_sent.SoilTrain_out.Phi = s

                    End If
                    Dim rock = soil_sent.RockProfile


                Next

                Dim penalty = PenaltyForAdjustmentBelowMinRatio * (MinPrefRatio - ratio2) / (MinPrefRatio)

            Else
                Return 3
            End If

        ElseIf ratio2 > 3.179 Then
            ' This is added in case G.P.T wants to modify the strength parameters to match the new sections
            Dim ratio_inserse = 1 / ratio2
            ' Ratios above 3.179, up to MaxPrefRatio, scale the same values down by the inverse,
            ' so ratio 4 multiplies them by 0.25. Between MinPrefRatio and 3.179 the layers are
            ' left as they are.
            For Each sent In SoilList
                If sent.SoilTrain_out IsNot Nothing Then
                    Dim s As String
                    s = sent.SoilTrain_out.Cohesion : MultiplyStringValue(s, ratio_inserse) : sent.SoilTrain_out.Cohesion = s
                    s = sent.SoilTrain_out.SU : MultiplyStringValue(s, ratio_inserse) : sent.SoilTrain_out.SU = s
                    s = sent.SoilTrain_out.E_soil : MultiplyStringValue(s, ratio_inserse) : sent.SoilTrain_out.E_soil = s
                    s = sent.SoilTrain_out.Phi : MultiplyStringValueTanToDeg(s, ratio_inserse) : sent.SoilTrain_out.Phi = s

                End If
                Dim rock = sent.RockProfile
            Next
        End If
        Dim modifier As Double = 1

        ' With AllowOnlyExactPileType, the record is rejected with 3 unless the ProjectId text
        ' read above equals Proj_installation_method; without it, the score is later multiplied by
        ' 0.51.
        If AllowOnlyExactPileType Then
            If ProjectId <> Proj_installation_method Then
                Return 3

            End If
        Else
            modifier = 0.51
        End If

        Select Case similarityMode
            Case SimilarityMode_BasicDescription
                ' Mode 0 pairs layers by position and counts pairs whose types are equal or where
                ' one contains the other, case-sensitive: [Clay, Sand] against [Clay, Silty Sand]
                ' scores 2. My_Project_SoilData_AI needs at least as many layers as the record, or
                ' indexing throws and the caller skips the record.
                For I = 0 To SoilList.Count - 1
                    If SoilList(I).Type = My_Project_SoilData_AI(I).Type Or SoilList(I).Type.Contains(My_Project_SoilData_AI(I).Type) Or My_Project_SoilData_AI(I).Type.Contains(SoilList(I).Type) Then
                        x += 1
                    End If

                Next

            Case SimilarityMode_DetailedDescriptionOnly
                Dim x1 = 0.0
                ' Mode 1 matches greedily: each record layer takes the highest-scoring unused
                ' project layer whose type matches ignoring case or by containment, and each
                ' project layer can be used only once. The best description scores are summed, not
                ' averaged, so records with more layers can score higher.
                Dim matchedIndices As New HashSet(Of Integer)
                For I = 0 To SoilList.Count - 1
                    Dim bestSimilarity = 0.0
                    Dim bestMatchIndex = -1


                    For j = 0 To My_Project_SoilData_AI.Count - 1
                        If matchedIndices.Contains(j) Then Continue For

                        Dim isTypeMatch As Boolean = False
                        If SoilList(I).Type = My_Project_SoilData_AI(j).Type Then
                            isTypeMatch = True
                        ElseIf SoilList(I).Type.ToLower.Contains(My_Project_SoilData_AI(j).Type.ToLower()) Then

                            isTypeMatch = True
                        ElseIf My_Project_SoilData_AI(j).Type.ToLower.Contains(SoilList(I).Type.ToLower()) Then
                            isTypeMatch = True
                        End If

                        If isTypeMatch Then

                            ' A generic description of the record layer is replaced by standard
                            ' text before comparison; this changes the layer inside SoilList.
                            ExpandOnSoilDescriptions(SoilList(I))


                            Dim similarity = FRM_Complete_Soil_Description.DescriptionCheckerFor2Soils(SoilList(I).Description, My_Project_SoilData_AI(j).Description)


                            Dim soilTypeName = SoilList(I).Type.ToLower

                            Select Case soilTypeName
                                ' Two rock layers are compared only when NameStartsFromRockForSoil
                                ' gives the same answer for both; otherwise this project layer is
                                ' skipped.
                                Case "rock"
                                    Dim s As Boolean = FRM_Complete_Soil_Description.NameStartsFromRockForSoil(SoilList(I).Type, SoilList(I).Description)
                                    Dim s1 As Boolean = FRM_Complete_Soil_Description.NameStartsFromRockForSoil(My_Project_SoilData_AI(j).Type, My_Project_SoilData_AI(j).Description)
                                    If s <> s1 Then
                                        isTypeMatch = False
                                        Continue For
                                    End If
                                Case "cohesive"

                                Case "Soil"

                                Case Else

                            End Select


                            If similarity > bestSimilarity Then
                                bestSimilarity = similarity
                                bestMatchIndex = j
                            End If
                        End If
                    Next

                    If bestMatchIndex >= 0 Then
                        ' A layer adds to the score and uses up its partner only when its best
                        ' score is positive.
                        If bestSimilarity > 0 Then
                            x1 += bestSimilarity
                            matchedIndices.Add(bestMatchIndex)
                        End If
                    End If

                Next
                x = x1

            Case SimilarityMode_DetainedDescriptionWithGoodGeotechData

                ' Mode 2 uses the same greedy pairing, but requires exact, case-sensitive type
                ' equality and divides the sum by the number of record layers. Best scores of 0.9
                ' and 0.6, with one of three layers unmatched, give 0.5. The three adders stay 0,
                ' so each total equals its description score.
                Dim x1 = 0.0
                Dim matchedIndices As New HashSet(Of Integer)
                For I = 0 To SoilList.Count - 1
                    Dim bestSimilarity = 0.0
                    Dim bestMatchIndex = -1


                    For j = 0 To My_Project_SoilData_AI.Count - 1
                        If matchedIndices.Contains(j) Then Continue For

                        Dim isTypeMatch As Boolean = False
                        If SoilList(I).Type = My_Project_SoilData_AI(j).Type Then isTypeMatch = True


                        If isTypeMatch Then
                            ExpandOnSoilDescriptions(SoilList(I))

                            Dim similarity = FRM_Complete_Soil_Description.DescriptionCheckerFor2Soils(SoilList(I).Description, My_Project_SoilData_AI(j).Description)

                            'Now lets consider Geotechnical parameters
                            Dim Adder_due_to_similarity1 = 0.0
                            Dim Adder_due_to_similarity2 = 0.0
                            Dim Adder_due_to_similarity3 = 0.0
                            Dim soilTypeName = SoilList(I).Type.ToLower


                            Select Case soilTypeName
                                Case "rock"
                                    Dim s As Boolean = FRM_Complete_Soil_Description.NameStartsFromRockForSoil(SoilList(I).Type, SoilList(I).Description)
                                    Dim s1 As Boolean = FRM_Complete_Soil_Description.NameStartsFromRockForSoil(My_Project_SoilData_AI(j).Type, My_Project_SoilData_AI(j).Description)
                                    If s <> s1 Then
                                        isTypeMatch = False
                                        Continue For
                                    End If
                                Case "cohesive"

                                Case "Soil"

                            End Select
                            Dim total = similarity + Adder_due_to_similarity1 + Adder_due_to_similarity2 + Adder_due_to_similarity3


                            If total > bestSimilarity Then
                                bestSimilarity = total
                                bestMatchIndex = j
                            End If
                        End If
                    Next

                    ' bestMatchIndex is set only when a total above 0 was found, so an unmatched
                    ' layer adds nothing and uses up no partner.
                    If bestMatchIndex >= 0 Then
                        x1 += bestSimilarity
                        matchedIndices.Add(bestMatchIndex)
                    End If

                Next
                If SoilList.Count > 0 Then
                    x = x1 / SoilList.Count
                End If
        End Select

        ' Final scaling uses modifier 1 and penalty 0.17 by default, so the mode 2 average of 0.5
        ' above becomes 0.085 before distance weighting.
        x *= modifier
        x *= PenaltyForAdjustmentBelowMinRatio
        Return x
    End Function

    ''' <summary>
    ''' Scores a record from its pile block and soil arrays directly, building both its listed
    ''' layers and its fitted layers with the rules of getSimilarityVal. On success it stores the
    ''' layers through addtosoiols. Unlike getSimilarityVal, it checks the record's own fitted
    ''' ratio, and in mode 2 it zeroes the description scores of weak clay and sand layers.
    ''' </summary>
    Private Function getSimilarityToProj(json As JObject) As Double
        Dim x As Double
        Dim locationPart1 As String = json.Value(Of String)("")
        Dim locationPart2 As String = json.Value(Of String)("")
        Dim locationPart3 As String = json.Value(Of String)("")
        Dim projectSource As String = json.Value(Of String)("")

        Dim lat As Double
        Try
            If GetNewLatLong Then
                lat = json.Value(Of Double)("")
            Else
                Dim oldLat As Double = json.Value(Of Double)("")
                If oldLat = 0 Or oldLat = Math.Truncate(oldLat) Then
                    lat = json.Value(Of Double)("")
                Else
                    lat = json.Value(Of Double)("")
                End If
            End If
        Catch ex As Exception
        End Try

        Dim lon As Double
        Try
            If GetNewLatLong Then
                lon = json.Value(Of Double)("")
            Else
                Dim oldLon As Double = json.Value(Of Double)("")
                If oldLon = 0 Or oldLon = Math.Truncate(oldLon) Then
                    lon = json.Value(Of Double)("")
                Else
                    lon = json.Value(Of Double)("")
                End If
            End If
        Catch ex As Exception
        End Try

        Dim comment As String = json.Value(Of String)("")
        Dim hasLocation As Boolean = False
        If comment.ToLower.Contains("") Then
            comment = comment
        End If

        ' Location parts are appended to the latest entry of ListOfProjectsnames, and a part equal
        ' to one already added is skipped.
        If locationPart1 <> "" Then
            If Not hasLocation Then
                hasLocation = True
                ListOfProjectsnames(ListOfProjectsnames.Count - 1) &= ""
            End If
            ListOfProjectsnames(ListOfProjectsnames.Count - 1) &= locationPart1
        End If
        If locationPart2 <> "" And locationPart2 <> locationPart1 Then
            If Not hasLocation Then
                ListOfProjectsnames(ListOfProjectsnames.Count - 1) &= ""
            Else
                ListOfProjectsnames(ListOfProjectsnames.Count - 1) &= ""
            End If
            ListOfProjectsnames(ListOfProjectsnames.Count - 1) &= locationPart2
        End If
        If locationPart3 <> "" And locationPart3 <> locationPart2 And locationPart3 <> locationPart1 Then
            If Not hasLocation Then
                ListOfProjectsnames(ListOfProjectsnames.Count - 1) &= ""
            Else
                ListOfProjectsnames(ListOfProjectsnames.Count - 1) &= ""
            End If
            ListOfProjectsnames(ListOfProjectsnames.Count - 1) &= locationPart3
        End If
        If comment <> "" And comment <> "" Then
            If Not hasLocation Then
                ListOfProjectsnames(ListOfProjectsnames.Count - 1) &= ""
            Else
                ListOfProjectsnames(ListOfProjectsnames.Count - 1) &= ""
            End If
            ListOfProjectsnames(ListOfProjectsnames.Count - 1) &= comment
        End If
        If hasLocation Then
            ListOfProjectsnames(ListOfProjectsnames.Count - 1) &= ""
        End If

        Dim pile = json("")
        Dim installation_method As String = pile.Value(Of String)("")
        Dim tip_plugged As Boolean = pile.Value(Of Boolean)("")
        Dim L As Double = pile.Value(Of Double)("")
        Dim EA As Double = pile.Value(Of Double)("")
        Dim A_toe As Double = pile.Value(Of Double)("")
        Dim P_shaft As Double = pile.Value(Of Double)("")
        Dim Deq As Double = pile.Value(Of Double)("")
        Dim L_over_D As Double = pile.Value(Of Double)("")
        Dim water_elevation As Double = pile.Value(Of Double)("")
        Dim ground_elevation As Double = pile.Value(Of Double)("")

        Dim soils = json("")
        Dim phi = soils("").ToObject(Of Double())
        Dim descriptions = soils("").ToObject(Of String())
        Dim su = soils("").ToObject(Of Double())
        Dim cohesion = soils("").ToObject(Of Double())
        Dim gammaTot = soils("").ToObject(Of Double())
        Dim eSoil = soils("").ToObject(Of Double())
        Dim trueCohesion = soils("").ToObject(Of Double())
        Dim ko = soils("").ToObject(Of Double())
        Dim types = soils("").ToObject(Of String())
        Dim names = soils("").ToObject(Of String())
        ' rockExists is filled from rockNames, an empty name meaning no rock, and must be as long
        ' as the layer arrays used in the builds below.
        Dim rockExists As New List(Of Boolean)
        Dim rockTypes = soils("").ToObject(Of Integer())
        Dim rqd = soils("").ToObject(Of Double())
        Dim rockQuality = soils("").ToObject(Of Double())
        Dim rockNames = soils("").ToObject(Of String())
        For Each rockName In rockNames
            If rockName = "" Then
                rockExists.Add(False)
            Else
                rockExists.Add(True)
            End If
        Next
        Dim mFactor = soils("").ToObject(Of Double())
        ' fittedRatio stays 0 when it cannot be read, which later rejects the record with 3.
        Dim fittedRatio As Double = 0
        Try
            fittedRatio = pile.Value(Of Double)("")
        Catch ex As Exception
        End Try

        Dim allSoils As New List(Of Soil_Train_In)
        For I = 0 To Enumerable.Count(descriptions) - 1
            Dim soil_out As New Soil_Train_In With {
                .Name = names(I),
                .Description = descriptions(I),
                .FittedSoilRatio = fittedRatio,
                .Type = types(I),
                .ProjectSource = projectSource,
                .SoilTrain_out = New SoilVariables With {
                    .E_soil = eSoil(I),
                    .SU = su(I),
                    .Phi = phi(I),
                    .Cohesion = cohesion(I),
                    .Ko = ko(I),
                    .GammaTot = gammaTot(I),
                    .MFactor = mFactor(I)
                },
                .RockProfile = New RockProfile With {
                    .Exists = rockExists(I),
                    .RockType = rockTypes(I),
                    .RockTypeName = rockNames(I),
                    .rqd = rqd(I),
                    .rock_quality = rockQuality(I)
                }
            }
            ' Only consecutive layers with the same Name and Description collapse, so names A, A,
            ' B, A give A, B, A.
            If allSoils.Count > 0 Then
                If Not (allSoils(allSoils.Count - 1).Name = soil_out.Name And allSoils(allSoils.Count - 1).Description = soil_out.Description) Then
                    allSoils.Add(soil_out)
                End If
            Else
                allSoils.Add(soil_out)
            End If
        Next

        ' The value arrays are replaced by those of the fitted block, while names, descriptions
        ' and types stay from the listed soils. If reading fails partway, the arrays not yet
        ' replaced keep their listed values, so the fitted layers may mix both sources.
        Try
            Dim fittedLayer = json("")
            phi = fittedLayer("").ToObject(Of Double())
            su = fittedLayer("").ToObject(Of Double())
            cohesion = fittedLayer("").ToObject(Of Double())
            gammaTot = fittedLayer("").ToObject(Of Double())
            eSoil = fittedLayer("").ToObject(Of Double())
            trueCohesion = fittedLayer("").ToObject(Of Double())
            ko = fittedLayer("").ToObject(Of Double())
            mFactor = soils("").ToObject(Of Double())
            rockTypes = fittedLayer("").ToObject(Of Integer())
            rqd = fittedLayer("").ToObject(Of Double())
            rockQuality = fittedLayer("").ToObject(Of Double())
            rockNames = fittedLayer("").ToObject(Of String())
            rockExists.Clear()
            For Each rockName In rockNames
                If rockName = "" Then
                    rockExists.Add(False)
                Else
                    rockExists.Add(True)
                End If
            Next
        Catch ex As Exception
        End Try

        Dim fittedSoils As New List(Of Soil_Train_In)
        For I = 0 To Enumerable.Count(descriptions) - 1
            Dim soil_out As New Soil_Train_In With {
                .Name = names(I),
                .Description = descriptions(I),
                .FittedSoilRatio = fittedRatio,
                .Type = types(I),
                .SoilTrain_out = New SoilVariables With {
                    .E_soil = eSoil(I),
                    .SU = su(I),
                    .Phi = phi(I),
                    .Cohesion = cohesion(I),
                    .Ko = ko(I),
                    .GammaTot = gammaTot(I),
                    .MFactor = mFactor(I)
                },
                .RockProfile = New RockProfile With {
                    .Exists = rockExists(I),
                    .RockType = rockTypes(I),
                    .RockTypeName = rockNames(I),
                    .rqd = rqd(I),
                    .rock_quality = rockQuality(I)
                }
            }
            If fittedSoils.Count > 0 Then
                If Not (fittedSoils(fittedSoils.Count - 1).Name = soil_out.Name And fittedSoils(fittedSoils.Count - 1).Description = soil_out.Description) Then
                    fittedSoils.Add(soil_out)
                End If
            Else
                fittedSoils.Add(soil_out)
            End If
        Next

        ' The same ratio checks and rescaling as in getSimilarityVal, applied to the fitted layers
        ' only.
        If fittedRatio <= 0 Then Return 3
        If fittedRatio > MaxPrefRatio Then Return 3

        If fittedRatio < MinPrefRatio Then
            If AllowAdjustmentBelowMinRatio Then
                If fittedRatio < MinPrefRationForMinRatio Then Return 3

                Dim ratio_adj = MinPrefRatio / fittedRatio
                For Each soil_sent In fittedSoils
                    If soil_sent.SoilTrain_out IsNot Nothing Then
                        Dim s As String
                        s = soil_sent.SoilTrain_out.Cohesion : MultiplyStringValue(s, ratio_adj) : soil_sent.SoilTrain_out.Cohesion = s
                        s = soil_sent.SoilTrain_out.SU : MultiplyStringValue(s, ratio_adj) : soil_sent.SoilTrain_out.SU = s
                        s = soil_sent.SoilTrain_out.E_soil : MultiplyStringValue(s, ratio_adj) : soil_sent.SoilTrain_out.E_soil = s
                        s = soil_sent.SoilTrain_out.Phi : MultiplyStringValueTanToDeg(s, ratio_adj) : soil_sent.SoilTrain_out.Phi = s
                    End If
                    Dim rock = soil_sent.RockProfile
                Next

                Dim penalty = PenaltyForAdjustmentBelowMinRatio * (MinPrefRatio - fittedRatio) / (MinPrefRatio)
            Else
                Return 3
            End If
        End If

        Dim modifier As Double = 1
        If AllowOnlyExactPileType Then
            If installation_method <> Proj_installation_method Then
                Return 3
            End If
        Else
            modifier = 0.51
        End If

        Select Case similarityMode
            Case SimilarityMode_BasicDescription
                ' Mode 0 here loops over the length of phi and uses that index for types and
                ' My_Project_SoilData_AI, so both must be at least as long.
                For I = 0 To phi.Length - 1
                    If types(I) = My_Project_SoilData_AI(I).Type Or types(I).Contains(My_Project_SoilData_AI(I).Type) Or My_Project_SoilData_AI(I).Type.Contains(types(I)) Then
                        x += 1
                    End If
                Next

            Case SimilarityMode_DetailedDescriptionOnly
                Dim x1 = 0.0
                Dim matchedIndices As New HashSet(Of Integer)
                ' Modes 1 and 2 pair fittedSoils with the project layers as getSimilarityVal does.
                ' They do not expand generic descriptions, and mode 1 has no rock check.
                For I = 0 To Enumerable.Count(descriptions) - 1
                    Dim bestSimilarity = 0.0
                    Dim bestMatchIndex = -1
                    For j = 0 To My_Project_SoilData_AI.Count - 1
                        If matchedIndices.Contains(j) Then Continue For

                        Dim isTypeMatch As Boolean = False
                        If fittedSoils(I).Type = My_Project_SoilData_AI(j).Type Then
                            isTypeMatch = True
                        ElseIf fittedSoils(I).Type.ToLower.Contains(My_Project_SoilData_AI(j).Type.ToLower()) Then
                            isTypeMatch = True
                        ElseIf My_Project_SoilData_AI(j).Type.ToLower.Contains(fittedSoils(I).Type.ToLower()) Then
                            isTypeMatch = True
                        End If

                        If isTypeMatch Then
                            Dim similarity = FRM_Complete_Soil_Description.DescriptionCheckerFor2Soils(fittedSoils(I).Description, My_Project_SoilData_AI(j).Description)
                            If similarity > bestSimilarity Then
                                bestSimilarity = similarity
                                bestMatchIndex = j
                            End If
                        End If
                    Next

                    If bestMatchIndex >= 0 Then
                        If bestSimilarity > 0 Then
                            x1 += bestSimilarity
                            matchedIndices.Add(bestMatchIndex)
                        End If
                    End If
                Next
                x = x1

            Case SimilarityMode_DetainedDescriptionWithGoodGeotechData
                Dim x1 = 0.0
                Dim matchedIndices As New HashSet(Of Integer)
                For I = 0 To Enumerable.Count(descriptions) - 1
                    Dim bestSimilarity = 0.0
                    Dim bestMatchIndex = -1
                    For j = 0 To My_Project_SoilData_AI.Count - 1
                        If matchedIndices.Contains(j) Then Continue For

                        Dim isTypeMatch As Boolean = False
                        If fittedSoils(I).Type = My_Project_SoilData_AI(j).Type Then isTypeMatch = True

                        If isTypeMatch Then
                            Dim similarity = FRM_Complete_Soil_Description.DescriptionCheckerFor2Soils(fittedSoils(I).Description, My_Project_SoilData_AI(j).Description)

                            'Now lets consider Geotechnical parameters
                            Dim Adder_due_to_similarity1 = 0.0
                            Dim Adder_due_to_similarity2 = 0.0
                            Dim Adder_due_to_similarity3 = 0.0
                            Dim soilTypeName = fittedSoils(I).Type.ToLower

                            Select Case soilTypeName
                                Case "bedrock", "asphalt", "concrete"

                                ' In mode 2, a clay layer whose E_soil parses below 88, or a sand
                                ' layer below 98, has its description score set to 0; bedrock,
                                ' asphalt and concrete get no extra rule.
                                Case "clay"
                                    Dim SuP_1 As Double
                                    If Double.TryParse(fittedSoils(I).SoilTrain_out.E_soil, SuP_1) Then
                                        If SuP_1 < 88 Then similarity = 0.0
                                    End If
                                Case "sand"
                                    Dim ESoilValue As Double
                                    If Double.TryParse(fittedSoils(I).SoilTrain_out.E_soil, ESoilValue) Then
                                        If ESoilValue < 98 Then similarity = 0.0
                                    End If
                            End Select
                            Dim total = similarity + Adder_due_to_similarity1 + Adder_due_to_similarity2 + Adder_due_to_similarity3

                            If total > bestSimilarity Then
                                bestSimilarity = total
                                bestMatchIndex = j
                            End If
                        End If
                    Next

                    If bestMatchIndex >= 0 Then
                        x1 += bestSimilarity
                        matchedIndices.Add(bestMatchIndex)
                    End If
                Next
                ' The sum is averaged over the description count, as in mode 2 of
                ' getSimilarityVal.
                If Enumerable.Count(descriptions) > 0 Then
                    x = x1 / Enumerable.Count(descriptions)
                End If
        End Select

        x *= modifier
        x *= PenaltyForAdjustmentBelowMinRatio
        ' Layers are stored only for records that reach this point; every early return skips
        ' addtosoiols.
        addtosoiols(fittedSoils, allSoils, json.Value(Of String)(""))
        Return x
    End Function
    ''' <summary>
    ''' Stores one project's layers with its name: the first list when it has any layers, else the
    ''' second, else nothing. Both lists grow in the same call, so index k in ListOfProjectsnames
    ''' and SoilData refers to the same project.
    ''' </summary>
    Private Sub addtosoiols(soildatalist As List(Of Soil_Train_In), soildatadeta As List(Of Soil_Train_In), projectname As String)
        If soildatalist.Count > 0 Then
            ListOfProjectsnames.Add(projectname)
            SoilData.Add(soildatalist)
        ElseIf soildatadeta.Count > 0 Then
            ListOfProjectsnames.Add(projectname)
            SoilData.Add(soildatadeta)

        End If

    End Sub
    ''' <summary>
    ''' Multiplies a numeric string in place and also returns it, so 12.5 with m = 2 becomes 25.
    ''' Nothing, empty or non-numeric text is returned unchanged. Parsing and the conversion back to
    ''' text both follow the current culture.
    ''' </summary>
    Public Shared Function MultiplyStringValue(ByRef s As String, ByRef m As Double) As String
        Dim d As Double
        If Double.TryParse(s, d) Then
            d = d * m
            s = d
            Return s

        End If
        Return s

    End Function
    ''' <summary>
    ''' Scales an angle in degrees by m: the angle is converted to radians and multiplied by m, and
    ''' Atan undoes Tan inside (−90°, 90°), so the result is the scaled angle capped at 45°. For
    ''' example, 30° with m = 1.2 gives 36°, and with m = 2 gives 60°, capped to 45°. A product past
    ''' 90° wraps, so 30° with m = 4 gives −60°; unparsable text is returned unchanged.
    ''' </summary>
    Public Shared Function MultiplyStringValueTanToDeg(ByRef s As String, ByRef m As Double) As String
        Dim d As Double
        If Double.TryParse(s, d) Then
            d = Math.Atan(Math.Tan(GeometryHelpers.ToRadians(d) * m))
            d = GeometryHelpers.DEG(d)
            d = Math.Min(d, 45)
            s = d
            Return s

        End If
        Return s

    End Function
    ''' <summary>
    ''' Distance in km from the record's coordinates, read with map_params.Proj_Lat and
    ''' Proj_Longitude, to the current project. Returns 999999 when they cannot be read or the
    ''' record is at (0, 0). Unlike getDistance, it does not check the project's own coordinates.
    ''' </summary>
    Private Function getSimilarityLocation(json As JObject) As Double
        Dim lat As Double = 0
        Dim lon As Double = 0
        Try
            lat = json.Value(Of Double)(map_params.Proj_Lat)
            lon = json.Value(Of Double)(map_params.Proj_Longitude)
        Catch ex As Exception
            Return 999999
        End Try

        'Compare Long Lat For grading
        If lat = lon And lat = 0 Then Return 999999
        Dim ProjectId = json.Value(Of String)(map_params.Proj_Name)

        Dim distance = GetDistanceKm(lat, lon, Proj_Latitude, Proj_Longitude)

        Return distance
    End Function


    ''' <summary>
    ''' Great-circle distance by the haversine formula on a sphere of radius 6371 km, rounded to 2
    ''' decimals; points one degree of latitude apart on one meridian come out as 111.19 km. Each
    ''' call also sets UnitDistanceFromPoint to its label.
    ''' </summary>
    Public Function GetDistanceKm(lat1 As Double, lon1 As Double, lat2 As Double, lon2 As Double) As Double
        Dim EarthRadiusKm As Double = 6371

        ' Convert degrees to radians
        UnitDistanceFromPoint = "Distance in KM"
        Dim dLat As Double = (lat2 - lat1) * Math.PI / 180.0
        Dim dLon As Double = (lon2 - lon1) * Math.PI / 180.0

        ' Haversine formula to calculate distance
        Dim a As Double = Math.Sin(dLat / 2) * Math.Sin(dLat / 2) +
                      Math.Cos(lat1 * Math.PI / 180.0) * Math.Cos(lat2 * Math.PI / 180.0) *
                      Math.Sin(dLon / 2) * Math.Sin(dLon / 2)

        Dim c As Double = 2 * Math.Atan2(Math.Sqrt(a), Math.Sqrt(1 - a))

        ' Calculate the distance in kilometers
        Dim distance As Double = EarthRadiusKm * c

        ' Return the distance in kilometers, rounded to 2 decimal places
        Return Math.Round(distance, 2)
    End Function

    ''' <summary>
    ''' Weight for distance d: 10.1 − 4.3·ln d, clamped to [0, 6.3]. It is at the cap of 6.3 up to
    ''' about 2.42 km, is 0.199 at 10 km, and is 0 from about 10.47 km on. At d = 0, ln gives
    ''' negative infinity, so the weight is 6.3; the 999999 no-location value gives 0.
    ''' </summary>
    Public Function GetDistanceFactor(ByRef distance_kM As Double) As Double
        Return Math.Max(0, Math.Min(6.3, 10.1 - (4.3 * Math.Log(distance_kM))))
    End Function


    ''' <summary>
    ''' Replaces a description that is empty or only the type word (cohesive, sand, silt or gravel,
    ''' ignoring case) with standard text from the SoilLayer2 helpers. The text comes from SU for
    ''' cohesive soil and from Phi and Cohesion for the others, with Cohesion taken as 0 when
    ''' unparsable. If the needed value does not parse, the description is kept, and other types are
    ''' untouched. Type and Description must not be Nothing, since ToLower is called on them.
    ''' </summary>
    Private Shared Sub ExpandOnSoilDescriptions(ByRef s As Soil_Train_In)
        Dim soiltype As String = s.Type.ToLower
        Select Case soiltype
            Case "cohesive"
                If s.Description.ToLower = "cohesive" Or s.Description = "" Then
                    Dim SU As Double
                    If Double.TryParse(s.SoilTrain_out.SU, SU) Then
                        Dim ret = EarthPressure.SoilLayer2.ReturnStandardClayDescriptionFromSu(SU, 2)
                        s.Description = ret
                    End If
                End If

            Case "sand"
                If s.Description.ToLower = "sand" Or s.Description = "" Then
                    Dim cohs As Double = 0.0
                    Dim phi As Double = 0.0
                    Double.TryParse(s.SoilTrain_out.Cohesion, cohs)
                    If Double.TryParse(s.SoilTrain_out.Phi, phi) Then
                        Dim ret = EarthPressure.SoilLayer2.ReturnStandardSandDescriptionFromFrictionAngle(phi, cohs, 1)
                        s.Description = ret
                    End If
                End If
            Case "silt"
                If s.Description.ToLower = "silt" Or s.Description = "" Then

                    Dim cohs As Double = 0.0
                    Dim phi As Double = 0.0
                    Double.TryParse(s.SoilTrain_out.Cohesion, cohs)
                    If Double.TryParse(s.SoilTrain_out.Phi, phi) Then
                        Dim ret = EarthPressure.SoilLayer2.ReturnStandardSiltDescriptionFromFrictionAngle(phi, cohs, 1)
                        s.Description = ret
                    End If
                End If
            Case "gravel"
                If s.Description.ToLower = "gravel" Or s.Description = "" Then

                    Dim cohs As Double = 0.0
                    Dim phi As Double = 0.0
                    Double.TryParse(s.SoilTrain_out.Cohesion, cohs)
                    If Double.TryParse(s.SoilTrain_out.Phi, phi) Then
                        Dim ret = EarthPressure.SoilLayer2.ReturnStandardGravelDescriptionFromFrictionAngle(phi, cohs, 1)
                        s.Description = ret

                    End If

                End If
            Case Else

        End Select
    End Sub
    ''' <summary>
    ''' Similarity from 1 down to 0: one minus the edit distance over the longer length. Both empty
    ''' gives 1 and one empty gives 0. Clay against "clay " gives 1 after lowering and trimming, and
    ''' sand against silt gives 1 − 3/4 = 0.25. The length is taken before trimming, so surrounding
    ''' spaces raise the score slightly.
    ''' </summary>
    Private Function StringSimilarity(first As String, second As String) As Double
        If String.IsNullOrEmpty(first) AndAlso String.IsNullOrEmpty(second) Then
            Return 1.0
        End If
        If String.IsNullOrEmpty(first) OrElse String.IsNullOrEmpty(second) Then
            Return 0.0
        End If

        Dim distance As Integer = LevenshteinDistance(first.ToLower().Trim(), second.ToLower().Trim())
        Dim maxLength As Integer = Math.Max(first.Length, second.Length)
        Return 1.0 - CDbl(distance) / maxLength
    End Function

    ''' <summary>
    ''' Edit distance by dynamic programming: dp(i, j) is the cost of turning the first i characters
    ''' of first into the first j of second, where each insertion, deletion or substitution costs 1.
    ''' The first row and column hold the cost of building from an empty string. The comparison is
    ''' case-sensitive; StringSimilarity lowers both strings beforehand.
    ''' </summary>
    Private Function LevenshteinDistance(first As String, second As String) As Integer
        Dim n As Integer = first.Length
        Dim m As Integer = second.Length
        Dim dp(n, m) As Integer

        For i As Integer = 0 To n
            dp(i, 0) = i
        Next

        For j As Integer = 0 To m
            dp(0, j) = j
        Next

        For i As Integer = 1 To n
            For j As Integer = 1 To m
                Dim cost As Integer = If(first(i - 1) = second(j - 1), 0, 1)
                dp(i, j) = Math.Min(Math.Min(dp(i - 1, j) + 1, dp(i, j - 1) + 1), dp(i - 1, j - 1) + cost)
            Next
        Next

        Return dp(n, m)
    End Function

    ' Calculates percentage similarity between two values

    Private Function getpercentage(first As Double, second As Double)
        ' 40 and 50 give 0.8, and equal values give 1. Both zero, or opposite signs, give 0, and a
        ' zero against a positive value also gives 0. No return type is declared, so callers
        ' receive an Object.
        If first = 0 And second = 0 Then Return 0
        If first * second < 0 Then Return 0
        Return Math.Min(first, second) / Math.Max(first, second)
    End Function

#Region "GetProjectData"

    ''' <summary>
    ''' Loads the current project from its JSON export. Its layers come through
    ''' GenerateSoilFromJson, so the export must carry the fitted-soil block, and duplicates are
    ''' removed. It then stores the raw JSON text, the location from map_params keys and the pile
    ''' data from the InputMapParams pile block.
    ''' </summary>
    Private Sub getProjectData(json As JObject)
        My_Project_SoilData_AI.Clear()
        My_Project_SoilData_AI = GenerateSoilFromJson(json)
        AllowOnlyUniqueSoils(My_Project_SoilData_AI)

        myproject = json.ToString
        Proj_Address = json.Value(Of String)(map_params.Proj_Address)
        Proj_Country = json.Value(Of String)(map_params.Proj_Country)
        Proj_State = json.Value(Of String)(map_params.Proj_State)
        Proj_City = json.Value(Of String)(map_params.Proj_City)
        Proj_Latitude = json.Value(Of Double)(map_params.Proj_Latitude)
        Proj_Longitude = json.Value(Of Double)(map_params.Proj_Longitude)

        Dim pile_properties = json(InputMapParams.pile)
        Proj_installation_method = pile_properties.Value(Of String)(InputMapParams.Proj_installation_method)
        Proj_tip_plugged = pile_properties.Value(Of Boolean)(InputMapParams.Proj_tip_plugged)
        Proj_L = pile_properties.Value(Of Double)(InputMapParams.Proj_L)
        Proj_EA = pile_properties.Value(Of Double)(InputMapParams.Proj_EA)
        Proj_A_toe = pile_properties.Value(Of Double)(InputMapParams.Proj_A_toe)
        Proj_P_shaft = pile_properties.Value(Of Double)(InputMapParams.Proj_P_shaft)
        Proj_Deq = pile_properties.Value(Of Double)(InputMapParams.Proj_Deq)
        Proj_L_over_D = pile_properties.Value(Of Double)(InputMapParams.Proj_L_over_D)
        Proj_water_elevation = pile_properties.Value(Of Double)(InputMapParams.Proj_water_elevation)
        Proj_Pile_Elevation = pile_properties.Value(Of Double)(InputMapParams.Proj_Pile_Elevation)
        Proj_ground_elevation = pile_properties.Value(Of Double)(InputMapParams.Proj_ground_elevation)

    End Sub

    ''' <summary>
    ''' Ensures that the provided list of soil entries contains only unique soil profiles.
    ''' 
    ''' <para>
    ''' This method iterates through the list and compares each soil entry with the others.
    ''' If two soils are found to be identical, the duplicate (the later-appearing one) is removed.
    ''' The comparison is based on the <c>IsMatchTo(ByRef s As Soil_Train_In) As Boolean</c> method of the <c>Soil_Train_In</c> class.
    ''' </para>
    ''' </summary>
    ''' <param name="soils">The list of soils to be filtered.</param>
    ''' <remarks>
    ''' When a match is found, the duplicate is removed from the list and the process restarts from the beginning to ensure thorough comparison.
    ''' </remarks>
    ''' <example>
    ''' AllowOnlyUniqueSoils(mysoils)
    ''' </example>
    Private Sub AllowOnlyUniqueSoils(ByRef soils As List(Of Soil_Train_In))
        ' Since IsMatchTo never matches when the earlier soil's Name is empty, unnamed layers are
        ' neither removed nor the cause of a removal, even when they are exact copies.
        If soils Is Nothing Then Return
Start:
        If soils.Count > 1 Then
            For I = 0 To soils.Count - 2
                For j = I + 1 To soils.Count - 1
                    If soils(I).IsMatchTo(soils(j)) Then
                        soils.RemoveAt(j)
                        GoTo Start
                    End If
                Next
            Next
        End If

    End Sub
#End Region

    ''' <summary>
    ''' One project location, deserialized by GetAllLatLong from a line of the LatLong file.
    ''' </summary>
    Public Class MapExcavationPoints
        Public Property id As Integer
        Public Property name As String
        Public Property latitude As Double
        Public Property longitude As Double
        ''' <summary>
        ''' Label as id, colon and name. Names of 76 characters or more are cut to their first 76
        ''' followed by " ...", so a 100-character name under id 7 gives "7: " plus 76 characters
        ''' plus " ...". A Nothing name throws.
        ''' </summary>
        Public Function GetNameIdString() As String
            Dim s = id & ": "
            If name.Length < 76 Then
                s = s & name
            Else
                s = s & name.Substring(0, 76) & " ..."
            End If
            Return s
        End Function
        Public Function GetValidLatitude() As Double
            Return latitude
        End Function
        Public Function GetValidLongitude() As Double
            Return longitude
        End Function

        ''' <summary>
        ''' Marker text for a map URL: the id as label, joined with latitude and longitude as
        ''' label|lat,lon and escaped with Uri.EscapeDataString. Id 5 at 40.5, -73.2 becomes
        ''' 5%7C40.5%2C-73.2 after the fixed prefix, and the numbers are formatted with the current
        ''' culture.
        ''' </summary>
        Public Function GetMarker() As String
            Dim labelText As String = String.Format("{0}", id)

            ' Build the url.

            Return "markers=markers=" &
              System.Uri.EscapeDataString(String.Format("{0}|{1},{2}", labelText, GetValidLatitude, GetValidLongitude))

        End Function

    End Class

    ''' <summary>
    ''' Reads files laid out as a 4-byte magic value, a 1-byte version, a 4-byte iteration count, a
    ''' 2-byte salt length with the salt, and a 2-byte IV length with the IV. After the header come
    ''' the AES ciphertext and a 32-byte HMAC-SHA256 tag over everything before it. Keys come from
    ''' the password by PBKDF2 with SHA-256.
    ''' </summary>
    Private Class EncryptedJsonlReader
        Private Const KeySize As Integer = 32
        Private Const MacKeySize As Integer = 32
        Private Const TagSize As Integer = 32
        Private Const BufferSize As Integer = 65536
        Private ReadOnly _magic As Byte()

        Public Sub New()
            _magic = Encoding.ASCII.GetBytes("")
        End Sub

        ''' <summary>
        ''' Equal-length arrays are compared over every byte by folding differences with Xor and Or,
        ''' so the loop never stops early at the first difference. Nothing, or differing lengths,
        ''' return False at once.
        ''' </summary>
        Private Function ConstantTimeEquals(left As Byte(), right As Byte()) As Boolean
            If left Is Nothing OrElse right Is Nothing OrElse left.Length <> right.Length Then
                Return False
            End If
            Dim diff As Integer = 0
            For i = 0 To left.Length - 1
                diff = diff Or (left(i) Xor right(i))
            Next
            Return diff = 0
        End Function

        ''' <summary>
        ''' Stream.Read may return fewer bytes than asked, so this loops until count bytes are in,
        ''' and a stream that ends first raises EndOfStreamException. A count of 0 returns an empty
        ''' array.
        ''' </summary>
        Private Function ReadExact(stream As Stream, count As Integer) As Byte()
            Dim buffer(count - 1) As Byte
            Dim offset As Integer = 0
            While offset < count
                Dim read As Integer = stream.Read(buffer, offset, count - offset)
                If read <= 0 Then
                    Throw New EndOfStreamException("")
                End If
                offset += read
            End While
            Return buffer
        End Function

        ''' <summary>
        ''' One PBKDF2-SHA256 run produces 64 bytes: the first 32 become the AES key and the next 32
        ''' the HMAC key, so the two keys share no bytes.
        ''' </summary>
        Private Sub DeriveKeys(password As String, salt As Byte(), iterations As Integer, ByRef encryptionKey As Byte(), ByRef macKey As Byte())
            Dim passwordBytes As Byte() = Encoding.UTF8.GetBytes(password)
            Using kdf As New Rfc2898DeriveBytes(passwordBytes, salt, iterations, HashAlgorithmName.SHA256)
                Dim keyMaterial As Byte() = kdf.GetBytes(KeySize + MacKeySize)
                encryptionKey = New Byte(KeySize - 1) {}
                macKey = New Byte(MacKeySize - 1) {}
                Buffer.BlockCopy(keyMaterial, 0, encryptionKey, 0, KeySize)
                Buffer.BlockCopy(keyMaterial, KeySize, macKey, 0, MacKeySize)
            End Using
        End Sub

        ''' <summary>
        ''' Opens the file three times: to parse the header and derive keys, to check the tag over
        ''' header and ciphertext, and to decrypt and hand each non-empty line to onLine. No line is
        ''' delivered until the whole file has passed the tag check, so a wrong password or an
        ''' altered byte throws before any callback runs.
        ''' </summary>
        Public Sub ReadEncryptedJsonlLines(filePath As String, password As String, onLine As Action(Of String))
            Dim encryptionKey As Byte() = Nothing
            Dim macKey As Byte() = Nothing
            If onLine Is Nothing Then
                Throw New ArgumentNullException(NameOf(onLine))
            End If
            Dim header As Byte()
            Dim headerLength As Integer
            Dim cipherLength As Long
            Dim iv As Byte()

            Using fs As New FileStream(filePath, FileMode.Open, FileAccess.Read, FileShare.Read, BufferSize, FileOptions.SequentialScan)
                ' The smallest accepted file is 45 bytes: the fixed header fields, 4 + 1 + 4 + 2 +
                ' 2, plus the 32-byte tag, before any salt, IV or ciphertext.
                If fs.Length < 4 + 1 + 4 + 2 + 2 + TagSize Then
                    Throw New CryptographicException("")
                End If
                ' Header bytes are collected exactly as read, because the MAC is computed over
                ' these raw bytes.
                Dim headerStream As New MemoryStream()
                Dim magic As Byte() = ReadExact(fs, 4)
                headerStream.Write(magic, 0, 4)
                If Not ConstantTimeEquals(magic, _magic) Then
                    Throw New CryptographicException("")
                End If
                Dim version As Byte() = ReadExact(fs, 1)
                headerStream.Write(version, 0, 1)
                Dim iterationBytes As Byte() = ReadExact(fs, 4)
                headerStream.Write(iterationBytes, 0, 4)
                ' BitConverter reads in the machine's byte order, and CInt throws
                ' OverflowException for a count above Int32.MaxValue.
                Dim iterations As Integer = CInt(BitConverter.ToUInt32(iterationBytes, 0))
                Dim saltLengthBytes As Byte() = ReadExact(fs, 2)
                headerStream.Write(saltLengthBytes, 0, 2)
                Dim saltLength As Integer = BitConverter.ToUInt16(saltLengthBytes, 0)
                ' Salt and IV lengths must each be 1 to 1024 bytes.
                If saltLength <= 0 OrElse saltLength > 1024 Then
                    Throw New CryptographicException("")
                End If
                Dim salt As Byte() = ReadExact(fs, saltLength)
                headerStream.Write(salt, 0, saltLength)
                Dim ivLengthBytes As Byte() = ReadExact(fs, 2)
                headerStream.Write(ivLengthBytes, 0, 2)
                Dim ivLength As Integer = BitConverter.ToUInt16(ivLengthBytes, 0)
                If ivLength <= 0 OrElse ivLength > 1024 Then
                    Throw New CryptographicException("")
                End If
                iv = ReadExact(fs, ivLength)
                headerStream.Write(iv, 0, ivLength)
                header = headerStream.ToArray()
                headerLength = header.Length
                ' Everything between the header and the final 32 bytes is ciphertext. With a
                ' 16-byte salt and a 16-byte IV the header is 45 bytes, so a 1101-byte file holds
                ' 1024 bytes of ciphertext.
                cipherLength = fs.Length - headerLength - TagSize
                If cipherLength < 1 Then
                    Throw New CryptographicException("")
                End If
                DeriveKeys(password, salt, iterations, encryptionKey, macKey)
            End Using

            Using fs As New FileStream(filePath, FileMode.Open, FileAccess.Read, FileShare.Read, BufferSize, FileOptions.SequentialScan)
                Using hmac As New HMACSHA256(macKey)
                    ' The header is hashed first, so the version, iteration count, salt and IV are
                    ' covered by the tag too.
                    hmac.TransformBlock(header, 0, header.Length, Nothing, 0)
                    fs.Position = headerLength
                    Dim remaining As Long = cipherLength
                    Dim buffer(BufferSize - 1) As Byte
                    While remaining > 0
                        Dim toRead As Integer = CInt(Math.Min(CLng(BufferSize), remaining))
                        Dim read As Integer = fs.Read(buffer, 0, toRead)
                        If read <= 0 Then
                            Throw New EndOfStreamException("")
                        End If
                        hmac.TransformBlock(buffer, 0, read, Nothing, 0)
                        remaining -= read
                    End While
                    ' Completes the HMAC with an empty final block; Hash is available only after
                    ' this.
                    hmac.TransformFinalBlock(Array.Empty(Of Byte)(), 0, 0)
                    Dim computedTag As Byte() = hmac.Hash
                    ' After the loop the stream sits right after the ciphertext, where the stored
                    ' tag begins.
                    Dim storedTag As Byte() = ReadExact(fs, TagSize)
                    If Not ConstantTimeEquals(computedTag, storedTag) Then
                        Throw New CryptographicException("")
                    End If
                End Using
            End Using

            Using fs As New FileStream(filePath, FileMode.Open, FileAccess.Read, FileShare.Read, BufferSize, FileOptions.SequentialScan)
                fs.Position = headerLength
                ' The limit stops CryptoStream at the end of the ciphertext, so the trailing tag
                ' is never fed to the decryptor.
                Using limited As New LimitedReadStream(fs, cipherLength)
                    Using aes As Aes = Aes.Create()
                        ' These settings must match how the file was written: AES-256 in CBC mode
                        ' with PKCS7 padding and the IV from the header. A padding mismatch fails
                        ' at the end of the stream.
                        aes.KeySize = 256
                        aes.Mode = CipherMode.CBC
                        aes.Padding = PaddingMode.PKCS7
                        aes.Key = encryptionKey
                        aes.IV = iv
                        Using cs As New CryptoStream(limited, aes.CreateDecryptor(), CryptoStreamMode.Read)
                            ' The reader detects a byte-order mark and otherwise uses UTF-8; blank
                            ' lines are skipped below.
                            Using reader As New StreamReader(cs, Encoding.UTF8, True, BufferSize)
                                Do
                                    Dim line As String = reader.ReadLine()
                                    If line Is Nothing Then
                                        ' Returning from inside the Using blocks disposes the
                                        ' reader, the streams and the AES object in reverse order.
                                        Return
                                    End If
                                    If line.Length <> 0 Then
                                        onLine(line)
                                    End If
                                Loop
                            End Using
                        End Using
                    End Using
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Read-only, non-seekable view that reports end of data after length bytes of the inner
        ''' stream. It does not override Dispose, so disposing it leaves the inner stream open for
        ''' its own Using block.
        ''' </summary>
        Private Class LimitedReadStream
            Inherits Stream

            Private ReadOnly _inner As Stream
            Private _remaining As Long

            Public Sub New(inner As Stream, length As Long)
                _inner = inner
                _remaining = length
            End Sub

            Public Overrides ReadOnly Property CanRead As Boolean
                Get
                    Return _inner.CanRead
                End Get
            End Property

            Public Overrides ReadOnly Property CanSeek As Boolean
                Get
                    Return False
                End Get
            End Property

            Public Overrides ReadOnly Property CanWrite As Boolean
                Get
                    Return False
                End Get
            End Property

            Public Overrides ReadOnly Property Length As Long
                Get
                    Throw New NotSupportedException()
                End Get
            End Property

            Public Overrides Property Position As Long
                Get
                    Throw New NotSupportedException()
                End Get
                Set(value As Long)
                    Throw New NotSupportedException()
                End Set
            End Property

            Public Overrides Function Read(buffer() As Byte, offset As Integer, count As Integer) As Integer
                If _remaining <= 0 Then
                    Return 0
                End If
                ' Never asks the inner stream for more than remains: with 10 bytes left and a
                ' 4096-byte request, only 10 are read.
                Dim toRead As Integer = CInt(Math.Min(CLng(count), _remaining))
                Dim bytesRead As Integer = _inner.Read(buffer, offset, toRead)
                If bytesRead > 0 Then
                    _remaining -= bytesRead
                End If
                Return bytesRead
            End Function

            Public Overrides Sub Flush()
                Throw New NotSupportedException()
            End Sub

            Public Overrides Function Seek(offset As Long, origin As SeekOrigin) As Long
                Throw New NotSupportedException()
            End Function

            Public Overrides Sub SetLength(value As Long)
                Throw New NotSupportedException()
            End Sub

            Public Overrides Sub Write(buffer() As Byte, offset As Integer, count As Integer)
                Throw New NotSupportedException()
            End Sub
        End Class
    End Class

    ''' <summary>
    ''' One scored record from the first pass. id and design_section_index identify it for
    ''' checkproject in the second pass, and Distance_Factor_Sim is True when its distance weight
    ''' was above 0.
    ''' </summary>
    Public Class Project_Similarity
        Public id As Integer
        Public design_section_index As Integer
        Public similarity As Double
        Public distance As Double
        Public Distance_Factor_Sim As Boolean
        Public Sub New(Id_In As Integer, design_section_in As Integer, similarity_in As Double, Distance_in As Double, Distance_Factor_Sim_in As Boolean)
            id = Id_In
            design_section_index = design_section_in
            similarity = similarity_in
            distance = Distance_in
            Distance_Factor_Sim = Distance_Factor_Sim_in

        End Sub
    End Class

End Class
