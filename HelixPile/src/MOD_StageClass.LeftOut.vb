Module MOD_StageClass
    ''' <summary>
    ''' Settings and results for one construction or analysis stage. The object fields created here
    ''' (water, helical, wave, flood, XML, geotextile, pressure envelopes, MultCode) are never
    ''' Nothing on a new Stage.
    ''' </summary>
    Class Stage

        Public Name As String
        Public Converge As Double
        Public SurfaceL() As GraphDrawing2.DataPoint 'Final stage X-sgrade line
        Public Water As MODwater.GroundWaterStageData = New MODwater.GroundWaterStageData 'water top-of-wall elevations
        Public DR_Side As Integer 'un-braced drag force direction (used in UnSupported only)
        Public HelicalSettings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings = New MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings

        Public UseConventional As Boolean 'use conventional methods of structural analysis
        Public UseSprings As Boolean 'model soil using non-linear springs
        Public SpringIsCalculated As Boolean 'finite element springs were calculated
        Public UseFE As Boolean
        Public AnalyzeSlopeStability As Boolean 'also analyze slope stability

        'driving calculation
        Public Drive_PressureMethod As Integer
        Public Drive_Ka As Boolean
        Public Drive_Ko As Boolean
        Public Drive_Peck As Boolean
        Public Drive_KaTrapezoid As Boolean
        Public Drive_Ka_Mult As Double
        Public Drive_Ka_Htri As Double
        Public Drive_Ka_HtriBot As Double
        Public Drive_Zero_BelowSubgrade As Boolean
        Public Drive_Custom As Boolean
        Public Drive_TwoStep_Rect As Boolean
        Public Drive_TwoStep_RM1 As Double
        Public Drive_TwoStep_RM2 As Double
        Public Drive_ForceKaBelowSubgrade As Boolean
        Public Drive_FHWA As Boolean
        ''' <summary>
        ''' Defaults to 0.5 on each new Stage, not 0.
        ''' </summary>
        Public Drive_KaKoRat As Double = 0.5

        'resisting calculation
        Public Resist_Ko As Boolean
        Public Resist_Kp As Boolean
        Public Resist_Ko_Custom As Boolean
        Public Resist_Ko_M As Double
        Public Resist_KpDIV As Double
        Public Resist_KpMult As Boolean
        Public Resist_UseCaquot As Boolean
        Public Resist_CaquotEquation As Boolean
        Public Resist_UseLancellotta As Boolean

        Public FreeEarth As Boolean
        Public FixedEarth As Boolean
        Public Multi_Auto As Boolean
        Public Multi_Fixed As Boolean
        Public Mutli_PreviousDx As Boolean
        Public Multi_DistributeF As Boolean


        'resultant flags from TractiveSolElasticSizingModel
        Public Use_FS_ROT As Boolean 'use toe rotational stability for toe sizing
        Public Use_FS_PAS As Boolean 'use rotational and passive for toe sizing
        Public Use_FS_Embed As Boolean 'use embedment stability for toe sizing
        Public HasFailed As Boolean 'this stage had foundation failure

        'resultant toe sizing from DeepSoldier
        Public ReqToe As Double
        Public ToeFS As Double 'toe FS
        Public ToeFSrot As Double
        Public ToeFSrot_Mdr As Double 'rotational stability driving moment atdepth of max shear
        Public ToeFSrot_Mres As Double 'rotational stability resisting moment atdepth of max shear
        Public ToeFSpas As Double
        Public ToeFSpas_Fdr As Double 'passive stability at max shear
        Public ToeFSpas_Fres As Double
        Public ToeFSembed As Double
        Public ToeFS_Mob As Double
        Public ToeFSmob_Fdr As Double
        Public ToeFSmob_Fres As Double
        Public FS_Active As Double
        Public FS_Active_TRUE As Double 'max active force that includes water force (if any)
        Public FS_Active_Theory As Double 'maximum theorhectical active stability
        Public IsCalculated As Boolean 'boolean that indicates stage is calculated
        Public UseNetWaterForceMethod As Boolean
        Public Pwp(,) As MODwater.GroundWaterPoint
        Public FlowNetIsCalculated As Boolean
        Public FShyd As Double 'hydraulic heave
        Public FSupl As Double 'uplift
        Public FShydIsCalculated As Boolean 'boolean that indicates hydraulic FS was calculated
        Public UseWallFRA As Boolean
        Public UseWallFRP As Boolean
        Public UseWallKaC As Boolean
        Public UseWallKpC As Boolean
        Public UseWallAxial As Boolean
        Public UseWallFS As Boolean
        Public FS_STR_Wall As Double
        Public SlopeSurfaceIntermediate() As SurfaceLineModule.SurfaceLine
        Public CustomSlopeSurface As List(Of SurfaceLineModule.SurfaceLine) = New List(Of SurfaceLineModule.SurfaceLine)
        Public OptionStoreIntermediateSlopes As Boolean 'option to store INTERMEDIATE slopes
        Public Stage_StartDate As Date
        Public Stage_EndDate As Date
        Public Stage_Overlap As Double
        Public Stage_Duration As Double
        Public Calculate_BasalFS As Boolean
        Public FS_BasalStability As Double
        Public FS_BasalIsCalculated As Boolean
        Public EI_Stiff As Double
        Public DX_Clough As Double
        Public DX_CloughP As Double 'critical step
        Public FS_Clouph As Double
        Public FS_Bearing As Double
        Public Clough_Calculate As Boolean
        Public Clough_Factors As Boolean
        Public Clough_IsCalculated As Boolean

        Public UndrainedAnalysis As Integer
        '    1= Peck or Pressure Envelope
        '    2=free earth drained
        '    3=reduce active pressure
        Public SoilCode_Use As Boolean
        ''' <summary>
        ''' SoilCode_Index and SoilCode_Case select SoilCodes(SoilCode_Index).S(SoilCode_Case). They
        ''' are read only when SoilCode_Use is set and UseMultipleCodes is not.
        ''' </summary>
        Public SoilCode_Index As Integer
        Public SoilCode_Case As Integer
        Public STRIP_BETA As Double 'terzaghi funying
        Public UseMultipleCodes As Boolean 'there are multiple codes used
        ''' <summary>
        ''' Starts as an empty list, so the Mult_Codes lookups return False on a new stage instead
        ''' of failing.
        ''' </summary>
        Public MultCode As List(Of MultCodeUse) = New List(Of MultCodeUse) 'multiple code is included

        Public mClay As Double 'ADJUCTMEN TO bring KO clay presure to 1.7Kc

        Public mElasticLoads As Double 'bypass elastic loads in pressure redistrubution

        Public Use50PerCentLimitStiffProfiles As Boolean
        Public Zcut As Double 'multiple elastic regions
        Public Use_Zcut As Boolean 'used zcut in linear elastic calculations

        Public EQ_Use As Boolean

        Public EQ_IsCalculated As Boolean
        Public EQ_Method As Integer
        Public EQ_UseCodeAx As Boolean
        Public EQ_CodeIndex As Integer
        Public EQ_ax As Double
        Public EQ_ay As Double
        Public EQ_az As Double
        Public EQ_B As Double 'factor for ROCK
        Public EQ_Hexc As Boolean 'warning for rock seismic must be > than rock
        Public EQ_Utop As Double 'mononobe Okabe factor to for top distance
        Public EQ_Ubot As Double 'mononobe Okabe factor to for bottom distance
        'Make sure UtopEQ<UbotEQ
        Public EQ_Ztop As Double 'distance along wall length for uniform load
        Public EQ_Zbot As Double 'distance along wall length for uniform load
        Public EQ_Ru As Double 'Re-entrant corner factor (=1 for open ground)
        Public EQ_kFlag As Integer
        'kflag = 0 k=0.5amax/g 'original Woods (1973)
        'kflag = 1 k=0.75amax/g 'recommended by Wood (1973)
        'kflag = 2 k=1 amax/g 'NYC DEP requirement (Schreiber, 1992)
        'kflag = 3 k=2/3 amax/g  'NYC DEP requirement for stability of g sliding (Schreiber, 1992)
        '*** k=amax
        'kflag = 4 **** USER SPECIFIED *** (EQkFlagTRUE='Ko value, EQstreinFLAG='st value) --- k=(1+ko)/2ast
        Public EQ_St As Double 'strain (=0.05 to 0.15, higher=more flexible)

        Public EQ_AutoDisplacement As Boolean

        Public EQ_aHbase As Double 'value for velocity and disp.
        Public EQ_S As Double 'soil factor
        Public EQ_R As Double 'resonance factor
        Public EQ_Gamma As Double 'normalized density (gamma/gamma_water)
        Public EQ_kH As Double 'multiplier for v and a
        Public EQ_Kv_UH As Double 'seismic factor for VERTICAL force in uniform pressures
        Public EQ_Kv_DH As Double 'seismic factor for VERTICAL force TRIANGULAR distribiton
        Public EQ_ZS As Double

        Public EQ_DXallowDes As Double
        Public EQ_VmaxByAmax As Double 'VDA factor ='s value for to calculate PGV from PGA

        'actual values used
        Public EQ_aMax As Double 'peak acceleration
        Public EQ_Tc As Double 'at rest period
        Public EQ_vMax As Double 'peak ground velocity
        Public EQ_Fo As Double 'site factor for controlling PGA from bedrock

        Public EQ_SoilType As String
        Public EQ_WallIsRigid As Boolean
        Public EQ_UseCustomHwall As Boolean 'use user defined height of wall
        Public EQ_UseWallInertia As Boolean 'Substacture inerita
        Public EQ_Hwall As Double
        Public EQ_ITA_alpha As Double
        Public EQ_ITA_beta As Double
        Public EQ_ITA_Us As Double

        Public EQ_Rmethod As Integer
        Public EQ_HydroDynamic_UsePressures As Boolean
        Public EQ_FEQsoil As Double
        Public EQ_FEQwater As Double
        Public EQ_UseCustomTrapezoid As Boolean 'uses manuall input of trapezoid per de paz  (2016  page 202)
        Public EQ_TrapTopPercent As Double '(MANUAL INPUT UPPER PERCENT OF TRAP
        Public EQ_IgnoreFreeWaterHydrodynamic As Boolean
        Public EQ_UseAutoActiveSearchFX_EQ As Boolean
        Public EQ_MO_TO_ROCK As Boolean
        ''' <summary>
        ''' Defaults to MO_EC8 (0).
        ''' </summary>
        Public MononobeFormulation As Integer = 0
        Public Const MO_EC8 As Integer = 0 'MONONOBE OKABE FACTOR BY EC8
        'm= 0.6 for Vertical <= 0.5*horzontal
        'm = 1 for Vertical > 0.5*horizontal
        Public Const MO_Kraemer_Navfac_ITL_92_11 As Integer = 1 'use equation (6-35) from Navfac (p 6-11)
        'm= 0 for VERTICAL<=0.2*HORIZONTAL
        'm= 1 for vertical>=horizontal/3
        Public EQ_Press As New CustomPressureEnvelope

        Public STRmax As Double
        Public IncludeInReport As Boolean
        Public Use_UserTiebackGEOFS As Boolean
        Public FS_TiebackGEO As Double
        Public Use_UserTiebackSTRFS As Boolean
        Public FS_TiebackSTR As Double
        Public UseMaxPassivePressure As Boolean
        Public PassiveMaxPressure As Double 'maximum passive pressure
        Public UseElasticityRigidityEquations As Boolean
        Public PARATIE_UseConventionalFS As Boolean 'use the total passive force at toe for use in paratie
        Public UseLongTermConditions As Boolean

        Public UseWedgeOptimization As Boolean 'this stage is using wedge optimization type
        Public WallIsActive As Boolean
        Public WallBottomActive As Double 'the bottom limit elevation
        Public WallTopActive As Double 'the top limit elevation
        Public Wedge_ForcePAS As Boolean
        Public Wedge_ForceACT As Boolean
        Public Wedge_ACTmin As Double
        Public Wedge_ACTmax As Double
        Public Wedge_PASmin As Double
        Public Wedge_PASmax As Double
        Public Wedge_PAS_DX As Double
        Public Wedge_ACT_DX As Double
        Public UseDifferentCenterWaterEL As Boolean 'use different water elevations (EI)
        Public QwaterFlow As Double
        Public WaterIsPluggedLeft As Boolean 'boolean derived that indicates the flow is plugged on the left side
        Public WaterIsPluggedRight As Boolean 'boolean derived that indicates the flow is plugged on the right side
        Public IncludeWallFrictionForClays As Boolean 'includes 1/3 * active wall friction in clay layers.
        Public SlopeCharacterize As Integer 'this designates the characterization of the bearing FS (if calculated)
        Public FSslopeMinSuggested As Double
        Public Calculate_AxialGEO As Boolean 'calculate the global stability of axial loads
        Public AxialGeoIsCalculated As Boolean 'global stability of axial capacity was calculated
        Public UseSimpleSpanMoments As Boolean
        Public LoadTestIndex As Integer 'index of load test (to compare axial capacity calculation)
        Public LateralLoadIndex As Integer 'index of the lateral load test
        Public UseCustomTolerance As Boolean 'evaluate convergence using custome tolerance
        Public CustomTolerancePercent As Double 'custom tolerance percent

        'pushover analysis variables
        Public Analysistype As Integer
        Public Const Analysistype_Static As Integer = 0
        Public Const Analysistype_pushover As Integer = 1
        Public Const Analysistype_Dynamic As Integer = 2
        ''' <summary>
        ''' Has the same value (2) as Analysistype_Dynamic, so a test against either constant also
        ''' matches the other.
        ''' </summary>
        Public Const Analysistype_Consolidation As Integer = Analysistype_Dynamic 'for lpile version
        Public PushoverDOF As Integer
        Public DX() As Double

        'dynamic analysis  variables
        Public NstepsDyn As Integer
        Public dtDyn As Double
        Public WaveSettings As MOD_WavePressures.WaveAnalysisSettings = New MOD_WavePressures.WaveAnalysisSettings 'analysis for wave pressure variables
        Public FloodSettings As MOD_FloodLoads.FloodAnalysisSettings = New MOD_FloodLoads.FloodAnalysisSettings 'variables for flood analysis (ASCE/SEI 24-14)
        Public UseCustomFSpiles As Boolean
        Public FS_PILE_SHAFT As Double
        Public FS_PILE_BEARING As Double
        Public PileSTRcode As Integer
        Public MyXML As FormulaFormatting.FractionBuilder = New FormulaFormatting.FractionBuilder
        Public GeoTextileFS As ReinforcementLists.RFactorModel = New ReinforcementLists.RFactorModel 'holds the factors of safety for goetextile reinforcing in supported wall

        Public UPRESSL As New CustomPressureEnvelope
        Public UPRESSR As New CustomPressureEnvelope

        ''' <summary>
        ''' SurfaceL must hold at least one point. Nothing raises a NullReferenceException. An empty
        ''' array gives an upper bound of -1 and an index error.
        ''' </summary>
        Public Function GetRightXLimit() As Double
            Dim NN As Integer = SurfaceL.GetUpperBound(0)
            Return SurfaceL(NN).X
        End Function
        Function Return_ActiveWallFrictionDeltaRAD(FRrad As Double) As Double
            Return 0
        End Function


        ''' <summary>
        ''' Water elevation is sampled at RES.X and at RES.X + RES.W. For example, X = 10 and W = 2
        ''' read the water line at 10 and 12.
        ''' </summary>
        Sub GetLeftRightWaterElev(ByRef ELWL As Double, ByRef ELWR As Double, ByRef MyW As MOD_WallResults.WallResults)
            ELWL = MODwater.Y_water(Water, MyW.RES.x)
            ELWR = MODwater.Y_water(Water, MyW.RES.X + MyW.RES.W)
        End Sub

        ''' <summary>
        ''' With multiple codes, only case S(0) of the current user soil code is checked. Otherwise
        ''' the selected code and case are checked, and only when SoilCode_Use is set. Any method
        ''' value above 0 counts as risk based.
        ''' </summary>
        Function SoilCodesUseRisk(ByRef DS As MOD_DesignSection.DesignSection) As Boolean
            If UseMultipleCodes Then
                Dim index As Integer = DS.Return_CurrentUserSoilCode()
                If SoilCodeDefaults.ColumnList(index).Cases(0).RiskBasedMethodForPileCapacity > 0 Then Return True
            Else
                If SoilCode_Use Then
                    If SoilCodeDefaults.Columns(SoilCode_Index).Cases(SoilCode_Case).RiskBasedMethodForPileCapacity > 0 Then Return True
                End If
            End If
            Return False
        End Function
        ''' <summary>
        ''' Uses the same code and case as SoilCodesUseRisk, so it returns a value above 0 exactly
        ''' when that function returns True. Returns 0 when no soil code is used.
        ''' </summary>
        Function SoilCodesReturnRiskMethod(ByRef DS As MOD_DesignSection.DesignSection) As Integer
            Dim k As Integer = 0
            If UseMultipleCodes Then
                Dim index As Integer = DS.Return_CurrentUserSoilCode()
                Return SoilCodeDefaults.ColumnList(index).Cases(0).RiskBasedMethodForPileCapacity
            Else
                If SoilCode_Use Then
                    Return SoilCodeDefaults.Columns(SoilCode_Index).Cases(SoilCode_Case).RiskBasedMethodForPileCapacity
                Else
                    Return k
                End If
            End If
        End Function
        ''' <summary>
        ''' Entries with a matching index but UseCode False are skipped. A later duplicate entry
        ''' with UseCode True still returns True. Returns False when no entry matches.
        ''' </summary>
        Function Mult_Codes(iCODE As Integer) As Boolean
            For Each MICD As MultCodeUse In MultCode
                If MICD.UserCodeIndex = iCODE Then
                    If MICD.UseCode = True Then
                        Return True
                    End If
                End If
            Next
            Return False
        End Function
        ''' <summary>
        ''' Returns CodesIsIncluded from the first matching entry that has UseCode set. Returns
        ''' False when there is none.
        ''' </summary>
        Function Mult_CodesIsIncluded(iCODE As Integer) As Boolean
            For Each MICD As MultCodeUse In MultCode
                If MICD.UserCodeIndex = iCODE Then
                    If MICD.UseCode = True Then
                        Return MICD.CodesIsIncluded
                    End If
                End If
            Next
            Return False
        End Function
        ''' <summary>
        ''' Sets every entry with this index, whatever its UseCode. Any nonzero val gives True, so
        ''' 0.5 and -1 both include the code and only 0 excludes it. Does nothing when no entry
        ''' matches.
        ''' </summary>
        Sub Mult_CodesIsIncludedSet(iCODE As Integer, val As Double)
            For Each MICD As MultCodeUse In MultCode
                If MICD.UserCodeIndex = iCODE Then
                    MICD.CodesIsIncluded = Not (val = 0)
                End If
            Next
        End Sub
    End Class
    ''' <summary>
    ''' Array overload with the same rules as the list version: cleared first, empty when Nothing,
    ''' unnamed stages labelled by zero-based index.
    ''' </summary>
    Sub UpdateStageListComboBox(ByRef ST() As STAGE, ByRef CBX As ComboBox)
        CBX.Items.Clear()
        If ST Is Nothing Then Exit Sub
        Dim I As Integer
        Dim s As String
        For I = 0 To ST.GetUpperBound(0)
            s = ST(I).Name
            If s = "" Then s = I & ": Stage"
            CBX.Items.Add(s)
        Next
    End Sub
    ''' <summary>
    ''' One soil-code choice in a stage's MultCode list.
    ''' </summary>
    Class MultCodeUse
        Public UseCode As Boolean
        Public UserCodeIndex As Integer
        Public CodesIsIncluded As Boolean
        ''' <summary>
        ''' Nothing stays Nothing rather than becoming an empty list. Each entry is rebuilt through
        ''' Clone, so edits to the copy do not reach the source list.
        ''' </summary>
        Shared Function CloneList(ByRef L As List(Of MultCodeUse)) As List(Of MultCodeUse)
            If L Is Nothing Then Return Nothing
            Dim LL As New List(Of MultCodeUse)
            For Each M As MultCodeUse In L
                LL.Add(M.Clone)
            Next
            Return LL
        End Function
        ''' <summary>
        ''' All three fields are value types, so the copy shares nothing with this instance.
        ''' </summary>
        Function Clone() As MultCodeUse
            Dim MICD As New MultCodeUse
            MICD.UseCode = UseCode
            MICD.UserCodeIndex = UserCodeIndex
            MICD.CodesIsIncluded = CodesIsIncluded
            Return MICD
        End Function
        ''' <summary>
        ''' Wraps the entries in a GENNAME element marked ID "list". L must not be Nothing.
        ''' </summary>
        Shared Sub WriteXMLlist(ByRef w As Xml.XmlWriter, ByRef GENNAME As String, ByRef L As List(Of MultCodeUse))
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", "list")
            ' Starts at -1 and is incremented before each write, so the first entry gets ID 0.
            Dim J As Integer = -1
            For Each MC As MultCodeUse In L
                J += 1
                MC.WriteToXML(w, J)
            Next
            w.WriteEndElement() 'genname
        End Sub
        ''' <summary>
        ''' wn is expected to be the child nodes of the GENNAME element. L is cleared first, so
        ''' entries are replaced, not appended. Only MultCodeUse elements are read. IDs are ignored,
        ''' so list order is document order.
        ''' </summary>
        Shared Sub ReadXMLlist(ByRef wn As Xml.XmlNodeList, ByRef L As List(Of MultCodeUse))
            L.Clear()
            For Each xn As Xml.XmlNode In wn
                Select Case xn.LocalName
                    Case "MultCodeUse"
                        Dim PP As New MultCodeUse
                        PP.ReadXML(xn.ChildNodes)
                        L.Add(PP)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' The element names must match those in ReadXML. CodesIsIncluded is stored under
        ''' "CodeIsIncluded", without the s, and renaming either side breaks reading existing files.
        ''' Values are written as their implicit string forms, such as "True" and "3".
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement("MultCodeUse")
            w.WriteAttributeString("ID", ID)

            w.WriteElementString("UseCode", UseCode)
            w.WriteElementString("UserCodeIndex", UserCodeIndex)
            w.WriteElementString("CodeIsIncluded", CodesIsIncluded)

            w.WriteEndElement() 'multcodeuse
        End Sub

        ''' <summary>
        ''' InnerText is converted implicitly. Text that is not a valid Boolean or Integer raises an
        ''' InvalidCastException. An element missing from the file leaves that field at its current
        ''' value, which is False or 0 on a new instance.
        ''' </summary>
        Public Sub ReadXML(ByRef wn As Xml.XmlNodeList)
            For Each xn As Xml.XmlNode In wn
                Select Case xn.LocalName

                    Case "UseCode"
                        UseCode = xn.InnerText

                    Case "UserCodeIndex"
                        UserCodeIndex = xn.InnerText

                    Case "CodeIsIncluded"
                        CodesIsIncluded = xn.InnerText

                End Select
            Next
        End Sub
        ''' <summary>
        ''' Returns the first entry with this index, whatever its UseCode. Returns Nothing when
        ''' there is none, so callers must check the result before use.
        ''' </summary>
        Shared Function ReturnFromCodeIndex(ByRef L As List(Of MultCodeUse), ByRef iCODE As Integer) As MultCodeUse
            For Each MC As MultCodeUse In L
                If MC.UserCodeIndex = iCODE Then Return MC
            Next
            Return Nothing
        End Function
    End Class
End Module
