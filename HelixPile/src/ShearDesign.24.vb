Partial Friend Module ShearDesign
    ''' <summary>
    ''' Instance state used by the slab routines: BarCount3 selects the SlabDesign.MaterialCodes
    ''' entry, BarSize and BarSpacing feed the EC2 input heading, and DesignNote carries the running
    ''' design text.
    ''' </summary>
    Public Class ShearCalculator 'slab
        Public Geometry As Utilities2.Placeholder
        Public Depth As Double
        Public Depth2 As Double
        Public Section As Utilities2.Placeholder
        Public Const ModeDouble As Integer = 2
        Public BarCount3 As Integer
        Public Const DefaultIndex As Integer = 0
        Public Const IndexThree As Integer = 3
        Public Const FourCode As Integer = 4
        Public Const HundredValue As Integer = 100
        Public BarSize As String
        Public Const IndexFifteen As Integer = 15
        Public Const IndexSixteen As Integer = 16
        Public Const IndexSeventeen As Integer = 17
        Public Const EighteenIndex As Integer = 18
        Public Const IndexNineteen As Integer = 19
        Public Const IndexTwenty As Integer = 20
        Public Const IndexTwentyOne As Integer = 21
        Public Const BetaFactor As Integer = 22
        Public BarSpacing As String
        ''' <summary>
        ''' DesignNote is reset at the start of Calculate_Slab_longitudinal_As_req and passed ByRef
        ''' to Calculate_Provided_Reinf_slabs, so it holds the text of the last slab processed.
        ''' </summary>
        Public DesignNote As String
        Public ElementLabel As String
        Public Const DefaultMode As Integer = 0

#Region "Slab Design Process and Results"
        ''' <summary>
        ''' Writes the input block of the slab report into _Value in a fixed order: headings,
        ''' code-specific factors, the Return_kt value and MaxStrain, geometry, moments and shears,
        ''' then material strengths. CoverGlobal is printed and also passed to
        ''' Return_Fcd_Slab_with_string.
        ''' </summary>
        Public Sub Create_input_data_string_for_Single_Slab(ByRef Rebar As SlabReinforcement.RcSlab, ByRef txtf As ProjectInfoHelper.ProjectInfo2, ByRef _Value As FormulaFormatting.FractionBuilder, ByRef Code As ConcreteCodeDefaults.ConcreteCode)
            Dim CoverGlobal As Double = Return_kt(txtf, Code)

            ' The two extra heading lines appear only while IsActive is False.
            If Not IsActive Then
                _Value.Formulas.Add(TextDecoder.Decode("", 60201) & SelectConfigTextByIndex(BinaryResources.GetInt(2824)) & TextDecoder.Decode("", 58795))
                _Value.Formulas.Add(TextDecoder.Decode("", 60201) & SelectConfigTextByIndex(BinaryResources.GetInt(2825)) & TextDecoder.Decode("", 58795))
                _Value.Formulas.Add(TextDecoder.Decode("", 60428))
            End If
            _Value.Formulas.Add(TextDecoder.Decode("", 60201) & SelectConfigTextByIndex(BinaryResources.GetInt(2909)) & TextDecoder.Decode("", 58795))


            'Define Material Global Factors for Slab analysis
            If Code.IsEC2 Then
                ' The BarSize and BarSpacing fields are concatenated between two config texts; if
                ' either is Nothing, it simply contributes nothing to the line.
                _Value.Formulas.Add(TextDecoder.Decode("", 60201) & SelectConfigTextByIndex(BinaryResources.GetInt(2827)) & BarSize & SelectConfigTextByIndex(BinaryResources.GetInt(2828)) & BarSpacing & TextDecoder.Decode("", 58795))
                _Value.Formulas.Add(TextDecoder.Decode("", 59615) & Code.gConc & TextDecoder.Decode("", 58795))
                _Value.Formulas.Add(TextDecoder.Decode("", 57887) & Code.gSteel & TextDecoder.Decode("", 58795))
                _Value.Formulas.Add(TextDecoder.Decode("", 59975) & Code.TensionStrength & TextDecoder.Decode("", 58795))
            End If
            If Code.IsACI Then
                ' For ACI, fc, fy, Es and Ec are taken from AllowBending, AllowCompression,
                ' AllowFlexureSteel and AllowShear, each rounded to 3 decimals, and the νs line is
                ' a fixed 0.3.
                _Value.Add_SimpleEqual("fc" & GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 60911), CStr(Math.Round(Code.AllowBending, 3)), TextDecoder.Decode("", 63048))
                _Value.Add_SimpleEqual("fy" & GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 59191), CStr(Math.Round(Code.AllowCompression, 3)), TextDecoder.Decode("", 63048))
                _Value.Add_SimpleEqual("Es" & GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 60295), CStr(Math.Round(Code.AllowFlexureSteel, 3)), TextDecoder.Decode("", 63048))
                _Value.Add_SimpleEqual("Ec" & GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 62203), CStr(Math.Round(Code.AllowShear, 3)), TextDecoder.Decode("", 63048))
                _Value.Add_SimpleEqual("v" & GeometryHelpers.ConfigTextTwelve, "νs", "0.3", TextDecoder.Decode("", 63048))
            End If

            _Value.Formulas.Add(TextDecoder.Decode("", 60201) & SelectConfigTextByIndex(BinaryResources.GetInt(2829)) & TextDecoder.Decode("", 58795))
            _Value.Formulas.Add(TextDecoder.Decode("", 60201) & SelectConfigTextByIndex(BinaryResources.GetInt(2910)) & CoverGlobal & TextDecoder.Decode("", 58795))
            _Value.Formulas.Add(TextDecoder.Decode("", 63197) & Code.MaxStrain & TextDecoder.Decode("", 58795))
            _Value.Formulas.Add(TextDecoder.Decode("", 60428))
            _Value.Formulas.Add(TextDecoder.Decode("", 60201) & SelectConfigTextByIndex(BinaryResources.GetInt(2830)) & TextDecoder.Decode("", 58795))
            _Value.Formulas.Add(TextDecoder.Decode("", 60201) & SelectConfigTextByIndex(BinaryResources.GetInt(2911)) & TextDecoder.Decode("", 57508) & Rebar.LengthX & TextDecoder.Decode("", 57923) & txtf.Panel & TextDecoder.Decode("", 57377) & Rebar.LengthY & TextDecoder.Decode("", 57923) & txtf.Panel & TextDecoder.Decode("", 58795))
            ' Height and, further down, both strengths come only from Sections(0), so the input
            ' block describes the first section even when the slab has several.
            _Value.Formulas.Add(TextDecoder.Decode("", 60201) & SelectConfigTextByIndex(BinaryResources.GetInt(2912)) & TextDecoder.Decode("", 62387) & Rebar.Sections(0).Height & TextDecoder.Decode("", 57923) & txtf.Finish & TextDecoder.Decode("", 58795))

            _Value.Formulas.Add(TextDecoder.Decode("", 60201) & SelectConfigTextByIndex(BinaryResources.GetInt(2913)) & TextDecoder.Decode("", 58795))
            ' Moments and shears are printed for indices 0 and 2, Y before X, and the index 1
            ' moments of both directions share one line after them.
            _Value.Formulas.Add(TextDecoder.Decode("", 60201) & SelectConfigTextByIndex(BinaryResources.GetInt(2914)) & TextDecoder.Decode("", 57872) & Rebar.MomentY(0) & TextDecoder.Decode("", 57923) & txtf.Packaging & TextDecoder.Decode("", 63713) & Rebar.ShearY(0) & TextDecoder.Decode("", 57923) & txtf.Material & TextDecoder.Decode("", 58795))
            _Value.Formulas.Add(TextDecoder.Decode("", 60201) & SelectConfigTextByIndex(BinaryResources.GetInt(2915)) & TextDecoder.Decode("", 57872) & Rebar.MomentY(2) & TextDecoder.Decode("", 57923) & txtf.Packaging & TextDecoder.Decode("", 63713) & Rebar.ShearY(2) & TextDecoder.Decode("", 57923) & txtf.Material & TextDecoder.Decode("", 58795))

            _Value.Formulas.Add(TextDecoder.Decode("", 60201) & SelectConfigTextByIndex(BinaryResources.GetInt(2916)) & TextDecoder.Decode("", 57872) & Rebar.MomentX(0) & TextDecoder.Decode("", 57923) & txtf.Packaging & TextDecoder.Decode("", 63713) & Rebar.ShearX(0) & TextDecoder.Decode("", 57923) & txtf.Material & TextDecoder.Decode("", 58795))
            _Value.Formulas.Add(TextDecoder.Decode("", 60201) & SelectConfigTextByIndex(BinaryResources.GetInt(2917)) & TextDecoder.Decode("", 57872) & Rebar.MomentX(2) & TextDecoder.Decode("", 57923) & txtf.Packaging & TextDecoder.Decode("", 63713) & Rebar.ShearX(2) & TextDecoder.Decode("", 57923) & txtf.Material & TextDecoder.Decode("", 58795))

            _Value.Formulas.Add(TextDecoder.Decode("", 60201) & SelectConfigTextByIndex(BinaryResources.GetInt(2918)) & TextDecoder.Decode("", 57872) & Rebar.MomentY(1) & TextDecoder.Decode("", 57923) & txtf.Packaging & TextDecoder.Decode("", 62370) & Rebar.MomentX(1) & TextDecoder.Decode("", 57923) & txtf.Packaging & TextDecoder.Decode("", 58795))

            If Code.IsEC2 Then
                ' For EC2, each strength from Sections(0) is followed by the lines that
                ' Return_Fcd_Slab_with_string and Return_Fyd_slab_with_string add, using the
                ' partial factors gConc and gSteel.
                _Value.Formulas.Add(TextDecoder.Decode("", 57629) & Rebar.Sections(0).ConcreteStrength & TextDecoder.Decode("", 57923) & txtf.Hardener & TextDecoder.Decode("", 58795))
                Return_Fcd_Slab_with_string(Rebar, 0, Code.gConc, Code.TensionStrength, CoverGlobal, _Value)
                _Value.Formulas.Add(TextDecoder.Decode("", 61789) & Rebar.Sections(0).SteelYield & TextDecoder.Decode("", 57923) & txtf.Hardener & TextDecoder.Decode("", 58795))
                Return_Fyd_slab_with_string(Rebar, 0, Code.gSteel, _Value)
            End If
            If Code.IsACI Then
                ' For ACI, the strengths are rounded to txtf.Style digits and shown in
                ' txtf.Hardener units.
                _Value.Add_SimpleEqual(TextDecoder.Decode("", 63722), "νs", CStr(Math.Round(Rebar.Sections(0).ConcreteStrength, txtf.Style)), txtf.Hardener)
                _Value.Add_SimpleEqual(TextDecoder.Decode("", 63722), TextDecoder.Decode("", 62715), CStr(Math.Round(Rebar.Sections(0).SteelYield, txtf.Style)), txtf.Hardener)
            End If

            _Value.Formulas.Add(TextDecoder.Decode("", 60428))

            _Value.Formulas.Add(TextDecoder.Decode("", 60201) & SelectConfigTextByIndex(BinaryResources.GetInt(2843)) & TextDecoder.Decode("", 58795))
        End Sub

        ''' <summary>
        ''' Order matters here: reset DesignNote, write the input block, compute the provided
        ''' reinforcement, then hand the results over with Pass_To_SlabReinforcements, whose flag is
        ''' True for every code except ACI.
        ''' </summary>
        Public Sub Calculate_Slab_longitudinal_As_req(ByRef Rebar As SlabReinforcement.RcSlab, ByRef _Value As FormulaFormatting.FractionBuilder, ByRef Code As ConcreteCodeDefaults.ConcreteCode, ByRef pmd As MaterialRoutines.Material(), ByRef txtf As ProjectInfoHelper.ProjectInfo2)
            ' f is read before the Try, so an out-of-range BarCount3 raises outside the handler
            ' and reaches the caller.
            Dim f As Double = SlabDesign.MaterialCodes(BarCount3).gConc
            Try
                DesignNote = TextDecoder.Decode("", 63380)

                Create_input_data_string_for_Single_Slab(Rebar, txtf, _Value, Code)

                Calculate_Provided_Reinf_slabs(Rebar, DesignNote, f, txtf, _Value, Code, pmd)

                Rebar.Pass_To_SlabReinforcements(Not Code.IsACI, txtf)

            Catch ex As Exception
                ' Any exception from the three steps is shown with its full text and then
                ' swallowed; report lines already added to _Value remain.
                MsgBox(ex.ToString)
            End Try
        End Sub
        ''' <summary>
        ''' Provided area is the count Int(txtf.Scale / s_spacing) plus a stored constant, made
        ''' integral by CInt, times R.SteelArea. For Scale = 100 and spacing = 15, Int gives 6
        ''' before the constant is added. A zero spacing gives an infinite or NaN quotient, on which
        ''' CInt throws OverflowException.
        ''' </summary>
        Public Function Return_As_prov_from_spacing(ByRef s_spacing As Double, ByRef R As SlabDesign.Rebar, ByRef txtf As ProjectInfoHelper.ProjectInfo2) As Double
            Return CInt(Int(txtf.Scale / s_spacing) + BinaryResources.GetDouble(9)) * R.SteelArea
        End Function

#End Region
    End Class
End Module
