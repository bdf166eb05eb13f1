Partial Module SummaryTableBuilder

    ''' <summary>
    ''' Fills tabMSg with the stage's assumption rows in two passes. First, TableRows is counted
    ''' from the enabled features and the array is redimensioned; then rows are written one after
    ''' another by advancing i. In every row, the column at index GetInt(1) receives fixed decoded
    ''' text and the column at GetInt(0) receives the data-dependent text. Wherever
    ''' UnitConversions.StageCount equals GetInt(0), an alternative decoded text replaces the
    ''' default. Seismic, undrained and wall-type strings are prepared once and reused by both the
    ''' spring and non-spring paths.
    ''' </summary>
    Public Sub Generate_AssumptionsQuickTable(ByRef tabMSg As String(,), ByRef Indx_StageItem As Integer, ByRef Paras As StageListHelpers.StageSettings, ByRef Retain As FlowBoundaryHelpers.AnalysisOptions, ByRef ProjData As ProjectInfoHelper.ProjectInfo2, ByRef StageData As DesignSection, ByRef NormalFont As Font)

        'Table properties variables
        Dim BlackBrush As New SolidBrush(Color.Black)
        Dim ColPosition As Integer
        Dim StrNow As String
        Dim Str_Resist As String
        Dim Str_Eq As String
        Dim tableSz As System.Drawing.SizeF
        Dim i As Integer
        ' TableRows starts at -1 and each enabled feature adds a resource-defined count. The final
        ' size must cover every row the fill phase writes; otherwise an assignment to tabMSg
        ' throws IndexOutOfRangeException, and only the steel-code lookup below has a handler.
        Dim TableRows As Integer = -1

        'ส่วนนี้ใส่ใน tabMsg
        Dim Str_Eq_kaFlag, Str_Eq_kac, Str_Eq_Hexc, Str_Eq_Rmethod, StrSevereSeismicSidePressure As String
        Dim cutLineInfo As String

        If StageData.UseCustomLineMode Then
            ' cutLineInfo is set only in custom line mode with SurfaceLines present. Otherwise it
            ' stays Nothing, and the drive and resist captions are written without a suffix.
            If StageData.SurfaceLines IsNot Nothing Then cutLineInfo = TextDecoder.Decode("", 62091)
        End If

        If Paras.UseConventional = True Then
            TableRows = TableRows + BinaryResources.GetInt(16)
        End If
        ' The same test on mElasticLoads and UseElasticityRigidityEquations gates the elastic row
        ' written further down; changing one without the other breaks the row count.
        If Paras.mElasticLoads > BinaryResources.GetDouble(9) Or Paras.UseElasticityRigidityEquations Then
            TableRows = TableRows + BinaryResources.GetInt(0)
        End If

        Dim Str_Normal As String
        Dim Str_WallType As String
        ' All seismic text is built only when EQ_Use is True. When it is False these strings stay
        ' Nothing and no seismic rows are written.
        If Paras.EQ_Use Then
            'Get eq parameters
            TableRows = TableRows + BinaryResources.GetInt(16)
            ' Implicit conversion turns the rounded EQ_ax and EQ_az into strings, so these two
            ' variables hold numbers as text.
            Str_Eq_kaFlag = Math.Round(Paras.EQ_ax, BinaryResources.GetInt(2))
            Str_Eq_kac = Math.Round(Paras.EQ_az, BinaryResources.GetInt(2))

            'eq method
            If Paras.EQ_WallIsRigid = False Then
                ' Method 0 appends the rounded EQ_B, and methods 4 and 6 append the rounded EQ_Ru
                ' only when springs are used. An EQ_Method outside 0 to 6 leaves Str_Eq_Hexc as
                ' Nothing.
                Select Case Paras.EQ_Method
                    Case 0
                        Str_Eq_Hexc = TextDecoder.Decode("", 57467)
                        Str_Eq_Hexc = Str_Eq_Hexc & TextDecoder.Decode("", 58776) & Math.Round(Paras.EQ_B, BinaryResources.GetInt(2))
                    Case 1
                        Str_Eq_Hexc = TextDecoder.Decode("", 63240)
                    Case 2
                        Str_Eq_Hexc = TextDecoder.Decode("", 59275)
                        If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                            Str_Eq_Hexc = TextDecoder.Decode("", 58735)
                        End If
                    Case 3
                        Str_Eq_Hexc = TextDecoder.Decode("", 59898)
                    Case 4
                        Str_Eq_Hexc = TextDecoder.Decode("", 57784)
                        If Paras.UseSprings Then
                            Str_Eq_Hexc = Str_Eq_Hexc & TextDecoder.Decode("", 59429) & Math.Round(Paras.EQ_Ru, BinaryResources.GetInt(2))
                        End If
                    Case 5
                        Str_Eq_Hexc = TextDecoder.Decode("", 58429)
                    Case 6
                        Str_Eq_Hexc = TextDecoder.Decode("", 58005)
                        If Paras.UseSprings Then
                            Str_Eq_Hexc = Str_Eq_Hexc & TextDecoder.Decode("", 59429) & Math.Round(Paras.EQ_Ru, BinaryResources.GetInt(2))
                        End If
                End Select
                ' When EQ_Rmethod equals GetInt(0), a code-dependent suffix is appended; only
                ' EQ_CodeIndex 1 changes StrNow from its default text.
                If Paras.EQ_Rmethod = BinaryResources.GetInt(0) Then
                    StrNow = TextDecoder.Decode("", 61831)
                    Select Case Paras.EQ_CodeIndex
                        Case 1
                            StrNow = TextDecoder.Decode("", 62191)
                        Case 0
                        Case 2
                    End Select
                    Str_Eq_Hexc = Str_Eq_Hexc & TextDecoder.Decode("", 60034) & StrNow
                End If
            Else
                ' For a rigid wall, the StageCount test picks between two fixed method texts.
                Str_Eq_Hexc = TextDecoder.Decode("", 57486)
                If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                    Str_Eq_Hexc = TextDecoder.Decode("", 57782)
                End If
            End If

            ' EQ_kFlag values -1, 0 and 1 each have their own text with a StageCount alternative;
            ' any other value leaves the side-pressure string as Nothing.
            Select Case Paras.EQ_kFlag
                Case -1
                    StrSevereSeismicSidePressure = TextDecoder.Decode("", 61471)
                    If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                        StrSevereSeismicSidePressure = TextDecoder.Decode("", 60793)
                    End If
                Case 0
                    StrSevereSeismicSidePressure = TextDecoder.Decode("", 63434)
                    If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                        StrSevereSeismicSidePressure = TextDecoder.Decode("", 60052)
                    End If
                Case 1
                    StrSevereSeismicSidePressure = TextDecoder.Decode("", 63156)
                    If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                        StrSevereSeismicSidePressure = TextDecoder.Decode("", 57693)
                    End If
            End Select

            ' EQ_Hexc chooses between the two height-reference texts shown in the last seismic
            ' row.
            If Paras.EQ_Hexc Then
                Str_Eq_Rmethod = TextDecoder.Decode("", 57519)
                If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                    Str_Eq_Rmethod = TextDecoder.Decode("", 59355)
                End If
            Else
                Str_Eq_Rmethod = TextDecoder.Decode("", 59016)
                If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                    Str_Eq_Rmethod = TextDecoder.Decode("", 63246)
                End If
            End If
        End If

        ' This addition is made whatever the options are, unlike the conditional counts above.
        TableRows = TableRows + BinaryResources.GetInt(3)
        If StageData.Stages(BinaryResources.GetInt(1)).UseConventional Then
            Select Case StageData.Stages(Indx_StageItem).UndrainedAnalysis
                Case BinaryResources.GetInt(0)
            End Select
        End If

        'Dimension array
        ReDim tabMSg(BinaryResources.GetInt(3) - 1, TableRows + BinaryResources.GetInt(0) - 1)

        ' Str_Normal joins a caption, the water unit weight from StageData.Water.Height and
        ' ProjData.Coating. It becomes the caption of the wall-type row on either path.
        Str_Normal = TextDecoder.Decode("", 58409)
        If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
            Str_Normal = TextDecoder.Decode("", 61874)
        End If
        Str_Normal = Str_Normal & TextDecoder.Decode("", 58572) & Math.Round(StageData.Water.Height, BinaryResources.GetInt(2)) &
                   TextDecoder.Decode("", 58347) &
                   ProjData.Coating &
                   TextDecoder.Decode("", 57849)

        Str_WallType = ""
        ' Subtracting GetInt(0) shifts Retain.Mode onto cases 0 to 3; any other mode leaves
        ' Str_WallType as "". In each case, UseLining swaps in a lining variant of the chosen
        ' text.
        Select Case Retain.Mode - BinaryResources.GetInt(0)
            Case 0
                If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                    Str_WallType = TextDecoder.Decode("", 61688)
                    If Retain.UseLining Then
                        Str_WallType = TextDecoder.Decode("", 60366)
                    End If
                Else
                    Str_WallType = TextDecoder.Decode("", 59848)
                    If Retain.UseLining Then
                        Str_WallType = TextDecoder.Decode("", 58243)
                    End If
                End If
            Case 1
                If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                    Str_WallType = TextDecoder.Decode("", 60383)
                    If Retain.UseLining Then
                        Str_WallType = TextDecoder.Decode("", 58810)
                    End If
                Else
                    Str_WallType = TextDecoder.Decode("", 57463)
                    If Retain.UseLining Then
                        Str_WallType = TextDecoder.Decode("", 58841)
                    End If
                End If
            Case 2
                If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                    Str_WallType = TextDecoder.Decode("", 60693)
                    If Retain.UseLining Then
                        Str_WallType = TextDecoder.Decode("", 58216)
                    End If
                Else
                    Str_WallType = TextDecoder.Decode("", 60693)
                    If Retain.UseLining Then
                        Str_WallType = TextDecoder.Decode("", 60367)
                    End If
                End If
            Case 3
                If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                    Str_WallType = TextDecoder.Decode("", 58214)
                    If Retain.UseLining Then
                        Str_WallType = TextDecoder.Decode("", 59986)
                    End If
                Else
                    Str_WallType = TextDecoder.Decode("", 63467)
                    If Retain.UseLining Then
                        Str_WallType = TextDecoder.Decode("", 59411)
                    End If
                End If
        End Select

        ' i starts at -1 and is advanced by GetInt(0) before each row, so rows are filled in the
        ' order written here, each one step after the previous.
        i = -1 : i = i + BinaryResources.GetInt(0)
        tabMSg(BinaryResources.GetInt(1), i) = TextDecoder.Decode("", 57705)
        If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
            tabMSg(BinaryResources.GetInt(1), i) = TextDecoder.Decode("", 62492)
        End If
        ' The steel-code name comes from CodeRecords(MySteelCode), with a suffix added when
        ' structural design is skipped. If the lookup throws, the catch writes a fallback text in
        ' place of the name.
        Try
            tabMSg(BinaryResources.GetInt(0), i) = SteelCodes.CodeRecords(StageData.MySteelCode).Name
            If StageData.DoNotPerformStructuralDesign Then
                tabMSg(BinaryResources.GetInt(0), i) = tabMSg(BinaryResources.GetInt(0), i) & TextDecoder.Decode("", 62023)
            End If
        Catch ex As Exception
            tabMSg(BinaryResources.GetInt(0), i) = TextDecoder.Decode("", 59618)
            If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                tabMSg(BinaryResources.GetInt(0), i) = TextDecoder.Decode("", 59532)
            End If
        End Try

        ' Uses the same condition as the row count above. The value is mElasticLoads rounded to
        ' GetInt(2) digits, with a suffix when the rigidity equations are used.
        If Paras.mElasticLoads > BinaryResources.GetDouble(9) Or Paras.UseElasticityRigidityEquations Then
            i = i + BinaryResources.GetInt(0)
            tabMSg(BinaryResources.GetInt(1), i) = TextDecoder.Decode("", 60445)
            tabMSg(BinaryResources.GetInt(0), i) = Math.Round(Paras.mElasticLoads, BinaryResources.GetInt(2))
            If Paras.UseElasticityRigidityEquations Then
                tabMSg(BinaryResources.GetInt(0), i) = tabMSg(BinaryResources.GetInt(0), i) & TextDecoder.Decode("", 61308)
            End If
        End If

        ' With springs, this block writes the spring row, the undrained row, the wall-type row,
        ' the seismic rows if EQ_Use is set, and its own drive and resist rows. The undrained and
        ' seismic rows are written either here or in the blocks guarded by UseSprings = False
        ' further down, never both.
        If Paras.UseSprings Then

            StrNow = ""
            Str_Resist = ""
            Str_Eq = ""

            i = i + BinaryResources.GetInt(0)
            tabMSg(BinaryResources.GetInt(1), i) = TextDecoder.Decode("", 58964)
            tabMSg(BinaryResources.GetInt(0), i) = TextDecoder.Decode("", 58059)
            If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                tabMSg(BinaryResources.GetInt(1), i) = TextDecoder.Decode("", 61320)
                tabMSg(BinaryResources.GetInt(0), i) = TextDecoder.Decode("", 60577)
            End If
            ' ControlESP picks which of two suffixes is appended to the spring-row value.
            If StageData.ControlESP Then
                tabMSg(BinaryResources.GetInt(0), i) = tabMSg(BinaryResources.GetInt(0), i) & TextDecoder.Decode("", 60737)
            Else
                tabMSg(BinaryResources.GetInt(0), i) = tabMSg(BinaryResources.GetInt(0), i) & TextDecoder.Decode("", 59910)
            End If

            i = i + BinaryResources.GetInt(0)
            ' UndrainedAnalysis values 0 and 1 have alternative texts for the StageCount case,
            ' while 2 has only one text. Any other value leaves Str_Eq as the "" set above.
            Select Case Paras.UndrainedAnalysis
                Case 0
                    Str_Eq = TextDecoder.Decode("", 61813)
                    If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                        Str_Eq = TextDecoder.Decode("", 63249)
                    End If
                Case 1
                    Str_Eq = TextDecoder.Decode("", 63127)
                    If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                        Str_Eq = TextDecoder.Decode("", 60823)
                    End If
                Case 2
                    Str_Eq = TextDecoder.Decode("", 62380)
            End Select
            tabMSg(BinaryResources.GetInt(1), i) = TextDecoder.Decode("", 58462)
            If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                tabMSg(BinaryResources.GetInt(1), i) = TextDecoder.Decode("", 58868)
            End If
            tabMSg(BinaryResources.GetInt(0), i) = Str_Eq

            'Type of wall
            i = i + BinaryResources.GetInt(0)
            tabMSg(BinaryResources.GetInt(1), i) = Str_Normal
            tabMSg(BinaryResources.GetInt(0), i) = Str_WallType

            ' Writes five seismic rows in a fixed order: the rounded ax, the rounded az, the
            ' method text, the side-pressure text and the height-reference text.
            If Paras.EQ_Use Then
                'Add to array
                i = i + BinaryResources.GetInt(0)
                tabMSg(BinaryResources.GetInt(1), i) = TextDecoder.Decode("", 59129)
                If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                    tabMSg(BinaryResources.GetInt(1), i) = TextDecoder.Decode("", 62310)
                End If
                tabMSg(BinaryResources.GetInt(0), i) = Str_Eq_kaFlag

                'Add to array
                i = i + BinaryResources.GetInt(0)
                tabMSg(BinaryResources.GetInt(1), i) = TextDecoder.Decode("", 63593)
                If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                    tabMSg(BinaryResources.GetInt(1), i) = TextDecoder.Decode("", 63361)
                End If
                tabMSg(BinaryResources.GetInt(0), i) = Str_Eq_kac

                'Add to array
                i = i + BinaryResources.GetInt(0)
                tabMSg(BinaryResources.GetInt(1), i) = TextDecoder.Decode("", 61616)
                If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                    tabMSg(BinaryResources.GetInt(1), i) = TextDecoder.Decode("", 57871)
                End If
                tabMSg(BinaryResources.GetInt(0), i) = Str_Eq_Hexc

                'Add to array
                i = i + BinaryResources.GetInt(0)
                tabMSg(BinaryResources.GetInt(1), i) = TextDecoder.Decode("", 62278)
                If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                    tabMSg(BinaryResources.GetInt(1), i) = TextDecoder.Decode("", 59499)
                End If
                tabMSg(BinaryResources.GetInt(0), i) = StrSevereSeismicSidePressure

                'Add to array
                i = i + BinaryResources.GetInt(0)
                tabMSg(BinaryResources.GetInt(1), i) = TextDecoder.Decode("", 57843)
                If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                    tabMSg(BinaryResources.GetInt(1), i) = TextDecoder.Decode("", 60135)
                End If
                tabMSg(BinaryResources.GetInt(0), i) = Str_Eq_Rmethod
            End If

            ' On this spring path, the drive value is a default text, replaced by the custom text
            ' only when Drive_Custom is set. The detailed drive row further down is written on
            ' every path.
            i = i + BinaryResources.GetInt(0)
            tabMSg(BinaryResources.GetInt(1), i) = TextDecoder.Decode("", 61056) & cutLineInfo
            If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                tabMSg(BinaryResources.GetInt(1), i) = TextDecoder.Decode("", 63055) & cutLineInfo
            End If
            StrNow = TextDecoder.Decode("", 59834)
            If Paras.Drive_Custom Then
                StrNow = TextDecoder.Decode("", 62818)
                If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                    StrNow = TextDecoder.Decode("", 60594)
                End If
            End If
            tabMSg(BinaryResources.GetInt(0), i) = StrNow

            i = i + BinaryResources.GetInt(0)
            Str_Resist = TextDecoder.Decode("", 59880)
            tabMSg(BinaryResources.GetInt(1), i) = TextDecoder.Decode("", 59353) & cutLineInfo
            If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                tabMSg(BinaryResources.GetInt(1), i) = TextDecoder.Decode("", 58549) & cutLineInfo
            End If
            Str_Resist = TextDecoder.Decode("", 59880)
            tabMSg(BinaryResources.GetInt(0), i) = Str_Resist
        End If

        ' This row is written on every path. UseSimpleSpanMoments swaps the value, and the
        ' StageCount test picks the caption and value texts together.
        i = i + BinaryResources.GetInt(0)
        If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
            tabMSg(BinaryResources.GetInt(1), i) = TextDecoder.Decode("", 60889)
            tabMSg(BinaryResources.GetInt(0), i) = TextDecoder.Decode("", 57750)
            If Paras.UseSimpleSpanMoments Then
                tabMSg(BinaryResources.GetInt(0), i) = TextDecoder.Decode("", 62655)
            End If
        Else
            tabMSg(BinaryResources.GetInt(1), i) = TextDecoder.Decode("", 60270)
            tabMSg(BinaryResources.GetInt(0), i) = TextDecoder.Decode("", 60754)
            If Paras.UseSimpleSpanMoments Then
                tabMSg(BinaryResources.GetInt(0), i) = TextDecoder.Decode("", 60034)
            End If
        End If

        ' Without springs, the undrained row is written here instead, using the same texts as the
        ' spring path.
        If (Paras.UseSprings = False) Then
            i = i + BinaryResources.GetInt(0)
            Select Case Paras.UndrainedAnalysis
                Case 0
                    Str_Eq = TextDecoder.Decode("", 61813)
                    If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                        Str_Eq = TextDecoder.Decode("", 63249)
                    End If
                Case 1
                    Str_Eq = TextDecoder.Decode("", 63127)
                    If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                        Str_Eq = TextDecoder.Decode("", 60823)
                    End If
                Case 2
                    Str_Eq = TextDecoder.Decode("", 62380)
            End Select
            tabMSg(BinaryResources.GetInt(1), i) = TextDecoder.Decode("", 58462)
            If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                tabMSg(BinaryResources.GetInt(1), i) = TextDecoder.Decode("", 58868)
            End If
            tabMSg(BinaryResources.GetInt(0), i) = Str_Eq
        End If

        'Type of wall
        i = i + BinaryResources.GetInt(0)
        tabMSg(BinaryResources.GetInt(1), i) = Str_Normal
        tabMSg(BinaryResources.GetInt(0), i) = Str_WallType

        ' Seismic rows for the non-spring path. EQ_Use must be True and UseSprings False, which is
        ' the complement of the spring branch's condition.
        If Paras.EQ_Use And (Paras.UseSprings = False) Then
            'Add to array
            i = i + BinaryResources.GetInt(0)
            tabMSg(BinaryResources.GetInt(1), i) = TextDecoder.Decode("", 59129)
            If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                tabMSg(BinaryResources.GetInt(1), i) = TextDecoder.Decode("", 57809)
            End If
            tabMSg(BinaryResources.GetInt(0), i) = Str_Eq_kaFlag

            'Add to array
            i = i + BinaryResources.GetInt(0)
            tabMSg(BinaryResources.GetInt(1), i) = TextDecoder.Decode("", 63593)
            If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                tabMSg(BinaryResources.GetInt(1), i) = TextDecoder.Decode("", 63361)
            End If
            tabMSg(BinaryResources.GetInt(0), i) = Str_Eq_kac

            'Add to array
            i = i + BinaryResources.GetInt(0)
            tabMSg(BinaryResources.GetInt(1), i) = TextDecoder.Decode("", 61616)
            If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                tabMSg(BinaryResources.GetInt(1), i) = TextDecoder.Decode("", 57871)
            End If
            tabMSg(BinaryResources.GetInt(0), i) = Str_Eq_Hexc

            'Add to array
            i = i + BinaryResources.GetInt(0)
            tabMSg(BinaryResources.GetInt(1), i) = TextDecoder.Decode("", 62278)
            If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                tabMSg(BinaryResources.GetInt(1), i) = TextDecoder.Decode("", 59499)
            End If
            tabMSg(BinaryResources.GetInt(0), i) = StrSevereSeismicSidePressure

            'Add to array
            i = i + BinaryResources.GetInt(0)
            tabMSg(BinaryResources.GetInt(1), i) = TextDecoder.Decode("", 57843)
            If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                tabMSg(BinaryResources.GetInt(1), i) = TextDecoder.Decode("", 60135)
            End If
            tabMSg(BinaryResources.GetInt(0), i) = Str_Eq_Rmethod

        End If

        ' Drive text is chosen by checks run in order, each later match overwriting StrNow. So
        ' Drive_Custom beats Drive_TwoStep_Rect, Drive_Peck, Drive_Ko, Drive_FHWA,
        ' Drive_KaTrapezoid and Drive_Ka. With no flag set, StrNow stays "", and the WallFRA
        ' suffix is appended to whatever was chosen.
        StrNow = ""
        If (Paras.Drive_Ka) Then StrNow = TextDecoder.Decode("", 59834)
        If (Paras.Drive_KaTrapezoid) Then
            StrNow = TextDecoder.Decode("", 59125)
            StrNow = StrNow & TextDecoder.Decode("", 57700) & Math.Round(Paras.Drive_Ka_Mult, BinaryResources.GetInt(2))
            ' The trapezoid heights are rounded to GetInt(1) digits, while the multiplier above
            ' uses GetInt(2).
            StrNow = StrNow & TextDecoder.Decode("", 62798) & Math.Round(Paras.Drive_Ka_Htri, BinaryResources.GetInt(1)) & TextDecoder.Decode("", 61410) & Math.Round(Paras.Drive_Ka_HtriBot, BinaryResources.GetInt(1))
        End If
        If (Paras.Drive_FHWA) Then
            StrNow = TextDecoder.Decode("", 61714)
            StrNow = StrNow & TextDecoder.Decode("", 61430) & Math.Round(Paras.Drive_Ka_Mult, BinaryResources.GetInt(2))
            StrNow = StrNow & TextDecoder.Decode("", 61711) & Math.Round(Paras.mClay, BinaryResources.GetInt(2))
        End If
        If (Paras.Drive_Ko) Then StrNow = TextDecoder.Decode("", 57662)
        If (Paras.Drive_Peck) Then
            StrNow = TextDecoder.Decode("", 61771)
            StrNow = StrNow & TextDecoder.Decode("", 61711) & Math.Round(Paras.mClay, BinaryResources.GetInt(2))
        End If
        If (Paras.Drive_TwoStep_Rect) Then
            StrNow = TextDecoder.Decode("", 60863)
            ' Each two-step value is followed by a comma, so the value ends with one unless
            ' Drive_Custom replaces it or the WallFRA suffix follows.
            StrNow = StrNow & TextDecoder.Decode("", 63525) & Math.Round(Paras.Drive_TwoStep_RM1, BinaryResources.GetInt(2)) & ","
            StrNow = StrNow & TextDecoder.Decode("", 58557) & Math.Round(Paras.Drive_TwoStep_RM2, BinaryResources.GetInt(2)) & ","
        End If
        If (Paras.Drive_Custom) Then
            StrNow = TextDecoder.Decode("", 62818)
            If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                StrNow = TextDecoder.Decode("", 60594)
            End If
        End If
        If (Paras.UseWallFRA) Then StrNow = StrNow & TextDecoder.Decode("", 59196)

        i = i + BinaryResources.GetInt(0)
        ' cutLineInfo is appended to the caption, so the line-mode note appears only when it was
        ' set at the top.
        tabMSg(BinaryResources.GetInt(1), i) = TextDecoder.Decode("", 57736) & cutLineInfo
        If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
            tabMSg(BinaryResources.GetInt(1), i) = TextDecoder.Decode("", 62378) & cutLineInfo
        End If
        tabMSg(BinaryResources.GetInt(0), i) = StrNow

        Str_Resist = ""
        ' Resistance follows the same last-match-wins order: Resist_KpMult over Resist_Kp over
        ' Resist_Ko_Custom over Resist_Ko. The WallFRP method suffix prefers Caquot, then
        ' Lancellotta, and otherwise uses the default text.
        If (Paras.Resist_Ko) Then Str_Resist = TextDecoder.Decode("", 57662)
        If (Paras.Resist_Ko_Custom) Then Str_Resist = TextDecoder.Decode("", 57736) & Math.Round(Paras.Resist_Ko_M, BinaryResources.GetInt(2))
        If (Paras.Resist_Kp) Then Str_Resist = TextDecoder.Decode("", 59880)
        If (Paras.Resist_KpMult) Then Str_Resist = TextDecoder.Decode("", 62336) & Math.Round(Paras.Resist_KpDIV, BinaryResources.GetInt(2))
        If (Paras.UseWallFRP) Then
            Str_Resist = Str_Resist & TextDecoder.Decode("", 61176)
            If Paras.Resist_UseCaquot Then
                Str_Resist = Str_Resist & TextDecoder.Decode("", 61950)
            ElseIf Paras.Resist_UseLancellotta Then
                Str_Resist = Str_Resist & TextDecoder.Decode("", 60479)
            Else
                Str_Resist = Str_Resist & TextDecoder.Decode("", 59108)
            End If
        End If

        i = i + BinaryResources.GetInt(0)
        tabMSg(BinaryResources.GetInt(1), i) = TextDecoder.Decode("", 63113) & cutLineInfo
        If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
            tabMSg(BinaryResources.GetInt(1), i) = TextDecoder.Decode("", 58948) & cutLineInfo
        End If
        ' With UseMaxPassivePressure set, the rounded PassiveMaxPressure and ProjData.Grade are
        ' appended after any WallFRP text, so the cap always ends the value.
        If (Paras.UseMaxPassivePressure) Then Str_Resist = Str_Resist & TextDecoder.Decode("", 58056) & Math.Round(Paras.PassiveMaxPressure, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 58347) & ProjData.Grade & TextDecoder.Decode("", 57729)

        tabMSg(BinaryResources.GetInt(0), i) = Str_Resist

        Select Case StageData.Stages(Indx_StageItem).UndrainedAnalysis
            Case BinaryResources.GetInt(0)
        End Select

        ColPosition = CInt(ColPosition + tableSz.Width)

        ' A second summary string is built from the same water and coating parts as Str_Normal,
        ' followed by a StageCount-dependent text, the wall-type text and the rounded Retain.Z.
        StrNow = TextDecoder.Decode("", 58409)
        If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
            StrNow = TextDecoder.Decode("", 61874)
        End If
        StrNow = StrNow & TextDecoder.Decode("", 58572) & Math.Round(StageData.Water.Height, BinaryResources.GetInt(2)) &
                   TextDecoder.Decode("", 58347) &
                   ProjData.Coating &
                   TextDecoder.Decode("", 57849)

        If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
            StrNow = StrNow & TextDecoder.Decode("", 59931)
        Else
            StrNow = StrNow & TextDecoder.Decode("", 61268)
        End If

        ' Uses the same mode mapping as for Str_WallType, but Str_Resist is reused here to hold
        ' the wall-type text.
        Select Case Retain.Mode - BinaryResources.GetInt(0)
            Case 0
                If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                    Str_Resist = TextDecoder.Decode("", 61688)
                    If Retain.UseLining Then
                        Str_Resist = TextDecoder.Decode("", 60366)
                    End If
                Else
                    Str_Resist = TextDecoder.Decode("", 59848)
                    If Retain.UseLining Then
                        Str_Resist = TextDecoder.Decode("", 58243)
                    End If
                End If
            Case 1
                If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                    Str_Resist = TextDecoder.Decode("", 60383)
                    If Retain.UseLining Then
                        Str_Resist = TextDecoder.Decode("", 58810)
                    End If
                Else
                    Str_Resist = TextDecoder.Decode("", 57463)
                    If Retain.UseLining Then
                        Str_Resist = TextDecoder.Decode("", 58841)
                    End If
                End If
            Case 2
                If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                    Str_Resist = TextDecoder.Decode("", 60693)
                    If Retain.UseLining Then
                        Str_Resist = TextDecoder.Decode("", 58216)
                    End If
                Else
                    Str_WallType = TextDecoder.Decode("", 60693)
                    If Retain.UseLining Then
                        Str_Resist = TextDecoder.Decode("", 60367)
                    End If
                End If
            Case 3
                If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                    Str_Resist = TextDecoder.Decode("", 58214)
                    If Retain.UseLining Then
                        Str_Resist = TextDecoder.Decode("", 59986)
                    End If
                Else
                    Str_Resist = TextDecoder.Decode("", 63467)
                    If Retain.UseLining Then
                        Str_Resist = TextDecoder.Decode("", 59411)
                    End If
                End If
        End Select

        StrNow = StrNow & Str_Resist & TextDecoder.Decode("", 57849)
        ' Retain.Z is rounded to GetInt(2) digits and appended after the wall-type text and its
        ' closing piece.
        Str_Eq = TextDecoder.Decode("", 62403) & Math.Round(Retain.Z, BinaryResources.GetInt(2))
        StrNow = StrNow & Str_Eq

    End Sub

End Module
