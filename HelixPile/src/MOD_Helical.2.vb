' Reads a support's stress-check ratio and turns it into a display color, builds a default helical
' pile for a design section, and fills an anchor array with a fixed catalog. SupportStressColor
' picks one of nine stored ratios by check family and result scope, then hands it to
' ModMain.interpolatedColor. ImportRamJack_HelicalAnchors appends four anchors. It runs a second
' pass over only the new entries to set derived capacities and shared defaults. It converts them
' out of unit system 1 if needed. SetOnlyRamjack empties the array first, so afterwards it holds
' exactly those four entries.
Imports CBIOS4NET

Imports DeepExLinkCsharp

Partial Module MOD_Helical
    ''' <summary>
    ''' Type picks the family (0 general, 1 STR, 2 GEO) and StressResultB the scope (0 the value at
    ''' stage MyN, 1 the support's maximum, 2 the global maximum). Other values leave StressCheck at
    ''' 0, which is still colored. Any exception is swallowed, and the function then returns the
    ''' default Color structure.
    ''' </summary>
    Public Function SupportStressColor(ByRef MySP As ModMain.Support, ByRef MyN As Integer, ByRef Type As Integer, ByRef StressResultB As Integer) As Drawing.Color
        Dim StressCheck As Double
        Try
            Select Case Type
                Case 0
                    Select Case StressResultB
                        Case 0
                            StressCheck = MySP.StressCheck(MyN)
                        Case 1
                            StressCheck = MySP.StressCheckMax
                        Case 2
                            StressCheck = MySP.StressCheckMaxGlobal
                    End Select
                Case 1
                    Select Case StressResultB
                        Case 0
                            StressCheck = MySP.StressCheckSTR(MyN)
                        Case 1
                            StressCheck = MySP.StressCheckMaxSTR
                        Case 2
                            StressCheck = MySP.StressCheckMaxSTRGlobal
                    End Select
                Case 2
                    Select Case StressResultB
                        Case 0
                            StressCheck = MySP.StressCheckGEO(MyN)
                        Case 1
                            StressCheck = MySP.StressCheckMaxGEO
                        Case 2
                            StressCheck = MySP.StressCheckMaxGEOGlobal
                    End Select
            End Select
            SupportStressColor = ModMain.interpolatedColor(StressCheck)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' S is replaced, not edited. For example, Left 0 and Right 40 give X = 20. DS must have at
    ''' least one stage whose left surface has at least one point, since Z is taken from its first
    ''' point.
    ''' </summary>
    Public Sub CreateDefaultHelicalPile(ByRef S As Helical_Pile, ByRef DS As SummaryTableBuilder.DesignSection)
        S = New Helical_Pile()
        S.X = (DS.ProjectInfo.Right + DS.ProjectInfo.Left) / 2
        S.Z = DS.Stages(0).LeftSurface(0).Y
        S.Type = 0
        S.Index = 0
        S.Angle = 90
        S.kUnbraced = 1
        ' Unit system 1 gets free and fixed lengths of 15 and 10, and any other system gets 3 and
        ' 5. The single Lsection therefore spans 25 or 8.
        If DS.ProjectInfo.UnitSystem = 1 Then
            S.Lfree = 15
            S.Lfix = 10
        Else
            S.Lfix = 5
            S.Lfree = 3
        End If
        S.Li.Add(New Lsection(S.Lfree + S.Lfix, 0))
        ' Passes the stage count minus one as the upper bound, so there is one slot per stage.
        ' Every slot is then marked active.
        S.Redim_Support_Nstages((DS.Stages.Count - 1))
        For i = 0 To S.IsActive.GetUpperBound(0)
            S.IsActive(i) = True
        Next
    End Sub

    ''' <summary>
    ''' Appends after the current last element, or starts at index 0 when H is Nothing. IniB records
    ''' the first new index, so the later loops touch only the entries added here. Values are
    ''' entered in unit system 1.
    ''' </summary>
    Sub ImportRamJack_HelicalAnchors(ByRef H() As Helical_Anchor, ByVal MyU As Integer)
        Dim B As Integer
        Dim IniB As Integer
        If H Is Nothing Then
            B = -1
        Else
            B = H.GetUpperBound(0)
        End If
        B = B + 1
        IniB = B
        ReDim Preserve H(B)
        H(B) = New Helical_Anchor
        H(B).Name = "Shaft 2-3/8 x 12 inch helix"
        H(B).MAN = "RAM JACK"
        H(B).WEB = "www.ramjack.com"
        H(B).TEL = "Not specified"
        H(B).Dp = 2.375
        H(B).Tp = 0.19
        H(B).A = 1.304
        H(B).Fy = 60
        H(B).Fu = 80
        H(B).I = 0.784
        H(B).Sxx = 0.66
        H(B).Zxx = 0.909
        H(B).r = 0.755
        H(B).J = 1.568
        H(B).Ty = 4.13
        H(B).Tplastic = 4.47
        H(B).Qshaft = 43.5
        ReDim H(B).MyPlates(0)
        H(B).MyPlates(0) = New Helical_Plate
        H(B).UseDifferentPlates = False

        H(B).MyPlates(0).Dh = 12
        H(B).MyPlates(0).Th = 0.375
        H(B).MyPlates(0).AhelixEffective = 0.755
        H(B).MyPlates(0).Qs = 87
        H(B).MyPlates(0).QsAll = 43.5
        ' Spacing is 3 * Dh / 12, so a 12 helix gives 3.
        H(B).MyPlates(0).S = 3 * H(B).MyPlates(0).Dh / 12

        H(B).kT = 10
        H(B).TorqueRating = 4
        'Shaft 2-7/8 x 12 inch helix------------------------------
        B = B + 1
        ReDim Preserve H(B)
        H(B) = New Helical_Anchor
        H(B).Name = "Shaft 2-7/8 x 12 inch helix"
        H(B).MAN = "RAM JACK"
        H(B).WEB = "www.ramjack.com"
        H(B).TEL = "Not specified"
        H(B).Dp = 2.875
        H(B).Tp = 0.217
        H(B).A = 1.812
        H(B).Fy = 60
        H(B).Fu = 80
        H(B).I = 1.611
        H(B).Sxx = 1.121
        H(B).Zxx = 1.536
        H(B).r = 0.923
        H(B).J = 3.222
        H(B).Ty = 7.8
        H(B).Tplastic = 8.5
        H(B).Qshaft = 43.5
        ReDim H(B).MyPlates(0)
        H(B).MyPlates(0) = New Helical_Plate

        H(B).UseDifferentPlates = False
        H(B).MyPlates(0).Dh = 12
        H(B).MyPlates(0).Th = 0.5
        H(B).MyPlates(0).AhelixEffective = 0.74
        H(B).MyPlates(0).Qs = 128
        H(B).MyPlates(0).QsAll = 64
        H(B).MyPlates(0).S = 3 * H(B).MyPlates(0).Dh / 12
        H(B).kT = 9
        H(B).TorqueRating = 4
        'Shaft 3-1/2 x 12 inch helix------------------------------
        B = B + 1
        ReDim Preserve H(B)
        H(B) = New Helical_Anchor
        H(B).Name = "Shaft 3-1/2 x 12 inch helix"
        H(B).MAN = "RAM JACK"
        H(B).WEB = "www.ramjack.com"
        H(B).TEL = "Not specified"
        H(B).Dp = 3.5
        H(B).Tp = 0.254
        H(B).A = 2.59
        H(B).Fy = 60
        H(B).Fu = 80
        H(B).I = 3.432
        H(B).Sxx = 1.961
        H(B).Zxx = 2.682
        H(B).r = 1.151
        H(B).J = 6.865
        H(B).Ty = 12.1
        H(B).Tplastic = 13
        H(B).Qshaft = 43.5
        ReDim H(B).MyPlates(0)
        H(B).MyPlates(0) = New Helical_Plate

        H(B).UseDifferentPlates = False
        H(B).MyPlates(0).Dh = 12
        H(B).MyPlates(0).Th = 0.5
        H(B).MyPlates(0).AhelixEffective = 0.719
        H(B).MyPlates(0).Qs = 161
        H(B).MyPlates(0).QsAll = 80.5
        H(B).MyPlates(0).S = 3 * H(B).MyPlates(0).Dh / 12
        H(B).kT = 8
        H(B).TorqueRating = 12
        'Shaft 4-1/2 x 12 inch helix------------------------------
        B = B + 1
        ReDim Preserve H(B)
        H(B) = New Helical_Anchor
        H(B).Name = "Shaft 4-1/2 x 12 inch helix"
        H(B).MAN = "RAM JACK"
        H(B).WEB = "www.ramjack.com"
        H(B).TEL = "Not specified"
        H(B).Dp = 4.5
        H(B).Tp = 0.438
        H(B).A = 5.589
        H(B).Fy = 60
        H(B).Fu = 80
        H(B).I = 11.66
        H(B).Sxx = 5.183
        H(B).Zxx = 7.255
        H(B).r = 1.445
        H(B).J = 23.32
        H(B).Ty = 23
        H(B).Tplastic = 25.2
        ReDim H(B).MyPlates(0)
        H(B).MyPlates(0) = New Helical_Plate

        H(B).UseDifferentPlates = False
        H(B).Qshaft = 43.5
        H(B).MyPlates(0).Dh = 12
        H(B).MyPlates(0).Th = 0.5
        H(B).MyPlates(0).AhelixEffective = 0.675
        H(B).MyPlates(0).Qs = 189
        H(B).MyPlates(0).QsAll = 94.5
        H(B).MyPlates(0).S = 3 * H(B).MyPlates(0).Dh / 12
        H(B).kT = 8
        H(B).TorqueRating = 21
        ' Runs after all four entries exist and overrides the Qshaft of 43.5 set above. For the
        ' first entry, Qshaft = 1.304 * 60 = 78.24 and QuT = 1.304 * 80 = 104.32. It also sets one
        ' helix, pitch 3, offset 0.5 and E 29000 for each new entry.
        For I = IniB To B
            H(I).QuT = H(I).A * H(I).Fu
            H(I).Qshaft = H(I).A * H(I).Fy
            H(I).Nhelix = 1
            H(I).MyPlates(0).Pitch = 3
            H(I).InitialOffset = 0.5
            H(I).E = 29000.0#
        Next
        ' MyU works as a 1-based index into UnitConvert, converting from the first system to the
        ' chosen one. Only the appended entries are converted, so existing entries keep their
        ' units.
        If MyU <> 1 Then
            Dim MyUnitConv As UnitConversions.UnitConversion
            MyUnitConv = ModMain.DetermineUnitConvertor(UnitConvert(0), UnitConvert(MyU - 1))
            For I = IniB To B
                H(I).ModifyUnits(MyUnitConv, True)

            Next
        End If
    End Sub
    
    ''' <summary>
    ''' The unit system comes from the project's general info. Setting H to Nothing makes the import
    ''' start at index 0, which drops any previous anchors.
    ''' </summary>
    Public Sub SetOnlyRamjack(ByRef H() As Helical_Anchor)
        Dim MyU As Integer
        MyU = MOD_3D_Project.GeneralInfo.UnitSystem
        H = Nothing
        ImportRamJack_HelicalAnchors(H, MyU)
    End Sub

   
End Module
