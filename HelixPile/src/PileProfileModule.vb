''' <summary>
''' Builds, copies and saves pile analysis profiles, each a name plus a list of integer method codes
''' and a set of helical analysis options. SetDefaultProfiles fills a list with five preset
''' profiles, and ReturnApplicableAnalysisProfile searches such a list in order and hands back a
''' copy of the first profile whose codes contain the requested value. WriteProfilesToXML and
''' ReadProfilesFromXML store a whole list as "PileAnalysisProfile" elements, each read through its
''' own profile's ReadFromXML. PileAnalysisProfiles is module-wide state that any caller can fill or
''' read.
''' </summary>
Module PileProfileModule
    Public PileAnalysisProfiles As New List(Of AnalysisProfile)

    Public Class AnalysisProfile
        Public Name As String
        Public MethodCodes As New List(Of Integer)
        Public Options As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings
        ''' <summary>
        ''' Options is always created here, so Copy, WriteToXML and ReadFromXML can use it without a
        ''' null check.
        ''' </summary>
        Public Sub New(ByRef MyProject As ProjectInfoHelper.ProjectInfo2)
            Options = New MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings(MyProject)
        End Sub

        Public Sub Copy(ByRef P As AnalysisProfile,
                               ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            ' P is ByRef and replaced outright, so whatever object the caller passed in is dropped
            ' and its variable ends up holding the new profile.
            P = New AnalysisProfile(MyI)
            P.Name = Me.Name
            ' The codes go into the new profile's own list, so later edits to either profile's
            ' codes do not affect the other.
            P.MethodCodes.AddRange(MethodCodes)

            Me.Options.CopyTo(P.Options)

        End Sub

        Public Sub SetDefaultProfiles(ByRef PileAnalyses As List(Of AnalysisProfile),
                                      ByRef MyProject As ProjectInfoHelper.ProjectInfo2)

            ' Clearing first means repeated calls do not pile up duplicates. The order of the adds
            ' sets lookup priority, because ReturnApplicableAnalysisProfile takes the first match.
            PileAnalyses.Clear()
            PileAnalyses.Add(AddDrilledMethod(MyProject))
            PileAnalyses.Add(AddCaissonMethod(MyProject))
            PileAnalyses.Add(AddCFAMethod(MyProject))
            PileAnalyses.Add(AddDrilledInDispMethod(MyProject))
            PileAnalyses.Add(AddDrivenMethod(MyProject))

        End Sub

        Public Function AddDrilledMethod(ByRef Myproject As ProjectInfoHelper.ProjectInfo2) As AnalysisProfile
            Dim TempProfile As New AnalysisProfile(Myproject)
            ' The name, factors and flags are assigned after this call, so for those fields they
            ' override anything it set.
            TempProfile.Options.ApplyRecommendedNHmethods(TempProfile.Options,
                                         True, 1)
            TempProfile.Name = "Drilled"
            TempProfile.Options.FS_HelicalBearing = 4.3
            TempProfile.Options.FS_HelicalShaft = 4.3
            TempProfile.MethodCodes.Add(1)
            TempProfile.Options.IncludeTipResistance = True
            TempProfile.Options.PerformSettlementAnalysis = True
            AddDrilledMethod = TempProfile
        End Function


        Public Function AddCaissonMethod(ByRef Myproject As ProjectInfoHelper.ProjectInfo2) As AnalysisProfile
            Dim TempProfile As New AnalysisProfile(Myproject)
            TempProfile.Options.ApplyRecommendedNHmethods(TempProfile.Options,
                                         True, 2)
            TempProfile.Name = "Caisson"
            TempProfile.Options.FS_HelicalBearing = 4.3
            TempProfile.Options.FS_HelicalShaft = 4.3
            ' Drilled, Caisson and CFA all carry code 1. Drilled is added first, so a lookup for 1
            ' in the default list always returns Drilled.
            TempProfile.MethodCodes.Add(1)
            TempProfile.Options.IncludeTipResistance = True
            TempProfile.Options.PerformSettlementAnalysis = True
            AddCaissonMethod = TempProfile
        End Function

        Public Function AddCFAMethod(ByRef Myproject As ProjectInfoHelper.ProjectInfo2) As AnalysisProfile
            Dim TempProfile As New AnalysisProfile(Myproject)
            TempProfile.Options.ApplyRecommendedNHmethods(TempProfile.Options,
                                         True, 17)
            TempProfile.Name = "CFA"
            TempProfile.Options.FS_HelicalBearing = 4.3
            TempProfile.Options.FS_HelicalShaft = 4.3
            TempProfile.MethodCodes.Add(1)
            TempProfile.Options.IncludeTipResistance = True
            TempProfile.Options.PerformSettlementAnalysis = True
            AddCFAMethod = TempProfile
        End Function

        Public Function AddDrivenMethod(ByRef Myproject As ProjectInfoHelper.ProjectInfo2) As AnalysisProfile
            Dim TempProfile As New AnalysisProfile(Myproject)
            TempProfile.Options.ApplyRecommendedNHmethods(TempProfile.Options,
                                         True, 4)
            TempProfile.Name = "Driven"
            TempProfile.Options.FS_HelicalBearing = 4.3
            TempProfile.Options.FS_HelicalShaft = 4.3
            ' Unlike the first three presets, this code matches the number passed to
            ' ApplyRecommendedNHmethods above.
            TempProfile.MethodCodes.Add(4)
            TempProfile.Options.IncludeTipResistance = True
            TempProfile.Options.PerformSettlementAnalysis = True
            AddDrivenMethod = TempProfile

        End Function

        Public Function AddDrilledInDispMethod(ByRef Myproject As ProjectInfoHelper.ProjectInfo2) As AnalysisProfile
            Dim TempProfile As New AnalysisProfile(Myproject)
            TempProfile.Options.ApplyRecommendedNHmethods(TempProfile.Options,
                                  True, 3)
            TempProfile.Name = "Drilled In Displacement"
            TempProfile.Options.FS_HelicalBearing = 4.3
            TempProfile.Options.FS_HelicalShaft = 4.3
            TempProfile.MethodCodes.Add(3)
            TempProfile.Options.IncludeTipResistance = True
            TempProfile.Options.PerformSettlementAnalysis = True
            AddDrilledInDispMethod = TempProfile

        End Function

        Public Shared Function ReturnApplicableAnalysisProfile(ByRef Load As Integer,
                                                               ByRef PileAnalyses As List(Of AnalysisProfile),
                                                               ByRef MyProject As ProjectInfoHelper.ProjectInfo2) As AnalysisProfile
            ' Copy replaces TempP with a fresh profile, so the caller receives an independent copy
            ' and can change it without touching the list. With the default list, Load = 3 matches
            ' only "Drilled In Displacement". A value that no profile holds, such as 9, gives
            ' Nothing.
            Dim TempP As New AnalysisProfile(MyProject)
            For i = 0 To PileAnalyses.Count - 1
                If PileAnalyses(i).MethodCodes.Contains(Load) Then
                    PileAnalyses(i).Copy(TempP, MyProject)
                    Return TempP
                End If
            Next
            Return Nothing
        End Function

        Public Sub WriteToXML(ByRef w As Xml.XmlWriter,
                ByRef ID As String)
            w.WriteStartElement("PileAnalysisProfile")
            ' WriteProfilesToXML passes the profile's position in the list as this ID.
            w.WriteAttributeString("ID", ID)


            w.WriteElementString("Name", Me.Name)
            For Each s As Integer In Me.MethodCodes
                w.WriteElementString("LoadCase", s)
            Next

            ' The options write their own element inside this one, after the name and codes.
            Me.Options.WriteToXML(w, Me.Name)


            w.WriteEndElement()
        End Sub


        Public Sub ReadFromXML(ByRef xL As Xml.XmlNode)
            ' Only the codes are cleared first. Name and Options keep their earlier values when
            ' their elements are absent, and unknown child elements are ignored.
            Me.MethodCodes.Clear()
            For Each xLL As Xml.XmlNode In xL.ChildNodes
                Select Case xLL.LocalName
                    Case "Name"
                        Me.Name = xLL.InnerText
                    Case "LoadCase"
                        ' The text becomes an Integer by implicit conversion, which throws if it
                        ' is not numeric.
                        Dim lc As Integer = xLL.InnerText
                        Me.MethodCodes.Add(lc)
                    Case "NH"
                        Me.Options.ReadFromXML(xLL)
                End Select
            Next
        End Sub

        Public Shared Sub WriteProfilesToXML(ByRef w As Xml.XmlWriter,
                ByRef ID As String,
                ByRef Profiles As List(Of AnalysisProfile))
            w.WriteStartElement("PileAnalysisProfiles")
            ' The reader does not use Count; it takes the number of profiles from the child
            ' elements it finds.
            w.WriteAttributeString("Count", Profiles.Count)
            ' Starting at -1 makes the first profile's ID 0.
            Dim IDcount = -1
            For Each p As AnalysisProfile In Profiles
                IDcount += 1
                p.WriteToXML(w, IDcount)
            Next
            w.WriteEndElement()
        End Sub


        Public Shared Sub ReadProfilesFromXML(ByRef xL As Xml.XmlNode,
                                      ByRef Profiles As List(Of AnalysisProfile))
            ' Clearing makes the file's profiles replace the list instead of adding to it.
            Profiles.Clear()
            For Each xLL As Xml.XmlNode In xL.ChildNodes
                Select Case xLL.LocalName
                    Case "PileAnalysisProfile"
                        ' New profiles are built from CountryLookup.GeneralInfo(), since no
                        ' project is passed in.
                        Dim profile As New AnalysisProfile(CountryLookup.GeneralInfo())
                        profile.ReadFromXML(xLL)
                        Profiles.Add(profile)

                End Select
            Next
        End Sub

    End Class



End Module
