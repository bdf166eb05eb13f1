''' <summary>
''' Holds the input description of a retaining wall and the per-node, per-stage result store that a
''' wall solver fills. RetainingWall carries geometry, wall friction and restraint settings. It
''' converts its units, copies selected groups of fields to another wall and round-trips itself
''' through an XML element, while width, spacing and type come from CountryLookup.Project3D.Walls by
''' MyWallIndex. WallSolver owns many node-by-stage arrays plus the RES section, and
''' RedimWallResults must size them before solvers, copies or integrals touch them. Most WallSolver
''' helpers walk RES.ElementLengths as node elevations falling from top to bottom, integrate node
''' values over each element with the trapezoid rule, and locate load centroids or nearest nodes
''' from those elevations.
''' </summary>
Module WallAnalysis
    ' how the wall friction angle is taken (RetainingWall.DFrictionType): none, DFRP percent of phi, or DFR degrees
    Public Enum DFrictionTypes
        None = 0
        PercentOfPhi = 1
        UserDefined = 2
    End Enum
    ''' <summary>
    ''' Input record for one wall. MyWallIndex ties it to CountryLookup.Project3D.Walls, from which
    ''' width, spacing and, for non-RT walls, the type are read. Every other value is held here and
    ''' is what Copy, ModifyUnits, WriteToXML and ReadXML move around. In xAtElev, X is the face
    ''' position at elevation Top and BetaWall is the tilt in degrees.
    ''' </summary>
    Public Class RetainingWall
        Public Name As String
        ''' <summary>
        ''' Index into CountryLookup.Project3D.Walls; WallWidth, WallSpacing and WallType all look
        ''' the wall up by it, and Copy carries it over on every call.
        ''' </summary>
        Public MyWallIndex As Integer
        Public MyWallIndexTag As String
        ''' <summary>
        ''' When UseRT_Wall is True, WallType skips the project lookup and returns its fixed code;
        ''' Copy carries both fields whatever its option flags.
        ''' </summary>
        Public MyRT_WallIndex As Integer
        Public UseRT_Wall As Boolean
        Public Top As Double
        Public X As Double
        Public Y As Double
        ''' <summary>
        ''' Node count; the partial dx property returns L / Nd, or 0 when Nd is 0, and Copy
        ''' transfers it only with the dimension group.
        ''' </summary>
        Public Nd As Integer
        Public L As Double
        ''' <summary>
        ''' ELpass is scaled and rounded as a length in ModifyUnits, and UseElPass travels with it
        ''' in the dimension group of Copy.
        ''' </summary>
        Public UseElPass As Boolean
        Public ELpass As Double
        ''' <summary>
        ''' Profile, ForcePoints and R_WgradientDepth are not touched by Copy, WriteToXML or
        ''' ReadXML, so they do not survive a copy or a save and reload through these methods.
        ''' </summary>
        Public Profile As PathDetection.PathShape
        Public ForcePoints As New List(Of NodeTools.Node)
        ''' <summary>
        ''' Holds a DFrictionTypes value as an Integer; SetDefault stores 1, which is PercentOfPhi.
        ''' </summary>
        Public DFrictionType As Integer
        Public DFR As Double
        Public DFRP As Double ' Delta Rakine External for passive verification
        Public OptUseDifferentActiveDelta As Boolean
        Public DFR_A As Double ' for active coulomb
        Public DFR_AP As Double ' Delta Rakine External for active verification
        Public adhesionPer As Double
        Public BaseDeltaPercent As Double
        Public adhesionPerSu As Double
        Public IsSlave As Boolean
        Public WallIsInclined As Boolean
        ''' <summary>
        ''' Tilt angle in degrees: xAtElev converts it with ToRadians before Math.Tan and Math.Cos,
        ''' and ModifyUnits leaves it unscaled.
        ''' </summary>
        Public BetaWall As Double
        ''' <summary>
        ''' Restraint flags at the top and bottom, copied only when Copy is asked for restraints;
        ''' SetDefault clears all four.
        ''' </summary>
        Public FIX_ROT_top As Boolean
        Public FIX_ROT_bot As Boolean
        Public FIX_TR_top As Boolean
        Public FIX_TR_bot As Boolean
        ''' <summary>
        ''' Written to XML under the short tags pal, b and a for Pressure, Elevation and SoilIndex;
        ''' ModifyUnits and ReadXML use it without checking it, so it must already exist.
        ''' </summary>
        Public Anchorage As UnitConversions.ProfilePoint
        Public HasBaseFooting As Boolean
        Public R_WgradientDepth As Double
        ''' <summary>
        ''' Created together with the wall, so ReadXML can fill it in place; Copy gives the target
        ''' BaseFoot.Clone whatever the option flags say.
        ''' </summary>
        Public BaseFoot As New FootingHelpers.BaseFooting

        Public Sub New()
            Name = ""
        End Sub

        ''' <summary>
        ''' Reads the width of the linked project wall. Any exception during the lookup, such as an
        ''' index outside Walls, yields 0.5 instead, so callers always get a number.
        ''' </summary>
        Public Function WallWidth() As Double
            Dim Result As Double
            Try
                Result = CountryLookup.Project3D.Walls(MyWallIndex).Width
            Catch ex As Exception
                Result = 0.5
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Same lookup pattern as WallWidth but for S; a failing lookup yields 1, so multiplying a
        ''' value by the spacing then leaves it unchanged.
        ''' </summary>
        Public Function WallSpacing() As Double
            Dim Result As Double
            Try
                Result = CountryLookup.Project3D.Walls(MyWallIndex).S
            Catch ex As Exception
                Result = 1
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Short form that passes False for restraints, tag, dimensions and friction, so only the
        ''' name (when asked), the wall and RT indexes, the RT flag and the base footing reach w.
        ''' </summary>
        Public Sub Copy(ByRef w As RetainingWall, ByVal OptCopyName As Boolean)

            Copy(w, OptCopyName, False, False, False, False)

        End Sub

        ''' <summary>
        ''' Unlike WallWidth, this lookup has no fallback: with UseRT_Wall False, an invalid
        ''' MyWallIndex raises to the caller. RT walls return the constant 18 without touching the
        ''' project.
        ''' </summary>
        Public Function WallType() As Integer
            If UseRT_Wall = False Then
                Return CountryLookup.Project3D.Walls(MyWallIndex).WallType
            Else
                Return 18
            End If
        End Function

        ''' <summary>
        ''' Copies this wall's settings into w in groups chosen by the flags. MyWallIndex,
        ''' MyRT_WallIndex, UseRT_Wall, HasBaseFooting and the footing are copied on every call;
        ''' name, tag, dimensions, friction and restraints only when their flag is True. Fields left
        ''' out keep whatever w already held, so a partial copy merges into w rather than replacing
        ''' it.
        ''' </summary>
        Public Sub Copy(ByRef w As RetainingWall, ByVal OptCopyName As Boolean, ByVal OptCopyRestrains As Boolean, ByVal OptCopyTag As Boolean, ByRef OptCopyDimensions As Boolean, ByVal OptCopyFriction As Boolean)
            If OptCopyName = True Then
                w.Name = Name
            End If
            w.MyWallIndex = MyWallIndex

            If OptCopyTag = True Then
                w.MyWallIndexTag = MyWallIndexTag
            End If

            w.MyRT_WallIndex = MyRT_WallIndex
            w.UseRT_Wall = UseRT_Wall

            ' The dimension group includes Nd, IsSlave and the inclination as well as the
            ' coordinates and length, and it rebuilds Anchorage.
            If OptCopyDimensions = True Then

                w.Top = Top
                w.X = X
                w.Y = Y

                w.L = L
                w.UseElPass = UseElPass
                w.ELpass = ELpass

                w.WallIsInclined = WallIsInclined
                w.BetaWall = BetaWall
                w.IsSlave = IsSlave
                w.Nd = Nd
                ' A new ProfilePoint is filled field by field, so after the copy w does not share
                ' this wall's Anchorage object.
                w.Anchorage = New UnitConversions.ProfilePoint
                w.Anchorage.Pressure = Anchorage.Pressure
                w.Anchorage.Elevation = Anchorage.Elevation
                w.Anchorage.SoilIndex = Anchorage.SoilIndex

            End If

            ' Friction group: the type selector, the three delta values, the active-delta option
            ' and the adhesion and base percentages move together.
            If OptCopyFriction = True Then


                w.DFrictionType = DFrictionType
                w.DFR = DFR
                w.DFRP = DFRP
                w.OptUseDifferentActiveDelta = OptUseDifferentActiveDelta
                w.DFR_A = DFR_A
                w.DFR_AP = DFR_AP
                w.adhesionPer = adhesionPer
                w.BaseDeltaPercent = BaseDeltaPercent
                w.adhesionPerSu = adhesionPerSu


            End If

            If OptCopyRestrains = True Then

                w.FIX_ROT_top = FIX_ROT_top
                w.FIX_ROT_bot = FIX_ROT_bot
                w.FIX_TR_top = FIX_TR_top
                w.FIX_TR_bot = FIX_TR_bot

            End If

            ' Footing data is copied outside every option; BaseFoot must be set here because Clone
            ' is called on it.
            w.HasBaseFooting = HasBaseFooting
            w.BaseFoot = BaseFoot.Clone

        End Sub

        ''' <summary>
        ''' Horizontal coordinate of a wall face at elevation Elev. Side -1 selects the face at X;
        ''' any other value selects the face offset by the section width. On an inclined wall both
        ''' faces shift by (Top - Elev) * tan(BetaWall) and the width is projected by cos(BetaWall).
        ''' Example: X 8, Top 88, Elev 78, BetaWall 5 degrees and width 0.6 give 8 + 10 * 0.0875 =
        ''' 8.875 on side -1 and 8 + 0.6 * 0.9962 + 0.875 = 9.473 on the other side.
        ''' </summary>
        Public Function xAtElev(ByRef Elev As Double, ByRef Side As Double, ByRef Section As WallDesign.Wall) As Double
            Dim Result As Double
            If Side = -1 Then
                Result = X
                ' A vertical wall keeps this face at X for every elevation; only the inclined case
                ' depends on Elev.
                If WallIsInclined = True Then
                    Result = (X + (Top - Elev) * Math.Tan(ToRadians(BetaWall)))
                End If
            Else
                Result = (X + Section.GetSectionWidth)
                If WallIsInclined = True Then
                    Result = (X + Section.GetSectionWidth * Math.Cos(ToRadians(BetaWall))) + (Top - Elev) * Math.Tan(ToRadians(BetaWall))
                End If
            End If
            Return Result
        End Function

        ''' <summary>
        ''' Loads default input values. Only the listed fields change; Y, ELpass, DFRP and the other
        ''' friction values, Anchorage and the footing keep what they had.
        ''' </summary>
        Public Sub SetDefault()
            Nd = 41
            X = 8
            IsSlave = True
            Top = 88
            L = 98
            DFrictionType = 1
            DFR = 2 / 3
            adhesionPer = 1
            FIX_ROT_bot = False
            FIX_ROT_top = False
            FIX_TR_bot = False
            FIX_TR_top = False
        End Sub

        ''' <summary>
        ''' Converts stored values to other units: lengths (Top, L, X, Y, ELpass, footing width and
        ''' thickness) are multiplied by U.L and the anchorage pressure by U.Dx. With DoRound,
        ''' lengths are then rounded to U.h decimals and the pressure to U.j decimals. Angles,
        ''' friction percentages and Nd are left as they are, and a second call scales again, so
        ''' callers must track which units the wall is in.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)

            Top *= U.L
            L *= U.L
            X *= U.L
            Y *= U.L
            ELpass *= U.L
            Anchorage.Pressure *= U.Dx
            ' Rounding follows the scaling, so the decimal counts apply in the new units.
            If DoRound = True Then
                Top = Math.Round(Top, U.h)
                L = Math.Round(L, U.h)
                Anchorage.Pressure = Math.Round(Anchorage.Pressure, U.j)
                X = Math.Round(X, U.h)
                Y = Math.Round(Y, U.h)
                ELpass = Math.Round(ELpass, U.h)
            End If
            ' The footing is optional here: a Nothing footing is skipped rather than raising.
            If BaseFoot IsNot Nothing Then
                BaseFoot.Width *= U.L
                BaseFoot.Thickness *= U.L
                If DoRound = True Then
                    BaseFoot.Width = Math.Round(BaseFoot.Width, U.h)
                    BaseFoot.Thickness = Math.Round(BaseFoot.Thickness, U.h)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Writes the wall as a WallInfo element with an Index attribute and one child per field,
        ''' then BaseFoot as a nested element when present. CStr formats numbers and Booleans with
        ''' the current culture, and ReadXML parses them back by implicit conversion under the
        ''' culture in force when it runs, so the decimal separator must match for a round trip.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)

            w.WriteStartElement("WallInfo")

            w.WriteAttributeString("Index", ID)


            w.WriteElementString("Name", Name)
            w.WriteElementString("MyWallIndex", CStr(MyWallIndex))
            w.WriteElementString("MyWallIndexTag", MyWallIndexTag)
            w.WriteElementString("MyRT_WallIndex", CStr(MyRT_WallIndex))
            w.WriteElementString("UseRT_Wall", CStr(UseRT_Wall))

            w.WriteElementString("Top", CStr(Top))
            w.WriteElementString("X", CStr(X))
            w.WriteElementString("Y", CStr(Y))
            w.WriteElementString("L", CStr(L))

            w.WriteElementString("UseElPass", CStr(UseElPass))
            w.WriteElementString("ELpass", CStr(ELpass))

            w.WriteElementString("WallIsInclined", CStr(WallIsInclined))
            w.WriteElementString("BetaWall", CStr(BetaWall))
            w.WriteElementString("IsSlave", CStr(IsSlave))
            w.WriteElementString("Nd", CStr(Nd))
            ' Anchorage values go under the short tags pal, b and a; ReadXML maps the same tags
            ' back.
            w.WriteElementString("pal", CStr(Anchorage.Pressure))
            w.WriteElementString("b", CStr(Anchorage.Elevation))
            w.WriteElementString("a", CStr(Anchorage.SoilIndex))

            w.WriteElementString("DFrictionType", CStr(DFrictionType))
            w.WriteElementString("DFR", CStr(DFR))
            w.WriteElementString("DFRP", CStr(DFRP))
            w.WriteElementString("OptUseDifferentActiveDelta", CStr(OptUseDifferentActiveDelta))
            w.WriteElementString("DFR_A", CStr(DFR_A))
            w.WriteElementString("DFR_AP", CStr(DFR_AP))
            w.WriteElementString("adhesionPer", CStr(adhesionPer))
            w.WriteElementString("BaseDeltaPercent", CStr(BaseDeltaPercent))
            w.WriteElementString("adhesionPerSu", CStr(adhesionPerSu))

            w.WriteElementString("FIX_ROT_top", CStr(FIX_ROT_top))
            w.WriteElementString("FIX_ROT_bot", CStr(FIX_ROT_bot))
            w.WriteElementString("FIX_TR_top", CStr(FIX_TR_top))
            w.WriteElementString("FIX_TR_bot", CStr(FIX_TR_bot))

            w.WriteElementString("HasBaseFooting", CStr(HasBaseFooting))

            ' A wall without a footing writes no BaseFoot element, and ReadXML then leaves the
            ' existing footing untouched.
            If BaseFoot IsNot Nothing Then BaseFoot.WriteToXML(w, "BaseFoot", "BaseFoot")

            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Reads the child nodes of a WallInfo element. Each known tag sets its field by implicit
        ''' conversion of InnerText, so text that cannot convert raises. Unknown tags are ignored
        ''' and absent tags leave the current value, so the result depends on the state before the
        ''' call; element order does not matter.
        ''' </summary>
        Public Sub ReadXML(ByRef Nodes As Xml.XmlNodeList)

            For Each xmlChildNode As Xml.XmlNode In Nodes
                Select Case xmlChildNode.LocalName
                    Case "Name" : Name = xmlChildNode.InnerText
                    Case "MyWallIndex" : MyWallIndex = xmlChildNode.InnerText
                    Case "MyWallIndexTag" : MyWallIndexTag = xmlChildNode.InnerText
                    Case "MyRT_WallIndex" : MyRT_WallIndex = xmlChildNode.InnerText
                    Case "UseRT_Wall" : UseRT_Wall = xmlChildNode.InnerText
                    Case "Top" : Top = xmlChildNode.InnerText
                    Case "X" : X = xmlChildNode.InnerText
                    Case "Y" : Y = xmlChildNode.InnerText
                    Case "L" : L = xmlChildNode.InnerText
                    Case "UseElPass" : UseElPass = xmlChildNode.InnerText
                    Case "ELpass" : ELpass = xmlChildNode.InnerText
                    Case "WallIsInclined" : WallIsInclined = xmlChildNode.InnerText
                    Case "BetaWall" : BetaWall = xmlChildNode.InnerText
                    Case "IsSlave" : IsSlave = xmlChildNode.InnerText
                    Case "Nd" : Nd = xmlChildNode.InnerText
                    ' These tags write straight into Anchorage, so it must exist before reading.
                    Case "pal" : Anchorage.Pressure = xmlChildNode.InnerText
                    Case "b" : Anchorage.Elevation = xmlChildNode.InnerText
                    Case "a" : Anchorage.SoilIndex = xmlChildNode.InnerText
                    Case "DFrictionType" : DFrictionType = xmlChildNode.InnerText
                    Case "DFR" : DFR = xmlChildNode.InnerText
                    Case "DFRP" : DFRP = xmlChildNode.InnerText
                    Case "OptUseDifferentActiveDelta" : OptUseDifferentActiveDelta = xmlChildNode.InnerText
                    Case "DFR_A" : DFR_A = xmlChildNode.InnerText
                    Case "DFR_AP" : DFR_AP = xmlChildNode.InnerText
                    Case "adhesionPer" : adhesionPer = xmlChildNode.InnerText
                    Case "BaseDeltaPercent" : BaseDeltaPercent = xmlChildNode.InnerText
                    Case "adhesionPerSu" : adhesionPerSu = xmlChildNode.InnerText
                    Case "FIX_ROT_top" : FIX_ROT_top = xmlChildNode.InnerText
                    Case "FIX_ROT_bot" : FIX_ROT_bot = xmlChildNode.InnerText
                    Case "FIX_TR_top" : FIX_TR_top = xmlChildNode.InnerText
                    Case "FIX_TR_bot" : FIX_TR_bot = xmlChildNode.InnerText
                    Case "HasBaseFooting" : HasBaseFooting = xmlChildNode.InnerText
                    ' The footing reads its own children into the existing BaseFoot instead of
                    ' replacing it.
                    Case "BaseFoot" : BaseFoot.ReadXML(xmlChildNode.ChildNodes)
                End Select
            Next
        End Sub
    End Class

#Region "Wall Results"
    ''' <summary>
    ''' Result store and post-processing for one wall. Two-index arrays hold values with node first
    ''' and stage second, as CopyTo copies them. The spring arrays hold one SoilData2 record per
    ''' node, and RES keeps section geometry, elevations and member forces. The helpers integrate
    ''' these values over RES.ElementLengths, build envelopes across stages and smooth spring
    ''' profiles in place.
    ''' </summary>
    Public Class WallSolver
        ''' <summary>
        ''' Wall spacing: CalculateTotalForceXY multiplies each integrated load by it, and the
        ''' envelope builders divide by it when asked.
        ''' </summary>
        Public Spacing As Double
        Public Sact As Double
        Public Spass As Double
        Public Swater As Double
        ''' <summary>
        ''' Kept on resize: RedimWallResults grows it with ReDim Preserve to ColCount + 1 entries.
        ''' </summary>
        Public ActiveFlags() As Boolean
        Public SpanIndex As Integer
        ''' <summary>
        ''' Node by stage grid, cleared by RedimWallResults and copied by CopyTo with the other
        ''' results.
        ''' </summary>
        Public FlexuralStiffness(,) As Double
        Public SoilProfile As SteelBeamXml.BeamCheckData
        Public StageCount As Integer
        Public NodalStressE(,) As Double
        Public NodalStressF(,) As Double
        Public NodalStressG(,) As Double
        Public NodalStressH(,) As Double
        Public PoreWaterI(,) As Double
        Public PoreWaterJ(,) As Double
        Public SurchargeK(,) As Double
        Public SurchargeL(,) As Double
        Public EarthquakeM(,) As Double
        Public EarthquakeN(,) As Double
        Public WaterPressureO(,) As Double
        Public WaterPressureP(,) As Double
        Public PassivePressureQ(,) As Double
        Public PassivePressureR(,) As Double
        Public AtRestS(,) As Double
        Public AtRestT(,) As Double
        Public AtRestU(,) As Double
        Public AtRestV(,) As Double
        Public ResultsRa(,) As Double
        Public WaveStressTensor(,,) As Double
        Public WaveLoad(,) As Double
        Public LoadZ(,) As Double
        Public WaveAa(,) As Double
        Public SeismicAb(,) As Double
        Public EarthquakeAc(,) As Double
        Public EarthquakeAd(,) As Double
        Public EarthquakeAe(,) As Double
        Public EarthquakeAf(,) As Double
        Public ForceAg As Double
        Public ForceAh As Double
        Public StageAi As Integer
        Public StageAj As Integer
        ''' <summary>
        ''' Spring records per node, two for the active side and two for the passive side: in the
        ''' thrust integrals an element from node j to j + 1 takes the B record of node j and the A
        ''' record of node j + 1.
        ''' </summary>
        Public ActiveSpringsA() As SoilMath.SoilData2
        Public ActiveSpringsB() As SoilMath.SoilData2
        Public PassiveSpringsA() As SoilMath.SoilData2
        Public PassiveSpringsB() As SoilMath.SoilData2
        Public SoilStressAp(,) As Double
        Public DisplacementDx(,) As Double
        Public SoilStressAq(,) As Double
        Public SoilStressAr(,) As Double
        Public SoilStressAn(,) As Double
        ''' <summary>
        ''' Resized with Preserve in RedimPreserveEnvelopeResults, not by RedimWallResults.
        ''' </summary>
        Public SurchargeTerms() As Double
        Public AtRestTerms() As Double
        Public PressureAu() As Double
        Public PressureAv() As Double
        Public ShearLoadQl(,) As Double
        ''' <summary>
        ''' Sized per node in RedimWallResults; CopyTo copies them at their own lengths.
        ''' </summary>
        Public WaterLoadAw() As Double
        Public BottomReaction() As Double
        Public EarthPressureAx() As Double
        Public EarthPressureAy() As Double
        Public StressAz(,) As Double
        Public StressBa(,) As Double
        Public StressBb(,) As Double
        Public StressBc(,) As Double
        Public StressBd(,) As Double
        Public StressBe(,) As Double
        Public NodeForceBf() As Double
        Public NodeForceBg() As Double
        Public StressBh(,) As Double
        Public StressBi(,) As Double
        Public FlagsBj() As Boolean
        Public ValuesBk() As Double
        Public ValuesBl() As Double
        Public ScalarBm As Double
        Public ScalarBn As Double
        Public ScalarBo As Double
        Public ScalarBp As Double
        Public ValuesBq() As Double
        Public ValuesBr() As Double
        Public ScalarBs As Double
        Public ScalarBt As Double
        Public ScalarBu As Double
        Public ScalarBv As Double
        ''' <summary>
        ''' One ProfileArrays object for each of the ColCount + 1 entries, created by
        ''' RedimWallResults.
        ''' </summary>
        Public ElementResults() As ProfileModule.ProfileArrays
        Public ResultsBx As ConcLagging.LaggingLimits
        Public MomentBy(,) As Double
        Public MomentBz(,) As Double
        Public MomentCa(,) As Double
        Public MomentCb(,) As Double
        Public ValuesCc() As Double
        Public ValuesCd() As Double
        Public ValuesCe() As Double
        Public IndexesCf() As Integer
        Public ValuesCg() As Double
        Public SpringsCh() As GraphDrawing2.DataPoint
        Public SpringsCi() As GraphDrawing2.DataPoint
        Public SurfaceLinesCj() As SurfaceLineModule.SurfaceLine
        Public SurfaceLinesCk() As SurfaceLineModule.SurfaceLine
        Public ValuesCl() As Double
        Public ValuesCm() As Double
        Public ValuesCn() As Double
        Public ValuesCo() As Double
        Public LayerCp() As WaveAnalysisModule.ScourSiteList
        ''' <summary>
        ''' Emptied by RedimWallResults; SoilListCx is not part of that reset.
        ''' </summary>
        Public IndexListCq As New List(Of Integer)
        Public SoilListCr As New List(Of SectionGeometry.RtLine)
        Public SoilListCs As New List(Of SectionGeometry.RtLine)
        Public IndexListCt As New List(Of Integer)
        Public SoilListCu As New List(Of SectionGeometry.RtLine)
        Public SoilListCv As New List(Of SectionGeometry.RtLine)
        ''' <summary>
        ''' Set by the smoothing routines: 1 makes them call themselves again on the same node
        ''' range, 0 stops that; all four routines share it.
        ''' </summary>
        Public SmoothingFlag As Boolean = 0
        Public SoilListCx As New List(Of SectionGeometry.RtLine)

        ''' <summary>
        ''' Section and result holder; the geometry accessors read from it, and RedimWallResults
        ''' sizes it first.
        ''' </summary>
        Public RES As New WallAnalysis3.WallSection

        ''' <summary>
        ''' Allocates every result array for RowCount + 1 nodes and ColCount + 1 stages, since upper
        ''' bounds are inclusive. Plain ReDim discards old contents, so all earlier results,
        ''' pressures and spring data are cleared; only ActiveFlags keeps its old entries. Run it
        ''' before any solver, results copy or integral that indexes these arrays.
        ''' </summary>
        Public Sub RedimWallResults(ByRef ColCount As Integer, ByRef RowCount As Integer)

            RES.RedimResults(ColCount, RowCount)

            ReDim FlexuralStiffness(RowCount + 0, ColCount + 0)
            ReDim Preserve FlexuralStiffness(RowCount + 0, ColCount + 0)
            ReDim Preserve ActiveFlags(ColCount + 0)

            ReDim RES.Excluded(RowCount + 0, ColCount + 0)
            ReDim PoreWaterI(RowCount + 0, ColCount + 0)
            ReDim PoreWaterJ(RowCount + 0, ColCount + 0)
            ReDim WaterPressureO(RowCount + 0, ColCount + 0)
            ReDim WaterPressureP(RowCount + 0, ColCount + 0)
            ReDim WaveLoad(RowCount + 0, ColCount + 0)
            ReDim LoadZ(RowCount + 0, ColCount + 0)
            ReDim WaveAa(RowCount + 0, ColCount + 0)
            ReDim SeismicAb(RowCount + 0, ColCount + 0)
            ReDim SurchargeK(RowCount + 0, ColCount + 0)
            ReDim SurchargeL(RowCount + 0, ColCount + 0)
            ReDim EarthquakeM(RowCount + 0, ColCount + 0)
            ReDim EarthquakeN(RowCount + 0, ColCount + 0)
            ReDim AtRestV(RowCount + 0, ColCount + 0)
            ReDim ResultsRa(RowCount + 0, ColCount + 0)
            ReDim AtRestT(RowCount + 0, ColCount + 0)
            ReDim AtRestU(RowCount + 0, ColCount + 0)
            ReDim PassivePressureQ(RowCount + 0, ColCount + 0)
            ReDim PassivePressureR(RowCount + 0, ColCount + 0)
            ReDim SoilStressAn(RowCount + 0, ColCount + 0)
            ReDim SoilStressAp(RowCount + 0, ColCount + 0)
            ReDim EarthquakeAc(RowCount + 0, ColCount + 0)
            ReDim EarthquakeAd(RowCount + 0, ColCount + 0)
            ReDim EarthquakeAe(RowCount + 0, ColCount + 0)
            ReDim EarthquakeAf(RowCount + 0, ColCount + 0)
            ReDim NodalStressE(RowCount + 0, ColCount + 0)
            ReDim NodalStressF(RowCount + 0, ColCount + 0)
            ReDim NodalStressG(RowCount + 0, ColCount + 0)
            ReDim NodalStressH(RowCount + 0, ColCount + 0)
            ReDim AtRestS(RowCount + 0, ColCount + 0)

            ReDim PressureAu(RowCount + 0)
            ReDim PressureAv(RowCount + 0)
            ReDim WaterLoadAw(RowCount + 0)
            ReDim BottomReaction(RowCount + 0)

            ' Each node gets four spring records, and Redim_SoilSpringStages is given ColCount so
            ' the records match the stage count.
            ReDim ActiveSpringsA(RowCount + 0)
            ReDim ActiveSpringsB(RowCount + 0)
            ReDim PassiveSpringsA(RowCount + 0)
            ReDim PassiveSpringsB(RowCount + 0)
            For i = 0 To RowCount
                SoilSpringSetup.Redim_SoilSpringStages(ActiveSpringsA(i), ColCount)
                SoilSpringSetup.Redim_SoilSpringStages(ActiveSpringsB(i), ColCount)
                SoilSpringSetup.Redim_SoilSpringStages(PassiveSpringsA(i), ColCount)
                SoilSpringSetup.Redim_SoilSpringStages(PassiveSpringsB(i), ColCount)
            Next

            ReDim DisplacementDx(RowCount + 0, ColCount + 0)
            ReDim SoilStressAq(RowCount + 0, ColCount + 0)
            ReDim SoilStressAr(RowCount + 0, ColCount + 0)
            ReDim SoilStressAn(RowCount + 0, ColCount + 0)

            ReDim PassivePressureQ(RowCount + 0, ColCount + 0)
            ReDim PassivePressureR(RowCount + 0, ColCount + 0)
            ReDim WaterPressureO(RowCount + 0, ColCount + 0)
            ReDim WaterPressureP(RowCount + 0, ColCount + 0)

            ReDim StressAz(RowCount + 0, ColCount + 0)
            ReDim StressBa(RowCount + 0, ColCount + 0)
            ReDim SoilStressAp(RowCount + 0, ColCount + 0)

            ReDim StressBb(RowCount + 0, ColCount + 0)
            ReDim StressBc(RowCount + 0, ColCount + 0)
            ReDim StressBd(RowCount + 0, ColCount + 0)

            ReDim StressBe(RowCount + 0, ColCount + 0)

            ReDim NodeForceBf(ColCount + 0)
            ReDim NodeForceBg(ColCount + 0)

            ReDim StressBh(RowCount + 0, ColCount + 0)
            ReDim StressBi(RowCount + 0, ColCount + 0)
            ReDim FlagsBj(ColCount + 0)
            ReDim ValuesBk(ColCount + 0)
            ReDim ValuesBl(ColCount + 0)
            ReDim ValuesBq(ColCount + 0)
            ReDim ValuesBr(ColCount + 0)
            ReDim ElementResults(ColCount + 0)

            ' ElementResults holds objects, so each entry is created here; after ReDim the entries
            ' would otherwise be Nothing.
            For i = 0 To ColCount
                ElementResults(i) = New ProfileModule.ProfileArrays
            Next

            ReDim MomentBy(RowCount + 0, ColCount + 0)
            ReDim MomentBz(RowCount + 0, ColCount + 0)
            ReDim MomentCa(RowCount + 0, ColCount + 0)
            ReDim MomentCb(RowCount + 0, ColCount + 0)

            ReDim ValuesCc(ColCount + 0)
            ReDim ValuesCd(ColCount + 0)
            ReDim ValuesCe(ColCount + 0)

            ReDim IndexesCf(ColCount + 0)

            ' The lists are emptied rather than recreated, so references held elsewhere keep
            ' pointing at the same lists.
            IndexListCq.Clear()
            SoilListCr.Clear()
            SoilListCs.Clear()
            IndexListCt.Clear()
            SoilListCu.Clear()
            SoilListCv.Clear()

        End Sub

        ''' <summary>
        ''' Resizes a subset of arrays with the dimensions in the opposite order to
        ''' RedimWallResults: the two pressure vectors take ColCount + 1 entries and the four
        ''' earthquake grids become ColCount + 1 by RowCount + 1. Only the IsActive member of the
        ''' spring record at index ColCount is resized, and each spring array must already reach
        ''' that index.
        ''' </summary>
        Public Sub RedimPoissonEtc(ByRef ColCount As Integer, ByRef RowCount As Integer)

            ReDim PressureAu(ColCount + 0)
            ReDim PressureAv(ColCount + 0)
            ReDim ActiveSpringsA(ColCount).IsActive(RowCount + 0)
            ReDim ActiveSpringsB(ColCount).IsActive(RowCount + 0)
            ReDim PassiveSpringsA(ColCount).IsActive(RowCount + 0)
            ReDim PassiveSpringsB(ColCount).IsActive(RowCount + 0)

            ReDim EarthquakeAc(ColCount + 0, RowCount + 0)
            ReDim EarthquakeAd(ColCount + 0, RowCount + 0)
            ReDim EarthquakeAe(ColCount + 0, RowCount + 0)
            ReDim EarthquakeAf(ColCount + 0, RowCount + 0)

        End Sub


        ''' <summary>
        ''' Builds a fresh ColumnCount + 1 by RowCount + 1 grid of FractionBuilder objects in
        ''' RES.MyXML; every cell is filled, so later code can write to any cell without a Nothing
        ''' check.
        ''' </summary>
        Public Sub Reset_Wall_XMLresults(ByRef ColumnCount As Integer, ByRef RowCount As Integer)

            ReDim RES.MyXML(ColumnCount + 0, RowCount + 0)

            For i = 0 To ColumnCount
                For j = 0 To RowCount
                    RES.MyXML(i, j) = New FormulaFormatting.FractionBuilder
                Next
            Next

        End Sub

        ''' <summary>
        ''' ReDim Preserve keeps existing envelope, shear and term values: growing adds zeros at the
        ''' end, shrinking drops trailing entries, and Nothing arrays are simply created.
        ''' </summary>
        Public Sub RedimPreserveEnvelopeResults(ByRef RowCount As Integer)

            ReDim Preserve RES.NegativeEnvelope(RowCount + 0)
            ReDim Preserve RES.PositiveEnvelope(RowCount + 0)
            ReDim Preserve RES.MinShearI(RowCount + 0)
            ReDim Preserve RES.MinShearJ(RowCount + 0)
            ReDim Preserve RES.MaxShearI(RowCount + 0)
            ReDim Preserve RES.MaxShearJ(RowCount + 0)
            ReDim Preserve SurchargeTerms(RowCount + 0)
            ReDim Preserve AtRestTerms(RowCount + 0)

        End Sub

        ''' <summary>
        ''' Clears and sizes the capacity, reserve and stress-check grids with ColCount as the first
        ''' dimension. RES.Pressure is rebuilt only when FixPressureUnits is True; otherwise its
        ''' values survive. The secondary moment and shear grids are sized from NodeCount(), so
        ''' RES.ElementLengths must already be allocated.
        ''' </summary>
        Public Sub RedimCapacityAndStressCheckResults(ByRef ColCount As Integer, ByRef RowCount As Integer, ByVal FixPressureUnits As Boolean)

            ReDim RES.Excluded(ColCount + 0, RowCount + 0)
            ReDim RES.CapacityPositive(ColCount + 0, RowCount + 0)
            ReDim RES.CapacityNegative(ColCount + 0, RowCount + 0)
            ReDim RES.ReserveRatioPositive(ColCount + 0, RowCount + 0)
            ReDim RES.ReserveRatioNegative(ColCount + 0, RowCount + 0)

            If FixPressureUnits Then ReDim RES.Pressure(ColCount + 0, RowCount + 0)

            ReDim StressBb(ColCount + 0, RowCount + 0)
            ReDim StressBd(ColCount + 0, RowCount + 0)
            ReDim NodeForceBf(RowCount + 0)

            ReDim RES.StressCheck(ColCount + 0, RowCount + 0)
            ReDim RES.StressCheckV(ColCount + 0, RowCount + 0)
            ReDim RES.StressCheckM(ColCount + 0, RowCount + 0)

            ReDim RES.MaxStressMPerLevel(RowCount + 0)
            ReDim RES.MaxReservePerLevel(RowCount + 0)

            ReDim RES.SecondaryMoment(NodeCount() + 0, RowCount + 0)
            ReDim RES.SecondaryShear(NodeCount() + 0, RowCount + 0)

        End Sub


        ''' <summary>
        ''' Upper bound of RES.ElementLengths, which is the index of the last node, one less than
        ''' the node count; FindValAtEL starts its scan here.
        ''' </summary>
        Public Function GetNd() As Integer
            Return RES.ElementLengths.GetUpperBound(0)
        End Function

        ''' <summary>
        ''' Same value as GetNd; the copy and spring loops run from 0 to it, and sizing an array
        ''' with NodeCount() + 0 gives one slot per node.
        ''' </summary>
        Public Function NodeCount() As Integer
            Return RES.ElementLengths.GetUpperBound(0)
        End Function

        ' the largest and smallest wall displacement over all nodes and stages
        Public Function DXMax() As Double
            ' Before RedimWallResults the array is Nothing and 0 is returned; otherwise Cast(Of
            ' Double) flattens the node by stage grid so Max and Min cover every entry.
            If DisplacementDx Is Nothing Then Return 0
            Return DisplacementDx.Cast(Of Double).Max()
        End Function

        Public Function DXMin() As Double
            If DisplacementDx Is Nothing Then Return 0
            Return DisplacementDx.Cast(Of Double).Min()
        End Function
        Public Function Top() As Double
            Return RES.Top
        End Function

        Public Function XCoordinate() As Double
            Return RES.X
        End Function

        Public Function YCoordinate() As Double
            Return RES.Y
        End Function

        Public Function Width() As Double
            Return RES.W
        End Function

        Public Function Length() As Double
            Return RES.L
        End Function

        ''' <summary>
        ''' Bottom elevation of the wall, Top minus L; for Top 88 and L 98 this gives -10.
        ''' </summary>
        Public Function ReturnBottom() As Double
            Return RES.Top - RES.L
        End Function

        ''' <summary>
        ''' Returns the node nearest to elevation EL. It takes the first element whose upper
        ''' elevation is at or above EL and whose lower one is at or below it, then picks the closer
        ''' end, the upper node on a tie. Example with elevations 10, 9, 8: EL 8.6 lies in element 1
        ''' at distances 0.4 and 0.6, so node 1; EL 8.4 gives node 2. An EL above the top or below
        ''' the bottom returns -1.
        ''' </summary>
        Public Function Find_iAtEL(ByVal EL As Double) As Integer
            Dim Ein = RES.ElementLengths.GetUpperBound(0)
            Dim Result As Integer = -1
            For i = 0 To Ein - 1
                If EL <= RES.ElementLengths(i) = True And EL >= RES.ElementLengths(i + 1) = True Then
                    Dim disA As Double = RES.ElementLengths(i) - EL
                    Dim disb As Double = EL - RES.ElementLengths(i + 1)
                    If disA <= disb Then
                        Result = i
                    Else
                        Result = i + 1
                    End If
                    Exit For
                End If
            Next
            Return Result
        End Function

        ''' <summary>
        ''' Builds per-node moment envelopes over stages firstStage to lastStage; a negative bound
        ''' means the first or last stage of RES.Moment. minM and maxM are replaced by new
        ''' zero-filled arrays, so maxM never falls below 0 and minM never rises above 0. Each
        ''' moment has its sign reversed and, with OptStresCheckFosWall, is multiplied by that
        ''' stage's FS_STR_Wall from Design.
        ''' </summary>
        Public Sub SetEnvelopeMoments(ByRef firstStage As Integer, ByRef lastStage As Integer, ByRef minM() As Double, ByRef maxM() As Double, DivideByFS As Boolean, ByRef OptStresCheckFosWall As Boolean, ByRef Design As SummaryTableBuilder.DesignSection)

            Dim iA As Integer = 0
            Dim iB As Integer = RES.Moment.GetUpperBound(1)
            If lastStage >= 0 Then iB = lastStage
            If firstStage >= 0 Then iA = firstStage

            Dim ei As Integer = RES.Moment.GetUpperBound(0)
            ' The caller's arrays are replaced, not cleared, and take the node count of
            ' RES.Moment.
            minM = New Double(ei + 0) {}
            maxM = New Double(ei + 0) {}
            For j = iA To iB
                Dim FS As Double = 1
                If OptStresCheckFosWall = True Then FS = Design.Stages(j).FS_STR_Wall
                For i = 0 To ei
                    ' Example for one node with moments 5 and -3 and FS 1: the reversed values are
                    ' -5 and 3, so maxM ends at 3 and minM at -5.
                    maxM(i) = Math.Max(maxM(i), -RES.Moment(i, j) * FS)
                    minM(i) = Math.Min(minM(i), -RES.Moment(i, j) * FS)
                Next
            Next
            ' Despite the flag name, both envelopes are divided by Spacing, which must be nonzero;
            ' with Spacing 2 an envelope value of 3 becomes 1.5.
            If DivideByFS = True Then
                For i = 0 To ei
                    maxM(i) *= 1 / Spacing
                    minM(i) *= 1 / Spacing
                Next
            End If

        End Sub

        ''' <summary>
        ''' Builds the per-node shear envelope as the largest absolute ShearI or ShearJ across the
        ''' selected stages, starting from a new zero array, so the result is never negative. Stage
        ''' bounds follow SetEnvelopeMoments, and DivideByFS True divides the result by Spacing.
        ''' </summary>
        Public Sub SetEnvelopeShears(ByRef firstStage As Integer, ByRef lastStage As Integer, ByRef maxVT() As Double, ByVal DivideByFS As Boolean, ByRef OptStresCheckFosWall As Boolean, ByRef Design As SummaryTableBuilder.DesignSection)

            Dim iA As Integer = 0
            Dim iB As Integer = RES.Moment.GetUpperBound(1)
            If lastStage >= 0 Then iB = lastStage
            If firstStage >= 0 Then iA = firstStage

            ' The node range comes from RES.Moment, so ShearI and ShearJ must have at least as
            ' many nodes.
            Dim ei As Integer = RES.Moment.GetUpperBound(0)
            maxVT = New Double(ei + 0) {}
            For j = iA To iB
                Dim FS As Double = 1
                If OptStresCheckFosWall = True Then FS = Design.Stages(j).FS_STR_Wall
                For i = 0 To ei
                    ' Both end shears of each node count toward the envelope, and their signs are
                    ' dropped.
                    maxVT(i) = Math.Max(maxVT(i), Math.Abs(RES.ShearI(i, j)))
                    maxVT(i) = Math.Max(maxVT(i), Math.Abs(RES.ShearJ(i, j)))
                Next
            Next
            If DivideByFS = True Then
                For i = 0 To ei
                    maxVT(i) *= 1 / Spacing
                Next
            End If

        End Sub


        ''' <summary>
        ''' Builds a 15 by (node count + 1) string table for display. Column 0 holds labels; each
        ''' later column is one node with its elevation rounded to 3 decimals, the lower moment
        ''' envelope, the upper moment envelope and the shear envelope. Only rows 0 to 3 are filled,
        ''' and the rest stay Nothing. When RES.ElementLengths is Nothing, ner stays -1 and the
        ''' table keeps just its label column.
        ''' </summary>
        Public Function GenerateEnvelopeCustomTable(ByRef firstStage As Integer, ByRef lastStage As Integer, ByRef Info As ProjectInfoHelper.ProjectInfo2, ByVal DivideByFS As Boolean, ByVal OptStresCheckFosWall As Boolean, ByRef Design As SummaryTableBuilder.DesignSection) As String(,)

            Dim ner As Integer = -1
            If RES.ElementLengths IsNot Nothing Then ner = RES.ElementLengths.GetUpperBound(0)
            Dim bis = 1 + ner

            Dim nes As String
            ' With DivideByFS the unit labels get a suffix built from Info.Panel.
            If DivideByFS = True Then nes = "()" & Info.Panel
            Dim rt(,) As String = New String(14, bis) {}

            rt(0, 0) = "Envelope " & Info.Panel & ""

            rt(1, 0) = "H " & Info.Packaging & nes & ""

            rt(2, 0) = "ℳ " & Info.Packaging & nes & ""

            rt(3, 0) = "ᐯ " & Info.Material & nes & ""

            If ner >= 0 Then

                Dim rv(ner + 0) As Double
                Dim rw(ner + 0) As Double
                Dim rx(ner + 0) As Double
                ' Argument order matters: rw receives minM and rv receives maxM, so row 1 shows
                ' the lower envelope and row 2 the upper one.
                SetEnvelopeMoments(firstStage, lastStage, rw, rv, DivideByFS, OptStresCheckFosWall, Design)
                SetEnvelopeShears(firstStage, lastStage, rx, DivideByFS, OptStresCheckFosWall, Design)
                Dim jbj As Integer
                For jbj = 0 To ner
                    Dim jm As Integer = jbj + 1
                    ' Math.Round returns a Double that becomes text by implicit conversion;
                    ' moments round to Info.Flags decimals and shears to Info.Style decimals.
                    rt(0, jm) = Math.Round(RES.ElementLengths(jbj), 3)
                    rt(1, jm) = Math.Round(rw(jbj), Info.Flags)
                    rt(2, jm) = Math.Round(rv(jbj), Info.Flags)
                    rt(3, jm) = Math.Round(rx(jbj), Info.Style)
                Next
            End If
            Return rt
        End Function

        ''' <summary>
        ''' Value of column Column of grid it at elevation EL. The scan runs upward from the bottom
        ''' element and takes the first element that contains EL, so at an elevation shared by two
        ''' elements the lower one is used; the bracketing elevations and node values go to
        ''' Find_VALinBetweenX. An EL outside the wall returns 0, which callers cannot tell apart
        ''' from a true zero.
        ''' </summary>
        Public Function FindValAtEL(ByRef Column As Integer, ByRef it(,) As Double, ByRef EL As Double) As Double
            Dim Result As Double
            Dim valA As Double
            For k = GetNd() To 1 Step -1
                If EL >= RES.ElementLengths(k) = True And EL <= RES.ElementLengths(k - 1) = True Then
                    valA = Find_VALinBetweenX(EL, RES.ElementLengths(k), it(k, Column), RES.ElementLengths(k - 1), it(k - 1, Column))
                    Result = valA
                    Return Result
                End If
            Next
            Result = 0
            Return Result
        End Function

        ''' <summary>
        ''' Integrates column c of MyArray with trapezoids over every element whose upper node lies
        ''' at or above TopEL and returns the resultant. Through ByRef BottomEL it also returns the
        ''' resultant's elevation, TopEL plus first moment over force. Example with nodes at 2 and
        ''' 0, TopEL 0, value 0 at the top and 6 at the bottom: force 6, moment 4, so BottomEL =
        ''' 0.667, a third of the height up.
        ''' </summary>
        Public Shared Function ForceAndLocation(ByRef MyArray(,) As Double, ByRef EL() As Double, ByRef c As Integer, ByRef TopEL As Double, ByRef BottomEL As Double) As Double
            Dim Force, ForceMomentum, elA As Double
            Dim badA, badBi As Double
            If MyArray Is Nothing Then Return 0
            ' The loop stops one row short because each step reads rows k and k + 1; EL must have
            ' an entry for every row of MyArray.
            For k = 0 To MyArray.GetUpperBound(0) - 1
                If EL(k) >= (TopEL) = True Then
                    elA = EL(k) - EL(k + 1)
                    badA = MyArray(k, c) + MyArray(k + 1, c)
                    Force += elA * badA * 0.5
                    ' First moment about TopEL in two parts: the rectangle of the upper value acts
                    ' at mid-element, and the triangle of the difference to the lower value acts a
                    ' third of the element above its lower node.
                    badBi = MyArray(k, c) * elA * (0.5 * elA + EL(k + 1) - TopEL)
                    badBi += 0.5 * (MyArray(k + 1, c) - MyArray(k, c)) * elA * (elA / 3 + EL(k + 1) - TopEL)
                    ForceMomentum += badBi
                End If
            Next
            ' A zero force leaves BottomEL as the caller passed it, with no division by zero.
            If Force <> 0 Then
                BottomEL = TopEL + ForceMomentum / Force
            End If
            Return Force
        End Function

        ''' <summary>
        ''' Copies this solver into W2. Spacing, Spass, Sact, SoilProfile and RES.X always move,
        ''' then RES.CopyTo handles the section data, and the flags add coordinates, full results,
        ''' pressure grids and spring records. The results branch resizes W2 with RedimWallResults,
        ''' which clears every W2 array, so it runs before the pressure and spring branches fill
        ''' them. Failures in the results or pressure branch show a message box and the copy goes
        ''' on; failures in the last water-load step are ignored.
        ''' </summary>
        Public Sub CopyTo(ByRef W2 As WallSolver, ByRef DoCopyResults As Boolean, ByRef DoCopyCoordinates As Boolean, ByRef DoCopyPressures As Boolean, ByRef DoCopySprings As Boolean)
            W2.RES.X = RES.X
            W2.Spacing = Spacing
            W2.Spass = Spass
            W2.Sact = Sact
            W2.SoilProfile = SoilProfile

            If DoCopyCoordinates = True Then
                W2.RES.Top = RES.Top
                W2.RES.X = RES.X
                W2.RES.Y = RES.Y
                W2.RES.L = RES.L
                W2.SpanIndex = SpanIndex
            End If

            RES.CopyTo(W2.RES, DoCopyResults, DoCopyCoordinates)

            ' The stage bound comes from RES.bb and the node bound from NodeCount(); W2 is sized
            ' with stages as ColCount and nodes as RowCount to match the node-first indexing
            ' below.
            If DoCopyResults = True Then
                Try
                    Dim ni = NodeCount()
                    Dim nh = RES.bb.GetUpperBound(0)
                    W2.Swater = Swater
                    W2.RedimWallResults(nh, ni)

                    For j = 0 To ni
                        W2.RES.ElementLengths(j) = RES.ElementLengths(j)
                    Next
                    For i = 0 To nh
                        W2.RES.bb(i) = RES.bb(i)
                        W2.RES.bc(i) = RES.bc(i)
                    Next
                    For j = 0 To ni
                        W2.RES.PositiveEnvelope(j) = RES.PositiveEnvelope(j)
                        W2.RES.NegativeEnvelope(j) = RES.NegativeEnvelope(j)
                        W2.RES.LevelLoads(j) = RES.LevelLoads(j)
                        For i = 0 To nh
                            W2.RES.Excluded(j, i) = RES.Excluded(j, i)
                            W2.RES.Pressure(j, i) = RES.Pressure(j, i)
                            W2.RES.Moment(j, i) = RES.Moment(j, i)
                            W2.RES.ShearI(j, i) = RES.ShearI(j, i)
                            W2.RES.ShearJ(j, i) = RES.ShearJ(j, i)
                            W2.DisplacementDx(j, i) = DisplacementDx(j, i)
                            W2.SoilStressAq(j, i) = SoilStressAq(j, i)
                            W2.SoilStressAn(j, i) = SoilStressAn(j, i)
                            W2.FlexuralStiffness(j, i) = FlexuralStiffness(j, i)
                            W2.NodalStressG(j, i) = NodalStressG(j, i)
                            W2.NodalStressH(j, i) = NodalStressH(j, i)
                            W2.NodalStressE(j, i) = NodalStressE(j, i)
                            W2.NodalStressF(j, i) = NodalStressF(j, i)
                            W2.RES.CapacityPositive(j, i) = RES.CapacityPositive(j, i)
                            W2.RES.CapacityNegative(j, i) = RES.CapacityNegative(j, i)
                            W2.RES.ReserveRatioPositive(j, i) = RES.ReserveRatioPositive(j, i)
                            W2.RES.ReserveRatioNegative(j, i) = RES.ReserveRatioNegative(j, i)
                            W2.SoilStressAp(j, i) = SoilStressAp(j, i)

                        Next
                    Next

                    W2.RES.MaxNegativeMoment = RES.MaxNegativeMoment
                    W2.RES.MaxPositiveMoment = RES.MaxPositiveMoment
                    W2.RES.MinMomentRow = RES.MinMomentRow
                    W2.RES.MaxMomentRow = RES.MaxMomentRow

                Catch ex As Exception
                    MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "Wall Class")
                End Try
            End If

            ' Without DoCopyResults, W2's pressure arrays must already be large enough; an index
            ' out of range ends this branch after a message box, leaving a partial copy.
            If DoCopyPressures = True Then
                Dim nh = RES.bb.GetUpperBound(0)
                Try
                    Dim ni = NodeCount()
                    For j = 0 To ni
                        W2.PressureAu(j) = PressureAu(j)
                        W2.PressureAv(j) = PressureAv(j)

                        For i = 0 To nh
                            W2.PoreWaterI(j, i) = PoreWaterI(j, i)
                            W2.PoreWaterJ(j, i) = PoreWaterJ(j, i)
                            W2.EarthquakeM(j, i) = EarthquakeM(j, i)
                            W2.EarthquakeN(j, i) = EarthquakeN(j, i)
                            W2.SurchargeK(j, i) = SurchargeK(j, i)
                            W2.SurchargeL(j, i) = SurchargeL(j, i)

                            W2.WaterPressureO(j, i) = WaterPressureO(j, i)
                            W2.WaterPressureP(j, i) = WaterPressureP(j, i)

                            W2.PassivePressureQ(j, i) = PassivePressureQ(j, i)
                            W2.PassivePressureR(j, i) = PassivePressureR(j, i)
                            W2.AtRestT(j, i) = AtRestT(j, i)
                            W2.AtRestU(j, i) = AtRestU(j, i)
                            W2.AtRestV(j, i) = AtRestV(j, i)
                            W2.ResultsRa(j, i) = ResultsRa(j, i)

                            W2.AtRestS(j, i) = AtRestS(j, i)

                            W2.EarthquakeAc(j, i) = EarthquakeAc(j, i)
                            W2.EarthquakeAd(j, i) = EarthquakeAd(j, i)
                        Next
                    Next
                Catch ex As Exception
                    MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "Wall Class")
                End Try
            End If

            ' Spring arrays are grown with Preserve to one record per node, then each record's
            ' stage members are sized for the stage bound before R and Flow are copied stage by
            ' stage.
            If DoCopySprings = True Then
                ReDim Preserve W2.ActiveSpringsA(NodeCount() + 0)
                ReDim Preserve W2.ActiveSpringsB(NodeCount() + 0)
                ReDim Preserve W2.PassiveSpringsA(NodeCount() + 0)
                ReDim Preserve W2.PassiveSpringsB(NodeCount() + 0)

                Dim nh = RES.bb.GetUpperBound(0)
                For j = 0 To NodeCount()

                    SoilSpringSetup.Redim_SoilSpringStages(W2.ActiveSpringsA(j), nh)
                    SoilSpringSetup.Redim_SoilSpringStages(W2.ActiveSpringsB(j), nh)
                    SoilSpringSetup.Redim_SoilSpringStages(W2.PassiveSpringsA(j), nh)
                    SoilSpringSetup.Redim_SoilSpringStages(W2.PassiveSpringsB(j), nh)

                    For i = 0 To nh
                        W2.ActiveSpringsA(j).R(i) = ActiveSpringsA(j).R(i)
                        W2.ActiveSpringsB(j).R(i) = ActiveSpringsB(j).R(i)
                        W2.PassiveSpringsA(j).R(i) = PassiveSpringsA(j).R(i)
                        W2.PassiveSpringsB(j).R(i) = PassiveSpringsB(j).R(i)
                        W2.ActiveSpringsA(j).Flow(i) = ActiveSpringsA(j).Flow(i)
                        W2.ActiveSpringsB(j).Flow(i) = ActiveSpringsB(j).Flow(i)
                        W2.PassiveSpringsA(j).Flow(i) = PassiveSpringsA(j).Flow(i)
                        W2.PassiveSpringsB(j).Flow(i) = PassiveSpringsB(j).Flow(i)
                        ' Unlike R and Flow, the IsActive, VoidRatio and Cohesion members are
                        ' handed to Array_Copy as whole arrays.
                        Array_Copy(ActiveSpringsA(j).IsActive, W2.ActiveSpringsA(j).IsActive, -1)
                        Array_Copy(ActiveSpringsB(j).IsActive, W2.ActiveSpringsB(j).IsActive, -1)
                        Array_Copy(PassiveSpringsA(j).IsActive, W2.PassiveSpringsA(j).IsActive, -1)
                        Array_Copy(PassiveSpringsB(j).IsActive, W2.PassiveSpringsB(j).IsActive, -1)

                        Array_Copy(ActiveSpringsA(j).VoidRatio, W2.ActiveSpringsA(j).VoidRatio, -1)
                        Array_Copy(ActiveSpringsB(j).VoidRatio, W2.ActiveSpringsB(j).VoidRatio, -1)
                        Array_Copy(PassiveSpringsA(j).VoidRatio, W2.PassiveSpringsA(j).VoidRatio, -1)
                        Array_Copy(PassiveSpringsB(j).VoidRatio, W2.PassiveSpringsB(j).VoidRatio, -1)

                        Array_Copy(ActiveSpringsA(j).Cohesion, W2.ActiveSpringsA(j).Cohesion, -1)
                        Array_Copy(ActiveSpringsB(j).Cohesion, W2.ActiveSpringsB(j).Cohesion, -1)
                        Array_Copy(PassiveSpringsA(j).Cohesion, W2.PassiveSpringsA(j).Cohesion, -1)
                        Array_Copy(PassiveSpringsB(j).Cohesion, W2.PassiveSpringsB(j).Cohesion, -1)

                    Next
                Next
            End If

            ' Water load and bottom reaction vectors are copied at their own lengths, so W2 takes
            ' their size even where it differs from the node count. A Nothing WaterLoadAw ends the
            ' method before StageCount is copied.
            Try
                If WaterLoadAw Is Nothing Then Exit Sub
                Dim ni = WaterLoadAw.GetUpperBound(0)
                Dim nh = RES.bb.GetUpperBound(0)
                ReDim W2.WaterLoadAw(ni)
                For j = 0 To ni
                    W2.WaterLoadAw(j) = WaterLoadAw(j)
                Next
                ni = BottomReaction.GetUpperBound(0)
                ReDim W2.BottomReaction(ni)
                For j = 0 To ni
                    W2.BottomReaction(j) = BottomReaction(j)
                Next

                W2.StageCount = StageCount
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Scales the R value of stage jx for the spring records covering nodes UpperNode to
        ''' BottomNode. Each element j to j + 1 in the range has its B record at node j and its A
        ''' record at node j + 1 scaled once; the A record at node 0 and the B record at the last
        ''' node are scaled too when the range touches those ends. SpringType 0 or below acts on the
        ''' active records, above 0 on the passive ones.
        ''' </summary>
        Public Sub MultiplySoilReaction(ByRef jx As Integer, ByRef UpperNode As Integer, ByRef BottomNode As Integer, ByRef SpringType As Integer, ByRef VectorFactor As Double)
            If SpringType <= 0 = True Then ' active left
                ' Example: UpperNode 2 and BottomNode 4 scale B at nodes 2 and 3 and A at nodes 3
                ' and 4, while A at node 2 and B at node 4 stay as they are.
                For j = UpperNode To BottomNode - 1
                    ActiveSpringsB(j).R(jx) *= VectorFactor
                Next
                For j = UpperNode + 1 To BottomNode
                    ActiveSpringsA(j).R(jx) *= VectorFactor
                Next
                If UpperNode = 0 Then
                    ActiveSpringsA(UpperNode).R(jx) *= VectorFactor
                End If
                If BottomNode = NodeCount() Then
                    ActiveSpringsB(BottomNode).R(jx) *= VectorFactor
                End If
            Else ' passive right
                For j = UpperNode To BottomNode - 1
                    PassiveSpringsB(j).R(jx) *= VectorFactor
                Next
                For j = UpperNode + 1 To BottomNode
                    PassiveSpringsA(j).R(jx) *= VectorFactor
                Next
                If UpperNode = 0 Then
                    PassiveSpringsA(UpperNode).R(jx) *= VectorFactor
                End If
                If BottomNode = NodeCount() Then
                    PassiveSpringsB(BottomNode).R(jx) *= VectorFactor
                End If
            End If
        End Sub

        ''' <summary>
        ''' Integral of the Porosity values of stage Sindex over nodes UpperNode to BottomNode: each
        ''' element adds its length times the mean of the B record at the upper node and the A
        ''' record at the lower node. In Visual Basic CInt(True) is -1 and CInt(False) is 0, so
        ''' inactive records add nothing and Math.Abs turns the negated sum back into a magnitude.
        ''' SpringType 1 or below uses the active records, otherwise the passive ones.
        ''' </summary>
        Public Function ActiveLinearPressureThrust(ByRef Sindex As Integer, ByRef UpperNode As Integer, ByRef BottomNode As Integer, ByRef SpringType As Integer) As Double
            Dim result As Double
            If SpringType <= 1 = True Then
                For j = UpperNode To BottomNode - 1
                    ' Example: an element from elevation 10 to 9 with values 4 and 6, both active,
                    ' adds 1 * 0.5 * |-4 - 6| = 5.
                    result += (RES.ElementLengths(j) - RES.ElementLengths(j + 1)) * 0.5 * Math.Abs(ActiveSpringsB(j).Porosity(Sindex) * CInt(ActiveSpringsB(j).IsActive(Sindex)) + ActiveSpringsA(j + 1).Porosity(Sindex) * CInt(ActiveSpringsA(j + 1).IsActive(Sindex)))
                Next
            Else
                For j = UpperNode To (BottomNode - 1)
                    result += (RES.ElementLengths(j) - RES.ElementLengths(j + 1)) * 0.5 * Math.Abs(PassiveSpringsB(j).Porosity(Sindex) * CInt(PassiveSpringsB(j).IsActive(Sindex)) + PassiveSpringsA(j + 1).Porosity(Sindex) * CInt(PassiveSpringsA(j + 1).IsActive(Sindex)))
                Next
            End If
            Return result
        End Function

        ''' <summary>
        ''' Same trapezoid sum as ActiveLinearPressureThrust, taken over the Flow member of the
        ''' spring records.
        ''' </summary>
        Public Function PassiveLinearPressureThrust(ByRef Sindex As Integer, ByRef UpperNode As Integer, ByRef BottomNode As Integer, ByRef SpringType As Integer) As Double
            Dim result As Double
            If SpringType <= 1 = True Then
                For j = UpperNode To BottomNode - 1
                    result += (RES.ElementLengths(j) - RES.ElementLengths(j + 1)) * 0.5 * Math.Abs(ActiveSpringsB(j).Flow(Sindex) * CInt(ActiveSpringsB(j).IsActive(Sindex)) + ActiveSpringsA(j + 1).Flow(Sindex) * CInt(ActiveSpringsA(j + 1).IsActive(Sindex)))
                Next
            Else
                For j = UpperNode To (BottomNode - 1)
                    result += (RES.ElementLengths(j) - RES.ElementLengths(j + 1)) * 0.5 * Math.Abs(PassiveSpringsB(j).Flow(Sindex) * CInt(PassiveSpringsB(j).IsActive(Sindex)) + PassiveSpringsA(j + 1).Flow(Sindex) * CInt(PassiveSpringsA(j + 1).IsActive(Sindex)))
                Next
            End If
            Return result
        End Function

        ''' <summary>
        ''' Same trapezoid sum over the Pressure member; CalculateTotalForceXY calls it with
        ''' SpringType -1, which selects the active records.
        ''' </summary>
        Public Function AtRestLinearPressureThrust(ByRef Sindex As Integer, ByRef UpperNode As Integer, ByRef BottomNode As Integer, ByRef SpringType As Integer) As Double
            Dim result As Double
            If SpringType <= 1 = True Then
                For j = UpperNode To BottomNode - 1
                    result += (RES.ElementLengths(j) - RES.ElementLengths(j + 1)) * 0.5 * Math.Abs(ActiveSpringsB(j).Pressure(Sindex) * CInt(ActiveSpringsB(j).IsActive(Sindex)) + ActiveSpringsA(j + 1).Pressure(Sindex) * CInt(ActiveSpringsA(j + 1).IsActive(Sindex)))
                Next
            Else
                For j = UpperNode To (BottomNode - 1)
                    result += (RES.ElementLengths(j) - RES.ElementLengths(j + 1)) * 0.5 * Math.Abs(PassiveSpringsB(j).Pressure(Sindex) * CInt(PassiveSpringsB(j).IsActive(Sindex)) + PassiveSpringsA(j + 1).Pressure(Sindex) * CInt(PassiveSpringsA(j + 1).IsActive(Sindex)))
                Next
            End If
            Return result
        End Function

        ''' <summary>
        ''' Trapezoid sum of a water pressure grid at stage Sindex: SpringType 0 or below reads
        ''' WaterPressureO, otherwise WaterPressureP. No IsActive filter applies, and the threshold
        ''' is 0 here against 1 in the spring sums, so SpringType 1 selects the active springs there
        ''' but WaterPressureP here.
        ''' </summary>
        Public Function WaterLinearPressureThrust(ByRef Sindex As Integer, ByRef UpperNode As Integer, ByRef BottomNode As Integer, ByRef SpringType As Integer) As Double
            Dim result As Double
            If SpringType <= 0 = True Then
                For j = UpperNode To BottomNode - 1
                    result += (RES.ElementLengths(j) - RES.ElementLengths(j + 1)) * 0.5 * Math.Abs(WaterPressureO(j, Sindex) + WaterPressureO(j + 1, Sindex))
                Next
            Else
                For j = UpperNode To BottomNode - 1
                    result += (RES.ElementLengths(j) - RES.ElementLengths(j + 1)) * 0.5 * Math.Abs(WaterPressureP(j, Sindex) + WaterPressureP(j + 1, Sindex))
                Next
            End If
            Return result
        End Function

        ''' <summary>
        ''' Trapezoid sum at column DIR; each element pairs SurchargeL at its upper node with
        ''' SurchargeK at its lower node, and Math.Abs makes each element's share non-negative.
        ''' </summary>
        Public Function SurchargeLinearPressureThrust(ByRef DIR As Integer, ByRef UpperNode As Integer, ByRef BottomNode As Integer) As Double
            Dim result As Double
            For j = UpperNode To BottomNode - 1
                result += (RES.ElementLengths(j) - RES.ElementLengths(j + 1)) * 0.5 * Math.Abs(SurchargeL(j, DIR) + SurchargeK(j + 1, DIR))
            Next
            Return result
        End Function


        ''' <summary>
        ''' Trapezoid sum of EarthquakeAc plus EarthquakeAe at column DIR, with both nodes of each
        ''' element included and each element's share taken as a magnitude.
        ''' </summary>
        Public Function EarthquakeLinearPressureThrust(ByRef DIR As Integer, ByRef UpperNode As Integer, ByRef BottomNode As Integer) As Double
            Dim result As Double
            For j = UpperNode To BottomNode - 1
                result += (RES.ElementLengths(j) - RES.ElementLengths(j + 1)) * 0.5 * Math.Abs(EarthquakeAc(j, DIR) + EarthquakeAe(j, DIR) + EarthquakeAc(j + 1, DIR) + EarthquakeAe(j + 1, DIR))
            Next
            Return result
        End Function

        ''' <summary>
        ''' Length-weighted mean ElasticModulus of the soil layers behind the active elements from
        ''' UpperNode to BottomNode at stage jjx, with ARS indexed by the spring record's SoilIndex.
        ''' Elements whose B record at the upper node is inactive add neither modulus nor length,
        ''' and LengthEffect returns the total active length. Example: active elements of lengths 1
        ''' and 2 on layers with moduli 10 and 40 give (10 + 80) / 3 = 30 and LengthEffect 3.
        ''' </summary>
        Public Function AverageEval(ByRef jjx As Integer, ByRef UpperNode As Integer, ByRef BottomNode As Integer, ByRef SpringType As Integer, ByRef ARS As List(Of EarthPressure.SoilLayer2), ByRef LengthEffect As Double) As Double
            Dim result As Double
            Dim BadLines As Double

            If SpringType <= 0 = True Then
                For j = UpperNode To (BottomNode - 1)
                    If ActiveSpringsB(j).IsActive(jjx) = True Then
                        result += (RES.ElementLengths(j) - RES.ElementLengths(j + 1)) * ARS(ActiveSpringsB(j).SoilIndex(jjx)).ElasticModulus
                        BadLines += RES.ElementLengths(j) - RES.ElementLengths(j + 1)
                    End If
                Next
            Else
                ' For SpringType above 0 the layer index comes from the passive B record of each
                ' node.
                For j = UpperNode To (BottomNode - 1)
                    If ActiveSpringsB(j).IsActive(jjx) = True Then
                        result += (RES.ElementLengths(j) - RES.ElementLengths(j + 1)) * ARS(PassiveSpringsB(j).SoilIndex(jjx)).ElasticModulus
                        BadLines += RES.ElementLengths(j) - RES.ElementLengths(j + 1)
                    End If
                Next
            End If

            ' The division is skipped when no element is active, so the mean and LengthEffect both
            ' stay 0.
            If BadLines > 0 Then
                result *= 1 / BadLines
            End If
            LengthEffect = BadLines
            Return result
        End Function


        ''' <summary>
        ''' Works as AverageEval does, but each layer contributes ElasticModulus times EurRatio and
        ''' no length total is returned. The loop includes BottomNode itself, so ElementLengths
        ''' needs an entry at BottomNode + 1.
        ''' </summary>
        Public Function AverageEur(ByRef jjx As Integer, ByRef UpperNode As Integer, ByRef BottomNode As Integer, ByRef SpringType As Integer, ByRef ARS As List(Of EarthPressure.SoilLayer2)) As Double
            Dim result As Double
            Dim BadLines As Double

            If SpringType <= 0 = True Then
                For j = UpperNode To BottomNode
                    If ActiveSpringsB(j).IsActive(jjx) = True Then
                        result += (RES.ElementLengths(j) - RES.ElementLengths(j + 1)) * ARS(ActiveSpringsB(j).SoilIndex(jjx)).ElasticModulus * ARS(ActiveSpringsB(j).SoilIndex(jjx)).EurRatio
                        BadLines += RES.ElementLengths(j) - RES.ElementLengths(j + 1)
                    End If
                Next
            Else
                For j = UpperNode To BottomNode
                    If ActiveSpringsB(j).IsActive(jjx) = True Then
                        result += (RES.ElementLengths(j) - RES.ElementLengths(j + 1)) * ARS(PassiveSpringsB(j).SoilIndex(jjx)).ElasticModulus * ARS(PassiveSpringsB(j).SoilIndex(jjx)).EurRatio
                        BadLines += RES.ElementLengths(j) - RES.ElementLengths(j + 1)
                    End If
                Next
            End If

            If BadLines > 0 Then
                result *= 1 / BadLines
            End If

            Return result
        End Function

        ''' <summary>
        ''' Smooths the Porosity profile of the active A records at stage jx and mirrors each
        ''' changed value into the B record at the same node. With both bounds at -1 it finds the
        ''' range itself; otherwise it uses the given nodes and sums every value between them into
        ''' Av. One of two modes then runs: a cap on upward jumps, or a three-point blend that
        ''' reruns itself while no spike is found.
        ''' </summary>
        Public Sub Smooth_SPLI_l(ByRef jx As Integer, Optional ByVal UpperNode As Integer = -1, Optional ByVal BottomNode As Integer = -1, Optional ByVal OptForceConstantBetweenSims As Boolean = False, Optional ByVal constanFactor As Double = 1)
            SmoothingFlag = 0
            Dim i1 As Integer = -1
            Dim i2 As Integer = 1
            Dim Av As Double = 0
            ' Automatic range: i1 is the first node from 1 on with a positive value and i2 the
            ' last one; zero or negative nodes between them stay in range but add nothing to Av,
            ' and node 0 is never examined.
            If UpperNode = -1 And BottomNode = -1 Then ' find results automatically
                For j = 1 To ActiveSpringsA.Length - 1
                    If i1 = -1 And ActiveSpringsA(j).Porosity(jx) > 0 Then
                        i1 = j : Av += ActiveSpringsA(j).Porosity(jx)
                    ElseIf i1 > -1 And ActiveSpringsA(j).Porosity(jx) > 0 Then
                        i2 = j : Av += ActiveSpringsA(j).Porosity(jx)
                    End If
                Next
            Else
                For j = UpperNode To BottomNode
                    Av += ActiveSpringsA(j).Porosity(jx)
                Next
                i1 = UpperNode
                i2 = BottomNode
            End If

            ' Av becomes the sum over the node span. Example: positive values at nodes 2, 3 and 5
            ' summing 12 give i1 2, i2 5 and Av 12 / 3 = 4.
            Av /= (i2 - i1)
            ' Cap mode: for nodes after the first two, a value above the previous node's value
            ' plus Av * constanFactor is replaced by Av * constanFactor and copied to the B
            ' record. With Av 4, factor 1 and a previous value of 2, a value of 9 exceeds 6 and
            ' becomes 4.
            If OptForceConstantBetweenSims = True Then
                For j = i1 + 1 To i2 - 1
                    If j > 1 = True AndAlso ActiveSpringsA(j).Porosity(jx) > Av * constanFactor + ActiveSpringsA(j - 1).Porosity(jx) Then
                        Dim retA As Boolean = 0
                        Do While retA = 0
                            If ActiveSpringsA(j).Porosity(jx) > Av * constanFactor + ActiveSpringsA(j - 1).Porosity(jx) Then
                                ActiveSpringsA(j).Porosity(jx) = Av * constanFactor
                            Else
                                retA = 1
                            End If
                        Loop
                        ActiveSpringsB(j).Porosity(jx) = ActiveSpringsA(j).Porosity(jx)
                    End If
                Next
            Else
                ' Blend mode: SmoothingFlag starts at 1 and is cleared when any node from i1 + 3
                ' to i2 - 3 differs from both neighbours by more than 1.1 times the gap between
                ' those neighbours.
                SmoothingFlag = 1

                For j = i1 + 3 To i2 - 3
                    If j > 0 = True Then
                        If (Math.Abs(ActiveSpringsA(j).Porosity(jx) - ActiveSpringsA(j - 1).Porosity(jx)) > Math.Abs(ActiveSpringsA(j + 1).Porosity(jx) - ActiveSpringsA(j - 1).Porosity(jx)) * 1.1 = True And Math.Abs(ActiveSpringsA(j).Porosity(jx) - ActiveSpringsA(j + 1).Porosity(jx)) > Math.Abs(ActiveSpringsA(j + 1).Porosity(jx) - ActiveSpringsA(j - 1).Porosity(jx)) * 1.1 = True) = True Then
                            SmoothingFlag = 0
                        End If
                    End If
                Next
                ' Each interior node is replaced by ExponentialSmoothing of its two neighbours,
                ' working downward so each step sees the node above already changed; the B records
                ' take all three returned values.
                For j = i1 + 1 To i2 - 1
                    If j > 0 = True Then
                        Dim aba As List(Of Double) = ExponentialSmoothing(ActiveSpringsA(j - 1).Porosity(jx), ActiveSpringsA(j).Porosity(jx), ActiveSpringsA(j + 1).Porosity(jx))
                        ActiveSpringsA(j - 1).Porosity(jx) = aba(0)
                        ActiveSpringsA(j).Porosity(jx) = aba(1)
                        ActiveSpringsA(j + 1).Porosity(jx) = aba(2)
                        ActiveSpringsB(j).Porosity(jx) = ActiveSpringsA(j).Porosity(jx)
                        ActiveSpringsB(j - 1).Porosity(jx) = ActiveSpringsA(j - 1).Porosity(jx)
                        ActiveSpringsB(j + 1).Porosity(jx) = ActiveSpringsA(j + 1).Porosity(jx)
                    End If
                Next
            End If
            ' With SmoothingFlag still 1 the routine calls itself on the range i1 to i2 with the
            ' same options, recomputing Av from every value in that range.
            If SmoothingFlag = 1 Then Smooth_SPLI_l(jx, i1, i2, OptForceConstantBetweenSims, constanFactor)
        End Sub

        ''' <summary>
        ''' Same procedure as Smooth_SPLI_l, applied to the Porosity of the passive A records and
        ''' mirrored into the passive B records.
        ''' </summary>
        Public Sub Smooth_SPRI_R(ByRef jx As Integer, Optional ByVal UpperNode As Integer = -1, Optional ByVal BottomNode As Integer = -1, Optional ByVal OptForceConstantBetweenSims As Boolean = False, Optional ByVal constanFactor As Double = 1)

            SmoothingFlag = 0
            Dim i1 As Integer = -1
            Dim i2 As Integer = 1
            Dim Av As Double = 0
            If UpperNode = -1 And BottomNode = -1 Then ' find results automatically
                For j = 1 To PassiveSpringsA.Length - 1
                    If i1 = -1 And PassiveSpringsA(j).Porosity(jx) > 0 Then
                        i1 = j : Av += PassiveSpringsA(j).Porosity(jx)
                    ElseIf i1 > -1 And PassiveSpringsA(j).Porosity(jx) > 0 Then
                        i2 = j : Av += PassiveSpringsA(j).Porosity(jx)
                    End If
                Next
            Else
                For j = UpperNode To BottomNode
                    Av += PassiveSpringsA(j).Porosity(jx)
                Next
                i1 = UpperNode
                i2 = BottomNode
            End If

            Av /= (i2 - i1)
            If OptForceConstantBetweenSims = True Then
                For j = i1 + 1 To i2 - 1
                    If j > 1 = True AndAlso PassiveSpringsA(j).Porosity(jx) > Av * constanFactor + PassiveSpringsA(j - 1).Porosity(jx) Then
                        Dim retA As Boolean = 0
                        Do While retA = 0
                            If PassiveSpringsA(j).Porosity(jx) > Av * constanFactor + PassiveSpringsA(j - 1).Porosity(jx) Then
                                PassiveSpringsA(j).Porosity(jx) = Av * constanFactor
                            Else
                                retA = 1
                            End If
                        Loop
                        PassiveSpringsB(j).Porosity(jx) = PassiveSpringsA(j).Porosity(jx)
                    End If
                Next
            Else
                SmoothingFlag = 1
                For j = i1 + 3 To i2 - 3
                    If j > 0 = True Then
                        If (Math.Abs(PassiveSpringsA(j).Porosity(jx) - PassiveSpringsA(j - 1).Porosity(jx)) > Math.Abs(PassiveSpringsA(j + 1).Porosity(jx) - PassiveSpringsA(j - 1).Porosity(jx)) * 1.1 = True) And (Math.Abs(PassiveSpringsA(j).Porosity(jx) - PassiveSpringsA(j + 1).Porosity(jx)) > Math.Abs(PassiveSpringsA(j + 1).Porosity(jx) - PassiveSpringsA(j - 1).Porosity(jx)) * 1.1 = True) = True Then
                            SmoothingFlag = 0
                        End If
                    End If
                Next
                For j = i1 + 1 To i2 - 1
                    If j > 0 = True Then
                        Dim aba As List(Of Double) = ExponentialSmoothing(PassiveSpringsA(j - 1).Porosity(jx), PassiveSpringsA(j).Porosity(jx), PassiveSpringsA(j + 1).Porosity(jx))
                        PassiveSpringsA(j - 1).Porosity(jx) = aba(0)
                        PassiveSpringsA(j).Porosity(jx) = aba(1)
                        PassiveSpringsA(j + 1).Porosity(jx) = aba(2)
                        PassiveSpringsB(j).Porosity(jx) = PassiveSpringsA(j).Porosity(jx)
                        PassiveSpringsB(j - 1).Porosity(jx) = PassiveSpringsA(j - 1).Porosity(jx)
                        PassiveSpringsB(j + 1).Porosity(jx) = PassiveSpringsA(j + 1).Porosity(jx)
                    End If
                Next
            End If
            If SmoothingFlag = 1 Then Smooth_SPRI_R(jx, i1, i2, OptForceConstantBetweenSims, constanFactor)
        End Sub

        ''' <summary>
        ''' Same procedure as Smooth_SPLI_l, applied to the Flow member of the active records.
        ''' </summary>
        Public Sub Smooth_SPLI_l_pass(ByRef jx As Integer, Optional ByVal UpperNode As Integer = -1, Optional ByVal BottomNode As Integer = -1, Optional ByVal OptForceConstantBetweenSims As Boolean = False, Optional ByVal constanFactor As Double = 1)
            SmoothingFlag = 0
            Dim i1 As Integer = -1
            Dim i2 As Integer = 1
            Dim Av As Double = 0
            If UpperNode = -1 And BottomNode = -1 Then ' find results automatically
                For j = 1 To ActiveSpringsA.Length - 1
                    If i1 = -1 And ActiveSpringsA(j).Flow(jx) > 0 Then
                        i1 = j : Av += ActiveSpringsA(j).Flow(jx)
                    ElseIf i1 > -1 And ActiveSpringsA(j).Flow(jx) > 0 Then
                        i2 = j : Av += ActiveSpringsA(j).Flow(jx)
                    End If
                Next
            Else
                For j = UpperNode To BottomNode
                    Av += ActiveSpringsA(j).Flow(jx)
                Next
                i1 = UpperNode
                i2 = BottomNode
            End If

            Av /= (i2 - i1)
            If OptForceConstantBetweenSims = True Then
                For j = i1 + 1 To i2 - 1
                    If j > 1 = True AndAlso ActiveSpringsA(j).Flow(jx) > Av * constanFactor + ActiveSpringsA(j - 1).Flow(jx) Then
                        Dim retA As Boolean = 0
                        Do While retA = 0
                            If ActiveSpringsA(j).Flow(jx) > Av * constanFactor + ActiveSpringsA(j - 1).Flow(jx) Then
                                ActiveSpringsA(j).Flow(jx) = Av * constanFactor
                            Else
                                retA = 1
                            End If
                        Loop
                        ActiveSpringsB(j).Flow(jx) = ActiveSpringsA(j).Flow(jx)
                    End If
                Next
            Else
                SmoothingFlag = 1

                For j = i1 + 3 To i2 - 3
                    If j > 0 = True Then
                        If (Math.Abs(ActiveSpringsA(j).Flow(jx) - ActiveSpringsA(j - 1).Flow(jx)) > Math.Abs(ActiveSpringsA(j + 1).Flow(jx) - ActiveSpringsA(j - 1).Flow(jx)) * 1.1 = True And Math.Abs(ActiveSpringsA(j).Flow(jx) - ActiveSpringsA(j + 1).Flow(jx)) > Math.Abs(ActiveSpringsA(j + 1).Flow(jx) - ActiveSpringsA(j - 1).Flow(jx)) * 1.1 = True) = True Then
                            SmoothingFlag = 0
                        End If
                    End If
                Next
                For j = i1 + 1 To i2 - 1
                    If j > 0 = True Then
                        Dim aba As List(Of Double) = ExponentialSmoothing(ActiveSpringsA(j - 1).Flow(jx), ActiveSpringsA(j).Flow(jx), ActiveSpringsA(j + 1).Flow(jx))
                        ActiveSpringsA(j - 1).Flow(jx) = aba(0)
                        ActiveSpringsA(j).Flow(jx) = aba(1)
                        ActiveSpringsA(j + 1).Flow(jx) = aba(2)
                        ActiveSpringsB(j).Flow(jx) = ActiveSpringsA(j).Flow(jx)
                        ActiveSpringsB(j - 1).Flow(jx) = ActiveSpringsA(j - 1).Flow(jx)
                        ActiveSpringsB(j + 1).Flow(jx) = ActiveSpringsA(j + 1).Flow(jx)
                    End If
                Next

            End If
            If SmoothingFlag = 1 Then Smooth_SPLI_l_pass(jx, i1, i2, OptForceConstantBetweenSims, constanFactor)
        End Sub

        ''' <summary>
        ''' Same procedure as Smooth_SPLI_l, applied to the Flow member of the passive records.
        ''' </summary>
        Public Sub Smooth_SPRI_R_pass(ByRef jx As Integer, Optional ByVal UpperNode As Integer = -1, Optional ByVal BottomNode As Integer = -1, Optional ByVal OptForceConstantBetweenSims As Boolean = False, Optional ByVal constanFactor As Double = 1)

            SmoothingFlag = 0
            Dim i1 As Integer = -1
            Dim i2 As Integer = 1
            Dim Av As Double = 0
            If UpperNode = -1 And BottomNode = -1 Then ' find results automatically
                For j = 1 To PassiveSpringsA.Length - 1
                    If i1 = -1 And PassiveSpringsA(j).Flow(jx) > 0 Then
                        i1 = j : Av += PassiveSpringsA(j).Flow(jx)
                    ElseIf i1 > -1 And PassiveSpringsA(j).Flow(jx) > 0 Then
                        i2 = j : Av += PassiveSpringsA(j).Flow(jx)
                    End If
                Next
            Else
                For j = UpperNode To BottomNode
                    Av += PassiveSpringsA(j).Flow(jx)
                Next
                i1 = UpperNode
                i2 = BottomNode
            End If

            Av /= (i2 - i1)
            If OptForceConstantBetweenSims = True Then
                For j = i1 + 1 To i2 - 1
                    If j > 1 = True AndAlso PassiveSpringsA(j).Flow(jx) > Av * constanFactor + PassiveSpringsA(j - 1).Flow(jx) Then
                        Dim retA As Boolean = 0
                        Do While retA = 0
                            If PassiveSpringsA(j).Flow(jx) > Av * constanFactor + PassiveSpringsA(j - 1).Flow(jx) Then
                                PassiveSpringsA(j).Flow(jx) = Av * constanFactor
                            Else
                                retA = 1
                            End If
                        Loop
                        PassiveSpringsB(j).Flow(jx) = PassiveSpringsA(j).Flow(jx)
                    End If
                Next
            Else
                SmoothingFlag = 1
                For j = i1 + 3 To i2 - 3
                    If j > 0 = True Then
                        If (Math.Abs(PassiveSpringsA(j).Flow(jx) - PassiveSpringsA(j - 1).Flow(jx)) > Math.Abs(PassiveSpringsA(j + 1).Flow(jx) - PassiveSpringsA(j - 1).Flow(jx)) * 1.1 = True) And (Math.Abs(PassiveSpringsA(j).Flow(jx) - PassiveSpringsA(j + 1).Flow(jx)) > Math.Abs(PassiveSpringsA(j + 1).Flow(jx) - PassiveSpringsA(j - 1).Flow(jx)) * 1.1 = True) = True Then
                            SmoothingFlag = 0
                        End If
                    End If
                Next
                For j = i1 + 1 To i2 - 1
                    If j > 0 = True Then
                        Dim aba As List(Of Double) = ExponentialSmoothing(PassiveSpringsA(j - 1).Flow(jx), PassiveSpringsA(j).Flow(jx), PassiveSpringsA(j + 1).Flow(jx))
                        PassiveSpringsA(j - 1).Flow(jx) = aba(0)
                        PassiveSpringsA(j).Flow(jx) = aba(1)
                        PassiveSpringsA(j + 1).Flow(jx) = aba(2)
                        PassiveSpringsB(j).Flow(jx) = PassiveSpringsA(j).Flow(jx)
                        PassiveSpringsB(j - 1).Flow(jx) = PassiveSpringsA(j - 1).Flow(jx)
                        PassiveSpringsB(j + 1).Flow(jx) = PassiveSpringsA(j + 1).Flow(jx)
                    End If
                Next
            End If
            If SmoothingFlag = 1 Then Smooth_SPRI_R_pass(jx, i1, i2, OptForceConstantBetweenSims, constanFactor)
        End Sub

        ''' <summary>
        ''' Returns the two end values unchanged with their mean in the middle, without using myo;
        ''' for 10 and 20 the list is 10, 15, 20.
        ''' </summary>
        Public Function SmoothingDiference2(ByRef aryo As Double, ByRef myo As Double, ByRef broo As Double)
            Dim result As New List(Of Double) From {aryo, (aryo + broo) / 2.0, broo}
            Return result
        End Function

        ''' <summary>
        ''' Returns the two neighbours unchanged and a middle value pulled 95 percent toward the
        ''' smaller neighbour, or their mean when they are equal; the current middle value myo is
        ''' ignored. For neighbours 10 and 20 the middle becomes 0.95 * 10 + 0.05 * 20 = 10.5, and
        ''' for 20 and 10 it is 10.5 as well.
        ''' </summary>
        Public Function ExponentialSmoothing(ByRef aryo As Double, ByRef myo As Double, ByRef broo As Double)
            Dim result As New List(Of Double)
            result.Add(aryo)
            If aryo > broo Then
                result.Add(aryo * 0.05 + broo * 0.95)
            ElseIf aryo < broo Then
                result.Add(aryo * 0.95 + broo * 0.05)
            Else
                result.Add(aryo * 0.5 + broo * 0.5)
            End If
            result.Add(broo)
            Return result
        End Function

        ''' <summary>
        ''' Cosine of the difference between RES.Thickness and EffAng; Math.Cos works in radians, so
        ''' both must be given in radians.
        ''' </summary>
        Public Function GlobalAxisXdirection(ByRef EffAng As Double) As Double
            Return Math.Cos(RES.Thickness - EffAng)
        End Function

        ''' <summary>
        ''' Sign of GlobalAxisXdirection as 1, -1 or 0. Example: RES.Thickness 0 and EffAng 2 give
        ''' cos(-2), about -0.416, so -1.
        ''' </summary>
        Public Function DrawScaleSimple(ByRef EffAng As Double) As Double
            Dim H As Double = GlobalAxisXdirection(EffAng)
            Dim result As Double
            If H > 0 Then
                result = 1 ' pos
            ElseIf H < 0 Then
                result = -1 ' neg
            Else
                result = 0
            End If
            Return result
        End Function

        ''' <summary>
        ''' Trapezoid integral of WaveLoad plus WaveAa over the whole wall at stage jx, as a line
        ''' load per unit width. Values keep their sign here, unlike the thrust helpers that take
        ''' Math.Abs.
        ''' </summary>
        Public Function WaveAndFloodForcesLineLoad(ByRef jx As Integer) As Double
            Dim result As Double
            For j = 0 To RES.ElementLengths.GetUpperBound(0) - 1
                result += 0.5 * (WaveLoad(j, jx) + WaveLoad(j + 1, jx)) * (RES.ElementLengths(j) - RES.ElementLengths(j + 1))
                result += 0.5 * (WaveAa(j, jx) + WaveAa(j + 1, jx)) * (RES.ElementLengths(j) - RES.ElementLengths(j + 1))
            Next
            Return result
        End Function

        ''' <summary>
        ''' Elevation of the resultant of WaveLoad plus WaveAa at stage jj. Force and first moment
        ''' about the bottom node are summed per element with the rectangle and triangle split of
        ''' ForceAndLocation, and moment over force is added to the bottom elevation; if either sum
        ''' is 0 the bottom elevation is returned. Example, one element from 2 to 0 with 6 at the
        ''' top and 0 at the bottom: force 6, moment 12 - 4 = 8, centroid 1.333 above the bottom.
        ''' </summary>
        Public Function WaveFloodForceMomentCenter(ByRef jj As Integer) As Double
            Dim Force, ForceMoment, ELbot As Double
            Dim CE As Double
            Dim bpr As Double
            Dim ZetA As Integer = RES.ElementLengths.GetUpperBound(0)
            ELbot = RES.ElementLengths(ZetA)
            CE = ELbot
            For j = 0 To RES.ElementLengths.GetUpperBound(0) - 1
                bpr = WaveLoad(j, jj) + WaveAa(j, jj)
                Dim BadB As Double = WaveLoad(j + 1, jj) + WaveAa(j + 1, jj)
                Force += 0.5 * (bpr + BadB) * (RES.ElementLengths(j) - RES.ElementLengths(j + 1))
                Dim lu As Double = bpr * (RES.ElementLengths(j) - RES.ElementLengths(j + 1)) * (0.5 * (RES.ElementLengths(j) - RES.ElementLengths(j + 1)) + RES.ElementLengths(j + 1) - ELbot)
                Dim ForceMomentB As Double = 0.5 * (BadB - bpr) * (RES.ElementLengths(j) - RES.ElementLengths(j + 1)) * (((RES.ElementLengths(j) - RES.ElementLengths(j + 1)) / 3.0) + RES.ElementLengths(j + 1) - ELbot)
                ForceMoment += lu + ForceMomentB
            Next
            If Force <> 0 And ForceMoment <> 0 Then
                CE = ForceMoment / Force
                CE += ELbot
            End If
            Return CE
        End Function


        ''' <summary>
        ''' Sum of the loads at node j and stage jx on one side. IsActive True adds EarthquakeAc,
        ''' EarthquakeAe and SurchargeK with the A spring record; False adds EarthquakeAd,
        ''' EarthquakeAf and SurchargeL with the B record. Index picks the spring member: -1 adds
        ''' none, 1 adds Pressure, any other value Porosity. OptIncludeEQ adds WaveLoad and WaveAa,
        ''' and WaterPressureO is added on both sides.
        ''' </summary>
        Public Function TotalStressAtNode(ByRef j As Integer, ByRef jx As Integer, ByVal IsActive As Boolean, ByVal OptIncludeEQ As Boolean, ByVal Index As Integer) As Double
            Dim result As Double
            If OptIncludeEQ Then
                result += (WaveLoad(j, jx) + WaveAa(j, jx))
            End If
            If IsActive = True Then
                result += (EarthquakeAc(j, jx) + EarthquakeAe(j, jx) + SurchargeK(j, jx))
                Select Case Index
                    Case -1
                    Case 1
                        result += ActiveSpringsA(j).Pressure(jx)
                    Case Else
                        result += ActiveSpringsA(j).Porosity(jx)
                End Select
            Else
                result += (EarthquakeAd(j, jx) + EarthquakeAf(j, jx) + SurchargeL(j, jx))
                Select Case Index
                    Case -1
                    Case 1
                        result += ActiveSpringsB(j).Pressure(jx)
                    Case Else
                        result += ActiveSpringsB(j).Porosity(jx)
                End Select
            End If
            result += WaterPressureO(j, jx) ' WATER IS RETURNED IN H TERMS WHERE NO H = NO EFFECTIVE STRESS
            Return result
        End Function

        ''' <summary>
        ''' Elevation of the resultant of TotalStressAtNode along the wall at stage jx, built like
        ''' WaveFloodForceMomentCenter, except that each element takes its upper value from the
        ''' IsActive True side and its lower value from the False side. The loop starts at node 1,
        ''' so the element from node 0 to 1 is left out, and the bottom elevation is returned when
        ''' force or moment is 0.
        ''' </summary>
        Public Function TotalForceMomentCenter(ByRef jx As Integer, OptIncludeEQ As Boolean, ByVal Index As Integer) As Double
            Dim Force, ForceMoment, ELbot As Double
            Dim CE As Double
            Dim bpr As Double
            Dim ZetA As Integer = RES.ElementLengths.GetUpperBound(0)
            ELbot = RES.ElementLengths(ZetA)
            CE = ELbot
            For j = 1 To RES.ElementLengths.GetUpperBound(0) - 1
                bpr = TotalStressAtNode(j, jx, True, OptIncludeEQ, Index) ' left side
                Dim BadB As Double = TotalStressAtNode(j + 1, jx, False, OptIncludeEQ, Index) ' right side
                Force += 0.5 * (bpr + BadB) * (RES.ElementLengths(j) - RES.ElementLengths(j + 1))
                Dim lu As Double = bpr * (RES.ElementLengths(j) - RES.ElementLengths(j + 1)) * (0.5 * (RES.ElementLengths(j) - RES.ElementLengths(j + 1)) + RES.ElementLengths(j + 1) - ELbot)
                Dim ForceMomentB As Double = 0.5 * (BadB - bpr) * (RES.ElementLengths(j) - RES.ElementLengths(j + 1)) * (((RES.ElementLengths(j) - RES.ElementLengths(j + 1)) / 3.0) + RES.ElementLengths(j + 1) - ELbot)
                ForceMoment += lu + ForceMomentB
            Next
            If Force <> 0 And ForceMoment <> 0 Then
                CE = ForceMoment / Force
                CE += ELbot
            End If
            Return CE
        End Function

        ''' <summary>
        ''' Resultant force vector at stage jx. The Pressure sum of the active spring records,
        ''' surcharge, earthquake and wave terms are each multiplied by Spacing, added, and resolved
        ''' along the angle RES.Thickness in radians. Missing elevations return a new Node(1)
        ''' without X and Y set, and a total of 0 or less returns Nothing, so callers must handle
        ''' both.
        ''' </summary>
        Public Function CalculateTotalForceXY(ByRef jx As Integer, ByVal DIR As Integer) As NodeTools.Node

            If RES.ElementLengths Is Nothing Then
                Return New NodeTools.Node(1)
            End If

            Dim ELout As Integer = RES.ElementLengths.GetUpperBound(0)

            ' The spring, surcharge and earthquake sums start at node 1, and jx is also passed as
            ' the DIR column of the surcharge and earthquake grids.
            Dim TotalForce = AtRestLinearPressureThrust(jx, 1, ELout, -1) * Spacing

            Dim SurchargeForce = SurchargeLinearPressureThrust(jx, 1, ELout) * Spacing

            Dim EarthquakeForce = EarthquakeLinearPressureThrust(jx, 1, ELout) * Spacing

            Dim WaveFloodForce = WaveAndFloodForcesLineLoad(jx) * Spacing

            TotalForce += SurchargeForce + EarthquakeForce + WaveFloodForce

            If TotalForce <= 0 Then Return Nothing

            ' Example: a total of 10 with RES.Thickness 0.5 gives X 10 * 0.878 = 8.78 and Y 10 *
            ' 0.479 = 4.79.
            Dim Coso = Math.Cos(RES.Thickness) : Dim Seno = Math.Sin(RES.Thickness)

            Dim result As New NodeTools.Node(1)
            result.X = TotalForce * Coso
            result.Y = TotalForce * Seno

            Return result
        End Function

        ''' <summary>
        ''' Resets RES.MaxPressure(j) and RES.MaxMoment(j) for stage j and fills both with the
        ''' largest RES.Pressure over all nodes of that stage; because both start at 0, a stage with
        ''' only negative values leaves 0.
        ''' </summary>
        Public Sub SetMaxMinAxialForces(ByRef j As Integer)
            RES.MaxPressure(j) = 0
            RES.MaxMoment(j) = 0
            For k = 0 To RES.ElementLengths.GetUpperBound(0)
                RES.MaxPressure(j) = Math.Max(RES.Pressure(k, j), RES.MaxPressure(j))
                RES.MaxMoment(j) = Math.Max(RES.Pressure(k, j), RES.MaxMoment(j))
            Next
        End Sub

    End Class

#End Region

End Module
