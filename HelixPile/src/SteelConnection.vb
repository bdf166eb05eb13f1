Option Explicit On

Partial Module SteelConnection

    ''' <summary>
    ''' ConnectionInput gathers everything one connection check needs as public fields.
    ''' PerformCalculationsForStage and PerformCalculationsForStageWaler fill a fresh instance per
    ''' stage and hand it to the stiffener designer. Only fields with initializers get values at
    ''' construction, several of them from BinaryResources; the rest stay at 0, False or Nothing
    ''' until SetDefault or a caller assigns them. The stage methods fill Welds and Stiffeners with
    ''' clones, so changes made through this instance never reach the connection the data came from.
    ''' </summary>
    Public Class ConnectionInput

        Public NAME As String
        Public TAG As String
        ''' <summary>
        ''' Stiffener() indexes this list with a BinaryResources value, so the list must be long
        ''' enough for that index; SetDefault leaves exactly one plate in it.
        ''' </summary>
        Public Stiffeners As New List(Of StiffenerPlate)
        Public IsLocked As Boolean
        Public IsDetailed As Boolean

        Public MainPlate As New StiffenerPlate
        Public UseStiffeners As Boolean
        Public Beam As SteelBeamXml.SteelBeamSection
        Public UseMultipleBeams As Boolean
        ''' <summary>
        ''' nBeams and PlateThickness keep these defaults unless the waler's design load uses
        ''' multiple beams, in which case the stage methods overwrite them with its nBeams and
        ''' Cclear.
        ''' </summary>
        Public nBeams As Integer = BinaryResources.GetInt(0)
        ''' <summary>
        ''' ModifyUnits scales PlateThickness by U.D.
        ''' </summary>
        Public PlateThickness As Double = BinaryResources.GetDouble(17)
        Public SecondaryBeam As SteelBeamXml.SteelBeamSection
        Public SectionIndex As Integer
        Public Enum ColumnMember
            InteriorColumn
            InteriorPanel
        End Enum
        Public Const ModeNone As Integer = 0
        Public Const ModeFirst As Integer = 1
        Public Const ModeSecond As Integer = 2
        Public Const ModeThird As Integer = 3
        ''' <summary>
        ''' PerformCalculationsForStage sets Nplates from the stiffener count; SetDefault resets it
        ''' from BinaryResources.
        ''' </summary>
        Public Nplates As Integer = BinaryResources.GetInt(3)
        Public IsSymmetric As Boolean
        ''' <summary>
        ''' ModifyUnits scales Vy and Compression by U.PoissonRatio and Moment by U.Moment, and
        ''' leaves Tension as it is.
        ''' </summary>
        Public Tension As Double
        ''' <summary>
        ''' In the stage methods, Vy is the larger absolute value of the two end shears of the waler
        ''' element under the connection, and Compression is that element's PI result.
        ''' </summary>
        Public Vy As Double
        Public Moment As Double
        Public Compression As Double
        Public HasWebStiffener As Boolean
        Public HasFlangeStiffener As Boolean
        ''' <summary>
        ''' Both stage methods store the connection's horizontal angle lc.AngHOR here, the same
        ''' value they pass through ToRadians, so on that path it holds degrees rather than a gap.
        ''' </summary>
        Public PlateGap As Double
        Public PlateOffset As Double
        ''' <summary>
        ''' Both stage methods leave PlateEdgeMode at 3; SetDefault sets it from BinaryResources.
        ''' </summary>
        Public PlateEdgeMode As Integer
        Public Const ConfigSingle As Integer = 1
        Public Const ConfigDouble As Integer = 2
        Public Const ConfigTriple As Integer = 3
        ''' <summary>
        ''' PerformCalculationsForStage sets SpanLength to the shorter of the two distances from the
        ''' connection point to the waler ends, and ModifyUnits scales it by U.L.
        ''' </summary>
        Public SpanLength As Double
        Public WeldDesignation As Integer
        Public Const ModeUnspecified As Integer = 0
        Public Const ModeSpecified As Integer = 1
        ''' <summary>
        ''' The stage methods put the connection's BaseWeld here, and ModifyUnits scales it by U.D
        ''' like PlateThickness.
        ''' </summary>
        Public ThroatThickness As Double
        Public IsSkewed As Boolean
        Public Comment As String

        Public DefaultWeldIndex As Integer = BinaryResources.GetInt(0)
        ''' <summary>
        ''' PerformCalculationsForStage sets IsRigid to True only when a bearing plate is attached
        ''' at the waler-side end of the strut; otherwise a fresh instance leaves it False.
        ''' </summary>
        Public IsRigid As Boolean
        Public EdgeIndex As Integer
        Public IsCustomized As Boolean
        ''' <summary>
        ''' SetDefault fills PlateMaterial's defaults. PerformCalculationsForStage overwrites T, B,
        ''' W, Fy, Fu and Weld from the bearing plate, and ModifyUnits passes it the same converter
        ''' and rounding flag.
        ''' </summary>
        Public PlateMaterial As New PlateProperties
        Public IsSlotted As Boolean
        Public Tolerance As Double = BinaryResources.GetDouble(952)
        Public IsPreloaded As Boolean

        ''' <summary>
        ''' Both stage methods store their Stagecount argument here: 3 when called from the
        ''' all-stages runs and 2 when the optimizer recomputes a governing stage.
        ''' </summary>
        Public ProfileIndex As Integer = BinaryResources.GetInt(0)
        Public Const OrientationA As Integer = 1
        Public Const OrientationB As Integer = 2
        Public Const OrientationC As Integer = 3
        ''' <summary>
        ''' ReturnMatchingWeld looks welds up by SideIndex. If two welds share a side, only the
        ''' first in list order can be read or changed through SetUseWelds and UseWelds.
        ''' </summary>
        Public Welds As New List(Of Weld)
        Public MainWeldCount As Integer

        Public ColumnDepth As Double
        Public ColumnWidth As Double
        Public ColumnFlange As Double
        Public ColumnWeb As Double
        Public BeamFlange As Double
        Public BeamWeb As Double
        Public BeamRadius As Double
        Public BeamHeight As Double
        Public IsBraced As Boolean
        Public BoltRows As Integer
        Public BoltColumns As Integer
        Public BoltPitch As Double
        Public BoltEdge As Double
        Public BoltGauge As Double
        Public PlateLength As Double
        Public PlateDepth As Double
        Public PlateWidth As Double
        Public EndDistance As Double
        Public EdgeDistance As Double
        Public SpacingDistance As Double
        Public IsFillerPlate As Boolean
        Public FillerCount As Integer
        Public HoleCount As Integer
        Public HoleDiameter As Double
        Public ClearanceMajor As Double
        Public ClearanceMinor As Double
        Public Tributary As Double
        Public DesignLoad As Double
        Public DesignMoment As Double
        Public DesignShear As Double
        Public DesignAxial As Double
        Public Eccentricity As Double
        Public IsEccentric As Boolean
        Public IsSeismic As Boolean
        Public ResistanceFactor As Double
        Public SafetyFactor As Double
        Public Ductility As Double
        Public CheckWelds As Boolean
        Public CheckPlates As Boolean
        Public CheckBolts As Boolean
        Public CheckBearing As Boolean
        Public CheckShear As Boolean
        Public CheckTension As Boolean
        Public CheckCompression As Boolean
        Public WeldUtilization As Double
        Public PlateUtilization As Double
        Public BoltUtilization As Double
        Public BearingUtilization As Double
        Public ShearUtilization As Double
        Public TensionUtilization As Double
        Public CompressionUtilization As Double
        Public MomentUtilization As Double
        Public CombinedUtilization As Double
        Public StiffenerUtilization As Double
        Public FlangeUtilization As Double
        Public WebUtilization As Double
        Public BeamUtilization As Double
        Public ColumnUtilization As Double
        Public PanelZoneUtilization As Double
        Public EndPlateUtilization As Double
        Public GussetUtilization As Double

        ''' <summary>
        ''' Field initializers run before this empty body, so a new instance already has empty Welds
        ''' and Stiffeners lists, a new MainPlate and PlateMaterial, and the BinaryResources
        ''' defaults. SetDefault is a separate call.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Returns the list element itself, not a copy, so changes to the result change the plate
        ''' inside Stiffeners. An index past the end throws ArgumentOutOfRangeException from the
        ''' list indexer.
        ''' </summary>
        Public Function Stiffener() As StiffenerPlate
            Return Stiffeners(BinaryResources.GetInt(1))
        End Function

        ''' <summary>
        ''' Sets Use on the first weld whose SideIndex matches. When no weld has that side, the call
        ''' does nothing and reports nothing, so it only affects welds already in Welds.
        ''' </summary>
        Public Sub SetUseWelds(ByRef SideIndex As Integer, ByRef Use As Boolean)

            Dim APP As Weld = ReturnMatchingWeld(SideIndex)
            If APP Is Nothing Then
                'DO NOTHING
            Else
                APP.Use = Use
            End If


        End Sub

        ''' <summary>
        ''' Returns False both when no weld has the side and when the weld exists with Use off, so
        ''' callers cannot tell the two cases apart from this result.
        ''' </summary>
        Public Function UseWelds(ByRef SizeType As Integer) As Boolean

            Dim APP As Weld = ReturnMatchingWeld(SizeType)
            If APP Is Nothing Then
                Return False
            Else
                Return APP.Use
            End If

        End Function

        ''' <summary>
        ''' The result depends only on whether a weld with that side exists: one BinaryResources
        ''' integer for a missing side, another for a present one. The weld's Use flag is not
        ''' consulted.
        ''' </summary>
        Public Function UseWeldsInteger(ByRef SizeType As Integer) As Integer

            Dim APP As Weld = ReturnMatchingWeld(SizeType)
            If APP Is Nothing Then
                Return BinaryResources.GetInt(1)
            Else
                Return BinaryResources.GetInt(0)
            End If

        End Function

        ''' <summary>
        ''' Linear search in list order that returns the first weld with the given side, or Nothing
        ''' for an empty list or no match. The three weld methods above all go through it.
        ''' </summary>
        Public Function ReturnMatchingWeld(ByRef SideIndex As Integer) As Weld

            For Each APP In Welds
                If APP.SideIndex = SideIndex Then
                    Return APP
                End If
            Next

            Return Nothing

        End Function


        ''' <summary>
        ''' Resets the design options in order: scalar options first, then the weld list is rebuilt,
        ''' then chosen sides get their Use flag, then the stiffener list is replaced by one default
        ''' plate and PlateMaterial is refilled. Fields not assigned here, such as Tension, Moment,
        ''' Beam and the utilization fields, keep whatever values they had.
        ''' </summary>
        Public Sub SetDefault()

            SectionIndex = BinaryResources.GetInt(0)


            HasWebStiffener = CBool(BinaryResources.GetInt(1))
            HasFlangeStiffener = CBool(BinaryResources.GetInt(1))
            PlateGap = BinaryResources.GetDouble(8)
            PlateOffset = BinaryResources.GetDouble(8)
            PlateEdgeMode = BinaryResources.GetInt(3)
            SpanLength = BinaryResources.GetDouble(95)
            WeldDesignation = BinaryResources.GetInt(1)

            ThroatThickness = BinaryResources.GetDouble(491)

            ' Clearing first keeps repeated calls from accumulating welds. The SetUseWelds calls
            ' below depend on this list being rebuilt before they run.
            Welds.Clear()

            ' Do ... Loop Until tests at the bottom, so at least one weld is added even when the
            ' starting index already exceeds the bound. Each pass adds the same BinaryResources
            ' step to the index, and that step must be positive for the loop to end. Each weld's
            ' SideIndex is the index plus that step, which equals the index the next pass starts
            ' from.
            Dim index As Integer = BinaryResources.GetInt(1)
            Do
                Dim APP As New Weld
                APP.SideIndex = index + BinaryResources.GetInt(0)
                APP.Throat = BinaryResources.GetDouble(491)
                APP.Use = CBool(BinaryResources.GetInt(1))
                APP.L = BinaryResources.GetDouble(9)
                APP.LengthMode = BinaryResources.GetInt(0)
                Welds.Add(APP)
                index += BinaryResources.GetInt(0)
            Loop Until index > BinaryResources.GetInt(0)

            ' These calls come after the loop because SetUseWelds only finds welds already in the
            ' list; a side the loop did not create is skipped silently.
            DefaultWeldIndex = BinaryResources.GetInt(0)
            SetUseWelds(BinaryResources.GetInt(0), CBool(BinaryResources.GetInt(0)))
            SetUseWelds(BinaryResources.GetInt(15), CBool(BinaryResources.GetInt(0)))
            SetUseWelds(BinaryResources.GetInt(18), CBool(BinaryResources.GetInt(0)))

            Comment = TextDecoder.Decode("", 63324)
            ' The stiffener list is cleared and refilled with exactly one plate, the one built
            ' just below.
            Stiffeners.Clear()
            Dim APPSE As New StiffenerPlate

            ProfileIndex = BinaryResources.GetInt(0)
            Nplates = BinaryResources.GetInt(3)
            ' The default plate has equal Width and Height. Its Weld comes from the same
            ' BinaryResources value as ThroatThickness and each default weld's Throat.
            APPSE.Width = BinaryResources.GetDouble(92)
            APPSE.Height = BinaryResources.GetDouble(92)
            APPSE.T = BinaryResources.GetDouble(9)
            APPSE.Weld = BinaryResources.GetDouble(491)

            Stiffeners.Add(APPSE)

            UseStiffeners = CBool(BinaryResources.GetInt(1))
            IsSlotted = CBool(BinaryResources.GetInt(0))
            IsPreloaded = CBool(BinaryResources.GetInt(1))
            EdgeIndex = BinaryResources.GetInt(0)
            Tolerance = BinaryResources.GetDouble(952)
            IsRigid = CBool(BinaryResources.GetInt(1))

            ' The resource values used for the default Fy and Fu also form the Fu-to-Fy ratio that
            ' PerformCalculationsForStage applies to a bearing plate's Fy.
            PlateMaterial.W = BinaryResources.GetDouble(306)
            PlateMaterial.B = BinaryResources.GetDouble(306)
            PlateMaterial.T = BinaryResources.GetDouble(17)
            PlateMaterial.WeldLength = BinaryResources.GetDouble(234)
            PlateMaterial.Fy = BinaryResources.GetDouble(325)
            PlateMaterial.Fu = BinaryResources.GetDouble(661)
            PlateMaterial.Weld = BinaryResources.GetDouble(491)
            PlateMaterial.SectionType = BinaryResources.GetInt(3)
            PlateMaterial.ConnectionMode = BinaryResources.GetInt(0)

        End Sub
        ''' <summary>
        ''' Converts the instance in place by multiplying, so each call applies the factors again;
        ''' call it once per change of units. Stiffeners, welds and PlateMaterial receive DoRound,
        ''' but the scalar fields converted here are not rounded. Fields not listed, such as
        ''' Tension, PlateGap, PlateOffset and Tolerance, stay as they were.
        ''' </summary>
        Public Overloads Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByVal DoRound As Boolean)

            For Each apl In Stiffeners
                apl.ModifyUnits(U, DoRound)
            Next
            For Each App In Welds
                App.ModifyUnits(U, DoRound)
            Next

            SpanLength *= U.L
            Vy *= U.PoissonRatio
            Compression *= U.PoissonRatio
            Moment *= U.Moment
            PlateThickness *= U.D

            ThroatThickness *= U.D

            PlateMaterial.ModifyUnits(U, DoRound)
        End Sub

    End Class

    ''' <summary>
    ''' Weld describes one weld run: its kind, whether it is used, the side it belongs to, a path of
    ''' points, and the L and Throat values. SideIndex is the key by which ConnectionInput finds a
    ''' weld. Clone and CloneList give deep copies that the stage methods hand to the designer, and
    ''' WriteList and ReadList store a whole list under one XML element.
    ''' </summary>
    Public Class Weld

        ''' <summary>
        ''' The strut stage loop compares Type with 0 and copies the computed weld length into L
        ''' only for a single strut weld of that type.
        ''' </summary>
        Public Type As Integer
        Public Const TypeFillet As Integer = 0
        Public Const TypeButt As Integer = 1

        Public Use As Boolean
        Public SideIndex As Integer
        Public Path As New List(Of SlabReinforcement.SlabPoint)
        ''' <summary>
        ''' A new Weld takes LengthMode from BinaryResources, not from either LengthMode constant by
        ''' name; SetDefault later sets it from another BinaryResources value.
        ''' </summary>
        Public LengthMode As Integer = BinaryResources.GetInt(1)
        Public Const LengthModeAuto As Integer = 0
        Public Const LengthModeManual As Integer = 1
        Public L As Double
        Public Throat As Double
        Public Const LocationNone As Integer = 0
        Public Const LocationFlangeTop As Integer = 1
        Public Const LocationFlangeBottom As Integer = 2
        Public Const LocationWebLeft As Integer = 3
        Public Const LocationWebRight As Integer = 4
        Public Const LocationToe As Integer = 5
        Public Const LocationHeel As Integer = 6
        Public Const LocationCenter As Integer = 7
        Public Const LocationCorner As Integer = 8
        Public Const LocationEdgeA As Integer = 9
        Public Const LocationEdgeB As Integer = 10
        Public Const LocationEndA As Integer = 11
        Public Const LocationEndB As Integer = 12
        ''' <summary>
        ''' Maps a location number to a display label with a Select Case. Any number outside the
        ''' listed constants falls through and returns Nothing, which callers must handle before
        ''' using the text.
        ''' </summary>
        Public Shared Function LocationDescription(ByRef Index As Integer) As String
            Select Case Index
                Case LocationFlangeTop : Return "Bottom Flange"
                Case LocationNone : Return "Top Flange"
                Case LocationFlangeBottom : Return "Web - Right"
                Case LocationWebLeft : Return "Web - Left"
                Case LocationWebRight : Return "Top-Right"
                Case LocationToe : Return "Bottom-Right"
                Case LocationHeel : Return "Bottom-Left"
                Case LocationCenter : Return "Top-Left"
                Case LocationCorner : Return "Embendded Plate, Left (T)"
                Case LocationEdgeA : Return "Embendded Plate, Right"
                Case LocationEdgeB : Return "Girder - Left"
                Case LocationEndA : Return "Girder, Double - Right"
                Case LocationEndB : Return "Girder, Double - Right"

            End Select
            Return Nothing
        End Function



        ''' <summary>
        ''' L and Throat are multiplied by u.D. With DoRound, L is rounded to u.i decimals and
        ''' Throat to u.i plus a BinaryResources offset; Math.Round throws
        ''' ArgumentOutOfRangeException if the digit count falls outside 0 to 15. The path points
        ''' are converted with the same DoRound flag, whereas StiffenerPlate.ModifyUnits always
        ''' rounds its points.
        ''' </summary>
        Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion, ByVal DoRound As Boolean)
            L *= u.D
            Throat *= u.D
            If DoRound Then
                L = Math.Round(L, u.i)
                Throat = Math.Round(Throat, u.i + BinaryResources.GetInt(3))
            End If
            SlabReinforcement.SlabPoint.ModifyUnitsList(Path, u, DoRound)
        End Sub

        Sub New()

        End Sub


        ''' <summary>
        ''' Opens one wrapper element, writes each weld in list order through WriteToXML, then
        ''' closes the wrapper; an empty list produces an empty wrapper. The running counter starts
        ''' at 0, grows by a BinaryResources step before each write, and reaches the String ID
        ''' parameter by implicit conversion.
        ''' </summary>
        Public Shared Sub WriteList(ByRef writer As Xml.XmlWriter, ByRef list As List(Of Weld), ByRef elementName As String, Optional ByRef id As String = "")

            writer.WriteStartElement(elementName)

            Dim i As Integer
            For Each APP As Weld In list
                i += BinaryResources.GetInt(0)
                APP.WriteToXML(writer, i)
            Next
            writer.WriteEndElement()

        End Sub
        ''' <summary>
        ''' The target list is cleared first, so it ends up holding only what these nodes describe.
        ''' Child nodes whose local name differs from the weld element name are skipped, and node
        ''' order is kept.
        ''' </summary>
        Public Shared Sub ReadList(ByRef nodes As Xml.XmlNodeList, ByRef list As List(Of Weld))

            list.Clear()

            For Each xlchild As Xml.XmlNode In nodes

                Dim s As String = xlchild.LocalName
                If s = TextDecoder.Decode("", 60287) Then
                    Dim APP As New Weld
                    APP.ReadFromXML(xlchild.ChildNodes)
                    list.Add(APP)
                End If

            Next

        End Sub


        ''' <summary>
        ''' WriteElementString takes strings, so Type, Use, SideIndex, LengthMode, L and Throat are
        ''' converted implicitly, and ReadFromXML converts the text back the same way. The points go
        ''' through XmlStore.WriteNode3DListToXML.
        ''' </summary>
        Public Overloads Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)

            w.WriteStartElement(TextDecoder.Decode("", 60277))

            w.WriteElementString(TextDecoder.Decode("", 63648), Type)
            w.WriteElementString(TextDecoder.Decode("", 63713), Use)
            w.WriteElementString(TextDecoder.Decode("", 60332), SideIndex)
            XmlStore.WriteNode3DListToXML(w, Path, TextDecoder.Decode("", 63246), TextDecoder.Decode("", 63064))
            w.WriteElementString(TextDecoder.Decode("", 63397), LengthMode)
            w.WriteElementString(TextDecoder.Decode("", 59319), L)
            w.WriteElementString(TextDecoder.Decode("", 59495), Throat)
            w.WriteEndElement()


        End Sub
        ''' <summary>
        ''' Path is cleared before reading so it is not appended to. Scalar fields are not reset, so
        ''' an element missing from the XML leaves that field at its current value, which for a new
        ''' Weld is its initial value. Unknown child elements are ignored, and text that cannot be
        ''' converted to the field's type throws InvalidCastException.
        ''' </summary>
        Public Overloads Sub ReadFromXML(ByRef xl As Xml.XmlNodeList)

            Path.Clear()

            For Each xlchild As Xml.XmlNode In xl
                Select Case xlchild.LocalName
                    Case TextDecoder.Decode("", 62950) : Type = xlchild.InnerText
                    Case TextDecoder.Decode("", 60965) : Use = xlchild.InnerText
                    Case TextDecoder.Decode("", 61540) : SideIndex = xlchild.InnerText
                    Case TextDecoder.Decode("", 58949) : XmlStore.ReadNode3DListFromXML(xlchild, Path)
                    Case TextDecoder.Decode("", 63722) : LengthMode = xlchild.InnerText
                    Case TextDecoder.Decode("", 63424) : L = xlchild.InnerText
                    Case TextDecoder.Decode("", 62047) : Throat = xlchild.InnerText

                End Select

            Next

        End Sub

        ''' <summary>
        ''' Deep copy: scalars are copied and every Path point is cloned, so editing the copy's path
        ''' does not move the original's points.
        ''' </summary>
        Public Function Clone() As Weld
            Dim App As New Weld
            App.Type = Type
            App.Use = Use
            App.SideIndex = SideIndex
            App.LengthMode = LengthMode
            App.L = L
            App.Throat = Throat

            For Each APN In Path
                App.Path.Add(APN.Clone)
            Next
            Return App

        End Function

        ''' <summary>
        ''' Returns a new list with a deep clone of each weld in the same order. An empty source
        ''' gives an empty list, and a source of Nothing throws NullReferenceException in the For
        ''' Each.
        ''' </summary>
        Public Shared Function CloneList(ByRef source As List(Of Weld)) As List(Of Weld)


            Dim result As New List(Of Weld)

            For Each APP In source
                result.Add(APP.Clone)
            Next

            Return result

        End Function

    End Class

    ''' <summary>
    ''' StiffenerPlate holds one stiffener plate: its size, T, Weld, Ast, two end points N1 and N2,
    ''' THETA, LocationType, and an outline Path that SetPath builds from the end points. Clone
    ''' copies all of it deeply, ModifyUnits converts it, and the XML methods store it.
    ''' </summary>
    Public Class StiffenerPlate

        Public Name As String
        Public Width As Double
        Public Height As Double
        Public T As Double
        Public Weld As Double
        Public Ast As Double
        Public N1 As New SlabReinforcement.SlabPoint
        Public N2 As New SlabReinforcement.SlabPoint
        Public THETA As Double
        Public LocationType As Integer
        Public Const LocationPrimary As Integer = 0
        Public Const LocationSecondary As Integer = 1

        Public Path As New List(Of SlabReinforcement.SlabPoint)
        Sub New()
        End Sub

        ''' <summary>
        ''' Returns a new list of deep clones in source order; an empty source gives an empty list.
        ''' </summary>
        Public Shared Function CloneList(ByRef source As List(Of StiffenerPlate)) As List(Of StiffenerPlate)

            Dim result As New List(Of StiffenerPlate)
            For Each APP In source
                result.Add(APP.Clone)
            Next
            Return result

        End Function
        ''' <summary>
        ''' N1, N2 and each Path point are cloned rather than shared, so the copy can be changed or
        ''' unit-converted without affecting the source plate.
        ''' </summary>
        Public Function Clone() As StiffenerPlate
            Dim App As New StiffenerPlate
            App.Name = Name
            App.Width = Width
            App.Height = Height
            App.T = T
            App.Weld = Weld
            App.Ast = Ast
            App.N1 = N1.Clone
            App.N2 = N2.Clone
            App.THETA = THETA
            App.LocationType = LocationType
            For Each APN In Path
                App.Path.Add(APN.Clone)
            Next
            Return App
        End Function
        ''' <summary>
        ''' Width, Height, T and Weld scale by U.D and Ast by U.CrossSectionArea. These scalars are
        ''' never rounded here, while N1, N2 and every Path point are converted with rounding on
        ''' regardless of DoRound.
        ''' </summary>
        Public Overloads Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByVal DoRound As Boolean)
            Width *= U.D
            Height *= U.D
            T *= U.D
            Weld *= U.D
            Ast *= U.CrossSectionArea
            N1.ModifyUnits(U, True)
            N2.ModifyUnits(U, True)
            For Each APP In Path
                APP.ModifyUnits(U, True)
            Next

        End Sub

        ''' <summary>
        ''' Builds a four-point outline along the line from N1 to N2. It starts at a copy of N1
        ''' shifted in Y by T times a BinaryResources factor times uf.Span, runs along +X for the
        ''' plan distance l between the end points, drops in Y by T times uf.Span, and returns to
        ''' the starting X; all four points keep N1's Z. The outline is then rotated about N1's plan
        ''' position by the angle FindAnglefromX gives for N1 to N2. Path is cleared first, so a
        ''' repeat call replaces the outline.
        ''' </summary>
        Public Sub SetPath(ByRef uf As ProjectInfoHelper.ProjectInfo2)


            Path.Clear()

            Dim App As New SlabReinforcement.SlabPoint
            Dim l As Double = GeometryHelpers.Node_DistancePlan(N1, N2)
            App = N1.Clone


            App.Y += T * BinaryResources.GetDouble(17) * uf.Span


            ' Before rotation, with the shifted start at (0, y0) and l = 5: NT is (5, y0), NL is
            ' (5, y0 − T·uf.Span) and NR is (0, y0 − T·uf.Span).
            Dim NT As New SlabReinforcement.SlabPoint
            NT.X = App.X + l
            NT.Y = App.Y
            NT.Z = App.Z

            Dim NL As New SlabReinforcement.SlabPoint
            NL.X = NT.X
            NL.Y = NT.Y - T * uf.Span
            NL.Z = NT.Z

            Dim NR As New SlabReinforcement.SlabPoint
            NR.X = App.X
            NR.Y = NL.Y
            NR.Z = NL.Z


            Path.Add(App)
            Path.Add(NT)
            Path.Add(NL)
            Path.Add(NR)

            Dim ang0 As Double = GeometryHelpers.FindAnglefromX(N1, N2)
            GeometryHelpers.Rotate_CoordinatesMult(Path, N1.X, N1.Y, ang0)

        End Sub

        ''' <summary>
        ''' Same layout as Weld.WriteList, plus an attribute on the wrapper holding id.
        ''' </summary>
        Public Shared Sub WriteList(ByRef writer As Xml.XmlWriter, ByRef list As List(Of StiffenerPlate), ByRef elementName As String, Optional ByRef id As String = "")


            writer.WriteStartElement(elementName)
            writer.WriteAttributeString(TextDecoder.Decode("", 59637), id)

            Dim i As Integer
            For Each APP As StiffenerPlate In list
                i += BinaryResources.GetInt(0)
                APP.WriteToXML(writer, i)
            Next
            writer.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Clears the target list, then adds a new plate for each child node carrying the stiffener
        ''' element name, in node order; other nodes are ignored.
        ''' </summary>
        Public Shared Sub ReadList(ByRef nodes As Xml.XmlNodeList, ByRef list As List(Of StiffenerPlate))

            list.Clear()

            For Each xlchild As Xml.XmlNode In nodes

                Dim s As String = xlchild.LocalName
                If s = TextDecoder.Decode("", 63482) Then
                    Dim APP As New StiffenerPlate
                    APP.ReadXML(xlchild.ChildNodes)
                    list.Add(APP)
                End If

            Next

        End Sub

        ''' <summary>
        ''' Numbers are converted to text implicitly; N1, N2 and Path are written through XmlStore
        ''' helpers under their own element names.
        ''' </summary>
        Public Overloads Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)

            w.WriteStartElement(TextDecoder.Decode("", 63716))

            w.WriteElementString(TextDecoder.Decode("", 58972), Name)
            w.WriteElementString(TextDecoder.Decode("", 58781), Width)
            w.WriteElementString(TextDecoder.Decode("", 58382), Height)
            w.WriteElementString(TextDecoder.Decode("", 63330), T)
            w.WriteElementString(TextDecoder.Decode("", 60148), Weld)
            w.WriteElementString(TextDecoder.Decode("", 60433), Ast)
            XmlStore.WriteNode3D(w, N1, TextDecoder.Decode("", 59674), TextDecoder.Decode("", 63162))
            XmlStore.WriteNode3D(w, N2, TextDecoder.Decode("", 59399), TextDecoder.Decode("", 59150))
            w.WriteElementString(TextDecoder.Decode("", 63111), THETA)
            w.WriteElementString(TextDecoder.Decode("", 59686), LocationType)
            XmlStore.WriteNode3DListToXML(w, Path, TextDecoder.Decode("", 59858), TextDecoder.Decode("", 57589))
            w.WriteEndElement()


        End Sub

        ''' <summary>
        ''' Each matching child sets one field; missing elements leave fields unchanged and unknown
        ''' ones are ignored. Path is not cleared before the read; ReadList always passes a newly
        ''' created plate, whose Path starts empty.
        ''' </summary>
        Public Overloads Sub ReadXML(ByRef nodes As Xml.XmlNodeList)


            For Each xlchild As Xml.XmlNode In nodes
                Select Case xlchild.LocalName

                    Case TextDecoder.Decode("", 62714) : Name = xlchild.InnerText
                    Case TextDecoder.Decode("", 59023) : Width = xlchild.InnerText
                    Case TextDecoder.Decode("", 63015) : Height = xlchild.InnerText
                    Case TextDecoder.Decode("", 60701) : T = xlchild.InnerText
                    Case TextDecoder.Decode("", 61719) : Weld = xlchild.InnerText
                    Case TextDecoder.Decode("", 60376) : Ast = xlchild.InnerText
                    Case TextDecoder.Decode("", 62007) : XmlStore.ReadNode3DFromXML(xlchild, N1)
                    Case TextDecoder.Decode("", 57904) : XmlStore.ReadNode3DFromXML(xlchild, N2)
                    Case TextDecoder.Decode("", 60024) : THETA = xlchild.InnerText
                    Case TextDecoder.Decode("", 58103) : LocationType = xlchild.InnerText
                    Case TextDecoder.Decode("", 58231) : XmlStore.ReadNode3DListFromXML(xlchild, Path)

                End Select

            Next

        End Sub

    End Class

    ''' <summary>
    ''' StageSummary holds one stage's stiffener summary: the OK and WeldsOK flags, minimum and
    ''' maximum W, H and T values, Hstiff, Tstiff and Twelds, weld capacities, forces, Ast values,
    ''' stiffener stresses and three stress checks. It is plain storage that ModifyUnits converts
    ''' and WriteToXML and readxml store as XML.
    ''' </summary>
    Public Class StageSummary

        Public Name As String

        Public OK As Boolean
        Public WeldsOK As Boolean

        Public Wmin As Double
        Public Wmax As Double
        Public Hmin As Double
        Public Hmax As Double
        Public Hstiff As Double
        Public Tstiff As Double

        Public Twelds As Double
        Public Tmin As Double
        Public WeldCapacity As Double
        Public WeldCapacityMin As Double

        Public ForceTprovided As Double
        Public ForceCprovided As Double

        Public AstMin As Double
        Public AstProvided As Double

        Public StiffenerStress As Double
        Public StiffenerStressMax As Double

        Public StressCheckPlates As Double
        Public StressCheck As Double
        Public StressCheckWelds As Double

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Wmin, Wmax, Hmin, Hmax, Tmin, Hstiff, Tstiff and Twelds scale by U.D; the weld
        ''' capacities by U.PoissonRatio; AstMin and AstProvided by U.CrossSectionArea; and the
        ''' stiffener stresses by U.DensityFactor. The flags, the provided forces and the three
        ''' StressCheck values are not converted. With DoRound, each group is rounded to its own
        ''' digit count: U.i, U.rF, U.m and U.n.
        ''' </summary>
        Public Overloads Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByVal DoRound As Boolean)

            Wmin *= U.D
            Wmax *= U.D
            Hmin *= U.D
            Hmax *= U.D
            Tmin *= U.D

            WeldCapacity *= U.PoissonRatio
            WeldCapacityMin *= U.PoissonRatio

            AstMin *= U.CrossSectionArea
            AstProvided *= U.CrossSectionArea

            StiffenerStress *= U.DensityFactor
            StiffenerStressMax *= U.DensityFactor
            Hstiff *= U.D
            Tstiff *= U.D

            Twelds *= U.D


            If DoRound = True Then

                Wmin = Math.Round(Wmin, U.i)
                Wmax = Math.Round(Wmax, U.i)
                Hmin = Math.Round(Hmin, U.i)
                Hmax = Math.Round(Hmax, U.i)
                Tmin = Math.Round(Tmin, U.i)


                Hstiff = Math.Round(Hstiff, U.i)
                Tstiff = Math.Round(Tstiff, U.i)

                Twelds = Math.Round(Twelds, U.i)

                WeldCapacity = Math.Round(WeldCapacity, U.rF)
                WeldCapacityMin = Math.Round(WeldCapacityMin, U.rF)
                AstMin = Math.Round(AstMin, U.m)
                AstProvided = Math.Round(AstProvided, U.m)

                StiffenerStress = Math.Round(StiffenerStress, U.n)
                StiffenerStressMax = Math.Round(StiffenerStressMax, U.n)

            End If


        End Sub

        ''' <summary>
        ''' Writes an element named GENNAME with an ID attribute, then one child per field in
        ''' declaration order. Values become text implicitly, and Booleans become True or False,
        ''' which readxml converts back.
        ''' </summary>
        Public Overloads Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "SteelStiffenerStageResults")

            w.WriteStartElement(GENNAME)

            w.WriteAttributeString(TextDecoder.Decode("", 59404), ID)
            w.WriteElementString(TextDecoder.Decode("", 59642), Name)
            w.WriteElementString(TextDecoder.Decode("", 63263), OK)
            w.WriteElementString(TextDecoder.Decode("", 62906), WeldsOK)
            w.WriteElementString(TextDecoder.Decode("", 58679), Wmin)
            w.WriteElementString(TextDecoder.Decode("", 57547), Wmax)
            w.WriteElementString(TextDecoder.Decode("", 63132), Hmin)
            w.WriteElementString(TextDecoder.Decode("", 62739), Hmax)
            w.WriteElementString(TextDecoder.Decode("", 59044), Hstiff)
            w.WriteElementString(TextDecoder.Decode("", 61389), Tstiff)
            w.WriteElementString(TextDecoder.Decode("", 60559), Twelds)
            w.WriteElementString(TextDecoder.Decode("", 61254), Tmin)
            w.WriteElementString(TextDecoder.Decode("", 57417), WeldCapacity)
            w.WriteElementString(TextDecoder.Decode("", 60562), WeldCapacityMin)
            w.WriteElementString(TextDecoder.Decode("", 63232), ForceTprovided)
            w.WriteElementString(TextDecoder.Decode("", 62789), ForceCprovided)
            w.WriteElementString(TextDecoder.Decode("", 60788), AstMin)
            w.WriteElementString(TextDecoder.Decode("", 60678), AstProvided)
            w.WriteElementString(TextDecoder.Decode("", 63017), StiffenerStress)
            w.WriteElementString(TextDecoder.Decode("", 62254), StiffenerStressMax)
            w.WriteElementString(TextDecoder.Decode("", 57781), StressCheckPlates)
            w.WriteElementString(TextDecoder.Decode("", 61455), StressCheck)
            w.WriteElementString(TextDecoder.Decode("", 60271), StressCheckWelds)

            w.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Fields whose element is missing keep their current values, and unknown elements are
        ''' ignored. Conversion from InnerText is implicit and throws InvalidCastException on text
        ''' that does not fit the field.
        ''' </summary>
        Public Overloads Sub readxml(ByRef nodes As Xml.XmlNodeList)

            For Each xlchild As Xml.XmlNode In nodes
                Select Case xlchild.LocalName

                    Case TextDecoder.Decode("", 63646) : Name = xlchild.InnerText


                    Case TextDecoder.Decode("", 60608) : OK = xlchild.InnerText
                    Case TextDecoder.Decode("", 60211) : WeldsOK = xlchild.InnerText
                    Case TextDecoder.Decode("", 59914) : Wmin = xlchild.InnerText
                    Case TextDecoder.Decode("", 61848) : Wmax = xlchild.InnerText
                    Case TextDecoder.Decode("", 58878) : Hmin = xlchild.InnerText
                    Case TextDecoder.Decode("", 62910) : Hmax = xlchild.InnerText
                    Case TextDecoder.Decode("", 59410) : Hstiff = xlchild.InnerText
                    Case TextDecoder.Decode("", 58122) : Tstiff = xlchild.InnerText
                    Case TextDecoder.Decode("", 60538) : Twelds = xlchild.InnerText
                    Case TextDecoder.Decode("", 62096) : Tmin = xlchild.InnerText
                    Case TextDecoder.Decode("", 59147) : WeldCapacity = xlchild.InnerText
                    Case TextDecoder.Decode("", 63696) : WeldCapacityMin = xlchild.InnerText
                    Case TextDecoder.Decode("", 60168) : ForceTprovided = xlchild.InnerText
                    Case TextDecoder.Decode("", 62429) : ForceCprovided = xlchild.InnerText
                    Case TextDecoder.Decode("", 63181) : AstMin = xlchild.InnerText
                    Case TextDecoder.Decode("", 58204) : AstProvided = xlchild.InnerText
                    Case TextDecoder.Decode("", 58408) : StiffenerStress = xlchild.InnerText
                    Case TextDecoder.Decode("", 60548) : StiffenerStressMax = xlchild.InnerText
                    Case TextDecoder.Decode("", 59031) : StressCheckPlates = xlchild.InnerText
                    Case TextDecoder.Decode("", 58274) : StressCheck = xlchild.InnerText
                    Case TextDecoder.Decode("", 63351) : StressCheckWelds = xlchild.InnerText


                End Select

            Next

        End Sub

    End Class

End Module
