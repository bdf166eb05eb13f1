Partial Module PileDesignMethods
    Partial Public Class PileMethod
        ''' <summary>
        ''' Label of the method or curve, set by whichever Set routine fills this instance.
        ''' </summary>
        Public Name As String
        ''' <summary>
        ''' Pile-type codes the method applies to. An empty list, or one that holds the code
        ''' GetInt(1), matches every pile type in IsApplicableToPileType.
        ''' </summary>
        Public PileType As New List(Of Integer)
        ''' <summary>
        ''' Soil-type codes the method applies to. An empty list matches every soil in
        ''' IsApplicableToSoilType.
        ''' </summary>
        Public SoilTypes As New List(Of Integer)
        ''' <summary>
        ''' Each Set routine in this class adds exactly one model, so a freshly built method holds a
        ''' single entry.
        ''' </summary>
        Public ResistanceModels As New List(Of ResistanceModel)
        Public PathPoints As New List(Of PathPoint)
        ''' <summary>
        ''' Routines that never assign it, such as every curve built through SetCurve, leave the
        ''' default False.
        ''' </summary>
        Public IsDisplacementPile As Boolean

        Public Const ProfileNone As Integer = 0
        Public Const ProfileSide As Integer = 1
        Public Const ProfileTip As Integer = 2


        ''' <summary>
        ''' Appends seven side methods to the caller's list, keeping its existing entries: three
        ''' clay/silt curves, then four sand/gravel curves. Each one is a new PileMethod, because
        ''' the Set routines append to the instance's lists and would mix curves if an instance were
        ''' reused.
        ''' </summary>
        Public Sub SetSideMethods_LPCL(ByRef m_Methods As List(Of PileMethod))
            Dim _meth As PileMethod = New PileMethod
            _meth.SetSideFrom_LPCL_ClaySilts_Curve1()
            m_Methods.Add(_meth)

            Dim _meth1 As PileMethod = New PileMethod
            _meth1.SetSideFrom_LPCL_ClaySilts_Curve2()
            m_Methods.Add(_meth1)

            Dim _meth2 As PileMethod = New PileMethod
            _meth2.SetSideFrom_LPCL_ClaySilts_Curve3()
            m_Methods.Add(_meth2)

            Dim _meth3 As PileMethod = New PileMethod
            _meth3.SetSideFrom_LPCL_SandGravel_Curve1()
            m_Methods.Add(_meth3)

            Dim _meth4 As PileMethod = New PileMethod
            _meth4.SetSideFrom_LPCL_SandGravel_Curve2()
            m_Methods.Add(_meth4)

            Dim _meth5 As PileMethod = New PileMethod
            _meth5.SetSideFrom_LPCL_SandGravel_Curve3()
            m_Methods.Add(_meth5)

            Dim _meth6 As PileMethod = New PileMethod
            _meth6.SetSideFrom_LPCL_SandGravel_Curve4()
            m_Methods.Add(_meth6)


        End Sub
        ''' <summary>
        ''' Appends two tip methods, silts/clays first and sands/gravels second, after any entries
        ''' already in the list.
        ''' </summary>
        Public Sub SetTipMethods_LPCL(ByRef m_Methods As List(Of PileMethod))
            Dim _meth As PileMethod = New PileMethod
            _meth.SetTipFrom_LPC_Silts_Clays()
            m_Methods.Add(_meth)

            Dim _meth1 As PileMethod = New PileMethod
            _meth1.SetTipFrom_LPC_SandsGravels()
            m_Methods.Add(_meth1)


        End Sub
        ''' <summary>
        ''' Uses the same pile type, soil codes and alpha GetDouble(491) as the LPCL sand/gravel
        ''' side curves. Offset and Intercept stay 0 and Exponent keeps its field default, so
        ''' ReturnValEquation reduces to alpha times pressure raised to Exponent.
        ''' </summary>
        Public Sub SetTipFrom_LPC_SandsGravels()
            Name = "3. Sands, Silts, Gravels"
            PileType.Add(BinaryResources.GetInt(1))
            SoilTypes.Add(BinaryResources.GetInt(1))
            SoilTypes.Add(BinaryResources.GetInt(2))
            IsDisplacementPile = BinaryResources.GetInt(0) <> 0
            'Methods
            Dim _Str1 As ResistanceModel = New ResistanceModel
            _Str1.SoilCodes = New List(Of Integer)
            _Str1.SoilCodes.Add(BinaryResources.GetInt(1))
            _Str1.UnitSystem = BinaryResources.GetInt(0)
            _Str1.alpha = BinaryResources.GetDouble(491)
            ResistanceModels.Add(_Str1)
        End Sub
        ''' <summary>
        ''' Soil codes GetInt(0) and GetInt(3) and alpha GetDouble(111) are the ones the LPCL
        ''' clay/silt side curves use.
        ''' </summary>
        Public Sub SetTipFrom_LPC_Silts_Clays()
            Name = "2. Silts,Clays"
            PileType.Add(BinaryResources.GetInt(1))
            SoilTypes.Add(BinaryResources.GetInt(0))
            SoilTypes.Add(BinaryResources.GetInt(3))
            IsDisplacementPile = BinaryResources.GetInt(0) <> 0
            'Methods
            Dim _Str1 As ResistanceModel = New ResistanceModel
            _Str1.SoilCodes = New List(Of Integer)
            _Str1.SoilCodes.Add(BinaryResources.GetInt(1))
            _Str1.UnitSystem = BinaryResources.GetInt(0)
            _Str1.alpha = BinaryResources.GetDouble(111)
            ResistanceModels.Add(_Str1)
        End Sub
        ''' <summary>
        ''' Appends four side methods in a fixed order: FHWA baseline, FHWA limit, the Bustamante
        ''' path model and NEN 6743.
        ''' </summary>
        Public Sub SetSideMethods_FHWA_GEC8(ByRef m_Methods As List(Of PileMethod))
            Dim _meth As PileMethod = New PileMethod
            _meth.SetSideFrom_FHWA_GEC8_Baseline()
            m_Methods.Add(_meth)

            Dim _meth1 As PileMethod = New PileMethod
            _meth1.SetSideFrom_FHWA_GEC8_Limit()
            m_Methods.Add(_meth1)

            Dim _meth2 As PileMethod = New PileMethod
            _meth2.SetSideFrom_Bustamante()
            m_Methods.Add(_meth2)

            Dim _meth3 As PileMethod = New PileMethod
            _meth3.SetSideFrom_NEN_6743()
            m_Methods.Add(_meth3)

        End Sub
        ''' <summary>
        ''' Appends six tip methods in a fixed order: FHWA baseline, FHWA upper limit, Bustamante,
        ''' and then the Low, Average and High curves.
        ''' </summary>
        Public Sub SetTipMethods_FHWA_GEC8(ByRef m_Methods As List(Of PileMethod))
            Dim _meth As PileMethod = New PileMethod
            _meth.SetTipFrom_FHWA_GEC8_Baseline()
            m_Methods.Add(_meth)

            Dim _meth1 As PileMethod = New PileMethod
            _meth1.SetTipFrom_FHWA_GEC8_UpperLimit()
            m_Methods.Add(_meth1)

            Dim _meth2 As PileMethod = New PileMethod
            _meth2.SetTipFromBustamante()
            m_Methods.Add(_meth2)

            Dim _meth3 As PileMethod = New PileMethod
            _meth3.SetTipFrom_DDpilesLow()
            m_Methods.Add(_meth3)

            Dim _meth4 As PileMethod = New PileMethod
            _meth4.SetTipFrom_DDpilesAverage()
            m_Methods.Add(_meth4)

            Dim _meth5 As PileMethod = New PileMethod
            _meth5.SetTipFrom_DDpilesHigh()
            m_Methods.Add(_meth5)
        End Sub
        ''' <summary>
        ''' Low, Average and High share alpha GetDouble(22) and pile code GetInt(17) and differ only
        ''' in Intercept. Low keeps 0, Average adds GetDouble(368) and High adds GetDouble(367),
        ''' which shifts the whole curve by a constant. None of the three sets soil types, so they
        ''' accept every soil.
        ''' </summary>
        Public Sub SetTipFrom_DDpilesLow()
            Name = "Low"
            PileType.Add(BinaryResources.GetInt(17))
            IsDisplacementPile = BinaryResources.GetInt(0) <> 0
            'Methods
            Dim _Str1 As ResistanceModel = New ResistanceModel
            _Str1.SoilCodes = New List(Of Integer)
            _Str1.SoilCodes.Add(BinaryResources.GetInt(1))
            _Str1.UnitSystem = BinaryResources.GetInt(0)
            _Str1.alpha = BinaryResources.GetDouble(22)
            ResistanceModels.Add(_Str1)
        End Sub
        Public Sub SetTipFrom_DDpilesAverage()
            Name = "Average"
            PileType.Add(BinaryResources.GetInt(17))
            IsDisplacementPile = BinaryResources.GetInt(0) <> 0
            'Methods
            Dim _Str1 As ResistanceModel = New ResistanceModel
            _Str1.SoilCodes = New List(Of Integer)
            _Str1.SoilCodes.Add(BinaryResources.GetInt(1))
            _Str1.UnitSystem = BinaryResources.GetInt(0)
            _Str1.alpha = BinaryResources.GetDouble(22)
            _Str1.Intercept = BinaryResources.GetDouble(368)
            ResistanceModels.Add(_Str1)
        End Sub
        Public Sub SetTipFrom_DDpilesHigh()
            Name = "High"
            PileType.Add(BinaryResources.GetInt(17))
            IsDisplacementPile = BinaryResources.GetInt(0) <> 0
            'Methods
            Dim _Str1 As ResistanceModel = New ResistanceModel
            _Str1.SoilCodes = New List(Of Integer)
            _Str1.SoilCodes.Add(BinaryResources.GetInt(1))
            _Str1.UnitSystem = BinaryResources.GetInt(0)
            _Str1.alpha = BinaryResources.GetDouble(22)
            _Str1.Intercept = BinaryResources.GetDouble(367)
            ResistanceModels.Add(_Str1)
        End Sub
        ''' <summary>
        ''' Equation model with an Intercept and a cap. ValMax takes effect only when HasMaxLimit
        ''' comes out True, and ReturnValEquation applies the cap before ReturnVal converts back to
        ''' project units.
        ''' </summary>
        Public Sub SetSideFrom_FHWA_GEC8_Baseline()
            Name = "1. FHWA-GEC8 baseline"
            PileType.Add(BinaryResources.GetInt(16))
            IsDisplacementPile = BinaryResources.GetInt(1) <> 0
            'Methods
            Dim _Str1 As ResistanceModel = New ResistanceModel
            SoilTypes.Add(BinaryResources.GetInt(2))
            SoilTypes.Add(BinaryResources.GetInt(1))
            _Str1.SoilCodes = New List(Of Integer)
            _Str1.SoilCodes.Add(BinaryResources.GetInt(1))
            _Str1.UnitSystem = BinaryResources.GetInt(0)
            _Str1.alpha = BinaryResources.GetDouble(241)
            _Str1.Intercept = BinaryResources.GetDouble(155)
            _Str1.HasMaxLimit = BinaryResources.GetInt(0) <> 0
            _Str1.ValMax = BinaryResources.GetDouble(620)
            ResistanceModels.Add(_Str1)
        End Sub

        ''' <summary>
        ''' Differs from the baseline by having no Intercept and a different cap, GetDouble(894).
        ''' The alpha is the same.
        ''' </summary>
        Public Sub SetSideFrom_FHWA_GEC8_Limit()
            Name = "2. FHWA-GEC8 limit"
            PileType.Add(BinaryResources.GetInt(16))
            IsDisplacementPile = BinaryResources.GetInt(1) <> 0
            'Methods
            Dim _Str1 As ResistanceModel = New ResistanceModel
            SoilTypes.Add(BinaryResources.GetInt(2))
            SoilTypes.Add(BinaryResources.GetInt(1))
            _Str1.SoilCodes = New List(Of Integer)
            _Str1.SoilCodes.Add(BinaryResources.GetInt(1))
            _Str1.UnitSystem = BinaryResources.GetInt(0)
            _Str1.alpha = BinaryResources.GetDouble(241)
            _Str1.HasMaxLimit = BinaryResources.GetInt(0) <> 0
            _Str1.ValMax = BinaryResources.GetDouble(894)
            ResistanceModels.Add(_Str1)
        End Sub

        ''' <summary>
        ''' Shares alpha GetDouble(22) with the Low/Average/High tip curves, but has a cap
        ''' GetDouble(91) instead of an intercept.
        ''' </summary>
        Public Sub SetTipFrom_FHWA_GEC8_Baseline()
            Name = "1. FHWA-GEC8 baseline"
            PileType.Add(BinaryResources.GetInt(17))
            IsDisplacementPile = BinaryResources.GetInt(0) <> 0
            'Methods
            Dim _Str1 As ResistanceModel = New ResistanceModel
            SoilTypes.Add(BinaryResources.GetInt(2))
            SoilTypes.Add(BinaryResources.GetInt(1))
            _Str1.SoilCodes = New List(Of Integer)
            _Str1.SoilCodes.Add(BinaryResources.GetInt(1))
            _Str1.UnitSystem = BinaryResources.GetInt(0)
            _Str1.alpha = BinaryResources.GetDouble(22)
            _Str1.HasMaxLimit = BinaryResources.GetInt(0) <> 0
            _Str1.ValMax = BinaryResources.GetDouble(91)
            ResistanceModels.Add(_Str1)
        End Sub


        ''' <summary>
        ''' Combines the High curve's intercept GetDouble(367) with its own cap GetDouble(2714), so
        ''' values are shifted up by the intercept and then limited by the cap.
        ''' </summary>
        Public Sub SetTipFrom_FHWA_GEC8_UpperLimit()
            Name = "2. FHWA-GEC8 upper limit"
            PileType.Add(BinaryResources.GetInt(17))
            IsDisplacementPile = BinaryResources.GetInt(0) <> 0
            'Methods
            Dim _Str1 As ResistanceModel = New ResistanceModel
            SoilTypes.Add(BinaryResources.GetInt(2))
            SoilTypes.Add(BinaryResources.GetInt(1))
            _Str1.SoilCodes = New List(Of Integer)
            _Str1.SoilCodes.Add(BinaryResources.GetInt(1))
            _Str1.UnitSystem = BinaryResources.GetInt(0)
            _Str1.alpha = BinaryResources.GetDouble(22)
            _Str1.Intercept = BinaryResources.GetDouble(367)
            _Str1.HasMaxLimit = BinaryResources.GetInt(0) <> 0
            _Str1.ValMax = BinaryResources.GetDouble(2714)
            ResistanceModels.Add(_Str1)
        End Sub
        ''' <summary>
        ''' Tabulated model evaluated through ReturnValPath whenever UsePathModel comes out True.
        ''' IsDisplacementPile is not assigned here, so it keeps its default.
        ''' </summary>
        Public Sub SetSideFrom_Bustamante()
            Name = "3. Bustamante and Gianeselli 1982 (undrained)"
            SoilTypes.Add(BinaryResources.GetInt(1))
            SoilTypes.Add(BinaryResources.GetInt(2))
            PileType.Add(BinaryResources.GetInt(16))
            'Methods
            Dim _Str1 As ResistanceModel = New ResistanceModel
            ' SoilCodes already holds a list from the ResistanceModel field initializer, so adding
            ' to it works without creating a new one.
            _Str1.SoilCodes.Add(BinaryResources.GetInt(1))
            _Str1.UsePathModel = BinaryResources.GetInt(0) <> 0
            _Str1.UnitSystem = BinaryResources.GetInt(3)
            ' ReDim with an upper bound of GetInt(18) - 1 gives GetInt(18) elements. Any index not
            ' assigned below stays 0 and is still part of the arrays handed to the lookup.
            ReDim _Str1.PathX(BinaryResources.GetInt(18) - 1)
            ReDim _Str1.PathY(BinaryResources.GetInt(18) - 1)
            _Str1.PathX(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(86)
            _Str1.PathX(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(2712)
            _Str1.PathX(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(2715)
            _Str1.PathX(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(1673)
            _Str1.PathX(BinaryResources.GetInt(16)) = BinaryResources.GetDouble(949)
            _Str1.PathX(BinaryResources.GetInt(17)) = BinaryResources.GetDouble(2716)
            _Str1.PathY(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(96)
            _Str1.PathY(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(373)
            _Str1.PathY(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(88)
            _Str1.PathY(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(2717)
            _Str1.PathY(BinaryResources.GetInt(16)) = BinaryResources.GetDouble(91)
            _Str1.PathY(BinaryResources.GetInt(17)) = BinaryResources.GetDouble(2718)

            ResistanceModels.Add(_Str1)

        End Sub
        ''' <summary>
        ''' UnitSystem is not assigned and keeps 0, which ReturnVal then compares with the project
        ''' unit system. No PathX or PathY values are filled here.
        ''' </summary>
        Public Sub SetTipFromBustamante()
            Name = "3. Bustamante and Gianeselli"
            SoilTypes.Add(BinaryResources.GetInt(1))
            SoilTypes.Add(BinaryResources.GetInt(2))
            PileType.Add(BinaryResources.GetInt(16))
            IsDisplacementPile = BinaryResources.GetInt(0) <> 0
            'Methods
            Dim _Str1 As ResistanceModel = New ResistanceModel
            _Str1.SoilCodes.Add(BinaryResources.GetInt(1))
            _Str1.UsePathModel = BinaryResources.GetInt(0) <> 0
            _Str1.alpha = BinaryResources.GetDouble(111)
            ResistanceModels.Add(_Str1)


        End Sub
        ''' <summary>
        ''' Alpha GetDouble(2719) with cap GetDouble(1044). No soil types are added, so
        ''' IsApplicableToSoilType accepts every soil for this method.
        ''' </summary>
        Public Sub SetSideFrom_NEN_6743()
            Name = "4. NEN 6743"
            PileType.Add(BinaryResources.GetInt(16))
            IsDisplacementPile = BinaryResources.GetInt(1) <> 0
            'Methods
            Dim _Str1 As ResistanceModel = New ResistanceModel
            _Str1.SoilCodes = New List(Of Integer)
            _Str1.SoilCodes.Add(BinaryResources.GetInt(1))
            _Str1.UnitSystem = BinaryResources.GetInt(0)
            _Str1.alpha = BinaryResources.GetDouble(2719)
            _Str1.HasMaxLimit = BinaryResources.GetInt(0) <> 0
            _Str1.ValMax = BinaryResources.GetDouble(1044)
            ResistanceModels.Add(_Str1)


        End Sub
        ''' <summary>
        ''' Lists two pile codes, so either one passes IsApplicableToPileType. Like NEN 6743 it has
        ''' no soil filter, and its model uses both alpha and Intercept in unit system GetInt(3).
        ''' </summary>
        Public Sub SetTipFrom_DIN_4014()
            Name = "5.DIN4014"
            PileType.Add(BinaryResources.GetInt(16))
            PileType.Add(BinaryResources.GetInt(17))
            IsDisplacementPile = BinaryResources.GetInt(1) <> 0
            'Methods
            Dim _Str1 As ResistanceModel = New ResistanceModel
            _Str1.SoilCodes = New List(Of Integer)
            _Str1.SoilCodes.Add(BinaryResources.GetInt(1))
            _Str1.UnitSystem = BinaryResources.GetInt(3)
            _Str1.alpha = BinaryResources.GetDouble(469)
            _Str1.Intercept = BinaryResources.GetDouble(88)
            ResistanceModels.Add(_Str1)


        End Sub
        ''' <summary>
        ''' A method that lists GetInt(1) matches every pile type, which is how the LPCL curves
        ''' apply to any pile. Otherwise the argument goes through CInt, and an object that cannot
        ''' be converted to an integer throws InvalidCastException.
        ''' </summary>
        Public Function IsApplicableToPileType(ByRef i As Object) As Boolean
            If PileType.Count = 0 Then Return True
            If PileType.Contains(BinaryResources.GetInt(1)) Then Return True

            Return PileType.Contains(CInt(i))
        End Function
        ''' <summary>
        ''' There is no wildcard code here; only an empty list matches everything.
        ''' </summary>
        Public Function IsApplicableToSoilType(ByRef i As Object) As Boolean
            If SoilTypes.Count = 0 Then Return True
            Return SoilTypes.Contains(CInt(i))
        End Function
        ''' <summary>
        ''' Appends eight tip methods: clays, silt, sand/gravel and chalk for Group I, then the same
        ''' four soils for Group II.
        ''' </summary>
        Public Sub SetTipMethods_LCPC_1982(ByRef m_Methods As List(Of PileMethod))
            Dim _meth As PileMethod = New PileMethod
            _meth.SetTipFrom_LCPC_Clays_GroupI()
            m_Methods.Add(_meth)

            Dim _meth1 As PileMethod = New PileMethod
            _meth1.SetTipFrom_LCPC_Silt_GroupI()
            m_Methods.Add(_meth1)

            Dim _meth2 As PileMethod = New PileMethod
            _meth2.SetTipFrom_LCPC_SandGravel_GroupI()
            m_Methods.Add(_meth2)

            Dim _meth3 As PileMethod = New PileMethod
            _meth3.SetTipFrom_LCPC_Chalk_GroupI()
            m_Methods.Add(_meth3)


            Dim _meth4 As PileMethod = New PileMethod
            _meth4.SetTipFrom_LCPC_Clays_GroupII()
            m_Methods.Add(_meth4)

            Dim _meth5 As PileMethod = New PileMethod
            _meth5.SetTipFrom_LCPC_Silt_GroupII()
            m_Methods.Add(_meth5)

            Dim _meth6 As PileMethod = New PileMethod
            _meth6.SetTipFrom_LCPC_SandGravel_GroupII()
            m_Methods.Add(_meth6)

            Dim _meth7 As PileMethod = New PileMethod
            _meth7.SetTipFrom_LCPC_Chalk_GroupII()
            m_Methods.Add(_meth7)

        End Sub
        Public Sub SetTipFrom_LCPC_Chalk_GroupI()
            Name = "1. Group I"
            PileType.Add(BinaryResources.GetInt(0))
            PileType.Add(BinaryResources.GetInt(2))
            SoilTypes.Add(BinaryResources.GetInt(15))
            IsDisplacementPile = BinaryResources.GetInt(0) <> 0
            'Methods
            Dim _Str1 As ResistanceModel = New ResistanceModel
            _Str1.SoilCodes = New List(Of Integer)
            _Str1.SoilCodes.Add(BinaryResources.GetInt(1))
            _Str1.UnitSystem = BinaryResources.GetInt(3)
            _Str1.alpha = BinaryResources.GetDouble(82)
            ResistanceModels.Add(_Str1)
        End Sub
        ''' <summary>
        ''' Appends sixteen side methods: groups IA, IB, IIA and IIB in turn for clays, silt,
        ''' sand/gravel and chalk. _meth is pointed at a new PileMethod before every setup call.
        ''' Reusing the old instance would add the same object to the list several times and merge
        ''' the curves' type lists and models.
        ''' </summary>
        Public Sub SetSideMethods_LCPC_1982(ByRef m_Methods As List(Of PileMethod))
            Dim _meth As PileMethod = New PileMethod
            _meth.SetSideFrom_LCPC_Clays_GroupIA()
            m_Methods.Add(_meth)
            _meth = New PileMethod
            _meth.SetSideFrom_LCPC_Clays_GroupIB()
            m_Methods.Add(_meth)
            _meth = New PileMethod
            _meth.SetSideFrom_LCPC_Clays_GroupIIA()
            m_Methods.Add(_meth)
            _meth = New PileMethod
            _meth.SetSideFrom_LCPC_Clays_GroupIIB()
            m_Methods.Add(_meth)

            _meth = New PileMethod
            _meth.SetSideFrom_LCPC_SILT_GroupIA()
            m_Methods.Add(_meth)
            _meth = New PileMethod
            _meth.SetSideFrom_LCPC_SILT_GroupIB()
            m_Methods.Add(_meth)
            _meth = New PileMethod
            _meth.SetSideFrom_LCPC_SILT_GroupIIA()
            m_Methods.Add(_meth)
            _meth = New PileMethod
            _meth.SetSideFrom_LCPC_SILT_GroupIIB()
            m_Methods.Add(_meth)

            _meth = New PileMethod
            _meth.SetSideFrom_LCPC_SandGravel_GroupIA()
            m_Methods.Add(_meth)
            _meth = New PileMethod
            _meth.SetSideFrom_LCPC_SandGravel_GroupIB()
            m_Methods.Add(_meth)
            _meth = New PileMethod
            _meth.SetSideFrom_LCPC_SandGravel_GroupIIA()
            m_Methods.Add(_meth)
            _meth = New PileMethod
            _meth.SetSideFrom_LCPC_SandGravel_GroupIIB()
            m_Methods.Add(_meth)

            _meth = New PileMethod
            _meth.SetSideFrom_LCPC_CHALK_GroupIA()
            m_Methods.Add(_meth)
            _meth = New PileMethod
            _meth.SetSideFrom_LCPC_CHALK_GroupIB()
            m_Methods.Add(_meth)
            _meth = New PileMethod
            _meth.SetSideFrom_LCPC_CHALK_GroupIIA()
            m_Methods.Add(_meth)
            _meth = New PileMethod
            _meth.SetSideFrom_LCPC_CHALK_GroupIIB()
            m_Methods.Add(_meth)
        End Sub
        ''' <summary>
        ''' Fills the same fields that SetSideFrom_LCPC_SILT_GroupIB sets through SetCurve: pile
        ''' codes GetInt(0) and GetInt(16), soil code GetInt(3), alpha GetDouble(2720).
        ''' </summary>
        Public Sub SetSideFrom_LCPC_SILT_GroupIA()
            Name = "2. Group IIA-Low"
            PileType.Add(BinaryResources.GetInt(0))
            PileType.Add(BinaryResources.GetInt(16))
            SoilTypes.Add(BinaryResources.GetInt(3))
            'Methods
            Dim _Str1 As ResistanceModel = New ResistanceModel
            _Str1.SoilCodes = New List(Of Integer)
            _Str1.SoilCodes.Add(BinaryResources.GetInt(1))
            _Str1.UnitSystem = BinaryResources.GetInt(3)
            _Str1.alpha = BinaryResources.GetDouble(2720)
            ResistanceModels.Add(_Str1)
        End Sub

        ''' <summary>
        ''' Adds no soil type, so IsApplicableToSoilType accepts any soil for this curve, unlike the
        ''' clay, sand/gravel and chalk IIA curves.
        ''' </summary>
        Public Sub SetSideFrom_LCPC_SILT_GroupIIA()
            Name = "4. Group IIA-Medium"
            PileType.Add(BinaryResources.GetInt(3))
            'Methods
            Dim _Str1 As ResistanceModel = New ResistanceModel
            _Str1.SoilCodes = New List(Of Integer)
            _Str1.SoilCodes.Add(BinaryResources.GetInt(1))
            _Str1.UnitSystem = BinaryResources.GetInt(3)
            _Str1.alpha = BinaryResources.GetDouble(2720)
            ResistanceModels.Add(_Str1)
        End Sub

        ''' <summary>
        ''' Its soil filter is GetInt(0), the code the LCPC clay curves use. Alpha GetDouble(2721)
        ''' is shared by every IIB curve.
        ''' </summary>
        Public Sub SetSideFrom_LCPC_SILT_GroupIIB()
            Name = "5. Group IIB-High"
            PileType.Add(BinaryResources.GetInt(3))
            SoilTypes.Add(BinaryResources.GetInt(0))
            'Methods
            Dim _Str1 As ResistanceModel = New ResistanceModel
            _Str1.SoilCodes = New List(Of Integer)
            _Str1.SoilCodes.Add(BinaryResources.GetInt(1))
            _Str1.UnitSystem = BinaryResources.GetInt(3)
            _Str1.alpha = BinaryResources.GetDouble(2721)
            ResistanceModels.Add(_Str1)
        End Sub
        ' One curve of a method table: its name, the pile and soil types it applies to, and one
        ' resistance model (unit value = alpha times the pressure) in the unit system given.
        Private Sub SetCurve(ByVal curveName As String, ByVal pileTypes() As Integer, ByVal soilCodes() As Integer, ByVal curveUnitSystem As Integer, ByVal curveAlpha As Double)
            ' AddRange appends rather than replaces. A second SetCurve call on the same instance
            ' would therefore combine two curves' types and models under the last name, which is
            ' why each caller starts from a new PileMethod.
            Name = curveName
            PileType.AddRange(pileTypes)
            SoilTypes.AddRange(soilCodes)
            Dim _Str1 As ResistanceModel = New ResistanceModel
            _Str1.SoilCodes = New List(Of Integer)
            ' Every model built here carries the single soil code GetInt(1), whatever soilCodes
            ' holds. Matching by soil relies on the method's SoilTypes list.
            _Str1.SoilCodes.Add(BinaryResources.GetInt(1))
            _Str1.UnitSystem = curveUnitSystem
            _Str1.alpha = curveAlpha
            ResistanceModels.Add(_Str1)
        End Sub
        ''' <summary>
        ''' The three clay/silt curves pass identical arguments apart from the name, so they produce
        ''' the same values and differ only in their label.
        ''' </summary>
        Public Sub SetSideFrom_LPCL_ClaySilts_Curve1()
            SetCurve("1. Clays, Silts - Curve 1", {BinaryResources.GetInt(1)}, {BinaryResources.GetInt(0), BinaryResources.GetInt(3)}, BinaryResources.GetInt(0), BinaryResources.GetDouble(111))
        End Sub
        Public Sub SetSideFrom_LPCL_ClaySilts_Curve2()
            SetCurve("2. Clays, Silts - Curve 2", {BinaryResources.GetInt(1)}, {BinaryResources.GetInt(0), BinaryResources.GetInt(3)}, BinaryResources.GetInt(0), BinaryResources.GetDouble(111))
        End Sub
        Public Sub SetSideFrom_LPCL_ClaySilts_Curve3()
            SetCurve("3. Clays, Silts - Curve 3", {BinaryResources.GetInt(1)}, {BinaryResources.GetInt(0), BinaryResources.GetInt(3)}, BinaryResources.GetInt(0), BinaryResources.GetDouble(111))
        End Sub
        ''' <summary>
        ''' The four sand/gravel curves likewise share every argument except the name.
        ''' </summary>
        Public Sub SetSideFrom_LPCL_SandGravel_Curve1()
            SetCurve("1. Sands, Gravels - Curve 1", {BinaryResources.GetInt(1)}, {BinaryResources.GetInt(1), BinaryResources.GetInt(2)}, BinaryResources.GetInt(0), BinaryResources.GetDouble(491))
        End Sub
        Public Sub SetSideFrom_LPCL_SandGravel_Curve2()
            SetCurve("2. Sands, Gravels - Curve 2", {BinaryResources.GetInt(1)}, {BinaryResources.GetInt(1), BinaryResources.GetInt(2)}, BinaryResources.GetInt(0), BinaryResources.GetDouble(491))
        End Sub
        Public Sub SetSideFrom_LPCL_SandGravel_Curve3()
            SetCurve("3. Sands, Gravels - Curve 3", {BinaryResources.GetInt(1)}, {BinaryResources.GetInt(1), BinaryResources.GetInt(2)}, BinaryResources.GetInt(0), BinaryResources.GetDouble(491))
        End Sub
        Public Sub SetSideFrom_LPCL_SandGravel_Curve4()
            SetCurve("4. Sands, Gravels - Curve 4", {BinaryResources.GetInt(1)}, {BinaryResources.GetInt(1), BinaryResources.GetInt(2)}, BinaryResources.GetInt(0), BinaryResources.GetDouble(491))
        End Sub
        Public Sub SetTipFrom_LCPC_Clays_GroupI()
            SetCurve("1. Group I - Clays", {BinaryResources.GetInt(0), BinaryResources.GetInt(2)}, {BinaryResources.GetInt(0)}, BinaryResources.GetInt(3), BinaryResources.GetDouble(82))
        End Sub
        Public Sub SetTipFrom_LCPC_Silt_GroupI()
            SetCurve("1. Group I - Silt", {BinaryResources.GetInt(0), BinaryResources.GetInt(2)}, {BinaryResources.GetInt(3)}, BinaryResources.GetInt(3), BinaryResources.GetDouble(82))
        End Sub
        Public Sub SetTipFrom_LCPC_SandGravel_GroupI()
            SetCurve("1. Group I - Sand, Gravel", {BinaryResources.GetInt(0), BinaryResources.GetInt(2)}, {BinaryResources.GetInt(1), BinaryResources.GetInt(2)}, BinaryResources.GetInt(3), BinaryResources.GetDouble(82))
        End Sub
        Public Sub SetTipFrom_LCPC_Clays_GroupII()
            SetCurve("2. Group II - Clays", {BinaryResources.GetInt(3), BinaryResources.GetInt(16), BinaryResources.GetInt(17)}, {BinaryResources.GetInt(0)}, BinaryResources.GetInt(3), BinaryResources.GetDouble(82))
        End Sub
        Public Sub SetTipFrom_LCPC_Silt_GroupII()
            SetCurve("2. Group II - Silt", {BinaryResources.GetInt(3), BinaryResources.GetInt(16), BinaryResources.GetInt(17)}, {BinaryResources.GetInt(3)}, BinaryResources.GetInt(3), BinaryResources.GetDouble(82))
        End Sub
        Public Sub SetTipFrom_LCPC_SandGravel_GroupII()
            SetCurve("2. Group II - Sand, Gravel", {BinaryResources.GetInt(3), BinaryResources.GetInt(16), BinaryResources.GetInt(17)}, {BinaryResources.GetInt(1), BinaryResources.GetInt(2)}, BinaryResources.GetInt(3), BinaryResources.GetDouble(82))
        End Sub
        Public Sub SetTipFrom_LCPC_Chalk_GroupII()
            SetCurve("2. Group II - Chalk", {BinaryResources.GetInt(3), BinaryResources.GetInt(16), BinaryResources.GetInt(17)}, {BinaryResources.GetInt(15)}, BinaryResources.GetInt(3), BinaryResources.GetDouble(82))
        End Sub
        ''' <summary>
        ''' IA and IB curves use pile codes GetInt(0) and GetInt(16), and IIA and IIB use GetInt(3).
        ''' Only the IIB curves switch alpha to GetDouble(2721).
        ''' </summary>
        Public Sub SetSideFrom_LCPC_Clays_GroupIA()
            SetCurve("1. Group IA - Clays", {BinaryResources.GetInt(0), BinaryResources.GetInt(16)}, {BinaryResources.GetInt(0)}, BinaryResources.GetInt(3), BinaryResources.GetDouble(2720))
        End Sub
        Public Sub SetSideFrom_LCPC_Clays_GroupIB()
            SetCurve("2. Group IB - Clays", {BinaryResources.GetInt(0), BinaryResources.GetInt(16)}, {BinaryResources.GetInt(0)}, BinaryResources.GetInt(3), BinaryResources.GetDouble(2720))
        End Sub
        Public Sub SetSideFrom_LCPC_Clays_GroupIIA()
            SetCurve("3. Group IIA - Clays", {BinaryResources.GetInt(3)}, {BinaryResources.GetInt(0)}, BinaryResources.GetInt(3), BinaryResources.GetDouble(2720))
        End Sub
        Public Sub SetSideFrom_LCPC_Clays_GroupIIB()
            SetCurve("4. Group IIB - Clays", {BinaryResources.GetInt(3)}, {BinaryResources.GetInt(0)}, BinaryResources.GetInt(3), BinaryResources.GetDouble(2721))
        End Sub
        Public Sub SetSideFrom_LCPC_SILT_GroupIB()
            SetCurve("2. Group IB - Silt", {BinaryResources.GetInt(0), BinaryResources.GetInt(16)}, {BinaryResources.GetInt(3)}, BinaryResources.GetInt(3), BinaryResources.GetDouble(2720))
        End Sub
        Public Sub SetSideFrom_LCPC_SandGravel_GroupIA()
            SetCurve("1. Group IA - Sand, Gravel", {BinaryResources.GetInt(0), BinaryResources.GetInt(16)}, {BinaryResources.GetInt(1), BinaryResources.GetInt(2)}, BinaryResources.GetInt(3), BinaryResources.GetDouble(2720))
        End Sub
        Public Sub SetSideFrom_LCPC_SandGravel_GroupIB()
            SetCurve("2. Group IB - Sand, Gravel", {BinaryResources.GetInt(0), BinaryResources.GetInt(16)}, {BinaryResources.GetInt(1), BinaryResources.GetInt(2)}, BinaryResources.GetInt(3), BinaryResources.GetDouble(2720))
        End Sub
        Public Sub SetSideFrom_LCPC_SandGravel_GroupIIA()
            SetCurve("3. Group IIA - Sand, Gravel", {BinaryResources.GetInt(3)}, {BinaryResources.GetInt(1), BinaryResources.GetInt(2)}, BinaryResources.GetInt(3), BinaryResources.GetDouble(2720))
        End Sub
        Public Sub SetSideFrom_LCPC_SandGravel_GroupIIB()
            SetCurve("4. Group IIB - Sand, Gravel", {BinaryResources.GetInt(3)}, {BinaryResources.GetInt(1), BinaryResources.GetInt(2)}, BinaryResources.GetInt(3), BinaryResources.GetDouble(2721))
        End Sub
        Public Sub SetSideFrom_LCPC_CHALK_GroupIA()
            SetCurve("1. Group IA - Chalk", {BinaryResources.GetInt(0), BinaryResources.GetInt(16)}, {BinaryResources.GetInt(15)}, BinaryResources.GetInt(3), BinaryResources.GetDouble(2720))
        End Sub
        Public Sub SetSideFrom_LCPC_CHALK_GroupIB()
            SetCurve("2. Group IB - Chalk", {BinaryResources.GetInt(0), BinaryResources.GetInt(16)}, {BinaryResources.GetInt(15)}, BinaryResources.GetInt(3), BinaryResources.GetDouble(2720))
        End Sub
        Public Sub SetSideFrom_LCPC_CHALK_GroupIIA()
            SetCurve("3. Group IIA - Chalk", {BinaryResources.GetInt(3)}, {BinaryResources.GetInt(15)}, BinaryResources.GetInt(3), BinaryResources.GetDouble(2720))
        End Sub
        Public Sub SetSideFrom_LCPC_CHALK_GroupIIB()
            SetCurve("4. Group IIB - Chalk", {BinaryResources.GetInt(3)}, {BinaryResources.GetInt(15)}, BinaryResources.GetInt(3), BinaryResources.GetDouble(2721))
        End Sub
    End Class

    ''' <summary>
    ''' One resistance law, either a power equation with optional limits or a tabulated path,
    ''' evaluated in its own unit system by ReturnVal.
    ''' </summary>
    Public Class ResistanceModel
        Public SoilCodes As New List(Of Integer)
        Public UnitSystem As Integer
        Public alpha As Double
        Public Offset As Double
        ''' <summary>
        ''' Starts at the same table value that ReturnVal uses as the starting value of unitFactor.
        ''' </summary>
        Public Exponent As Double = BinaryResources.GetDouble(9)
        Public Intercept As Double
        Public UsePathModel As Boolean
        Public PathX As Double()
        Public PathY As Double()
        Public HasMaxLimit As Boolean
        Public ValMax As Double
        Public HasMinLimit As Boolean
        Public ValMin As Double
        ''' <summary>
        ''' When the project unit system differs from the model's, the pressure is scaled by a ratio
        ''' of MaterialTable section moduli, each indexed by its unit system minus GetInt(0). The
        ''' chosen law is then evaluated, and the result is multiplied by GetDouble(9) / unitFactor.
        ''' A model whose system matches the project skips both steps.
        ''' </summary>
        Public Function ReturnVal(ByRef PressVal As Double, ByRef objCongig As ProjectInfoHelper.ProjectInfo2) As Double
            Dim Res As Double
            Dim unitFactor As Double = BinaryResources.GetDouble(9)
            Dim convertedPress As Double = PressVal
            If objCongig.UnitSystem <> UnitSystem Then
                unitFactor = UnitConversions.MaterialTable(objCongig.UnitSystem - BinaryResources.GetInt(0)).SectionModulus / UnitConversions.MaterialTable(UnitSystem - BinaryResources.GetInt(0)).SectionModulus
                convertedPress *= unitFactor
            End If
            If UsePathModel Then
                Res = ReturnValPath(convertedPress)
            Else
                Res = ReturnValEquation(convertedPress)
            End If

            ' Skipped whenever unitFactor still holds its starting value. That covers matching
            ' systems and also a ratio that happens to equal that value.
            If Not unitFactor = BinaryResources.GetDouble(9) Then Res *= BinaryResources.GetDouble(9) / unitFactor
            Return Res
        End Function
        ''' <summary>
        ''' Computes alpha times (pressure minus Offset) raised to Exponent, plus Intercept, then
        ''' applies the cap and then the floor. The floor is applied last, so it wins if ValMin
        ''' exceeds ValMax. For example, alpha 2, Offset 1, Exponent 2, Intercept 3 and pressure 4
        ''' give 21, and an active cap of 20 returns 20. A negative base with a fractional Exponent
        ''' yields NaN under ^, and Math.Min and Math.Max pass that NaN through.
        ''' </summary>
        Public Function ReturnValEquation(ByRef PressVal As Double) As Double
            Dim result As Double = (alpha * (PressVal - Offset) ^ Exponent) + Intercept
            If HasMaxLimit Then result = Math.Min(result, ValMax)
            If HasMinLimit Then result = Math.Max(result, ValMin)
            Return result
        End Function
        ''' <summary>
        ''' Asks GeometryHelpers.Find_VALatX for the Y value at PressVal, starting from index
        ''' GetInt(1). If the lookup fails, a pressure below PathX at that index takes its PathY,
        ''' and a pressure above the X at the upper bound takes the matching last Y. A failed lookup
        ''' inside the range leaves the result at 0.
        ''' </summary>
        Public Function ReturnValPath(ByRef PressVal As Double) As Double
            Dim result As Double
            Dim startIndex As Integer = BinaryResources.GetInt(1)
            If Not GeometryHelpers.Find_VALatX(PathX, PathY, PressVal, result, startIndex) Then
                If PressVal < PathX(BinaryResources.GetInt(1)) Then
                    result = PathY(BinaryResources.GetInt(1))
                ElseIf PressVal > PathX(PathX.GetUpperBound(BinaryResources.GetInt(1))) Then
                    result = PathY(PathY.GetUpperBound(BinaryResources.GetInt(1)))
                End If
            End If

            Return result
        End Function

    End Class
    ''' <summary>
    ''' X/Y pair used as the element type of PileMethod.PathPoints.
    ''' </summary>
    Public Structure PathPoint
        Public X As Double
        Public Y As Double
    End Structure

End Module
