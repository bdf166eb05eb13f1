' Sizes the welds joining a hollow-section strut to its connection plate, using dimensions from
' the strut input and constants fetched from BinaryResources. Cosine factors from the stiffener
' flags adjust the available weld-line lengths. An estimated web and flange width then serves as
' the limit for each later check. Tables of available weld sizes and required lengths are compared
' against that limit in a fixed order. Each failed check switches weld options off through
' Strut.SetUseWelds and may add a decoded warning to Conn.TextWarnings, and later checks read
' flags that earlier ones cleared, so reordering changes the warnings. It ends by writing
' Conn.LweldFlange and Conn.LweldWeb.
Partial Friend Module StiffenerDesignModule
    Partial Public Class StiffenerDesigner

        ''' <summary>
        ''' Determines the required welds between the strut and the connection plate
        ''' </summary>
        ''' <param name="Strut">Strut object</param>
        ''' <param name="Conn">Connection object</param>
        Private Sub DetermineStrutWeldSizesHSS(ByRef Strut As SteelConnection.ConnectionInput, ByRef Conn As SteelConnection.ConnectionResults)

            Dim WeldLengthAvailableW As Double
            Dim WeldLengthAvailableF As Double
            Dim ColWeb As Double
            Dim ColFlange As Double
            ' Each array's upper bound is GetInt(20) minus one, so it has GetInt(20) slots; every
            ' index fetched from GetInt below must stay under that count or the access throws
            ' IndexOutOfRangeException.
            Dim WeldLengthRequired(BinaryResources.GetInt(20) - 1) As Double
            Dim WeldSizeAvailable(BinaryResources.GetInt(20) - 1) As Double
            Dim iIndex As Integer

            ' angle of applied force
            Dim AngleW As Double = Math.Cos(CInt(Strut.HasWebStiffener) * Strut.PlateGap * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            ' CInt of a Boolean gives -1 for True and 0 for False, so with no stiffener the
            ' argument is 0, Cos(0) = 1, and dividing by the factor leaves a length unchanged;
            ' with a stiffener the sign does not matter because cosine is even.
            Dim AngleF As Double = Math.Cos(CInt(Strut.HasFlangeStiffener) * Strut.PlateOffset * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))

            ' available length of all possible weld lines
            Select Case Strut.DefaultWeldIndex
                ' If DefaultWeldIndex matches neither case, both available lengths keep the Double
                ' default of 0, and so do the values later derived from them.
                Case BinaryResources.GetInt(0)
                    WeldLengthAvailableW = (Strut.SecondaryBeam.bf - BinaryResources.GetDouble(92) * Strut.SecondaryBeam.tP) / AngleF
                    WeldLengthAvailableF = (Strut.SecondaryBeam.D - BinaryResources.GetDouble(92) * Strut.SecondaryBeam.tP) / AngleW

                Case BinaryResources.GetInt(3)
                    WeldLengthAvailableW = (Strut.SecondaryBeam.bf - BinaryResources.GetDouble(92) * Strut.SecondaryBeam.tP) / AngleF
                    WeldLengthAvailableF = (Strut.SecondaryBeam.D - BinaryResources.GetDouble(92) * Strut.SecondaryBeam.tP) / AngleW
                    ' This mode caps the geometric lengths by the weld lengths already held on
                    ' Conn, so values stored there beforehand act as upper limits.
                    WeldLengthAvailableW = Math.Min(WeldLengthAvailableW, Conn.LweldWeb)
                    WeldLengthAvailableF = Math.Min(WeldLengthAvailableF, Conn.LweldFlange)
            End Select

            ' If SectionIndex matches neither case, ColWeb and ColFlange stay 0, so any positive
            ' weld value compared against them below exceeds the limit.
            Select Case Strut.SectionIndex
                Case BinaryResources.GetInt(0)
                    ' if a plate has been added estimate beam depth and width
                    If Strut.IsRigid Then
                        ' For a rigid strut the limits come from the plate material dimensions
                        ' divided by GetDouble(11) instead of from the section.
                        ColFlange = Strut.PlateMaterial.W / BinaryResources.GetDouble(11)
                        ColWeb = Strut.PlateMaterial.B / BinaryResources.GetDouble(11)
                    Else
                        ' The flange limit reuses the available flange-line expression plus
                        ' GetDouble(85), while the web limit is built from the main beam's flange
                        ' width rather than the secondary beam's.
                        ColFlange = (Strut.SecondaryBeam.D - BinaryResources.GetDouble(92) * Strut.SecondaryBeam.tP) / AngleW + BinaryResources.GetDouble(85)
                        ColWeb = (Strut.Beam.bf - BinaryResources.GetDouble(43) * Strut.SecondaryBeam.tP) / BinaryResources.GetDouble(11)
                    End If

                Case BinaryResources.GetInt(3)
                    ' if a plate has been added estimate beam depth and width
                    If Strut.IsRigid Then
                        ColFlange = Strut.PlateMaterial.B / BinaryResources.GetDouble(11)
                        ColWeb = Strut.PlateMaterial.W / BinaryResources.GetDouble(11)
                    Else
                        ' Mirror of the other orientation: the web limit is the available web-line
                        ' expression plus GetDouble(85), and the flange limit comes from the main
                        ' beam's flange width.
                        ColWeb = (Strut.SecondaryBeam.bf - BinaryResources.GetDouble(92) * Strut.SecondaryBeam.tP) / AngleF + BinaryResources.GetDouble(85)
                        ColFlange = (Strut.Beam.bf - BinaryResources.GetDouble(43) * Strut.SecondaryBeam.tP) / BinaryResources.GetDouble(11)
                    End If
            End Select

            ' weld sizes
            WeldSizeAvailable(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(8)
            ' The copies that follow give several slots the same size, so one comparison against
            ' ColFlange governs them together.
            WeldSizeAvailable(BinaryResources.GetInt(3)) = WeldLengthAvailableF / BinaryResources.GetDouble(11)
            WeldSizeAvailable(BinaryResources.GetInt(2)) = (Strut.SecondaryBeam.D - Strut.SecondaryBeam.tf) / (BinaryResources.GetDouble(11) * AngleW)
            WeldSizeAvailable(BinaryResources.GetInt(15)) = WeldSizeAvailable(BinaryResources.GetInt(2))
            WeldSizeAvailable(BinaryResources.GetInt(16)) = WeldSizeAvailable(BinaryResources.GetInt(2))
            WeldSizeAvailable(BinaryResources.GetInt(17)) = Strut.SecondaryBeam.D / (BinaryResources.GetDouble(11) * AngleW)
            WeldSizeAvailable(BinaryResources.GetInt(18)) = WeldSizeAvailable(BinaryResources.GetInt(17))
            WeldSizeAvailable(BinaryResources.GetInt(19)) = WeldSizeAvailable(BinaryResources.GetInt(17))

            ' weld lengths
            WeldLengthRequired(BinaryResources.GetInt(0)) = Strut.SecondaryBeam.tw / (BinaryResources.GetDouble(11) * AngleF)      ' to strut flanges
            ' Slot 0 holds web thickness over GetDouble(11) times AngleF, and slots 3 and 2 reuse
            ' it, so the strut-flange and strut-web welds share one required length.
            WeldLengthRequired(BinaryResources.GetInt(3)) = WeldLengthRequired(BinaryResources.GetInt(0))
            WeldLengthRequired(BinaryResources.GetInt(2)) = WeldLengthRequired(BinaryResources.GetInt(0))                      ' to strut webs

            ' Slot 15 comes from WeldLengthAvailableW; with AngleF of 1 it is just that length
            ' divided by GetDouble(11).
            WeldLengthRequired(BinaryResources.GetInt(15)) = WeldLengthAvailableW / (BinaryResources.GetDouble(11) * AngleF)
            WeldLengthRequired(BinaryResources.GetInt(16)) = Strut.SecondaryBeam.bf / (BinaryResources.GetDouble(11) * AngleF)
            WeldLengthRequired(BinaryResources.GetInt(17)) = WeldLengthRequired(BinaryResources.GetInt(16))
            ' This copy is taken before the ColWeb cap below rewrites slot 15, so slot 18 keeps
            ' the uncapped value.
            WeldLengthRequired(BinaryResources.GetInt(18)) = WeldLengthRequired(BinaryResources.GetInt(15))

            WeldLengthRequired(BinaryResources.GetInt(19)) = BinaryResources.GetDouble(8)

            ' When the shared required length exceeds the web limit, the loop clears every flag it
            ' visits from GetInt(0) to GetInt(23) and one warning is added.
            If WeldLengthRequired(BinaryResources.GetInt(0)) > ColWeb Then
                For iIndex = BinaryResources.GetInt(0) To BinaryResources.GetInt(23) Step BinaryResources.GetInt(0)
                    Strut.SetUseWelds(iIndex, False)
                Next
                Conn.TextWarnings.Add(TextDecoder.Decode("", 62140))
            End If

            ' Caps the flange weld length and slot 15 to the web limit; slot 18, which the
            ' comparison used, is left unchanged.
            If WeldLengthRequired(BinaryResources.GetInt(18)) > ColWeb Then
                Conn.LweldFlange = ColWeb * BinaryResources.GetDouble(11)
                WeldLengthRequired(BinaryResources.GetInt(15)) = ColWeb / BinaryResources.GetDouble(11)
            End If

            ' This check and the next each test four flags, warn only if one of them is still
            ' enabled, and then clear all four either way.
            If WeldLengthRequired(BinaryResources.GetInt(17)) > ColWeb Then
                If Strut.UseWelds(BinaryResources.GetInt(3)) = True _
                Or Strut.UseWelds(BinaryResources.GetInt(17)) = True _
                Or Strut.UseWelds(BinaryResources.GetInt(19)) = True _
                Or Strut.UseWelds(BinaryResources.GetInt(23)) = True Then

                    Conn.TextWarnings.Add(TextDecoder.Decode("", 57805))

                End If

                'reset
                Strut.SetUseWelds(BinaryResources.GetInt(3), False)
                Strut.SetUseWelds(BinaryResources.GetInt(17), False)
                Strut.SetUseWelds(BinaryResources.GetInt(19), False)
                Strut.SetUseWelds(BinaryResources.GetInt(23), False)

            End If

            ' Same pattern for the group of flags 2, 16, 20 and 22.
            If WeldLengthRequired(BinaryResources.GetInt(2)) > ColWeb Then
                If Strut.UseWelds(BinaryResources.GetInt(2)) = True _
                Or Strut.UseWelds(BinaryResources.GetInt(16)) = True _
                Or Strut.UseWelds(BinaryResources.GetInt(20)) = True _
                Or Strut.UseWelds(BinaryResources.GetInt(22)) = True Then

                    Conn.TextWarnings.Add(TextDecoder.Decode("", 57675))

                End If
                'reset
                Strut.SetUseWelds(BinaryResources.GetInt(2), False)
                Strut.SetUseWelds(BinaryResources.GetInt(16), False)
                Strut.SetUseWelds(BinaryResources.GetInt(20), False)
                Strut.SetUseWelds(BinaryResources.GetInt(22), False)

            End If

            ' When the slot-2 size exceeds the flange limit, the web weld length is set from
            ' ColFlange, and after the scan below every listed weld group is switched off.
            If WeldSizeAvailable(BinaryResources.GetInt(2)) > ColFlange Then

                Conn.LweldWeb = BinaryResources.GetDouble(11) * ColFlange
                For iIndex = BinaryResources.GetInt(0) To BinaryResources.GetInt(23) Step BinaryResources.GetInt(0)
                    ' Indexes 15 and 22 are advanced once more, per the gusset note, so their
                    ' flags are not what the warning scan tests.
                    If iIndex = BinaryResources.GetInt(15) _
                    Or iIndex = BinaryResources.GetInt(22) Then
                        ' Gusset plate obsolete
                        iIndex = iIndex + BinaryResources.GetInt(0)
                    End If
                    If Strut.UseWelds(iIndex) = True Then
                        Conn.TextWarnings.Add(TextDecoder.Decode("", 63034))
                        ' Moving iIndex to the upper bound ends the scan at the first enabled
                        ' flag, so the warning is added once rather than once per enabled flag.
                        iIndex = BinaryResources.GetInt(23)
                    End If
                Next

                ' These ten clears run whether or not the scan warned.
                Strut.SetUseWelds(BinaryResources.GetInt(0), False)
                Strut.SetUseWelds(BinaryResources.GetInt(3), False)
                Strut.SetUseWelds(BinaryResources.GetInt(2), False)
                Strut.SetUseWelds(BinaryResources.GetInt(16), False)
                Strut.SetUseWelds(BinaryResources.GetInt(17), False)
                Strut.SetUseWelds(BinaryResources.GetInt(18), False)
                Strut.SetUseWelds(BinaryResources.GetInt(19), False)
                Strut.SetUseWelds(BinaryResources.GetInt(20), False)
                Strut.SetUseWelds(BinaryResources.GetInt(22), False)
                Strut.SetUseWelds(BinaryResources.GetInt(23), False)

            ElseIf WeldSizeAvailable(BinaryResources.GetInt(2)) > ColFlange Then

                For iIndex = BinaryResources.GetInt(0) To BinaryResources.GetInt(23) Step BinaryResources.GetInt(0)
                    If iIndex = BinaryResources.GetInt(15) _
                    Or iIndex = BinaryResources.GetInt(22) Then
                        ' Gusset plate obsolete
                        iIndex = iIndex + BinaryResources.GetInt(0)
                    End If
                    If Strut.UseWelds(iIndex) = True Then
                        Conn.TextWarnings.Add(TextDecoder.Decode("", 63034))
                        iIndex = BinaryResources.GetInt(23)
                    End If
                Next

                Strut.SetUseWelds(BinaryResources.GetInt(0), False)
                Strut.SetUseWelds(BinaryResources.GetInt(3), False)
                Strut.SetUseWelds(BinaryResources.GetInt(2), False)
                Strut.SetUseWelds(BinaryResources.GetInt(16), False)
                Strut.SetUseWelds(BinaryResources.GetInt(17), False)
                Strut.SetUseWelds(BinaryResources.GetInt(18), False)
                Strut.SetUseWelds(BinaryResources.GetInt(19), False)
                Strut.SetUseWelds(BinaryResources.GetInt(20), False)
                Strut.SetUseWelds(BinaryResources.GetInt(22), False)
                Strut.SetUseWelds(BinaryResources.GetInt(23), False)

            Else
                ' Reached only when the slot-2 size fits; flags cleared by the checks above are
                ' already False here, so they cannot trigger this warning.
                If WeldSizeAvailable(BinaryResources.GetInt(17)) > ColFlange _
                Or WeldSizeAvailable(BinaryResources.GetInt(16)) > ColFlange Then
                    ' Flag 17 is tested by converting it to Integer (True gives -1, False 0) and
                    ' comparing with GetInt(0), unlike its neighbours, which are compared with
                    ' True.
                    If Strut.UseWelds(BinaryResources.GetInt(3)) = True _
                    Or CInt(Strut.UseWelds(BinaryResources.GetInt(17))) = BinaryResources.GetInt(0) _
                    Or Strut.UseWelds(BinaryResources.GetInt(19)) = True _
                    Or Strut.UseWelds(BinaryResources.GetInt(23)) = True Then
                        Conn.TextWarnings.Add(TextDecoder.Decode("", 60866))
                    End If

                    'reset
                    Strut.SetUseWelds(BinaryResources.GetInt(3), False)
                    Strut.SetUseWelds(BinaryResources.GetInt(16), False)
                    Strut.SetUseWelds(BinaryResources.GetInt(20), False)
                    Strut.SetUseWelds(BinaryResources.GetInt(22), False)

                End If

                If WeldSizeAvailable(BinaryResources.GetInt(18)) > ColFlange Then
                    ' Here the warning fires when flag 18 or flag 0 is already off, the opposite
                    ' sense to the other checks, and both are then cleared.
                    If Strut.UseWelds(BinaryResources.GetInt(18)) = False _
                    Or Strut.UseWelds(BinaryResources.GetInt(0)) = False Then
                        Conn.TextWarnings.Add(TextDecoder.Decode("", 57705))
                    End If

                    'reset
                    Strut.SetUseWelds(BinaryResources.GetInt(0), False)
                    Strut.SetUseWelds(BinaryResources.GetInt(18), False)

                End If
            End If

            ' Slot 18 was copied from slot 15 before any cap, so when the slots are distinct the
            ' multiply by GetDouble(11) cancels the earlier divide and LweldFlange becomes
            ' WeldLengthAvailableW / AngleF.
            Conn.LweldFlange = WeldLengthRequired(BinaryResources.GetInt(18)) * BinaryResources.GetDouble(11)

            ' Slot 3 was set to WeldLengthAvailableF over GetDouble(11), so the multiply restores
            ' WeldLengthAvailableF; with no DefaultWeldIndex match, both final lengths come out 0.
            Conn.LweldWeb = WeldSizeAvailable(BinaryResources.GetInt(3)) * BinaryResources.GetDouble(11)

        End Sub

    End Class
End Module
