Partial Module SteelBeamXml

#Region "Section Properties Beam"
    Sub GeneratePath_SteelBeamSection(ByRef DrawingG As System.Drawing.Drawing2D.GraphicsPath, ByRef A As SteelBeamSection, ByRef rotate As Double, ByRef zoomSc As Double, ByRef cx As Integer, ByRef cy As Integer, ByRef IncludePlates As Boolean, ByRef plate_thickness As Double)

        Dim xout As Double
        Dim yout As Double

        If A.Type = 0 Then
            Dim xc(12) As Double
            Dim yc(12) As Double

            Dim x(12) As Integer
            Dim y(12) As Integer

            Dim out As Double
            Dim norm As Double

            ' tfmod is the distance from the centre to the inner flange face along the depth, and
            ' Dmod the distance to the outer face. For example, D=300 and tf=20 give tfmod=140 and
            ' Dmod=150.
            Dim tfmod As Double = 0.5 * (A.D - A.tf)
            Dim Dmod As Double = 0.5 * A.D

            ' Keeps each flange at least two pixels thick on screen by pulling the inner face in
            ' to Dmod - 2/zoomSc. For example, D=300, tf=4 and zoomSc=0.5 give 74+2 > 75, so tfmod
            ' becomes (75-2)/0.5 = 146.
            If Math.Round(tfmod * zoomSc, 0) + 2.0# > Math.Round(Dmod * zoomSc, 0) Then
                tfmod = (Dmod * zoomSc - 2.0#) / zoomSc
            End If

            ' Paired with yc, the points run (-tfmod,-tw/2), (-tfmod,-bf/2), (-D/2,-bf/2),
            ' (-D/2,bf/2), (-tfmod,bf/2), (-tfmod,tw/2), then the mirror on the +x side. Index 12
            ' repeats index 0, so the outline ends where it started.
            xc(0) = -tfmod
            xc(1) = -tfmod

            xc(2) = -Dmod
            xc(3) = -Dmod

            xc(4) = -tfmod
            xc(5) = -tfmod


            xc(6) = tfmod
            xc(7) = tfmod

            xc(8) = Dmod
            xc(9) = Dmod

            xc(10) = tfmod
            xc(11) = tfmod
            xc(12) = xc(0)

            'y coords
            tfmod = A.tw / 2.0#
            ' A web narrower than one rounded pixel is widened by two pixels so it stays visible.
            ' For example, tw=1 and zoomSc=0.5 give 0.25, which rounds to 0, so the half-width
            ' becomes (0.25+2)/0.5 = 4.5.
            If Math.Round(tfmod * zoomSc, 0) < 1.0# Then
                tfmod = (tfmod * zoomSc + 2.0#) / zoomSc
            End If
            Dmod = A.bf / 2.0#
            yc(0) = -tfmod
            yc(1) = -Dmod
            yc(2) = -Dmod

            yc(3) = Dmod

            yc(4) = Dmod
            yc(5) = tfmod

            yc(6) = tfmod
            yc(7) = Dmod

            yc(8) = Dmod
            yc(9) = -Dmod

            yc(10) = -Dmod
            yc(11) = -tfmod
            yc(12) = yc(0)

            ' The angle is converted from degrees to radians and passed with a centre of (0,0) and
            ' both arrays. At zero rotation the call is skipped and the unrotated points are
            ' drawn.
            If rotate <> 0 Then
                out = rotate * Math.PI / 180.0#
                xout = 0.0#
                yout = 0.0#
                GeometryHelpers.Rotate_CoordinatesMult(xc, yc, xout, yout, out)
            End If

            Dim n As Integer
            n = 0
            norm = Math.Sqrt(xc(n) ^ 2 + yc(n) ^ 2)
            ' Model units become pixels: scale, then offset by the centre, with y flipped.
            ' Assigning to Integer rounds, so xc=-150, zoomSc=0.5 and cx=200 give x=125.
            x(n) = xc(n) * zoomSc + cx
            y(n) = -yc(n) * zoomSc + cy

            ' Each pass adds the segment from the previous point to the current one, giving 12
            ' edges. The closing AddLine after the loop joins point 12 to point 0, which coincide.
            For n = 1 To 12
                x(n) = xc(n) * zoomSc + cx
                y(n) = -yc(n) * zoomSc + cy
                DrawingG.AddLine(x(n - 1), y(n - 1), x(n), y(n))
            Next n

            DrawingG.AddLine(x(12), y(12), x(0), y(0))
        ElseIf A.Type = 1 Then
            ' The circle's bounding box has its top-left corner at (cx - D/2*zoomSc, cy -
            ' D/2*zoomSc) and both sides equal to D*zoomSc (held in y(1)). For example, D=100,
            ' zoomSc=2 and cx=cy=300 give a box at (200,200) of size 200.
            Dim xb(0) As Double
            Dim yb(0) As Double

            Dim x(2) As Single
            Dim y(2) As Single

            Dim moda As Double = 0.5 * (A.D - A.tw)
            Dim moddiam As Double = 0.5 * A.D

            xb(0) = cx - moda * zoomSc
            yb(0) = cy - moda * zoomSc

            x(0) = xb(0)
            y(0) = yb(0)

            x(1) = moda * 2.0# * zoomSc
            y(1) = moddiam * 2.0# * zoomSc
            x(2) = cx - moddiam * zoomSc
            y(2) = cy - moddiam * zoomSc

            DrawingG.AddEllipse(x(2), y(2), y(1), y(1))
        ElseIf A.Type = 3 Then
            Dim xc(8) As Double
            Dim yc(8) As Double

            Dim x(8) As Integer
            Dim y(8) As Integer
            Dim tfmod As Double = 0.5 * (A.D - A.tf)
            Dim Dmod As Double = 0.5 * A.D

            xc(0) = -tfmod
            xc(1) = -tfmod

            xc(2) = -Dmod
            xc(3) = -Dmod

            xc(4) = Dmod
            xc(5) = Dmod

            xc(6) = tfmod
            xc(7) = tfmod

            xc(8) = xc(0)
            tfmod = A.tw / 2.0#
            Dmod = A.bf / 2.0#
            Dim ymod As Double = plate_thickness / 2.0#
            Dim alpha As Double
            ' Without plates the half starts at y=0 and only this one half is drawn. With plates
            ' it is pushed out by half the plate thickness.
            If IncludePlates = False Then
                ymod = 0.0#
            End If
            yc(0) = ymod
            yc(1) = ymod + Dmod
            yc(2) = yc(1)

            yc(3) = tfmod + ymod
            yc(4) = yc(3)
            yc(5) = yc(1)
            yc(6) = yc(1)
            yc(7) = ymod
            yc(8) = ymod

            If rotate <> 0 Then
                alpha = rotate * Math.PI / 180.0#
                yout = 0.0#
                xout = 0.0#
                ' Both centre values are zero, so swapping them in this call has no effect on the
                ' result.
                GeometryHelpers.Rotate_CoordinatesMult(xc, yc, yout, xout, alpha)
            End If

            Dim n As Integer
            n = 0
            Dim norm As Double
            norm = Math.Sqrt(xc(n) ^ 2 + yc(n) ^ 2)
            x(n) = xc(n) * zoomSc + cx
            y(n) = -yc(n) * zoomSc + cy
            For n = 1 To 8
                x(n) = xc(n) * zoomSc + cx
                y(n) = -yc(n) * zoomSc + cy
                DrawingG.AddLine(x(n - 1), y(n - 1), x(n), y(n))
            Next n
            DrawingG.AddLine(x(8), y(8), x(0), y(0))

            ' Draws the mirror half on the -y side, so the two halves sit plate_thickness apart.
            ' For example, plate_thickness=10 puts their inner edges at y=+5 and y=-5. The x
            ' values and tfmod are rebuilt because they were overwritten above.
            If IncludePlates Then
                tfmod = 0.5 * (A.D - A.tf)
                Dmod = 0.5 * A.D

                xc(0) = -tfmod
                xc(1) = -tfmod

                xc(2) = -Dmod
                xc(3) = -Dmod

                xc(4) = Dmod
                xc(5) = Dmod

                xc(6) = tfmod
                xc(7) = tfmod

                xc(8) = xc(0)
                tfmod = A.tw / 2.0#
                Dmod = A.bf / 2.0#
                ymod = plate_thickness / 2.0#
                yc(0) = -ymod
                yc(1) = -ymod - Dmod
                yc(2) = yc(1)
                yc(3) = -tfmod - ymod

                yc(4) = yc(3)
                yc(5) = yc(1)
                yc(6) = yc(1)
                yc(7) = -ymod
                yc(8) = -ymod

                If rotate <> 0 Then
                    alpha = rotate * Math.PI / 180.0#
                    xout = 0.0#
                    yout = 0.0#
                    GeometryHelpers.Rotate_CoordinatesMult(xc, yc, xout, yout, alpha)
                End If
                n = 0
                norm = Math.Sqrt(xc(n) ^ 2 + yc(n) ^ 2)
                x(n) = xc(n) * zoomSc + cx
                y(n) = -yc(n) * zoomSc + cy
                For n = 1 To 8
                    x(n) = xc(n) * zoomSc + cx
                    y(n) = -yc(n) * zoomSc + cy
                    DrawingG.AddLine(x(n - 1), y(n - 1), x(n), y(n))
                Next n
                DrawingG.AddLine(x(8), y(8), x(0), y(0))
            End If
        ElseIf A.Type = 2 Then
            ' The rectangle spans D along x and bf along y, centred on the origin. Index 4 repeats
            ' index 0 to close the loop.
            Dim xc(4) As Double
            Dim yc(4) As Double

            Dim x(4) As Integer
            Dim y(4) As Integer

            Dim Dmod As Double = 0.5 * A.D


            xc(0) = -Dmod
            xc(1) = -Dmod

            xc(2) = Dmod
            xc(3) = Dmod

            xc(4) = xc(0)

            Dmod = A.bf / 2.0#

            yc(0) = -Dmod
            yc(1) = Dmod
            yc(2) = Dmod

            yc(3) = -Dmod

            yc(4) = yc(0)

            If rotate <> 0 Then
                Dim alpha As Double = rotate * Math.PI / 180.0#
                yout = 0.0#
                xout = 0.0#
                GeometryHelpers.Rotate_CoordinatesMult(xc, yc, yout, xout, alpha)
            End If

            Dim n As Integer
            n = 0
            x(n) = xc(n) * zoomSc + cx
            y(n) = -yc(n) * zoomSc + cy
            For n = 1 To 4
                x(n) = xc(n) * zoomSc + cx
                y(n) = -yc(n) * zoomSc + cy
                DrawingG.AddLine(x(n - 1), y(n - 1), x(n), y(n))
            Next n
            DrawingG.AddLine(x(4), y(4), x(0), y(0))

        End If
    End Sub


#End Region

#Region "GetDatabase Steel Shapes"
    ''' <summary>
    ''' Scales each load field in place by a factor from v. MomentX, Offset, MomentY, Spacing and
    ''' Torsion use v.Moment, while AxialForce, ShearX and ShearY use v.PoissonRatio. Changes reach
    ''' the caller because b is passed ByRef.
    ''' </summary>
    Sub ModifyUnits_BeamLoad(ByRef b As BeamLoadFunctions.BeamLoad, ByRef v As UnitConversions.UnitConversion, ByRef ConvertBack As Boolean)
        '*********************************************
        'UnitsType must be in DesUnitt_Strength
        '**********************************************
        'b = From DesUnitt_Strength to DefaultUnits

        b.MomentX *= v.Moment
        b.Offset *= v.Moment
        b.MomentY *= v.Moment
        b.Spacing *= v.Moment

        b.AxialForce *= v.PoissonRatio
        b.Torsion *= v.Moment
        b.ShearX *= v.PoissonRatio
        b.ShearY *= v.PoissonRatio
        ' Rounding runs only after scaling, and only when ConvertBack is set. The moment-type
        ' fields round to v.q decimals and the forces to v.rF decimals, so 12.3456 with v.q=2
        ' becomes 12.35.
        If ConvertBack Then
            '*****************************************************************
            'b = From DefaultUnits to  DesUnitt_Strength
            'Round to the desired decimal places
            b.MomentX = System.Math.Round(b.MomentX, v.q)
            b.Offset = System.Math.Round(b.Offset, v.q)
            b.MomentY = System.Math.Round(b.MomentY, v.q)
            b.Spacing = System.Math.Round(b.Spacing, v.q)
            b.AxialForce = System.Math.Round(b.AxialForce, v.rF)
            b.Torsion = System.Math.Round(b.Torsion, v.q)
            b.ShearX = System.Math.Round(b.ShearX, v.rF)
            b.ShearY = System.Math.Round(b.ShearY, v.rF)
            '*****************************************************************
        End If
    End Sub
    ''' <summary>
    ''' Same pattern as ModifyUnits_BeamLoad. The demands scale by v.DensityFactor, the lengths Lb,
    ''' Lx and Ly by v.L, SlendernessRatio and TorsionalDemand by v.Moment, and Pa by
    ''' v.PoissonRatio.
    ''' </summary>
    Sub ModifyUnits_BeamCheck(ByRef n As BeamCheckData, ByRef v As UnitConversions.UnitConversion, ByRef ConvertBack As Boolean)
        '*********************************************
        'UnitsType must be in DesUnitt_Strength
        '**********************************************
        'b = From DesUnitt_Strength to DefaultUnits
        n.ShearDemand *= v.DensityFactor
        n.MomentDemand *= v.DensityFactor
        n.AxialDemand *= v.DensityFactor
        n.Lb *= v.L

        n.Lx *= v.L
        n.Ly *= v.L

        n.SlendernessRatio *= v.Moment
        n.TorsionalDemand *= v.Moment
        n.Pa *= v.PoissonRatio
        ' Demands round to v.n decimals, lengths to v.h, SlendernessRatio and TorsionalDemand to
        ' v.q, and Pa to v.rF.
        If ConvertBack Then
            '*****************************************************************
            'b = From DefaultUnits to  DesUnitt_Strength
            'Round to the desired decimal places
            n.ShearDemand = System.Math.Round(n.ShearDemand, v.n)
            n.MomentDemand = System.Math.Round(n.MomentDemand, v.n)
            n.AxialDemand = System.Math.Round(n.AxialDemand, v.n)
            n.Lb = System.Math.Round(n.Lb, v.h)

            n.Lx = System.Math.Round(n.Lx, v.h)
            n.Ly = System.Math.Round(n.Ly, v.h)

            n.SlendernessRatio = System.Math.Round(n.SlendernessRatio, v.q)
            n.TorsionalDemand = System.Math.Round(n.TorsionalDemand, v.q)
            n.Pa = System.Math.Round(n.Pa, v.rF)
            '*****************************************************************
        End If
    End Sub
    ''' <summary>
    ''' Scans the shapes file for the first row whose first field equals Section, ignoring case, and
    ''' fills A from its tab-separated columns. When the row's own unit standard differs from
    ''' secStandZero, the filled properties are then converted. Returns True only when a row was
    ''' found and parsed through to the end. Any read or parse error is swallowed, which can leave A
    ''' partly filled and makes the function return False.
    ''' </summary>
    Function GetSteelBeamFromDataBaseNew(ByVal Section As String, ByRef A As SteelBeamSection, ByVal ConvertBack As Boolean, ByRef secStandZero As Integer, ByRef errf As Boolean) As Boolean
        '*************************************************************************
        'This method extracts Steel Member properties from the steel shapes data file
        Dim intFile As Integer
        Dim stringofMember As String
        Dim MemberFound As Boolean = False
        Dim A_Original As Integer
        ' The Canadian shapes file replaces the default one when
        ' UnitConversions.ReadCanadianSteelMemberDatabase is True.
        Dim filetoopen As String = UnitConversions.ProjectFolder + "SHAPESv15.0.csv"
        If UnitConversions.ReadCanadianSteelMemberDatabase = True Then
            filetoopen = UnitConversions.ProjectFolder + "SHAPES_CANADAv11.csv"
        End If

        Dim Last As Integer = -1
        Try
            ' The file number is fixed at 1. It is closed first so that a file still open on that
            ' number from an earlier call cannot make FileOpen fail.
            intFile = 1
            FileClose(intFile)
            FileOpen(intFile, filetoopen, OpenMode.Input)
            While EOF(intFile) <> True

                Last = Last + 1
                stringofMember = LineInput(intFile)

                ' Last counts lines from zero, so the first two lines are skipped as headers.
                If Last >= 2 Then
                    UnitConversions.Smart_DecimalStringReplace(stringofMember, ",")
                    Dim csvarray() As String = stringofMember.Split(Chr(9))
                    ' Rows need more than five fields to reach the type column. A matching row
                    ' with fewer than 68 fields throws on a later index, which ends up as a False
                    ' return.
                    If csvarray.GetUpperBound(0) > 4 Then
                        If csvarray(0).ToUpper = Section.ToUpper Then
                            A.DES = Section
                            A.Section = Section
                            A.W = CDbl(csvarray(1))
                            A.Standard = CInt(csvarray(2))
                            A_Original = CInt(csvarray(3))
                            A.Type = 0 'I Section
                            If csvarray(4) = "ROUND" Then A.Type = 3
                            If csvarray(4) = "CIRCLE" Then A.Type = 3
                            A.A = CDbl(csvarray(5))
                            A.D = CDbl(csvarray(6))
                            A.bf = CDbl(csvarray(7))
                            A.tw = CDbl(csvarray(8))
                            A.tf = CDbl(csvarray(9))
                            A.k = CDbl(csvarray(10))

                            ' T is the web depth between the fillets. For example, D=300 and k=25
                            ' give T=250.
                            A.T = A.D - 2.0# * A.k


                            A.Ixx = CDbl(csvarray(11))
                            A.Zxx = CDbl(csvarray(12))
                            A.Sxx = CDbl(csvarray(13))
                            A.rX = CDbl(csvarray(14))
                            A.Iyy = CDbl(csvarray(15))
                            A.Zyy = CDbl(csvarray(16))
                            A.Syy = CDbl(csvarray(17))
                            A.rY = CDbl(csvarray(18))
                            ' rT is computed from the just-read values in the file's own units and
                            ' rounded to two decimals. Any unit conversion happens afterwards.
                            A.rT = Math.Round(StrutFunctions.rT_Beam(A.Iyy, A.A, A.tw, A.D - 2.0# * A.k, A.D, A.k), 2)
                            ' J and Cw are read from columns 67 and 43, out of the sequential
                            ' order used above.
                            A.J = CDbl(csvarray(67))
                            A.Cw = CDbl(csvarray(43))

                            MemberFound = True
                            ' Leaves both the loop and the Try at the first match, so later rows
                            ' with the same name are never read.
                            GoTo CloseFile
                        End If
                    End If

                End If

            End While
        Catch excepttion As Exception
        End Try
CloseFile:
        Try
            FileClose(intFile)
        Catch excepttion As Exception
        End Try
        ' A_Original and secStandZero are used as 1-based positions in
        ' UnitConversions.MaterialTable, hence the -1. The converter is built from the file's
        ' standard to the requested one, and errf is passed through to ModifyUnits_SteelBeam.
        If MemberFound = True AndAlso secStandZero <> A_Original Then
            Dim UnitModify As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(A_Original - 1),
                                                               UnitConversions.MaterialTable(secStandZero - 1))

            SteelBeamXml.ModifyUnits_SteelBeam(A, UnitModify, errf)
        End If
        Return MemberFound
    End Function
    ''' <summary>
    ''' Lists the hollow structural sections (the shapes whose name begins with HSS) of the steel
    ''' shapes file that GetSteelBeamFromDataBaseNew reads, of the size standard given (0: all), as
    ''' UpdatePipeListFromDB selects its pipes.
    ''' </summary>
    Sub UpdateHSSsecitonListFromDB(ByRef Mydata As Object, ByVal System_units As Integer, ByVal SizeStandard As Integer)
        ' Reads the whole file at once with ReadAllLines and applies the same two-line header skip
        ' and tab split as GetSteelBeamFromDataBaseNew. Mydata is late-bound and must expose Items
        ' with Clear and Add.
        Dim filetoopen As String = UnitConversions.ProjectFolder + "SHAPESv15.0.csv"
        If UnitConversions.ReadCanadianSteelMemberDatabase = True Then
            filetoopen = UnitConversions.ProjectFolder + "SHAPES_CANADAv11.csv"
        End If
        Try
            ' The list is cleared before reading. An exception, such as CInt failing on column 2,
            ' stops the loop silently and leaves only the names added so far.
            Mydata.Items.Clear()
            Dim Last As Integer = -1
            For Each stringofMember As String In IO.File.ReadAllLines(filetoopen)
                Last += 1
                If Last < 2 Then Continue For
                UnitConversions.Smart_DecimalStringReplace(stringofMember, ",")
                Dim csvarray() As String = stringofMember.Split(Chr(9))
                If csvarray.GetUpperBound(0) > 4 AndAlso csvarray(0).ToUpper.StartsWith("HSS") Then
                    If SizeStandard = 0 OrElse CInt(csvarray(2)) = SizeStandard Then Mydata.Items.Add(csvarray(0))
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reads a hollow structural section from the steel shapes file, in the unit system given; E
    ''' and Fy stay as the caller set them. A round one keeps the pipe type the reader gives it, a
    ''' rectangular one is a box (type 2).
    ''' </summary>
    Function HSS_Beam_FromDataBase(ByVal Section As String, ByRef A As SteelBeamSection, ByVal SizeStandard As Integer, ByVal UnitSystem As Integer) As Boolean
        ' Reads without rounding, passing UnitSystem as the target standard so values convert when
        ' the file row uses another. RoundValues only receives the error flag.
        Dim RoundValues As Boolean = False
        If Not GetSteelBeamFromDataBaseNew(Section, A, False, UnitSystem, RoundValues) Then Return False
        ' Type 2 makes GeneratePath_SteelBeamSection draw the section as a D by bf rectangle.
        If A.Type = 0 Then A.Type = 2
        Return True
    End Function
    Function GetSteelBeamDuctileDatabaseFile(ByVal Section As String, ByRef A As SteelBeamSection, ByRef L As ProjectInfoHelper.ProjectInfo2) As Boolean

        Dim FileFromData As String = UnitConversions.ProjectFolder + "DuctileStudy.csv"

    End Function
    ''' <summary>
    ''' Copies check data from source to target. When KeepLb is True, target keeps its own lengths,
    ''' Ltotal, eccentricity, capacities, Kx, Ky, governing clause and check code. Demands, Pa,
    ''' slenderness, torsion, utilization, deflection and both stress checks are always copied.
    ''' </summary>
    Sub CopyBeamCheck(ByRef source As BeamCheckData, ByRef target As BeamCheckData, ByRef KeepLb As Boolean)
        '**************************************
        'Lateral Torsional Buckling Properties
        '**************************************
        If KeepLb = False Then
            target.Lx = source.Lx
            target.Ly = source.Ly
            target.Lb = source.Lb

            target.Ltotal = source.Ltotal

            target.Eccentricity = source.Eccentricity
            target.FlexuralCapacity = source.FlexuralCapacity
            target.ShearCapacity = source.ShearCapacity

            target.Kx = source.Kx
            target.Ky = source.Ky

            target.GoverningClause = source.GoverningClause
            target.CheckCode = source.CheckCode
        End If
        '******************
        'Results Summary
        '******************
        target.StressCheck = source.StressCheck

        '*************************
        'Axial and Bending Checks
        '*************************

        target.ShearDemand = source.ShearDemand
        target.MomentDemand = source.MomentDemand
        target.AxialDemand = source.AxialDemand

        target.Pa = source.Pa

        target.SlendernessRatio = source.SlendernessRatio
        target.TorsionalDemand = source.TorsionalDemand

        target.Utilization = source.Utilization
        target.Deflection = source.Deflection

        '*****************
        'Shear Check
        '*****************
        target.StressCheckV = source.StressCheckV

    End Sub

#End Region

#Region "Steel Ibeam"

    Function Steel_Ibeam_Cw(ByRef A As SteelBeamSection) As Double

        Return A.tf * A.bf ^ 3 * (A.D - A.tf) ^ 2 / 24.0#

    End Function

#End Region
#Region "Math Functions Beam"
    Function RectZxx(ByRef b As Double, ByRef d As Double) As Double

        Return b * d ^ 2 / 2.0#

    End Function
    ''' <summary>
    ''' Elastic section modulus of a b by d rectangle about its centroidal axis parallel to b. For
    ''' example, b=10 and d=20 give 10*400/6 ≈ 666.7.
    ''' </summary>
    Function RectSxx(ByRef b As Double, ByRef d As Double) As Double

        Return b * d ^ 2 / 6.0#


    End Function
    ''' <summary>
    ''' Second moment of area of a b by d rectangle about the same axis. For example, b=10 and d=20
    ''' give 10*8000/12 ≈ 6666.7.
    ''' </summary>
    Function RectIxx(ByRef b As Double, ByRef d As Double) As Double

        Return b * d ^ 3 / 12.0#

    End Function


#End Region

#Region "Steel Beam Resistance"


#End Region

#Region "Results Summary Form"
    ''' <summary>
    ''' Restores defaults before a new check. Capacities and effective length factors reset to 1
    ''' rather than 0, the frame is set to sway and unbraced, and all lengths and demands go to 0.
    ''' Fields not listed, such as Ltotal, Utilization, GoverningClause and CheckCode, keep their
    ''' values.
    ''' </summary>
    Sub ResetBeamCheck(ByRef Mres As BeamCheckData)
        Mres.AppliedLoad = 0.0#
        Mres.PhiFactor = 0.0#
        Mres.IsSwayFrame = True
        Mres.IsBraced = False
        Mres.Lx = 0.0#
        Mres.Ly = 0.0#
        Mres.Lb = 0.0#
        Mres.Eccentricity = 0.0#
        Mres.FlexuralCapacity = 1.0#
        Mres.ShearCapacity = 1.0#
        Mres.Kx = 1.0#
        Mres.Ky = 1.0#
        Mres.StressCheck = 0.0#
        Mres.ShearDemand = 0.0#
        Mres.MomentDemand = 0.0#
        Mres.AxialDemand = 0.0#
        Mres.Pa = 0.0#
        Mres.SlendernessRatio = 0.0#
        Mres.TorsionalDemand = 0.0#

    End Sub
    ''' <summary>
    ''' Appends twelve tab-terminated fields to LineToRead in a fixed order: AppliedLoad, PhiFactor,
    ''' IsBraced, Eccentricity, FlexuralCapacity, ShearCapacity, IsSwayFrame, Kx, Ky, Lb, Lx, Ly.
    ''' StringToBeamCheck reads them back in the same order, so the two must change together.
    ''' </summary>
    Sub BeamCheckToString(ByRef LineToRead As String, ByRef Mres As BeamCheckData)
        LineToRead += CStr(Mres.AppliedLoad) & Chr(9) & CStr(Mres.PhiFactor) & Chr(9) & CStr(Mres.IsBraced) & Chr(9) &
                      CStr(Mres.Eccentricity) & Chr(9) & CStr(Mres.FlexuralCapacity) & Chr(9) & CStr(Mres.ShearCapacity) & Chr(9) &
                      CStr(Mres.IsSwayFrame) & Chr(9)
        LineToRead += CStr(Mres.Kx) & Chr(9) & CStr(Mres.Ky) & Chr(9) & CStr(Mres.Lb) & Chr(9) &
                      CStr(Mres.Lx) & Chr(9) & CStr(Mres.Ly) & Chr(9)
    End Sub

    ''' <summary>
    ''' Reads the twelve fields written by BeamCheckToString starting at LastPosition, and returns
    ''' the position just past them for the next reader. After each field the position moves by the
    ''' length of the parsed value's ToString plus one for the tab. This lands correctly only when
    ''' that text matches what was written, as it does for CStr output. For example, reading "2.5"
    ''' at position 0 moves the position to 4.
    ''' </summary>
    Function StringToBeamCheck(ByRef LineToRead As String, ByVal LastPosition As Integer, ByRef Mres As BeamCheckData) As Integer
        Dim comparestr As String
        Dim XposLength As Integer = LineToRead.Length - 1
        Dim LastPositionNew As Integer

        '******************************************
        LastPositionNew = LastPosition

        Mres.AppliedLoad = CDbl(UnitConversions.GetTextToChar(LineToRead, LastPositionNew, XposLength, vbTab, True))
        comparestr = Mres.AppliedLoad.ToString
        LastPositionNew = LastPositionNew + comparestr.Length + 1

        Mres.PhiFactor = CDbl(UnitConversions.GetTextToChar(LineToRead, LastPositionNew, XposLength, vbTab, True))
        comparestr = Mres.PhiFactor.ToString
        LastPositionNew = LastPositionNew + comparestr.Length + 1

        Mres.IsBraced = CBool(UnitConversions.GetTextToChar(LineToRead, LastPositionNew, XposLength, vbTab, True))
        comparestr = Mres.IsBraced.ToString
        LastPositionNew = LastPositionNew + comparestr.Length + 1

        Mres.Eccentricity = CDbl(UnitConversions.GetTextToChar(LineToRead, LastPositionNew, XposLength, vbTab, True))
        comparestr = Mres.Eccentricity.ToString
        LastPositionNew = LastPositionNew + comparestr.Length + 1

        Mres.FlexuralCapacity = CDbl(UnitConversions.GetTextToChar(LineToRead, LastPositionNew, XposLength, vbTab, True))
        comparestr = Mres.FlexuralCapacity.ToString
        LastPositionNew = LastPositionNew + comparestr.Length + 1

        Mres.ShearCapacity = CDbl(UnitConversions.GetTextToChar(LineToRead, LastPositionNew, XposLength, vbTab, True))
        comparestr = Mres.ShearCapacity.ToString
        LastPositionNew = LastPositionNew + comparestr.Length + 1

        Mres.IsSwayFrame = CBool(UnitConversions.GetTextToChar(LineToRead, LastPositionNew, XposLength, vbTab, True))
        comparestr = Mres.IsSwayFrame.ToString
        LastPositionNew = LastPositionNew + comparestr.Length + 1

        Mres.Kx = CDbl(UnitConversions.GetTextToChar(LineToRead, LastPositionNew, XposLength, vbTab, True))
        comparestr = Mres.Kx.ToString
        LastPositionNew = LastPositionNew + comparestr.Length + 1

        Mres.Ky = CDbl(UnitConversions.GetTextToChar(LineToRead, LastPositionNew, XposLength, vbTab, True))
        comparestr = Mres.Ky.ToString
        LastPositionNew = LastPositionNew + comparestr.Length + 1

        Mres.Lb = CDbl(UnitConversions.GetTextToChar(LineToRead, LastPositionNew, XposLength, vbTab, True))
        comparestr = Mres.Lb.ToString
        LastPositionNew = LastPositionNew + comparestr.Length + 1

        Mres.Lx = CDbl(UnitConversions.GetTextToChar(LineToRead, LastPositionNew, XposLength, vbTab, True))
        comparestr = Mres.Lx.ToString
        LastPositionNew = LastPositionNew + comparestr.Length + 1

        Mres.Ly = CDbl(UnitConversions.GetTextToChar(LineToRead, LastPositionNew, XposLength, vbTab, True))
        comparestr = Mres.Ly.ToString
        ' The last step adds two instead of one, so the returned position is one character past
        ' the tab that ends Ly.
        LastPositionNew = LastPositionNew + comparestr.Length + 2

        Return LastPositionNew
    End Function

#End Region


End Module
