Partial Friend Module SectionPropertyQueries

#Region "Main Import Function"
    ''' <summary>
    ''' セクションデータをDeepFND構造体に変換
    ''' </summary>
    Private Function CreateTimberSections(context As PileRecord, baseId As Integer) As List(Of SectionModule.ConcreteSection)
        ' Can be empty on return, because CreateSingleTimberSection returns Nothing on failure and
        ' the Nothing results are skipped.
        Dim SectionsID As New List(Of SectionModule.ConcreteSection)
        Try
            ' セクションデータから主要なプロパティを抽出
            Dim FootingWidth As Double = BinaryResources.GetDouble(195)
            Dim FootingLength As Double = BinaryResources.GetDouble(195)
            ' These flags record whether each dimension was actually read; they start from one
            ' resource value and are set from another on a successful read, and only their
            ' combination decides whether two sections are built.
            Dim FetchedLength As Boolean = (BinaryResources.GetInt(1) And &HFF) <> 0
            Dim FetchedWidth As Boolean = (BinaryResources.GetInt(1) And &HFF) <> 0

            If context.ExtraData IsNot Nothing Then
                ' Logs every incoming field first, so the log shows the raw input even when the
                ' conversion later fails.
                Console.WriteLine($"Section data for {context.PileGroup}: {context.ExtraData.Count} fields available")

                ' 利用可能なフィールドを確認
                For Each pair In context.ExtraData
                    Console.WriteLine($"  {pair.Key} = {pair.Value}")
                Next

                ' Webシートから値を取得
                If context.ExtraData.ContainsKey("Web") Then
                    ' A value that is not numeric makes CDbl throw; control then jumps to the
                    ' outer Catch, which returns only the default section.
                    Dim webValue = context.ExtraData("Web")
                    If webValue IsNot Nothing AndAlso Not IsDBNull(webValue) Then
                        Dim webDouble As Double? = FieldConverter.ConvertFHWAFieldToDeepFND(CDbl(webValue), "FootingWidth", "cm")
                        ' Values at or below the GetDouble(8) threshold are ignored and the
                        ' default stays; accepted values are scaled by GetDouble(88) and rounded
                        ' to GetInt(0) decimals.
                        If webDouble.HasValue AndAlso webDouble.Value > BinaryResources.GetDouble(8) Then
                            FootingWidth = Math.Round(webDouble.Value * BinaryResources.GetDouble(88), BinaryResources.GetInt(0))
                            FetchedWidth = (BinaryResources.GetInt(0) And &HFF) <> 0
                            Console.WriteLine($"Found Web dimension: {webValue} -> {FootingWidth}cm")
                        End If
                    End If
                End If

                ' Flangeシートから値を取得
                If context.ExtraData.ContainsKey("Flange") Then
                    Dim flangeValue = context.ExtraData("Flange")
                    If flangeValue IsNot Nothing AndAlso Not IsDBNull(flangeValue) Then
                        ' Converted with the same field category as Web but a different unit
                        ' argument, and the result feeds FootingLength.
                        Dim flangeDouble As Double? = FieldConverter.ConvertFHWAFieldToDeepFND(CDbl(flangeValue), "FootingWidth", "Eflf")
                        If flangeDouble.HasValue AndAlso flangeDouble.Value > BinaryResources.GetDouble(8) Then
                            FootingLength = Math.Round(flangeDouble.Value * BinaryResources.GetDouble(88), BinaryResources.GetInt(0))
                            FetchedLength = (BinaryResources.GetInt(0) And &HFF) <> 0
                            Console.WriteLine($"Found Flange dimension: {flangeValue} -> {FootingLength}cm")
                        End If
                    End If
                End If

            Else
                Console.WriteLine($"No section data available for {context.PileGroup}")
            End If

            ' デフォルト値または不正値の場合の処理
            If FootingWidth < BinaryResources.GetDouble(96) Then
                FootingWidth = BinaryResources.GetDouble(195)
            End If
            If FootingWidth > BinaryResources.GetDouble(324) Then
                FootingWidth = BinaryResources.GetDouble(98)
            End If
            If FootingLength < BinaryResources.GetDouble(96) Then
                FootingLength = BinaryResources.GetDouble(195)
            End If
            If FootingLength > BinaryResources.GetDouble(324) Then
                FootingLength = BinaryResources.GetDouble(98)
            End If

            ' 幅と長さが異なる場合は2つのセクションを作成
            If FetchedLength AndAlso FetchedWidth AndAlso Math.Abs(FootingLength - FootingWidth) > BinaryResources.GetDouble(11) Then
                ' Section names come from the dimension times GetDouble(85), unformatted, while
                ' this log line rounds the same product with F0.
                Console.WriteLine($"Type: Timber Footing {context.PileGroup} - Creating 2 sections: {FootingWidth * BinaryResources.GetDouble(85):F0}xD, {FootingLength * BinaryResources.GetDouble(85):F0}xD")
                ' 2つのセクションを作成
                Dim section1 = CreateSingleTimberSection(context, FootingWidth, $"{FootingWidth * BinaryResources.GetDouble(85)}")
                If section1 IsNot Nothing Then SectionsID.Add(section1)
                Dim section2 = CreateSingleTimberSection(context, FootingLength, $"{FootingLength * BinaryResources.GetDouble(85)}")
                If section2 IsNot Nothing Then SectionsID.Add(section2)

                Console.WriteLine($"Flat Timber Footing: Added {SectionsID.Count} sections for {context.PileGroup}")

            Else
                ' 同じ場合は1つのセクションのみ作成
                Console.WriteLine($"Type: Timber Footing {context.PileGroup} - Creating 1 sections: {FootingWidth * BinaryResources.GetDouble(85):F0}xD")
                Dim section = CreateSingleTimberSection(context, FootingWidth, $"{FootingWidth * BinaryResources.GetDouble(85)}")
                If section IsNot Nothing Then SectionsID.Add(section)
            End If

        Catch ex As Exception
            Console.WriteLine($"Error in CreateTimberSections for {context.PileGroup}: {ex.Message}")
            ' エラー時のデフォルトセクション
            Dim defaultSection = CreateSingleTimberSection(context, BinaryResources.GetDouble(5), "ShallowFoundation")
            If defaultSection IsNot Nothing Then SectionsID.Add(defaultSection)
        End Try

        Return SectionsID
    End Function

    ''' <summary>
    ''' 単一のTimberセクションを作成
    ''' </summary>
    Private Function CreateSingleTimberSection(context As PileRecord, dimension As Double, name As String) As SectionModule.ConcreteSection
        Try
            ' Each section is built on the same fixed resource values for its index, type,
            ' material slots and shear bar; only Height, Name and Area depend on the input.
            Dim newSection As New SectionModule.ConcreteSection(BinaryResources.GetInt(1))
            newSection.Height = dimension
            newSection.Type = BinaryResources.GetInt(21)
            newSection.Name = name
            newSection.ConcMatIndex = BinaryResources.GetInt(1)
            newSection.RStop(BinaryResources.GetInt(1)).Position2 = BinaryResources.GetDouble(8)
            newSection.RSbot(BinaryResources.GetInt(1)).Position2 = BinaryResources.GetDouble(8)
            newSection.ShearSpacingVertical = BinaryResources.GetDouble(8)
            newSection.ShearRebar = CountryLookup.Rebars(BinaryResources.GetInt(1))

            ' 面積計算（厚さは仮定値を使用）
            newSection.Area = (dimension ^ BinaryResources.GetDouble(11)) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(15)

            ' Every section made here points to the same material index, so each call rewrites
            ' that one shared material, and sections made earlier see the values from the latest
            ' context.
            newSection.TimberMatIndex = BinaryResources.GetInt(1)
            ModifyTimberForTimber(newSection.TimberMatIndex, context)
            Console.WriteLine($"Single footing section created: {newSection.Name}W x {dimension:F0}D cm")

            ' Returned only after the material update; ModifyTimberForTimber catches its own
            ' errors, so a material failure does not prevent the section from being returned.
            Return newSection

        Catch ex As Exception
            Console.WriteLine($"Error creating single timber section: {ex.Message}")
            ' Nothing signals failure, and CreateTimberSections skips it instead of adding it.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' 木材の材料特性を変更する
    ''' </summary>
    Private Sub ModifyTimberForTimber(ByVal matIndex As Integer, context As PileRecord)
        'Materials for Timber
        Try
            ' Baseline properties are written first; the fields below can override Fc, E and g,
            ' while Fb and Fv are recomputed at the end anyway.
            CountryLookup.Project3D.StructuralMaterials(matIndex).Name = "Timber"
            CountryLookup.Project3D.StructuralMaterials(matIndex).Fc = BinaryResources.GetDouble(113)
            CountryLookup.Project3D.StructuralMaterials(matIndex).Fb = BinaryResources.GetDouble(316)
            CountryLookup.Project3D.StructuralMaterials(matIndex).Fv = BinaryResources.GetDouble(104)
            CountryLookup.Project3D.StructuralMaterials(matIndex).E = BinaryResources.GetDouble(949)
            ' Ft is written only when the array already exists; otherwise that property is left
            ' unset.
            If CountryLookup.Project3D.StructuralMaterials(matIndex).Ft IsNot Nothing Then
                CountryLookup.Project3D.StructuralMaterials(matIndex).Ft(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(359)
            End If
            CountryLookup.Project3D.StructuralMaterials(matIndex).FcTP = BinaryResources.GetDouble(88)
            CountryLookup.Project3D.StructuralMaterials(matIndex).v = BinaryResources.GetDouble(103)
            CountryLookup.Project3D.StructuralMaterials(matIndex).g = BinaryResources.GetDouble(1602)
            CountryLookup.Project3D.StructuralMaterials(matIndex).eru = BinaryResources.GetDouble(241)

            ' Each override applies only when its key exists and the converted value exceeds the
            ' GetDouble(8) threshold. A non-numeric value throws in CDbl, and the properties
            ' already written here stay in place.
            If context.ExtraData IsNot Nothing Then
                If context.ExtraData.ContainsKey("fc") Then
                    Dim fcResult As Double? = FieldConverter.ConvertFHWAFieldToDeepFND(CDbl(context.ExtraData("fc")), "DeckconcreteFoundation", "fc")
                    If fcResult.HasValue AndAlso fcResult.Value > BinaryResources.GetDouble(8) Then CountryLookup.Project3D.StructuralMaterials(matIndex).Fc = fcResult.Value
                End If

                If context.ExtraData.ContainsKey("e") Then
                    Dim eResult As Double? = FieldConverter.ConvertFHWAFieldToDeepFND(CDbl(context.ExtraData("e")), "DeckconcreteFoundation", "kid")
                    If eResult.HasValue AndAlso eResult.Value > BinaryResources.GetDouble(8) Then CountryLookup.Project3D.StructuralMaterials(matIndex).E = eResult.Value
                End If

                If context.ExtraData.ContainsKey("density") Then
                    Dim gResult As Double? = FieldConverter.ConvertFHWAFieldToDeepFND(CDbl(context.ExtraData("density")), "DeckconcreteFoundation", "rid")
                    If gResult.HasValue AndAlso gResult.Value > BinaryResources.GetDouble(8) Then
                        CountryLookup.Project3D.StructuralMaterials(matIndex).g = gResult.Value
                        Console.WriteLine($"g Density Value Was Changed: {context.ExtraData("density")}, -> {gResult.Value}")
                    End If
                End If
            End If

            ' This must follow the fc override, because Fb and Fv are derived from the final Fc
            ' and replace the baseline values set above.
            CountryLookup.Project3D.StructuralMaterials(matIndex).Fb = CountryLookup.Project3D.StructuralMaterials(matIndex).Fc
            CountryLookup.Project3D.StructuralMaterials(matIndex).Fv = BinaryResources.GetDouble(1) * CountryLookup.Project3D.StructuralMaterials(matIndex).Fb

            ' The divisions only change the displayed units; the stored values are unchanged.
            Console.WriteLine($"Concrete material properties changed, Cylindrical Compressive Strength: {CountryLookup.Project3D.StructuralMaterials(matIndex).Fc / BinaryResources.GetDouble(86)} t / m2, Elastic Modulus: {CountryLookup.Project3D.StructuralMaterials(matIndex).E / BinaryResources.GetDouble(320)} t / m2, Specific Weight: {CountryLookup.Project3D.StructuralMaterials(matIndex).g} t / m3")

        Catch ex As Exception
            ' Errors are logged and swallowed, so the material can be left partly updated and the
            ' caller continues.
            Console.WriteLine($"Error in ModifyConcreteForEvolution: {ex.Message}")
        End Try
    End Sub

#End Region

End Module
