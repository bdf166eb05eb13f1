''' <summary>
''' Keeps a shared list of named pile analysis profiles, each linking a set of integer pile install
''' method codes to one set of helical analysis settings. Default profiles come from per-method
''' factory functions that all set safety factors of 3.0 and switch on tip resistance and settlement
''' analysis. A lookup by install code returns a copy of the first matching profile. Profiles
''' round-trip through XML as a container element holding one element per profile, whose settings
''' are nested inside it.
''' </summary>
Module MOD_PIleAnalysisProfile
    Public PileAnalysisProfiles As New List(Of PileAnalysisProfile)
    Public Class PileAnalysisProfile
        Public Name As String
        Public PileInstallMethods As New List(Of Integer)
        Public H As Helical_Analysis_Settings

        ''' <summary>
        ''' Every profile owns its own settings object, built from the project info that is passed
        ''' in.
        ''' </summary>
        Sub New(ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            H = New Helical_Analysis_Settings(MyI)

        End Sub
        ''' <summary>
        ''' Because P is ByRef, the caller's variable is replaced by a new profile, so whatever it
        ''' held before is discarded. The install codes are appended to the new, empty list, and the
        ''' settings are copied into the new settings object, so later edits to the copy leave this
        ''' profile unchanged.
        ''' </summary>
        Sub Copy(ByRef P As PileAnalysisProfile)
            P = New PileAnalysisProfile(MOD_3D_Project.GeneralInfo)
            P.Name = Name
            P.PileInstallMethods.AddRange(PileInstallMethods)
            H.CopyTo(P.H)
        End Sub

        ''' <summary>
        ''' The order matters because lookup takes the first match. Drilled, caisson and CFA all
        ''' register code 1, so with these defaults code 1 finds the drilled profile, code 2 the
        ''' driven one and code 6 the drilled-in-displacement one.
        ''' </summary>
        Sub SetDefaultProfiles(ByRef P As List(Of PileAnalysisProfile), ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            P.Clear()
            P.Add(AddDrilledMethod(MyI))
            P.Add(AddCaissonMethod(MyI))
            P.Add(AddCFAMethod(MyI))
            P.Add(AddDrilledInDispMethod(MyI))
            P.Add(AddDrivenMethod(MyI))
        End Sub

        Function AddDrilledMethod(ByRef MyI As ProjectInfoHelper.ProjectInfo2) As PileAnalysisProfile
            Dim PAP = New PileAnalysisProfile(MyI)
            PAP.H.ApplyRecommendedNHmethods(PAP.H, False, 1)
            PAP.Name = "Drilled pile methods"
            PAP.H.FS_HelicalBearing = 3.0
            PAP.H.FS_HelicalShaft = 3.0
            PAP.PileInstallMethods.Add(1)
            PAP.H.IncludeTipResistance = True
            PAP.H.PerformSettlementAnalysis = True
            Return PAP
        End Function
        Function AddCaissonMethod(ByRef MyI As ProjectInfoHelper.ProjectInfo2) As PileAnalysisProfile
            Dim PAP = New PileAnalysisProfile(MyI)
            PAP.H.ApplyRecommendedNHmethods(PAP.H, False, 3)
            PAP.Name = "Caisson pile methods"
            PAP.H.FS_HelicalBearing = 3.0
            PAP.H.FS_HelicalShaft = 3.0
            PAP.PileInstallMethods.Add(1)
            PAP.H.IncludeTipResistance = True
            PAP.H.PerformSettlementAnalysis = True
            Return PAP
        End Function

        Function AddCFAMethod(ByRef MyI As ProjectInfoHelper.ProjectInfo2) As PileAnalysisProfile
            Dim PAP = New PileAnalysisProfile(MyI)
            PAP.H.ApplyRecommendedNHmethods(PAP.H, False, 5)
            PAP.Name = "CFA pile methods"
            PAP.H.FS_HelicalBearing = 3.0
            PAP.H.FS_HelicalShaft = 3.0
            PAP.PileInstallMethods.Add(1)
            PAP.H.IncludeTipResistance = True
            PAP.H.PerformSettlementAnalysis = True
            Return PAP
        End Function

        Function AddDrivenMethod(ByRef MyI As ProjectInfoHelper.ProjectInfo2) As PileAnalysisProfile
            Dim PAP = New PileAnalysisProfile(MyI)
            PAP.H.ApplyRecommendedNHmethods(PAP.H, False, 2)
            PAP.Name = "Driven pile methods"
            PAP.H.FS_HelicalBearing = 3.0
            PAP.H.FS_HelicalShaft = 3.0
            PAP.PileInstallMethods.Add(2)
            PAP.H.IncludeTipResistance = True
            PAP.H.PerformSettlementAnalysis = True
            Return PAP
        End Function

        Function AddDrilledInDispMethod(ByRef MyI As ProjectInfoHelper.ProjectInfo2) As PileAnalysisProfile
            Dim PAP = New PileAnalysisProfile(MyI)
            PAP.H.ApplyRecommendedNHmethods(PAP.H, False, 6)
            PAP.Name = "Drilled-in-displacement pile methods"
            PAP.H.FS_HelicalBearing = 3.0
            PAP.H.FS_HelicalShaft = 3.0
            PAP.PileInstallMethods.Add(6)
            PAP.H.IncludeTipResistance = True
            PAP.H.PerformSettlementAnalysis = True
            Return PAP
        End Function

        ''' <summary>
        ''' Each profile is checked in list order. For code 2 with the defaults, the first four
        ''' profiles fail and a copy of the driven profile is returned. If no profile lists the
        ''' code, or the list is empty, the result is Nothing. The instance made before the loop is
        ''' replaced inside Copy.
        ''' </summary>
        Shared Function ReturnApplicableAnalysisProfile(ByRef MyInstallPileType As Integer, ByRef P As List(Of PileAnalysisProfile)) As PileAnalysisProfile
            Dim MyP As New PileAnalysisProfile(MOD_3D_Project.GeneralInfo)
            For i = 0 To P.Count - 1
                If P(i).PileInstallMethods.Contains(MyInstallPileType) Then
                    P(i).Copy(MyP)
                    Return MyP
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Each install code becomes its own repeated element, so a profile with no codes writes
        ''' none.
        ''' </summary>
        Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement("PileAnalysisProfile")
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("Name", Name)
            For Each I In PileInstallMethods
                w.WriteElementString("PileInstallMethod", CStr(I))
            Next
            H.WriteToXML(w, Name)

            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Only the install codes are cleared first, while the name and settings keep their values
        ''' unless matching elements exist. Other element names are skipped, and CInt throws if a
        ''' code's text is not numeric.
        ''' </summary>
        Sub ReadFromXML(ByRef xL As Xml.XmlNode)
            PileInstallMethods.Clear()

            For Each xL1 As Xml.XmlNode In xL.ChildNodes
                Select Case xL1.LocalName
                    Case Is = "Name"
                        Name = xL1.InnerText
                    Case Is = "PileInstallMethod"
                        Dim I As Integer = CInt(xL1.InnerText)
                        PileInstallMethods.Add(I)
                    Case Is = "HelicalAnalysisSettings"
                        H.ReadFromXML(xL1)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' The container's ID attribute holds the profile count, and each profile gets its
        ''' zero-based position as its ID. For example, three profiles give a container ID of "3"
        ''' and profile IDs "0", "1" and "2".
        ''' </summary>
        Shared Sub WriteProfilesToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, ByRef P As List(Of PileAnalysisProfile))
            w.WriteStartElement("PileAnalysisProfiles")
            w.WriteAttributeString("ID", CStr(P.Count))
            Dim i As Integer = -1
            For Each PAP In P
                i = i + 1
                PAP.WriteToXML(w, i)
            Next
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' The list is rebuilt in document order, which keeps the first-match lookup order. ID
        ''' attributes are not read, and child elements other than profiles are ignored.
        ''' </summary>
        Shared Sub ReadProfilesFromXML(ByRef xL As Xml.XmlNode, ByRef P As List(Of PileAnalysisProfile))
            P.Clear()
            For Each xL1 As Xml.XmlNode In xL.ChildNodes
                Select Case xL1.LocalName
                    Case Is = "PileAnalysisProfile"
                        Dim PAP = New PileAnalysisProfile(MOD_3D_Project.GeneralInfo)
                        PAP.ReadFromXML(xL1)
                        P.Add(PAP)
                End Select
            Next
        End Sub

    End Class
End Module
