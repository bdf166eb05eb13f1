Module LegacyProjectImporter

    Friend Function extractHoloLinkDataDeprecated(ByRef hres As CountryLookup.ProjectModel) As DeepExLink.DeepExProject
        Dim exportedProject = (New ProjectExportHelpers.ModelExporter).ExtractProject(hres)

        For Each naturalDesignSection In hres.DesignSections
            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++
            'save wall parameters related to insitu stage
            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++
            Dim insituStageData = New DeepExLink.SiteModelDx With {.Name = naturalDesignSection.Name}
            Dim leftWallData = ProjectHelpers.ExtractLegacyWallData(naturalDesignSection.Walls(BinaryResources.GetInt(1)).MyWall)
            leftWallData.Positioning = BinaryResources.GetInt(1)
            If naturalDesignSection.UseRightWall Then
                Dim rightWallData = ProjectHelpers.ExtractLegacyWallData(naturalDesignSection.Walls(BinaryResources.GetInt(0)).MyWall)
                rightWallData.Positioning = BinaryResources.GetInt(3)
            End If

            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++
            'save wall surfaces data for each stage
            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++
            Dim numOfStages = naturalDesignSection.GetNumberOfStages()
            For i = BinaryResources.GetInt(1) To numOfStages
                Dim designSectionStage = exportedProject.CurrentModel().StagesList(i)
                Dim stageSurafceTag = TextDecoder.Decode("", 60926) & i.ToString(TextDecoder.Decode("", 62164))
                Dim surfaceSectionLineData As New DeepExLink.SurfaceSectionDx With {.Tag = stageSurafceTag, .Name = stageSurafceTag}

                '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                'save left wall surface
                '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                Dim surfaceSection = New DeepExLink.SurfaceSectionDx.SurfaceSectionItemDx() With {
                .CapStart = CBool(BinaryResources.GetInt(0)), .CapEnd = CBool(BinaryResources.GetInt(1)), .Positioning = BinaryResources.GetInt(1), .SurfaceCategory = BinaryResources.GetInt(1)}
                For Each naturalDesignSectionVertex In naturalDesignSection.Walls(BinaryResources.GetInt(1)).Stages(i).LeftSurface
                    surfaceSection.SurfaceLine.AddVertex(New DeepExLink.Vertex _
                                                            (naturalDesignSectionVertex.X, naturalDesignSectionVertex.Y))
                Next
                surfaceSectionLineData.SectionItems.Add(surfaceSection)

                '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                'save main wall surface
                '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                Dim finalPositioning As Integer = BinaryResources.GetInt(3)
                Dim finalCapEnd As Boolean = CBool(BinaryResources.GetInt(0))
                If naturalDesignSection.UseRightWall Then
                    finalPositioning = BinaryResources.GetInt(0)
                    finalCapEnd = CBool(BinaryResources.GetInt(1))
                End If
                surfaceSection = New DeepExLink.SurfaceSectionDx.SurfaceSectionItemDx() With {
                    .CapStart = CBool(BinaryResources.GetInt(1)), .CapEnd = finalCapEnd,
                    .Positioning = finalPositioning, .SurfaceCategory = BinaryResources.GetInt(1)
                }
                For Each naturalDesignSectionVertex In naturalDesignSection.Walls(BinaryResources.GetInt(1)).Stages(i).RightSurface
                    surfaceSection.SurfaceLine.AddVertex(New DeepExLink.Vertex _
                                                             (naturalDesignSectionVertex.X, naturalDesignSectionVertex.Y))
                Next
                surfaceSectionLineData.SectionItems.Add(surfaceSection)

                '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                'save right wall surface
                '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                If naturalDesignSection.UseRightWall Then
                    surfaceSection = New DeepExLink.SurfaceSectionDx.SurfaceSectionItemDx() With {
                    .CapStart = CBool(BinaryResources.GetInt(1)), .CapEnd = CBool(BinaryResources.GetInt(0)), .Positioning = BinaryResources.GetInt(3), .SurfaceCategory = BinaryResources.GetInt(1)}
                    For Each naturalDesignSectionVertex In naturalDesignSection.Walls(BinaryResources.GetInt(0)).Stages(i).RightSurface
                        surfaceSection.SurfaceLine.AddVertex(New DeepExLink.Vertex _
                                                                 (naturalDesignSectionVertex.X, naturalDesignSectionVertex.Y))
                    Next
                    surfaceSectionLineData.SectionItems.Add(surfaceSection)
                End If

                designSectionStage.AddSurfaceSection(surfaceSectionLineData)
            Next

            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++
            'copy support activity flags
            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++
            If naturalDesignSection.Supports2 IsNot Nothing Then
                For Each naturalDesignSectionSupport In naturalDesignSection.Supports2
                    Dim newValue(naturalDesignSectionSupport.IsActive.Length) As Boolean
                    For i = BinaryResources.GetInt(1) To naturalDesignSectionSupport.IsActive.Length - BinaryResources.GetInt(0)
                        newValue(i) = naturalDesignSectionSupport.IsActive(i)
                    Next
                Next
            End If

            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++
            'handle stage specific data
            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++
            For Each studyStage In naturalDesignSection.Walls(BinaryResources.GetInt(1)).Stages
                Dim miningStageData = New DeepExLink.StageDx With {.Name = studyStage.Name}
            Next

            exportedProject.SiteModelList.Add(insituStageData)
        Next
        Return exportedProject
    End Function

    ''' <summary>
    '''     Wall and section tag helpers for constructing DeepEx entity identifiers,
    '''     together with angle and unit conversion helpers.
    ''' </summary>
    Public Class ProjectHelpers
        Public Const KindNone As Integer = 0
        Public Const KindOne As Integer = 1
        Public Const KindTwo As Integer = 2
        Public Const KindThree As Integer = 3

        Public Const StateFirst As Integer = 0
        Public Const StateSecond As Integer = 1

        Public Const ModeFirst As Integer = 0
        Public Const ModeSecond As Integer = 1
        Public Const ModeThird As Integer = 2
        Public Const ModeFourth As Integer = 3

        ''' <summary>
        '''   Return the tag assigned to a wall defined by its section id and a wall part id.
        ''' </summary>
        ''' <param name="sid">
        '''   The section identification number.
        ''' </param>
        ''' <param name="wid">
        '''   The wall part identification number. 0 targets the whole wall of the section.
        ''' </param>
        ''' <returns>
        '''   The tag to be assigned to an object representing wall part 'wid' of section 'sid'
        ''' </returns>
        Public Shared Function GetWallTagByIndex(ByVal sid As Integer, ByVal wid As Integer)
            If wid = 0 Then
                Return String.Format(TextDecoder.Decode("", 63098), sid)   ' targeting design section wall
            Else
                Return String.Format(TextDecoder.Decode("", 62648), sid, wid)   ' targeting design section wall part
            End If
        End Function

        ''' <summary>
        '''   Return the tag assigned to a wall perimeter defined by its id.
        ''' </summary>
        ''' <param name="sid">
        '''   The identification number of the wall's enclosing section.
        ''' </param>
        ''' <returns>
        '''   The tag to be assigned to an object representing the wall perimeter of the section "sid"
        ''' </returns>
        Public Shared Function GetWallPerimeterTagByIndex(ByVal sid As Integer)
            Return TextDecoder.Decode("", 62804) & sid.ToString(TextDecoder.Decode("", 60586))
        End Function

        ''' <summary>
        '''   Return the tag assigned to a wall segment.
        ''' </summary>
        ''' <param name="wall">
        '''   The tag of a wall to which the wall segment belongs.
        ''' </param>
        ''' <param name="sid">
        '''   The segment identification number.
        ''' </param>
        ''' <returns>
        '''   The tag to be assigned to an object representing the wall segment with ID "sid"
        ''' </returns>
        Public Shared Function GetWallSegmentTagByIndex(ByVal wall As String, ByVal sid As Integer)
            Return wall + TextDecoder.Decode("", 58467) + sid.ToString(TextDecoder.Decode("", 57533))
        End Function

        ''' <summary>
        '''   Return the tag assigned to a working stage of index 'sid'.
        ''' </summary>
        ''' <param name="sid">
        '''   The identification number of the working stage.
        ''' </param>
        ''' <returns>
        '''   The tag required to initialize the working stage object.
        ''' </returns>
        Public Shared Function GetStageTagByIndex(ByVal sid As Integer)
            Return TextDecoder.Decode("", 62997) + sid.ToString(TextDecoder.Decode("", 60434))
        End Function

        ''' <summary>
        '''   Return the tag assigned to a ground surface of index 'sid'.
        ''' </summary>
        ''' <param name="sid">
        '''   The identification number of the ground surface.
        ''' </param>
        ''' <returns>
        '''   The tag required to initialize the surface object.
        ''' </returns>
        Public Shared Function GetSurfaceTagByIndex(ByVal sid As Integer)
            Return TextDecoder.Decode("", 61063) + sid.ToString(TextDecoder.Decode("", 57532))
        End Function

        ''' <summary>
        '''   Return the tag of a node located at the left or right wall.
        ''' </summary>
        ''' <param name="sid">
        '''   The node identification number.
        ''' </param>
        ''' <param name="OnLeftWall">
        '''   The isLeftWall boolean flag.
        ''' </param>
        ''' <returns>
        '''   The node tag for the requested wall side.
        ''' </returns>
        Public Shared Function GetNodeTag(ByVal sid As Integer, ByVal OnLeftWall As Boolean) As String
            Dim Side As String
            If OnLeftWall Then Side = TextDecoder.Decode("", 63628) Else Side = TextDecoder.Decode("", 60320)
            Return Side + sid.ToString(TextDecoder.Decode("", 57605))
        End Function

        ''' <summary>
        '''   Return the tag assigned to a wall footing defined by its id.
        ''' </summary>
        ''' <param name="fid">
        '''   The identification number of the wall footing.
        ''' </param>
        ''' <returns>
        '''   The tag to be assigned to an object representing the wall footing with Id = fid
        ''' </returns>
        Public Shared Function GetFootingTag(ByVal fid As Integer)
            Return TextDecoder.Decode("", 60164) + fid.ToString(TextDecoder.Decode("", 62531))
        End Function

        ''' <summary>
        '''   Return the tag assigned to a bearing plate defined by its id.
        ''' </summary>
        ''' <param name="spid">
        '''   The bearing plate's identification number.
        ''' </param>
        ''' <returns>
        '''   The tag to be assigned to the bearing plate.
        ''' </returns>
        Public Shared Function GetBearingPlateTag(ByVal spid As Integer)
            Return TextDecoder.Decode("", 61125) & spid.ToString(TextDecoder.Decode("", 60093))
        End Function

        ''' <summary>
        '''   Return the tag assigned to a beam section defined by its section number "id" and its member usage type "mid"
        ''' </summary>
        ''' <param name="id">
        '''   The beam cross section's identification number.
        ''' </param>
        ''' <param name="mid">
        '''   The beam member's usage type (0 to 3).
        ''' </param>
        ''' <returns>
        '''   The tag to be assigned to the created beam section.
        ''' </returns>
        Public Shared Function GetBeamSectionTag(ByVal id As Integer, ByVal mid As Integer) As String
            Dim Section = TextDecoder.Decode("", 58300)
            Select Case mid
                Case 0 : Section = TextDecoder.Decode("", 59558)
                Case 1 : Section = TextDecoder.Decode("", 63663)
                Case 2 : Section = TextDecoder.Decode("", 61611)
                Case 3 : Section = TextDecoder.Decode("", 58811)
            End Select
            Return Section + id.ToString(TextDecoder.Decode("", 63420))
        End Function

        ''' <summary>
        '''   Return the tag assigned to the hydraulic section defined by its section number "id" and its member usage type "mid"
        ''' </summary>
        ''' <param name="id">
        '''   The section's identification number.
        ''' </param>
        ''' <param name="mid">
        '''   The member's usage type.
        ''' </param>
        ''' <returns>
        '''   The tag to be assigned to the hydraulic section.
        ''' </returns>
        Public Shared Function GetHydraulicSectionTag(ByVal id As Integer, ByVal mid As Integer) As String
            Dim Section = TextDecoder.Decode("", 59625)
            Select Case mid
                Case 0 : Section = TextDecoder.Decode("", 62003)
                Case BinaryResources.GetInt(0) : Section = TextDecoder.Decode("", 63018)
            End Select
            Return Section + id.ToString(TextDecoder.Decode("", 59729))
        End Function

        ''' <summary>
        '''   Return the tag assigned to a beam section defined by its profile tag and its member usage type "mid"
        ''' </summary>
        ''' <param name="profileTag">
        '''   The beam cross section's tag.
        ''' </param>
        ''' <param name="mid">
        '''   The beam member's usage type (0 to 3).
        ''' </param>
        ''' <returns>
        '''   The tag to be assigned to the created beam section.
        ''' </returns>
        Public Shared Function GetBeamSectionTag(ByVal profileTag As String, ByVal mid As Integer) As String
            Dim Section = TextDecoder.Decode("", 57785)
            Select Case mid
                Case 0 : Section = TextDecoder.Decode("", 61759)
                Case 1 : Section = TextDecoder.Decode("", 63221)
                Case 2 : Section = TextDecoder.Decode("", 60855)
                Case 3 : Section = TextDecoder.Decode("", 60283)
            End Select
            Return Section + profileTag
        End Function

        ''' <summary>
        '''   Return the tag assigned to a concrete beam section defined by its section number "id" and
        '''   its member usage type "mid"
        ''' </summary>
        ''' <param name="id">
        '''   The beam cross section's identification number.
        ''' </param>
        ''' <param name="mid">
        '''   The beam member's usage type (0 to 3).
        ''' </param>
        ''' <returns>
        '''   The tag to be assigned to the created beam section.
        ''' </returns>
        Public Shared Function GetConcreteSectionTag(ByVal id As Integer, ByVal mid As Integer) As String
            Dim Section = TextDecoder.Decode("", 58222)
            Select Case mid
                Case 0 : Section = TextDecoder.Decode("", 57983)
                Case 1 : Section = TextDecoder.Decode("", 59162)
                Case 2 : Section = TextDecoder.Decode("", 57674)
                Case 3 : Section = TextDecoder.Decode("", 57856)
            End Select
            Return Section + id.ToString(TextDecoder.Decode("", 60352))
        End Function

        ''' <summary>
        '''   Return the tag assigned to a wale section defined by its section number "id"
        ''' </summary>
        ''' <param name="id">
        '''   The cross section's identification number.
        ''' </param>
        ''' <returns>
        '''   The tag to be assigned to the created section
        ''' </returns>
        Public Shared Function GetWaleSectionTag(ByVal id As Integer) As String
            Return TextDecoder.Decode("", 57641) + id.ToString(TextDecoder.Decode("", 61267))
        End Function

        ''' <summary>
        '''   Return the tag assigned to a support defined by its group number "gid".
        ''' </summary>
        ''' <param name="gid">
        '''   The support group identification number.
        ''' </param>
        ''' <param name="sid">
        '''   The support identification number.
        ''' </param>
        ''' <returns>
        '''   The tag to be assigned to the created support.
        ''' </returns>
        Public Shared Function GetSupportTag(ByVal gid As Integer, ByVal sid As Integer) As String
            Return TextDecoder.Decode("", 59305) + gid.ToString(TextDecoder.Decode("", 63222))
        End Function

        ''' <summary>
        '''   Return the tag assigned to a wale defined by its id.
        ''' </summary>
        ''' <param name="wid">
        '''   The wale identification number.
        ''' </param>
        ''' <returns>
        '''   The tag to be assigned to the created wale.
        ''' </returns>
        Public Shared Function GetWaleTag(ByVal wid As Integer) As String
            Return TextDecoder.Decode("", 59409) + wid.ToString(TextDecoder.Decode("", 60994))
        End Function

        ''' <summary>
        '''   Return a rotation angle converted into another angle convention.
        ''' </summary>
        ''' <param name="angle">
        '''   The rotation angle in degree
        ''' </param>
        ''' <returns>
        '''   the new rotation angle value
        ''' </returns>
        Public Shared Function NormalizeAngle(ByVal angle As Double) As Double
            Return (-(angle - BinaryResources.GetDouble(198)) + BinaryResources.GetDouble(719)) Mod BinaryResources.GetDouble(719)
        End Function

        ''' <summary>
        '''   Return the normalized angle reduced against a reference angle.
        ''' </summary>
        ''' <param name="angle">
        '''   The rotation angle in degrees.
        ''' </param>
        ''' <returns>
        '''   The new rotation angle value
        ''' </returns>
        Public Shared Function GetUnityAngle(ByVal angle As Double) As Double
            Dim rev As Double
            Dim tested As Double = NormalizeAngle(angle) - BinaryResources.GetDouble(198)
            If tested > BinaryResources.GetDouble(90) Then
                rev = BinaryResources.GetDouble(720) + tested
            Else
                rev = tested
            End If
            Return rev
        End Function

        ''' <summary>
        '''   Convert a value from radian to degree, and vice-versa.
        ''' </summary>
        ''' <param name="value">
        '''   The value to convert from a unit to another, depending on the method.
        ''' </param>
        ''' <returns>
        '''   Return the converted value expressed in a specific unit.
        ''' </returns>
        Public Shared Function Rad2Deg(ByVal value As Double) As Double
            Return value * BinaryResources.GetDouble(194)
        End Function
        Public Shared Function Deg2Rad(ByVal value As Double) As Double
            Return value * BinaryResources.GetDouble(242)
        End Function

        ''' <summary>
        '''   Builds and returns a section for each diaphragm part of a concrete wall
        ''' </summary>
        ''' <param name="iWall"></param>
        ''' <param name="hres"></param>
        ''' <returns></returns>
        Public Shared Function extractConcreteDetailSectionData(ByRef iWall As WallDesign.Wall, ByRef hres As CountryLookup.ProjectModel) As System.Collections.Generic.List(Of SectionAnalysis.SectionState)
            Dim conId As Integer = BinaryResources.GetInt(1)
            Dim sectionList As New System.Collections.Generic.List(Of SectionAnalysis.SectionState)
            For Each wallSectionPart In iWall.Diaphragm
                Dim sectionProfile = New SectionAnalysis.SectionState
                sectionProfile.SetFromConcreteSection _
                    (wallSectionPart,
                     BinaryResources.GetDouble(8), CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(1)),
                     CBool(BinaryResources.GetInt(0)),
                     conId, CBool(BinaryResources.GetInt(0)), BinaryResources.GetInt(0),
                     hres.Concrete, hres.RebarSteel,
                     hres.GeneralInfo)
                sectionList.Add(sectionProfile)
            Next
            Return sectionList
        End Function

        ''' <summary>
        '''   Extract the wall position and dimensions from the legacy data model
        ''' </summary>
        ''' <param name="legacyWall">
        '''   The original wall geometry through which the position is extracted
        ''' </param>
        ''' <returns>
        '''   Wall segment object with location information attached
        ''' </returns>
        Friend Shared Function ExtractLegacyWallData(ByRef legacyWall As WallAnalysis.RetainingWall) As DeepExLink.WallSegmentDx
            Dim wallSegment = New DeepExLink.WallSegmentDx
            wallSegment.Transform = New DeepExLink.TransformDx() With {.Position = New DeepExLink.Vertex(legacyWall.X, legacyWall.Top)}
            wallSegment.Dimension = New DeepExLink.Vertex(legacyWall.WallSpacing(), legacyWall.WallWidth(), legacyWall.L)
            Return wallSegment
        End Function

        Friend Shared Function convDX() As Double
            Return CountryLookup.Project3D.GeneralInfo.x
        End Function

        Friend Shared Function convDXtoBig(ByVal value As Double) As Double
            Return value * CountryLookup.Project3D.GeneralInfo.x
        End Function

        Friend Shared Function convDXtoSmall(ByVal value As Double) As Double
            Return value / CountryLookup.Project3D.GeneralInfo.x
        End Function

        Friend Shared Function getUnitSystem() As Integer
            Return CountryLookup.Project3D.GeneralInfo.UnitSystem
        End Function

    End Class

End Module
