' Computes the tip bearing capacity of a non-helical pile or belled caisson for index MyN. It
' stores the tip geometry and capacities on HRES.MyTipPlate and copies the geometry onto
' SP.MyTipPlate. The tip is placed using the pile head, its inclination and plan angles, and the
' total length. Its area and diameter come from the last pile section, or from the bell. The
' ultimate compression capacity from CalculatePlateCapGEO_ULT is scaled by a user or disturbance
' factor, then by PREDUCTION, and divided by the bearing factor. The resulting design value is
' logged to the plate's XML report, written to QDES and returned.
Imports System.Drawing.Drawing2D
Imports HelixPile.MOD_PileSettlementAnalysis
Imports HelixPile.MOD_XmlResults

Partial Module MOD_PileSettlementAnalysis
    Partial Public Class PileAnalysisCalculator
        Public Function SetTipPlate_StrengthsNH(ByRef P3 As CountryLookup.ProjectModel, ByVal MyN As Integer, ByRef ST As StageListHelpers.StageSettings, ByRef TB As Calculations.Tieback, ByRef SP As MOD_Helical.Helical_Pile, ByRef MyB As BoringHelpers.Boring, ByRef GWT As FlowBoundaryHelpers.AnalysisOptions, ByVal MyU As Integer, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef DS1 As SummaryTableBuilder.DesignSection, ByRef GammaBearing As Double, ByRef GammaShaft As Double, ByRef QDES As Double, ByRef UseCustomLineMode As Boolean, ByRef UseSlopeCodeB As Boolean, ByRef HA As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef HRES As MOD_HelicalPileResults.HelicalPileResults, Optional PREDUCTION As Double = 1) As Double
            Dim Aeff As Double
            Dim beta As Double
            Dim Bf As Double
            Dim Gammaf As Double

            Bf = Math.Exp(Math.PI * Math.Tan(beta))
            ' One more check on shaft friction inclusion
            SP.IncludeShaftFriction = HA.IncludeShaftFriction

            ' Gammaf starts as the caller's bearing factor; an active soil code can replace it
            ' below before any division uses it.
            Gammaf = GammaBearing
            QDES = 0 'this is designed capacity for the settlement analysis
            Dim TANK As Double
            Dim ALPHA As Double, TANDELTASIDE As Double, TANDELTA As Double 'interface angle between tip and side of plate
            'capacities for compression
            Dim my_x, my_y, my_z As Double 'coordinates of helix tip at current displacement
            Dim Test As Double
            TANK = Math.Tan(SP.Angle * Math.PI / 180)
            ' ALPHA is the inclination from horizontal in radians and Theta the plan direction;
            ' both are used in the projection below.
            ALPHA = SP.Angle * System.Math.PI / 180
            Dim Theta As Double
            Theta = SP.AnglePlan * System.Math.PI / 180          'Convertion to radians
            'calculation of helix tip position
            my_x = SP.X - (SP.Lfix + SP.Lfree) * Math.Cos(ALPHA) * Math.Cos(Theta)
            my_z = SP.Z - (SP.Lfix + SP.Lfree) * Math.Sin(ALPHA)
            my_y = SP.Y - (SP.Lfix + SP.Lfree) * Math.Cos(ALPHA) * Math.Sin(Theta)
            HRES.MyTipPlate.X = my_x
            HRES.MyTipPlate.Z = my_z
            HRES.MyTipPlate.Y = my_y

            ' Tip properties are read from the last item of SP.Li, so an empty list throws
            ' ArgumentOutOfRangeException here.
            If SP.UseBelledCaisson Then
                ' For a bell, the larger of two values is kept for area and for diameter: the bell
                ' values and the section values. For example, BelledDiam 2 gives a bell area of
                ' pi, about 3.142, which is kept unless the section's converted bearing area is
                ' larger.
                HRES.MyTipPlate.Ah = Math.Max(Math.PI * SP.BelledDiam ^ 2 / 4, CDbl(ModMain.NonHelicalSections(SP.Li.Item(SP.Li.Count - 1).NonHelicalIndex).getAbearing(SP.PileTipIsPlugged) * (MOD_3D_Project.GeneralInfo.ConvDX ^ 2)))
                HRES.MyTipPlate.D = Math.Max(SP.BelledDiam * MOD_3D_Project.GeneralInfo.ConvLD, CDbl(ModMain.NonHelicalSections(SP.Li.Item(SP.Li.Count - 1).NonHelicalIndex).getDside))
            Else
                If SP.PileInstallMethod = 2 And SP.PileTipIsPlugged Then
                    HRES.MyTipPlate.Ah = ModMain.NonHelicalSections(SP.Li.Item(SP.Li.Count - 1).NonHelicalIndex).getAbearing(SP.PileTipIsPlugged) * (MOD_3D_Project.GeneralInfo.ConvDX ^ 2)
                Else
                    HRES.MyTipPlate.Ah = ModMain.NonHelicalSections(SP.Li.Item(SP.Li.Count - 1).NonHelicalIndex).getAbearing(SP.PileTipIsPlugged) * (MOD_3D_Project.GeneralInfo.ConvDX ^ 2)
                End If
                HRES.MyTipPlate.D = ModMain.NonHelicalSections(SP.Li.Item(SP.Li.Count - 1).NonHelicalIndex).getDside
            End If

            ' The tip plate on SP is created on first use and then overwritten, so it always holds
            ' the same geometry as the result plate.
            If SP.MyTipPlate Is Nothing Then SP.MyTipPlate = New MOD_Helical.HelicPlatePositioned
            SP.MyTipPlate.D = HRES.MyTipPlate.D
            SP.MyTipPlate.Ah = HRES.MyTipPlate.Ah
            SP.MyTipPlate.X = HRES.MyTipPlate.X
            SP.MyTipPlate.Z = HRES.MyTipPlate.Z
            SP.MyTipPlate.Y = HRES.MyTipPlate.Y

            ' set the tip dipping angle
            HRES.MyTipPlate.Pitch = 0

            ' When tip resistance is excluded, both capacities stay 0. Every later factor
            ' multiplies zero, so the function returns 0.
            If HA.IncludeTipResistance = True Then
                'Compression condition
                HRES.MyTipPlate.CAPGEOULT(MyN) = CalculatePlateCapGEO_ULT(HRES.MyTipPlate, MyN, ST, GWT, MyB, MySoils, tempUserCode, DS1, UseCustomLineMode, SP, 0, HRES.MyTipPlate.MyXML(MyN), "TIP", HA, SP, False, 1, P3)
                ' With an active code set to the pile-design method, the factor becomes the
                ' reciprocal of the code's tip resistance factor for this soil and pile type. For
                ' example, a factor of 0.5 gives Gammaf = 2, so an ultimate of 100 yields a design
                ' value of 50.
                If tempUserCode.IsActive6 = True And tempUserCode.Cases(0).RiskBasedMethodForPileCapacity = SoilCodeDefaults.Soil_Code_Method.Pile_design Then
                    Dim iCONFIG As Integer = DS1.Return_SoilCodePileType(MyN, DS1, SP.PileInstallMethod)
                    Gammaf = 1 / (tempUserCode.Reinforcements(iCONFIG).Return_TipResist(HRES.MyTipPlate.MySL(MyN).SoilType, iCONFIG))
                    HRES.MyTipPlate.MyXML(MyN).Add_SimpleEqual("AASHTO Safety factor on bearing " & GREEK_GAMMA, "bearing", Math.Round(Gammaf, 3), " soil " & HRES.MyTipPlate.MySL(MyN).Name)
                End If

                HRES.MyTipPlate.CAPGEO(MyN) = HRES.MyTipPlate.CAPGEOULT(MyN) / Gammaf
                HRES.MyTipPlate.MyXML(MyN).Add_TwoParameterFractionExtended("Qtip", "Comp.DES", "Q", "Comp.ULT", "", GREEK_GAMMA, "Bearing", "", Math.Round(HRES.MyTipPlate.CAPGEO(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.GeneralInfo.UnitF, Math.Round(HRES.MyTipPlate.CAPGEOULT(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), 0, 0, Math.Round(Gammaf, 3))
            Else
                HRES.MyTipPlate.CAPGEO(MyN) = 0
                HRES.MyTipPlate.CAPGEOULT(MyN) = 0
            End If

            ' A custom tip response takes precedence: when it is set, disturbance effects are not
            ' applied even if they are enabled.
            If HA.ConsiderCustomTipResponse Then
                Dim MyM1 As Double, MyM2 As Double
                MyM1 = 1 : MyM2 = 1
                MyM1 = HA.mTipBaseResistance
                MyM2 = HA.mTipBaseResistance
                ' Both factors are read from the same setting, so tension is scaled only when the
                ' compression factor differs from 1.
                If MyM1 <> 1 Then
                    HRES.MyTipPlate.MyXML(MyN).Add_SimpleText("User adjustment factors for tip response:")
                    HRES.MyTipPlate.MyXML(MyN).Add_SimpleEqual("M", "D.Comp", Math.Round(MyM1, 3), " user factor for compression")
                    Dim tMyCapGeo As Double, tMyCapGeo_Ten As Double
                    tMyCapGeo = HRES.MyTipPlate.CAPGEOULT(MyN)
                    tMyCapGeo_Ten = HRES.MyTipPlate.CAPGEOULT_TENS(MyN)

                    HRES.MyTipPlate.CAPGEOULT(MyN) *= MyM1
                    HRES.MyTipPlate.CAPGEOULT_TENS(MyN) *= MyM2
                    'user adjustment to geotechnical resistance
                    HRES.MyTipPlate.MyXML(MyN).Add_TwoParameterMultiply("Qtip", "Comp.ULT", Math.Round(tMyCapGeo, MOD_3D_Project.Project3D.GeneralInfo.RoundF), "", "M", "D.Comp", Math.Round(HRES.MyTipPlate.CAPGEOULT(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF)
                End If
            ElseIf HA.ConsiderDisturbanceEffects Then
                ' Without a pile handler, no disturbance adjustment is made.
                If CodeTables.PileHandler Is Nothing = False Then
                    Dim MyM1 As Double, MyM2 As Double
                    MyM1 = 1 : MyM2 = 1
                    MyM1 = CodeTables.PileHandler.Return_Installation_Distrurbance(0)
                    MyM2 = CodeTables.PileHandler.Return_Installation_Distrurbance_Tension(0)

                    ' Factors are logged and applied only when at least one differs from 1, so
                    ' neutral factors leave the report unchanged.
                    If MyM1 <> 1 Or MyM2 <> 1 Then
                        HRES.MyTipPlate.MyXML(MyN).Add_SimpleText("Installation effects considered:")
                        HRES.MyTipPlate.MyXML(MyN).Add_SimpleEqual("M", "D.Comp", Math.Round(MyM1, 3), " disturbance factor for compression")
                        HRES.MyTipPlate.MyXML(MyN).Add_SimpleEqual("M", "D.Tension", Math.Round(MyM2, 3), " disturbance factor for tension")

                        Dim tMyCapGeo As Double, tMyCapGeoTension As Double
                        tMyCapGeo = HRES.MyTipPlate.CAPGEOULT(MyN)
                        tMyCapGeoTension = HRES.MyTipPlate.CAPGEOULT_TENS(MyN)

                        HRES.MyTipPlate.CAPGEOULT(MyN) *= MyM1
                        HRES.MyTipPlate.CAPGEOULT_TENS(MyN) *= MyM2
                        'user adjustment to geotechnical resistance
                        HRES.MyTipPlate.MyXML(MyN).Add_TwoParameterMultiply("Qtip", "Comp.ULT", Math.Round(tMyCapGeo, MOD_3D_Project.Project3D.GeneralInfo.RoundF), "", "M", "D.Comp", Math.Round(HRES.MyTipPlate.CAPGEOULT(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF)
                    End If
                End If
            End If
            If PREDUCTION <> 1 Then
                HRES.MyTipPlate.MyXML(MyN).Add_SimpleEqual("Reduction on bearing resistance applied " & GREEK_PHI, "bearing", Math.Round(PREDUCTION, 3), " (possibly group effects)")
                ' The reported value is computed before the multiplication below. Logging it
                ' afterwards would show the reduction applied twice; for example, PREDUCTION 0.8
                ' on 100 would show 64 instead of 80.
                HRES.MyTipPlate.MyXML(MyN).Add_TwoParameterMultiply("Qtip", "Comp.ult", GREEK_PHI, "bearing", "Qtip", "Comp.ult", Math.Round(HRES.MyTipPlate.CAPGEOULT(MyN) * PREDUCTION, MOD_3D_Project.Project3D.GeneralInfo.RoundF), MOD_3D_Project.Project3D.GeneralInfo.UnitF)
                HRES.MyTipPlate.CAPGEOULT(MyN) *= PREDUCTION
                HRES.MyTipPlate.CAPGEOULT_TENS(MyN) *= PREDUCTION
            End If
            ' CAPGEO is set again after the user, disturbance and reduction factors, so the value
            ' returned here includes them.
            If HA.IncludeTipResistance = True Then HRES.MyTipPlate.CAPGEO(MyN) = HRES.MyTipPlate.CAPGEOULT(MyN) / Gammaf
            ' QDES is passed ByRef, so the caller receives the same design value that is returned.
            QDES = HRES.MyTipPlate.CAPGEO(MyN)

            Return QDES
        End Function

    End Class
End Module
