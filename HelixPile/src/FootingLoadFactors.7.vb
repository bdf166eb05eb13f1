' Chooses the factor applied to a building's footing load for one soil-code case and appends a
' trace of each decision to Text. The static and favourable factors come from the code set when
' either code option is on. A load combination assigned to the section can then set the result
' directly. Otherwise the building's X0 is compared with the wall's X coordinate, and a slope
' safety factor may finally divide the value. Text and the return value are the outputs.
Imports System.Math

Partial Module FootingLoadFactors

    ''' <summary>
    ''' Of the ByRef parameters only Text is changed here; si must index B_L.Cases when a code
    ''' option is on.
    ''' </summary>
    Public Function LoadFactor_Building(ByRef Kind As Integer, ByRef BuildingItem As BuildingModel.Building, ByRef bi As Integer, ByRef Section As SummaryTableBuilder.DesignSection, ByRef Options As StageListHelpers.StageSettings, ByRef B_L As SoilCodeDefaults.SoilCodeSet, ByRef si As Integer, ByRef Text As String, ByRef Line_No As Integer, ByRef Slope_Use As Boolean, ByRef Safety_FS As Double, ByRef Wall As WallAnalysis.WallSolver) As Double

        'Define: Temel Yükü Faktörleri
        Dim LoadFactor_Statik As Double = BinaryResources.GetDouble(9)
        ' Stays -1 unless the section uses a combination with a non-negative index.
        Dim LoadFactorIndex As Integer = -1
        Dim LoadFactor_USER As Double = BinaryResources.GetDouble(9)
        Dim LoadFactor_Used As Double = BinaryResources.GetDouble(9)
        Dim LoadFactor_Statik_USER As Double
        Dim i As Integer = Min(Kind, BuildingItem.IsActive.GetUpperBound(0))
        Dim Def1 As String

        Def1 &= vbCrLf
        Def1 &= "LoadFactor_Building Kind:" & Kind & " bi:" & bi & " b.Name: " & BuildingItem.Name & vbCrLf

        Dim Def111 As String = ""
        ' Both code branches read the same pair; with neither option set, LoadFactor_USER keeps
        ' the resource value read at index 9, the same as the static default.
        If Options.SoilCode_Use Then
            LoadFactor_Statik = B_L.Cases(si).F_LP 'Statik durum için temel yüküne güvenlik katsayısı
            LoadFactor_USER = B_L.Cases(si).F_LPfavor
        ElseIf Options.UseMultipleCodes Then
            LoadFactor_Statik = B_L.Cases(si).F_LP 'Statik durum için temel yüküne güvenlik katsayısı
            LoadFactor_USER = B_L.Cases(si).F_LPfavor
        Else
            LoadFactor_Statik = BinaryResources.GetDouble(9) 'Statik durum için temel yüküne güvenlik katsayısı
        End If

        ' Baseline result, kept if no later branch replaces it.
        LoadFactor_Used = LoadFactor_Statik

        ' A negative combination index skips combination handling entirely.
        If Section.UseLoadCombination And Section.LoadCombinationIndex >= 0 Then
            Try
                Dim nj As Integer = LoadCombinations.GetUpperBound(0)
                LoadFactorIndex = Section.LoadCombinationIndex

                ' An index beyond the array's upper bound is logged and then handled as if no
                ' combination were set, going to the free-surface comparison.
                If LoadFactorIndex > nj Then
                    Def1 += vbCrLf & vbTab & "Statik Yük Durumu Tanımlanan " & Section.LoadCombinationIndex & ". Yük Durumu İle Çalaşmamaktadır... Temel Güvenlik Değerleri Statik Yüklemeden Geliyor : " & nj & vbCrLf
                    Def1 &= vbCrLf & vbTab & "Standart Statik Temel Tasarım Yükü Üzerinden İşlem Yapılmıştır..."
                    GoTo jmp_a
                End If

                ' Cases -1, 0 and 1 settle the factor and jump past the free-surface comparison.
                ' Case 2 only logs, and it and any other value fall through to that comparison.
                ' Example: Factor 1 sets LoadFactor_USER, and the slope division below still
                ' applies.
                Select Case LoadCombinations(LoadFactorIndex).BuildingFactors(bi).Factor

                    Case -1
                        ' The resource value at index 8 is used for combinations the footings do
                        ' not use.
                        LoadFactor_Used = BinaryResources.GetDouble(8)
                        Def1 &= vbCrLf & vbTab & "Kombinasyon (" & LoadFactorIndex & ") Temeller Tarafından Kullanılmaz..."
                        GoTo jmp_b
                    Case 0
                        LoadFactor_Used = LoadFactor_Statik
                        Def1 &= vbCrLf & vbTab & "Statik Değer Girilmiş Kombinasyon (" & LoadFactorIndex & ") İçin Cari Temel Tasıma Kapasitesi Değeri : " & LoadFactor_Used & vbCrLf
                        GoTo jmp_b
                    Case 1
                        LoadFactor_Used = LoadFactor_USER
                        Def1 &= vbCrLf & vbTab & "User Girişi Yapılmış Kombinasyon (" & LoadFactorIndex & ") İçin Cari Temel Tasıma Kapasitesi Değeri : " & LoadFactor_Used & vbCrLf
                        GoTo jmp_b
                    Case 2
                        Def1 &= vbCrLf & vbTab & "Time History Yüklemesi Yapılmış Kombinasyon (" & LoadFactorIndex & ")... "
                End Select

            Catch ex As Exception
                ' Any exception in the block, such as bi outside BuildingFactors, is logged here,
                ' and control falls through to the free-surface comparison.
                Def1 &= vbCrLf & vbTab & "Statik Yük Durumu Tanımlanan " & Section.LoadCombinationIndex & ". Yük Durumu Uygulamaya Tanımlanmamış... Temel Güvenlik Değerleri Statik Yüklemeden Geliyor... " & vbNewLine
                Def1 &= vbCrLf & vbTab & "Standart Statik Temel Tasarım Yükü Üzerinden İşlem Yapılmıştır..."
            End Try

        End If
jmp_a:
        Dim h0 As Double = Wall.XCoordinate()

        ' The sign of Line_No reverses the mapping. With Line_No 0, X0 at or below h0 picks the
        ' static factor. With Line_No 1, the same position picks the user factor.
        If Line_No <= 0 Then
            If BuildingItem.X0 <= h0 Then
                LoadFactor_Used = LoadFactor_Statik
                Def1 &= vbCrLf & vbTab & "Serbest Yüzey Temel Oturma Derinliğinin Üzerindedir... Statik Temel Taşıma Değeri Kullanılacaktır... " & Def111 & " : " & LoadFactor_Used & vbCrLf
            Else
                LoadFactor_Used = LoadFactor_USER
                Def1 &= vbCrLf & vbTab & "Serbest Yüzey Temel Oturma Derinliğinin Altındadır... Statik USER Temel Taşıma Değeri Kullanılacaktır..." & Def111 & " : " & LoadFactor_Used & vbCrLf
            End If
        Else

            If BuildingItem.X0 <= h0 Then
                LoadFactor_Used = LoadFactor_USER
                Def1 &= vbCrLf & vbTab & "Temel Oturma Derinliği Serbest su yüzeyinin Üzerindedir... Statik USER Temel Taşıma Değeri Kullanılacaktır... " & Def111 & " : " & LoadFactor_Used & vbCrLf
            Else
                LoadFactor_Used = LoadFactor_Statik
                Def1 &= vbCrLf & vbTab & "Temel Oturma Seviyesi Serbest Su Yüzeyinin Altındadır... Statik Temel Taşıma Kapasitesi Kullanılacaktır..." & Def111 & " : " & LoadFactor_Used & vbCrLf
            End If

        End If
jmp_b:
        ' Reached on every path, including combination results. Example: 1.5 with Safety_FS 1.2
        ' returns 1.25. A Safety_FS of 0 yields an infinite or NaN Double, not an exception.
        If Slope_Use Then
            LoadFactor_Statik_USER = LoadFactor_Used
            LoadFactor_Used /= Safety_FS
            Def1 &= vbCrLf & vbTab & "Statik Yük Durumu Tanımlanan Güvenlik Değeri : " & Math.Round(LoadFactor_Statik_USER, 3) & " , Yamaç Yönü ve Hakimiyeti Nedeniyle Temel Tasarım Faktörü : " & Math.Round(Safety_FS, 3) & " Bölündükten Sonra için LoadFactor_Used : " & Math.Round(LoadFactor_Used, 3) & vbCrLf
        End If

        Def1 &= vbCrLf & vbTab & "bi:" & bi & vbCrLf & vbCrLf

        ' Appended, so the caller's earlier text is kept.
        Text &= Def1

        Return LoadFactor_Used
    End Function

End Module
