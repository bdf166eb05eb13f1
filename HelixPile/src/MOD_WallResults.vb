Option Strict Off
Imports System.Drawing.Drawing2D

Module MOD_WallResults
    ''' <summary>
    ''' Placement, friction and restraint settings for one wall, linked by index to a wall section.
    ''' </summary>
    Public Class WallInstance
        ''' <summary>
        ''' A new instance starts with this name, and SetDefault does not change it. Copy transfers
        ''' it only when OptCopyName is True.
        ''' </summary>
        Public Name As String = "Wall"
        ''' <summary> Index reference to WallSection object in MODsecondaryWalls </summary>
        Public MyWallIndex As Integer
        ''' <summary>
        ''' Copy transfers this tag on every call, whatever the option flags, and WriteToXML stores
        ''' it as text.
        ''' </summary>
        Public MyWallIndexTag As String
        ''' <summary> Index reference to WallSection object in MyRT.Walls[station,i] </summary>
        Public MyRT_WallIndex As Integer
        ''' <summary>
        ''' When True, WallType returns 7 without reading Project3D.Walls.
        ''' </summary>
        Public UseRT_Wall As Boolean
        Public Top As Double
        Public X As Double
        Public Y As Double
        ''' <summary>
        ''' SetDefault sets this to 200. Copy transfers it only together with the other dimension
        ''' fields.
        ''' </summary>
        Public Nd As Integer
        ''' <summary> Length of wall. This is temporary to pass to the wallresult object </summary>
        Public L As Double
        ''' <summary> This is to indicate that force distribution from excavation elevation to this var and ignore distribution of pressure below </summary>
        Public UseElPass As Boolean
        ''' <summary>
        ''' ModifyUnits scales this by U.L along with the other lengths. Copy transfers it with
        ''' UseElPass in the dimensions group.
        ''' </summary>
        Public ELpass As Double
        ''' <summary>
        ''' Neither Copy nor the XML methods touch this field or GlobalXY, so copies and reloaded
        ''' walls keep their own values.
        ''' </summary>
        Public DetectPath As PathDetection.PathShape
        ''' <summary>
        ''' Each instance gets its own empty list from this initializer. The list is never shared
        ''' through Copy.
        ''' </summary>
        Public GlobalXY As New List(Of NodeTools.NODE)
        ''' <summary>
        ''' The fields from DFrictionType through adhesionPerSu form the friction group, which Copy
        ''' transfers only when OptCopyFriction is True.
        ''' </summary>
        Public DFrictionType As Integer
        Public DFR As Double
        Public DFRP As Double
        ''' <summary>
        ''' DFR_A and DFR_AP sit beside this flag. All three are copied and serialized together with
        ''' the other friction values.
        ''' </summary>
        Public OptUseDifferentActiveDelta As Boolean
        Public DFR_A As Double
        Public DFR_AP As Double
        ''' <summary>
        ''' SetDefault sets this to 0.66. DFRP, the active-delta values, BaseDeltaPercent and
        ''' adhesionPerSu are left unchanged there.
        ''' </summary>
        Public adhesionPer As Double
        Public BaseDeltaPercent As Double
        Public adhesionPerSu As Double
        'properties copied from secondary wall or real time wall
        Public IsSlave As Boolean

        Public WallIsInclined As Boolean
        Public BetaWall As Double
        ''' <summary>
        ''' The four FIX_ flags are the restraint group, copied only when OptCopyRestrains is True.
        ''' SetDefault sets all four to True.
        ''' </summary>
        Public FIX_ROT_top As Boolean
        Public FIX_ROT_bot As Boolean
        Public FIX_TR_top As Boolean
        Public FIX_TR_bot As Boolean
        ''' <summary>
        ''' No initializer creates this object, so it is Nothing until assigned. Copy with
        ''' dimensions, ModifyUnits, WriteToXML and ReadXML all dereference it without a check.
        ''' </summary>
        Public CIRC_TOL As ToleranceLimits

        Public HasBaseFooting As Boolean = False
        ''' <summary>
        ''' Copy replaces the target's instance with a clone. ModifyUnits and WriteToXML skip it
        ''' when it is Nothing.
        ''' </summary>
        Public BaseFoot As New MOD_BaseFooting.BaseFooting
        ''' <summary>
        ''' Falls back to 0.5 when the section lookup fails, for example when the index is out of
        ''' range.
        ''' </summary>
        Function W() As Double
            ' Any exception, not only an index out of range, produces the 0.5 fallback. A caller
            ' therefore cannot tell the fallback apart from a stored width of 0.5.
            Try
                Return MOD_3D_Project.Project3D.Walls(MyWallIndex).Width
            Catch ex As Exception
                Return 0.5
            End Try
        End Function
        ''' <summary>
        ''' Falls back to 1 when the section lookup fails.
        ''' </summary>
        Function S() As Double
            ' As in W, any exception during the lookup returns 1.
            Try
                Return MOD_3D_Project.Project3D.Walls(MyWallIndex).S
            Catch ex As Exception
                Return 1
            End Try
        End Function

        Sub Copy(ByRef w As WallInstance, OptCopyName As Boolean)
            ' Passes True for the restraint, tag, dimension and friction flags, so only the name
            ' depends on the caller.
            Copy(w, OptCopyName, True, True, True, True)
        End Sub

        ''' <summary>
        ''' Real-time walls always report type 7.
        ''' </summary>
        Function WallType() As Integer
            If UseRT_Wall = False Then
                ' There is no Try block here, unlike W and S, so an index outside Project3D.Walls
                ' raises to the caller.
                Return MOD_3D_Project.Project3D.Walls(MyWallIndex).WallType
            Else
                Return 7
            End If
        End Function

        ''' <summary>
        ''' The section indexes and the tag are always copied. The base footing is always cloned, so
        ''' the two walls never share one. With dimensions copied, the source CIRC_TOL must exist,
        ''' and the target gets its own instance.
        ''' </summary>
        Sub Copy(ByRef w As WallInstance, OptCopyName As Boolean, OptCopyRestrains As Boolean, OptCopyTag As Boolean, ByRef OptCopyDimensions As Boolean, OptCopyFriction As Boolean)
            If OptCopyName = True Then w.Name = Name
            ' The section indexes and the real-time flag are copied before any optional group, so
            ' the target always points at the same section as the source.
            w.MyWallIndex = MyWallIndex

            w.MyWallIndexTag = MyWallIndexTag
            w.MyRT_WallIndex = MyRT_WallIndex
            w.UseRT_Wall = UseRT_Wall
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

                ' Creating a new ToleranceLimits gives the target its own tolerance object, so
                ' later edits to either wall's tolerance do not reach the other.
                w.CIRC_TOL = New ToleranceLimits
                w.CIRC_TOL.TOL_MIN = CIRC_TOL.TOL_MIN
                w.CIRC_TOL.TOL_PERCENT = CIRC_TOL.TOL_PERCENT
                w.CIRC_TOL.TOL_TYPE = CIRC_TOL.TOL_TYPE
            End If
            If OptCopyFriction Then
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
            If OptCopyRestrains Then
                w.FIX_ROT_top = FIX_ROT_top
                w.FIX_ROT_bot = FIX_ROT_bot
                w.FIX_TR_top = FIX_TR_top
                w.FIX_TR_bot = FIX_TR_bot
            End If
            ' BaseFoot.Clone is called without a null check, so the source must hold a footing
            ' even when HasBaseFooting is False.
            w.HasBaseFooting = HasBaseFooting
            w.BaseFoot = BaseFoot.Clone
        End Sub
        ''' <summary>
        ''' Only the fields set here are reset. Y, the tolerances and the footing keep their values.
        ''' </summary>
        Sub SetDefault()
            ' Y, ELpass, the tolerances and the footing are not reset here. A reused instance
            ' keeps those values from earlier use.
            Nd = 200

            X = 0.0#
            IsSlave = False
            Top = 100.0#
            L = 60.0#

            DFrictionType = 0
            DFR = 0.0#

            adhesionPer = 0.66

            ' All four restraint flags become fixed, meaning rotation and translation are held at
            ' both top and bottom.
            FIX_ROT_bot = True
            FIX_ROT_top = True
            FIX_TR_bot = True
            FIX_TR_top = True

        End Sub

        ''' <summary>
        ''' Lengths scale by U.L and the tolerance by U.Dx, then are rounded to U.rL or U.rDx
        ''' digits. Calling this twice scales twice. CIRC_TOL must exist.
        ''' </summary>
        Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            ' For example, with U.L = 0.3048, Top = 100 becomes 30.48. With DoRound set and U.h =
            ' 1, it then rounds to 30.5.
            Top *= U.L
            L *= U.L
            X *= U.L
            Y *= U.L
            ELpass *= U.L
            ' The tolerance scales by U.Dx rather than U.L. TOL_PERCENT, TOL_TYPE and BetaWall are
            ' not scaled.
            CIRC_TOL.TOL_MIN *= U.Dx
            If DoRound = True Then
                ' Math.Round with a digit count uses banker's rounding by default, so a value
                ' exactly halfway rounds to the even digit.
                Top = Math.Round(Top, U.h)
                L = Math.Round(L, U.h)
                CIRC_TOL.TOL_MIN = Math.Round(CIRC_TOL.TOL_MIN, U.j)
                X = Math.Round(X, U.h)
                Y = Math.Round(Y, U.h)
                ELpass = Math.Round(ELpass, U.h)
            End If
            ' The footing is scaled only when one exists. Only its Width and T are converted.
            If Not BaseFoot Is Nothing Then
                BaseFoot.Width *= U.L
                BaseFoot.T *= U.L
                If DoRound = True Then
                    BaseFoot.Width = Math.Round(BaseFoot.Width, U.h)
                    BaseFoot.T = Math.Round(BaseFoot.T, U.h)
                End If
            End If
        End Sub


        ''' <summary>
        ''' Values are written with CStr, which formats them in the current culture. The element
        ''' names must match the cases in ReadXML.
        ''' </summary>
        Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String)
            ' Only the ID attribute is written here. ReadXML receives the child nodes and never
            ' reads this attribute back.
            w.WriteStartElement("WallInstance")
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("Name", Name)
            w.WriteElementString("MyWallIndex", CStr(MyWallIndex))
            w.WriteElementString("MyWallIndexTag", CStr(MyWallIndexTag))
            w.WriteElementString("MyRT_WallIndex", CStr(MyRT_WallIndex))
            w.WriteElementString("UseRT_Wall", CStr(UseRT_Wall))
            ' CStr on a Double uses the current culture's decimal separator, so a file written
            ' under one culture may not parse when read under another.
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
            ' Element names that contain a dot are valid XML names. ReadXML matches these exact
            ' strings.
            w.WriteElementString("CIRC_TOL.TOL_MIN", CStr(CIRC_TOL.TOL_MIN))
            w.WriteElementString("CIRC_TOL.TOL_PERCENT", CStr(CIRC_TOL.TOL_PERCENT))
            w.WriteElementString("CIRC_TOL.TOL_TYPE", CStr(CIRC_TOL.TOL_TYPE))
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
            ' The footing writes its own nested element named "BaseFoot", which ReadXML passes to
            ' BaseFoot.ReadXML. No element is written when BaseFoot is Nothing.
            If Not BaseFoot Is Nothing Then BaseFoot.WriteToXML(w, "BaseFoot", "BaseFoot")
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Reading is order-independent. Unknown elements are skipped, and missing ones keep their
        ''' current values. Text is converted by implicit conversion in the current culture.
        ''' CIRC_TOL and BaseFoot must already exist.
        ''' </summary>
        Sub ReadXML(ByRef wn As Xml.XmlNodeList)
            ' The list is expected to hold the children of one WallInstance element. Nested
            ' elements other than BaseFoot are not descended into.
            For Each node As Xml.XmlNode In wn
                Select Case node.LocalName
                    Case "Name"
                        Name = node.InnerText
                    Case "MyWallIndex"
                        ' Option Strict Off allows this String-to-Integer conversion. Non-numeric
                        ' text throws, and nothing here catches it, so fields read before the bad
                        ' node stay assigned.
                        MyWallIndex = node.InnerText
                    Case "MyWallIndexTag"
                        MyWallIndexTag = node.InnerText
                    Case "MyRT_WallIndex"
                        MyRT_WallIndex = node.InnerText
                    Case "UseRT_Wall"
                        ' Boolean conversion accepts the "True" and "False" text that WriteToXML
                        ' produces.
                        UseRT_Wall = node.InnerText
                    Case "Top"
                        Top = node.InnerText
                    Case "X"
                        X = node.InnerText
                    Case "Y"
                        Y = node.InnerText
                    Case "L"
                        L = node.InnerText
                    Case "UseElPass"
                        UseElPass = node.InnerText
                    Case "ELpass"
                        ELpass = node.InnerText
                    Case "WallIsInclined"
                        WallIsInclined = node.InnerText
                    Case "BetaWall"
                        BetaWall = node.InnerText
                    Case "IsSlave"
                        IsSlave = node.InnerText
                    Case "Nd"
                        Nd = node.InnerText
                    Case "CIRC_TOL.TOL_MIN"
                        ' CIRC_TOL must be non-Nothing before reading, or this line throws as soon
                        ' as the element appears.
                        CIRC_TOL.TOL_MIN = node.InnerText
                    Case "CIRC_TOL.TOL_PERCENT"
                        CIRC_TOL.TOL_PERCENT = node.InnerText
                    Case "CIRC_TOL.TOL_TYPE"
                        CIRC_TOL.TOL_TYPE = node.InnerText
                    Case "DFrictionType"
                        DFrictionType = node.InnerText
                    Case "DFR"
                        DFR = node.InnerText
                    Case "DFRP"
                        DFRP = node.InnerText
                    Case "OptUseDifferentActiveDelta"
                        OptUseDifferentActiveDelta = node.InnerText
                    Case "DFR_A"
                        DFR_A = node.InnerText
                    Case "DFR_AP"
                        DFR_AP = node.InnerText
                    Case "adhesionPer"
                        adhesionPer = node.InnerText
                    Case "BaseDeltaPercent"
                        BaseDeltaPercent = node.InnerText
                    Case "adhesionPerSu"
                        adhesionPerSu = node.InnerText
                    Case "FIX_ROT_top"
                        FIX_ROT_top = node.InnerText
                    Case "FIX_ROT_bot"
                        FIX_ROT_bot = node.InnerText
                    Case "FIX_TR_top"
                        FIX_TR_top = node.InnerText
                    Case "FIX_TR_bot"
                        FIX_TR_bot = node.InnerText
                    Case "HasBaseFooting"
                        HasBaseFooting = node.InnerText
                    Case "BaseFoot"
                        ' The footing parses its own child nodes. The field initializer supplies
                        ' an instance unless it was later set to Nothing.
                        BaseFoot.ReadXML(node.ChildNodes)
                End Select
            Next
        End Sub



    End Class
    '''<summary>
    ''' this object is very similar to deepresult but it is a general object for result storage. it has been created to avoid potential problems into the deepresults Object 
    '''</summary>
    '''<remarks></remarks>
    Public Class WallBeamResults
        ''' <summary>
        ''' CopyTo copies x, S and WallSectionIndex on every call. Top, y, L and xAxisRAD are copied
        ''' only with coordinates, and W is never copied.
        ''' </summary>
        Public x As Double, y As Double, Top As Double, L As Double, W As Double
        Public xAxisRAD As Double
        Public WallSectionIndex As Integer
        Public S As Double
        ''' <summary>
        ''' EL holds one value per node. Nd() returns its upper bound, and RedimResults resizes it
        ''' with Preserve.
        ''' </summary>
        Public EL() As Double

        '''//SLABS'''
        ''//lagging aLSO
        Public DoNotUseBaseWall(,) As Boolean
        ''' <summary>
        ''' Every two-dimensional result array is indexed (node, stage), with bounds 0 To nD and 0
        ''' To n as set by RedimResults.
        ''' </summary>
        Public MultL(,) As Double
        Public MultR(,) As Double
        Public VultL(,) As Double
        Public VultR(,) As Double
        Public Mcrack() As Double
        Public StressCheck(,) As Double
        Public StressCheckM(,) As Double
        Public StressCheckV(,) As Double


        ''' <summary>
        ''' P, M, VI and VJ are among the per-node, per-stage arrays that CopyTo transfers value by
        ''' value.
        ''' </summary>
        Public P(,) As Double
        Public M(,) As Double, MYY(,) As Double
        Public VI(,) As Double, VJ(,) As Double
        Public VYI(,) As Double, VYJ(,) As Double

        Public ServiceStressesExistB As Boolean
        'CRACKING 
        Public FIC(,) As Double, FIS(,) As Double
        Public FICmaxST() As Double, FICmaxENV As Double, FISmaxST() As Double, FISmaxENV As Double
        Public PmaxST() As Double, PminST() As Double
        Public HoopMax() As Double, HoopMin() As Double, HoopMaxSigma() As Double, HoopMinSigma() As Double


        Public HoopMaxALL As Double, HoopMinAll As Double, HoopMaxSigmaALL As Double, HoopMinSigmaAll As Double
        Public Pmax As Double, Pmin As Double
        Public MenvP() As Double, MenvN() As Double


        Public VIenvP() As Double, VJenvP() As Double, VIenvN() As Double, VJenvN() As Double
        Public MmaxNglobal As Double, MmaxPglobal As Double, VmaxGlobal As Double, VminGlobal As Double

        'H='HOOP(TENSILE) FORCE; H=E * An; NOT CONSIDERED 
        Public HoopI(,) As Double, HoopJ(,) As Double
        ''' <summary>
        ''' RedimResults resets MmaxP and MmaxN to zero. CopyTo transfers both together with their
        ''' indexes iMaxP and iMaxN.
        ''' </summary>
        Public MmaxP As Double, MmaxN As Double, iMaxP As Integer, iMaxN As Integer
        Public McapCritL As Double, McapCritR As Double
        Public VmaxN As Double, VmaxP As Double
        Public VcapCritL As Double, VcapCritR As Double
        ''' <summary>
        ''' These per-stage integer arrays keep their values across RedimResults. CopyTo reads the
        ''' upper bound of iExc as the stage count.
        ''' </summary>
        Public iExc() As Integer, iSUR() As Integer
        ''' <summary>
        ''' After RedimResults, the shear flags are False and the shear sizes are -1, meaning the
        ''' shear check has not been done.
        ''' </summary>
        Public Shear_ReinforcementIsChecked As Boolean, Shear_MeetsMinArea As Boolean
        Public Shear_MinShearAreaCode As Double, Shear_ShearAreaProvided As Double
        Public Shear_MaxSpaceV As Double, Shear_MinSpaceV As Double
        Public Shear_MeetsSpacing As Boolean
        Public Shear_MinSize As Double, Shear_MeetsMinSize As Boolean


        ''' <summary>
        ''' RedimResults sizes this per node and fills it with zeros.
        ''' </summary>
        Public SlabIndex() As Integer
        Public Secant_StressRo() As Double, Secant_StressRi() As Double, Secant_QuCap() As Double, Secant_QuCapT() As Double
        Public STRmaxM As Double, STRmaxV As Double, STRmax As Double
        Public STRmaxMST() As Double, STRmaxVST() As Double, STRmaxST() As Double
        Public iST_STRmaxM As Integer, iST_STRmaxV As Integer, iST_STRmax As Integer
        Public i_STRmaxM As Integer, i_STRmaxV As Integer, i_STRmax As Integer
        Public iST_MMaxP As Integer, iST_MMaxN As Integer
        Public Crack_Checked() As Boolean
        Public Crack_Width() As Double, Crack_IsTop() As Double, Crack_Good() As Double
        Public LagMcap() As Double, LagVcap() As Double
        Public LagFSm() As Double, LagFSv() As Double, LagM() As Double, LagV() As Double, LagP() As Double, LagPressure() As Double
        Public LagSpan As Double
        ''' <summary> Stress At Failure Max moment for each stage STRmaxMST() </summary>
        Public MmaxST() As Double, MminST() As Double, VmaxST() As Double, VminST() As Double
        ''' <summary> Max moment negative positive for each element of the wall </summary>
        Public MenvPglobal() As Double, MenvNglobal() As Double
        Public VIenvGlobalP() As Double, VJenvGlobalP() As Double
        Public VIenvGlobalN() As Double, VJenvGlobalN() As Double
        Public MyXML(,) As FormulaFormatting.FractionBuilder
        ''' <summary>
        ''' This defaults to 0, and neither RedimResults nor CopyTo touches it.
        ''' </summary>
        Public WallItemIndex As Integer = 0
        Function Nd() As Integer
            ' This returns an upper bound, so the node count is Nd() + 1. For example, EL(0 To
            ' 200) gives 200 and 201 nodes. It throws if EL has never been sized.
            Return EL.GetUpperBound(0)
        End Function
        ''' <summary>
        ''' Same argument order as RedimWallResults: n stages, then nD nodes. EL, iExc and iSUR keep
        ''' their values. Everything else is cleared, and the shear check fields are set to -1 or
        ''' False, meaning not checked.
        ''' </summary>
        Sub RedimResults(ByRef n As Integer, ByRef nD As Integer)
            ' ReDim Preserve on these one-dimensional arrays keeps existing entries. Shrinking
            ' drops the tail, and growing adds zeros.
            ReDim Preserve iExc(0 To n), iSUR(0 To n)
            ReDim Preserve EL(0 To nD)
            ' A plain ReDim discards old contents and yields zeros. For example, n = 3 and nD =
            ' 200 make MultL 201 by 4.
            ReDim MultL(0 To nD, 0 To n), MultR(0 To nD, 0 To n), VultL(0 To nD, 0 To n), VultR(0 To nD, 0 To n)
            ReDim StressCheck(0 To nD, 0 To n), StressCheckM(0 To nD, 0 To n), StressCheckV(0 To nD, 0 To n)
            ReDim FIC(0 To nD, 0 To n), FIS(0 To nD, 0 To n)
            ReDim STRmaxMST(0 To n), STRmaxVST(0 To n), STRmaxST(0 To n)
            ReDim P(0 To nD, 0 To n)
            ReDim PmaxST(0 To n), PminST(0 To n)
            ReDim HoopMax(0 To n), HoopMin(0 To n), HoopMaxSigma(0 To n), HoopMinSigma(0 To n)
            ReDim HoopI(0 To nD, 0 To n), HoopJ(0 To nD, 0 To n)
            ReDim VI(0 To nD, 0 To n), VJ(0 To nD, 0 To n)
            ReDim M(0 To nD, 0 To n), MYY(0 To nD, 0 To n), VYI(0 To nD, 0 To n), VYJ(0 To nD, 0 To n)
            ReDim MenvN(0 To nD), MenvP(0 To nD), Mcrack(0 To nD)
            MmaxN = 0.0# : MmaxP = 0.0#
            ReDim LagPressure(0 To n), LagMcap(0 To n), LagVcap(0 To n)
            ReDim LagM(0 To n), LagV(0 To n), LagFSv(0 To n), LagFSm(0 To n), LagP(0 To n)
            ReDim Secant_StressRo(0 To n), Secant_StressRi(0 To n), Secant_QuCap(0 To n), Secant_QuCapT(0 To n)
            ' Under Option Strict Off, assigning 0 to a Boolean gives False.
            Shear_ReinforcementIsChecked = 0
            Shear_MeetsMinArea = 0
            Shear_MinShearAreaCode = -1.0#
            Shear_MaxSpaceV = -1.0#
            Shear_MinSpaceV = -1.0#
            Shear_MeetsSpacing = False
            Shear_MinSize = -1.0#
            Shear_MeetsMinSize = False
            ReDim Crack_Checked(0 To n), Crack_Good(0 To n), Crack_Width(0 To n), Crack_IsTop(0 To n)
            ReDim Preserve iExc(0 To n), iSUR(0 To n)
            ReDim Preserve EL(0 To nD)
            ReDim MultL(0 To nD, 0 To n), MultR(0 To nD, 0 To n), VultL(0 To nD, 0 To n), VultR(0 To nD, 0 To n)
            ReDim StressCheck(0 To nD, 0 To n), StressCheckM(0 To nD, 0 To n), StressCheckV(0 To nD, 0 To n)
            ReDim FIC(0 To nD, 0 To n), FIS(0 To nD, 0 To n)
            ReDim STRmaxMST(0 To n), STRmaxVST(0 To n), STRmaxST(0 To n)
            ' SlabIndex is sized only in this second pass, once per node.
            ReDim SlabIndex(0 To nD)
            ReDim P(0 To nD, 0 To n)
            ReDim PmaxST(0 To n), PminST(0 To n)
            ReDim HoopMax(0 To n), HoopMin(0 To n), HoopMaxSigma(0 To n), HoopMinSigma(0 To n)
            ReDim HoopI(0 To nD, 0 To n), HoopJ(0 To nD, 0 To n)
            ReDim VI(0 To nD, 0 To n), VJ(0 To nD, 0 To n)
            ReDim M(0 To nD, 0 To n)
            ReDim MenvN(0 To nD), MenvP(0 To nD), Mcrack(0 To nD)
            MmaxN = 0.0# : MmaxP = 0.0#
            ReDim LagPressure(0 To n), LagVcap(0 To n)
            ReDim LagM(0 To n), LagV(0 To n), LagFSv(0 To n), LagFSm(0 To n), LagP(0 To n)
            ReDim Secant_StressRo(0 To n), Secant_StressRi(0 To n), Secant_QuCap(0 To n), Secant_QuCapT(0 To n)
            Shear_ReinforcementIsChecked = 0
            Shear_MeetsMinArea = 0
            Shear_MinShearAreaCode = -1.0#
            Shear_MaxSpaceV = -1.0#
            Shear_MinSpaceV = -1.0#
            Shear_MeetsSpacing = False
            Shear_MinSize = -1.0#
            Shear_MeetsMinSize = False
            ReDim Crack_Checked(0 To n), Crack_Good(0 To n), Crack_Width(0 To n), Crack_IsTop(0 To n)
        End Sub

        ''' <summary>
        ''' A missing target is created here, and because W2 is passed ByRef the caller receives it.
        ''' RedimResults clears the target's per-stage arrays before the values are copied.
        ''' </summary>
        Sub CopyTo(ByRef W2 As WallBeamResults, ByRef DoCopyResults As Boolean, ByRef DoCopyCoordinates As Boolean)
            ' W2 is replaced only when it is Nothing. An existing target keeps fields this method
            ' does not write, such as W and WallItemIndex.
            If W2 Is Nothing Then W2 = New WallBeamResults()
            W2.x = x
            W2.S = S
            W2.WallSectionIndex = WallSectionIndex
            ' Without coordinates, the target keeps its own Top, y, L and xAxisRAD, although x has
            ' already been overwritten above.
            If DoCopyCoordinates Then
                W2.xAxisRAD = xAxisRAD
                W2.Top = Top
                W2.x = x
                W2.y = y
                W2.L = L
            End If

            ''' copy min element X
            If DoCopyResults Then
                Dim i_RES As Integer, i_stage As Integer, MyN As Integer, MyE As Integer

                Try
                    ' Both upper bounds come from the source. If EL or iExc was never sized, the
                    ' exception goes to the Catch block and no results are copied.
                    MyN = Nd()
                    MyE = iExc.GetUpperBound(0)

                    ' Sizing the target from the source's bounds keeps every loop below in range
                    ' for W2. The source's two-dimensional arrays must reach at least (MyN, MyE).
                    W2.RedimResults(MyE, MyN)
                    For i_RES = 0 To MyN
                        ' RedimResults preserves the target's old EL values, so they are
                        ' overwritten here explicitly.
                        W2.EL(i_RES) = EL(i_RES)
                    Next
                    For i_stage = 0 To MyE
                        W2.iExc(i_stage) = iExc(i_stage)
                        W2.iSUR(i_stage) = iSUR(i_stage)
                    Next
                    ' Only the moment envelopes, Mcrack and the nine per-(node, stage) arrays
                    ' below are copied. Hoop, cracking, stress and lagging arrays stay zero in the
                    ' target after RedimResults.
                    For i_RES = 0 To MyN
                        W2.MenvP(i_RES) = MenvP(i_RES)
                        W2.MenvN(i_RES) = MenvN(i_RES)
                        W2.Mcrack(i_RES) = Mcrack(i_RES)
                        For i_stage = 0 To MyE
                            W2.P(i_RES, i_stage) = P(i_RES, i_stage)
                            W2.M(i_RES, i_stage) = M(i_RES, i_stage)
                            W2.MYY(i_RES, i_stage) = MYY(i_RES, i_stage)
                            W2.VI(i_RES, i_stage) = VI(i_RES, i_stage)
                            W2.VJ(i_RES, i_stage) = VJ(i_RES, i_stage)
                            W2.MultL(i_RES, i_stage) = MultL(i_RES, i_stage)
                            W2.MultR(i_RES, i_stage) = MultR(i_RES, i_stage)
                            W2.VultL(i_RES, i_stage) = VultL(i_RES, i_stage)
                            W2.VultR(i_RES, i_stage) = VultR(i_RES, i_stage)
                        Next
                    Next
                    ' The global maxima and their indexes are copied last. They are skipped if any
                    ' earlier copy step throws.
                    W2.MmaxP = MmaxP
                    W2.MmaxN = MmaxN
                    W2.iMaxP = iMaxP
                    W2.iMaxN = iMaxN


                Catch ex As Exception
                    ' The error is shown in a message box and swallowed, so the caller receives a
                    ' possibly partly filled W2 with no signal.
                    MsgBox(ex.ToString, , "ERROR COPYING WALL BEAM RESULTS")
                End Try
            End If

        End Sub

    End Class
End Module
