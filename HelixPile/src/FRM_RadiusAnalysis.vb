''' <summary>
''' Modal dialog that turns a copied alignment into a filleted one. The constructor copies the input
''' into SourceAlignment and then blocks in ShowDialog. While the form is open, the text boxes keep
''' Radius current through CalculateRadius and the TextChanged handlers, and the OK button runs
''' CalculateAllAngles to fill ResultAlignment. ResultAlignment, Pressed_Ok and CalculationString
''' are the fields a caller reads once the constructor returns, because ShowDialog only returns when
''' the form closes.
''' </summary>
Public Class FRM_RadiusAnalysis
    ''' <summary>
    ''' Becomes True only in BTNOk_Click. Cancel and closing the window leave it False, so a caller
    ''' can tell whether ResultAlignment came from an OK click.
    ''' </summary>
    Public Pressed_Ok As Boolean = False
    ''' <summary>
    ''' Squared in calculateThetaMax's numerator. With the defaults 316, 1642 and 88 the ratio is
    ''' 99856 / 144496 ≈ 0.691, giving Thetamax ≈ 0.605 rad.
    ''' </summary>
    Public TrainVelocity As Double = 316.0#
    ''' <summary>
    ''' Written by CalculateRadius with the same value it puts into RadiusTextBox: Radius / 448 when
    ''' UnitSystem is 1, and Radius unchanged when it is 2.
    ''' </summary>
    Public MinimumCurveRadius As Double = 88.0#
    ''' <summary>
    ''' Divisor in both calculateThetaMax and CalculateRadius, so raising it lowers every computed
    ''' radius and angle ratio in proportion.
    ''' </summary>
    Public GravitationalPull As Double = 1642.0#
    ''' <summary>
    ''' Written only by calculateThetaMax, from TrainVelocity, GravitationalPull and Radius.
    ''' </summary>
    Public Thetamax As Double = 0.0#
    ''' <summary>
    ''' Mirrors UserDefinedCheckBox. It is False while the box is checked and the speed and radius
    ''' boxes are editable, and True otherwise.
    ''' </summary>
    Public Automatic As Boolean = True
    ''' <summary>
    ''' Fillet radius read by CalculateAllAngles, which doubles it to get the equal sides of the
    ''' triangle that sizes each fillet. It is overwritten from three places: CalculateRadius, the
    ''' RadiusTextBox TextChanged handler and BTNOk_Click. Whichever of these runs last decides the
    ''' value used.
    ''' </summary>
    Public Radius As Double = 88.0#
    ''' <summary>
    ''' Alignment passed to the constructor, as returned by its Clone. Every run of
    ''' CalculateAllAngles reads this and rebuilds ResultAlignment from it, so clicking OK again
    ''' starts from the same source points.
    ''' </summary>
    Friend SourceAlignment As AlignmentModule.Alignment
    ''' <summary>
    ''' Output of CalculateAllAngles, rebuilt from scratch on every run: emptied, seeded with the
    ''' first source point, then filled point by point.
    ''' </summary>
    Friend ResultAlignment As New AlignmentModule.Alignment
    ''' <summary>
    ''' Set by getGauge. For UnitSystem 2 it holds the gauge text box value divided by 1000 (1435
    ''' becomes 1.435); for UnitSystem 1 it holds the same number as the box.
    ''' </summary>
    Public Gauge As Double = 1.435
    ''' <summary>
    ''' Message for the error box and for a caller. CalculateAllAngles replaces it with a header at
    ''' the start of each run, and with a failure text whenever a fillet does not fit between its
    ''' neighbours.
    ''' </summary>
    Public CalculationString As String = "Calculation not completed"

    ''' <summary>
    ''' Checked at the end of CalculateAllAngles to decide whether CalculationString is shown in a
    ''' Yes/No box, and by BTNOk_Click to decide whether the form closes. BTNOk_Click clears it
    ''' after every click, so each attempt is judged on its own run.
    ''' </summary>
    Public calculationfailed As Boolean = False

    ''' <summary>
    ''' Designer constructor: it neither sets SourceAlignment nor shows the form. CalculateAllAngles
    ''' reads SourceAlignment.Points, so the OK path needs the other constructor to have run.
    ''' </summary>
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

    End Sub


    ''' <summary>
    ''' Prepares the dialog for one alignment and then shows it modally, so this constructor returns
    ''' only after the user closes the form. Unit defaults are applied first, then the combo boxes
    ''' are set, and each selection change recomputes Radius through its handler before the form
    ''' appears.
    ''' </summary>
    Friend Sub New(ByRef _3dpolyline As AlignmentModule.Alignment)

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

        Select Case CountryLookup.Project3D.GeneralInfo.UnitSystem
            Case 1
                GenerateEnglishSystem()
            Case 2

            Case Else

        End Select

        ' Stored before ShowDialog because BTNOk_Click, which can only run while the dialog is
        ' open, reads SourceAlignment.
        SourceAlignment = _3dpolyline.Clone(True)
        SecondaryTextBox.Text = _3dpolyline.TAG
        ' Changing the index from its initial value raises ShapeComboBox's SelectedIndexChanged.
        ' That handler writes a default speed, which in turn runs CalculateRadius through
        ' SpeedTextBox.TextChanged.
        ShapeComboBox.SelectedIndex = 0
        ' Index 1 makes getGauge fill GaugeTextBox with its first preset and recompute the radius.
        ' For UnitSystem 1 this replaces the gauge text GenerateEnglishSystem wrote a moment
        ' earlier.
        GaugeComboBox.SelectedIndex = 1
        ' Blocks until the form closes. Everything the caller needs afterwards is left in the
        ' public and Friend fields.
        Me.ShowDialog()
    End Sub


    ''' <summary>
    ''' OK handler: it takes the radius as typed, runs the fillet pass, and closes the form only
    ''' when calculationfailed is still False afterwards.
    ''' </summary>
    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles BTNOk.Click
        Pressed_Ok = 1
        ' CDbl throws for text it cannot convert, such as an empty box, before any calculation
        ' starts. The raw text is used here, not the filtered value the TextChanged handler
        ' stored.
        Radius = CDbl(RadiusTextBox.Text)
        CalculateAllAngles()
        ' The form closes unless calculationfailed is True after the run; answering Yes in
        ' CalculateAllAngles' error box clears it, so the form closes.
        If Not calculationfailed Then
            Me.Close()
        End If
        ' Reset after the check, so the next click is judged only on its own run.
        calculationfailed = False
    End Sub
    ''' <summary>
    ''' Closes without touching Pressed_Ok, which stays False.
    ''' </summary>
    Private Sub BTNCancel_Click(sender As Object, e As EventArgs) Handles BTNCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checking the box allows manual entry of speed and radius, and unchecking locks both boxes
    ''' again. The integers 0 and 1 are converted to False and True on assignment.
    ''' </summary>
    Private Sub CHKBOX_UserDefined_CheckedChanged(sender As Object, e As EventArgs) Handles UserDefinedCheckBox.CheckedChanged
        If UserDefinedCheckBox.Checked Then
            Automatic = 0
            SpeedTextBox.Enabled = 1
            RadiusTextBox.Enabled = 1
        Else
            Automatic = 1
            SpeedTextBox.Enabled = 0
            RadiusTextBox.Enabled = 0
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds Polyline's point list corner by corner. The first and last points are copied, and
    ''' each interior corner is copied, dropped, or replaced by the three points
    ''' calculate3pointsForUnstableAngle appends. Angles are measured against the last point already
    ''' emitted in NewPolyline, not against the corner's original predecessor, so one rounded corner
    ''' changes how the next one is judged. calculationsteps is only ever raised to True, so the
    ''' caller has to set it to False beforehand.
    ''' </summary>
    Friend Sub CalculateForInduvidualPoints(ByRef Polyline As AlignmentModule.Alignment, ByRef ThetaMax As Double, ByRef calculationsteps As Boolean, Optional ByVal TrainLoading As Double = 80.0#, Optional ByVal G As Double = 9.81)
        Dim NewPolyline As AlignmentModule.Alignment = Polyline.Clone(True)
        NewPolyline.Points.Clear()
        ' Seeding with the first point gives every loop step a last emitted point to measure
        ' against.
        NewPolyline.Points.Add(Polyline.Points(0))

        ' Arguments are positional: GSpeed 89, Load 3017, Gravity 1642, RTrack 663 and Rail 88. In
        ' CalcRadous, 89 × 86 / 804 ≈ 9.52, squared ≈ 90.63, and 90.63 × 3017 ≈ 273,425. Dividing
        ' by (663 + 88) × 1642 = 1,233,142 gives ≈ 0.2217 for UnitSystem 2, or ≈ 0.000495 after
        ' the further division by 448 for UnitSystem 1; any other unit system gets 88.
        Dim Radiusa As Double = CDbl(CalcRadous(89.0#, 3017.0#, 1642.0#, 663.0#, 88.0#))

        ' atan(v² / (g·r)) with the defaults 80 and 9.81. For Radiusa ≈ 0.2217 the ratio is about
        ' 6400 / 2.175 ≈ 2943, just under π/2 as an angle; for Radiusa 88 it is 6400 / 863.3 ≈
        ' 7.41, about 1.437 rad.
        Dim CurveThetaMax As Double = Math.Atan((TrainLoading ^ 2) / (G * Radiusa))
        Dim calculationstartedDetected As Boolean = False
        Dim Counter As Integer = 0
        ' Counter is incremented at the top of the loop, so it visits indexes 1 to Count − 2, the
        ' interior points. With two points or fewer the loop body never runs.
        While Counter < (Polyline.Points.Count - 2)
            Counter += 1
            ' FindAngle_From3Points of the current source point, the last emitted point and the
            ' next source point, reduced by Mod 2π. VB's Mod keeps the sign of its left operand.
            Dim Angles As Double = GeometryHelpers.FindAngle_From3Points(Polyline.Points(Counter).Point, NewPolyline.Points(NewPolyline.Points.Count - 1).Point, Polyline.Points(Counter + 1).Point) Mod (Math.PI * 2)
            Dim AngleEstimate As Double = 0.0#
            ' An angle of exactly 0 or π leaves AngleEstimate at 0 and skips the Else branch
            ' entirely, so that corner is not copied into NewPolyline at all.
            If Angles = 0.0# Or Angles = Math.PI Then
                AngleEstimate = 0.0#
            Else
                ' Angles above π are measured the other way round: 4.0 rad becomes 2π − 4.0 ≈
                ' 2.283 rad.
                If Angles > Math.PI Then
                    AngleEstimate = (Math.PI * 2) - Angles
                Else
                    AngleEstimate = Angles

                End If

                ' The first test reads the shape of the second-to-last emitted point, which needs
                ' at least two emitted points. With only the seed point, the Else branch tests the
                ' last shape alone.
                If Not NewPolyline.Points.Count <= 1 Then
                    ' VB gives And higher precedence than Or, so the shape test reads: the last
                    ' emitted Shape is 0, or both of the last two emitted Shapes are 1.
                    If (AngleEstimate < 315.0# Or AngleEstimate > 325.0#) And (
                        (NewPolyline.Points(NewPolyline.Points.Count - 1).Shape = 0 Or NewPolyline.Points(NewPolyline.Points.Count - 1).Shape = 1 And NewPolyline.Points(NewPolyline.Points.Count - 2).Shape = 1)) Then
                        Dim result As Integer = 0

                        ' The current corner, the last emitted point and the next source point are
                        ' passed in that order. The callee appends its points straight onto
                        ' NewPolyline.
                        result = calculate3pointsForUnstableAngle(NewPolyline, Polyline.Points(Counter).Point, NewPolyline.Points(NewPolyline.Points.Count - 1).Point, Polyline.Points(Counter + 1).Point, Radiusa, CurveThetaMax, Angles, calculationstartedDetected, Counter, Polyline)
                        ' A positive result moves Counter to that index, and the increment at the
                        ' top of the loop then steps one past it.
                        If result > 0 Then Counter = result

                    Else

                        ' Corners that fail the shape test are copied unchanged.
                        NewPolyline.Points.Add(Polyline.Points(Counter))

                    End If
                Else
                    If NewPolyline.Points.Count > 0 Then
                        If (AngleEstimate < 315.0# Or AngleEstimate > 325.0#) And (NewPolyline.Points(NewPolyline.Points.Count - 1).Shape = 0) Then
                            Dim result As Integer = 0

                            result = calculate3pointsForUnstableAngle(NewPolyline, Polyline.Points(Counter).Point, NewPolyline.Points(NewPolyline.Points.Count - 1).Point, Polyline.Points(Counter + 1).Point, Radiusa, CurveThetaMax, Angles, calculationstartedDetected, Counter, Polyline)
                            If result > 0 Then Counter = result

                        Else

                            NewPolyline.Points.Add(Polyline.Points(Counter))

                        End If
                    End If

                End If
            End If


        End While

        ' The last source point is appended unconditionally, so the output ends where the input
        ' ends.
        NewPolyline.Points.Add(Polyline.Points(Polyline.Points.Count - 1))

        ' Assigning Points hands the rebuilt list to the caller's alignment; the alignment's other
        ' members are left as they were.
        Polyline.Points = NewPolyline.Points
        ' Only a True result is copied out, so an earlier True in the caller's flag survives a
        ' clean run.
        If calculationstartedDetected Then
            calculationsteps = calculationstartedDetected
        End If
    End Sub

    ''' <summary>
    ''' Replaces one corner with three points: a node toward Point2, the corner as moved by
    ''' getCenter2, and a node toward Point3. Both nodes sit a quarter of the shorter leg from the
    ''' corner. The diameter test against 2 × CurveRadius decides only whether CalculationInProcess
    ''' is raised; the same three points are appended either way, and both paths return -1.
    ''' </summary>
    Friend Function calculate3pointsForUnstableAngle(ByRef Polyline As AlignmentModule.Alignment, ByRef Point1 As SlabReinforcement.SlabPoint, ByRef Point2 As SlabReinforcement.SlabPoint, ByRef Point3 As SlabReinforcement.SlabPoint, ByRef CurveRadius As Double, ByRef ThetaMax As Double, ByRef UnstableAngle As Double, ByRef CalculationInProcess As Boolean, ByRef Counter As Integer, ByRef Polyline3d As AlignmentModule.Alignment)
        Dim a1 As New AlignmentModule.AlignmentPoint
        Dim Distance2Po = GeometryHelpers.Node_Distance(Point1, Point2)
        Dim Distance3Po = GeometryHelpers.Node_Distance(Point1, Point3)
        Dim CAngleRAD As Double = 0.0#
        Dim BAngleRAD As Double = 0.0#
        Dim AAngleRAD As Double = 0.0#

        Dim DistanceFractureNodesFromcentralNode As Double = 0.0#

        Dim VLength As Double = 0.0#

        Dim NewNode1 As New SlabReinforcement.SlabPoint
        Dim FirstNode As New SlabReinforcement.SlabPoint

        ' The shorter leg sets VLength: legs of 40 and 100 give 40 × 15 / 60 = 10, so both new
        ' nodes sit 10 from the corner.
        If Distance2Po < Distance3Po Then
            VLength = Distance2Po * 15 / 60
            DistanceFractureNodesFromcentralNode = Distance3Po * 15 / 60
            FirstNode = CreateNodeForSmoothing(Point1, Point3, VLength)
            NewNode1 = CreateNodeForSmoothing(Point1, Point2, VLength)
            ' getCenter2 reassigns Point1 through ByRef, so from here on Point1 is the moved
            ' corner, and that is the point the AddPoint calls below use.
            Call getCenter2(Point1, NewNode1, FirstNode, Point2, Point3, CAngleRAD, BAngleRAD)
            Dim BC = CalculateCircleDiameterFrom3Points(NewNode1, Point1, FirstNode)
            ' A diameter of at least twice the radius counts as enough room; with CurveRadius 88,
            ' BC has to reach 176.
            If BC >= 2 * CurveRadius Then
                Polyline.AddPoint(NewNode1, 0)
                Polyline.AddPoint(Point1, 1)
                Polyline.AddPoint(FirstNode, 1)
            Else
                Polyline.AddPoint(NewNode1, 0)
                Polyline.AddPoint(Point1, 1)
                Polyline.AddPoint(FirstNode, 1)
                ' The flag tells CalculateForInduvidualPoints that at least one corner was too
                ' tight, while the points are still added.
                CalculationInProcess = True
            End If

            calculate3pointsForUnstableAngle = -1
        Else
            ' Same steps with the legs swapped: Point3's side is now the shorter, so its length
            ' sets VLength.
            VLength = Distance3Po * 15 / 60
            DistanceFractureNodesFromcentralNode = Distance2Po * 15 / 60
            NewNode1 = CreateNodeForSmoothing(Point1, Point2, VLength)
            FirstNode = CreateNodeForSmoothing(Point1, Point3, VLength)
            Call getCenter2(Point1, NewNode1, FirstNode, Point2, Point3, CAngleRAD, BAngleRAD)
            Dim BC = CalculateCircleDiameterFrom3Points(NewNode1, Point1, FirstNode)
            If BC >= 2 * CurveRadius Then
                Polyline.AddPoint(NewNode1, 0)
                Polyline.AddPoint(Point1, 1)
                Polyline.AddPoint(FirstNode, 1)
            Else
                Polyline.AddPoint(NewNode1, 0)
                Polyline.AddPoint(Point1, 1)
                Polyline.AddPoint(FirstNode, 1)
                CalculationInProcess = True
            End If

            calculate3pointsForUnstableAngle = -1
        End If
    End Function

    ''' <summary>
    ''' Variant that also prunes the surrounding points. It builds a tight fillet from a quarter of
    ''' the shorter leg and a wider one from a quarter of the longer leg, aiming the wider one with
    ''' a Polyline3d point found near the corner. It tries the tight fillet first, then the wider
    ''' one, and removes nearby non-arc points through changesubwaypoints before appending the
    ''' chosen three points. When neither diameter reaches 2 × CurveRadius, the wider fillet is
    ''' still used and CalculationInProcess is raised.
    ''' </summary>
    Friend Function calculate3pointsForUnstableAngle_UnderBuildings(ByRef Polyline As AlignmentModule.Alignment, ByRef Point1 As SlabReinforcement.SlabPoint, ByRef Point2 As SlabReinforcement.SlabPoint, ByRef Point3 As SlabReinforcement.SlabPoint, ByRef CurveRadius As Double, ByRef ThetaMax As Double, ByRef UnstableAngle As Double, ByRef CalculationInProcess As Boolean, ByRef Counter As Integer, ByRef Polyline3d As AlignmentModule.Alignment)
        Dim a1 As New AlignmentModule.AlignmentPoint
        Dim NotRequiredForCalculationsNewRadius As New SlabReinforcement.SlabPoint
        Dim NotRequiredForcalculations = UnstableAngle < Math.PI - ThetaMax And (UnstableAngle > ThetaMax And UnstableAngle < Math.PI)
        Dim Distance2Po = GeometryHelpers.Node_Distance(Point1, Point2)
        Dim Distance3Po = GeometryHelpers.Node_Distance(Point1, Point3)
        Dim CAngleRAD As Double = 0.0
        Dim BAngleRAD As Double = 0.0
        Dim AAngleRAD As Double = 0.0

        Dim DistanceFractureNodesFromcentralNode As Double = 0.0#

        Dim VLength As Double = 0.0#
        ' The Point2 side is shorter here. VLength, a quarter of the shorter leg, places FirstNode
        ' and SecondNode; VLength2, a quarter of the longer leg, places FourthNode further out
        ' toward Point2.
        If Distance2Po < Distance3Po Then
            VLength = Distance2Po * 15 / 60
            Dim VLength2 As Double = Distance3Po * 15 / 60
            Dim SecondNode As New SlabReinforcement.SlabPoint
            Dim FirstNode As New SlabReinforcement.SlabPoint
            SecondNode = CreateNodeForSmoothing(Point1, Point3, VLength)
            FirstNode = CreateNodeForSmoothing(Point1, Point2, VLength)
            Dim FourthNode As New SlabReinforcement.SlabPoint
            FourthNode = CreateNodeForSmoothing(Point1, Point2, VLength2)
            Dim FourthNodeTotalregistration As Integer = -1
            Dim NewPoly3d As AlignmentModule.Alignment = Polyline.Clone(True)
            NewPoly3d.Points.Clear()
            ' Scans all of Polyline3d from index 0 and records only the first point closer to the
            ' corner than VLength2; -1 means no point was found.
            Dim b As Integer = Polyline3d.Points.Count - 1
            For Index2 = 0 To b Step 1
                If GeometryHelpers.Node_Distance(Polyline3d.Points(Index2).Point, Point1) < VLength2 And FourthNodeTotalregistration = -1 Then FourthNodeTotalregistration = Index2
            Next

            Dim ThirdNode As New SlabReinforcement.SlabPoint
            ThirdNode = Point1.Clone
            Dim FourthNodeTotal As New SlabReinforcement.SlabPoint
            FourthNodeTotal = Point1.Clone
            Dim FourthNodeARCSmoothing As SlabReinforcement.SlabPoint = FourthNode.Clone

            ' A hit at index 0 is treated like no hit because the point before the hit is read
            ' next. Without a usable hit, the wider fillet falls back to VLength nodes toward
            ' Point2 and Point3.
            If FourthNodeTotalregistration > 0 And FourthNodeTotalregistration < (Polyline3d.Points.Count) Then
                FourthNode = CreateNodeForSmoothing(Point1, Point2, VLength2)
                FourthNodeARCSmoothing = CreateNodeForSmoothing(Point1, Polyline3d.Points(FourthNodeTotalregistration - 1).Point, VLength2)
                ' ThirdNode starts as a copy of the corner and is moved by getCenter to the
                ' crossing point for the wider fillet.
                getCenter(ThirdNode, FourthNode, FourthNodeARCSmoothing, Point2, Polyline3d.Points(FourthNodeTotalregistration - 1).Point)
            Else
                FourthNode = CreateNodeForSmoothing(Point1, Point2, VLength)
                FourthNodeARCSmoothing = CreateNodeForSmoothing(Point1, Point3, VLength)
                getCenter(ThirdNode, FourthNode, FourthNodeARCSmoothing, Point2, Point3)
            End If

            ' FourthNodeTotal, also a copy of the corner, is moved for the tight fillet built on
            ' FirstNode and SecondNode.
            getCenter(FourthNodeTotal, FirstNode, SecondNode, Point2, Point3)
            Dim FC = CalculateCircleDiameterFrom3Points(FirstNode, FourthNodeTotal, SecondNode)
            ' Tight fillet first. If its diameter estimate reaches 2 × CurveRadius, points near
            ' the moved corner are removed from both alignments before FirstNode, the corner and
            ' SecondNode are appended.
            If FC >= 2 * CurveRadius Then
                ' changesubwaypoints rebinds its ByRef argument to a new clone. Polyline3d and
                ' Polyline are ByRef here too, so the rebinding passes on to this function's
                ' caller.
                changesubwaypoints(Polyline3d, FourthNodeTotal, FirstNode)
                changesubwaypoints(Polyline, FourthNodeTotal, FirstNode)
                Polyline.AddPoint(FirstNode, 0)
                Polyline.AddPoint(FourthNodeTotal, 1)
                Polyline.AddPoint(SecondNode, 1)
            Else
                ' The wider fillet is tried second and judged by the same diameter rule.
                Dim DF = CalculateCircleDiameterFrom3Points(FourthNode, ThirdNode, FourthNodeARCSmoothing)
                If DF >= 2 * CurveRadius Then
                    changesubwaypoints(Polyline3d, ThirdNode, FourthNode)
                    changesubwaypoints(Polyline, ThirdNode, FourthNode)

                    Polyline.AddPoint(FourthNode, 0)
                    Polyline.AddPoint(ThirdNode, 1)
                    Polyline.AddPoint(FourthNodeARCSmoothing, 1)
                Else
                    ' When neither fillet fits, only Polyline is pruned, the wider fillet is still
                    ' appended, and CalculationInProcess records the shortfall.
                    changesubwaypoints(Polyline, ThirdNode, FourthNode)
                    Polyline.AddPoint(FourthNode, 0)
                    Polyline.AddPoint(ThirdNode, 1)
                    Polyline.AddPoint(FourthNodeARCSmoothing, 1)
                    CalculationInProcess = True
                End If
            End If
            calculate3pointsForUnstableAngle_UnderBuildings = -1
        Else
            ' The Point3 side is shorter in this branch. SecondNode now lies toward Point2 and
            ' FirstNode toward Point3, the reverse of the branch above.
            VLength = Distance3Po * 15 / 60
            Dim VLength2 As Double = Distance2Po * 15 / 60

            Dim SecondNode As New SlabReinforcement.SlabPoint
            Dim FirstNode As New SlabReinforcement.SlabPoint
            SecondNode = CreateNodeForSmoothing(Point1, Point2, VLength)
            FirstNode = CreateNodeForSmoothing(Point1, Point3, VLength)

            Dim FourthNodeTotal As New SlabReinforcement.SlabPoint
            Dim FourthNodeTotalregistration As Integer = -1
            Dim SmotehingNode As SlabReinforcement.SlabPoint = CreateNodeForSmoothing(Point1, Point2, Distance2Po)
            ' This scan starts at Counter and stops at the first hit. The last index is skipped
            ' because the point after the hit is read next.
            For Index2 = Counter To Polyline3d.Points.Count - 1 Step 1
                If GeometryHelpers.Node_Distance(Polyline3d.Points(Index2).Point, Point1) < VLength2 Then
                    If Index2 < Polyline3d.Points.Count - 1 Then
                        FourthNodeTotalregistration = Index2
                        Exit For
                    End If

                End If
            Next

            Dim ThirdNode As New SlabReinforcement.SlabPoint
            Dim FourthNodeARCSmoothing As New SlabReinforcement.SlabPoint
            ThirdNode = Point1.Clone
            FourthNodeTotal = Point1.Clone

            ' With no hit, the wider fillet uses VLength nodes. With a hit, it aims from the
            ' corner toward Point2 and toward the point after the hit, both at VLength2.
            If FourthNodeTotalregistration < 0 Then
                SmotehingNode = CreateNodeForSmoothing(Point1, Point2, VLength)
                FourthNodeARCSmoothing = CreateNodeForSmoothing(Point1, Point3, VLength)
                Call getCenter(FourthNodeTotal, SecondNode, FirstNode, Point2, Point3)
            Else
                SmotehingNode = CreateNodeForSmoothing(Point1, Point2, VLength2)
                FourthNodeARCSmoothing = CreateNodeForSmoothing(Point1, Polyline3d.Points(FourthNodeTotalregistration + 1).Point, VLength2)
                Call getCenter(FourthNodeTotal, SmotehingNode, FourthNodeARCSmoothing, Point2, Polyline3d.Points(FourthNodeTotalregistration + 1).Point)


            End If

            Dim DummyNodessd = CreateNodeForSmoothing(Point1, Point2, VLength2)
            ' ThirdNode is the corner as moved for the tight fillet on SecondNode and FirstNode.
            Call getCenter(ThirdNode, SecondNode, FirstNode, Point2, Point3)

            ' Tight fillet first; on success the function falls through to return -1.
            If CalculateCircleDiameterFrom3Points(SecondNode, ThirdNode, FirstNode) >= 2 * CurveRadius Then
                changesubwaypoints(Polyline, FourthNodeTotal, SmotehingNode)
                Polyline.AddPoint(SecondNode, 0)
                Polyline.AddPoint(ThirdNode, 1)
                Polyline.AddPoint(FirstNode, 1)
            Else
                ' Wider fillet second. From here the function returns the Polyline3d index it
                ' found, or -1 when the scan had no hit, which lets a caller jump ahead to that
                ' index.
                If CalculateCircleDiameterFrom3Points(SmotehingNode, FourthNodeTotal, FourthNodeARCSmoothing) >= 2 * CurveRadius Then
                    changesubwaypoints(Polyline, FourthNodeTotal, SmotehingNode)
                    Polyline.AddPoint(SmotehingNode, 0)
                    Polyline.AddPoint(FourthNodeTotal, 1)
                    Polyline.AddPoint(FourthNodeARCSmoothing, 1)
                    Return FourthNodeTotalregistration
                Else
                    changesubwaypoints(Polyline, FourthNodeTotal, SmotehingNode)
                    Polyline.AddPoint(SmotehingNode, 0)
                    Polyline.AddPoint(FourthNodeTotal, 1)
                    Polyline.AddPoint(FourthNodeARCSmoothing, 1)
                    CalculationInProcess = True
                    Return FourthNodeTotalregistration
                End If
            End If
            calculate3pointsForUnstableAngle_UnderBuildings = -1
        End If
    End Function

    ''' <summary>
    ''' Keeps only the points of Polyline that lie farther from DistancePoint1 than DistancePoint2
    ''' does, plus every point whose Shape is 1, in their original order. With DistancePoint2 at 10
    ''' from DistancePoint1, a Shape-0 point 8 away is dropped, and so is one exactly 10 away
    ''' because the test is strict, while a Shape-1 point 3 away is kept.
    ''' </summary>
    Friend Sub changesubwaypoints(ByRef Polyline As AlignmentModule.Alignment, ByRef DistancePoint1 As SlabReinforcement.SlabPoint, ByRef DistancePoint2 As SlabReinforcement.SlabPoint)
        Dim NewPolyline As AlignmentModule.Alignment = Polyline.Clone(True)
        NewPolyline.Points.Clear()
        Dim b = Polyline.Points.Count - 1
        For Index = 0 To b Step 1
            If (GeometryHelpers.Node_Distance(Polyline.Points(Index).Point, DistancePoint1) > GeometryHelpers.Node_Distance(DistancePoint1, DistancePoint2)) Or Polyline.Points(Index).Shape = 1 Then NewPolyline.Points.Add(Polyline.Points(Index))
        Next
        ' Polyline is ByRef, so this rebinds the caller's variable to the pruned clone rather than
        ' editing the list it passed in.
        Polyline = NewPolyline.Clone(True)
    End Sub
    ''' <summary>
    ''' Returns the size measure that callers compare with 2 × CurveRadius. If FindAngle_From3Points
    ''' gives less than π, the fixed value 320 is returned. Otherwise the angle is reduced Mod π and
    ''' the Point1–Point3 distance is scaled by π over that reduced angle.
    ''' </summary>
    Friend Function CalculateCircleDiameterFrom3Points(ByRef Point1 As SlabReinforcement.SlabPoint, ByRef Point2 As SlabReinforcement.SlabPoint, ByRef Point3 As SlabReinforcement.SlabPoint) As Double
        Dim X1 As Double = Point1.X
        Dim Y1 As Double = Point1.Y
        Dim X2 As Double = Point2.X
        Dim Y2 As Double = Point2.Y
        Dim X3 As Double = Point3.X
        Dim Y3 As Double = Point3.Y

        Dim FindAngleA = GeometryHelpers.FindAngle_From3Points(Point1, Point2, Point3)
        Dim Distance23 = GeometryHelpers.Node_Distance(Point1, Point3)

        ' (2π − π) is simply π.
        If FindAngleA < (Math.PI * 2) - Math.PI Then Return 320
        Dim AngleB1 As Double = FindAngleA Mod Math.PI
        ' An angle that is an exact multiple of π reduces to 0 and is replaced by π. The division
        ' below is then by π, so the result equals the Point1–Point3 distance.
        If AngleB1 = 0.0# Then AngleB1 = Math.PI
        ' Example: an angle of 4.0 rad reduces to 4.0 − π ≈ 0.858, so a Point1–Point3 distance of
        ' 10 returns 10 × π / 0.858 ≈ 36.6. Smaller reduced angles give larger results.
        Dim Distance As Double = GeometryHelpers.Node_Distance(Point1, Point3) * Math.PI / AngleB1
        Dim MX1 As Double = (X1 + X2) / 2
        Dim MX2 As Double = (X2 + X3) / 2
        Dim MY1 As Double = (Y1 + Y2) / 2
        Dim MY2 As Double = (Y2 + Y3) / 2
        Dim P1 As Double
        If X2 - X1 = 0.0# Then
            P1 = 2983
        Else
            P1 = (Y2 - Y1) / (X2 - X1)
        End If
        Dim P2 As Double
        If X3 - X2 = 0.0# Then
            P2 = 2983
        Else
            P2 = (Y3 - Y2) / (X3 - X2)
        End If

        Dim NewPoint As New SlabReinforcement.SlabPoint
        If P1 = 2983 Then
            NewPoint.X = MX1
            NewPoint.Y = -P2 * (MX1 - MX2) + MY2
        ElseIf P2 = 2983 Then
            NewPoint.X = MX2
            NewPoint.Y = -P1 * (MX2 - MX1) + MY1
        Else
            NewPoint.X = (P1 * MX1 - P2 * MX2 + MY2 - MY1) / (P1 - P2)
            NewPoint.Y = -P1 * (NewPoint.X - MX1) + MY1
        End If

        Dim DB4 = Math.Sqrt((X1 - NewPoint.X) ^ 2 + (Y1 - NewPoint.Y) ^ 2)


        Return Distance
    End Function

    ''' <summary>
    ''' Moves Point1 to the crossing of two lines: one through Point2 and one through Point2_3.
    ''' Their slopes run from Point1 to two points on the arc that ArcPoints builds from Point2,
    ''' Point2_3 and Point1. Those arc points are chosen by matching arc segment directions against
    ''' the Point2–Point3 and Point2_3–Point4 directions. CAngle receives the smallest mismatch
    ''' found and BAngle the Point2_3–Point4 direction.
    ''' </summary>
    Friend Sub getCenter2(ByRef Point1 As SlabReinforcement.SlabPoint, ByRef Point2 As SlabReinforcement.SlabPoint, ByRef Point2_3 As SlabReinforcement.SlabPoint, ByRef Point3 As SlabReinforcement.SlabPoint, ByRef Point4 As SlabReinforcement.SlabPoint, ByRef CAngle As Double, ByRef BAngle As Double)
        Dim NewPoint1 = Point1.Clone
        Dim NewPoint2 = Point1.Clone
        Dim NewPoint2_3 = Point1.Clone
        Dim Circlepoints As List(Of SlabReinforcement.SlabPoint) = AlignmentModule.Alignment.ArcPoints(Point2, Point2_3, Point1, 1, 42)
        Dim PAEnlarged As Double = 0.0#
        Dim BAEnlarged As Double = 0.0#
        ' The arguments swap with the distances, so the vector handed to calculateangle is always
        ' the point farther from Point1 minus the nearer one.
        If GeometryHelpers.Node_Distance(Point3, Point1) > GeometryHelpers.Node_Distance(Point2, Point1) Then
            PAEnlarged = calculateangle(Point3, Point2)
        Else
            PAEnlarged = calculateangle(Point2, Point3)

        End If
        ' Here the vector is always the nearer point minus the farther one, the opposite sense to
        ' PAEnlarged.
        If GeometryHelpers.Node_Distance(Point4, Point1) > GeometryHelpers.Node_Distance(Point2_3, Point1) Then
            BAEnlarged = calculateangle(Point2_3, Point4)
        Else
            BAEnlarged = calculateangle(Point4, Point2_3)

        End If


        Dim PotitionCAngle As Integer = -1
        Dim PotitionBAngle As Integer = -1
        ' The value 3 doubles as "nothing found yet": the Or DC = 3 term makes the first segment
        ' always win, and after that the smallest mismatch is kept.
        Dim DC As Double = 3
        Dim dB As Double = 3
        'Find the closest points on the arc
        For index = 1 To Circlepoints.Count - 1 Step 1
            Dim Calculated As Double = calculateangle(Circlepoints(index - 1), Circlepoints(index))
            Dim C As Double = Math.Abs(PAEnlarged - Calculated)
            Dim B As Double = Math.Abs(BAEnlarged - Calculated)

            If C < DC Or DC = 3 Then
                DC = C
                ' The C match records the start point of its arc segment and the B match below
                ' records the end point.
                PotitionCAngle = index - 1
            End If
            If B < dB Or dB = 3 Then
                dB = B
                PotitionBAngle = index
            End If
        Next

        CAngle = DC
        BAngle = BAEnlarged

        ' Slopes are plain dy/dx, so a vertical line gives an infinite slope. Equal slopes take
        ' the Else branch and leave Point1 where it is.
        Dim m1 = (Point1.Y - Circlepoints(PotitionCAngle).Y) / (Point1.X - Circlepoints(PotitionCAngle).X)
        Dim C1 = Point2.Y - m1 * Point2.X
        Dim m2 = (Point1.Y - Circlepoints(PotitionBAngle).Y) / (Point1.X - Circlepoints(PotitionBAngle).X)
        Dim C2 = Point2_3.Y - m2 * Point2_3.X

        Dim NewPoint = New SlabReinforcement.SlabPoint
        If m1 <> m2 Then
            NewPoint.X = (C2 - C1) / (m1 - m2)
            NewPoint.Y = (m1 * NewPoint.X) + C1

        Else
            NewPoint = Point1.Clone
        End If

        ' Point1 is ByRef, so the caller's variable now holds the new point object.
        Point1 = NewPoint.Clone

    End Sub

    ''' <summary>
    ''' Same as getCenter2 for callers that need only the moved Point1; both angle outputs are
    ''' discarded.
    ''' </summary>
    Friend Sub getCenter(ByRef Point1 As SlabReinforcement.SlabPoint, ByRef Point2 As SlabReinforcement.SlabPoint, ByRef Point2_3 As SlabReinforcement.SlabPoint, ByRef Point3 As SlabReinforcement.SlabPoint, ByRef Point4 As SlabReinforcement.SlabPoint)
        Dim CAngle As Double, BAngle As Double
        getCenter2(Point1, Point2, Point2_3, Point3, Point4, CAngle, BAngle)
    End Sub

    ''' <summary>
    ''' Returns a clone of Point1 with X and Y shifted by VLenght along the direction calculateangle
    ''' gives for Point2 − Point1. Under the usual atan2(y, x) order, Point1 (0, 0), Point2 (10, 0)
    ''' and VLenght 2.5 give (2.5, 0), a point on the segment toward Point2.
    ''' </summary>
    Friend Function CreateNodeForSmoothing(ByRef Point1 As SlabReinforcement.SlabPoint, ByRef Point2 As SlabReinforcement.SlabPoint, ByRef VLenght As Double) As SlabReinforcement.SlabPoint
        Dim Distance = GeometryHelpers.Node_Distance(Point1, Point2)

        Dim StartAngle As Double = calculateangle(Point2, Point1)

        Dim Returnpoint As New SlabReinforcement.SlabPoint
        Dim FinalPosition As SlabReinforcement.SlabPoint

        FinalPosition = GetVectors(VLenght, StartAngle)

        Returnpoint = Point1.Clone
        Returnpoint.X += FinalPosition.X
        Returnpoint.Y += FinalPosition.Y


        Return Returnpoint
    End Function

    ''' <summary>
    ''' atan(v² / (g·r)) from TrainVelocity, GravitationalPull and Radius. With the defaults, 316² /
    ''' (1642 × 88) ≈ 0.691, so Thetamax ≈ 0.605 rad. A Radius of 0 makes the Double ratio infinite
    ''' and Thetamax π/2.
    ''' </summary>
    Friend Sub calculateThetaMax()
        Thetamax = Math.Atan((TrainVelocity ^ 2) / (GravitationalPull * Radius))

    End Sub

    ''' <summary>
    ''' Same fillet procedure as CalculateAllAngles, applied to any alignment and returning the new
    ''' one instead of writing fields. The fillet size comes from 2 × AngleEstimate rather than from
    ''' Radius. A fillet that does not fit leaves the point unchanged without touching
    ''' CalculationString.
    ''' </summary>
    Friend Function CalculateAllAnglesCalled(ByRef AngleEstimate As Double, ByRef Polyline As AlignmentModule.Alignment)
        ' Find the Angles
        Dim Barbed As Boolean = 0

        'First Add to the newpolyline the first point as is.
        Dim NewPolyline As AlignmentModule.Alignment = Polyline.Clone(True)
        ' The result carries Multiplier 21 whatever the input's value is.
        NewPolyline.Multiplier = 21
        NewPolyline.Points.Clear()
        ' The first point is copied as is, which also gives the pointDistance check a last emitted
        ' point from the start.
        NewPolyline.Points.Add(Polyline.Points(0).Clone)

        If Polyline.Points.Count > 1 Then
            Dim Angle1 As Double = calculateangle(Polyline.Points(0).Point, Polyline.Points(1).Point)
            Dim Angle2 As Double = 0.0#
            Dim Angle3 As Double = 0.0#
            ' Runs to the last index, but the Index < Count − 1 test sends the last point to the
            ' plain copy at the bottom, so only interior points are filleted.
            For Index As Integer = 1 To Polyline.Points.Count - 1
                'If the index is less than the last point and the point has no tag we can initiate the calculations

                If Index < (Polyline.Points.Count - 1) And Polyline.Points(Index).Point.TAG = "" Then

                    ' A straight point with a straight neighbour on either side gets an ordinary
                    ' corner fillet; other combinations go to the Else branch below.
                    If (Polyline.Points(Index).Shape = 0 And Polyline.Points(Index - 1).Shape = 0
                ) Or (Polyline.Points(Index).Shape = 0 And Polyline.Points(Index + 1).Shape = 0) Then
                        ' L1 and L2 are the planar lengths of the legs to the previous and next
                        ' source points; Z does not enter.
                        Dim L1 As Double = Math.Sqrt((Polyline.Points(Index - 1).Point.X - Polyline.Points(Index).Point.X) ^ 2 + (Polyline.Points(Index - 1).Point.Y - Polyline.Points(Index).Point.Y) ^ 2)
                        Dim L2 As Double = Math.Sqrt((Polyline.Points(Index + 1).Point.X - Polyline.Points(Index).Point.X) ^ 2 + (Polyline.Points(Index + 1).Point.Y - Polyline.Points(Index).Point.Y) ^ 2)

                        ' pointDistance is measured back to the last point already emitted. After
                        ' a fillet that is its far tangent point, so a new fillet cannot reach
                        ' behind the previous one.
                        Dim pointDistance As Double = GetDet2(Polyline.Points(Index).Point, NewPolyline.Points(NewPolyline.Points.Count - 1).Point)

                        Angle1 = calculateangle(Polyline.Points(Index - 1).Point, Polyline.Points(Index).Point)
                        Angle2 = calculateangle(Polyline.Points(Index + 1).Point, Polyline.Points(Index).Point)

                        ' Angle1 and Angle2 are the directions of (previous − corner) and (next −
                        ' corner), and their difference is the turn at the corner. Equal
                        ' directions mean both neighbours lie on the same ray, and the point is
                        ' copied.
                        Angle3 = Angle2 - Angle1

                        If Not Angle1 = Angle2 Then
                            Dim DistanceMiniumum As Double = 0.0#
                            ' mAngle is passed with the doubled estimate to GetDet, giving the
                            ' base of an isosceles triangle. With AngleEstimate 88 (sides 176) and
                            ' Angle3 = π/2, mAngle is π/2 and the base is 176 × √2 ≈ 248.9.
                            Dim mAngle As Double = Math.PI - Angle3
                            Dim eAngle As Double = 2 * AngleEstimate

                            DistanceMiniumum = GetDet(mAngle, eAngle)

                            ' If that distance exceeds either leg or the gap back to the last
                            ' emitted point, no fillet fits and the corner is copied.
                            If DistanceMiniumum > L1 Or
                                DistanceMiniumum > L2 Or
                                DistanceMiniumum > pointDistance Then

                                Barbed = 0
                                NewPolyline.Points.Add(Polyline.Points(Index).Clone)
                            Else

                                ' Point2A and Point2B lie DistanceMiniumum from the corner along
                                ' Angle1 and Angle2. Each takes the Z midway between the corner
                                ' and that side's neighbour.
                                Dim Point2A As SlabReinforcement.SlabPoint = GetCoords(Polyline.Points(Index).Point, DistanceMiniumum, Angle1)
                                Dim Point2B As SlabReinforcement.SlabPoint = GetCoords(Polyline.Points(Index).Point, DistanceMiniumum, Angle2)
                                Dim HeightDifferenceForPoint2A = (Polyline.Points(Index).Point.Z + Polyline.Points(Index - 1).Point.Z) / 2
                                Dim HeightDifferenceForPoint2B = (Polyline.Points(Index).Point.Z + Polyline.Points(Index + 1).Point.Z) / 2
                                Point2A.Z = HeightDifferenceForPoint2A
                                Point2B.Z = HeightDifferenceForPoint2B

                                Dim NewPoint2AF = Polyline.Points(Index).Point.Clone


                                Dim DF = Math.Sqrt((Point2A.X - Polyline.Points(Index).Point.X) ^ 2 + (Point2A.Y - Polyline.Points(Index).Point.Y) ^ 2)
                                Dim BC = Math.Sqrt((Point2B.X - Polyline.Points(Index).Point.X) ^ 2 + (Point2B.Y - Polyline.Points(Index).Point.Y) ^ 2)

                                Dim Slope1 As Double = -(Point2A.Y - NewPoint2AF.Y) / (Point2A.X - NewPoint2AF.X)
                                Dim Slope2 As Double = -(Point2B.Y - NewPoint2AF.Y) / (Point2B.X - NewPoint2AF.X)

                                Dim CI As Double = Point2A.Y - Slope1 * (Point2A.X)
                                Dim BI As Double = Point2B.Y - Slope1 * (Point2B.X)

                                Dim NewPoint1 As Double = (BI - CI) / (Slope1 - Slope2)
                                Dim NewPoint2 As Double = Slope1 * NewPoint1 + CI

                                Dim CD = Math.Sqrt((NewPoint1 - Point2A.X) ^ 2 + (NewPoint2 - Point2A.Y) ^ 2)
                                Dim AE = Math.Sqrt((NewPoint1 - Point2B.X) ^ 2 + (NewPoint2 - Point2B.Y) ^ 2)

                                Dim NewPoint As New SlabReinforcement.SlabPoint
                                Dim NewPoint2_3 As New SlabReinforcement.SlabPoint
                                NewPoint.X = (Point2A.X + Point2B.X) / 2
                                NewPoint.Y = (Point2A.Y + Point2B.Y) / 2
                                NewPoint2_3.X = NewPoint1
                                NewPoint2_3.Y = NewPoint2


                                Dim OldNewPoint = Polyline.Points(Index).Point.Clone
                                ' Three clones of the source point are appended and then
                                ' overwritten, so each new entry starts from the source
                                ' AlignmentPoint's Clone.
                                For Counter = 1 To 3 Step 1
                                    NewPolyline.Points.Add(Polyline.Points(Index).Clone)
                                Next

                                ' Tangent A keeps the source Shape and gets TAG "Smoothing". The
                                ' middle entry holds the original corner with Shape 1 and TAG
                                ' "Circle1", which the second pass looks for. Tangent B gets Shape
                                ' 1 and "Smoothing". Because only untagged points are filleted,
                                ' these entries are copied unchanged if the result is run through
                                ' again.
                                NewPolyline.Points(NewPolyline.Points.Count - 3).Point = Point2A
                                NewPolyline.Points(NewPolyline.Points.Count - 2).Point = Polyline.Points(Index).Point
                                NewPolyline.Points(NewPolyline.Points.Count - 1).Point = Point2B
                                NewPolyline.Points(NewPolyline.Points.Count - 1).Shape = 1
                                NewPolyline.Points(NewPolyline.Points.Count - 3).Shape = Polyline.Points(Index).Shape
                                NewPolyline.Points(NewPolyline.Points.Count - 2).Shape = 1
                                NewPolyline.Points(NewPolyline.Points.Count - 2).Point.TAG = "Circle1"
                                NewPolyline.Points(NewPolyline.Points.Count - 3).Point.TAG = "Smoothing"
                                NewPolyline.Points(NewPolyline.Points.Count - 1).Point.TAG = "Smoothing"
                            End If
                        Else

                            NewPolyline.Points.Add(Polyline.Points(Index).Clone)

                        End If
                    Else

                        ' Reached for a straight point with no straight neighbour, or for a point
                        ' that is not straight. Only a straight point followed by an arc point is
                        ' treated here; everything else is copied.
                        If Polyline.Points(Index).Shape = 0 And Polyline.Points(Index + 1).Shape = 1 Then
                            Dim L1 As Double = Math.Sqrt((Polyline.Points(Index - 1).Point.X - Polyline.Points(Index).Point.X) ^ 2 + (Polyline.Points(Index - 1).Point.Y - Polyline.Points(Index).Point.Y) ^ 2)
                            Dim L2 As Double = Math.Sqrt((Polyline.Points(Index + 1).Point.X - Polyline.Points(Index).Point.X) ^ 2 + (Polyline.Points(Index + 1).Point.Y - Polyline.Points(Index).Point.Y) ^ 2)
                            Angle1 = calculateangle(Polyline.Points(Index - 1).Point, Polyline.Points(Index).Point)
                            Angle2 = calculateangle(Polyline.Points(Index + 1).Point, Polyline.Points(Index).Point)

                            Angle3 = Angle2 - Angle1
                            If Not Angle1 = Angle2 Then

                                Dim DistanceMiniumum As Double = 0.0#
                                Dim mAngle As Double = Math.PI - Angle3
                                Dim eAngle As Double = 2 * AngleEstimate

                                DistanceMiniumum = GetDet(mAngle, eAngle)

                                ' Only the two legs limit this case; the gap back to the last
                                ' emitted point is not tested.
                                If DistanceMiniumum > L1 Or DistanceMiniumum > L2 Then

                                    Barbed = 0
                                    NewPolyline.Points.Add(Polyline.Points(Index).Clone)
                                Else


                                    Dim Point2 As SlabReinforcement.SlabPoint = GetCoords(Polyline.Points(Index).Point, DistanceMiniumum, Angle1)
                                    Dim Point2_2 As SlabReinforcement.SlabPoint = GetCoords(Polyline.Points(Index).Point, DistanceMiniumum, Angle2)

                                    Dim FirstNode = Polyline.Points(Index).Point.Clone
                                    Point2.Z = (Polyline.Points(Index).Point.Z + Polyline.Points(Index - 1).Point.Z) / 2
                                    Point2_2.Z = (Polyline.Points(Index).Point.Z + Polyline.Points(Index + 1).Point.Z) / 2


                                    Dim DF = Math.Sqrt((Point2.X - Polyline.Points(Index).Point.X) ^ 2 + (Point2.Y - Polyline.Points(Index).Point.Y) ^ 2)
                                    Dim BC = Math.Sqrt((Point2_2.X - Polyline.Points(Index).Point.X) ^ 2 + (Point2_2.Y - Polyline.Points(Index).Point.Y) ^ 2)

                                    Dim Slope1 As Double = -(Point2.Y - FirstNode.Y) / (Point2.X - FirstNode.X)
                                    Dim Slope2 As Double = -(Point2_2.Y - FirstNode.Y) / (Point2_2.X - FirstNode.X)

                                    Dim CI As Double = Point2.Y - Slope1 * (Point2.X)
                                    Dim BI As Double = Point2_2.Y - Slope1 * (Point2_2.X)

                                    Dim NewPoint1 As Double = (BI - CI) / (Slope1 - Slope2)
                                    Dim NewPoint2 As Double = Slope1 * NewPoint1 + CI

                                    Dim CD = Math.Sqrt((NewPoint1 - Point2.X) ^ 2 + (NewPoint2 - Point2.Y) ^ 2)
                                    Dim AE = Math.Sqrt((NewPoint1 - Point2_2.X) ^ 2 + (NewPoint2 - Point2_2.Y) ^ 2)

                                    Dim NewPoint As New SlabReinforcement.SlabPoint
                                    Dim NewPoint2_3 As New SlabReinforcement.SlabPoint
                                    NewPoint.X = (Point2.X + Point2_2.X) / 2
                                    NewPoint.Y = (Point2.Y + Point2_2.Y) / 2
                                    NewPoint2_3.X = NewPoint1
                                    NewPoint2_3.Y = NewPoint2

                                    Dim Pivot = Polyline.Points(Index).Point.Clone


                                    Dim PolyLine3 As New List(Of SlabReinforcement.SlabPoint)
                                    Dim PloyLine3Parital2 As New List(Of SlabReinforcement.SlabPoint)

                                    ' ArcPoints builds the arc through the two previous points and
                                    ' the corner. A Nothing result sends the point to the plain
                                    ' copy.
                                    PolyLine3 = AlignmentModule.Alignment.ArcPoints(Polyline.Points(Index - 2).Point, Polyline.Points(Index).Point, Polyline.Points(Index - 1).Point, 1, 42)

                                    If Not PolyLine3 Is Nothing Then
                                        ' A second arc runs from the third-to-last point of the
                                        ' first arc to Point2_2 through the corner; its middle
                                        ' point becomes the new middle entry.
                                        PloyLine3Parital2 = AlignmentModule.Alignment.ArcPoints(PolyLine3(PolyLine3.Count - 3), Point2_2, Polyline.Points(Index).Point, 1, 42)

                                        Dim arcPointDistance As Double = GetDet2(PolyLine3(PolyLine3.Count - 3), Polyline.Points(Index).Point)
                                        Dim point2Distance As Double = GetDet2(Polyline.Points(Index).Point, Point2_2)
                                        Dim prevPointDistance As Double = GetDet2(Polyline.Points(Index).Point, Polyline.Points(Index - 1).Point)
                                        Dim nextPointDistance As Double = GetDet2(Polyline.Points(Index).Point, Polyline.Points(Index + 1).Point)

                                        ' The three-point form is used only when that arc point is
                                        ' closer to the corner than the previous source point, and
                                        ' Point2_2 is farther from it than the next source point.
                                        ' Otherwise the two-point form below is appended.
                                        If arcPointDistance < prevPointDistance And point2Distance > nextPointDistance Then
                                            'Continue With the Angle Changes
                                            If Not PloyLine3Parital2 Is Nothing Then
                                                ' CInt rounds half to even: 42 points give 41 / 2 =
                                                ' 20.5, which becomes 20, and 44 points give 21.5,
                                                ' which becomes 22.
                                                Dim NNodeforchangestart = CInt((PloyLine3Parital2.Count - 1) / 2)
                                                For CounterA = 1 To 3 Step 1
                                                    NewPolyline.Points.Add(Polyline.Points(Index).Clone)
                                                Next

                                                NewPolyline.Points(NewPolyline.Points.Count - 2).Point = PloyLine3Parital2(NNodeforchangestart)

                                            Else
                                                For CounterA = 1 To 3 Step 1
                                                    NewPolyline.Points.Add(Polyline.Points(Index).Clone)
                                                Next

                                                NewPolyline.Points(NewPolyline.Points.Count - 2).Point = Polyline.Points(Index).Point.Clone

                                            End If

                                            ' The entries are the arc point (source Shape,
                                            ' "Smoothing"), the middle point (Shape 1,
                                            ' "Protection1") and Point2_2 (Shape 0, "Smoothing").
                                            ' The "Protection1" tag is what the third pass
                                            ' searches for.
                                            NewPolyline.Points(NewPolyline.Points.Count - 3).Point = PolyLine3(PolyLine3.Count - 3)

                                            NewPolyline.Points(NewPolyline.Points.Count - 1).Point = Point2_2
                                            NewPolyline.Points(NewPolyline.Points.Count - 1).Shape = 0
                                            NewPolyline.Points(NewPolyline.Points.Count - 3).Shape = Polyline.Points(Index).Shape
                                            NewPolyline.Points(NewPolyline.Points.Count - 2).Shape = 1
                                            NewPolyline.Points(NewPolyline.Points.Count - 2).Point.TAG = "Protection1"
                                            NewPolyline.Points(NewPolyline.Points.Count - 3).Point.TAG = "Smoothing"
                                            NewPolyline.Points(NewPolyline.Points.Count - 1).Point.TAG = "Smoothing"
                                        Else

                                            ' Two-point form: a corner copy with Shape 0 and
                                            ' "Protection1", then Point2_2 with Shape 0 and
                                            ' "Smoothing".
                                            For CounterA = 1 To 2 Step 1
                                                NewPolyline.Points.Add(Polyline.Points(Index).Clone)
                                            Next

                                            NewPolyline.Points(NewPolyline.Points.Count - 2).Point = Polyline.Points(Index).Point.Clone
                                            NewPolyline.Points(NewPolyline.Points.Count - 1).Point = Point2_2
                                            NewPolyline.Points(NewPolyline.Points.Count - 1).Shape = 0
                                            NewPolyline.Points(NewPolyline.Points.Count - 2).Shape = 0
                                            NewPolyline.Points(NewPolyline.Points.Count - 2).Point.TAG = "Protection1"
                                            NewPolyline.Points(NewPolyline.Points.Count - 1).Point.TAG = "Smoothing"
                                        End If
                                    Else
                                        NewPolyline.Points.Add(Polyline.Points(Index).Clone)
                                    End If


                                End If

                            End If

                        Else
                            NewPolyline.Points.Add(Polyline.Points(Index).Clone)
                        End If
                    End If

                Else
                    NewPolyline.Points.Add(Polyline.Points(Index).Clone)
                End If


            Next
        End If
        'End angle curve area
        For Index = 2 To NewPolyline.Points.Count - 3 Step 1
            ' Second pass, bounded so that Index − 2 and Index + 2 exist. Each "Circle1" corner is
            ' pulled toward where the fillet arc's tangent lines meet. AngleDifference is the
            ' direction of the segment entering tangent A, and AngleDifference2 the direction of
            ' the segment leaving tangent B.
            If NewPolyline.Points(Index).Point.TAG = "Circle1" Then
                Dim AngleDifference As Double = 0.0#
                Dim AngleDifference1 As Double = 0.0#
                Dim AngleDifference2 As Double = 0.0#
                AngleDifference = calculateangle((NewPolyline.Points(Index - 1).Point), (NewPolyline.Points(Index - 2).Point))
                AngleDifference2 = calculateangle((NewPolyline.Points(Index + 2).Point), (NewPolyline.Points(Index + 1).Point))
                Dim Currentangle As Double = Math.PI * 5
                Dim CurrentAngle1 As Double = Math.PI * 5

                Dim CRC As New SlabReinforcement.SlabPoint
                Dim DRC As New SlabReinforcement.SlabPoint
                Dim AnglePoints As New List(Of SlabReinforcement.SlabPoint)


                ' Arc from tangent A to tangent B through the corner, as ArcPoints builds it. A
                ' Nothing result skips the adjustment.
                AnglePoints = AlignmentModule.Alignment.ArcPoints(NewPolyline.Points(Index - 1).Point, NewPolyline.Points(Index + 1).Point, NewPolyline.Points(Index).Point, 1, 42)

                If Not AnglePoints Is Nothing Then
                    For counter5 = 1 To (AnglePoints.Count - 1) Step 1

                        AngleDifference1 = calculateangle(AnglePoints(counter5), AnglePoints(counter5 - 1))

                        ' CRC becomes the arc point whose segment direction best matches the
                        ' incoming segment, but it falls back to tangent A unless the match is
                        ' within 1e-7 rad. DRC does the same for the outgoing segment, with
                        ' tangent B as its fallback.
                        If Math.Abs(AngleDifference1 - AngleDifference) < CurrentAngle1 Then
                            CurrentAngle1 = Math.Abs(AngleDifference1 - AngleDifference)
                            CRC = AnglePoints(counter5)
                            If CurrentAngle1 > 0.0000001 Then
                                CRC = NewPolyline.Points(Index - 1).Point.Clone
                            End If
                        End If

                        If Math.Abs(AngleDifference1 - AngleDifference2) < Currentangle Then
                            Currentangle = Math.Abs(AngleDifference1 - AngleDifference2)
                            DRC = AnglePoints(counter5 - 1)
                            If Currentangle > 0.0000001 Then
                                DRC = NewPolyline.Points(Index + 1).Point.Clone
                            End If
                        End If
                    Next
                    Dim Point1C = NewPolyline.Points(Index - 1).Point
                    Dim Point1D = NewPolyline.Points(Index + 1).Point

                    ' The corner moves to the crossing of the line through tangent A with slope
                    ' corner–CRC and the line through tangent B with slope corner–DRC. When both
                    ' fall back, these lines are the original legs, which cross at the corner
                    ' itself, so the point barely moves.
                    Dim M1 As Double = (CRC.Y - NewPolyline.Points(Index).Point.Y) / (CRC.X - NewPolyline.Points(Index).Point.X)
                    Dim M2 As Double = (DRC.Y - NewPolyline.Points(Index).Point.Y) / (DRC.X - NewPolyline.Points(Index).Point.X)
                    Dim B1 As Double = Point1C.Y - M1 * Point1C.X
                    Dim B2 As Double = Point1D.Y - M2 * Point1D.X
                    Dim X3 As Double = -(B1 - B2) / (M1 - M2)
                    Dim Y3 As Double = X3 * M1 + B1

                    ' A NaN result leaves the corner where it was, for example when CRC coincides
                    ' with the corner and the slope becomes 0/0.
                    If Not Double.IsNaN(Y3) Then
                        NewPolyline.Points(Index).Point.X = X3
                        NewPolyline.Points(Index).Point.Y = Y3
                    End If

                End If


            End If

        Next

        ' Third pass over "Protection1" points. The upper bound keeps Index + 3 inside the list
        ' for the right-hand arc.
        For Index = 2 To NewPolyline.Points.Count - 4 Step 1
            If NewPolyline.Points(Index).Point.TAG = "Protection1" Then

                ' When the next point is straight, the outgoing direction comes from that straight
                ' segment. The incoming direction comes from the last segment of the arc through
                ' Index − 3, Index − 2 and Index − 1.
                If NewPolyline.Points(Index + 1).Shape = 0 Then
                    Dim arcPoint00 As New List(Of SlabReinforcement.SlabPoint)
                    arcPoint00 = AlignmentModule.Alignment.ArcPoints(NewPolyline.Points(Index - 1).Point, NewPolyline.Points(Index + 1).Point, NewPolyline.Points(Index).Point, 1, 42)
                    'Calculations for the left tangent shape
                    Dim arc01a As New List(Of SlabReinforcement.SlabPoint)
                    arc01a = AlignmentModule.Alignment.ArcPoints(NewPolyline.Points(Index - 3).Point, NewPolyline.Points(Index - 1).Point, NewPolyline.Points(Index - 2).Point, 1, 42)
                    Dim AngleDifference As Double = 0.0#
                    Dim AngleDifference1 As Double = 0.0#
                    Dim AngleDifference2 As Double = 0.0#
                    AngleDifference = calculateangle(arc01a(arc01a.Count - 1), arc01a(arc01a.Count - 2))
                    AngleDifference2 = calculateangle((NewPolyline.Points(Index + 2).Point), (NewPolyline.Points(Index + 1).Point))
                    Dim Currentangle As Double = Math.PI * 5
                    Dim CurrentAngle1 As Double = Math.PI * 5

                    Dim CRC As New SlabReinforcement.SlabPoint
                    Dim DRC As New SlabReinforcement.SlabPoint

                    If Not arcPoint00 Is Nothing Then


                        For Counter5 = 1 To arcPoint00.Count - 1 Step 1
                            AngleDifference1 = calculateangle(arcPoint00(Counter5), arcPoint00(Counter5 - 1))

                            If Math.Abs(AngleDifference1 - AngleDifference) < CurrentAngle1 Then
                                CurrentAngle1 = Math.Abs(AngleDifference1 - AngleDifference)
                                CRC = arcPoint00(Counter5)
                                If CurrentAngle1 > 0.0000001 Then
                                    CRC = NewPolyline.Points(Index - 1).Point
                                End If
                            End If

                            If Math.Abs(AngleDifference1 - AngleDifference2) < Currentangle Then
                                Currentangle = Math.Abs(AngleDifference1 - AngleDifference2)
                                DRC = arcPoint00(Counter5 - 1)
                                If Currentangle > 0.0000001 Then
                                    DRC = NewPolyline.Points(Index + 1).Point
                                End If
                            End If
                        Next
                        Dim Point1C = NewPolyline.Points(Index - 1).Point.Clone
                        Dim Point1D = NewPolyline.Points(Index + 1).Point.Clone

                        Dim M1 As Double = (CRC.Y - NewPolyline.Points(Index).Point.Y) / (CRC.X - NewPolyline.Points(Index).Point.X)
                        Dim M2 As Double = (DRC.Y - NewPolyline.Points(Index).Point.Y) / (DRC.X - NewPolyline.Points(Index).Point.X)
                        Dim B1 As Double = Point1C.Y - M1 * Point1C.X
                        Dim B2 As Double = Point1D.Y - M2 * Point1D.X
                        Dim X3 As Double = -(B1 - B2) / (M1 - M2)
                        Dim Y3 As Double = X3 * M1 + B1
                        Dim CrossPoint As New SlabReinforcement.SlabPoint
                        CrossPoint.X = X3
                        CrossPoint.Y = Y3
                        Dim CrossDistance As Double = GetDet2(CrossPoint, NewPolyline.Points(Index).Point)
                        Dim NeighbourDistance As Double = GetDet2(NewPolyline.Points(Index + 1).Point, NewPolyline.Points(Index - 1).Point)
                        ' Unlike in the Circle1 pass, the move is accepted only when the crossing
                        ' is closer to the point than its two neighbours are to each other. This
                        ' rejects crossings far outside the local shape.
                        If Not Double.IsNaN(Y3) AndAlso CrossDistance < NeighbourDistance Then
                            NewPolyline.Points(Index).Point.X = X3
                            NewPolyline.Points(Index).Point.Y = Y3
                        End If
                    End If

                Else
                    'Calculation for the smallest angle
                    Dim arcPoint00 As New List(Of SlabReinforcement.SlabPoint)
                    ' Otherwise both directions come from arcs: the incoming one from the last
                    ' segment of the arc over Index − 3 to Index − 1, the outgoing one from the
                    ' first segment of the arc over Index + 1 to Index + 3.
                    arcPoint00 = AlignmentModule.Alignment.ArcPoints(NewPolyline.Points(Index - 1).Point, NewPolyline.Points(Index + 1).Point, NewPolyline.Points(Index).Point, 1, 42)
                    'Calculations for the left tangent shape
                    Dim arc01a As New List(Of SlabReinforcement.SlabPoint)
                    arc01a = AlignmentModule.Alignment.ArcPoints(NewPolyline.Points(Index - 3).Point, NewPolyline.Points(Index - 1).Point, NewPolyline.Points(Index - 2).Point, 1, 42)
                    'Calculations for the right tangent shape
                    Dim arc01b As New List(Of SlabReinforcement.SlabPoint)
                    arc01b = AlignmentModule.Alignment.ArcPoints(NewPolyline.Points(Index + 1).Point, NewPolyline.Points(Index + 3).Point, NewPolyline.Points(Index + 2).Point, 1, 42)
                    Dim AngleDifference As Double = 0.0#
                    Dim AngleDifference1 As Double = 0.0#
                    Dim AngleDifference2 As Double = 0.0#
                    AngleDifference = calculateangle(arc01a(arc01a.Count - 1), arc01a(arc01a.Count - 2))
                    AngleDifference2 = calculateangle(arc01b(1), arc01b(0))
                    Dim Currentangle As Double = Math.PI * 5
                    Dim CurrentAngle1 As Double = Math.PI * 5

                    Dim CRC As New SlabReinforcement.SlabPoint
                    Dim DRC As New SlabReinforcement.SlabPoint

                    If Not arcPoint00 Is Nothing Then


                        For Counter5 = 1 To arcPoint00.Count - 1 Step 1
                            AngleDifference1 = calculateangle(arcPoint00(Counter5), arcPoint00(Counter5 - 1))

                            If Math.Abs(AngleDifference1 - AngleDifference) < CurrentAngle1 Then
                                CurrentAngle1 = Math.Abs(AngleDifference1 - AngleDifference)
                                CRC = arcPoint00(Counter5)
                                If CurrentAngle1 > 0.0000001 Then
                                    CRC = NewPolyline.Points(Index - 1).Point
                                End If
                            End If

                            If Math.Abs(AngleDifference1 - AngleDifference2) < Currentangle Then
                                Currentangle = Math.Abs(AngleDifference1 - AngleDifference2)
                                DRC = arcPoint00(Counter5 - 1)
                                If Currentangle > 0.0000001 Then
                                    DRC = NewPolyline.Points(Index + 1).Point
                                End If
                            End If
                        Next
                        Dim Point1C = NewPolyline.Points(Index - 1).Point.Clone
                        Dim Point1D = NewPolyline.Points(Index + 1).Point.Clone

                        Dim M1 As Double = (CRC.Y - NewPolyline.Points(Index).Point.Y) / (CRC.X - NewPolyline.Points(Index).Point.X)
                        Dim M2 As Double = (DRC.Y - NewPolyline.Points(Index).Point.Y) / (DRC.X - NewPolyline.Points(Index).Point.X)
                        Dim B1 As Double = Point1C.Y - M1 * Point1C.X
                        Dim B2 As Double = Point1D.Y - M2 * Point1D.X
                        Dim X3 As Double = -(B1 - B2) / (M1 - M2)
                        Dim Y3 As Double = X3 * M1 + B1
                        Dim CrossPoint As New SlabReinforcement.SlabPoint
                        CrossPoint.X = X3
                        CrossPoint.Y = Y3
                        Dim CrossDistance As Double = GetDet2(CrossPoint, NewPolyline.Points(Index).Point)
                        Dim NeighbourDistance As Double = GetDet2(NewPolyline.Points(Index + 1).Point, NewPolyline.Points(Index - 1).Point)
                        If Not Double.IsNaN(Y3) AndAlso CrossDistance < NeighbourDistance Then
                            NewPolyline.Points(Index).Point.X = X3
                            NewPolyline.Points(Index).Point.Y = Y3
                        End If
                    End If

                End If

            End If
        Next
        If Barbed Then Return Nothing
        ' The caller receives the new alignment; the Polyline variable itself is not reassigned.
        Return NewPolyline


    End Function

    ''' <summary>
    ''' Runs the fillet procedure on SourceAlignment using Radius and writes ResultAlignment, then
    ''' shows CalculationString in a Yes/No box if calculationfailed is set. Three passes run in
    ''' order. The first emits each point or its tagged fillet points, the second adjusts "Circle1"
    ''' corners, and the third adjusts "Protection1" points. The later passes depend on the tags and
    ''' point order the first pass writes.
    ''' </summary>
    Friend Sub CalculateAllAngles()
        ' Each run starts with a fresh header, so messages from an earlier click do not carry
        ' over.
        CalculationString = "Calculation The circular Points:" & vbCrLf
        ' ResultAlignment starts as SourceAlignment's Clone with its point list emptied, then
        ' takes Multiplier 21 and the first source point.
        ResultAlignment = SourceAlignment.Clone(True)
        ResultAlignment.Multiplier = 21
        ResultAlignment.Points.Clear()
        ResultAlignment.Points.Add(SourceAlignment.Points(0).Clone)
        If SourceAlignment.Points.Count > 1 Then
            Dim Angle1 As Double = calculateangle(SourceAlignment.Points(0).Point, SourceAlignment.Points(1).Point)
            Dim Angle2 As Double = 0.0#
            Dim Angle3 As Double = 0.0#
            ' A source point can add one, two or three result points, so result indexes run ahead
            ' of source indexes. Neighbours are therefore always read from SourceAlignment.
            For Index As Integer = 1 To SourceAlignment.Points.Count - 1
                'If the index is less than the last point and the point has no tag we can initiate the calculations

                If Index < (SourceAlignment.Points.Count - 1) And SourceAlignment.Points(Index).Point.TAG = "" Then

                    ' Same branch rule as in CalculateAllAnglesCalled: a straight point with a
                    ' straight neighbour on either side gets a full corner fillet.
                    If (SourceAlignment.Points(Index).Shape = 0 And SourceAlignment.Points(Index - 1).Shape = 0
                    ) Or (SourceAlignment.Points(Index).Shape = 0 And SourceAlignment.Points(Index + 1).Shape = 0) Then
                        Dim L1 As Double = Math.Sqrt((SourceAlignment.Points(Index - 1).Point.X - SourceAlignment.Points(Index).Point.X) ^ 2 + (SourceAlignment.Points(Index - 1).Point.Y - SourceAlignment.Points(Index).Point.Y) ^ 2)
                        Dim L2 As Double = Math.Sqrt((SourceAlignment.Points(Index + 1).Point.X - SourceAlignment.Points(Index).Point.X) ^ 2 + (SourceAlignment.Points(Index + 1).Point.Y - SourceAlignment.Points(Index).Point.Y) ^ 2)

                        ' Gap back to the last emitted point, which keeps a new fillet from
                        ' reaching behind the previous fillet's far tangent point.
                        Dim pointDistance As Double = GetDet2(SourceAlignment.Points(Index).Point, ResultAlignment.Points(ResultAlignment.Points.Count - 1).Point)

                        Angle1 = calculateangle(SourceAlignment.Points(Index - 1).Point, SourceAlignment.Points(Index).Point)
                        Angle2 = calculateangle(SourceAlignment.Points(Index + 1).Point, SourceAlignment.Points(Index).Point)

                        Angle3 = Angle2 - Angle1
                        If Not Angle1 = Angle2 Then
                            Dim DistanceMiniumum As Double = 0.0#
                            Dim mAngle As Double = Math.PI - Angle3
                            ' The triangle sides are twice Radius. With Radius 88 and a
                            ' right-angle turn, DistanceMiniumum = √(2 × 176² × (1 − cos π/2)) ≈
                            ' 248.9, so both legs and the gap must be at least that long.
                            Dim EAngle As Double = 2 * Radius
                            DistanceMiniumum = GetDet(mAngle, EAngle)
                            ' When the fillet does not fit, the failure text is stored and the
                            ' corner is kept as it is.
                            If DistanceMiniumum > L1 Or
                                DistanceMiniumum > L2 Or
                                DistanceMiniumum > pointDistance Then

                                CalculationString = "Calculation did " &
                                    "not succeed:" & vbCrLf
                                CalculationString += "The Setup of the help was not" & vbCrLf
                                CalculationString += "Succumbed and the tunnel will" & vbCrLf
                                CalculationString += "Exit the buildings."

                                calculationfailed = False
                                ResultAlignment.Points.Add(SourceAlignment.Points(Index).Clone)
                            Else

                                ' Tangent points lie DistanceMiniumum from the corner along Angle1
                                ' and Angle2. Their Z is the average of the corner's Z and the
                                ' neighbour's Z on that side.
                                Dim Point2A As SlabReinforcement.SlabPoint = GetCoords(SourceAlignment.Points(Index).Point, DistanceMiniumum, Angle1)

                                Dim Point2B As SlabReinforcement.SlabPoint = GetCoords(SourceAlignment.Points(Index).Point, DistanceMiniumum, Angle2)
                                Dim HeightDifferenceForPoint2A = (SourceAlignment.Points(Index).Point.Z + SourceAlignment.Points(Index - 1).Point.Z) / 2
                                Dim HeightDifferenceForPoint2B = (SourceAlignment.Points(Index).Point.Z + SourceAlignment.Points(Index + 1).Point.Z) / 2
                                Point2A.Z = HeightDifferenceForPoint2A
                                Point2B.Z = HeightDifferenceForPoint2B

                                Dim Point2AF = SourceAlignment.Points(Index).Point.Clone


                                Dim DF = Math.Sqrt((Point2A.X - SourceAlignment.Points(Index).Point.X) ^ 2 + (Point2A.Y - SourceAlignment.Points(Index).Point.Y) ^ 2)
                                Dim BC = Math.Sqrt((Point2B.X - SourceAlignment.Points(Index).Point.X) ^ 2 + (Point2B.Y - SourceAlignment.Points(Index).Point.Y) ^ 2)

                                Dim Slope1 As Double = -(Point2A.Y - Point2AF.Y) / (Point2A.X - Point2AF.X)
                                Dim Slope2 As Double = -(Point2B.Y - Point2AF.Y) / (Point2B.X - Point2AF.X)

                                Dim CI As Double = Point2A.Y - Slope1 * (Point2A.X)
                                Dim BI As Double = Point2B.Y - Slope1 * (Point2B.X)

                                Dim NewPoint1 As Double = (BI - CI) / (Slope1 - Slope2)
                                Dim NewPoint2 As Double = Slope1 * NewPoint1 + CI

                                Dim CD = Math.Sqrt((NewPoint1 - Point2A.X) ^ 2 + (NewPoint2 - Point2A.Y) ^ 2)
                                Dim AE = Math.Sqrt((NewPoint1 - Point2B.X) ^ 2 + (NewPoint2 - Point2B.Y) ^ 2)

                                Dim NewPoint As New SlabReinforcement.SlabPoint
                                Dim NewPoint2_3 As New SlabReinforcement.SlabPoint
                                NewPoint.X = (Point2A.X + Point2B.X) / 2
                                NewPoint.Y = (Point2A.Y + Point2B.Y) / 2
                                NewPoint2_3.X = NewPoint1
                                NewPoint2_3.Y = NewPoint2


                                Dim OldNewPoint = SourceAlignment.Points(Index).Point.Clone
                                ' The three appended clones are overwritten below; what matters is
                                ' their positions at Count − 3, Count − 2 and Count − 1.
                                For Counter = 1 To 3 Step 1
                                    ResultAlignment.Points.Add(SourceAlignment.Points(Index).Clone)
                                Next

                                ' The layout written here is what the second pass relies on:
                                ' Smoothing, then Circle1 (the original corner), then Smoothing,
                                ' with Shapes of source, 1 and 1.
                                ResultAlignment.Points(ResultAlignment.Points.Count - 3).Point = Point2A
                                ResultAlignment.Points(ResultAlignment.Points.Count - 2).Point = SourceAlignment.Points(Index).Point
                                ResultAlignment.Points(ResultAlignment.Points.Count - 1).Point = Point2B
                                ResultAlignment.Points(ResultAlignment.Points.Count - 1).Shape = 1
                                ResultAlignment.Points(ResultAlignment.Points.Count - 3).Shape = SourceAlignment.Points(Index).Shape
                                ResultAlignment.Points(ResultAlignment.Points.Count - 2).Shape = 1
                                ResultAlignment.Points(ResultAlignment.Points.Count - 2).Point.TAG = "Circle1"
                                ResultAlignment.Points(ResultAlignment.Points.Count - 3).Point.TAG = "Smoothing"
                                ResultAlignment.Points(ResultAlignment.Points.Count - 1).Point.TAG = "Smoothing"
                            End If
                        Else

                            ' Both neighbours lie on the same ray from the corner, so there is no
                            ' turn to round and the point is copied.
                            ResultAlignment.Points.Add(SourceAlignment.Points(Index).Clone)

                        End If
                    Else

                        ' A straight point followed by an arc point, with no straight neighbour.
                        ' Only the two legs limit the fillet here.
                        If SourceAlignment.Points(Index).Shape = 0 And SourceAlignment.Points(Index + 1).Shape = 1 Then
                            Dim L1 As Double = Math.Sqrt((SourceAlignment.Points(Index - 1).Point.X - SourceAlignment.Points(Index).Point.X) ^ 2 + (SourceAlignment.Points(Index - 1).Point.Y - SourceAlignment.Points(Index).Point.Y) ^ 2)
                            Dim L2 As Double = Math.Sqrt((SourceAlignment.Points(Index + 1).Point.X - SourceAlignment.Points(Index).Point.X) ^ 2 + (SourceAlignment.Points(Index + 1).Point.Y - SourceAlignment.Points(Index).Point.Y) ^ 2)
                            Angle1 = calculateangle(SourceAlignment.Points(Index - 1).Point, SourceAlignment.Points(Index).Point)
                            Angle2 = calculateangle(SourceAlignment.Points(Index + 1).Point, SourceAlignment.Points(Index).Point)

                            Angle3 = Angle2 - Angle1
                            If Not Angle1 = Angle2 Then

                                Dim DistanceMiniumum As Double = 0.0#
                                Dim mAngle As Double = Math.PI - Angle3
                                Dim EAngle As Double = 2 * Radius

                                DistanceMiniumum = GetDet(mAngle, EAngle)

                                ' On failure the point is kept and the same message is stored as
                                ' in the full-corner case.
                                If DistanceMiniumum > L1 Or DistanceMiniumum > L2 Then
                                    CalculationString = "Calculation did " &
                                     "not succeed:" & vbCrLf
                                    CalculationString += "The Setup of the help was not" & vbCrLf
                                    CalculationString += "Succumbed and the tunnel will" & vbCrLf
                                    CalculationString += "Exit the buildings."
                                    calculationfailed = False
                                    ResultAlignment.Points.Add(SourceAlignment.Points(Index).Clone)
                                Else


                                    Dim Point2 As SlabReinforcement.SlabPoint = GetCoords(SourceAlignment.Points(Index).Point, DistanceMiniumum, Angle1)
                                    Dim Point2_2 As SlabReinforcement.SlabPoint = GetCoords(SourceAlignment.Points(Index).Point, DistanceMiniumum, Angle2)

                                    Dim FirstNode = SourceAlignment.Points(Index).Point.Clone
                                    Point2.Z = (SourceAlignment.Points(Index).Point.Z + SourceAlignment.Points(Index - 1).Point.Z) / 2
                                    Point2_2.Z = (SourceAlignment.Points(Index).Point.Z + SourceAlignment.Points(Index + 1).Point.Z) / 2


                                    Dim DF = Math.Sqrt((Point2.X - SourceAlignment.Points(Index).Point.X) ^ 2 + (Point2.Y - SourceAlignment.Points(Index).Point.Y) ^ 2)
                                    Dim BC = Math.Sqrt((Point2_2.X - SourceAlignment.Points(Index).Point.X) ^ 2 + (Point2_2.Y - SourceAlignment.Points(Index).Point.Y) ^ 2)

                                    Dim Slope1 As Double = -(Point2.Y - FirstNode.Y) / (Point2.X - FirstNode.X)
                                    Dim Slope2 As Double = -(Point2_2.Y - FirstNode.Y) / (Point2_2.X - FirstNode.X)

                                    Dim CI As Double = Point2.Y - Slope1 * (Point2.X)
                                    Dim BI As Double = Point2_2.Y - Slope1 * (Point2_2.X)

                                    Dim NewPoint1 As Double = (BI - CI) / (Slope1 - Slope2)
                                    Dim NewPoint2 As Double = Slope1 * NewPoint1 + CI

                                    Dim CD = Math.Sqrt((NewPoint1 - Point2.X) ^ 2 + (NewPoint2 - Point2.Y) ^ 2)
                                    Dim AE = Math.Sqrt((NewPoint1 - Point2_2.X) ^ 2 + (NewPoint2 - Point2_2.Y) ^ 2)

                                    Dim NewPoint As New SlabReinforcement.SlabPoint
                                    Dim NewPoint2_3 As New SlabReinforcement.SlabPoint
                                    NewPoint.X = (Point2.X + Point2_2.X) / 2
                                    NewPoint.Y = (Point2.Y + Point2_2.Y) / 2
                                    NewPoint2_3.X = NewPoint1
                                    NewPoint2_3.Y = NewPoint2

                                    Dim Pivot = SourceAlignment.Points(Index).Point.Clone


                                    Dim PolyLine3 As New List(Of SlabReinforcement.SlabPoint)

                                    Dim PloyLine3Parital2 As New List(Of SlabReinforcement.SlabPoint)

                                    ' Arc through the two previous source points and the corner,
                                    ' used to find where the incoming arc meets the new fillet. A
                                    ' Nothing result means the point is copied.
                                    PolyLine3 = AlignmentModule.Alignment.ArcPoints(SourceAlignment.Points(Index - 2).Point, SourceAlignment.Points(Index).Point, SourceAlignment.Points(Index - 1).Point, 1, 42)

                                    If Not PolyLine3 Is Nothing Then
                                        ' Second arc from the third-to-last point of the first
                                        ' arc, through the corner, to Point2_2. If it is Nothing,
                                        ' a corner copy becomes the middle entry.
                                        PloyLine3Parital2 = AlignmentModule.Alignment.ArcPoints(PolyLine3(PolyLine3.Count - 3), Point2_2, SourceAlignment.Points(Index).Point, 1, 42)

                                        Dim arcPointDistance As Double = GetDet2(PolyLine3(PolyLine3.Count - 3), SourceAlignment.Points(Index).Point)
                                        Dim point2Distance As Double = GetDet2(SourceAlignment.Points(Index).Point, Point2_2)
                                        Dim prevPointDistance As Double = GetDet2(SourceAlignment.Points(Index).Point, SourceAlignment.Points(Index - 1).Point)
                                        Dim nextPointDistance As Double = GetDet2(SourceAlignment.Points(Index).Point, SourceAlignment.Points(Index + 1).Point)

                                        ' The three-point form is used only when the arc point
                                        ' lies inside the previous leg and Point2_2 lies beyond
                                        ' the next source point; otherwise the two-point form
                                        ' below is used.
                                        If arcPointDistance < prevPointDistance And point2Distance > nextPointDistance Then
                                            'Continue With the Angle Changes

                                            If Not PloyLine3Parital2 Is Nothing Then
                                                ' The middle point of the second arc becomes the
                                                ' Protection1 entry. CInt rounds half to even, so 43
                                                ' points give index 21 and 42 give 20.
                                                Dim NNodeforchangestart As Integer = CInt((PloyLine3Parital2.Count - 1) / 2)
                                                For CounterA = 1 To 3 Step 1
                                                    ResultAlignment.Points.Add(SourceAlignment.Points(Index).Clone)
                                                Next

                                                ResultAlignment.Points(ResultAlignment.Points.Count - 2).Point = PloyLine3Parital2(NNodeforchangestart)
                                            Else
                                                For CounterA = 1 To 3 Step 1
                                                    ResultAlignment.Points.Add(SourceAlignment.Points(Index).Clone)
                                                Next

                                                ResultAlignment.Points(ResultAlignment.Points.Count - 2).Point = SourceAlignment.Points(Index).Point.Clone

                                            End If

                                            ' Layout: arc point (source Shape, Smoothing), then
                                            ' Protection1 (Shape 1), then Point2_2 (Shape 0,
                                            ' Smoothing).
                                            ResultAlignment.Points(ResultAlignment.Points.Count - 3).Point = PolyLine3(PolyLine3.Count - 3)

                                            ResultAlignment.Points(ResultAlignment.Points.Count - 1).Point = Point2_2
                                            ResultAlignment.Points(ResultAlignment.Points.Count - 1).Shape = 0
                                            ResultAlignment.Points(ResultAlignment.Points.Count - 3).Shape = SourceAlignment.Points(Index).Shape
                                            ResultAlignment.Points(ResultAlignment.Points.Count - 2).Shape = 1
                                            ResultAlignment.Points(ResultAlignment.Points.Count - 2).Point.TAG = "Protection1"
                                            ResultAlignment.Points(ResultAlignment.Points.Count - 3).Point.TAG = "Smoothing"
                                            ResultAlignment.Points(ResultAlignment.Points.Count - 1).Point.TAG = "Smoothing"
                                        Else

                                            ' Two-point form: a corner copy as Protection1 with
                                            ' Shape 0, followed by Point2_2 as Smoothing.
                                            For CounterA = 1 To 2 Step 1
                                                ResultAlignment.Points.Add(SourceAlignment.Points(Index).Clone)
                                            Next

                                            ResultAlignment.Points(ResultAlignment.Points.Count - 2).Point = SourceAlignment.Points(Index).Point.Clone
                                            ResultAlignment.Points(ResultAlignment.Points.Count - 1).Point = Point2_2
                                            ResultAlignment.Points(ResultAlignment.Points.Count - 1).Shape = 0
                                            ResultAlignment.Points(ResultAlignment.Points.Count - 2).Shape = 0
                                            ResultAlignment.Points(ResultAlignment.Points.Count - 2).Point.TAG = "Protection1"
                                            ResultAlignment.Points(ResultAlignment.Points.Count - 1).Point.TAG = "Smoothing"
                                        End If
                                    Else
                                        ResultAlignment.Points.Add(SourceAlignment.Points(Index).Clone)
                                    End If


                                End If

                            End If

                        Else

                            ResultAlignment.Points.Add(SourceAlignment.Points(Index).Clone)
                        End If
                    End If
                Else
                    ' The last point and points that already carry a TAG are copied unchanged.
                    ResultAlignment.Points.Add(SourceAlignment.Points(Index).Clone)
                End If


            Next
        End If
        'End angle curve area
        For Index = 2 To ResultAlignment.Points.Count - 3 Step 1
            ' Pass two runs Index from 2 to Count − 3, so both Index − 2 and Index + 2 exist. Each
            ' Circle1 point is moved to the crossing of lines through its two tangent points.
            If ResultAlignment.Points(Index).Point.TAG = "Circle1" Then
                Dim AngleDifference As Double = 0.0#
                Dim AngleDifference1 As Double = 0.0#
                Dim AngleDifference2 As Double = 0.0#
                AngleDifference = calculateangle((ResultAlignment.Points(Index - 1).Point), (ResultAlignment.Points(Index - 2).Point))
                AngleDifference2 = calculateangle((ResultAlignment.Points(Index + 2).Point), (ResultAlignment.Points(Index + 1).Point))
                Dim Currentangle As Double = Math.PI * 5
                Dim CurrentAngle1 As Double = Math.PI * 5

                Dim CRC As New SlabReinforcement.SlabPoint
                Dim DRC As New SlabReinforcement.SlabPoint
                Dim AnglePoints As New List(Of SlabReinforcement.SlabPoint)


                ' Arc from tangent A to tangent B through the original corner. Its segments are
                ' compared with the two leg directions below.
                AnglePoints = AlignmentModule.Alignment.ArcPoints(ResultAlignment.Points(Index - 1).Point, ResultAlignment.Points(Index + 1).Point, ResultAlignment.Points(Index).Point, 1, 42)

                If Not AnglePoints Is Nothing Then
                    For Counter5 = 1 To (AnglePoints.Count - 1) Step 1

                        AngleDifference1 = calculateangle(AnglePoints(Counter5), AnglePoints(Counter5 - 1))

                        ' With a tolerance of 1e-7, an arc point is used only for an almost exact
                        ' direction match. Otherwise the tangent point itself stands in, which
                        ' keeps that line on its original leg.
                        If Math.Abs(AngleDifference1 - AngleDifference) < CurrentAngle1 Then
                            CurrentAngle1 = Math.Abs(AngleDifference1 - AngleDifference)
                            CRC = AnglePoints(Counter5)
                            If CurrentAngle1 > 0.0000001 Then
                                CRC = ResultAlignment.Points(Index - 1).Point.Clone
                            End If
                        End If

                        If Math.Abs(AngleDifference1 - AngleDifference2) < Currentangle Then
                            Currentangle = Math.Abs(AngleDifference1 - AngleDifference2)
                            ' DRC takes the start point of the matching segment (Counter5 − 1),
                            ' while CRC takes the end point (Counter5).
                            DRC = AnglePoints(Counter5 - 1)
                            If Currentangle > 0.0000001 Then
                                DRC = ResultAlignment.Points(Index + 1).Point.Clone
                            End If
                        End If
                    Next
                    Dim Point1C = ResultAlignment.Points(Index - 1).Point
                    Dim Point1D = ResultAlignment.Points(Index + 1).Point

                    ' Both slopes are dy/dx measured from the corner; a vertical direction yields
                    ' an infinite or NaN slope.
                    Dim M1 As Double = (CRC.Y - ResultAlignment.Points(Index).Point.Y) / (CRC.X - ResultAlignment.Points(Index).Point.X)
                    Dim M2 As Double = (DRC.Y - ResultAlignment.Points(Index).Point.Y) / (DRC.X - ResultAlignment.Points(Index).Point.X)
                    Dim B1 As Double = Point1C.Y - M1 * Point1C.X
                    Dim B2 As Double = Point1D.Y - M2 * Point1D.X
                    Dim X3 As Double = -(B1 - B2) / (M1 - M2)
                    Dim Y3 As Double = X3 * M1 + B1

                    ' A NaN crossing, such as one from 0/0 slopes, leaves the point untouched.
                    If Not Double.IsNaN(Y3) Then
                        ResultAlignment.Points(Index).Point.X = X3
                        ResultAlignment.Points(Index).Point.Y = Y3
                    End If

                End If


            End If

        Next

        ' Pass three over Protection1 points. Index + 3 must exist for the right-hand arc, hence
        ' the bound of Count − 4.
        For Index = 2 To ResultAlignment.Points.Count - 4 Step 1
            If ResultAlignment.Points(Index).Point.TAG = "Protection1" Then

                ' A straight next point means the outgoing direction comes from the segment toward
                ' Index + 2. The incoming direction comes from the last segment of the arc ending
                ' at Index − 1.
                If ResultAlignment.Points(Index + 1).Shape = 0 Then
                    Dim arcPoint00 As New List(Of SlabReinforcement.SlabPoint)
                    arcPoint00 = AlignmentModule.Alignment.ArcPoints(ResultAlignment.Points(Index - 1).Point, ResultAlignment.Points(Index + 1).Point, ResultAlignment.Points(Index).Point, 1, 42)
                    'Calculations for the left tangent shape
                    Dim arc01a As New List(Of SlabReinforcement.SlabPoint)
                    arc01a = AlignmentModule.Alignment.ArcPoints(ResultAlignment.Points(Index - 3).Point, ResultAlignment.Points(Index - 1).Point, ResultAlignment.Points(Index - 2).Point, 1, 42)
                    Dim AngleDifference As Double = 0.0#
                    Dim AngleDifference1 As Double = 0.0#
                    Dim AngleDifference2 As Double = 0.0#
                    AngleDifference = calculateangle(arc01a(arc01a.Count - 1), arc01a(arc01a.Count - 2))
                    AngleDifference2 = calculateangle((ResultAlignment.Points(Index + 2).Point), (ResultAlignment.Points(Index + 1).Point))
                    Dim Currentangle As Double = Math.PI * 5
                    Dim CurrentAngle1 As Double = Math.PI * 5

                    Dim CRC As New SlabReinforcement.SlabPoint
                    Dim DRC As New SlabReinforcement.SlabPoint

                    If Not arcPoint00 Is Nothing Then


                        For Counter5 = 1 To arcPoint00.Count - 1 Step 1
                            AngleDifference1 = calculateangle(arcPoint00(Counter5), arcPoint00(Counter5 - 1))

                            If Math.Abs(AngleDifference1 - AngleDifference) < CurrentAngle1 Then
                                CurrentAngle1 = Math.Abs(AngleDifference1 - AngleDifference)
                                CRC = arcPoint00(Counter5)
                                If CurrentAngle1 > 0.0000001 Then
                                    CRC = ResultAlignment.Points(Index - 1).Point
                                End If
                            End If

                            If Math.Abs(AngleDifference1 - AngleDifference2) < Currentangle Then
                                Currentangle = Math.Abs(AngleDifference1 - AngleDifference2)
                                DRC = arcPoint00(Counter5 - 1)
                                If Currentangle > 0.0000001 Then
                                    DRC = ResultAlignment.Points(Index + 1).Point
                                End If
                            End If
                        Next
                        Dim Point1C = ResultAlignment.Points(Index - 1).Point.Clone
                        Dim Point1D = ResultAlignment.Points(Index + 1).Point.Clone

                        Dim M1 As Double = (CRC.Y - ResultAlignment.Points(Index).Point.Y) / (CRC.X - ResultAlignment.Points(Index).Point.X)
                        Dim M2 As Double = (DRC.Y - ResultAlignment.Points(Index).Point.Y) / (DRC.X - ResultAlignment.Points(Index).Point.X)
                        Dim B1 As Double = Point1C.Y - M1 * Point1C.X
                        Dim B2 As Double = Point1D.Y - M2 * Point1D.X
                        Dim X3 As Double = -(B1 - B2) / (M1 - M2)
                        Dim Y3 As Double = X3 * M1 + B1
                        Dim CrossPoint As New SlabReinforcement.SlabPoint
                        CrossPoint.X = X3
                        CrossPoint.Y = Y3
                        Dim CrossDistance As Double = GetDet2(CrossPoint, ResultAlignment.Points(Index).Point)
                        Dim NeighbourDistance As Double = GetDet2(ResultAlignment.Points(Index + 1).Point, ResultAlignment.Points(Index - 1).Point)
                        ' The move is kept only if the crossing is closer to the point than its
                        ' two neighbours are to each other. With neighbours 50 apart, a crossing
                        ' 60 away is rejected.
                        If Not Double.IsNaN(Y3) AndAlso CrossDistance < NeighbourDistance Then
                            ResultAlignment.Points(Index).Point.X = X3
                            ResultAlignment.Points(Index).Point.Y = Y3
                        End If
                    End If

                Else
                    'Calculation for the smallest angle
                    Dim arcPoint00 As New List(Of SlabReinforcement.SlabPoint)
                    ' Both sides are arcs here: the directions come from the last segment of the
                    ' left arc and the first segment of the right arc.
                    arcPoint00 = AlignmentModule.Alignment.ArcPoints(ResultAlignment.Points(Index - 1).Point, ResultAlignment.Points(Index + 1).Point, ResultAlignment.Points(Index).Point, 1, 42)
                    'Calculations for the left tangent shape
                    Dim arc01a As New List(Of SlabReinforcement.SlabPoint)
                    arc01a = AlignmentModule.Alignment.ArcPoints(ResultAlignment.Points(Index - 3).Point, ResultAlignment.Points(Index - 1).Point, ResultAlignment.Points(Index - 2).Point, 1, 42)
                    'Calculations for the right tangent shape
                    Dim arc01b As New List(Of SlabReinforcement.SlabPoint)
                    arc01b = AlignmentModule.Alignment.ArcPoints(ResultAlignment.Points(Index + 1).Point, ResultAlignment.Points(Index + 3).Point, ResultAlignment.Points(Index + 2).Point, 1, 42)
                    Dim AngleDifference As Double = 0.0#
                    Dim AngleDifference1 As Double = 0.0#
                    Dim AngleDifference2 As Double = 0.0#
                    AngleDifference = calculateangle(arc01a(arc01a.Count - 1), arc01a(arc01a.Count - 2))
                    AngleDifference2 = calculateangle(arc01b(1), arc01b(0))
                    Dim Currentangle As Double = Math.PI * 5
                    Dim CurrentAngle1 As Double = Math.PI * 5

                    Dim CRC As New SlabReinforcement.SlabPoint
                    Dim DRC As New SlabReinforcement.SlabPoint

                    If Not arcPoint00 Is Nothing Then


                        For Counter5 = 1 To arcPoint00.Count - 1 Step 1
                            AngleDifference1 = calculateangle(arcPoint00(Counter5), arcPoint00(Counter5 - 1))

                            If Math.Abs(AngleDifference1 - AngleDifference) < CurrentAngle1 Then
                                CurrentAngle1 = Math.Abs(AngleDifference1 - AngleDifference)
                                CRC = arcPoint00(Counter5)
                                If CurrentAngle1 > 0.0000001 Then
                                    CRC = ResultAlignment.Points(Index - 1).Point
                                End If
                            End If

                            If Math.Abs(AngleDifference1 - AngleDifference2) < Currentangle Then
                                Currentangle = Math.Abs(AngleDifference1 - AngleDifference2)
                                DRC = arcPoint00(Counter5 - 1)
                                If Currentangle > 0.0000001 Then
                                    DRC = ResultAlignment.Points(Index + 1).Point
                                End If
                            End If
                        Next
                        Dim Point1C = ResultAlignment.Points(Index - 1).Point.Clone
                        Dim Point1D = ResultAlignment.Points(Index + 1).Point.Clone

                        Dim M1 As Double = (CRC.Y - ResultAlignment.Points(Index).Point.Y) / (CRC.X - ResultAlignment.Points(Index).Point.X)
                        Dim M2 As Double = (DRC.Y - ResultAlignment.Points(Index).Point.Y) / (DRC.X - ResultAlignment.Points(Index).Point.X)
                        Dim B1 As Double = Point1C.Y - M1 * Point1C.X
                        Dim B2 As Double = Point1D.Y - M2 * Point1D.X
                        Dim X3 As Double = -(B1 - B2) / (M1 - M2)
                        Dim Y3 As Double = X3 * M1 + B1
                        Dim CrossPoint As New SlabReinforcement.SlabPoint
                        CrossPoint.X = X3
                        CrossPoint.Y = Y3
                        Dim CrossDistance As Double = GetDet2(CrossPoint, ResultAlignment.Points(Index).Point)
                        Dim NeighbourDistance As Double = GetDet2(ResultAlignment.Points(Index + 1).Point, ResultAlignment.Points(Index - 1).Point)
                        If Not Double.IsNaN(Y3) AndAlso CrossDistance < NeighbourDistance Then
                            ResultAlignment.Points(Index).Point.X = X3
                            ResultAlignment.Points(Index).Point.Y = Y3
                        End If
                    End If

                End If

            End If
        Next


        ' Yes clears calculationfailed, so the OK handler then closes the form. No leaves it set,
        ' and the dialog stays open for another attempt.
        If calculationfailed Then
            Dim result As MsgBoxResult = MsgBox(CalculationString, MsgBoxStyle.YesNo, "Calulation Error")
            Select Case result
                Case MsgBoxResult.Yes
                    calculationfailed = False
                Case MsgBoxResult.No

            End Select


        End If
    End Sub

    ''' <summary>
    ''' Passes the difference vector Point1 − Point2 to GeometryHelpers.ATan2, so swapping the
    ''' arguments reverses the direction.
    ''' </summary>
    Friend Function calculateangle(ByRef Point1 As SlabReinforcement.SlabPoint, ByRef Point2 As SlabReinforcement.SlabPoint)

        Return (GeometryHelpers.ATan2((Point1.Y - Point2.Y), (Point1.X - Point2.X)))

    End Function

    ''' <summary>
    ''' Polar-to-Cartesian offset (Magnitude·cos Alpha, Magnitude·sin Alpha): 10 at π/2 gives about
    ''' (0, 10). Z is left at a new SlabPoint's default.
    ''' </summary>
    Friend Function GetVectors(ByRef Magnitude As Double, ByRef Alpha As Double)

        Dim TT As New SlabReinforcement.SlabPoint
        TT.X = (Magnitude * Math.Cos(Alpha))
        TT.Y = (Magnitude * Math.Sin(Alpha))

        Return TT
    End Function

    ''' <summary>
    ''' Adds the GetVectors offset to P1 and copies P1's Z, so the new point stays level with P1
    ''' until a caller sets Z.
    ''' </summary>
    Friend Function GetCoords(ByRef P1 As SlabReinforcement.SlabPoint, ByRef VMagntide As Double, ByRef VAngle As Double)
        Dim NP As New SlabReinforcement.SlabPoint
        Dim TT As SlabReinforcement.SlabPoint = GetVectors(VMagntide, VAngle)
        NP.X = TT.X + P1.X
        NP.Y = TT.Y + P1.Y
        NP.Z = P1.Z
        Return NP
    End Function

    ''' <summary>
    ''' Law of cosines for two sides of length HypD meeting at Angle: √(2H² − 2H² cos A) = 2H
    ''' sin(A/2). With HypD 176, A = π/3 gives 176, A = π gives 352 and A = 0 gives 0.
    ''' </summary>
    Friend Function GetDet(ByRef Angle As Double, ByRef HypD As Double)

        Return Math.Sqrt(2 * (HypD ^ 2) - 2 * (HypD ^ 2) * Math.Cos(Angle))

    End Function

    ''' <summary>
    ''' Planar distance with Z ignored, so (0, 0, 5) to (3, 4, 9) gives 5.
    ''' </summary>
    Friend Function GetDet2(ByRef Point1 As SlabReinforcement.SlabPoint, ByRef Point2 As SlabReinforcement.SlabPoint)
        Return Math.Sqrt((Point1.X - Point2.X) ^ 2 + (Point1.Y - Point2.Y) ^ 2)
    End Function

    ''' <summary>
    ''' For the preset indexes, getGauge changes GaugeTextBox, whose TextChanged handler recomputes
    ''' the radius; CalculateRadius then runs once more here.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles GaugeComboBox.SelectedIndexChanged
        getGauge(GaugeComboBox.SelectedIndex)
        CalculateRadius()
    End Sub

    ''' <summary>
    ''' Writes a default speed for the chosen shape. Unit systems other than 1 and 2, and shape
    ''' indexes above 1, leave the speed unchanged. The number is converted to text on assignment,
    ''' and SpeedTextBox.TextChanged then recomputes the radius.
    ''' </summary>
    Private Sub CBX_SHAPE_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ShapeComboBox.SelectedIndexChanged
        Select Case CountryLookup.Project3D.GeneralInfo.UnitSystem
            Case 1
                Select Case ShapeComboBox.SelectedIndex

                    Case 0
                        SpeedTextBox.Text = 2000.0#

                    Case 1
                        SpeedTextBox.Text = 55.0#
                    Case Else


                End Select

            Case 2
                Select Case ShapeComboBox.SelectedIndex

                    Case 0
                        SpeedTextBox.Text = 2
                    Case 1
                        SpeedTextBox.Text = 9
                    Case Else

                End Select

        End Select
    End Sub
    ''' <summary>
    ''' Fills speed, gauge, superelevation and cant for UnitSystem 1 and relabels the units. Each
    ''' assignment raises a TextChanged handler, but CalculateRadius only computes once all four
    ''' boxes hold text.
    ''' </summary>
    Private Sub GenerateEnglishSystem()

        SpeedTextBox.Text = 2000.0#
        GaugeTextBox.Text = 316.0#
        SuperelevationTextBox.Text = 18.0#
        CantTextBox.Text = 16000.0#
        RightTopLabel.Text = "m/sec"
        RightBottomLabel.Text = "MN"
        TopRightLabel.Text = "MN"
        LowerRightLabel.Text = "Euro dead loading"
        UpperRightLabel.Text = "Euro dead loading"
    End Sub
    ''' <summary>
    ''' Computes GSpeed² × Load / ((RTrack + Rail) × Gravity) after scaling GSpeed by 86 / 804. The
    ''' result is divided by 448 for UnitSystem 1, returned as is for 2, and for any other unit
    ''' system the initial 88 is returned.
    ''' </summary>
    Private Function CalcRadous(Optional GSpeed As Double = 70.0#, Optional Load As Double = 1435.0#, Optional Gravity As Double = 9.81, Optional RTrack As Double = 160.0#, Optional Rail As Double = 100.0#)
        Dim RR As Double = 88.0#
        Dim Result As Double = 88.0#


        ' The UnitSystem 1 case assigns each parameter to itself, so every unit system uses the
        ' values as passed.
        Select Case CountryLookup.Project3D.GeneralInfo.UnitSystem
            Case 1
                GSpeed = GSpeed
                Load = Load
                Rail = Rail
                RTrack = RTrack
            Case 2

            Case Else


        End Select

        GSpeed = GSpeed * 86.0# / 804.0#
        RR = GSpeed ^ 2 * Load / ((RTrack + Rail) * Gravity)
        Select Case CountryLookup.Project3D.GeneralInfo.UnitSystem
            Case 1
                Result = RR / 448
            Case 2
                Result = RR
            Case Else
        End Select

        Return Result
    End Function
    ''' <summary>
    ''' Recomputes Radius from the four text boxes: speed × 86 / 804, squared, times gauge, divided
    ''' by (superelevation + cant) × GravitationalPull. UnitSystem 2 example: speed 804 becomes 86,
    ''' and 86² = 7396; with gauge 1435 and superelevation and cant of 10 each, 7396 × 1435 / (20 ×
    ''' 1642) ≈ 323.2.
    ''' </summary>
    Private Sub CalculateRadius()
        ' All four boxes must hold some text. getnumbers then keeps only the digits and the first
        ' separator of each.
        If Not SpeedTextBox.Text = "" And Not GaugeTextBox.Text = "" And Not SuperelevationTextBox.Text = "" And Not CantTextBox.Text = "" Then
            Dim SpeedValue As Double = getnumbers(SpeedTextBox.Text)
            Dim GaugeValue As Double = getnumbers(GaugeTextBox.Text)
            Dim SuperelevationValue As Double = getnumbers(SuperelevationTextBox.Text)
            Dim CantValue As Double = getnumbers(CantTextBox.Text)
            Select Case CountryLookup.Project3D.GeneralInfo.UnitSystem
                Case 1
                    ' UnitSystem 1 scales speed by 3.28084 and the other three inputs by 0.224809
                    ' before the shared formula.
                    SpeedValue = 3.28084 * SpeedValue
                    GaugeValue = 0.224809 * GaugeValue
                    CantValue = 0.224809 * CantValue
                    SuperelevationValue = 0.224809 * SuperelevationValue
                Case 2

            End Select
            SpeedValue = SpeedValue * 86.0# / 804.0#
            ' If superelevation and cant sum to zero, the Double division yields infinity or NaN
            ' rather than an exception.
            Radius = SpeedValue ^ 2 * GaugeValue / ((SuperelevationValue + CantValue) * GravitationalPull)
            Select Case CountryLookup.Project3D.GeneralInfo.UnitSystem
                Case 1
                    ' For UnitSystem 1 the text box receives Radius / 448, while Radius keeps the
                    ' unscaled value until the box's TextChanged handler parses the new text back
                    ' into Radius. Unit systems other than 1 and 2 leave the box alone.
                    MinimumCurveRadius = Radius / 448
                    RadiusTextBox.Text = MinimumCurveRadius
                Case 2
                    MinimumCurveRadius = Radius
                    RadiusTextBox.Text = MinimumCurveRadius
            End Select

        End If
    End Sub
    ''' <summary>
    ''' Disables GaugeTextBox and re-enables it only for index 0, the free-entry choice. Indexes 1
    ''' to 4 write presets: for unit system 1, 56.5, 56.875, 66 and 63 go to both Gauge and the box;
    ''' for unit system 2, the box gets 1435, 2091, 1452 and 1668 and Gauge those values divided by
    ''' 1000. Other indexes leave the box disabled with its old value.
    ''' </summary>
    Public Sub getGauge(ByRef indexnumber As Integer)
        GaugeTextBox.Enabled = 0
        Select Case CountryLookup.Project3D.GeneralInfo.UnitSystem
            Case 1
                Select Case indexnumber
                    Case 0
                        GaugeTextBox.Enabled = 1
                    Case 1
                        Gauge = 4 * 12 + 8.5
                        GaugeTextBox.Text = 4 * 12 + 8.5
                    Case 2
                        Gauge = 4 * 12 + 8.875
                        GaugeTextBox.Text = 4 * 12 + 8.875
                    Case 3
                        Gauge = 5 * 12 + 6
                        GaugeTextBox.Text = 5 * 12 + 6
                    Case 4
                        Gauge = 5 * 12 + 3
                        GaugeTextBox.Text = 5 * 12 + 3
                End Select
            Case 2
                Select Case indexnumber
                    Case 0
                        GaugeTextBox.Enabled = 1
                    Case 1
                        Gauge = 1.435
                        GaugeTextBox.Text = 1435
                    Case 2
                        Gauge = 2.091
                        GaugeTextBox.Text = 2091
                    Case 3
                        Gauge = 1.452
                        GaugeTextBox.Text = 1452
                    Case 4
                        Gauge = 1.668
                        GaugeTextBox.Text = 1668
                End Select
            Case Else
        End Select

    End Sub
    ''' <summary>
    ''' Keeps the digits, turns the first '.' or ',' into '.', and drops everything else. For
    ''' example, "1,234.5 m" becomes "1.2345" and "-3" becomes "3". The result is a String that
    ''' callers convert implicitly to Double.
    ''' </summary>
    Private Function getnumbers(ByRef a As String)
        Dim NDecimal As Boolean = 0
        Dim Getstring As String = ""
        For Each tv In a
            If Char.IsDigit(tv) Then

                Getstring += tv

            ElseIf (tv = "." Or tv = ",") And NDecimal = 0 Then

                Getstring += "."
                NDecimal = True
            End If

        Next
        Return Getstring
    End Function

    Private Sub TextBox2_TextChanged(sender As Object, e As EventArgs) Handles RadiusTextBox.TextChanged
        Dim RadiusText As String = getnumbers(RadiusTextBox.Text)
        ' An empty filtered result leaves Radius unchanged, so clearing the box does not reset the
        ' fillet radius.
        If Not RadiusText = "" Then Radius = RadiusText
    End Sub

    Private Sub TextBox4_TextChanged(sender As Object, e As EventArgs)
        CalculateRadius()
    End Sub

    ''' <summary>
    ''' Each of the speed, gauge, superelevation and cant boxes recomputes the radius on every
    ''' change, so typing a number recomputes once per keystroke.
    ''' </summary>
    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles SpeedTextBox.TextChanged


        CalculateRadius()
    End Sub

    Private Sub TextBox5_TextChanged(sender As Object, e As EventArgs) Handles GaugeTextBox.TextChanged
        CalculateRadius()
    End Sub

    Private Sub TextBox6_TextChanged(sender As Object, e As EventArgs) Handles SuperelevationTextBox.TextChanged
        CalculateRadius()
    End Sub

    Private Sub TextBox7_TextChanged(sender As Object, e As EventArgs) Handles CantTextBox.TextChanged
        CalculateRadius()
    End Sub

    Private Sub Label9_Click(sender As Object, e As EventArgs) Handles TopRightLabel.Click

    End Sub
End Class
