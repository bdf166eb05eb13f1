' Reads one retaining wall's saved record out of a delimited project string into a Wall object,
' moving one integer cursor from the given start to the end of the record and returning where it
' stopped. Fields are taken in a fixed order: early ones through GetTextToChar with the cursor
' advanced by hand, later ones through GetTextToCharNew. Nested parts such as slabs, sheet piles,
' the steel beam, user beams, lagging settings and the box sheet are passed to their own readers
' along with the cursor. Most fields past the basic ones are gated on the file's Version, and an
' older file gets a fixed or derived default instead, so the blocks must stay in the order the
' record was written. A local RetainingWall collects analysis values such as L, Top, Nd and the
' friction angles, and several later defaults are taken from them.
Option Explicit On
Option Strict Off
Imports DeepEx.GlobalSettings

Partial Friend Module WallDesign
    Partial Public Class Wall
        ''' <summary>
        ''' Returns the cursor position just past this wall's record, while pos is only read as the
        ''' start and Wall is filled in place, with Diaphragm, Offsets and UserBeams resized here.
        ''' Option Strict Off lets the text from GetTextToChar go straight into numeric and boolean
        ''' properties. A field read with sep as its terminator is followed by an advance of PrB,
        ''' and a field read with an empty terminator closes a group and is followed by an advance
        ''' of PrN.
        ''' </summary>
        Function StringToWall(ByRef s As String, ByRef Wall As Wall, ByVal Version As Double, ByRef sep As String, ByRef pos As Integer, ByRef ReNew As Boolean, ByRef UnitSystem0 As ProjectInfoHelper.ProjectInfo2, ByRef pFoundationMain As CountryLookup.ProjectModel) As Integer
            Dim tempS As String
            ' Upper bound passed to every GetTextToChar call: the string length less PrB.
            Dim l As Integer = s.Length - PrB
            Dim pj As Integer, n As Integer, n0 As Integer
            Dim db As Double
            Dim weldFlag As Boolean
            Dim I1 As New WallAnalysis.RetainingWall

            n = pos
            ' The name forms a group of its own, so it is read with an empty terminator and the
            ' cursor then skips PrN.
            Wall.Name = GetTextToChar(s, n, l, "", PrB)
            ' For these fields the cursor moves by the length of the assigned value's ToString
            ' form rather than the raw token, so they rely on the saved text having exactly that
            ' length.
            tempS = Wall.Name.ToString
            n = n + tempS.Length + PrN
            'read Soil ASI = APO THN DESCRIPTION GIA THN EISAGOGH DATA STIS EPITREPTEA THESEIS
            I1.X = GetTextToChar(s, n, l, sep, PrB) 'x
            tempS = I1.X.ToString
            n = n + tempS.Length + PrB
            I1.Top = GetTextToChar(s, n, l, sep, PrB) 'top
            tempS = I1.Top.ToString
            n = n + tempS.Length + PrB
            Wall.Econc = GetTextToChar(s, n, l, sep, PrB) 'Econc
            tempS = Wall.Econc.ToString
            n = n + tempS.Length + PrB
            Wall.Esteel = GetTextToChar(s, n, l, sep, PrB) 'Esteel
            tempS = Wall.Esteel.ToString
            n = n + tempS.Length + PrB
            Wall.Fc = GetTextToChar(s, n, l, sep, PrB)  'Fc
            tempS = Wall.Fc.ToString
            n = n + tempS.Length + PrB
            Wall.FyRebar = GetTextToChar(s, n, l, sep, PrB)  'FyRebar
            tempS = Wall.FyRebar.ToString
            n = n + tempS.Length + PrB
            Wall.FySteel = GetTextToChar(s, n, l, sep, PrB)  'FySteel
            tempS = Wall.FySteel.ToString
            n = n + tempS.Length + PrB
            Wall.ELpass = GetTextToChar(s, n, l, sep, PrB)  'ELpass (spiles)
            tempS = Wall.ELpass.ToString
            n = n + tempS.Length + PrB
            I1.Nd = GetTextToChar(s, n, l, sep, PrB) 'nd
            tempS = I1.Nd.ToString
            n = n + tempS.Length + PrB
            I1.L = GetTextToChar(s, n, l, sep, PrB) 'L
            tempS = I1.L.ToString
            n = n + tempS.Length + PrB
            Wall.Lb = GetTextToChar(s, n, l, sep, PrB) 'Lb
            tempS = Wall.Lb.ToString
            n = n + tempS.Length + PrB
            Wall.S = GetTextToChar(s, n, l, sep, PrB) 'S
            tempS = Wall.S.ToString
            n = n + tempS.Length + PrB
            Wall.Sact = GetTextToChar(s, n, l, sep, PrB)
            tempS = Wall.Sact.ToString
            n = n + tempS.Length + PrB
            Wall.Spass = GetTextToChar(s, n, l, sep, PrB)
            tempS = Wall.Spass.ToString
            n = n + tempS.Length + PrB
            ' From here the raw token is kept in tempS and converted afterwards, so the advance
            ' uses the length of the text actually read.
            tempS = GetTextToChar(s, n, l, sep, PrB)
            Wall.UseElPass = CBool(tempS)
            n = n + tempS.Length + PrB
            tempS = GetTextToChar(s, n, l, sep, PrB)
            Wall.WallType = CInt(tempS)
            n = n + tempS.Length + PrB
            tempS = GetTextToChar(s, n, l, "", PrB)
            Wall.Width = CDbl(tempS)  'W
            n = n + tempS.Length + PrN

            ' The friction fields form a new group, because Width closed the previous one with a
            ' PrN advance.
            I1.DFrictionType = GetTextToChar(s, n, l, sep, PrB) 'DFrictionType
            tempS = I1.DFrictionType.ToString
            n = n + tempS.Length + PrB

            I1.DFR = GetTextToChar(s, n, l, sep, PrB)  'DFR
            tempS = I1.DFR.ToString
            n = n + tempS.Length + PrB

            I1.DFRP = GetTextToChar(s, n, l, "", PrB)  ':(DfrPass)
            tempS = I1.DFRP.ToString
            n = n + tempS.Length + PrN

            ' Each Version gate reads its fields only when the file is new enough. Dropping or
            ' moving a gate would shift the cursor for every later field.
            If Version >= oIni.oProVer.ver15 Then
                I1.Y = GetTextToChar(s, n, l, "", PrB)
                tempS = I1.Y.ToString
                n = n + tempS.Length + PrN
            End If

            If Version >= oIni.oProVer.ver280 Then
                tempS = GetTextToChar(s, n, l, "", PrB)
                Wall.UseReinforcement = CBool(tempS)
                n = n + tempS.Length + PrN
            End If

            ' Files at or below ver254 store a single slab, which goes into index 1 of the
            ' one-entry Diaphragm and Offsets arrays.
            If Version <= oIni.oProVer.ver254 Then
                'OPER1=1: CHANGE STRUCTURE OF SLABS
                ReDim Preserve Wall.Diaphragm(PrN - 1)
                ReDim Preserve Wall.Offsets(PrN - 1)
                ' The offset of that single slab is the length I1.L read above.
                Wall.Offsets(1) = I1.L
                n = SlabReportHelpers.StringToSlab(s, n, Wall.Diaphragm(1), sep, Version, pFoundationMain.GeneralInfo)
                ' The shear reinforcement of the single slab comes as six fields, and only the
                ' last one closes the group.
                If Version >= oIni.oProVer.ver281 Then
                    tempS = GetTextToChar(s, n, l, sep, PrB)
                    Wall.Diaphragm(1).IsSpiral = CBool(tempS)
                    n = n + tempS.Length + PrB
                    tempS = GetTextToChar(s, n, l, sep, PrB)
                    Wall.Diaphragm(1).ShearRebar.Name = (tempS)
                    n = n + tempS.Length + PrB
                    tempS = GetTextToChar(s, n, l, sep, PrB)
                    Wall.Diaphragm(1).ShearRebar.SteelArea = CDbl(tempS)
                    n = n + tempS.Length + PrB
                    tempS = GetTextToChar(s, n, l, sep, PrB)
                    Wall.Diaphragm(1).ShearRebar.Diameter = CDbl(tempS)
                    n = n + tempS.Length + PrB
                    tempS = GetTextToChar(s, n, l, sep, PrB)
                    Wall.Diaphragm(1).ShearSpacingHorizontal = CDbl(tempS)
                    n = n + tempS.Length + PrB
                    tempS = GetTextToChar(s, n, l, "", PrB)
                    Wall.Diaphragm(1).ShearSpacingVertical = CDbl(tempS)
                    n = n + tempS.Length + PrN
                End If
            Else
                ' Newer files store the slab count followed by the UseMultipleSlabs flag.
                tempS = GetTextToChar(s, n, l, sep, PrB)
                n0 = CInt(tempS) 'No
                n = n + tempS.Length + PrB

                tempS = GetTextToChar(s, n, l, "", PrB)
                Wall.UseMultipleSlabs = CBool(tempS)
                n = n + tempS.Length + PrN

                ' Sized so that indices 1 to n0 exist; with n0 = 0 the loop reads nothing and no
                ' slab data is consumed.
                ReDim Preserve Wall.Diaphragm(CInt(n0 + PrN - 1))
                ReDim Preserve Wall.Offsets(CInt(n0 + PrN - 1))
                For pj = 1 To n0
                    ' Each slab is preceded by its own offset in a group of one field, then the
                    ' slab reader returns the cursor past the slab.
                    tempS = GetTextToChar(s, n, l, "", PrB)
                    Wall.Offsets(pj) = CDbl(tempS)
                    n = n + tempS.Length + PrN
                    n = SlabReportHelpers.StringToSlab(s, n, Wall.Diaphragm(pj), sep, Version, pFoundationMain.GeneralInfo)
                    ' Type 0 slabs get one thickness top and bottom: WebThickness 30 and
                    ' FlangeWidth 25 both become 30.
                    If Wall.Diaphragm(pj).Type = 0 Then
                        'assign same thickness at top/bot
                        Wall.Diaphragm(pj).FlangeWidth = Math.Max(Wall.Diaphragm(pj).WebThickness, Wall.Diaphragm(pj).FlangeWidth)
                        Wall.Diaphragm(pj).WebThickness = Wall.Diaphragm(pj).FlangeWidth
                    End If

                    ' Same six shear fields as in the old layout, read per slab.
                    tempS = GetTextToChar(s, n, l, sep, PrB)
                    Wall.Diaphragm(pj).IsSpiral = CBool(tempS)
                    n = n + tempS.Length + PrB
                    tempS = GetTextToChar(s, n, l, sep, PrB)
                    Wall.Diaphragm(pj).ShearRebar.Name = (tempS)
                    n = n + tempS.Length + PrB
                    tempS = GetTextToChar(s, n, l, sep, PrB)
                    Wall.Diaphragm(pj).ShearRebar.SteelArea = CDbl(tempS)
                    n = n + tempS.Length + PrB
                    tempS = GetTextToChar(s, n, l, sep, PrB)
                    Wall.Diaphragm(pj).ShearRebar.Diameter = CDbl(tempS)
                    n = n + tempS.Length + PrB
                    tempS = GetTextToChar(s, n, l, sep, PrB)
                    Wall.Diaphragm(pj).ShearSpacingHorizontal = CDbl(tempS)
                    n = n + tempS.Length + PrB
                    tempS = GetTextToChar(s, n, l, "", PrB)
                    Wall.Diaphragm(pj).ShearSpacingVertical = CDbl(tempS)
                    n = n + tempS.Length + PrN

                Next
            End If

            ' The sheet pile and steel beam readers each return the cursor after their data, so
            ' their order here is fixed.
            n = SheetPileTools.StringToSheetPile(s, n, Wall.Sheet, sep, Version)

            n = SteelBeamXml.StringToSteelBeam(s, n, Wall.Beam, sep, Version)
            ' DES is copied from the Section just read, so it always matches the loaded beam.
            Wall.Beam.DES = Wall.Beam.Section

            ' Older files get one default user beam spanning from I1.Top down by I1.L, e.g. Top 0
            ' and L 12 give Ztop 0 and Zbot -12.
            If Version < oIni.oProVer.ver282 Then
                'old code
                ReDim Wall.UserBeams(PrN - 1)
                Wall.UserBeams(1).ElasticModulus = 0
                Wall.UserBeams(1).ERC1 = 1
                Wall.UserBeams(1).ERC2 = 1
                Wall.UserBeams(1).MomentOfInertia = 0
                Wall.UserBeams(1).Ztop = I1.Top
                Wall.UserBeams(1).Zbot = I1.Top - I1.L
            Else
                ' Newer files give a count, then that many user beam records, each read by
                ' StringToUserBeam, which returns the next position.
                tempS = GetTextToChar(s, n, l, "", PrB)
                n0 = CInt(tempS) 'user beam's counter
                n = n + tempS.Length + PrN
                ReDim Wall.UserBeams(CInt(n0 + PrN - 1))
                For pj = 1 To n0
                    n = StringToUserBeam(s, n, Wall.UserBeams(pj), Version, sep)
                Next
            End If
            ' Files before ver283 get SP_ClaysIgnore True and SP_ClaysM 2.
            If Version >= oIni.oProVer.ver283 Then
                tempS = GetTextToChar(s, n, l, sep, PrB)
                Wall.SP_ClaysIgnore = CBool(tempS)
                n = n + tempS.Length + PrB
                tempS = GetTextToChar(s, n, l, "", PrB)
                Wall.SP_ClaysM = CDbl(tempS)
                n = n + tempS.Length + PrN
            Else
                Wall.SP_ClaysIgnore = True
                Wall.SP_ClaysM = 2
            End If

            If Version >= oIni.oProVer.ver284 Then
                tempS = GetTextToChar(s, n, l, "", PrB)
                ' Older files derive db from length over Nd, rounded to two places, e.g. L 12 and
                ' Nd 7 give 1.71.
                db = CDbl(tempS)
                n = n + tempS.Length + PrN
            Else
                db = Math.Round(I1.L / I1.Nd, 2)
            End If

            ' Files up to ver285 get unit weights from the project's unit system; a unit system
            ' other than SI or English leaves gConc and gSteel as they were.
            If Version <= oIni.oProVer.ver285 Then
                Select Case UnitSystem0.UnitSystem
                    Case eUnitSystem.SI
                        Wall.gConc = 25
                        Wall.gSteel = 78.5
                    Case eUnitSystem.English
                        Wall.gConc = 3846
                        Wall.gSteel = 12100
                End Select
            Else
                tempS = GetTextToChar(s, n, l, sep, PrB)
                Wall.gConc = CDbl(tempS)
                n = n + tempS.Length + PrB
                tempS = GetTextToChar(s, n, l, "", PrB)
                Wall.gSteel = CDbl(tempS)
                n = n + tempS.Length + PrN
            End If

            ' Files before ver290 get adhesionPer 100.
            If Version < oIni.oProVer.ver290 Then
                I1.adhesionPer = 100
            Else
                tempS = GetTextToChar(s, n, l, "", PrB)
                I1.adhesionPer = CDbl(tempS)
                n = n + tempS.Length + PrN
            End If

            ' FcTP and UsePlainConcrete share one group; older files get 24 and True.
            If Version >= oIni.oProVer.ver292 Then
                tempS = GetTextToChar(s, n, l, sep, PrB)
                Wall.FcTP = CDbl(tempS)
                n = n + tempS.Length + PrB

                tempS = GetTextToChar(s, n, l, "", PrB)
                Wall.UsePlainConcrete = CBool(tempS)
                n = n + tempS.Length + PrN
            Else
                Wall.FcTP = 24 'MPa
                Wall.UsePlainConcrete = True
            End If

            ' Older files fill with concrete by default.
            If Version >= oIni.oProVer.ver293 Then
                tempS = GetTextToChar(s, n, l, "", PrB)
                Wall.FillWConcrete = CBool(tempS)
                n = n + tempS.Length + PrN
            Else
                Wall.FillWConcrete = True
            End If
            ' Older files use pipe threading with a factor of 0.87.
            If Version >= oIni.oProVer.ver294 Then
                tempS = GetTextToChar(s, n, l, sep, PrB)
                Wall.UsePipeThread = CBool(tempS)
                n = n + tempS.Length + PrB

                tempS = GetTextToChar(s, n, l, "", PrB)
                Wall.ThreadReduce = CDbl(tempS)
                n = n + tempS.Length + PrN
            Else
                Wall.UsePipeThread = True
                Wall.ThreadReduce = 0.87 '(13% REDUCTION)
            End If

            ' This gate has no Else, so for older files the three material indexes keep whatever
            ' values the Wall already held.
            If Version >= oIni.oProVer.ver295 Then
                tempS = GetTextToChar(s, n, l, sep, PrB)
                Wall.SteelMatIndex = CInt(tempS)
                n = n + tempS.Length + PrB

                tempS = GetTextToChar(s, n, l, sep, PrB)
                Wall.ConcMatIndex = CInt(tempS)
                n = n + tempS.Length + PrB

                tempS = GetTextToChar(s, n, l, "", PrB)
                Wall.ConcSteelIndex = CInt(tempS)
                n = n + tempS.Length + PrN
            End If
            ' The four fixity flags share one group, and all four default to False for older
            ' files.
            If Version >= oIni.oProVer.ver296 Then
                tempS = GetTextToChar(s, n, l, sep, PrB)
                I1.FIX_ROT_bot = CBool(tempS)
                n = n + tempS.Length + PrB
                tempS = GetTextToChar(s, n, l, sep, PrB)
                I1.FIX_ROT_top = CBool(tempS)
                n = n + tempS.Length + PrB
                tempS = GetTextToChar(s, n, l, sep, PrB)
                I1.FIX_TR_bot = CBool(tempS)
                n = n + tempS.Length + PrB
                tempS = GetTextToChar(s, n, l, "", PrB)
                I1.FIX_TR_top = CBool(tempS)
                n = n + tempS.Length + PrN
            Else
                I1.FIX_ROT_bot = False
                I1.FIX_ROT_top = False
                I1.FIX_TR_bot = False
                I1.FIX_TR_top = False
            End If

            ' Five lagging and cap fields in one group; older files get type, position and both
            ' indexes 1, and a cap thickness of 8.
            If Version >= oIni.oProVer.ver297 Then
                tempS = GetTextToChar(s, n, l, sep, PrB) 'Wall.LagType
                Wall.LagType = CInt(tempS)
                n = n + tempS.Length + PrB

                tempS = GetTextToChar(s, n, l, sep, PrB) ' Wall.LagPosition
                Wall.LagPosition = CInt(tempS)
                n = n + tempS.Length + PrB

                tempS = GetTextToChar(s, n, l, sep, PrB) ' Wall.LagIndex_Conc
                Wall.LagIndex_Conc = CInt(tempS)
                n = n + tempS.Length + PrB

                tempS = GetTextToChar(s, n, l, sep, PrB) ' Wall.LagIndex_Timber
                Wall.LagIndex_Timber = CInt(tempS)
                n = n + tempS.Length + PrB

                tempS = GetTextToChar(s, n, l, "", PrB)
                Wall.CapThickness = CDbl(tempS)
                n = n + tempS.Length + PrN
            Else
                Wall.LagType = 1
                Wall.LagPosition = 1
                Wall.LagIndex_Conc = 1
                Wall.LagIndex_Timber = 1
                Wall.CapThickness = 8
            End If

            ' Older files take ConcreteEffectI from the settings default rather than from the
            ' record.
            If Version >= oIni.oProVer.ver298 Then
                tempS = GetTextToChar(s, n, l, "", PrB)
                Wall.ConcreteEffectI = CDbl(tempS)
                n = n + tempS.Length + PrN
            Else
                Wall.ConcreteEffectI = oIni.ConcreteEffectIDefault
            End If
            ' Older files get an unbraced subgrade length of 60.
            If Version >= oIni.oProVer.ver299 Then
                tempS = GetTextToChar(s, n, l, "", PrB)
                Wall.LxUnbraced_Subgrade = CDbl(tempS)
                n = n + tempS.Length + PrN
            Else
                Wall.LxUnbraced_Subgrade = 60 'cm
            End If

            'usepileoffset (depricated)
            If Version >= oIni.oProVer.ver255 Then
                ' Four pile offset fields in one group; older files get True, 8, True and 8.
                tempS = GetTextToChar(s, n, l, sep, PrB)
                Wall.UsePileOffset = CBool(tempS)
                n = n + tempS.Length + PrB
                tempS = GetTextToChar(s, n, l, sep, PrB)
                Wall.PileOffset = CDbl(tempS)
                n = n + tempS.Length + PrB
                tempS = GetTextToChar(s, n, l, sep, PrB)
                Wall.PileOffsetRigidBehavior = CBool(tempS)
                n = n + tempS.Length + PrB
                tempS = GetTextToChar(s, n, l, "", PrB)
                Wall.PileOffsetStiffnessFactor = CDbl(tempS)
                n = n + tempS.Length + PrN
            Else
                Wall.UsePileOffset = True
                Wall.PileOffset = 8 'cm
                Wall.PileOffsetRigidBehavior = True
                Wall.PileOffsetStiffnessFactor = 8 '(Tension Factor)
            End If

            ' Older files get adhesionPerSu 8.
            If Version >= oIni.oProVer.ver256 Then
                tempS = GetTextToChar(s, n, l, "", PrB)
                I1.adhesionPerSu = CDbl(tempS)
                n = n + tempS.Length + PrN
            Else
                I1.adhesionPerSu = 8
            End If

            ' Files up to ver212 always use cover; newer ones store the flag.
            If Version <= oIni.oProVer.ver212 Then
                Wall.UseCover = True
            Else
                tempS = GetTextToChar(s, n, l, "", PrB)
                Wall.UseCover = CBool(tempS)
                n = n + tempS.Length + PrN
            End If
            ' This gate is strictly after ver300. A count is followed by that many boolean groups,
            ' each consumed only to move the cursor on, so weldFlag ends holding the last one.
            If Version > oIni.oProVer.ver300 Then
                tempS = GetTextToChar(s, n, l, "", PrB)
                n0 = CInt(tempS)
                n = n + tempS.Length + PrN
                If n0 >= 1 Then
                    For pj = 1 To n0
                        tempS = GetTextToChar(s, n, l, "", PrB)
                        weldFlag = CBool(tempS)
                        n = n + tempS.Length + PrN
                    Next
                End If
            End If

            ' This gate and the IsSlave gate compare against oPreProVer thresholds rather than
            ' oProVer; older files get a double channel with offset 60.
            If Version >= oIni.oPreProVer.ver259 Then
                tempS = GetTextToChar(s, n, l, sep, PrB)
                Wall.UseDoubleChannel = CBool(tempS)
                n = n + tempS.Length + PrB
                tempS = GetTextToChar(s, n, l, "", PrB)
                Wall.ChannelOffset = CDbl(tempS)
                n = n + tempS.Length + PrN
            Else
                Wall.UseDoubleChannel = True
                Wall.ChannelOffset = 60
            End If

            If Version >= oIni.oPreProVer.ver215 Then
                ' From here reads use GetTextToCharNew, and no explicit advance of n follows them,
                ' unlike the GetTextToChar pattern above.
                I1.IsSlave = CBool(UnitConversions.GetTextToCharNew(s, n))
            Else
                I1.IsSlave = (True)
            End If
            ' Swater starts equal to Sact, and for ver262 and later it is replaced by the stored
            ' value below.
            Wall.Swater = Wall.Sact
            'changes for worksheetExp
            If Version <= oIni.oProVer.ver301 Then
                ' Files up to ver301 have no stored wall type class, so it is worked out from the
                ' Wall as filled so far, with the pipe not custom and PileType 1.
                Dim W1 = New WallTypeCatalog.WallTypeClass
                Wall.WallTypeClassIndex = W1.DetermineWallTypeClassInteger(Wall)
                Wall.PipeIsCustom = (False)
                Wall.PileType = 1
            Else
                ' Newer files store the class index, the custom pipe flag and the pile type as
                ' three consecutive fields.
                Wall.WallTypeClassIndex = CInt(UnitConversions.GetTextToCharNew(s, n, sep))
                Wall.PipeIsCustom = CBool(UnitConversions.GetTextToCharNew(s, n, sep))
                Wall.PileType = CInt(UnitConversions.GetTextToCharNew(s, n))
            End If
            If Version >= oIni.oProVer.ver262 Then
                Wall.Swater = CDbl(UnitConversions.GetTextToCharNew(s, n))
            End If
            If Version >= oIni.oProVer.ver263 Then
                Wall.PipesIncludeConcreteCap = CBool(UnitConversions.GetTextToCharNew(s, n))
            Else
                Wall.PipesIncludeConcreteCap = False
            End If
            ' Files from ver253 on carry a second sheet pile record plus its combined data; older
            ' ones reuse Sheet as CombinedSheet.
            If Version >= oIni.oProVer.ver253 Then
                n = SheetPileTools.StringToSheetPile(s, n, Wall.CombinedSheet, sep, Version)
                SheetPileTools.CombinedSheetPileAdditionalData_FromString(s, Wall.CombinedSheetData, Version, sep, n)
            Else
                Wall.CombinedSheet = Wall.Sheet
            End If
            ' Tolerance limits are read into the local analysis object for every version, with the
            ' unit system passed along.
            StringToToleranceLimits(s, I1.Anchorage, sep, Version, n, UnitSystem0)
            If Version >= oIni.oProVer.ver265 Then
                ' An existing Lag_Settings is kept and refilled, and a new one is created only
                ' when none is present; older files always get a fresh default instance.
                If Wall.Lag_Settings Is Nothing Then Wall.Lag_Settings = New LaggingDesign.LaggingSettings
                Wall.Lag_Settings.FromString(s, sep, n, Version)
            Else
                Wall.Lag_Settings = New LaggingDesign.LaggingSettings
            End If
            If Version >= oIni.oProVer.ver266 Then
                ' Older files treat empty secant piles as the same size as the wall, so their size
                ' defaults to Width.
                Wall.Secant_EmptyPile_Different = CBool(UnitConversions.GetTextToCharNew(s, n, sep))
                Wall.Secant_EmptyPile_Size = CDbl(UnitConversions.GetTextToCharNew(s, n))
            Else
                Wall.Secant_EmptyPile_Different = False
                Wall.Secant_EmptyPile_Size = Wall.Width
            End If
            If Version >= oIni.oProVer.ver267 Then
                ' Older files mark the unreinforced concrete material as -1.
                Wall.UnreinforcedConcMatIndex = CInt(UnitConversions.GetTextToCharNew(s, n))
            Else
                Wall.UnreinforcedConcMatIndex = -1
            End If

            If Version >= oIni.oProVer.ver268 Then
                ' Older files have a single empty pile setting and zero empty piles.
                Wall.Secant_MultipleEmptyPiles = CBool(UnitConversions.GetTextToCharNew(s, n, sep))
                Wall.Secant_NemptyPiles = CInt(UnitConversions.GetTextToCharNew(s, n))
            Else
                Wall.Secant_MultipleEmptyPiles = False
                Wall.Secant_NemptyPiles = 0
            End If

            If Version >= oIni.oProVer.ver269 Then
                ' Older files use the passive and active deltas read earlier (DFR and DFRP), so
                ' those values must be read before this point.
                I1.OptUseDifferentActiveDelta = CBool(UnitConversions.GetTextToCharNew(s, n, sep))
                I1.DFR_A = CDbl(UnitConversions.GetTextToCharNew(s, n, sep)) ':(Dfra)
                I1.DFR_AP = CDbl(UnitConversions.GetTextToCharNew(s, n)) ':(DfraPass)
            Else
                I1.OptUseDifferentActiveDelta = False
                I1.DFR_A = I1.DFR
                I1.DFR_AP = I1.DFRP
            End If

            ' IsCombined is reset to False first and overwritten only when the file stores it.
            Wall.IsCombined = (False)
            If Version >= oIni.oProVer.ver270 Then
                Wall.IsCombined = CBool(UnitConversions.GetTextToCharNew(s, n))
            End If

            If Version >= oIni.oProVer.ver271 Then
                ' Older files take lagging steel strength from the wall's FySteel, with thickness
                ' 0.9.
                Wall.Lag_SteelFy = CDbl(UnitConversions.GetTextToCharNew(s, n, sep))
                Wall.Lag_SteelT = CDbl(UnitConversions.GetTextToCharNew(s, n))
            Else
                Wall.Lag_SteelFy = Wall.FySteel
                Wall.Lag_SteelT = 0.9
            End If
            ' MyBoxSheet is always replaced with a new instance and filled from the record only
            ' for ver272 and later.
            Wall.MyBoxSheet = New SheetPileModule.SheetPile
            If Version >= oIni.oProVer.ver272 Then
                Wall.MyBoxSheet.FromString(s, sep, n, Version)
            End If

            ' TimberMatIndex defaults to 1 and ID to -1 unless the file stores them.
            Wall.TimberMatIndex = 1
            If Version >= oIni.oProVer.ver273 Then Wall.TimberMatIndex = CInt(UnitConversions.GetTextToCharNew(s, n))

            Wall.ID = -1
            If Version >= oIni.oProVer.ver274 Then
                Wall.ID = CInt(UnitConversions.GetTextToCharNew(s, n))
            End If

            If Version >= oIni.oProVer.ver275 Then
                ' The secondary pile flag is followed by a full slab record; for older files
                ' SecondaryPile is left untouched.
                Wall.HasReinforcedSecondaryPile = CBool(UnitConversions.GetTextToCharNew(s, n))
                n = SlabReportHelpers.StringToSlab(s, n, Wall.SecondaryPile, sep, Version, pFoundationMain.GeneralInfo)
            End If
            If Version >= oIni.oProVer.ver276 Then
                ' Older files use a base delta percentage of 100.
                I1.BaseDeltaPercent = CDbl(UnitConversions.GetTextToCharNew(s, n))
            Else
                I1.BaseDeltaPercent = 100
            End If

            If Version >= oIni.oProVer.ver277 Then
                ' Older files are treated as vertical walls with BetaWall 0.
                I1.WallIsInclined = CBool(UnitConversions.GetTextToCharNew(s, n, sep))
                I1.BetaWall = CDbl(UnitConversions.GetTextToCharNew(s, n))
            Else
                I1.WallIsInclined = False
                I1.BetaWall = 0
            End If

            ' Tag stays empty for older files unless ReNew is set, in which case the project hands
            ' out the next wall section tag.
            Wall.Tag = ""
            If Version >= oIni.oProVer.ver278 Then
                Wall.Tag = CStr(UnitConversions.GetTextToCharNew(s, n))
            Else
                If ReNew Then
                    Wall.Tag = pFoundationMain.SetNextWallSectionTag()
                End If
            End If

            If Version <= oIni.oProVer.ver302 Then
                ' Files up to ver302 have no GFRP data; they get UseGFRP False and material index
                ' 1.
                Wall.UseGFRP = False
                Wall.GFRPmatIndex = 1
            Else
                Wall.UseGFRP = CBool(UnitConversions.GetTextToCharNew(s, n, sep))
                Wall.GFRPmatIndex = CInt(UnitConversions.GetTextToCharNew(s, n))
            End If

            ' The caller continues reading from this position, so it must point just past the last
            ' field of this wall.
            Return n
        End Function

    End Class


End Module
