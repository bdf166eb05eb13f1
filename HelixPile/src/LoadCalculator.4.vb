' Vehicle describes a multi-axle load by body dimensions, per-axle load, width, spacing and tandem
' flag, and by a placement per stage (active flag, X, Y, Z and rotation THETA in degrees).
' GenerateCoordinates turns these into the arrays AxleXBounds, AxleYBounds and AxleZValues,
' indexed by axle, wheel side 0 or 1, and stage; they hold each axle's two wheel points after
' rotation about the vehicle position. The wheel drawing and load routines read wheel positions
' from those arrays, so any change to axles or placement must be followed by GenerateCoordinates.
' The constructor, ReadXML, FromString and ModifyUnits call it themselves, while Copy copies the
' derived arrays directly. Persistence follows PointLoad's scheme: XML and a delimited text
' record.
Imports System.Drawing.Drawing2D
Imports System.Xml

Partial Module LoadCalculator

    ''' <summary>
    ''' The axle arrays (AxleLoad, AxleWidth, AxleOffset, IsTandem) share upper bound nAxles - 1,
    ''' and the stage arrays (IsActive, XCoords, YCoords, ZCoords, THETA) share one stage upper
    ''' bound. GenerateCoordinates takes the two bounds from AxleOffset and IsActive and indexes the
    ''' rest with them.
    ''' </summary>
    Public Class Vehicle

        Public name As String

        ''' <summary>
        ''' Body and wheel dimensions use the same length unit as the coordinates; ModifyUnits
        ''' scales all of them by U.L.
        ''' </summary>
        Public WheelDiameter As Double
        Public WheelThick As Double
        Public Width As Double
        Public Height As Double
        ''' <summary>
        ''' Lend and Lstart extend the body behind the last axle and ahead of the vehicle position;
        ''' Ltract and Lfront size the two blocks drawn for Type 1.
        ''' </summary>
        Public Lend As Double
        Public Lstart As Double
        Public Ltract As Double
        Public Lfront As Double

        ''' <summary>
        ''' ToString recomputes this from AxleOffset's length before writing, while ReadXML and
        ''' FromString take it from the stored text.
        ''' </summary>
        Public nAxles As Integer
        ''' <summary>
        ''' Per-axle load; the wall and grid routines split it equally between the axle's two
        ''' wheels.
        ''' </summary>
        Public AxleLoad() As Double
        ''' <summary>
        ''' Distance between an axle's two wheel points, centred on the vehicle X before rotation.
        ''' </summary>
        Public AxleWidth() As Double

        ''' <summary>
        ''' Spacing measured from the previous axle. GenerateCoordinates places axle a at YCoords
        ''' minus the sum of offsets 0 to a, so offsets {0, 95, 190} put the axles 0, 95 and 285
        ''' behind the vehicle position.
        ''' </summary>
        Public AxleOffset() As Double

        ''' <summary>
        ''' A True entry draws four wheels for that axle instead of two. It is kept in XML and by
        ''' Copy, but not in the text record.
        ''' </summary>
        Public IsTandem() As Boolean

        ''' <summary>
        ''' Selects the body outline in DrawPlan and DrawSection: 0 and 2 draw one block, 1 draws
        ''' front and rear blocks, and any other value draws no body.
        ''' </summary>
        Public Type As Integer

        Public IsActive() As Boolean
        Public XCoords() As Double
        Public YCoords() As Double
        Public ZCoords() As Double
        ''' <summary>
        ''' Rotation in degrees, converted to radians wherever it is used; ModifyUnits leaves it
        ''' unscaled.
        ''' </summary>
        Public THETA() As Double
        ''' <summary>
        ''' Derived wheel X positions per (axle, side, stage). They are not persisted to XML or
        ''' text; GenerateCoordinates rebuilds them.
        ''' </summary>
        Public AxleXBounds(,,) As Double
        Public AxleYBounds(,,) As Double
        ''' <summary>
        ''' Wheel elevations, equal for both sides and taken straight from the stage's ZCoords.
        ''' </summary>
        Public AxleZValues(,,) As Double
        Public SurfaceInfo As PathDetection.PathShape

        ''' <summary>
        ''' Creates axleCount axles (indexes 0 to axleCount - 1) and stages 0 to Nstages through
        ''' Redimension. It then sets fixed default dimensions, axle loads of 1, axle widths equal
        ''' to the body width, and offsets of 0, 95, 190 and so on, before GenerateCoordinates fills
        ''' the derived arrays. Stage placement starts inactive at the origin with no rotation. With
        ''' axleCount 0 the axle arrays are empty.
        ''' </summary>
        Sub New(ByVal axleCount As Integer,
                ByVal Nstages As Integer,
                ByVal vehicleName As String,
                ByVal [cType] As Integer,
                ByRef compositefactor As Integer)

            nAxles = axleCount
            Dim n As Integer = axleCount - 1
            Me.name = vehicleName
            Redimension(axleCount, Nstages)
            Type = [cType]
            WheelDiameter = 43
            WheelThick = 1
            Width = 92
            Lend = 92
            Lstart = 92
            Height = 95
            Ltract = 306
            Lfront = 85

            Dim i As Integer
            Dim a As Double = 95

            For i = 0 To n
                AxleLoad(i) = 1
                AxleWidth(i) = Width
                AxleOffset(i) = a * i
            Next i
            GenerateCoordinates()
        End Sub

        ''' <summary>
        ''' Leaves every array Nothing. The object becomes usable once ReadXML or FromString
        ''' supplies the arrays, because GenerateCoordinates reads AxleOffset and IsActive.
        ''' </summary>
        Sub New()

        End Sub

        ''' <summary>
        ''' Same layout as PointLoad's array writer, except that the container's ID attribute is
        ''' always the text MULTIPLE ITEMS. N = -1 with no items stands for a Nothing or empty
        ''' array.
        ''' </summary>
        Public Shared Sub WriteXMLarray(ByRef w As XmlWriter,
                                        ByRef U() As Vehicle,
                                        ByRef GENNAME As String,
                                        ByRef ID As String)
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", "MULTIPLE ITEMS")
            Dim N As Integer = -1
            If U IsNot Nothing Then N = U.GetUpperBound(0)
            w.WriteElementString("N", N)
            If N < 0 Then GoTo out
            For i = 0 To N
                U(i).WriteToXML(w, "Item", i)
            Next i

out:
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Items fill slots in document order after N has allocated N + 1 of them. Each starts from
        ''' the parameterless constructor and is completed by ReadXML.
        ''' </summary>
        Public Shared Sub ReadXMLarray(ByRef list As XmlNodeList,
                                       ByRef U() As Vehicle)

            Dim Nitems As Integer = -1
            Dim elemIndex As Integer = -1
            U = Nothing
            For Each xn As XmlNode In list

                Select Case xn.LocalName
                    Case "N"
                        Nitems = xn.InnerText
                        If Nitems < 0 Then Continue For
                        ReDim U(Nitems)
                    Case "Item"
                        elemIndex = elemIndex + 1
                        U(elemIndex) = New Vehicle()
                        U(elemIndex).ReadXML(xn.ChildNodes)
                End Select
            Next
        End Sub


        ''' <summary>
        ''' Stores inputs only. The derived wheel arrays are left out because ReadXML regenerates
        ''' them from the stored placement and axle data.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As XmlWriter,
                              ByRef GENNAME As String,
                              ByRef ID As String)
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)

            w.WriteElementString("name", name)

            w.WriteElementString("WheelDiameter", WheelDiameter)
            w.WriteElementString("WheelThick", WheelThick)
            w.WriteElementString("Width", Width)
            w.WriteElementString("Height", Height)
            w.WriteElementString("Lend", Lend)
            w.WriteElementString("Lstart", Lstart)
            w.WriteElementString("Ltract", Ltract)
            w.WriteElementString("Lfront", Lfront)
            w.WriteElementString("nAxles", nAxles)
            XmlStore.WriteDoubleArrayToXM(w, "AxleLoad", AxleLoad, "N")
            XmlStore.WriteDoubleArrayToXM(w, "AxleWidth", AxleWidth, "N")
            XmlStore.WriteDoubleArrayToXM(w, "AxleOffset", AxleOffset, "N")
            XmlStore.WriteBooleanArrayToXM(w, "IsTandem", IsTandem, "N")
            w.WriteElementString("Type", Type)
            XmlStore.WriteBooleanArrayToXM(w, "IsActive", IsActive, "N")
            XmlStore.WriteDoubleArrayToXM(w, "X", XCoords, "N")
            XmlStore.WriteDoubleArrayToXM(w, "Y", YCoords, "N")
            XmlStore.WriteDoubleArrayToXM(w, "Z", ZCoords, "N")
            XmlStore.WriteDoubleArrayToXM(w, "TH", THETA, "N")

            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Matches children by local name, converting text implicitly; absent tags keep the field's
        ''' current value. GenerateCoordinates runs after all tags, so the derived arrays use the
        ''' final values; it needs AxleOffset, AxleWidth, IsActive and the coordinate arrays present
        ''' with consistent bounds.
        ''' </summary>
        Public Sub ReadXML(ByRef list As XmlNodeList)

            For Each xn As XmlNode In list

                Select Case xn.LocalName
                    Case "name"
                        name = xn.InnerText
                    Case "WheelDiameter"
                        WheelDiameter = xn.InnerText
                    Case "WheelThick"
                        WheelThick = xn.InnerText
                    Case "Width"
                        Width = xn.InnerText
                    Case "Height"
                        Height = xn.InnerText
                    Case "Lend"
                        Lend = xn.InnerText
                    Case "Lstart"
                        Lstart = xn.InnerText
                    Case "Ltract"
                        Ltract = xn.InnerText
                    Case "Lfront"
                        Lfront = xn.InnerText
                    Case "nAxles"
                        ' nAxles is taken as stored and is not checked against AxleOffset's
                        ' length; the geometry uses AxleOffset's bound.
                        nAxles = xn.InnerText
                    Case "AxleLoad"
                        XmlStore.ReadDoubleArrayFromXML(xn, AxleLoad)
                    Case "AxleWidth"
                        XmlStore.ReadDoubleArrayFromXML(xn, AxleWidth)
                    Case "AxleOffset"
                        XmlStore.ReadDoubleArrayFromXML(xn, AxleOffset)
                    Case "IsTandem"
                        XmlStore.ReadBooleanArrayFromXML(xn, IsTandem)
                    Case "Type"
                        Type = xn.InnerText
                    Case "IsActive"
                        XmlStore.ReadBooleanArrayFromXML(xn, IsActive)
                    Case "X"
                        XmlStore.ReadDoubleArrayFromXML(xn, XCoords)
                    Case "Y"
                        XmlStore.ReadDoubleArrayFromXML(xn, YCoords)
                    Case "Z"
                        XmlStore.ReadDoubleArrayFromXML(xn, ZCoords)
                    Case "TH"
                        XmlStore.ReadDoubleArrayFromXML(xn, THETA)
                End Select
            Next
            GenerateCoordinates()

        End Sub

#Region "Coordinate Transformation from Member to Global Structure Coordinate System"

        ''' <summary>
        ''' Writes this vehicle's full state into V2. V2's axle arrays are resized to AxleOffset's
        ''' bound and its stage arrays to IsActive's bound, then every element is copied, so V2 ends
        ''' with its own arrays of the same shape. The derived arrays are re-created and copied
        ''' rather than regenerated; where the source array is Nothing, V2's newly created one stays
        ''' at zeros.
        ''' </summary>
        Public Sub Copy(ByRef V2 As Vehicle)

            V2.name = name
            V2.Type = Type
            V2.Height = Height
            V2.Lend = Lend
            V2.Lfront = Lfront
            V2.Lstart = Lstart
            V2.Ltract = Ltract

            V2.Width = Width
            V2.WheelDiameter = WheelDiameter
            V2.WheelThick = WheelThick
            V2.nAxles = nAxles

            Dim a As Integer
            Dim astart As Integer
            Dim i_stages, i_stages2 As Integer
            Dim j_DoubleStages As Integer

            ' AxleLoad, AxleWidth and IsTandem are read with AxleOffset's bound, and the stage
            ' arrays with IsActive's bound, so both groups must match those lengths.
            j_DoubleStages = IsActive.GetUpperBound(0)
            astart = AxleOffset.GetUpperBound(0)

            ReDim Preserve V2.AxleLoad(astart)
            ReDim Preserve V2.AxleWidth(astart)
            ReDim Preserve V2.AxleOffset(astart)
            ReDim Preserve V2.IsTandem(astart)
            ReDim Preserve V2.IsActive(j_DoubleStages)
            ReDim Preserve V2.XCoords(j_DoubleStages)
            ReDim Preserve V2.YCoords(j_DoubleStages)
            ReDim Preserve V2.ZCoords(j_DoubleStages)
            ReDim Preserve V2.THETA(j_DoubleStages)

            ' Plain ReDim gives V2 fresh zero-filled derived arrays of the source shape, replacing
            ' whatever V2 held.
            ReDim V2.AxleXBounds(astart, 1, j_DoubleStages)
            ReDim V2.AxleYBounds(astart, 1, j_DoubleStages)
            ReDim V2.AxleZValues(astart, 1, j_DoubleStages)
            For a = 0 To astart
                V2.AxleLoad(a) = AxleLoad(a)
                V2.AxleOffset(a) = AxleOffset(a)
                V2.AxleWidth(a) = AxleWidth(a)
                V2.IsTandem(a) = IsTandem(a)
            Next a

            For i_stages = 0 To j_DoubleStages
                V2.IsActive(i_stages) = IsActive(i_stages)
                V2.XCoords(i_stages) = XCoords(i_stages)
                V2.YCoords(i_stages) = YCoords(i_stages)
                V2.ZCoords(i_stages) = ZCoords(i_stages)
                V2.THETA(i_stages) = THETA(i_stages)
            Next i_stages

            For a = 0 To astart

                For i_stages2 = 0 To j_DoubleStages
                    If Not Me.AxleXBounds Is Nothing Then
                        V2.AxleXBounds(a, 0, i_stages2) = Me.AxleXBounds(a, 0, i_stages2)
                        V2.AxleXBounds(a, 1, i_stages2) = Me.AxleXBounds(a, 1, i_stages2)
                    End If
                    If Not Me.AxleYBounds Is Nothing Then
                        V2.AxleYBounds(a, 0, i_stages2) = Me.AxleYBounds(a, 0, i_stages2)
                        V2.AxleYBounds(a, 1, i_stages2) = Me.AxleYBounds(a, 1, i_stages2)
                    End If
                    If Not Me.AxleZValues Is Nothing Then
                        V2.AxleZValues(a, 0, i_stages2) = Me.AxleZValues(a, 0, i_stages2)
                        V2.AxleZValues(a, 1, i_stages2) = Me.AxleZValues(a, 1, i_stages2)
                    End If


                Next i_stages2
            Next a
        End Sub

        ''' <summary>
        ''' astart is an axle count and a is a stage upper bound, so Redimension(3, 2) gives axle
        ''' indexes 0 to 2 and stages 0 to 2. ReDim Preserve keeps values that remain in range. For
        ''' the three-dimensional arrays, Visual Basic lets ReDim Preserve change only the last
        ''' dimension, so a different axle count is accepted only while those arrays are Nothing.
        ''' </summary>
        Public Sub Redimension(ByRef astart As Integer, ByRef a As Integer)
            Dim i As Integer = astart - 1
            ReDim Preserve AxleLoad(i)
            ReDim Preserve AxleWidth(i)
            ReDim Preserve AxleOffset(i)
            ReDim Preserve IsTandem(i)
            ReDim Preserve IsActive(a)
            ReDim Preserve XCoords(a)
            ReDim Preserve YCoords(a)
            ReDim Preserve ZCoords(a)
            ReDim Preserve THETA(a)

            ReDim Preserve Me.AxleXBounds(i, 1, a)
            ReDim Preserve Me.AxleYBounds(i, 1, a)
            ReDim Preserve Me.AxleZValues(i, 1, a)

        End Sub

        ''' <summary>
        ''' Recomputes the wheel points for every stage and axle in two passes. The first builds
        ''' unrotated positions from the vehicle position, the cumulative offsets and the axle
        ''' widths. The second rotates each point by THETA about that stage's vehicle position.
        ''' </summary>
        Public Sub GenerateCoordinates()

            Dim a As Integer

            Dim astart As Integer
            Dim i_DoubleStages As Integer
            Dim i_stages As Integer

            astart = AxleOffset.GetUpperBound(0)
            i_DoubleStages = IsActive.GetUpperBound(0)

            ' Plain ReDim clears previous results, so the output depends only on the primary
            ' arrays.
            ReDim Me.AxleZValues(astart, 1, i_DoubleStages)
            ReDim Me.AxleXBounds(astart, 1, i_DoubleStages)
            ReDim Me.AxleYBounds(astart, 1, i_DoubleStages)

            Dim a_iD As Double

            For i_stages = 0 To i_DoubleStages
                ' The running sum restarts per stage; axle a sits at YCoords minus the offsets of
                ' axles 0 to a.
                a_iD = 0.0
                For a = 0 To astart
                    a_iD += AxleOffset(a)
                    Me.AxleYBounds(a, 0, i_stages) = YCoords(i_stages) - a_iD
                    Me.AxleYBounds(a, 1, i_stages) = YCoords(i_stages) - a_iD
                    ' Unrotated example: X 100, Y 500, axle width 92 and offsets {0, 95} put axle
                    ' 0's wheels at (54, 500) and (146, 500), and axle 1's at (54, 405) and (146,
                    ' 405).
                    Me.AxleXBounds(a, 0, i_stages) = XCoords(i_stages) - AxleWidth(a) * 0.5
                    Me.AxleXBounds(a, 1, i_stages) = XCoords(i_stages) + AxleWidth(a) * 0.5
                    ' Both wheels share the stage elevation; the rotation does not touch Z.
                    Me.AxleZValues(a, 0, i_stages) = ZCoords(i_stages)
                    Me.AxleZValues(a, 1, i_stages) = ZCoords(i_stages)
                Next a
            Next i_stages

            ' Scratch arrays for one stage. The points are copied out, handed to
            ' GeometryHelpers.Rotate_Coordinates with the stage's centre and angle, and the
            ' scratch values are copied back into the bounds.
            Dim ArrayX(astart, 1) As Double
            Dim ArrayY(astart, 1) As Double
            Dim thetaRad As Double

            For i_stages = 0 To i_DoubleStages
                ' THETA is in degrees, so 90 becomes π/2 radians.
                thetaRad = THETA(i_stages) * Math.PI / 180
                For a = 0 To astart
                    ArrayX(a, 0) = Me.AxleXBounds(a, 0, i_stages)
                    ArrayX(a, 1) = Me.AxleXBounds(a, 1, i_stages)
                    ArrayY(a, 0) = Me.AxleYBounds(a, 0, i_stages)
                    ArrayY(a, 1) = Me.AxleYBounds(a, 1, i_stages)

                    GeometryHelpers.Rotate_Coordinates(ArrayX(a, 0), ArrayY(a, 0), XCoords(i_stages), YCoords(i_stages), thetaRad)
                    GeometryHelpers.Rotate_Coordinates(ArrayX(a, 1), ArrayY(a, 1), XCoords(i_stages), YCoords(i_stages), thetaRad)
                Next a
                For a = 0 To astart
                    Me.AxleXBounds(a, 0, i_stages) = ArrayX(a, 0)
                    Me.AxleXBounds(a, 1, i_stages) = ArrayX(a, 1)
                    Me.AxleYBounds(a, 0, i_stages) = ArrayY(a, 0)
                    Me.AxleYBounds(a, 1, i_stages) = ArrayY(a, 1)
                Next a
            Next i_stages

        End Sub

#End Region


        ''' <summary>
        ''' Record for FromString: name and Type; Lstart, Lend, Lfront, Ltract, Width and Height;
        ''' WheelDiameter, WheelThick and nAxles; the stage upper bound; one load, offset and width
        ''' group per axle; then one active, X, Y, Z and THETA group per stage. Fields inside a
        ''' group end with tb, and each group's last field ends with the literal &lt;tb&gt;.
        ''' IsTandem and the derived arrays are not included.
        ''' </summary>
        Public Overloads Function ToString(ByRef tb As String) As String
            ToString = "" &
              name & tb &
              Type & "<tb>"

            ToString = ToString + "" &
              Lstart & tb &
              Lend & tb &
              Lfront & tb &
              Ltract & tb &
              Width & tb &
              Height & "<tb>"

            ' Resetting nAxles here keeps the written count equal to the number of axle groups
            ' that follow.
            nAxles = AxleOffset.GetUpperBound(0) + 1

            ToString += "" &
              WheelDiameter & tb &
              WheelThick & tb &
              nAxles & "<tb>"

            Dim i As Integer
            Dim a As Integer
            Dim n As Integer


            n = IsActive.GetUpperBound(0)
            ToString += n & "<tb>"

            a = AxleOffset.GetUpperBound(0)
            For i = 0 To a
                ToString += "" &
                AxleLoad(i) & tb &
                AxleOffset(i) & tb &
                AxleWidth(i) & "<tb>"
            Next i

            For i = 0 To n
                ToString += "" &
                IsActive(i) & tb &
                XCoords(i) & tb &
                YCoords(i) & tb &
                ZCoords(i) & tb &
                THETA(i) & "<tb>"

            Next i

        End Function

        ''' <summary>
        ''' Parses the layout ToString writes. Each field is the text from startindex to the next
        ''' separator match, and startindex then advances by the field length plus the fixed step
        ''' coded for that separator. startindex is ByRef, so on return it points past this record
        ''' for the next reader. Redimension sizes the arrays from the parsed axle count and stage
        ''' bound before they are filled, and GenerateCoordinates rebuilds the derived arrays at the
        ''' end.
        ''' </summary>
        Public Sub FromString(ByRef Str As String,
                              ByRef startindex As Integer,
                              ByRef tb As String,
                              ByRef UnitL As Double)
            Dim SubStr As String
            Dim index As Integer

            index = Str.IndexOf(tb, startindex)
            SubStr = Str.Substring(startindex, index - startindex)
            name = SubStr
            startindex = startindex + SubStr.Length + 1

            index = Str.IndexOf("<tb>", startindex)
            SubStr = Str.Substring(startindex, index - startindex)
            ' Text-to-number and text-to-Boolean conversions here are implicit and throw on bad
            ' text. No Try is present, so the error reaches the caller with startindex part-way
            ' through the record.
            Type = SubStr
            startindex = startindex + SubStr.Length + 2

            index = Str.IndexOf(tb, startindex)
            SubStr = Str.Substring(startindex, index - startindex)
            Lstart = SubStr
            startindex = startindex + SubStr.Length + 1

            index = Str.IndexOf(tb, startindex)
            SubStr = Str.Substring(startindex, index - startindex)
            Lend = SubStr
            startindex = startindex + SubStr.Length + 1

            index = Str.IndexOf(tb, startindex)
            SubStr = Str.Substring(startindex, index - startindex)
            Lfront = SubStr
            startindex = startindex + SubStr.Length + 1

            index = Str.IndexOf(tb, startindex)
            SubStr = Str.Substring(startindex, index - startindex)
            Ltract = SubStr
            startindex = startindex + SubStr.Length + 1

            index = Str.IndexOf(tb, startindex)
            SubStr = Str.Substring(startindex, index - startindex)
            Width = SubStr
            startindex = startindex + SubStr.Length + 1

            index = Str.IndexOf("<tb>", startindex)
            SubStr = Str.Substring(startindex, index - startindex)
            Height = SubStr
            startindex = startindex + SubStr.Length + 2

            index = Str.IndexOf(tb, startindex)
            SubStr = Str.Substring(startindex, index - startindex)
            WheelDiameter = SubStr
            startindex = startindex + SubStr.Length + 1

            index = Str.IndexOf(tb, startindex)
            SubStr = Str.Substring(startindex, index - startindex)
            WheelThick = SubStr
            startindex = startindex + SubStr.Length + 1

            index = Str.IndexOf("<tb>", startindex)
            SubStr = Str.Substring(startindex, index - startindex)
            nAxles = SubStr
            startindex = startindex + SubStr.Length + 2
            ' Last axle index: nAxles 3 gives 2, so the axle loop reads three groups.
            Dim i As Integer = nAxles - 1

            index = Str.IndexOf("<tb>", startindex)
            SubStr = Str.Substring(startindex, index - startindex)
            ' a is the stage upper bound written by ToString, so the stage loop reads a + 1
            ' groups.
            Dim a As Integer = SubStr
            startindex = startindex + SubStr.Length + 2

            ' Sizing happens before any element is written, so the loops below can index the
            ' resized arrays. IsTandem keeps whatever Redimension leaves, since the record does
            ' not carry it.
            Redimension(nAxles, a)

            For l = 0 To i
                index = Str.IndexOf(tb, startindex)
                SubStr = Str.Substring(startindex, index - startindex)
                AxleLoad(l) = SubStr
                startindex = startindex + SubStr.Length + 1

                index = Str.IndexOf(tb, startindex)
                SubStr = Str.Substring(startindex, index - startindex)
                AxleOffset(l) = SubStr
                startindex = startindex + SubStr.Length + 1

                index = Str.IndexOf("<tb>", startindex)
                SubStr = Str.Substring(startindex, index - startindex)
                AxleWidth(l) = SubStr
                startindex = startindex + SubStr.Length + 2
            Next l

            ' Each stage group is read in the order active flag, X, Y, Z, THETA.
            For l = 0 To a
                index = Str.IndexOf(tb, startindex)
                SubStr = Str.Substring(startindex, index - startindex)
                IsActive(l) = SubStr
                startindex = startindex + SubStr.Length + 1

                index = Str.IndexOf(tb, startindex)
                SubStr = Str.Substring(startindex, index - startindex)
                XCoords(l) = SubStr
                startindex = startindex + SubStr.Length + 1

                index = Str.IndexOf(tb, startindex)
                SubStr = Str.Substring(startindex, index - startindex)
                YCoords(l) = SubStr
                startindex = startindex + SubStr.Length + 1

                index = Str.IndexOf(tb, startindex)
                SubStr = Str.Substring(startindex, index - startindex)
                ZCoords(l) = SubStr
                startindex = startindex + SubStr.Length + 1

                index = Str.IndexOf("<tb>", startindex)
                SubStr = Str.Substring(startindex, index - startindex)
                THETA(l) = SubStr
                startindex = startindex + SubStr.Length + 2

            Next l

            GenerateCoordinates()
        End Sub

        ''' <summary>
        ''' Draws the body and wheels in plan for the clamped stage. Body corners are built around
        ''' the vehicle position, rotated by THETA about it, and mapped to pixels with X measured
        ''' from Xmin and Y flipped through Ymax. Wheels come from the derived bounds, so they
        ''' reflect the last GenerateCoordinates run.
        ''' </summary>
        Public Sub DrawPlan(ByRef g As Graphics,
                            ByRef V As Vehicle,
                            ByRef iStage As Integer,
                            ByRef d As GraphDrawing2.GraphSettings,
                            ByRef HBase As Integer,
                            ByRef VBase As Integer,
                            ByRef FACFORCE As Double,
                            ByRef FACOORD As Double,
                            ByRef i_UNIT As ProjectInfoHelper.ProjectInfo2)

            Dim myBrush As New HatchBrush(HatchStyle.ForwardDiagonal,
                                          Color.Yellow,
                                          Color.OrangeRed)
            Dim Pen As New Pen(Color.Red)
            Dim MyStringFont As New Font("Arial", 5, FontStyle.Bold)

            Dim i, ia, j As Integer
            Dim Xp(), yP() As Integer
            Dim zero, theta As Double
            Dim CX(), CY() As Double
            Dim stringBrush As SolidBrush = New SolidBrush(Color.LightGray)

            ia = Math.Min(iStage, V.IsActive.GetUpperBound(0))
            ' For an inactive stage, the body hatch, pen and wheel fill switch to muted colours.
            If V.IsActive(ia) = False Then
                myBrush = New HatchBrush(HatchStyle.WideDownwardDiagonal, Color.LightGray, Color.Empty)
                stringBrush.Color = Color.Black
                Pen.Color = Color.LightGray
                stringBrush.Color = Color.BlanchedAlmond
            End If
            Dim MyPath As GraphicsPath = New GraphicsPath
            Dim MyPath2 As GraphicsPath = New GraphicsPath

            Select Case V.Type
                Case 0
                    ReDim Xp(3)
                    ReDim yP(3)
                    ReDim CX(3)
                    ReDim CY(3)

                    ' Type 0 block: Width wide, running from Lstart ahead of the position back
                    ' past the summed offsets and Lend. With Y 500, Lstart 92, offsets summing to
                    ' 95 and Lend 92, CY(0) is 592 and CY(2) is 592 - 95 - 92 - 92 = 313. That is
                    ' Lend behind the last axle at 405.
                    CX(0) = V.XCoords(ia) + V.Width * 0.5
                    CY(0) = V.YCoords(ia) + V.Lstart
                    CX(1) = V.XCoords(ia) - V.Width * 0.5
                    CY(1) = CY(0)
                    zero = 0.0
                    For i = 0 To V.AxleOffset.GetUpperBound(0)
                        zero += V.AxleOffset(i)
                    Next i
                    CY(2) = CY(0) - zero - V.Lstart - V.Lend
                    CY(3) = CY(2)
                    CX(2) = CX(1)
                    CX(3) = CX(0)

                    theta = V.THETA(ia) * Math.PI / 180
                    GeometryHelpers.Rotate_CoordinatesMult(CX, CY, V.XCoords(ia), V.YCoords(ia), theta)

                    For i = 0 To 3
                        Xp(i) = CInt(HBase + (CX(i) - d.Xmin) * d.XScale)
                        yP(i) = CInt(VBase + (d.Ymax - CY(i)) * d.YScale)
                    Next i
                    i = 0 : MyPath.AddLine(Xp(i), yP(i), Xp(i + 1), yP(i + 1))
                    i = 1 : MyPath.AddLine(Xp(i), yP(i), Xp(i + 1), yP(i + 1))
                    i = 2 : MyPath.AddLine(Xp(i), yP(i), Xp(i + 1), yP(i + 1))
                    ' The fourth segment returns to corner 0, closing the rectangle.
                    i = 3 : MyPath.AddLine(Xp(i), yP(i), Xp(0), yP(0))
                    g.FillPath(myBrush, MyPath)
                    g.DrawPath(Pen, MyPath)

                Case 1
                    ReDim Xp(3)
                    ReDim yP(3)
                    ReDim CX(3)
                    ReDim CY(3)

                    CX(0) = V.XCoords(ia) + V.Width * 0.5
                    CY(0) = V.YCoords(ia) + V.Lstart
                    CX(1) = V.XCoords(ia) - V.Width * 0.5
                    CY(1) = CY(0)
                    ' Type 1 front block: Lfront long, starting Lstart ahead of the position.
                    CY(2) = CY(0) - V.Lfront
                    CY(3) = CY(2)
                    CX(2) = CX(1)
                    CX(3) = CX(0)
                    theta = V.THETA(ia) * Math.PI / 180
                    GeometryHelpers.Rotate_CoordinatesMult(CX, CY, V.XCoords(ia), V.YCoords(ia), theta)

                    For i = 0 To 3
                        Xp(i) = CInt(HBase + (CX(i) - d.Xmin) * d.XScale)
                        yP(i) = CInt(VBase + (d.Ymax - CY(i)) * d.YScale)
                    Next i
                    i = 0 : MyPath.AddLine(Xp(i), yP(i), Xp(i + 1), yP(i + 1))
                    i = 1 : MyPath.AddLine(Xp(i), yP(i), Xp(i + 1), yP(i + 1))
                    i = 2 : MyPath.AddLine(Xp(i), yP(i), Xp(i + 1), yP(i + 1))
                    i = 3 : MyPath.AddLine(Xp(i), yP(i), Xp(0), yP(0))
                    g.FillPath(myBrush, MyPath)
                    g.DrawPath(Pen, MyPath)
                    ' Reset clears the front block so the same path can hold the rear block.
                    MyPath.Reset()

                    zero = 0.0
                    For i = 0 To V.AxleOffset.GetUpperBound(0)
                        zero += V.AxleOffset(i)
                    Next i

                    ' Rear block: ends Lend behind the last axle and extends Ltract forward from
                    ' there.
                    CX(0) = V.XCoords(ia) + V.Width * 0.5
                    CY(0) = V.YCoords(ia) - zero + V.Ltract - V.Lend
                    CX(1) = V.XCoords(ia) - V.Width * 0.5
                    CY(1) = CY(0)
                    CY(2) = V.YCoords(ia) - zero - V.Lend
                    CY(3) = CY(2)
                    CX(2) = CX(1)
                    CX(3) = CX(0)


                    theta = V.THETA(ia) * Math.PI / 180
                    GeometryHelpers.Rotate_CoordinatesMult(CX, CY, V.XCoords(ia), V.YCoords(ia), theta)

                    For i = 0 To 3
                        Xp(i) = CInt(HBase + (CX(i) - d.Xmin) * d.XScale)
                        yP(i) = CInt(VBase + (d.Ymax - CY(i)) * d.YScale)
                    Next i
                    i = 0 : MyPath.AddLine(Xp(i), yP(i), Xp(i + 1), yP(i + 1))
                    i = 1 : MyPath.AddLine(Xp(i), yP(i), Xp(i + 1), yP(i + 1))
                    i = 2 : MyPath.AddLine(Xp(i), yP(i), Xp(i + 1), yP(i + 1))
                    i = 3 : MyPath.AddLine(Xp(i), yP(i), Xp(0), yP(0))
                    g.FillPath(myBrush, MyPath)
                    g.DrawPath(Pen, MyPath)


                Case 2
                    ReDim Xp(3)
                    ReDim yP(3)
                    ReDim CX(3)
                    ReDim CY(3)

                    ' Type 2 uses the same single-block outline as Type 0.
                    CX(0) = V.XCoords(ia) + V.Width * 0.5
                    CY(0) = V.YCoords(ia) + V.Lstart
                    CX(1) = V.XCoords(ia) - V.Width * 0.5
                    CY(1) = CY(0)
                    zero = 0.0
                    For i = 0 To V.AxleOffset.GetUpperBound(0)
                        zero += V.AxleOffset(i)
                    Next i
                    CY(2) = CY(0) - zero - V.Lstart - V.Lend
                    CY(3) = CY(2)
                    CX(2) = CX(1)
                    CX(3) = CX(0)

                    theta = V.THETA(ia) * Math.PI / 180
                    GeometryHelpers.Rotate_CoordinatesMult(CX, CY, V.XCoords(ia), V.YCoords(ia), theta)

                    For i = 0 To 3
                        Xp(i) = CInt(HBase + (CX(i) - d.Xmin) * d.XScale)
                        yP(i) = CInt(VBase + (d.Ymax - CY(i)) * d.YScale)
                    Next i
                    i = 0 : MyPath.AddLine(Xp(i), yP(i), Xp(i + 1), yP(i + 1))
                    i = 1 : MyPath.AddLine(Xp(i), yP(i), Xp(i + 1), yP(i + 1))
                    i = 2 : MyPath.AddLine(Xp(i), yP(i), Xp(i + 1), yP(i + 1))
                    i = 3 : MyPath.AddLine(Xp(i), yP(i), Xp(0), yP(0))
                    g.FillPath(myBrush, MyPath)
                    g.DrawPath(Pen, MyPath)

            End Select

            ' Wheels on a plain axle: a crimson bar AxleWidth long and 0.7 wheel diameters thick
            ' between the two wheel points, plus one wheel rectangle at each point.
            theta = V.THETA(ia) * Math.PI / 180
            For i = 0 To V.AxleOffset.GetUpperBound(0)
                If Not V.IsTandem(i) Then
                    PlanRenderer2.DrawPlan_Rect(g, V.AxleWidth(i), V.WheelDiameter * 0.7,
                                                0.5 * (V.AxleXBounds(i, 0, ia) + V.AxleXBounds(i, 1, ia)),
                                                0.5 * (V.AxleYBounds(i, 0, ia) + V.AxleYBounds(i, 1, ia)),
                                                theta, d, HBase, VBase, Pen, System.Drawing.Brushes.Crimson)
                    PlanRenderer2.DrawPlan_Rect(g, V.WheelThick, V.WheelDiameter,
                                                V.AxleXBounds(i, 0, ia), V.AxleYBounds(i, 0, ia),
                                                theta, d, HBase, VBase, Pen, stringBrush)
                    PlanRenderer2.DrawPlan_Rect(g, V.WheelThick, V.WheelDiameter,
                                                V.AxleXBounds(i, 1, ia), V.AxleYBounds(i, 1, ia),
                                                theta, d, HBase, VBase, Pen, stringBrush)
                Else
                    ' Tandem axles split each wheel point into two wheels set 3.25 wheel
                    ' thicknesses either side along the rotated X direction (cos θ, sin θ), and
                    ' the bar is widened by 4.6 wheel thicknesses.
                    CX(0) = V.AxleXBounds(i, 0, ia) + 3.25 * V.WheelThick * Math.Cos(theta)
                    CY(0) = V.AxleYBounds(i, 0, ia) + 3.25 * V.WheelThick * Math.Sin(theta)
                    CX(1) = V.AxleXBounds(i, 0, ia) - 3.25 * V.WheelThick * Math.Cos(theta)
                    CY(1) = V.AxleYBounds(i, 0, ia) - 3.25 * V.WheelThick * Math.Sin(theta)
                    CX(2) = V.AxleXBounds(i, 1, ia) + 3.25 * V.WheelThick * Math.Cos(theta)
                    CY(2) = V.AxleYBounds(i, 1, ia) + 3.25 * V.WheelThick * Math.Sin(theta)
                    CX(3) = V.AxleXBounds(i, 1, ia) - 3.25 * V.WheelThick * Math.Cos(theta)
                    CY(3) = V.AxleYBounds(i, 1, ia) - 3.25 * V.WheelThick * Math.Sin(theta)


                    PlanRenderer2.DrawPlan_Rect(g, V.AxleWidth(i) + 4.6 * V.WheelThick, V.WheelDiameter * 0.7,
                                                0.5 * (V.AxleXBounds(i, 0, ia) + V.AxleXBounds(i, 1, ia)),
                                                0.5 * (V.AxleYBounds(i, 0, ia) + V.AxleYBounds(i, 1, ia)),
                                                theta, d, HBase, VBase, Pen, System.Drawing.Brushes.Crimson)
                    For j = 0 To 3
                        PlanRenderer2.DrawPlan_Rect(g, V.WheelThick, V.WheelDiameter, CX(j), CY(j),
                                                    theta, d, HBase, VBase, Pen, stringBrush)
                    Next j
                End If

            Next i

        End Sub


        ''' <summary>
        ''' Draws the vehicle in elevation for the clamped stage. Each body block spans horizontally
        ''' from the minimum to the maximum X of its rotated plan corners, so a rotated vehicle
        ''' looks wider. Vertically it spans from the stage Z plus 17.5 wheel diameters to the stage
        ''' Z plus Height. Wheels and axle bars sit at the derived wheel X positions and elevations.
        ''' </summary>
        Public Sub DrawSection(ByRef g As Graphics,
                               ByRef V As Vehicle,
                               ByRef iStage As Integer,
                               ByRef d As GraphDrawing2.GraphSettings,
                               ByRef HBase As Integer,
                               ByRef VBase As Integer,
                               ByRef FACFORCE As Double,
                               ByRef FACOORD As Double,
                               ByRef i_UNIT As ProjectInfoHelper.ProjectInfo2)

            Dim myBrush As New HatchBrush(HatchStyle.ForwardDiagonal,
                                          Color.Yellow,
                                          Color.OrangeRed)
            Dim Pen As New Pen(Color.Red)
            Dim MyStringFont As New Font("Arial", 5, FontStyle.Bold)

            Dim i, ia, j As Integer
            Dim Xp(), yP() As Integer
            Dim zero, theta As Double
            Dim CX(), CY() As Double
            Dim stringBrush As SolidBrush = New SolidBrush(Color.LightGray)

            ia = Math.Min(iStage, V.IsActive.GetUpperBound(0))
            If V.IsActive(ia) = False Then
                myBrush = New HatchBrush(HatchStyle.WideDownwardDiagonal, Color.LightGray, Color.Empty)
                stringBrush.Color = Color.Black
                Pen.Color = Color.LightGray
                stringBrush.Color = Color.BlanchedAlmond
            End If
            Dim vbase1, vbase2 As Double
            Dim CXmin, CXmax As Double
            Dim xmin, xmax As Integer
            Dim MyPath As GraphicsPath = New GraphicsPath
            Dim MyPath2 As GraphicsPath = New GraphicsPath

            Select Case V.Type
                Case 0
                    ReDim Xp(3)
                    ReDim yP(3)
                    ReDim CX(3)
                    ReDim CY(3)
                    CX(0) = V.XCoords(ia) + V.Width * 0.5
                    CY(0) = V.YCoords(ia) + V.Lstart
                    CX(1) = V.XCoords(ia) - V.Width * 0.5
                    CY(1) = CY(0)

                    zero = 0.0
                    For i = 0 To V.AxleOffset.GetUpperBound(0)
                        zero += V.AxleOffset(i)
                    Next i
                    CY(2) = CY(0) - zero - V.Lstart - V.Lend
                    CY(3) = CY(2)
                    CX(2) = CX(1)
                    CX(3) = CX(0)
                    vbase1 = ZCoords(ia) + 17.5 * WheelDiameter
                    vbase2 = ZCoords(ia) + Height

                    theta = V.THETA(ia) * Math.PI / 180
                    GeometryHelpers.Rotate_CoordinatesMult(CX, CY, V.XCoords(ia), V.YCoords(ia), theta)
                    ' Only the X extremes of the rotated corners matter in elevation; Y is not
                    ' projected.
                    CXmin = GeometryHelpers.Array_FindMin(CX)
                    CXmax = GeometryHelpers.Array_FindMax(CX)
                    xmin = CInt(HBase + (CXmin - d.Xmin) * d.XScale)
                    xmax = CInt(HBase + (CXmax - d.Xmin) * d.XScale)
                    For i = 0 To 3
                        Xp(i) = CInt(HBase + (CX(i) - d.Xmin) * d.XScale)
                    Next i
                    ' Both heights are flipped through Ymax as in the plan view, so higher
                    ' elevations plot nearer the top.
                    yP(0) = CInt(VBase + (d.Ymax - vbase1) * d.YScale)
                    yP(1) = CInt(VBase + (d.Ymax - vbase2) * d.YScale)
                    MyPath.AddLine(xmin, yP(0), xmax, yP(0))
                    MyPath.AddLine(xmax, yP(0), xmax, yP(1))
                    MyPath.AddLine(xmax, yP(1), xmin, yP(1))
                    MyPath.AddLine(xmin, yP(0), xmin, yP(0))
                    g.FillPath(myBrush, MyPath)
                    g.DrawPath(Pen, MyPath)
                Case 1
                    ReDim Xp(3)
                    ReDim yP(3)
                    ReDim CX(3)
                    ReDim CY(3)

                    CX(0) = V.XCoords(ia) + V.Width * 0.5
                    CY(0) = V.YCoords(ia) + V.Lstart
                    CX(1) = V.XCoords(ia) - V.Width * 0.5
                    CY(1) = CY(0)
                    CY(2) = CY(0) - V.Lfront
                    CY(3) = CY(2)
                    CX(2) = CX(1)
                    CX(3) = CX(0)
                    vbase1 = ZCoords(ia) + 17.5 * WheelDiameter
                    vbase2 = ZCoords(ia) + Height

                    theta = V.THETA(ia) * Math.PI / 180
                    GeometryHelpers.Rotate_CoordinatesMult(CX, CY, V.XCoords(ia), V.YCoords(ia), theta)
                    CXmin = GeometryHelpers.Array_FindMin(CX)
                    CXmax = GeometryHelpers.Array_FindMax(CX)
                    xmin = CInt(HBase + (CXmin - d.Xmin) * d.XScale)
                    xmax = CInt(HBase + (CXmax - d.Xmin) * d.XScale)
                    For i = 0 To 3
                        Xp(i) = CInt(HBase + (CX(i) - d.Xmin) * d.XScale)
                    Next i
                    yP(0) = CInt(VBase + (d.Ymax - vbase1) * d.YScale)
                    yP(1) = CInt(VBase + (d.Ymax - vbase2) * d.YScale)
                    MyPath.AddLine(xmin, yP(0), xmax, yP(0))
                    MyPath.AddLine(xmax, yP(0), xmax, yP(1))
                    MyPath.AddLine(xmax, yP(1), xmin, yP(1))
                    MyPath.AddLine(xmin, yP(0), xmin, yP(0))
                    g.FillPath(myBrush, MyPath)
                    g.DrawPath(Pen, MyPath)
                    g.FillPath(myBrush, MyPath)
                    g.DrawPath(Pen, MyPath)

                    MyPath.Reset()

                    zero = 0.0
                    For i = 0 To V.AxleOffset.GetUpperBound(0)
                        zero += V.AxleOffset(i)
                    Next i

                    CX(0) = V.XCoords(ia) + V.Width * 0.5
                    CY(0) = V.YCoords(ia) - zero + V.Ltract - V.Lend
                    CX(1) = V.XCoords(ia) - V.Width * 0.5
                    CY(1) = CY(0)
                    CY(2) = V.YCoords(ia) - zero - V.Lend
                    CY(3) = CY(2)
                    CX(2) = CX(1)
                    CX(3) = CX(0)

                    vbase1 = ZCoords(ia) + 17.5 * WheelDiameter
                    vbase2 = ZCoords(ia) + Height

                    theta = V.THETA(ia) * Math.PI / 180
                    GeometryHelpers.Rotate_CoordinatesMult(CX, CY, V.XCoords(ia), V.YCoords(ia), theta)
                    CXmin = GeometryHelpers.Array_FindMin(CX)
                    CXmax = GeometryHelpers.Array_FindMax(CX)
                    xmin = CInt(HBase + (CXmin - d.Xmin) * d.XScale)
                    xmax = CInt(HBase + (CXmax - d.Xmin) * d.XScale)
                    For i = 0 To 3
                        Xp(i) = CInt(HBase + (CX(i) - d.Xmin) * d.XScale)
                    Next i

                    yP(0) = CInt(VBase + (d.Ymax - vbase1) * d.YScale)
                    yP(1) = CInt(VBase + (d.Ymax - vbase2) * d.YScale)
                    MyPath.AddLine(xmin, yP(0), xmax, yP(0))
                    MyPath.AddLine(xmax, yP(0), xmax, yP(1))
                    MyPath.AddLine(xmax, yP(1), xmin, yP(1))
                    MyPath.AddLine(xmin, yP(0), xmin, yP(0))
                    g.FillPath(myBrush, MyPath)
                    g.DrawPath(Pen, MyPath)

                Case 2
                    ReDim Xp(3)
                    ReDim yP(3)
                    ReDim CX(3)
                    ReDim CY(3)

                    CX(0) = V.XCoords(ia) + V.Width * 0.5
                    CY(0) = V.YCoords(ia) + V.Lstart
                    CX(1) = V.XCoords(ia) - V.Width * 0.5
                    CY(1) = CY(0)
                    zero = 0.0
                    For i = 0 To V.AxleOffset.GetUpperBound(0)
                        zero += V.AxleOffset(i)
                    Next i
                    CY(2) = CY(0) - zero - V.Lstart - V.Lend
                    CY(3) = CY(2)
                    CX(2) = CX(1)
                    CX(3) = CX(0)
                    vbase1 = ZCoords(ia) + 17.5 * WheelDiameter
                    vbase2 = ZCoords(ia) + Height

                    theta = V.THETA(ia) * Math.PI / 180
                    GeometryHelpers.Rotate_CoordinatesMult(CX, CY, V.XCoords(ia), V.YCoords(ia), theta)
                    CXmin = GeometryHelpers.Array_FindMin(CX)
                    CXmax = GeometryHelpers.Array_FindMax(CX)
                    xmin = CInt(HBase + (CXmin - d.Xmin) * d.XScale)
                    xmax = CInt(HBase + (CXmax - d.Xmin) * d.XScale)
                    For i = 0 To 3
                        Xp(i) = CInt(HBase + (CX(i) - d.Xmin) * d.XScale)
                    Next i
                    yP(0) = CInt(VBase + (d.Ymax - vbase1) * d.YScale)
                    yP(1) = CInt(VBase + (d.Ymax - vbase2) * d.YScale)
                    MyPath.AddLine(xmin, yP(0), xmax, yP(0))
                    MyPath.AddLine(xmax, yP(0), xmax, yP(1))
                    MyPath.AddLine(xmax, yP(1), xmin, yP(1))
                    MyPath.AddLine(xmin, yP(0), xmin, yP(0))
                    g.FillPath(myBrush, MyPath)
                    g.DrawPath(Pen, MyPath)
                    g.FillPath(myBrush, MyPath)
                    g.DrawPath(Pen, MyPath)
            End Select

            theta = V.THETA(ia) * Math.PI / 180
            ' Active vehicles draw wheels with a dark grey outline and light grey fill; inactive
            ' ones keep the muted colours set above.
            If V.IsActive(ia) = True Then
                Pen.Color = Color.DarkGray
                stringBrush.Color = Color.LightGray
            End If
            For i = 0 To V.AxleOffset.GetUpperBound(0)
                If Not V.IsTandem(i) Then

                    ' The axle bar is drawn in the X-elevation plane with angle 0, centred between
                    ' the wheels and raised half a wheel diameter above the wheel elevation.
                    PlanRenderer2.DrawPlan_Rect(g, V.AxleWidth(i),
                                                V.WheelDiameter * 0.7,
                                                0.5 * (V.AxleXBounds(i, 0, ia) + V.AxleXBounds(i, 1, ia)),
                                                V.AxleZValues(i, 0, ia) + 0.5 * V.WheelDiameter, 0,
                                                d, HBase, VBase,
                                                Pen, System.Drawing.Brushes.Crimson)

                    ' Each wheel section is drawn at its wheel point and elevation, with the plan
                    ' angle theta passed along.
                    PlanRenderer2.Draw_WheelSection(g, V.WheelDiameter, V.WheelThick,
                                                    17.5 * V.WheelDiameter,
                                                    V.AxleXBounds(i, 0, ia), V.AxleYBounds(i, 0, ia),
                                                    V.AxleZValues(i, 0, ia), theta,
                                                    d, HBase, VBase,
                                                    Pen, stringBrush)

                    PlanRenderer2.Draw_WheelSection(g, V.WheelDiameter, V.WheelThick,
                                                    17.5 * V.WheelDiameter,
                                                    V.AxleXBounds(i, 1, ia), V.AxleYBounds(i, 1, ia),
                                                    V.AxleZValues(i, 1, ia), theta,
                                                    d, HBase, VBase,
                                                    Pen, stringBrush)
                Else
                    ' Tandem axles draw four wheel sections, offset along the rotated X direction
                    ' as in DrawPlan, all at side 0's elevation.
                    CX(0) = V.AxleXBounds(i, 0, ia) + 3.25 * V.WheelThick * Math.Cos(theta)
                    CY(0) = V.AxleYBounds(i, 0, ia) + 3.25 * V.WheelThick * Math.Sin(theta)
                    CX(1) = V.AxleXBounds(i, 0, ia) - 3.25 * V.WheelThick * Math.Cos(theta)
                    CY(1) = V.AxleYBounds(i, 0, ia) - 3.25 * V.WheelThick * Math.Sin(theta)
                    CX(2) = V.AxleXBounds(i, 1, ia) + 3.25 * V.WheelThick * Math.Cos(theta)
                    CY(2) = V.AxleYBounds(i, 1, ia) + 3.25 * V.WheelThick * Math.Sin(theta)
                    CX(3) = V.AxleXBounds(i, 1, ia) - 3.25 * V.WheelThick * Math.Cos(theta)
                    CY(3) = V.AxleYBounds(i, 1, ia) - 3.25 * V.WheelThick * Math.Sin(theta)


                    PlanRenderer2.DrawPlan_Rect(g, V.AxleWidth(i),
                                                V.WheelDiameter * 0.7,
                                                0.5 * (V.AxleXBounds(i, 0, ia) + V.AxleXBounds(i, 1, ia)),
                                                V.AxleZValues(i, 0, ia) + 0.5 * V.WheelDiameter, 0,
                                                d, HBase, VBase,
                                                Pen, System.Drawing.Brushes.Crimson)
                    For j = 0 To 3

                        PlanRenderer2.Draw_WheelSection(g, V.WheelDiameter, V.WheelThick,
                                                        17.5 * V.WheelDiameter,
                                                        CX(j), CY(j), V.AxleZValues(i, 0, ia), theta,
                                                        d, HBase, VBase,
                                                        Pen, stringBrush)

                    Next j
                End If

            Next i

        End Sub

        ''' <summary>
        ''' Converts units in place. Body dimensions, axle widths, offsets and stage X, Y and Z
        ''' multiply by U.L, axle loads by a second factor from U, and THETA is unchanged. With
        ''' DoRound, lengths round to U.h decimals and loads to U.rF decimals; U.L 2 turns Width 92
        ''' into 184. GenerateCoordinates then rebuilds the wheel points to match the converted
        ''' values, and a failure there is ignored.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion,
                               ByRef DoRound As Boolean)

            Dim i As Integer
            Dim l, j As Integer

            WheelDiameter *= U.L
            WheelThick *= U.L
            Width *= U.L
            Height *= U.L
            Lend *= U.L
            Lstart *= U.L
            Ltract *= U.L
            Lfront *= U.L
            Try
                ' AxleLoad's bound is used for AxleWidth and AxleOffset too, and XCoords' bound
                ' for YCoords and ZCoords. A shorter array ends its loop in the empty Catch.
                l = AxleLoad.GetUpperBound(0)
                For i = 0 To l
                    AxleLoad(i) *= U.PoissonRatio
                    AxleWidth(i) *= U.L
                    AxleOffset(i) *= U.L
                Next i
            Catch : End Try

            Try
                l = XCoords.GetUpperBound(0)
                For i = 0 To l
                    XCoords(i) *= U.L
                    YCoords(i) *= U.L
                    ZCoords(i) *= U.L
                Next i
            Catch : End Try

            If DoRound = True Then
                j = U.h
                WheelDiameter = Math.Round(WheelDiameter, j)
                WheelThick = Math.Round(WheelThick, j)
                Width = Math.Round(Width, j)
                Height = Math.Round(Height, j)
                Lend = Math.Round(Lend, j)
                Lstart = Math.Round(Lstart, j)
                Ltract = Math.Round(Ltract, j)
                Lfront = Math.Round(Lfront, j)

                Try
                    l = AxleLoad.GetUpperBound(0)
                    For i = 0 To l
                        AxleLoad(i) = Math.Round(AxleLoad(i), U.rF)
                        AxleWidth(i) = Math.Round(AxleWidth(i), j)
                        AxleOffset(i) = Math.Round(AxleOffset(i), j)
                    Next i
                Catch : End Try

                Try
                    l = XCoords.GetUpperBound(0)
                    For i = 0 To l
                        XCoords(i) = Math.Round(XCoords(i), j)
                        YCoords(i) = Math.Round(YCoords(i), j)
                        ZCoords(i) = Math.Round(ZCoords(i), j)
                    Next i
                Catch : End Try

            End If

            Try
                GenerateCoordinates()
            Catch : End Try


        End Sub

        ''' <summary>
        ''' Section hit test. A cursor height cy outside ZCoords to ZCoords + Height at the clamped
        ''' stage returns False. Inside that band the result is True, except in one case, which
        ''' returns False: cx lies within the X range of the rotated body corners and the corners' Y
        ''' range reaches from at most ib up to at least ie.
        ''' </summary>
        Public Function Detect(ByRef V As Vehicle,
                               ByRef iStage As Integer,
                               ByRef cx As Double,
                               ByRef cy As Double,
                               ByRef ie As Double,
                               ByRef ib As Double) As Boolean
            Dim i, ia As Integer
            Dim zero, theta As Double
            ia = Math.Min(V.IsActive.GetUpperBound(0), iStage)

            Dim Base As Double = V.ZCoords(ia)
            Dim Top As Double = Base + V.Height
            Detect = False
            If Not (cy > Top Or cy < Base) Then
                Detect = True
                Dim CornerX(3), CornerY(3) As Double
                Dim xmin, ymax, xmax As Double
                ' Corners use the Type 0 outline whatever Type is: Width wide, from Lstart ahead
                ' back past the summed offsets and Lend.
                CornerX(0) = V.XCoords(ia) + V.Width * 0.5
                CornerY(0) = V.YCoords(ia) + V.Lstart
                CornerX(1) = V.XCoords(ia) - V.Width * 0.5
                CornerY(1) = CornerY(0)
                zero = 0.0
                For i = 0 To V.AxleOffset.GetUpperBound(0)
                    zero += V.AxleOffset(i)
                Next i
                CornerY(2) = CornerY(0) - zero - V.Lstart - V.Lend
                CornerY(3) = CornerY(2)
                CornerX(2) = CornerX(1)
                CornerX(3) = CornerX(0)

                theta = V.THETA(ia) * Math.PI / 180
                GeometryHelpers.Rotate_CoordinatesMult(CornerX, CornerY, V.XCoords(ia), V.YCoords(ia), theta)
                xmax = GeometryHelpers.Array_FindMax(CornerX)
                xmin = GeometryHelpers.Array_FindMin(CornerX)

                If cx < xmin Or cx > xmax Then Exit Function

                ymax = GeometryHelpers.Array_FindMax(CornerY)
                If Not (GeometryHelpers.Array_FindMin(CornerY) > ib) AndAlso Not (ymax < ie) Then
                    Detect = False
                End If


            End If

        End Function


    End Class


End Module
