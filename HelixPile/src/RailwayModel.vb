Option Explicit On

Imports System.Xml
Imports System.IO
Imports System.Text

Module RailwayModel
    ''' <summary>
    ''' Holds one track arrangement, written to XML as "TrainStage". It combines embankment geometry
    ''' at Elevation and CenterX, a list of tracks placed relative to CenterX, one IsActive flag per
    ''' construction stage, and per-stage embankment base profiles computed from the design section.
    ''' </summary>
    Public Class TrackConfiguration 'TrainStage
        Public Name As String
        Public Elevation As Double
        Public CenterX As Double
        Public HasEmbankment As Boolean
        Public Embank_TopWidth As Double
        Public Embank_SlopeHtoV As Double
        ''' <summary>
        ''' Each entry supplies one loaded span. Its Offset is measured from CenterX unless that
        ''' entry's IsAbsolutePosition is set, in which case Offset is an absolute X.
        ''' </summary>
        Public Trains As New List(Of TrainTracks)
        Public gammaBallast As Double
        ''' <summary>
        ''' Indexed by stage number starting at 0. Draw2D clamps a larger stage index to the last
        ''' entry, so stages past the end reuse the final flag.
        ''' </summary>
        Public IsActive As New List(Of Boolean)
        ''' <summary>
        ''' One profile per stage, index 0 to the section's stage count, filled by
        ''' SetEmbankmentBasePTSallStages. Draw2D and TopEmbankmentElevAtX index it directly, so it
        ''' has to be built for the current stage count before drawing or querying.
        ''' </summary>
        Public EmbankmentProfiles() As EmbankmentProfile
        Public TrainLoadType As Integer
        Public EmbankTrain_DistributeToBase As Boolean
        Public EmbankmentLoadType As Integer
        ''' <summary>
        ''' Set to the same stored default by the constructor and again at the start of ReadXML, so
        ''' a file without a LoadFactorArema element still ends up with the default.
        ''' </summary>
        Public LoadFactorArema As Double = BinaryResources.GetDouble(83) 'Load Factor for AREMA Train Load   AREMA 2003 -Ch.8 4.4.2.3 (3)

        ''' <summary>
        ''' Draw2D replaces its Path on every draw and appends the embankment polygon and each drawn
        ''' train section outline to it.
        ''' </summary>
        Public LoadModel As New PathDetection.PathShape(0, 0, 0, 0)

        Public Const LoadTypeNone As Integer = 0
        Public Const LoadTypeFirst As Integer = 1
        Public Const LoadTypeSecond As Integer = 2
        Public Const LoadTypeThird As Integer = 3

        Public Const StageModeNone As Integer = 0
        Public Const StageModeFirst As Integer = 1
        Public Const StageModeSecond As Integer = 2
        Public Const StageModeThird As Integer = 3
        Public Sub New()
            Name = ""
            LoadFactorArema = BinaryResources.GetDouble(83)
        End Sub
        ''' <summary>
        ''' Resets to a single E80 track centred on CenterX. The stored top width is in unit system
        ''' 1 and is converted and rounded to the converter's h digits only when the project uses
        ''' another system.
        ''' </summary>
        Public Sub SetDefaultSingleTrack(ByRef u As ProjectInfoHelper.ProjectInfo2)
            ' Used as horizontal run per unit of drop: TopEmbankmentElevAtX lowers the side by one
            ' unit for every two units of distance beyond the top corners.
            Embank_SlopeHtoV = 2
            Embank_TopWidth = BinaryResources.GetDouble(690)
            Trains.Clear()
            If u.UnitSystem <> 1 Then
                Dim uc As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(1, u.UnitSystem)
                Embank_TopWidth *= uc.L
                Embank_TopWidth = Math.Round(Embank_TopWidth, uc.h)
            End If
            Dim NewTrainTrack As TrainTracks = TrainTracks.CreateE80Load(u)
            NewTrainTrack.Offset = 0
            Trains.Add(NewTrainTrack)
        End Sub

        ''' <summary>
        ''' Two E80 tracks placed symmetrically about CenterX. The constant held in yak ends up as
        ''' the clear gap between the two spans, and gym becomes gammaBallast; both are converted
        ''' from unit system 1 when the project uses another system.
        ''' </summary>
        Public Sub SetDefatultDoubleTrackWithEmbankment(ByRef u As ProjectInfoHelper.ProjectInfo2)
            Embank_SlopeHtoV = 2
            Embank_TopWidth = BinaryResources.GetDouble(97)
            Trains.Clear()
            Dim yak As Double = BinaryResources.GetDouble(92)
            Dim gym As Double = BinaryResources.GetDouble(691)
            If u.UnitSystem <> 1 Then
                Dim uc As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(1, u.UnitSystem)
                Embank_TopWidth *= uc.L
                Embank_TopWidth = Math.Round(Embank_TopWidth, uc.h)
                yak *= uc.L
                yak = Math.Round(yak, uc.h)
                gym *= uc.Gravity
                gym = Math.Round(gym, uc.k)
            End If
            gammaBallast = gym
            Dim NewTrainTrack1 As TrainTracks = TrainTracks.CreateE80Load(u)
            ' Offsets of ±(SpanLength + yak)/2 put the inner span edges at ±yak/2. With SpanLength
            ' 5 and yak 1 the offsets are -3 and 3, giving spans from -5.5 to -0.5 and from 0.5 to
            ' 5.5.
            NewTrainTrack1.Offset = -NewTrainTrack1.SpanLength / 2 - yak / 2
            Trains.Add(NewTrainTrack1)
            Dim NewTrainTrack2 As TrainTracks = TrainTracks.CreateE80Load(u)
            NewTrainTrack2.Offset = NewTrainTrack1.SpanLength / 2 + yak / 2
            Trains.Add(NewTrainTrack2)
        End Sub
        ''' <summary>
        ''' Places NumberOfTrains E80 tracks evenly about CenterX with yak between neighbouring
        ''' spans and clears HasEmbankment; a count of zero or less leaves Trains empty.
        ''' Embank_TopWidth is not reloaded here, so in another unit system its current value is
        ''' scaled in place.
        ''' </summary>
        Public Sub SetTracksForNumberTracksSymmetrical(ByRef u As ProjectInfoHelper.ProjectInfo2, ByRef NumberOfTrains As Integer)
            Dim yak As Double = BinaryResources.GetDouble(92)
            Dim gym As Double = BinaryResources.GetDouble(691)
            Trains.Clear()
            If u.UnitSystem <> 1 Then
                Dim iMetric As Integer = 1
                Dim uc As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(iMetric, u.UnitSystem)
                Embank_TopWidth *= uc.L
                Embank_TopWidth = Math.Round(Embank_TopWidth, uc.h)
                yak *= uc.L
                yak = Math.Round(yak, uc.h)
                gym *= uc.Gravity
                gym = Math.Round(gym, uc.k)
            End If
            HasEmbankment = False
            gammaBallast = gym
            If NumberOfTrains = 1 Then
                Dim NewTrainTrack1 As TrainTracks = TrainTracks.CreateE80Load(u)
                NewTrainTrack1.Offset = 0
                Trains.Add(NewTrainTrack1)
            Else
                If NumberOfTrains > 1 Then

                    ' Both branches step by the pitch SpanLength + yak. Even counts put CenterX
                    ' midway between the two middle tracks; odd counts put the middle track on
                    ' CenterX.
                    If GeometryHelpers.IsEven(NumberOfTrains) Then
                        For i = 1 To NumberOfTrains
                            Dim NewTrainTrack As TrainTracks = TrainTracks.CreateE80Load(u)
                            ' With SpanLength 5, yak 1 and four tracks the pitch is 6, and i = 1
                            ' to 4 give offsets -9, -3, 3 and 9.
                            Dim xLoc = -NewTrainTrack.SpanLength / 2 - yak / 2 + (NewTrainTrack.SpanLength + yak) * (-(NumberOfTrains - 2) / 2 + (i - 1))
                            NewTrainTrack.Offset = xLoc
                            Trains.Add(NewTrainTrack)
                        Next i
                    Else
                        For i = 1 To NumberOfTrains
                            Dim NewTrainTrack As TrainTracks = TrainTracks.CreateE80Load(u)
                            ' NEG is NumberOfTrains/2 as a Double, 1.5 for three tracks, so three
                            ' tracks with pitch 6 get offsets -6, 0 and 6.
                            Dim NEG As Double = NumberOfTrains / 2
                            Dim xLoc = NewTrainTrack.SpanLength / 2 + yak / 2 + (NewTrainTrack.SpanLength + yak) * (-NEG + (i - 1))
                            NewTrainTrack.Offset = xLoc
                            Trains.Add(NewTrainTrack)
                        Next i
                    End If

                End If
            End If
        End Sub


        ''' <summary>
        ''' Same layout as the E80 double track, but the gap comes from a different stored constant.
        ''' Afterwards the left track (negative offset) is switched to the CTA crane load and the
        ''' right track to the CTA normal load.
        ''' </summary>
        Public Sub SetDefaultCTADoubleTrackWithEmbankment(ByRef u As ProjectInfoHelper.ProjectInfo2)
            Embank_SlopeHtoV = 2
            Embank_TopWidth = BinaryResources.GetDouble(97)
            Trains.Clear()
            Dim yak As Double = BinaryResources.GetDouble(94)
            Dim gym As Double = BinaryResources.GetDouble(691)
            If u.UnitSystem <> 1 Then
                Dim uc As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(1, u.UnitSystem)
                Embank_TopWidth *= uc.L
                Embank_TopWidth = Math.Round(Embank_TopWidth, uc.h)
                yak *= uc.L
                yak = Math.Round(yak, uc.h)
                gym *= uc.Gravity
                gym = Math.Round(gym, uc.k)
            End If
            gammaBallast = gym
            Dim NewTrainTrack1 As TrainTracks = TrainTracks.CreateE80Load(u)
            ' SetCTA_Crane may run ModifyUnits, which also scales Offset. Offset is assigned only
            ' after this call, so it keeps the intended value.
            NewTrainTrack1.SetCTA_Crane(u)
            NewTrainTrack1.Offset = -NewTrainTrack1.SpanLength / 2 - yak / 2
            Trains.Add(NewTrainTrack1)
            Dim NewTrainTrack2 As TrainTracks = TrainTracks.CreateE80Load(u)
            NewTrainTrack2.SetCTA_Normal(u)
            NewTrainTrack2.Offset = NewTrainTrack1.SpanLength / 2 + yak / 2
            Trains.Add(NewTrainTrack2)
        End Sub

        ''' <summary>
        ''' Writes a TrainStage element with iTT as its Nr attribute. Element names must match the
        ''' cases in ReadXML; for example Elevation is stored as "el" and CenterX as "x". Values
        ''' pass through CStr, so they follow the current culture's number and Boolean formatting.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As XmlWriter, ByVal iTT As Integer)
            w.WriteStartElement("TrainStage")
            w.WriteAttributeString("Nr", CStr(iTT))
            w.WriteElementString("Name", Name)
            w.WriteElementString("el", CStr(Elevation))
            w.WriteElementString("x", CStr(CenterX))
            w.WriteElementString("HasEmbankment", CStr(HasEmbankment))
            w.WriteElementString("Embank_TopWidth", CStr(Embank_TopWidth))
            w.WriteElementString("Embank_SlopeHtoV", CStr(Embank_SlopeHtoV))
            w.WriteElementString("gammaBallast", CStr(gammaBallast))
            w.WriteElementString("TrainLoadType", CStr(TrainLoadType))
            w.WriteElementString("EmbankmentLoadType", CStr(EmbankmentLoadType))
            w.WriteElementString("LoadFactorArema", CStr(LoadFactorArema))
            w.WriteElementString("EmbankTrain_DistributeToBase", CStr(EmbankTrain_DistributeToBase))
            ' Each track writes its own TrainTracks child, which ReadXML turns back into a list
            ' entry in file order.
            For i = 0 To Trains.Count - 1
                Trains(i).WriteToXML(w)
            Next
            ' Only Item children are read back, and their order becomes the stage order of
            ' IsActive.
            w.WriteStartElement("IsActive")
            w.WriteAttributeString("Nr", "55")
            For i = 0 To IsActive.Count - 1
                w.WriteElementString("Item", CStr(IsActive(i)))
            Next
            w.WriteEndElement()
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Takes the children of a TrainStage element. Trains, IsActive and LoadFactorArema are
        ''' reset first. Every other field keeps its previous value when its element is missing, and
        ''' unknown element names are ignored.
        ''' </summary>
        Public Sub ReadXML(ByRef x As XmlNodeList)
            Trains.Clear()
            IsActive.Clear()
            LoadFactorArema = BinaryResources.GetDouble(83)
            For Each xi As XmlNode In x
                Select Case xi.LocalName
                    Case "el" : Elevation = CDbl(xi.InnerText)
                    Case "x" : CenterX = CDbl(xi.InnerText)
                    Case "Name" : Name = CStr(xi.InnerText)
                    Case "HasEmbankment" : HasEmbankment = CBool(xi.InnerText)
                    Case "Embank_TopWidth" : Embank_TopWidth = CDbl(xi.InnerText)
                    Case "Embank_SlopeHtoV" : Embank_SlopeHtoV = CDbl(xi.InnerText)
                    Case "gammaBallast" : gammaBallast = CDbl(xi.InnerText)
                    Case "TrainLoadType" : TrainLoadType = CInt(xi.InnerText)
                    Case "EmbankmentLoadType" : EmbankmentLoadType = CInt(xi.InnerText)
                    Case "TrainTracks"
                        Dim actj As New TrainTracks
                        actj.ReadFromXML(xi.ChildNodes)
                        Trains.Add(actj)
                    Case "IsActive"
                        For Each xii As XmlNode In xi.ChildNodes
                            If xii.LocalName = "Item" Then
                                Dim NewIs As Boolean = CBool(xii.InnerText)
                                IsActive.Add(NewIs)
                            End If
                        Next
                    Case "LoadFactorArema" : LoadFactorArema = CDbl(xi.InnerText)
                    Case "EmbankTrain_DistributeToBase" : EmbankTrain_DistributeToBase = CBool(xi.InnerText)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' T is ByRef and is replaced by a new instance, so the caller's variable ends up pointing
        ''' to a fresh copy and the object it referred to before is left untouched. Tracks are
        ''' duplicated one by one through TrainTracks.CopyTo. EmbankmentProfiles and LoadModel are
        ''' not carried over, so the copy has no profiles and a default LoadModel.
        ''' </summary>
        Public Sub CopyTo(ByRef T As TrackConfiguration)
            T = New TrackConfiguration
            T.Elevation = Elevation
            T.CenterX = CenterX
            T.HasEmbankment = HasEmbankment
            T.gammaBallast = gammaBallast
            T.Embank_SlopeHtoV = Embank_SlopeHtoV
            T.Embank_TopWidth = Embank_TopWidth
            T.EmbankmentLoadType = EmbankmentLoadType
            T.TrainLoadType = TrainLoadType
            T.LoadFactorArema = LoadFactorArema
            T.EmbankTrain_DistributeToBase = EmbankTrain_DistributeToBase
            T.Trains.Clear()
            T.IsActive.Clear()
            For i = 0 To IsActive.Count - 1
                Dim NewB As Boolean = IsActive(i)
                T.IsActive.Add(NewB)
            Next
            For i = 0 To Trains.Count - 1
                Dim nT As New TrainTracks
                Trains(i).CopyTo(nT)
                T.Trains.Add(nT)
            Next
            T.Name = Name
        End Sub

        ''' <summary>
        ''' Reapplies the E80 span, load and label to every track through TrainTracks.SetE80. An
        ''' empty list is left as it is.
        ''' </summary>
        Public Sub SetE80(ByRef u As ProjectInfoHelper.ProjectInfo2)
            If Not Trains.Count = 0 Then
                For i = 0 To Trains.Count - 1
                    Trains(i).SetE80(u)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Overwrites SpanLength, LoadValue and LabelText of every track with the CTA normal
        ''' values.
        ''' </summary>
        Public Sub SetCTAnormal(ByRef u As ProjectInfoHelper.ProjectInfo2)
            If Not Trains.Count = 0 Then
                For i = 0 To Trains.Count - 1
                    Trains(i).SetCTA_Normal(u)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Overwrites SpanLength, LoadValue and LabelText of every track with the CTA crane values.
        ''' </summary>
        Public Sub SetCTA_Crane(ByRef u As ProjectInfoHelper.ProjectInfo2)
            If Not Trains.Count = 0 Then
                For i = 0 To Trains.Count - 1
                    Trains(i).SetCTA_Crane(u)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Scales the lengths (top width, Elevation, CenterX) by U.L and gammaBallast by U.Gravity,
        ''' then converts each track. Embank_SlopeHtoV is a ratio and stays unchanged. With DoRound,
        ''' lengths are rounded to U.h digits and the unit weight to U.k digits.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            Embank_TopWidth *= U.L
            gammaBallast *= U.Gravity
            Elevation *= U.L
            CenterX *= U.L
            If DoRound = True Then
                Embank_TopWidth = Math.Round(Embank_TopWidth, U.h)
                gammaBallast = Math.Round(gammaBallast, U.k)
                Elevation = Math.Round(Elevation, U.h)
                CenterX = Math.Round(CenterX, U.h)
            End If
            For Each TTi In Trains
                TTi.ModifyUnits(U, DoRound)
            Next
        End Sub

        ''' <summary>
        ''' Returns two edges per track, left then right, so entries 2k and 2k+1 belong to
        ''' Trains(k). A relative track at Offset -3 with SpanLength 5 under CenterX 10 yields 4.5
        ''' and 9.5; an absolute track ignores CenterX.
        ''' </summary>
        Public Function GetListOfTrackPositions() As List(Of Double)
            Dim out As New List(Of Double)
            If Trains.Count = 0 Then
                Return out
            Else
                For i = 0 To Trains.Count - 1
                    If Trains(i).IsAbsolutePosition = True Then
                        out.Add(Trains(i).Offset - Trains(i).SpanLength / 2)
                        out.Add(Trains(i).Offset + Trains(i).SpanLength / 2)
                    Else
                        out.Add(Me.CenterX + Trains(i).Offset - Trains(i).SpanLength / 2)
                        out.Add(Me.CenterX + Trains(i).Offset + Trains(i).SpanLength / 2)
                    End If
                Next
                Return out
            End If
        End Function

        ''' <summary>
        ''' Replaces the flags with N + 1 new ones covering stages 0 to N, all set to DefVal.
        ''' </summary>
        Public Sub SetNumberOfStages(ByRef N As Integer, Optional ByVal DefVal As Boolean = False)
            IsActive.Clear()
            For i = 0 To N
                IsActive.Add(DefVal)
            Next
        End Sub
        ''' <summary>
        ''' Marks stages N through the last as active. N must be a valid index, because the loop
        ''' indexes IsActive directly.
        ''' </summary>
        Public Sub ActivateFrom(ByRef N As Integer)
            For i = N To IsActive.Count - 1
                IsActive(i) = True
            Next
        End Sub
        ''' <summary>
        ''' Marks stages N through the last as inactive, with the same index rule as ActivateFrom.
        ''' </summary>
        Public Sub DeActivateFrom(ByRef N As Integer)
            For i = N To IsActive.Count - 1
                IsActive(i) = False
            Next
        End Sub
        ''' <summary>
        ''' Marks stages 0 through N inclusive as active. N must be less than IsActive.Count, or the
        ''' indexer fails partway with earlier flags already changed.
        ''' </summary>
        Public Sub ActivateTo(ByRef N As Integer)
            For i = 0 To N
                IsActive(i) = True
            Next
        End Sub
        ''' <summary>
        ''' Marks stages 0 through N inclusive as inactive, with the same bound as ActivateTo.
        ''' </summary>
        Public Sub DeActivateTo(ByRef N As Integer)
            For i = 0 To N
                IsActive(i) = False
            Next
        End Sub
        ''' <summary>
        ''' Appends a copy of the last stage's flag, so the new final stage inherits its state. The
        ''' list needs at least one entry, because index Count - 1 is read first.
        ''' </summary>
        Public Sub AddStage()
            Dim ii As Integer = IsActive.Count - 1
            Dim act As Boolean = IsActive(ii)

            IsActive.Add(act)
        End Sub
        ''' <summary>
        ''' Calls AddStage on every configuration, so all of them keep the same number of stage
        ''' flags.
        ''' </summary>
        Public Shared Sub AddStageForList(ByRef L As List(Of TrackConfiguration))
            If Not L.Count = 0 Then
                For i = 0 To L.Count - 1
                    L(i).AddStage()
                Next
            End If
        End Sub
        ''' <summary>
        ''' Removes stage i's flag, shifting every later stage down one index.
        ''' </summary>
        Public Sub DeleteStage(ByRef i As Integer)
            IsActive.RemoveAt(i)
        End Sub
        ''' <summary>
        ''' Duplicates stage i's flag at position i. The inserted stage starts with the same state,
        ''' and the old stages from i onward move up one index.
        ''' </summary>
        Public Sub InsertStage(ByRef i As Integer)
            Dim actA As Boolean = IsActive(i)
            IsActive.Insert(i, actA)
        End Sub
        ''' <summary>
        ''' Inserts at the same index in every configuration, keeping their stage lists aligned.
        ''' </summary>
        Public Shared Sub InsertStageForList(ByRef L As List(Of TrackConfiguration), ByRef i As Integer)
            If Not L.Count = 0 Then
                For j = 0 To L.Count - 1
                    L(j).InsertStage(i)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Rebuilds the embankment profiles of every track configuration in the design section
        ''' against the section's current stage count.
        ''' </summary>
        Public Shared Sub SetEmbankmentBasePTSallStagesAllTrains(ByRef PS As SummaryTableBuilder.DesignSection, ByRef u As CountryLookup.ProjectModel)

            If Not PS.Trains.Count = 0 Then
                For i = 0 To PS.Trains.Count - 1
                    PS.Trains(i).SetEmbankmentBasePTSallStages(PS, u)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Allocates NumberOfStages + 1 profiles, one for each of stages 0 to NumberOfStages. A
        ''' failure while finding one stage's points is swallowed: that profile keeps whatever
        ''' points were added before the failure, possibly none, and the remaining stages are still
        ''' computed.
        ''' </summary>
        Public Sub SetEmbankmentBasePTSallStages(ByRef PS As SummaryTableBuilder.DesignSection, ByRef u As CountryLookup.ProjectModel)
            Dim NumberOfStages As Integer = PS.GetNumberOfStages
            ReDim EmbankmentProfiles(NumberOfStages)
            For i = 0 To NumberOfStages
                Try
                    EmbankmentProfiles(i) = New EmbankmentProfile
                    FindEmbankmentBasePoints(PS, i, EmbankmentProfiles(i).Points, u)
                Catch ex As Exception
                End Try

            Next
        End Sub
        ''' <summary>
        ''' Appends to PTSBase the embankment base for one stage. It finds the toe where each side
        ''' slope, cast from a top corner at Elevation, meets a surface, then adds the ground points
        ''' between the toes and the ground point under each top corner. Walls found at the left top
        ''' corner decide which surface is intersected on that side and which direction flag is
        ''' passed.
        ''' </summary>
        Public Sub FindEmbankmentBasePoints(ByRef PS As SummaryTableBuilder.DesignSection, ByRef iStage As Integer, ByRef PTSBase As List(Of GraphDrawing2.DataPoint), ByRef project As CountryLookup.ProjectModel)
            Dim X As Double()
            Dim Y As Double()
            Dim pThisSide As GraphDrawing2.DataPoint
            Dim xia As Integer, xie As Integer
            Dim NonUsed As Boolean
            ' X and Y receive the stage's ground surface as parallel arrays. They are used both
            ' for the toe searches and afterwards to collect the ground points lying between the
            ' toes.
            SlopeStability2.SlopeAnalysis.SetGroundSurfaceArray(iStage, PS, X, Y, True)
            ' slope is a stored constant divided by the H-to-V ratio. Further down its sign is
            ' flipped for some of the intersection searches.
            Dim slope As Double = BinaryResources.GetDouble(9) / Me.Embank_SlopeHtoV
            Dim X1 As Double = Me.CenterX - Me.Embank_TopWidth / 2
            Dim Y1 As Double = Me.Elevation
            Dim iWallIndexes As List(Of Integer) = PS.ListOfWallsAtX(X1, iStage)

            ' With exactly one wall at the left top corner, wall 0 leads to the stage's general
            ' ground surface, and any other wall leads to that wall's right-side surface for this
            ' stage. Otherwise the general ground surface is used, with the first listed wall
            ' setting the direction flag.
            If iWallIndexes.Count = 1 Then
                If iWallIndexes(0) = 0 Then
                    If Me.CenterX <= PS.Walls(iWallIndexes(0)).MyWall.X Then
                        NonUsed = StageArrayUtils.Find_Line_SurfaceIntersectionFromPoint(X1, Y1, slope, pThisSide.X, pThisSide.Y, X, Y, True, xia, xie)
                        ' When no intersection is found, the toe falls back to the top corner
                        ' itself, so that side gets no sloped face.
                        If NonUsed = False Then
                            pThisSide.X = X1
                            pThisSide.Y = Y1
                        End If
                    Else
                        NonUsed = StageArrayUtils.Find_Line_SurfaceIntersectionFromPoint(X1, Y1, slope, pThisSide.X, pThisSide.Y, X, Y, False, xia, xie)
                        If NonUsed = False Then
                            pThisSide.X = X1
                            pThisSide.Y = Y1
                        End If
                    End If
                Else
                    Dim UGSSR_X() As Double
                    Dim UGSSR_Y() As Double

                    ' Fills the two arrays with the wall stage's right-side surface; the search on
                    ' this branch runs against that surface instead of the general ground.
                    PS.Walls(iWallIndexes(0)).Stages(iStage).GetRightSurfaceToArray(UGSSR_X, UGSSR_Y)
                    If Me.CenterX <= PS.Walls(iWallIndexes(0)).MyWall.X Then
                        NonUsed = StageArrayUtils.Find_Line_SurfaceIntersectionFromPoint(X1, Y1, slope, pThisSide.X, pThisSide.Y, UGSSR_X, UGSSR_Y, True, xia, xie)
                        ' Without an intersection on the wall surface, the toe falls back to the
                        ' first point of that wall stage's RightSurface rather than to the top
                        ' corner.
                        If NonUsed = False Then
                            pThisSide.X = PS.Walls(iWallIndexes(0)).Stages(iStage).RightSurface(0).X
                            pThisSide.Y = PS.Walls(iWallIndexes(0)).Stages(iStage).RightSurface(0).Y
                        End If
                    Else
                        ' When CenterX lies right of the wall, the slope is negated and the
                        ' opposite direction flag is passed.
                        Dim DirectedSlope As Double = -slope
                        NonUsed = StageArrayUtils.Find_Line_SurfaceIntersectionFromPoint(X1, Y1, DirectedSlope, pThisSide.X, pThisSide.Y, UGSSR_X, UGSSR_Y, False, xia, xie)
                        If NonUsed = False Then
                            pThisSide.X = PS.Walls(iWallIndexes(0)).Stages(iStage).RightSurface(0).X
                            pThisSide.Y = PS.Walls(iWallIndexes(0)).Stages(iStage).RightSurface(0).Y
                        End If
                    End If
                End If
            Else
                If Me.CenterX <= PS.Walls(iWallIndexes(0)).MyWall.X Then
                    NonUsed = StageArrayUtils.Find_Line_SurfaceIntersectionFromPoint(X1, Y1, slope, pThisSide.X, pThisSide.Y, X, Y, True, xia, xie)
                    If NonUsed = False Then
                        pThisSide.X = X1
                        pThisSide.Y = Y1
                    End If
                Else
                    Dim DirectedSlope As Double = -slope
                    NonUsed = StageArrayUtils.Find_Line_SurfaceIntersectionFromPoint(X1, Y1, DirectedSlope, pThisSide.X, pThisSide.Y, X, Y, False, xia, xie)
                    If NonUsed = False Then
                        pThisSide.X = X1
                        pThisSide.Y = Y1
                    End If
                End If
            End If
            PTSBase.Add(pThisSide)


            ' The right side repeats the search from the top-right corner against the general
            ' ground surface with the negated slope. The direction flag depends on whether that
            ' corner lies right of the first listed wall.
            X1 = Me.CenterX + Me.Embank_TopWidth / 2
            Y1 = Me.Elevation
            Dim pOtherSide As GraphDrawing2.DataPoint
            If X1 > PS.Walls(iWallIndexes(0)).MyWall.X Then
                Dim DirectedSlope As Double = -slope
                NonUsed = StageArrayUtils.Find_Line_SurfaceIntersectionFromPoint(X1, Y1, DirectedSlope, pOtherSide.X, pOtherSide.Y, X, Y, False, xia, xie)
                If NonUsed = False Then
                    pOtherSide.X = X1
                    pOtherSide.Y = Y1
                End If
                PTSBase.Add(pOtherSide)
            Else
                Dim DirectedSlope As Double = -slope
                NonUsed = StageArrayUtils.Find_Line_SurfaceIntersectionFromPoint(X1, Y1, DirectedSlope, pOtherSide.X, pOtherSide.Y, X, Y, True, xia, xie)
                If NonUsed = False Then
                    pOtherSide.X = X1
                    pOtherSide.Y = Y1
                End If
                PTSBase.Add(pOtherSide)
            End If
            ' Ground points strictly between the two toes are inserted at the front of PTSBase in
            ' surface order, ahead of the two toe points. The scan starts at xia, the index left
            ' by the last intersection call.
            Dim ii As Integer = 0
            For i = xia To X.GetUpperBound(0)
                If X(i) > pThisSide.X And X(i) < pOtherSide.X Then
                    Dim pAdd As New GraphDrawing2.DataPoint
                    pAdd.X = X(i)
                    pAdd.Y = Y(i)
                    PTSBase.Insert(ii, pAdd)
                    ii += 1
                End If
            Next
            ' The ground elevation under each top corner is inserted after the first consecutive
            ' pair of points whose X values strictly bracket it. If no pair brackets it, nothing
            ' is added; the second insertion ends the method directly.
            Dim p1 As New GraphDrawing2.DataPoint
            p1.X = Me.CenterX - Me.Embank_TopWidth / 2
            p1.Y = SurfaceCalculations.Y_SurfaceGeneral(iStage, p1.X, PS, project)
            For i = 0 To PTSBase.Count - 2
                If p1.X > PTSBase(i).X And p1.X < PTSBase(i + 1).X Then
                    PTSBase.Insert(i + 1, p1)

                    Exit For
                End If
            Next i
            p1.X = Me.CenterX + Me.Embank_TopWidth / 2
            p1.Y = SurfaceCalculations.Y_SurfaceGeneral(iStage, p1.X, PS, project)
            For i = 0 To PTSBase.Count - 2
                If p1.X > PTSBase(i).X And p1.X < PTSBase(i + 1).X Then
                    PTSBase.Insert(i + 1, p1)
                    Return
                End If
            Next i
        End Sub
        ''' <summary>
        ''' Outside the profile's X range, returns the Y of the nearest end point. Inside, it
        ''' rebuilds an embankment top line at every profile X and interpolates it at x.
        ''' </summary>
        Public Function TopEmbankmentElevAtX(ByRef x As Double, ByRef iStage As Integer) As Double
            If x <= EmbankmentProfiles(iStage).Points(0).X Then
                Return EmbankmentProfiles(iStage).Points(0).Y
            Else
                Dim TopIndex As Integer = EmbankmentProfiles(iStage).Points.Count - 1
                If x >= EmbankmentProfiles(iStage).Points(TopIndex).X Then
                    Return EmbankmentProfiles(iStage).Points(TopIndex).Y
                Else

                    Dim XTP(TopIndex) As Double
                    Dim YTP(TopIndex) As Double
                    Dim xbottomLeft As Double = Me.CenterX - Me.Embank_TopWidth / 2
                    Dim xbottomRight As Double = Me.CenterX + Me.Embank_TopWidth / 2
                    ' The line is flat at Elevation between the top corners and falls by distance
                    ' divided by Embank_SlopeHtoV outside them. With Elevation 10, CenterX 0, top
                    ' width 6 and ratio 2, a profile point at X -7 lies 4 beyond the corner at -3
                    ' and gets 10 - 4/2 = 8.
                    For i = 0 To TopIndex
                        XTP(i) = EmbankmentProfiles(iStage).Points(i).X
                        If EmbankmentProfiles(iStage).Points(i).X < xbottomLeft Then
                            YTP(i) = Me.Elevation - (xbottomLeft - EmbankmentProfiles(iStage).Points(i).X) / Me.Embank_SlopeHtoV
                        ElseIf EmbankmentProfiles(iStage).Points(i).X > xbottomRight Then
                            YTP(i) = Me.Elevation - (EmbankmentProfiles(iStage).Points(i).X - xbottomRight) / Me.Embank_SlopeHtoV
                        Else
                            YTP(i) = Me.Elevation
                        End If
                    Next i
                    Dim Y As Double
                    GeometryHelpers.Find_VALatX(XTP, YTP, x, Y, 0)
                    Return Y
                End If
            End If
        End Function
        ''' <summary>
        ''' Serializes the list under a TrainsList element to a tab-indented string. Any exception
        ''' yields an empty string instead of partial XML.
        ''' </summary>
        Public Shared Function writeTrainsToXMLString(ByRef Trains As List(Of TrackConfiguration)) As String
            Dim stringBuilder = New StringBuilder()

            Try
                Dim wsettings As New XmlWriterSettings()

                wsettings.Indent = True
                wsettings.IndentChars = vbTab
                wsettings.Encoding = New UTF8Encoding()
                Dim w As XmlWriter = XmlWriter.Create(stringBuilder, wsettings)
                WriteTrainsToXML(w, Trains, "TrainsList")
                ' The writer buffers output, so Flush and Close must run before the StringBuilder
                ' is read.
                w.Flush()

                w.Close()
            Catch ex As Exception
                Return ""
            End Try
            Return stringBuilder.ToString()
        End Function
        ''' <summary>
        ''' Parses xml into a DOM, and for each node at Input/TrainsList whose local name is
        ''' "TrainList", replaces Trains with the stages read from it. It returns False only when an
        ''' exception occurs, so True does not mean that any stage was read.
        ''' </summary>
        Public Shared Function readTrainsXMLString(ByRef xml As String, ByRef Trains As List(Of TrackConfiguration)) As Boolean
            Try
                Dim r As XmlReader
                r = XmlReader.Create(New StringReader(xml))

                ' Load the xml file to dom
                Dim trainsDoc As New XmlDocument

                trainsDoc.Load(r)
                Dim trainsNodes As XmlNodeList = trainsDoc.SelectNodes("Input/TrainsList")
                For Each nxr As XmlNode In trainsNodes
                    Select Case nxr.LocalName
                        Case "TrainList"
                            ReadTrainsFromXML(nxr, Trains)
                    End Select
                Next
                r.Close()
            Catch ex As Exception
                Return False
            End Try
            Return True
        End Function
        ''' <summary>
        ''' Count holds the list size, or -1 when the list is Nothing. Each stage is written with
        ''' its list index as Nr.
        ''' </summary>
        Public Shared Sub WriteTrainsToXML(ByRef Writer As XmlWriter, ByRef StageHolders As List(Of TrackConfiguration), ByRef GENNAME As String)
            Writer.WriteStartElement(GENNAME)
            Writer.WriteAttributeString("Nr", GENNAME)
            Dim icnt As Integer = -1

            If StageHolders IsNot Nothing Then
                icnt = StageHolders.Count
                Writer.WriteElementString("Count", CStr(icnt))
                For i = 0 To icnt - 1
                    StageHolders(i).WriteToXML(Writer, i)
                Next
            Else
                Writer.WriteElementString("Count", CStr(icnt))
            End If
            Writer.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Clears Trains, then adds one configuration per TrainStage child in document order. The
        ''' Count element is parsed but not used to size or check the list.
        ''' </summary>
        Public Shared Sub ReadTrainsFromXML(ByRef x As XmlNode, ByRef Trains As List(Of TrackConfiguration))
            Trains.Clear()
            For Each xi As XmlNode In x.ChildNodes
                Select Case xi.LocalName
                    Case "Count" : Dim potC As Integer = CInt(xi.InnerText)
                    Case "TrainStage"
                        Dim BIT As New TrackConfiguration
                        BIT.ReadXML(xi.ChildNodes)
                        Trains.Add(BIT)
                End Select
            Next
        End Sub
        Public Sub SetCTADoubleTrackWithEmbankment(ByRef u As ProjectInfoHelper.ProjectInfo2, ByVal iCorpusFile As Boolean)
            Embank_SlopeHtoV = 2
            Embank_TopWidth = BinaryResources.GetDouble(97)
            Trains.Clear()

            Dim bd As Double = BinaryResources.GetDouble(92)
            Dim gym As Double = BinaryResources.GetDouble(691)
            If u.UnitSystem <> 1 Then
                Dim uc As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(1, u.UnitSystem)
                Embank_TopWidth *= uc.L
                Embank_TopWidth = Math.Round(Embank_TopWidth, uc.h)
                bd *= uc.L
                bd = Math.Round(bd, uc.h)
                gym *= uc.Gravity
                gym = Math.Round(gym, uc.k)
            End If
            gammaBallast = gym

            Dim NewTrainTrack1 As TrainTracks = TrainTracks.CreateE80Load(u)
            NewTrainTrack1.Offset = -NewTrainTrack1.SpanLength / 2 - bd / 2
            Trains.Add(NewTrainTrack1)
            Dim NewTrainTrack2 As TrainTracks = TrainTracks.CreateE80Load(u)

            NewTrainTrack2.Offset = NewTrainTrack1.SpanLength / 2 + bd / 2
            Trains.Add(NewTrainTrack2)
        End Sub
    End Class
    ''' <summary>
    ''' One loaded span: two edges SpanLength apart around Offset, carrying LoadValue. TagName links
    ''' the span to a TrainSection outline, and LabelText is drawn above that outline.
    ''' </summary>
    Public Class TrainTracks
        Public IsAbsolutePosition As Boolean
        Public Offset As Double 'Distance from Embankment Middle axis at the TRACK
        Public SpanLength As Double '-              -       -     TRACK SPACING
        Public LoadValue As Double 'Magnitude of load,  Unfactored

        Public TagName As String  'tags corresponding to the kind of train sections
        Public LabelText As String

        ''' <summary>
        ''' Like TrackConfiguration.CopyTo, this replaces the caller's reference with a new object
        ''' holding copies of all six fields.
        ''' </summary>
        Public Sub CopyTo(ByRef T As TrainTracks)
            T = New TrainTracks
            T.Offset = Offset
            T.IsAbsolutePosition = IsAbsolutePosition
            T.SpanLength = SpanLength
            T.LoadValue = LoadValue
            T.TagName = TagName
            T.LabelText = LabelText
        End Sub
        ''' <summary>
        ''' ReadFromXML must match these short element names: "IsCenterGiven" for
        ''' IsAbsolutePosition, "x" for Offset, "b" for SpanLength, "c" for LoadValue, "TRG" for
        ''' TagName and "constructionType" for LabelText.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As XmlWriter)
            w.WriteStartElement("TrainTracks")
            w.WriteAttributeString("nr", "Simple")
            w.WriteElementString("IsCenterGiven", CStr(IsAbsolutePosition))
            w.WriteElementString("x", CStr(Offset))
            w.WriteElementString("b", CStr(SpanLength))
            w.WriteElementString("c", CStr(LoadValue))
            w.WriteElementString("TRG", TagName)
            w.WriteElementString("constructionType", LabelText)
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' LabelText defaults to "E-80 Load" when its element is absent; the other fields keep
        ''' their existing values.
        ''' </summary>
        Public Sub ReadFromXML(ByRef xL As XmlNodeList)
            LabelText = "E-80 Load"
            For Each xi As XmlNode In xL
                Select Case xi.LocalName
                    Case "IsCenterGiven" : IsAbsolutePosition = CBool(xi.InnerText)
                    Case "x" : Offset = CDbl(xi.InnerText)
                    Case "b" : SpanLength = CDbl(xi.InnerText)
                    Case "c" : LoadValue = CDbl(xi.InnerText)
                    Case "TRG" : TagName = CStr(xi.InnerText)
                    Case "constructionType" : LabelText = CStr(xi.InnerText)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Builds a track from stored span and load defaults in unit system 1, converting and
        ''' rounding them when the project's system number is greater than 1. Offset starts at 0,
        ''' and callers set it afterwards.
        ''' </summary>
        Public Shared Function CreateE80Load(ByRef u As ProjectInfoHelper.ProjectInfo2) As TrainTracks
            Dim Output As New TrainTracks
            Output.SpanLength = BinaryResources.GetDouble(60)
            Output.LoadValue = BinaryResources.GetDouble(93)
            Output.LabelText = "E-80 Load"
            If u.UnitSystem > 1 Then
                Dim mCONV As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(1, u.UnitSystem)
                Output.ModifyUnits(mCONV, True)
            End If
            Return Output
        End Function


        ''' <summary>
        ''' Reloads the E80 span and load from stored defaults in unit system 1 and converts them
        ''' for the project's system through ModifyUnits.
        ''' </summary>
        Public Sub SetE80(ByRef u As ProjectInfoHelper.ProjectInfo2)
            'Main Track Spacing
            SpanLength = BinaryResources.GetDouble(60)
            LoadValue = BinaryResources.GetDouble(93)
            Me.LabelText = "E-80 Load"
            If u.UnitSystem > 1 Then
                Dim mCONV As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(1, u.UnitSystem)
                ModifyUnits(mCONV, True)
            End If
        End Sub

        ''' <summary>
        ''' Same steps as SetE80 with a different stored load and label; the span default is shared.
        ''' </summary>
        Public Sub SetCTA_Normal(ByRef u As ProjectInfoHelper.ProjectInfo2)
            'Main Track Spacing
            SpanLength = BinaryResources.GetDouble(60)
            LoadValue = BinaryResources.GetDouble(692)
            Me.LabelText = "CTA Normal Load"
            If u.UnitSystem > 1 Then
                Dim mCONV As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(1, u.UnitSystem)
                ModifyUnits(mCONV, True)
            End If
        End Sub

        ''' <summary>
        ''' Same steps as SetE80 with the stored crane load and its label; the span default is
        ''' shared.
        ''' </summary>
        Public Sub SetCTA_Crane(ByRef u As ProjectInfoHelper.ProjectInfo2)
            'Main Track Spacing
            SpanLength = BinaryResources.GetDouble(60)
            LoadValue = BinaryResources.GetDouble(693)
            Me.LabelText = "CTA Crane Load"
            If u.UnitSystem > 1 Then
                Dim mCONV As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(1, u.UnitSystem)
                ModifyUnits(mCONV, True)
            End If
        End Sub
        ''' <summary>
        ''' These defaults are stored in unit system 2, so conversion runs whenever the project uses
        ''' any system other than 2.
        ''' </summary>
        Public Sub SetSubwayTypical(ByRef u As ProjectInfoHelper.ProjectInfo2)
            'Main Track Spacing
            SpanLength = BinaryResources.GetDouble(694)
            LoadValue = BinaryResources.GetDouble(368)
            Me.LabelText = "Subway Superimposed Load "
            If u.UnitSystem <> 2 Then
                Dim mCONV As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(2, u.UnitSystem)
                ModifyUnits(mCONV, True)
            End If
        End Sub
        ''' <summary>
        ''' Offset and SpanLength scale as lengths. LoadValue is multiplied by U.PoissonRatio and
        ''' divided by U.L; for example, L 2 and PoissonRatio 4 turn 10 into 20. Rounding uses h
        ''' digits for the lengths and rF digits for the load.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            Me.Offset *= U.L
            Me.SpanLength *= U.L
            Me.LoadValue *= U.PoissonRatio / U.L
            If DoRound = True Then
                Me.Offset = Math.Round(Me.Offset, U.h)
                Me.SpanLength = Math.Round(Me.SpanLength, U.h)
                Me.LoadValue = Math.Round(Me.LoadValue, U.rF)
            End If
        End Sub

        ''' <summary>
        ''' Gives the same edge pair as TrackConfiguration.GetListOfTrackPositions for one track,
        ''' with ToBeAddedToX as the reference. Drawing code centres the train section outline at
        ''' the midpoint of the two entries.
        ''' </summary>
        Public Function GetListOfTrackPositions(ByRef ToBeAddedToX As Double) As List(Of Double)
            Dim out As New List(Of Double)
            If IsAbsolutePosition = True Then
                out.Add(Me.Offset - Me.SpanLength / 2)
                out.Add(Me.Offset + Me.SpanLength / 2)
            Else
                out.Add(ToBeAddedToX + Me.Offset - Me.SpanLength / 2)
                out.Add(ToBeAddedToX + Me.Offset + Me.SpanLength / 2)
            End If
            Return out
        End Function
    End Class
    ''' <summary>
    ''' One stage's embankment base line as a list of points. Draw2D closes it into a polygon with
    ''' the two top corners.
    ''' </summary>
    Public Class EmbankmentProfile  'Point Table for surface
        Public Points As New List(Of GraphDrawing2.DataPoint)
    End Class

    ''' <summary>
    ''' A train cross-section outline. Points are relative to the section's centre in X and to its
    ''' drawing base in Y, and regenPoints rebuilds them from width, height, offset and two corner
    ''' radii. TrainTracks refer to a section through TAG.
    ''' </summary>
    Public Class TrainSection
        Public TAG As String
        Public Points As New List(Of GraphDrawing2.DataPoint)
        Public Name As String
        Public SectionWidth As Double
        Public SectionHeight As Double

        Public VerticalOffset As Double
        Public BottomArcRadius As Double
        Public TopArcRadius As Double
        ''' <summary>
        ''' Dimensions start from stored constants, but Points stay empty until regenPoints or
        ''' ReadFromXML fills them. With GiveTag, a new tag is drawn from the shared counter.
        ''' </summary>
        Public Sub New(Optional ByVal GiveTag As Boolean = False)
            SectionWidth = BinaryResources.GetDouble(100)
            SectionHeight = BinaryResources.GetDouble(695)
            VerticalOffset = BinaryResources.GetDouble(5)
            BottomArcRadius = 0.5
            TopArcRadius = 0.5
            If GiveTag = True Then
                TAG = GetNextTag()
            End If
        End Sub

        ''' <summary>
        ''' Shared by all sections and saved as the Count of WriteListToXML, so tags issued after
        ''' loading keep increasing past those already in use.
        ''' </summary>
        Public Shared TagCounter As Integer = 0
        Public Shared Function GetNextTag() As String
            TagCounter += 1
            Return "TRN" & CStr(TagCounter)
        End Function

        ''' <summary>
        ''' Copies the geometry and builds new point values. Without CopyTagToo the copy has no TAG,
        ''' so GetTrainSectionByTag cannot find it until one is assigned.
        ''' </summary>
        Public Function Clone(ByVal CopyTagToo As Boolean) As TrainSection
            Dim Output As New TrainSection(False)
            If CopyTagToo = True Then
                Output.TAG = TAG
            End If
            Output.Name = Name
            Output.SectionWidth = SectionWidth
            Output.SectionHeight = SectionHeight
            Output.VerticalOffset = VerticalOffset
            Output.BottomArcRadius = BottomArcRadius
            Output.TopArcRadius = TopArcRadius
            For i = 0 To Points.Count - 1
                Output.Points.Add(New GraphDrawing2.DataPoint With {.X = Points(i).X, .Y = Points(i).Y})
            Next i
            Return Output
        End Function

        ''' <summary>
        ''' Sets the ballast geometry in unit system 1, builds the points, then converts both points
        ''' and dimensions when u differs. Here u is a unit system number, not project info.
        ''' </summary>
        Public Sub SetUSstandard(ByRef u As Integer)
            Me.Name = "Typical Ballast Section"
            SectionWidth = BinaryResources.GetDouble(85)
            SectionHeight = BinaryResources.GetDouble(96)
            VerticalOffset = BinaryResources.GetDouble(9)
            BottomArcRadius = 2
            TopArcRadius = 2
            Me.regenPoints()
            If u <> 1 Then
                Dim mCONV As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(1, u)
                Me.ModifyUnits(mCONV)
            End If
        End Sub
        ''' <summary>
        ''' Sets the subway geometry in unit system 2, builds the points, then converts when u is
        ''' any other system.
        ''' </summary>
        Public Sub SetATHENSstandard(ByRef u As Integer)
            Me.Name = "Typical Subway Section"
            SectionWidth = BinaryResources.GetDouble(100)
            SectionHeight = BinaryResources.GetDouble(695)
            VerticalOffset = BinaryResources.GetDouble(5)
            BottomArcRadius = 0.5
            TopArcRadius = 0.5
            Me.regenPoints()
            If u <> 2 Then
                Dim mCONV As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(2, u)
                Me.ModifyUnits(mCONV)
            End If
        End Sub

        ''' <summary>
        ''' Builds a closed outline counter-clockwise. It runs from the bottom right through the
        ''' bottom-right arc of Nrad + 1 points, centred at (W/2 - R, offset + R), then up the right
        ''' side. It continues with Ncprg + 1 points each for the top-right and top-left arcs and
        ''' Nrad + 1 points for the bottom-left arc, each arc centred one radius inside its corner.
        ''' Every arc uses the same angle step per index.
        ''' </summary>
        Public Sub regenPoints()
            Dim Ncprg As Integer = BinaryResources.GetInt(15)
            Dim Nrad As Integer = BinaryResources.GetInt(2)
            Dim axx As New List(Of GraphDrawing2.DataPoint)
            Dim p1 As GraphDrawing2.DataPoint
            p1.X = SectionWidth / 2 - BottomArcRadius
            p1.Y = VerticalOffset
            axx.Add(p1)
            For i = 0 To Nrad
                p1.X = SectionWidth / 2 - BottomArcRadius + BottomArcRadius * Math.Sin(i * 0.5 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(15))
                p1.Y = VerticalOffset + BottomArcRadius - BottomArcRadius * Math.Cos(i * 0.5 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(15))
                axx.Add(p1)
            Next i
            p1.X = SectionWidth / 2
            p1.Y = VerticalOffset + BottomArcRadius
            axx.Add(p1)
            For i = 0 To Ncprg
                p1.X = (SectionWidth / 2) - TopArcRadius + TopArcRadius * Math.Cos(i * 0.5 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(15))
                p1.Y = VerticalOffset + SectionHeight - TopArcRadius + TopArcRadius * Math.Sin(i * 0.5 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(15))
                axx.Add(p1)
            Next i
            For i = 0 To Ncprg
                p1.X = -SectionWidth / 2 + TopArcRadius - TopArcRadius * Math.Sin(i * 0.5 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(15))
                p1.Y = VerticalOffset + SectionHeight - TopArcRadius + TopArcRadius * Math.Cos(i * 0.5 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(15))
                axx.Add(p1)
            Next i
            For i = 0 To Nrad
                p1.X = -SectionWidth / 2 + BottomArcRadius - BottomArcRadius * Math.Cos(i * 0.5 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(15))
                p1.Y = VerticalOffset + BottomArcRadius - BottomArcRadius * Math.Sin(i * 0.5 * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(15))
                axx.Add(p1)
            Next i
            ' The working list is copied into Points only at the end, so Points is replaced as a
            ' whole.
            Dim NOP As Integer = axx.Count - 1
            Points.Clear()
            For i = 0 To NOP
                Points.Add(New GraphDrawing2.DataPoint With {.X = axx(i).X, .Y = axx(i).Y})
            Next i
        End Sub
        ''' <summary>
        ''' Scales every point and dimension by U.L. The dimensions are then rounded to a stored
        ''' number of digits, while the points keep full precision.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion)
            For i = 0 To Points.Count - 1
                Points(i) = New GraphDrawing2.DataPoint With {.X = Points(i).X * U.L, .Y = Points(i).Y * U.L}
            Next i
            Me.SectionWidth *= U.L
            Me.SectionHeight *= U.L
            Me.VerticalOffset *= U.L
            Me.BottomArcRadius *= U.L
            Me.TopArcRadius *= U.L
            Me.SectionWidth = Math.Round(Me.SectionWidth, BinaryResources.GetInt(2))
            Me.SectionHeight = Math.Round(Me.SectionHeight, BinaryResources.GetInt(2))
            Me.VerticalOffset = Math.Round(Me.VerticalOffset, BinaryResources.GetInt(2))
            Me.BottomArcRadius = Math.Round(Me.BottomArcRadius, BinaryResources.GetInt(2))
            Me.TopArcRadius = Math.Round(Me.TopArcRadius, BinaryResources.GetInt(2))
        End Sub

        ''' <summary>
        ''' Returns the first section whose TAG equals the given tag, or Nothing for an empty list
        ''' or no match. The drawing code skips the outline on Nothing.
        ''' </summary>
        Public Shared Function GetTrainSectionByTag(ByRef TAG As String, ByRef TrainSectionList As List(Of TrainSection)) As TrainSection
            If TrainSectionList.Count = 0 Then
                Return Nothing
            Else
                For i = 0 To TrainSectionList.Count - 1
                    If TrainSectionList(i).TAG = TAG Then Return TrainSectionList(i)
                Next

                Return Nothing

            End If
        End Function
        ''' <summary>
        ''' Returns the first section with an equal Name, or Nothing for an empty list or no match.
        ''' </summary>
        Public Shared Function GetTrainSectionByName(ByRef Name As String, ByRef TrainSectionList As List(Of TrainSection)) As TrainSection
            If TrainSectionList.Count = 0 Then
                Return Nothing
            Else
                For i = 0 To TrainSectionList.Count - 1
                    If TrainSectionList(i).Name = Name Then Return TrainSectionList(i)
                Next

                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' After clearing, the list holds exactly two sections with fixed tags, both built in the
        ''' project's unit system; any previous sections are discarded.
        ''' </summary>
        Public Shared Sub SetDefaultTrainSections(ByRef L As List(Of TrainSection), ByRef u As ProjectInfoHelper.ProjectInfo2)
            L.Clear()
            If L.Count = 0 Then
                Dim J1 As New TrainSection(False)
                J1.SetUSstandard(u.UnitSystem)
                J1.TAG = "TRAINUSSTANDARD"
                L.Add(J1)
                Dim J2 As New TrainSection(False)
                J2.SetATHENSstandard(u.UnitSystem)
                J2.TAG = "TRAINATHENSSTANDARD"
                L.Add(J2)
            End If
        End Sub
        ''' <summary>
        ''' Count is written from TagCounter, not from the list size. Each section's running index
        ''' becomes its nr attribute.
        ''' </summary>
        Public Shared Sub WriteListToXML(ByRef w As XmlWriter, ByRef L As List(Of TrainSection), ByRef GENNAME As String, ByRef piord As String)
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("nr", piord)
            w.WriteElementString("Count", CStr(TagCounter))
            Dim sectionIndex As Integer = -1
            For Each section In L
                sectionIndex += 1
                section.WriteToXML(w, sectionIndex)
            Next
            w.WriteEndElement()
        End Sub


        ''' <summary>
        ''' Restores TagCounter from Count, so this must run before later calls to GetNextTag. The
        ''' list is cleared first, and sections are appended in document order.
        ''' </summary>
        Public Shared Sub ReadListFromXML(ByRef aa As XmlNodeList, ByRef L As List(Of TrainSection))
            L.Clear()
            For Each xi As XmlNode In aa
                Select Case xi.LocalName
                    Case "Count" : TagCounter = CInt(xi.InnerText)
                    Case "TrainSection"
                        Dim TR As New TrainSection(False)
                        TR.ReadFromXML(xi.ChildNodes)
                        L.Add(TR)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' The point list is written under "PT", which ReadFromXML routes to ReadDpointListFromXML.
        ''' The dimensions use the short names w1, H1, off1, arcB and arcT.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String)
            w.WriteStartElement("TrainSection")
            w.WriteAttributeString("nr", ID)
            w.WriteElementString("Name", Me.Name)
            w.WriteElementString("TAG", Me.TAG)
            XmlStore.WriteDpointListToXML(w, Me.Points, "PT", "TCP")
            w.WriteElementString("w1", CStr(Me.SectionWidth))
            w.WriteElementString("H1", CStr(Me.SectionHeight))
            w.WriteElementString("off1", CStr(Me.VerticalOffset))
            w.WriteElementString("arcB", CStr(Me.BottomArcRadius))
            w.WriteElementString("arcT", CStr(Me.TopArcRadius))
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Points are read as stored rather than regenerated from the dimensions, so an outline
        ''' that differs from regenPoints survives a save and load.
        ''' </summary>
        Public Sub ReadFromXML(ByRef x As XmlNodeList)
            For Each xi As XmlNode In x
                Select Case xi.LocalName
                    Case "Name" : Name = CStr(xi.InnerText)
                    Case "TAG" : TAG = CStr(xi.InnerText)
                    Case "PT"
                        XmlStore.ReadDpointListFromXML(xi, Me.Points)
                    Case "w1" : Me.SectionWidth = CDbl(xi.InnerText)
                    Case "H1" : Me.SectionHeight = CDbl(xi.InnerText)
                    Case "off1" : Me.VerticalOffset = CDbl(xi.InnerText)
                    Case "arcB" : Me.BottomArcRadius = CDbl(xi.InnerText)
                    Case "arcT" : Me.TopArcRadius = CDbl(xi.InnerText)
                End Select
            Next
        End Sub


    End Class
    ''' <summary>
    ''' Drawing helpers that map model coordinates to pixels as basex + (x - Xmin)·XScale and basey
    ''' + (Ymax - y)·YScale. The Y mapping is flipped, so higher elevations appear higher; for
    ''' example, Ymax 20, y 15, YScale 10 and basey 5 give pixel 55.
    ''' </summary>
    Public Class TrackDrawer
        Public Shared Sub Draw2DDS(ByRef g As System.Drawing.Graphics,
                                   ByRef u As GraphDrawing2.GraphSettings, ByRef iStage As Integer, ByRef PGS As SummaryTableBuilder.DesignSection, ByRef GammaWTOx As Double,
                                   ByRef imagePanelBasex As Integer, ByRef imagePanelBasey As Integer,
                                   ByRef TrainSectionList As List(Of TrainSection), ByRef project As CountryLookup.ProjectModel)
            ' Draws each configuration in turn. An exception in one is swallowed, so the others
            ' still draw.
            If PGS.Trains.Count <= 0 Then Return
            For i = 0 To PGS.Trains.Count - 1
                Try
                    Draw2D(g, u, iStage, PGS, PGS.Trains(i), GammaWTOx, imagePanelBasex, imagePanelBasey, TrainSectionList, project)
                Catch ex As Exception
                End Try

            Next i
        End Sub
        Public Shared Sub Draw2D(ByRef g As System.Drawing.Graphics,
                                 ByRef u As GraphDrawing2.GraphSettings, ByRef iStage As Integer, ByRef PGS As SummaryTableBuilder.DesignSection,
                                 ByRef lc As TrackConfiguration, ByRef GammaWTOx As Double,
                                 ByRef imagePanelBasex As Integer, ByRef imagePanelBasey As Integer,
                                 ByRef TrainSectionList As List(Of TrainSection), ByRef project As CountryLookup.ProjectModel)
            ' Stage indices beyond the last IsActive entry use the last flag.
            Dim iStageL As Integer = Math.Min(iStage, lc.IsActive.Count - 1)

            ' Both pens start gray. An active stage switches them to black; an inactive one makes
            ' them dashed.
            Dim pbRed6 As New System.Drawing.Pen(Drawing.Color.Gray, BinaryResources.GetFloat(0))
            Dim pbRed6P As New System.Drawing.Pen(Drawing.Color.Gray, BinaryResources.GetFloat(0))
            If lc.IsActive(iStageL) = True Then
                pbRed6.Color = Drawing.Color.Black
                pbRed6P.Color = Drawing.Color.Black
            Else
                pbRed6.DashStyle = Drawing.Drawing2D.DashStyle.Dash
                pbRed6P.DashStyle = Drawing.Drawing2D.DashStyle.Dash
            End If
            Dim graphicsPathObstacle As New System.Drawing.Drawing2D.GraphicsPath()
            ' LoadModel.Path is replaced on each draw, so it holds only the outlines added by this
            ' call.
            lc.LoadModel.Path = New System.Drawing.Drawing2D.GraphicsPath
            If lc.HasEmbankment = True Then
                ' The polygon is the profile points followed by the top-right and top-left corners
                ' at Elevation, so PTS needs two slots beyond the profile. CloseFigure joins the
                ' top-left corner back to the first profile point.
                Dim n As Integer = lc.EmbankmentProfiles(iStageL).Points.Count + 1

                Dim PTS(n) As System.Drawing.PointF
                For j = 0 To lc.EmbankmentProfiles(iStageL).Points.Count - 1
                    PTS(j).X = CSng(imagePanelBasex + (lc.EmbankmentProfiles(iStageL).Points(j).X - u.Xmin) * u.XScale)
                    PTS(j).Y = CSng(imagePanelBasey + (u.Ymax - lc.EmbankmentProfiles(iStageL).Points(j).Y) * u.YScale)
                Next j
                Dim jc As Integer = n - 1
                PTS(jc).X = CSng(imagePanelBasex + (lc.CenterX + lc.Embank_TopWidth / 2 - u.Xmin) * u.XScale)
                PTS(jc).Y = CSng(imagePanelBasey + (u.Ymax - lc.Elevation) * u.YScale)
                jc = n
                PTS(jc).X = CSng(imagePanelBasex + (lc.CenterX - lc.Embank_TopWidth / 2 - u.Xmin) * u.XScale)
                PTS(jc).Y = CSng(imagePanelBasey + (u.Ymax - lc.Elevation) * u.YScale)

                graphicsPathObstacle.AddLines(PTS)
                graphicsPathObstacle.CloseFigure()
                ' Only active embankments are hatched. The outline is always drawn and always
                ' added to LoadModel.Path.
                If lc.IsActive(iStageL) = True Then
                    Dim MyBrush As New System.Drawing.Drawing2D.HatchBrush(CType(BinaryResources.GetInt(37), Drawing.Drawing2D.HatchStyle), Drawing.Color.LightGray)
                    g.FillPath(MyBrush, graphicsPathObstacle)
                End If
                g.DrawPath(pbRed6, graphicsPathObstacle)
                lc.LoadModel.Path.AddPath(graphicsPathObstacle, False)
            End If

            ' From here pbRed6 draws the load leaders: red and width 2 when active, otherwise
            ' still the dashed gray pen.
            If lc.IsActive(iStageL) = True Then
                pbRed6.Color = Drawing.Color.Red
                pbRed6.Width = 2
            End If
            If lc.Trains.Count <= 0 Then Return

            ' With an embankment, every leader starts and every section sits at Elevation. Without
            ' one, each section and each leader is placed on the stage's ground surface at its own
            ' X.
            If lc.HasEmbankment = True Then
                Dim Y_N As Double = lc.Elevation
                Dim iLOAD_y As Integer = CInt(imagePanelBasey + (u.Ymax - Y_N) * u.YScale)
                For j = 0 To lc.Trains.Count - 1
                    Dim ListX As List(Of Double) = lc.Trains(j).GetListOfTrackPositions(lc.CenterX)
                    Dim ts As TrainSection = TrainSection.GetTrainSectionByTag(lc.Trains(j).TagName, TrainSectionList)
                    ' The section outline is centred midway between the track's two edges.
                    If ts IsNot Nothing Then DrawTrainSectionAtXY(g, u, ts, 0.5 * (ListX(0) + ListX(1)), lc.Elevation, imagePanelBasex, imagePanelBasey, pbRed6P, lc.LoadModel.Path, lc.Trains(j).LabelText)
                    For k = 0 To ListX.Count - 1
                        Dim iLOAD_x As Integer = CInt(imagePanelBasex + (ListX(k) - u.Xmin) * u.XScale)
                        ' Leader length is LoadValue times GammaWTOx. The label shows the unscaled
                        ' load rounded to ProjectInfo.Style digits.
                        GraphDrawing2.DrawLeaderTo(g, iLOAD_x, iLOAD_y, lc.Trains(j).LoadValue * GammaWTOx, BinaryResources.GetDouble(12), BinaryResources.GetDouble(85), 0, CStr(Math.Round(lc.Trains(j).LoadValue, PGS.ProjectInfo.Style)), pbRed6, UnitConversions.TitleFont, 0)
                    Next
                Next
            Else
                For j = 0 To lc.Trains.Count - 1
                    Dim ListX As List(Of Double) = lc.Trains(j).GetListOfTrackPositions(lc.CenterX)
                    Dim ts As TrainSection = TrainSection.GetTrainSectionByTag(lc.Trains(j).TagName, TrainSectionList)
                    Dim Y_N As Double
                    If ts IsNot Nothing Then
                        Y_N = SurfaceCalculations.Y_SurfaceGeneral(iStage, 0.5 * (ListX(0) + ListX(1)), PGS, project)
                        DrawTrainSectionAtXY(g, u, ts, 0.5 * (ListX(0) + ListX(1)), Y_N, imagePanelBasex, imagePanelBasey, pbRed6P, lc.LoadModel.Path, lc.Trains(j).LabelText)
                    End If
                    For k = 0 To ListX.Count - 1
                        Dim iLOAD_x As Integer = CInt(imagePanelBasex + (ListX(k) - u.Xmin) * u.XScale)
                        ' Each edge gets its own ground elevation, so on sloping ground the two
                        ' leaders of one track start at different heights.
                        Y_N = SurfaceCalculations.Y_SurfaceGeneral(iStage, ListX(k), PGS, project)
                        Dim iLOAD_y As Integer = CInt(imagePanelBasey + (u.Ymax - Y_N) * u.YScale)
                        GraphDrawing2.DrawLeaderTo(g, iLOAD_x, iLOAD_y, lc.Trains(j).LoadValue * GammaWTOx, BinaryResources.GetDouble(12), BinaryResources.GetDouble(85), 0, CStr(Math.Round(lc.Trains(j).LoadValue, PGS.ProjectInfo.Style)), pbRed6, UnitConversions.TitleFont, 0)
                    Next
                Next
            End If

        End Sub
        ''' <summary>
        ''' Draws the section outline shifted to (CenterX, CenterY) and adds it to obstgraphicsPath.
        ''' It then writes s centred horizontally on CenterX, with its top at the outline's highest
        ''' pixel.
        ''' </summary>
        Public Shared Sub DrawTrainSectionAtXY(ByRef g As Graphics, ByRef u As GraphDrawing2.GraphSettings, ByRef ts As TrainSection, ByRef CenterX As Double, ByRef CenterY As Double,
                                                ByRef imagePanelBasex As Integer, ByRef imagePanelBasey As Integer,
                                                ByRef ap As Pen, ByRef obstgraphicsPath As Drawing2D.GraphicsPath, ByRef s As String)
            If ts.Points Is Nothing = True Then Return
            Dim graphicsPathObstacle As New System.Drawing.Drawing2D.GraphicsPath()


            Dim lastPointIndex As Integer = ts.Points.Count - 1
            Dim PTS(lastPointIndex) As System.Drawing.PointF


            Dim TopY As Integer
            For j = 0 To lastPointIndex
                PTS(j).X = CSng(imagePanelBasex + (CenterX + ts.Points(j).X - u.Xmin) * u.XScale)
                PTS(j).Y = CSng(imagePanelBasey + (u.Ymax - (CenterY + ts.Points(j).Y)) * u.YScale)
            Next j
            graphicsPathObstacle.AddLines(PTS)
            graphicsPathObstacle.CloseFigure()

            g.DrawPath(ap, graphicsPathObstacle)
            obstgraphicsPath.AddPath(graphicsPathObstacle, False)


            ' Because the Y mapping is flipped, the smallest pixel Y is the outline's highest
            ' point.
            TopY = CInt(PTS(0).Y)
            For j = 1 To lastPointIndex
                TopY = CInt(Math.Min(CSng(TopY), PTS(j).Y))
            Next j
            Dim IposterEL As Integer = CInt(imagePanelBasex + (CenterX - u.Xmin) * u.XScale - g.MeasureString(s, UnitConversions.TitleFont).Width / 2)
            g.DrawString(s, UnitConversions.TitleFont, System.Drawing.Brushes.Black, CSng(IposterEL), CSng(TopY))


        End Sub

        ''' <summary>
        ''' Draws each holder's single track at the holder's Elevation, using its CenterX as the
        ''' reference for relative offsets. A fresh LoadModel.Path per holder collects the section
        ''' outline.
        ''' </summary>
        Public Shared Sub Draw2D_TrainStageHolder(ByRef g As System.Drawing.Graphics, ByRef u As GraphDrawing2.GraphSettings, ByRef iStage As Integer, ByRef PS As ProjectInfoHelper.ProjectInfo2,
                                                  ByRef ssList As List(Of StageHolder),
                                                  ByRef GammaWTOx As Double, ByRef imagePanelBasex As Integer, ByRef imagePanelBasey As Integer,
                                                  ByRef ts As List(Of TrainSection))

            If ssList.Count = 0 Then Return
            Dim iStageL As Integer = iStage
            Dim pbRed6 As New System.Drawing.Pen(Drawing.Color.Gray, BinaryResources.GetFloat(0))
            Dim pbRed6P As New System.Drawing.Pen(Drawing.Color.Gray, BinaryResources.GetFloat(0))
            For Each TI As StageHolder In ssList
                Dim YS_N As Double
                TI.LoadModel.Path = New System.Drawing.Drawing2D.GraphicsPath

                ' Clamps the stage to the holder's last flag, as Draw2D does.
                iStageL = Math.Min(iStage, TI.IsActive.Count - 1)
                If TI.IsActive(iStageL) = True Then
                    pbRed6.Color = Drawing.Color.Red
                    pbRed6.Width = 2
                End If
                Dim ListX As List(Of Double) = TI.Train.GetListOfTrackPositions(TI.CenterX)
                Dim ts1 As TrainSection = TrainSection.GetTrainSectionByTag(TI.Train.TagName, ts)
                If ts1 IsNot Nothing Then
                    YS_N = TI.Elevation
                    DrawTrainSectionAtXY(g, u, ts1, 0.5 * (ListX(0) + ListX(1)), YS_N, imagePanelBasex, imagePanelBasey, pbRed6P, TI.LoadModel.Path, TI.Train.LabelText)
                End If
                For k = 0 To ListX.Count - 1
                    Dim iLOAD_x As Integer = CInt(imagePanelBasex + (ListX(k) - u.Xmin) * u.XScale)
                    YS_N = TI.Elevation
                    Dim iLOAD_y As Integer = CInt(imagePanelBasey + (u.Ymax - YS_N) * u.YScale)
                    GraphDrawing2.DrawLeaderTo(g, iLOAD_x, iLOAD_y, TI.Train.LoadValue * GammaWTOx, BinaryResources.GetDouble(12), BinaryResources.GetDouble(85), 0, CStr(Math.Round(TI.Train.LoadValue, PS.Style)), pbRed6, UnitConversions.TitleFont, 0)
                Next

            Next
        End Sub

    End Class
    ''' <summary>
    ''' A single track with its own position and per-stage activity flags, saved as TrainStageHolder
    ''' elements.
    ''' </summary>
    Public Class StageHolder ' Collection of trains that sits in the UGS 
        Public Train As New TrainTracks
        Public Elevation As Double
        Public CenterX As Double
        Public IsActive As New List(Of Boolean)
        Public LoadModel As New PathDetection.PathShape
        ''' <summary>
        ''' Writes each holder with its running index as Nr, inside a GENNAME element whose head
        ''' attribute is tid.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef w As XmlWriter, ByRef ssList As List(Of StageHolder), ByRef tid As String, Optional ByVal GENNAME As String = "TrainStageHolderList")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("head", tid)
            Dim iii As Integer = -1
            For Each ts In ssList
                iii += 1
                ts.WriteToXML(w, iii, "TrainStageHolder")
            Next
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' ssList is ByRef and gets a new list, so other references to the old list do not see the
        ''' loaded holders. Elements other than TrainStageHolder are skipped.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef xc As XmlNodeList, ByRef ssList As List(Of StageHolder))
            ssList = New List(Of StageHolder)
            For Each xi As XmlNode In xc
                Select Case xi.LocalName
                    Case "TrainStageHolder"
                        Dim fty As New StageHolder
                        fty.ReadXML(xi.ChildNodes)
                        ssList.Add(fty)
                    Case Else
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Elevation is stored as "z" here, unlike "el" in TrackConfiguration, and the flags go
        ''' through WriteBooleanListToXML as IsActiveList.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String, Optional ByVal GENNAME As String = "TrainStageHolder")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("Nr", ID)

            w.WriteElementString("z", CStr(Me.Elevation))
            w.WriteElementString("x", CStr(Me.CenterX))
            Me.Train.WriteToXML(w)
            XmlStore.WriteBooleanListToXML(w, "IsActiveList", Me.IsActive, "IsActiveList")

            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Fields whose elements are missing keep their current values. The track reads into the
        ''' existing Train object.
        ''' </summary>
        Public Sub ReadXML(ByRef x As XmlNodeList)
            For Each xi As XmlNode In x
                Select Case xi.LocalName
                    Case "z" : Elevation = CDbl(xi.InnerText)
                    Case "x" : Me.CenterX = CDbl(xi.InnerText)
                    Case "TrainTracks"
                        Me.Train.ReadFromXML(xi.ChildNodes)
                    Case "IsActiveList"
                        XmlStore.ReadBooleanListFromXML(xi, Me.IsActive)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Scales CenterX and Elevation by u.L and converts the track. When DoRound is set, the two
        ''' positions are rounded to u.h digits.
        ''' </summary>
        Public Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion, ByVal DoRound As Boolean)
            Me.CenterX *= u.L
            Me.Elevation *= u.L
            Me.Train.ModifyUnits(u, DoRound)
            If DoRound = True Then
                Me.CenterX = Math.Round(Me.CenterX, u.h)
                Me.Elevation = Math.Round(Me.Elevation, u.h)
            End If
        End Sub


        ''' <summary>
        ''' LoadModel is not copied, so the clone gets a fresh default. The Boolean flags are
        ''' values, so AddRange gives an independent list.
        ''' </summary>
        Public Function Clone() As StageHolder
            Dim output As New StageHolder
            ' Passing the field ByRef lets CopyTo replace output.Train with the new copy.
            Me.Train.CopyTo(output.Train)
            output.Elevation = Elevation
            output.CenterX = CenterX
            output.IsActive.AddRange(Me.IsActive)
            Return output

        End Function
        ''' <summary>
        ''' Resizes IsActive to NumberOfStages + 1 entries. New entries copy the last flag only when
        ''' at least two exist (nIstageCur &gt; 0); otherwise they start False. For example, three
        ''' flags ending in True with NumberOfStages 4 gain two more True flags.
        ''' </summary>
        Public Sub ResetStages(ByRef NumberOfStages As Integer)

            Dim nIstageCur As Integer = Me.IsActive.Count - 1
            If nIstageCur < NumberOfStages Then
                Dim defVal As Boolean = False
                If nIstageCur > 0 Then
                    defVal = Me.IsActive(nIstageCur)
                End If
                For i = nIstageCur + 1 To NumberOfStages
                    Me.IsActive.Add(defVal)
                Next i
            ElseIf nIstageCur > NumberOfStages Then
                ' Removing from the highest index downward trims the surplus from the end while
                ' keeping the lower indices valid.
                For i = nIstageCur To NumberOfStages + 1 Step -1
                    Me.IsActive.RemoveAt(i)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Copies the last flag, or starts with False when the list is empty.
        ''' </summary>
        Public Sub AddStage()
            If Me.IsActive.Count > 0 Then
                Dim i As Integer = Me.IsActive.Count - 1
                Me.IsActive.Add(Me.IsActive(i))

            Else
                Me.IsActive.Add(False)

            End If
        End Sub
        ''' <summary>
        ''' An out-of-range index is swallowed and leaves the list unchanged.
        ''' </summary>
        Public Sub DeleteStage(ByRef i As Integer)
            Try
                Me.IsActive.RemoveAt(i)
            Catch ex As Exception

            End Try

        End Sub
    End Class
End Module
