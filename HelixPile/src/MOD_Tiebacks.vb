' Collects which tieback piles the design sections use, and fills the shared Tiebacks array with
' three default tiebacks. UsedTiebacksInAllDesignSections calls UsedTiebacks for each section, and
' that call appends pile indices to an array the caller owns; the combined list is then cleaned
' up. SetDefaultTiebacks reads ModMain's material tables and design section 0 of Project3D, so
' those must be filled first.
Imports System.Drawing.Drawing2D
Module MOD_Tiebacks
    Public Tiebacks() As Tieback


    ''' <summary>
    ''' Returns True when any section added an index. Iused keeps whatever entries it already held
    ''' on entry.
    ''' </summary>
    Public Function UsedTiebacksInAllDesignSections(ByRef DS() As SummaryTableBuilder.DesignSection, ByRef Iused() As Integer) As Boolean

        Dim i, j As Integer
        Dim uTieback As Boolean

        '**************************************************************************************


        j = DS.GetUpperBound(0)

        For i = 0 To j

            If UsedTiebacks(DS(i), Iused) Then

                uTieback = True

            End If

        Next i
        ' Cleanup runs only when something was appended; otherwise Iused comes back as passed.
        If uTieback = True Then

            Array_removeDuplicates(Iused)

            i = Iused.GetUpperBound(0)

            ' Walks backward so each removal cannot shift entries not yet visited. For example,
            ' {3,-1,5} becomes {3,5}.
            Do Until i < 0

                If Iused(i) = -1 Then Array_RemoveItem(Iused, i)

                i = i - 1

            Loop

        End If

        Return uTieback

    End Function
    Public Function UsedTiebacks(ByRef DS As SummaryTableBuilder.DesignSection, ByRef Iused() As Integer) As Boolean

        Dim i, j As Integer
        Dim T As Boolean

        '**************************************************************************************
        If Iused Is Nothing Then j = -1 Else j = Iused.GetUpperBound(0)
        If DS.Anchors3 IsNot Nothing Then

            For i = 0 To DS.Anchors3.Count - 1

                If DS.Anchors3(i).MyPile.Type = 0 Then

                    j = j + 1
                    ReDim Preserve Iused(j)
                    Iused(j) = DS.Anchors3(i).MyPile.Index
                    T = True

                End If

            Next i
        End If

        Return T

    End Function
    Public Sub SetDefaultTiebacks(ByRef MyI As ProjectInfoHelper.ProjectInfo2)

        ' Sizes the array to exactly three slots, and each slot is replaced below.
        ReDim Preserve Tiebacks(2)

        For i = 0 To 2

            Tiebacks(i) = New Tieback(MyI, CountryLookup.Project3D)
            With Tiebacks(i)
                .StrandColor = Color.Black
                .Name = "Tieback " & i
                .FixColor = Color.LightGray
                .Dfix = 4.0#
                If MyI.UnitSystem > 1 Then .Dfix = Math.Round(15.0# / UnitConvert(MyI.UnitSystem - 1).Dx, 3)
                .Afix = Math.Round(Math.PI * .Dfix ^ 2 / 4.0#, 3)
                .Dstrand = 0.6
                ' Unit systems above 1 convert through UnitConvert entry UnitSystem-1 and round to
                ' 3 decimals.
                If MyI.UnitSystem > 1 Then .Dstrand = Math.Round(1.37 / UnitConvert(MyI.UnitSystem - 1).Dx, 3)
                .Astrand = Math.Round(Math.PI * .Dstrand ^ 2 / 4.0#, 3)
                .Nstrands = 4 + i
                ' For example, a strand diameter of 0.6 gives Astrand 0.283, and 4 strands give
                ' 1.132, rounded to 1.13.
                .Afree = Math.Round(.Astrand * .Nstrands, 2)
                ' Material defaults use the last entry of each ModMain table, the same entries the
                ' index fields below point to.
                .Efree = ModMain.RebarSteel(ModMain.RebarSteel.GetUpperBound(0)).E
                .GeoSafetyFactor = 1.5
                .FmaxGEO = 0.0#
                .FallGEO = 0.0#
                .Efix = ModMain.Concrete(ModMain.Concrete.GetUpperBound(0)).E
                .YieldStrength = ModMain.RebarSteel(ModMain.RebarSteel.GetUpperBound(0)).Ft(0)
                .ConcreteStrength = ModMain.Concrete(ModMain.Concrete.GetUpperBound(0)).Fc
                .AllSTR = SteelCodes.CodeRecords(MOD_3D_Project.Project3D.DesignSections(0).MySupportSteelCodeALL).Yield
                ' Fmax uses the ULT steel code's yield, and Fall uses the ALL code's yield held in
                ' AllSTR.
                .Fmax = Math.Round(.TiebackFmax(MyI, SteelCodes.CodeRecords(MOD_3D_Project.Project3D.DesignSections(0).MySupportSteelCodeULT).Yield), 2)
                .Fall = Math.Round(.TiebackFmax(MyI, .AllSTR), 2)

                .Pressure = 10.0#
                .IsPressured = False
                .Adhesion_Mode = 0
                .UseDFR_mult = False
                .Cmult = 2.0#
                .DFRmult = 3.0#
                .Clim1 = 1.0#
                .Clim2 = 2.0#
                .AdhesionAtLimit1 = 0.8
                .AdhesionAtLimit2 = 0.5
                .ConcMatIndex = ModMain.Concrete.GetUpperBound(0)
                .RebarMatIndex = ModMain.RebarSteel.GetUpperBound(0)

                .UseWire = True

            End With


        Next i

    End Sub

End Module
