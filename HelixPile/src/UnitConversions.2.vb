Partial Module UnitConversions

    ''' <summary>
    ''' Writes one UserBeam as an element named ParentName with an "xsi:type" attribute carrying
    ''' prefix, then one child per field. ReadUserBeamXML reads back the same child names.
    ''' </summary>
    Public Sub WriteUserBeamToXML(ByRef writer As System.Xml.XmlWriter, ByRef ub As UserBeam, ByRef ParentName As String, ByRef prefix As String)

        writer.WriteStartElement(ParentName)
        writer.WriteAttributeString("xsi:type", prefix)


        ' Numeric fields are turned into text by implicit conversion, which uses the current
        ' culture. ReadUserBeamXML reads them with CDbl and CInt, which use the same culture.
        writer.WriteElementString("Ztop", ub.Ztop)
        writer.WriteElementString("Zbot", ub.Zbot)
        writer.WriteElementString("I", ub.MomentOfInertia)
        writer.WriteElementString("t", ub.Thickness)
        writer.WriteElementString("UserMatIndex", ub.UserMatIndex)
        writer.WriteElementString("E", ub.ElasticModulus)
        writer.WriteElementString("ERC1", ub.ERC1)
        writer.WriteElementString("ERC2", ub.ERC2)

        writer.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Fills ub from the child elements of node. Unknown names are ignored, and fields with no
    ''' element keep the value they already had. Text that does not parse as a number makes CDbl or
    ''' CInt throw.
    ''' </summary>
    Public Sub ReadUserBeamXML(ByRef node As System.Xml.XmlNode, ByRef ub As UserBeam)

        For Each subnode As System.Xml.XmlNode In node.ChildNodes()

            Select Case subnode.LocalName

                Case "Ztop"
                    ub.Ztop = CDbl(subnode.InnerText)
                Case "Zbot"
                    ub.Zbot = CDbl(subnode.InnerText)
                Case "I"
                    ub.MomentOfInertia = CDbl(subnode.InnerText)

                Case "t"
                    ub.Thickness = CDbl(subnode.InnerText)
                Case "UserMatIndex"
                    ub.UserMatIndex = CInt(subnode.InnerText)
                Case "E"
                    ub.ElasticModulus = CDbl(subnode.InnerText)
                Case "ERC1"
                    ub.ERC1 = CInt(subnode.InnerText)
                Case "ERC2"
                    ub.ERC2 = CInt(subnode.InnerText)


            End Select

        Next
    End Sub

    ''' <summary>
    ''' Resets a graph's settings to defaults. The plotted range comes from the project's Left,
    ''' Right, Top and Bottom, and the scales, sizes and pen widths come from BinaryResources.
    ''' </summary>
    Public Sub SetDefaultGlobal(ByRef gg As GraphDrawing2.GraphSettings, pb As ProjectInfoHelper.ProjectInfo2)

        ' X runs from Left to Right, and Y from Bottom up to Top.
        gg.Xmin = pb.Left
        gg.Xmax = pb.Right
        gg.ShowGrid = True
        gg.ShowLegend = True
        gg.ShowTicks = True
        gg.Ymax = pb.Top
        gg.Ymin = pb.Bottom
        ' New pens are created each time, so this graph never shares pen objects with other
        ' graphs.
        gg.FramePen = New Pen(Color.Black)
        gg.AxisPen = New Pen(Color.Black)
        gg.FramePen.Width = BinaryResources.GetFloat(0)
        gg.AxisPen.Width = BinaryResources.GetFloat(0)

        gg.ShowGrid = True

        gg.XScale = BinaryResources.GetDouble(87)
        gg.YScale = BinaryResources.GetDouble(87)

        gg.ShowFill = True
        gg.AbsoluteLabels = True
        gg.PlotWidth = BinaryResources.GetInt(21)
        gg.ShowBorder = True
        gg.ShowAxisNames = True
        gg.PlotHeight = BinaryResources.GetInt(21)

        gg.ShowPoints = False
        gg.AutoScale = False

        ' These four values are only placeholders; they are recalculated from the project extents
        ' further down.
        gg.MinValue = BinaryResources.GetDouble(85)
        gg.MaxValue = BinaryResources.GetDouble(101)

        gg.Enabled = False
        gg.Visible = False
        gg.Offset = BinaryResources.GetDouble(85)
        gg.Spacing = BinaryResources.GetDouble(101)

        gg.ReverseXAxis = False
        gg.DrawCurve = True

        gg.MinorGridPen = New Pen(Color.DarkGray)
        gg.MajorGridPen = New Pen(Color.Gray)

        gg.MinorGridPen.Width = BinaryResources.GetFloat(0)
        gg.MajorGridPen.Width = BinaryResources.GetFloat(0)

        gg.ZeroLinePen = New Pen(Color.DarkGray)
        gg.TickPen = New Pen(Color.Gray)

        gg.ZeroLinePen.Width = BinaryResources.GetFloat(0)
        gg.TickPen.Width = BinaryResources.GetFloat(0)

        gg.XLabel = "Paratie Lateral Support System -" & pb.Panel & " Bending Moment vs Depth"
        gg.YLabel = "Paratie Lateral Support System -" & pb.Panel & " Horizontal Displacement vs Depth"

        ' MinValue and Offset are the plot width and height divided by the same resource constant,
        ' rounded to the resource digit count.
        gg.MinValue = Math.Round((pb.Right - pb.Left) / BinaryResources.GetDouble(85), BinaryResources.GetInt(2))
        gg.Offset = Math.Round((pb.Top - pb.Bottom) / BinaryResources.GetDouble(85), BinaryResources.GetInt(2))

        ' This must follow the line above, because MaxValue and Spacing are derived by dividing
        ' the just-computed MinValue and Offset again, so they stay proportional to the project
        ' extents.
        gg.MaxValue = Math.Round(gg.MinValue / BinaryResources.GetDouble(11), BinaryResources.GetInt(2))
        gg.Spacing = Math.Round(gg.Offset / BinaryResources.GetDouble(11), BinaryResources.GetInt(2))

        gg.PlotWidth = BinaryResources.GetInt(21)
        gg.PlotHeight = BinaryResources.GetInt(21)
        gg.MarginLeft = BinaryResources.GetInt(16)
        gg.MarginTop = BinaryResources.GetInt(16)

        gg.IsSelected = True
        gg.SelectedIndex = BinaryResources.GetInt(2)

    End Sub

    ''' <summary>
    ''' Asks each surcharge to copy its stage data, passing i and j through in the same order that
    ''' CopyStage_LineLoads uses for source and target.
    ''' </summary>
    Public Sub CopyStage_Surcharges(ByRef sl As List(Of SurchargeCalculations.Surcharge), i As Integer, j As Integer)

        For pp = 0 To sl.Count - 1
            sl(pp).CopyStage(i, j)
        Next

    End Sub

    ''' <summary>
    ''' For every line load, overwrites stage j's active flag, Px, Pz and Z position with stage i's
    ''' values. Each per-stage array must already reach both indices.
    ''' </summary>
    Public Sub CopyStage_LineLoads(ByRef loads() As LineLoads.LineLoad, i As Integer, j As Integer)

        For pp = 0 To loads.GetUpperBound(0)

            With loads(pp)
                .IsActive(j) = .IsActive(i)
                .PxLoads(j) = .PxLoads(i)
                .PzLoads(j) = .PzLoads(i)
                .ZPositions(j) = .ZPositions(i)

            End With

        Next
    End Sub

    ''' <summary>
    ''' Copies the analysis settings of stage pa into stage pb. m1 adds the multi-code entries and
    ''' m3 adds the surface lines. Settings objects are cloned so the two stages do not share them.
    ''' </summary>
    Public Sub CopyStage_Methods(ByRef pa As StageListHelpers.StageSettings, ByRef pb As StageListHelpers.StageSettings, ByRef m1 As Boolean, ByRef m2 As Boolean, ByRef m3 As Boolean)


        ' Both stages get GeneralInfo built from the global project's settings when it is missing,
        ' so the CopyTo call below always has a source and a target.
        If pa.GeneralInfo Is Nothing Then pa.GeneralInfo = New MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings(CountryLookup.Project3D.GeneralInfo)
        If pb.GeneralInfo Is Nothing Then pb.GeneralInfo = New MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings(CountryLookup.Project3D.GeneralInfo)

        pa.GeneralInfo.CopyTo(pb.GeneralInfo)

        '=========First Method are copied

        'WATER analysis settings 
        If pa.WaveSettings Is Nothing Then pa.WaveSettings = New WaveAnalysisModule.WaveAnalysisSettings
        ' Clone gives pb its own wave settings, so later edits to one stage do not leak into the
        ' other. The flood settings below follow the same rule.
        pb.WaveSettings = pa.WaveSettings.Clone

        '=====Flood water criteria
        If pa.FloodSettings Is Nothing Then pa.FloodSettings = New DebrisLoadModule.FloodAnalysisSettings
        pb.FloodSettings = pa.FloodSettings.Clone

        pb.Calculate_BasalFS = pa.Calculate_BasalFS
        pb.Clough_Calculate = pa.Clough_Calculate
        pb.Converge = pa.Converge
        pb.Drive_Custom = pa.Drive_Custom
        pb.Drive_ForceKaBelowSubgrade = pa.Drive_ForceKaBelowSubgrade
        pb.Drive_Ka = pa.Drive_Ka
        pb.Drive_Ka_Htri = pa.Drive_Ka_Htri
        pb.Drive_Ka_HtriBot = pa.Drive_Ka_HtriBot
        pb.Drive_Ka_Mult = pa.Drive_Ka_Mult
        pb.Drive_KaTrapezoid = pa.Drive_KaTrapezoid
        pb.Drive_Ko = pa.Drive_Ko
        pb.Drive_Peck = pa.Drive_Peck
        pb.Drive_TwoStep_Rect = pa.Drive_TwoStep_Rect
        pb.Drive_TwoStep_RM1 = pa.Drive_TwoStep_RM1
        pb.Drive_TwoStep_RM2 = pa.Drive_TwoStep_RM2
        pb.Drive_Zero_BelowSubgrade = pa.Drive_Zero_BelowSubgrade
        pb.mClay = pa.mClay
        pb.Drive_FHWA = pa.Drive_FHWA
        pb.FixedEarth = pa.FixedEarth
        pb.FreeEarth = pa.FreeEarth
        pb.FS_STR_Wall = pa.FS_STR_Wall
        pb.Multi_Auto = pa.Multi_Auto
        pb.Multi_DistributeF = pa.Multi_DistributeF
        pb.Multi_Fixed = pa.Multi_Fixed
        pb.Mutli_PreviousDx = pa.Mutli_PreviousDx
        pb.Resist_Ko = pa.Resist_Ko
        pb.Resist_Ko_Custom = pa.Resist_Ko_Custom
        pb.Resist_Ko_M = pa.Resist_Ko_M
        pb.Resist_Kp = pa.Resist_Kp

        pb.Resist_KpDIV = pa.Resist_KpDIV
        pb.Resist_KpMult = pa.Resist_KpMult
        pb.Stage_Duration = pa.Stage_Duration
        pb.Stage_EndDate = pa.Stage_EndDate
        pb.Stage_Overlap = pa.Stage_Overlap
        pb.Stage_StartDate = pa.Stage_StartDate
        pb.UndrainedAnalysis = pa.UndrainedAnalysis
        pb.Use_FS_Embed = pa.Use_FS_Embed
        pb.Use_FS_PAS = pa.Use_FS_PAS
        pb.Use_FS_ROT = pa.Use_FS_ROT
        pb.UseConventional = pa.UseConventional
        pb.UseFE = pa.UseFE


        pb.UseSprings = pa.UseSprings

        pb.UseWallAxial = pa.UseWallAxial
        pb.UseWallFRA = pa.UseWallFRA
        pb.UseWallFRP = pa.UseWallFRP
        pb.UseWallFS = pa.UseWallFS
        pb.UseWallKaC = pa.UseWallKaC
        pb.UseWallKpC = pa.UseWallKpC
        pb.Resist_UseCaquot = pa.Resist_UseCaquot
        pb.Resist_CaquotEquation = pa.Resist_CaquotEquation

        pb.Clough_Factors = pa.Clough_Factors
        pb.STRIP_BETA = pa.STRIP_BETA
        pb.Use_Zcut = pa.Use_Zcut
        pb.Zcut = pa.Zcut
        pb.UseSimpleSpanMoments = pa.UseSimpleSpanMoments

        '=========Second level
        'MULTICODE 
        If m1 Then

            ' The single code-selection fields are copied only together with the multi-code list,
            ' so the two always come from the same stage.
            pb.SoilCode_Case = pa.SoilCode_Case
            pb.SoilCode_Index = pa.SoilCode_Index
            pb.SoilCode_Use = pa.SoilCode_Use
            pb.UseMultipleCodes = pa.UseMultipleCodes
            ' The target list is emptied first, and each source entry is cloned, so pb ends up
            ' with its own copies in the same order.
            pb.MultCode.Clear()

            Try
                Dim prima As Integer = (pa.MultCode.Count - 1)
                For Each vertMultiCODE In pa.MultCode
                    pb.MultCode.Add(vertMultiCODE.Clone)
                Next
            Catch ex As Exception
                'need to add atleast one to avoid problem on method code
                Dim check As Integer = (SoilCodeDefaults.ColumnList.Count - 1)
                ' If cloning fails, the list keeps whatever was added so far. When nothing was
                ' added, one enabled entry is inserted so later code always finds at least one.
                If pb.MultCode.Count = 0 Then pb.MultCode.Add(New StageListHelpers.SoilCodeEntry With {.Enabled = True})
            End Try

        Else
            'need to add atleast one to avoid problem on method code
            Try
                Dim check As Integer = (SoilCodeDefaults.ColumnList.Count - 1)
                ' Without m1, pb keeps its own codes, but an empty list still gets one disabled
                ' entry so it is never left empty.
                If pb.MultCode.Count = 0 Then pb.MultCode.Add(New StageListHelpers.SoilCodeEntry With {.Enabled = False})
            Catch ex As Exception
            End Try

        End If
        pb.mElasticLoads = pa.mElasticLoads
        pb.Resist_UseLancellotta = pa.Resist_UseLancellotta

        '=====MAIN EQ INFO
        pb.EQ_ax = pa.EQ_ax
        pb.EQ_ay = pa.EQ_ay
        pb.EQ_az = pa.EQ_az
        pb.EQ_UseCodeAx = pa.EQ_UseCodeAx
        pb.EQ_CodeIndex = pa.EQ_CodeIndex


        pb.EQ_Hexc = pa.EQ_Hexc
        pb.EQ_Method = pa.EQ_Method
        pb.EQ_Use = pa.EQ_Use

        pb.EQ_B = pa.EQ_B
        pb.EQ_kFlag = pa.EQ_kFlag
        pb.EQ_Ru = pa.EQ_Ru
        pb.EQ_Ubot = pa.EQ_Ubot
        pb.EQ_Utop = pa.EQ_Utop
        pb.EQ_Zbot = pa.EQ_Zbot
        pb.EQ_Ztop = pa.EQ_Ztop

        pb.EQ_aHbase = pa.EQ_aHbase
        pb.EQ_aMax = pa.EQ_aMax
        pb.EQ_DXallowDes = pa.EQ_DXallowDes
        pb.EQ_Gamma = pa.EQ_Gamma
        pb.EQ_R = pa.EQ_R
        pb.EQ_kH = pa.EQ_kH
        pb.EQ_Kv_DH = pa.EQ_Kv_DH
        pb.EQ_S = pa.EQ_S
        pb.EQ_St = pa.EQ_St
        pb.EQ_Tc = pa.EQ_Tc
        pb.EQ_vMax = pa.EQ_vMax
        pb.EQ_VmaxByAmax = pa.EQ_VmaxByAmax
        pb.EQ_ZS = pa.EQ_ZS
        pb.EQ_Fo = pa.EQ_Fo

        pb.EQ_UseCodeAx = pa.EQ_UseCodeAx
        pb.EQ_SoilType = pa.EQ_SoilType
        pb.EQ_WallIsRigid = pa.EQ_WallIsRigid
        pb.EQ_Rmethod = pa.EQ_Rmethod
        pb.EQ_ITA_alpha = pa.EQ_ITA_alpha
        pb.EQ_ITA_beta = pa.EQ_ITA_beta
        pb.EQ_ITA_Us = pa.EQ_ITA_Us

        pb.EQ_UseWallInertia = pa.EQ_UseWallInertia
        pb.EQ_UseCustomHwall = pa.EQ_UseCustomHwall
        pb.EQ_Hwall = pa.EQ_Hwall

        pb.UseNetWaterForceMethod = pa.UseNetWaterForceMethod
        pb.Use50PerCentLimitStiffProfiles = pa.Use50PerCentLimitStiffProfiles
        pb.EQ_HydroDynamic_UsePressures = pa.EQ_HydroDynamic_UsePressures


        pb.Use_UserTiebackGEOFS = pa.Use_UserTiebackGEOFS
        pb.FS_TiebackGEO = pa.FS_TiebackGEO
        pb.Use_UserTiebackSTRFS = pa.Use_UserTiebackSTRFS
        pb.FS_TiebackSTR = pa.FS_TiebackSTR
        pb.PassiveMaxPressure = pa.PassiveMaxPressure
        pb.UseMaxPassivePressure = pa.UseMaxPassivePressure

        pb.UseElasticityRigidityEquations = pa.UseElasticityRigidityEquations
        pb.PARATIE_UseConventionalFS = pa.PARATIE_UseConventionalFS
        pb.UseLongTermConditions = pa.UseLongTermConditions
        pb.UseWedgeOptimization = pa.UseWedgeOptimization

        pb.fj = pa.fj
        pb.fk = pa.fk
        pb.fe = pa.fe
        pb.fd = pa.fd
        pb.fg = pa.fg
        pb.ff = pa.ff
        pb.fi = pa.fi
        pb.fh = pa.fh

        pb.UseDifferentCenterWaterEL = pa.UseDifferentCenterWaterEL
        pb.OptionStoreIntermediateSlopes = pa.OptionStoreIntermediateSlopes
        pb.IncludeWallFrictionForClays = pa.IncludeWallFrictionForClays
        pb.SlopeCharacterize = pa.SlopeCharacterize
        pb.FSslopeMinSuggested = pa.FSslopeMinSuggested

        pb.Calculate_AxialGEO = pa.Calculate_AxialGEO
        pb.LoadTestIndex = pa.LoadTestIndex
        pb.fz = pa.fz


        If m3 Then

            Dim dummysl As New SurfaceLineModule.SurfaceLine

            ' When the source has no surface lines, the target list is cleared and the copy ends
            ' here.
            If pa.SurfaceLineList Is Nothing Then
                pb.SurfaceLineList.Clear()
                Exit Sub
            End If

            For i = 0 To pa.SurfaceLineList.Count - 1

                pb.SurfaceLineList.Add(New SurfaceLineModule.SurfaceLine)
                ' Each new blank line is filled through Copy, called on a throwaway instance with
                ' the source line and target line. Index i matches the new entry only if pb's list
                ' was empty before.
                dummysl.Copy(pa.SurfaceLineList(i), pb.SurfaceLineList(i))

            Next

        End If



    End Sub

    ''' <summary>
    ''' Copies the LeftSurface array element by element, resizing pb's array to pa's upper bound
    ''' first. When the flag is set, method settings are copied too, but neither multi-codes nor
    ''' surface lines.
    ''' </summary>
    Public Sub CopyStage_Surfaces(ByRef pa As StageListHelpers.StageSettings, ByRef pb As StageListHelpers.StageSettings, ByRef bTraveDodo As Boolean)

        Dim asd As Integer = pa.LeftSurface.GetUpperBound(0)
        ' ReDim Preserve keeps pb's existing values while matching pa's length. The loop then
        ' overwrites every kept slot, so no stale element survives.
        ReDim Preserve pb.LeftSurface(asd)

        For i = 0 To asd
            pb.LeftSurface(i) = pa.LeftSurface(i)
        Next

        ' With m1 False and m3 False, pb keeps its own codes and surface lines. Only an empty
        ' multi-code list gets one disabled entry.
        If bTraveDodo Then CopyStage_Methods(pa, pb, False, True, False)

    End Sub

    ''' <summary>
    ''' Scans characters p1 through p2 for the first one equal to chr's first character. It returns
    ''' the text from p1 up to that character, without it when b is True and with it otherwise. When
    ''' there is no match, or a position falls beyond the string, it returns "".
    ''' </summary>
    Public Function GetTextToChar(ss As String, p1 As Integer, p2 As Integer, chr As String, b As Boolean) As String

        Dim i As Integer

        Try
            Dim id2 As Integer

            For id As Integer = p1 To p2

                i = Asc(ss.Substring(id, 1))
                id2 = Asc(chr)

                Try
                    Dim test As String = ss.Substring(id, 1)
                    Dim test2 As String = ss.Substring(id + 1, 1)
                Catch ex As Exception

                End Try

                ' Example: ss = "ab,cd", p1 = 0, p2 = 4, chr = ",". The match is at 2, so b True
                ' returns "ab" and b False returns "ab,".
                If i = id2 Then

                    Dim dummy As Integer = id

                    If b Then
                        Return ss.Substring(p1, dummy - p1)
                    Else
                        Return ss.Substring(p1, dummy + 1 - p1)
                    End If

                End If

            Next
            Return ""

        Catch ex As Exception
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Returns the text from p1 up to the next chr and moves the ByRef p1 past it, so repeated
    ''' calls walk through a delimited line. A missing delimiter makes Substring throw, which
    ''' returns "" with p1 unchanged.
    ''' </summary>
    Public Function GetTextToCharNew(ByRef line As String, ByRef p1 As Integer, ByRef chr As Char) As String

        Try
            Dim idtext As Integer = line.IndexOf(chr, p1)
            Dim strLine As String = line.Substring(p1, idtext - p1)
            ' Code 44 is the comma: the cursor jumps three characters past it. Example: in "12,,
            ' 34" the comma is at 2, so p1 becomes 5, the position of "3"; any other delimiter
            ' advances just one character.
            If Asc(chr) = 44 Then
                p1 = idtext + 3
            Else
                p1 = idtext + 1
            End If
            Return strLine

        Catch ex As Exception
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Variant that can keep the delimiter (b False) and moves p1 only when changep1 is True. A "{"
    ''' delimiter skips three characters, any other skips one.
    ''' </summary>
    Public Function GetTextToCharNew(ByRef line As String, ByRef p1 As Integer, chr As String, b As Boolean, ByRef changep1 As Boolean) As String

        Dim idEnd As Integer
        Dim strLine As String

        Try

            idEnd = line.IndexOf(chr, p1)

            ' Text is taken only when the delimiter lies strictly after p1. If it sits right at
            ' p1, strLine is never assigned and the function returns Nothing.
            If idEnd > p1 Then

                If b Then
                    strLine = line.Substring(p1, idEnd - p1)
                Else
                    strLine = line.Substring(p1, idEnd + 1 - p1)
                End If

            End If

            If changep1 Then

                If chr = "{" Then
                    p1 = idEnd + 3
                Else
                    p1 = idEnd + 1
                End If

            End If

        Catch ex As Exception
            Return ""
        End Try

        Return strLine

    End Function

    ''' <summary>
    ''' Semicolon-delimited variant: it returns the field from p1 and advances p1 by the field
    ''' length plus 3. Example: in "ab;  cd" from 0 it returns "ab" and moves p1 to 5, the position
    ''' of "c".
    ''' </summary>
    Public Function GetTextToCharNew(ByRef line As String, ByRef p1 As Integer) As String

        Dim idEnd As Integer
        Dim strLine As String

        Try

            idEnd = line.IndexOf(";", p1)
            strLine = line.Substring(p1, idEnd - p1)
            p1 = p1 + strLine.Length + 3

        Catch ex As Exception
            Return ""
        End Try

        Return strLine

    End Function

    ''' <summary>
    ''' Returns the text up to the next chr and sets p1 just after the delimiter, one character past
    ''' it. Without a delimiter it returns "" and leaves p1 unchanged.
    ''' </summary>
    Public Function GetTextToCharNew(ByRef line As String, ByRef p1 As Integer, ByRef chr As String, ByRef changep1 As Boolean) As String

        Dim idEnd As Integer
        Dim strLine As String

        Try

            idEnd = line.IndexOf(chr, p1)
            strLine = line.Substring(p1, idEnd - p1)

            p1 = p1 + strLine.Length + 1

        Catch ex As Exception
            Return ""
        End Try

        Return strLine

    End Function

    ''' <summary>
    ''' Reads the next line from open file number FR and adds the CrLf that LineInput strips, so
    ''' text searches can still find a line end. n is reset to 0.
    ''' </summary>
    Public Sub ReadFileLineAndResetN(ByRef b As String, ByRef FR As Integer, ByRef n As Integer)

        b = LineInput(FR) & vbCrLf
        n = 0
    End Sub

    ''' <summary>
    ''' Skips count lines before reading the kept one, so count 0 behaves like the shorter overload.
    ''' Reading past end of file throws from LineInput.
    ''' </summary>
    Public Sub ReadFileLineAndResetN(ByRef b As String, ByRef FR As Integer, ByRef n As Integer, ByRef count As Integer)

        Dim p As Integer

        For p = 0 To count - 1
            LineInput(FR)
        Next

        b = LineInput(FR) & vbCrLf
        n = 0
    End Sub

    ''' <summary>
    ''' Fills the first two entries of the unit-conversion table from BinaryResources. The array
    ''' needs at least two elements, and entries beyond index 1 are left untouched.
    ''' </summary>
    Public Sub SetUnitConversion(ByRef a() As UnitConversion)

        a(0).CrossSectionArea = BinaryResources.GetDouble(2900)
        a(0).CohesionCoefficient = BinaryResources.GetDouble(3408)
        a(0).D = BinaryResources.GetDouble(2902)
        ' D and Dx read the same resource, so both start equal in this entry. Entry 1 does the
        ' same with its own resource.
        a(0).Dx = BinaryResources.GetDouble(2902)
        a(0).E = BinaryResources.GetDouble(3409)
        a(0).PoissonRatio = BinaryResources.GetDouble(2903)
        a(0).DensityFactor = BinaryResources.GetDouble(3395)
        a(0).Gravity = BinaryResources.GetDouble(3410)
        a(0).SecondMoment = BinaryResources.GetDouble(3411)
        a(0).L = BinaryResources.GetDouble(310)
        a(0).Moment = BinaryResources.GetDouble(3412)
        a(0).SectionModulus = BinaryResources.GetDouble(2901)
        a(0).EnergyFactor = BinaryResources.GetDouble(3413)
        a(0).Weight = BinaryResources.GetDouble(3414)
        ' PressureRatio reads the same resource as DensityFactor, so the two values always match
        ' after this call.
        a(0).PressureRatio = BinaryResources.GetDouble(3395)
        a(0).FrictionFactor = BinaryResources.GetDouble(3415)
        ''''' Digits set
        a(0).m = BinaryResources.GetInt(3)
        a(0).p = BinaryResources.GetInt(2)
        a(0).i = BinaryResources.GetInt(2)
        a(0).j = BinaryResources.GetInt(2)
        ' ModulusDigits, n, r and Code11 are fixed at 1 here; the other digit fields come from
        ' resources.
        a(0).ModulusDigits = 1
        a(0).rF = BinaryResources.GetInt(2)
        a(0).n = 1
        a(0).k = BinaryResources.GetInt(2)
        a(0).r = 1
        a(0).h = BinaryResources.GetInt(2)
        a(0).q = BinaryResources.GetInt(3)
        a(0).o = BinaryResources.GetInt(15)
        a(0).Code11 = 1
        a(0).t = BinaryResources.GetInt(3)

        '======================
        a(1).CrossSectionArea = BinaryResources.GetDouble(3416)
        ' Entry 1 is filled the same way as entry 0, but from its own resource indices; the digit
        ' settings below match entry 0's.
        a(1).CohesionCoefficient = BinaryResources.GetDouble(3417)
        a(1).D = BinaryResources.GetDouble(627)
        a(1).Dx = BinaryResources.GetDouble(627)
        a(1).E = BinaryResources.GetDouble(3418)
        a(1).PoissonRatio = BinaryResources.GetDouble(3419)
        a(1).DensityFactor = BinaryResources.GetDouble(3420)
        a(1).Gravity = BinaryResources.GetDouble(3320)
        a(1).SecondMoment = BinaryResources.GetDouble(3421)
        a(1).L = BinaryResources.GetDouble(448)
        a(1).Moment = BinaryResources.GetDouble(3422)
        a(1).SectionModulus = BinaryResources.GetDouble(3423)
        a(1).EnergyFactor = BinaryResources.GetDouble(3424)
        a(1).Weight = BinaryResources.GetDouble(3425)
        a(1).PressureRatio = BinaryResources.GetDouble(3420)
        a(1).FrictionFactor = BinaryResources.GetDouble(3426)


        ''''' Digits set
        a(1).m = BinaryResources.GetInt(3)
        a(1).p = BinaryResources.GetInt(2)
        a(1).i = BinaryResources.GetInt(2)
        a(1).j = BinaryResources.GetInt(2)
        a(1).ModulusDigits = 1
        a(1).rF = BinaryResources.GetInt(2)
        a(1).n = 1
        a(1).k = BinaryResources.GetInt(2)
        a(1).r = 1
        a(1).h = BinaryResources.GetInt(2)
        a(1).q = BinaryResources.GetInt(3)

        a(1).o = BinaryResources.GetInt(15)
        a(1).Code11 = 1
        a(1).t = BinaryResources.GetInt(3)

    End Sub

End Module
