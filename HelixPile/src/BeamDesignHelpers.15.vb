Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Numerics
Imports Clipper2Lib
Imports DevExpress.Utils

Partial Module BeamDesignHelpers

    Partial Public Class WalerSupport
        ''' <summary>
        ''' Resizes a support for its critical stage. Type 0 sections send a steel beam through
        ''' Optimize_Steel_Beam. Type 1 sections optimize a concrete section through a
        ''' ShearCalculator and report the outcome in message boxes. Any other type falls through
        ''' without changes.
        ''' </summary>
        Public Sub OptimizeSupport(ByRef SOE As SoilReinforcement.Support, ByRef n As Integer, ByRef BF_c As WaleSectionModule.WaleSection, ByRef MatCode As SummaryTableBuilder.DesignSection,
                          ByRef ShowMsgMode As Boolean, ByRef ConcCodeIndex As Integer,
                          ByRef STR_deflect_opt As SteelCodes.SteelCode, ByRef SteelItems As CountryLookup.ProjectModel)

            Dim ResMsg As String
            Dim ErrorBool As Boolean
            Dim FS As Double
            Dim Fext As BeamLoadFunctions.BeamLoad
            Dim CheckData As SteelBeamXml.BeamCheckData
            Dim DesignMsg As String
            Dim i As Integer
            Dim StageCheck As Integer

            ' This call also sets FS by reference, and it must come first because the load and the
            ' factored items below use StageCheck and FS.
            StageCheck = ReturnCriticalStage(SOE, FS)

            'CHECK SUPPORT (BUT 1ST CHECK PROPER VALUE FOR Fext to create checksheet)
            Fext.MomentX = SOE.MomentsPrimary(StageCheck)
            Fext.AxialForce = SOE.Anchors(StageCheck)

            Select Case BF_c.Type
                Case 0
                    'STEEL SUPPORT
                    Dim BM As SteelBeamXml.SteelBeamSection = BF_c.BM
                    With CheckData
                        ' Each length comes from the entry at SOE.Index, with a resource value as
                        ' its lower bound.
                        .Lb = Math.Max(Entries(SOE.Index).Length, BinaryResources.GetDouble(17))
                        .Ly = Math.Max(Entries(SOE.Index).VerticalLength, BinaryResources.GetDouble(17))
                        .Lx = Math.Max(Entries(SOE.Index).Length, BinaryResources.GetDouble(17))
                        .Kx = BinaryResources.GetDouble(9)
                        .Ky = BinaryResources.GetDouble(9)
                        .Ltotal = Math.Max(Entries(SOE.Index).Length, BinaryResources.GetDouble(17))
                        .Eccentricity = BinaryResources.GetDouble(9)
                        .IsSwayFrame = True
                        .AppliedLoad = BinaryResources.GetDouble(198)
                        .GoverningClause = CStr(MatCode.SteelCodeIndex)
                        .CheckCode = BF_c.SteelMatIndex
                    End With
                    With Fext
                        ' With more than one beam in use, moment and axial force are scaled by the
                        ' resource value divided by the beam count, giving each beam's share.
                        If BF_c.UseMultipleBeams = True And BF_c.nBeams > 1 Then
                            .MomentX = .MomentX * (BinaryResources.GetDouble(9) / BF_c.nBeams)
                            .AxialForce = .AxialForce * (BinaryResources.GetDouble(9) / BF_c.nBeams)
                        End If
                    End With

                    ' Only beams of Type 0 are optimized. For those, the axial force is factored
                    ' by FS after the per-beam scaling.
                    If BM.Type = 0 Then
                        ResMsg = "(zmax = " & Math.Round(SOE.Elevation, BinaryResources.GetInt(2)) & MatCode.ProjectInfo.Panel
                        Fext.AxialForce *= FS

                        With MatCode.AnalysisSettings
                            If SteelBeamXml.Optimize_Steel_Beam(BM, Fext, CheckData, DesignMsg, STR_deflect_opt,
                                                                .STR_KeepSame, .STR_KeepSame,
                                                                .STR_Dplus, .STR_Dminus,
                                                                MatCode.ProjectInfo.UnitSystem,
                                                                MatCode.ProjectInfo,
                                                                MatCode.SizeStandard,
                                                                BF_c.SteelMatIndex,
                                                                BinaryResources.GetDouble(9),
                                                                0,
                                                                ResMsg, SteelItems.Steel,
                                                                Nothing, BinaryResources.GetDouble(3), False) Then
                                ' The resized beam and its name are written back only when the
                                ' optimizer reports success. Because BF_c is ByRef, the caller
                                ' sees the new section.
                                BF_c.BM = BM
                                BF_c.Name = BM.DES
                            End If
                        End With
                    End If
                Case 1
                    Try
                        Dim CLS As New ShearDesign.ShearCalculator
                        CLS.PassConcreteCodeSettings(SlabDesign.MaterialCodes(MatCode.ConcCodeIndex), MatCode.ConcCodeIndex)

                        'define Verification Items
                        Dim N_item As Integer = BinaryResources.GetInt(16) - 1
                        ' Resource values set both the array size and three of the slots filled
                        ' below; any slot left unfilled stays a zero load. Items 0 and 1 are
                        ' unfactored. The other filled slots apply FS to the moment, the axial
                        ' force, or both.
                        Dim Ult_items(N_item) As BeamLoadFunctions.BeamLoad
                        Dim ULT_fs(N_item) As Double
                        For i = 0 To ULT_fs.GetUpperBound(0)
                            ' Every item gets the same resource value as its factor.
                            ULT_fs(i) = BinaryResources.GetDouble(9)
                        Next
                        Ult_items(0).MomentX = SOE.LeftMoments(StageCheck)
                        Ult_items(0).AxialForce = SOE.Anchors(StageCheck)
                        Ult_items(1).MomentX = SOE.MomentsPrimary(StageCheck)
                        Ult_items(1).AxialForce = SOE.Anchors(StageCheck)
                        Ult_items(BinaryResources.GetInt(3)).MomentX = SOE.LeftMoments(StageCheck) * FS
                        Ult_items(BinaryResources.GetInt(3)).AxialForce = SOE.Anchors(StageCheck)
                        Ult_items(BinaryResources.GetInt(2)).MomentX = SOE.MomentsPrimary(StageCheck)
                        Ult_items(BinaryResources.GetInt(2)).AxialForce = SOE.Anchors(StageCheck) * FS
                        Ult_items(BinaryResources.GetInt(15)).MomentX = SOE.MomentsPrimary(StageCheck) * FS
                        Ult_items(BinaryResources.GetInt(15)).AxialForce = SOE.Anchors(StageCheck) * FS

                        With BF_c.SL
                            .N_stirrup_legs = BinaryResources.GetDouble(11)
                            ' The stirrup leg count is at least the whole number of shear spacings
                            ' that fit across the flange width.
                            .N_stirrup_legs = Math.Max(.N_stirrup_legs, Int(.FlangeWidth / .ShearSpacingVertical))
                        End With

                        ' ErrorBool is the negation of the optimizer's result, so False means the
                        ' section passed. That is why the False branch reports success.
                        ErrorBool = Not CLS.OptimizeConcreteSection(BF_c.SL, False,
                                                     SlabDesign.MaterialCodes(MatCode.ConcCodeIndex), MatCode.ConcCodeIndex, False,
                                                     MatCode.ProjectInfo, Length, False,
                                                     ULT_fs, Ult_items,
                                                     MatCode.AnalysisSettings.SLB_MinBar.Diameter, MatCode.AnalysisSettings.SLB_MaxBar.Diameter,
                                                     SteelItems.RebarSteel, SteelItems.Concrete,
                                                     ResMsg, MatCode.SizeStandard, True, True, BF_c.SL.N_stirrup_legs,
                                                     -1, BinaryResources.GetDouble(3), False)
                        If ErrorBool = False Then
                            ResMsg = "BoundaryMember " & n & vbCrLf
                            ResMsg = ResMsg & "Please check perimeter member for ULS criteria"
                            If ShowMsgMode = True Then
                                MsgBox(ResMsg, vbOKOnly, UnitConversions.AppTitle & "Design successful")
                            End If
                        Else
                            ResMsg = "Warning previous results not satisfactory." & vbCrLf &
                                      "BoundaryMember " & n & vbCrLf &
                                      ResMsg
                            If ShowMsgMode = True Then
                                MsgBox(ResMsg, vbOKOnly, UnitConversions.AppTitle & "Design does not comply with requirements")
                            End If
                        End If
                    Catch ex As Exception
                        ' An exception is shown only when ShowMsgMode is set; otherwise it ends
                        ' the method without a message.
                        If ShowMsgMode = True Then
                            MsgBox(ex.ToString, vbOKOnly, UnitConversions.AppTitle & TextDecoder.Decode("", 62591))
                        End If
                    End Try
            End Select
        End Sub
        ''' <summary>
        ''' Scans active stages and returns the one with the largest stress check above 0, setting
        ''' FS to that stage's FS_ULT. Ties keep the earlier stage. If no active stage exceeds 0,
        ''' the result is 0 and FS keeps the resource value set first.
        ''' </summary>
        Public Function ReturnCriticalStage(ByRef SOE As SoilReinforcement.Support, ByRef FS As Double) As Integer
            Dim i As Integer
            FS = BinaryResources.GetDouble(9)

            Dim StageVMax As Double
            ReturnCriticalStage = 0
            For i = 0 To SOE.IsActive.GetUpperBound(0)
                If SOE.IsActive(i) = True AndAlso SOE.StressCheck(i) > StageVMax Then
                    ReturnCriticalStage = i
                    StageVMax = SOE.StressCheck(i)
                    FS = SOE.FS_ULT(i)
                End If
            Next i
        End Function
        ''' <summary>
        ''' Scales eccMin by U.D and the three lengths by U.L, then optionally rounds all four to
        ''' U.h decimals. Each call scales the stored values again, so calling it twice applies the
        ''' conversion twice.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            eccMin *= U.D
            Length *= U.L
            Width *= U.L
            VerticalLength *= U.L
            If DoRound Then
                eccMin = Math.Round(eccMin, U.h)
                Length = Math.Round(Length, U.h)
                Width = Math.Round(Width, U.h)
                VerticalLength = Math.Round(VerticalLength, U.h)
            End If
        End Sub

    End Class

End Module
