''' <summary>
''' Holds the flood-load options for a design: calculation mode, velocity profile, risk category,
''' location type, water levels, drag coefficient, and debris impact and damming. Most options are
''' integer codes that match the Public Const groups next to them. Clone, WriteToXML, ReadXML and
''' ModifyUnits each handle the same set of instance fields, so a new field must be added to all
''' four. WaterElevationSwellString and IsCoastal read the stored codes to build a label and to
''' classify the location.
''' </summary>
Module MOD_FloodLoads
    Public Class FloodAnalysisSettings
        Public Const RISK_CATEGORY_I As Integer = 0
        Public Const RISK_CATEGORY_II As Integer = 1
        Public Const RISK_CATEGORY_III As Integer = 2
        Public Const RISK_CATEGORY_IV As Integer = 3

        Public Const LOCATION_TYPE_GULFMEXICO As Integer = 0
        Public Const LOCATION_TYPE_OTHERCOASTAL As Integer = 1
        Public Const LOCATION_TYPE_GREATLAKES As Integer = 2
        Public Const LOCATION_TYPE_RIVERINE As Integer = 3

        Public Const DEBRIS_TYPE_WOOD_LOG_POLE As Integer = 0
        Public Const DEBRIS_TYPE_PASSENGER_VEHICLE As Integer = 1
        Public Const DEBRIS_TYPE_SMALL_VESSEL As Integer = 2
        Public Const DEBRIS_TYPE_20_FT_SHIPPING_CONTAINER As Integer = 3
        Public Const DEBRIS_TYPE_40_FT_SHIPPING_CONTAINER As Integer = 4
        Public Const DEBRIS_TYPE_LARGE_TIMBER As Integer = 5
        Public Const DEBRIS_TYPE_SHIP_BARGES As Integer = 6

        Public CalculationMode As Integer = 0 '0=not performed, 1= ASCE7-22 calculation, 2=user velocity selected
        Public Const CALC_MODE_NOT_PERFORMED As Integer = 0
        Public Const CALC_MODE_ASCE7_22 As Integer = 1
        Public Const CALC_MODE_UserVelocity As Integer = 2
        Public Vuser As Double = 0
        Public WaterVelocityDistribution As Integer = 0 '0 = constant, 1 = triangular, 2=trapez
        Public Const WATERV_EQUAL As Integer = 0
        Public Const WATER_TRIANG As Integer = 1
        Public Const WATER_TRAP As Integer = 2
        Public VbasePercent As Double = 75 '% of Vmax flow velocity at base for trapez shape (default = 75)
        ''' <summary>
        ''' Zero-based, matching RISK_CATEGORY_I through RISK_CATEGORY_IV.
        ''' </summary>
        Public RiskCategory As Integer = 0
        ''' <summary>
        ''' Default 1 equals LOCATION_TYPE_OTHERCOASTAL, for which IsCoastal returns True.
        ''' </summary>
        Public LocationType As Integer = 1
        ''' <summary>
        ''' Default 0 (WATEREL_MODEL) makes WaterElevationSwellString return an empty string.
        ''' </summary>
        Public WaterElevationMode As Integer = 0
        Public Const WATEREL_MODEL As Integer = 0 'SWEL as function of CMF
        Public Const WATEREL_ALLSIDES As Integer = 1 'CMF*SWEL on all sides
        Public Const WATEREL_LEFT As Integer = 2 'CMF*SWEL on left sides only
        Public Const WATEREL_RIGHT As Integer = 3 'CMF*SWEL on right sides only

        Public DSLR As Double = 0   'delta sea level rise (sea level change)
        Public Zdatum As Double = 0     'lowest of the vertical datum to a coordinate system that has a zero reference plane 
        Public SWEL100 As Double = 0    '100 year design stillwater flood EL 
        Public CMRI_MODE As Integer = 0
        Public Const CMRI_MODE_USER As Integer = 0
        Public Const CMRI_MODE_ASCE7_22 As Integer = 1
        Public CMRI As Double = 1       'CMRI risk coefficient from ASCE 7-22
        Public DragCoefficientMode As Integer = 0
        Public Const DragCoefficient_User As Integer = 0
        Public Const DragCoefficient_LinearStructure As Integer = 1
        Public Const DragCoefficient_AUTO As Integer = 2
        Public Cd As Double = 2   'ASCE 7-22 drag coefficient for flood 
        Public DebrisImpactMode As Integer = 0 '0 = not considered, 1 = simple vessel, 2 = ASCE 7-22, 3 = User
        Public DebrisASCETYPE As Integer = 2
        Public Const DebrisMode_None As Integer = 0
        Public Const DebrisMode_SimpleVessel As Integer = 1
        Public Const DebrisMode_ASCE7_TYP As Integer = 2
        Public Const DebrisMode_User As Integer = 3

        Public Wdebris As Double = 0
        Public Ke_debris As Double = 0
        Public HoverGWTtoApply As Double
        ''' <summary>
        ''' Default 2 equals DebrisDamning_User.
        ''' </summary>
        Public DebrisDamningClosureMode As Integer = 2
        Public Const DebrisDamning_None As Integer = 0
        Public Const DebrisDamning_ASCE7_22 As Integer = 1
        Public Const DebrisDamning_User As Integer = 2
        Public Ccx_User As Double = 0.7
        Public DebrisDamningHeightMode As Integer = 0
        Public Const DebrisHeight_FULL As Integer = 0
        Public Const DebrisHeight_USER As Integer = 1
        Public DebrisHeightUser As Double = 0
        Public WallSideMode As Integer = 0
        Public Const WallSide_Auto As Integer = 0
        Public Const WallSide_Left As Integer = 1
        Public Const WallSide_Right As Integer = 2
        Public DebrisImpactDistribution As Integer = 0
        Public Const DebrisImpactDistribution_WallSpacing As Integer = 0
        Public Const DebrisImpactDistribution_User As Integer = 1
        Public DebrisDistributionWidth As Double = 1

        ''' <summary>
        ''' Only the Great Lakes and riverine codes give False. Every other value, including codes
        ''' outside the defined constants, counts as coastal.
        ''' </summary>
        Public Function IsCoastal() As Boolean
            Select Case LocationType
                Case FloodAnalysisSettings.LOCATION_TYPE_GREATLAKES, FloodAnalysisSettings.LOCATION_TYPE_RIVERINE
                    Return False
                Case Else : Return True
            End Select
        End Function

        ''' <summary>
        ''' Every instance field is a value type, so copying each one gives a fully independent
        ''' object. The constants are shared and need no copying.
        ''' </summary>
        Public Function Clone() As FloodAnalysisSettings

            Dim newItem As New FloodAnalysisSettings
            newItem.CalculationMode = CalculationMode
            newItem.Vuser = Vuser
            newItem.WaterVelocityDistribution = WaterVelocityDistribution
            newItem.VbasePercent = VbasePercent
            newItem.RiskCategory = RiskCategory
            newItem.LocationType = LocationType
            newItem.DSLR = DSLR
            newItem.Zdatum = Zdatum
            newItem.SWEL100 = SWEL100
            newItem.CMRI_MODE = CMRI_MODE
            newItem.CMRI = CMRI
            newItem.DragCoefficientMode = DragCoefficientMode
            newItem.Cd = Cd
            newItem.DebrisImpactMode = DebrisImpactMode
            newItem.DebrisASCETYPE = DebrisASCETYPE
            newItem.Wdebris = Wdebris
            newItem.Ke_debris = Ke_debris
            newItem.HoverGWTtoApply = HoverGWTtoApply
            newItem.DebrisDamningClosureMode = DebrisDamningClosureMode
            newItem.Ccx_User = Ccx_User
            newItem.DebrisDamningHeightMode = DebrisDamningHeightMode
            newItem.DebrisHeightUser = DebrisHeightUser
            newItem.WallSideMode = WallSideMode
            newItem.WaterElevationMode = WaterElevationMode
            newItem.DebrisDistributionWidth = DebrisDistributionWidth
            newItem.DebrisImpactDistribution = DebrisImpactDistribution
            Return newItem
        End Function

        ''' <summary>
        ''' Writes each field as a child element under the GENNAME element, so the same settings can
        ''' be stored under different element names. CStr uses the current culture, so decimal
        ''' separators follow the machine settings that ReadXML will also use.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String, Optional ByVal GENNAME As String = "FloodAnalysisSettings")

            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)

            w.WriteElementString("CalculationMode", CStr(CalculationMode))
            w.WriteElementString("Vuser", CStr(Vuser))
            w.WriteElementString("WaterVelocityDistribution", CStr(WaterVelocityDistribution))
            w.WriteElementString("VbasePercent", CStr(VbasePercent))
            w.WriteElementString("RiskCategory", CStr(RiskCategory))
            w.WriteElementString("LocationType", CStr(LocationType))

            w.WriteElementString("DSLR", CStr(DSLR))
            w.WriteElementString("Zdatum", CStr(Zdatum))
            w.WriteElementString("SWEL100", CStr(SWEL100))
            w.WriteElementString("CMRI_MODE", CStr(CMRI_MODE))
            w.WriteElementString("CMRI", CStr(CMRI))
            w.WriteElementString("DragCoefficientMode", CStr(DragCoefficientMode))
            w.WriteElementString("Cd", CStr(Cd))
            w.WriteElementString("DebrisImpactMode", CStr(DebrisImpactMode))
            w.WriteElementString("DebrisASCETYPE", CStr(DebrisASCETYPE))
            w.WriteElementString("Wdebris", CStr(Wdebris))
            w.WriteElementString("Ke_debris", CStr(Ke_debris))
            w.WriteElementString("HoverGWTtoApply", CStr(HoverGWTtoApply))
            w.WriteElementString("DebrisDamningClosureMode", CStr(DebrisDamningClosureMode))
            w.WriteElementString("Ccx_User", CStr(Ccx_User))
            w.WriteElementString("DebrisDamningHeightMode", CStr(DebrisDamningHeightMode))
            w.WriteElementString("DebrisHeightUser", CStr(DebrisHeightUser))
            w.WriteElementString("WallSideMode", CStr(WallSideMode))
            w.WriteElementString("WaterElevationMode", CStr(WaterElevationMode))
            w.WriteElementString("DebrisDistributionWidth", CStr(DebrisDistributionWidth))
            w.WriteElementString("DebrisImpactDistribution", CStr(DebrisImpactDistribution))
            w.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Child elements are matched by local name in any order. Unknown names are ignored, and
        ''' fields with no element keep their present values, which for a new instance are the field
        ''' initializers. CInt or CDbl throws on text it cannot convert.
        ''' </summary>
        Public Sub ReadXML(ByRef wn As Xml.XmlNodeList)
            For Each Nde As Xml.XmlNode In wn
                Select Case Nde.LocalName
                    Case "CalculationMode" : CalculationMode = CInt(Nde.InnerText)
                    Case "Vuser" : Vuser = CDbl(Nde.InnerText)
                    Case "WaterVelocityDistribution" : WaterVelocityDistribution = CInt(Nde.InnerText)
                    Case "VbasePercent" : VbasePercent = CDbl(Nde.InnerText)
                    Case "RiskCategory" : RiskCategory = CInt(Nde.InnerText)
                    Case "LocationType" : LocationType = CInt(Nde.InnerText)
                    Case "DSLR" : DSLR = CDbl(Nde.InnerText)
                    Case "Zdatum" : Zdatum = CDbl(Nde.InnerText)
                    Case "SWEL100" : SWEL100 = CDbl(Nde.InnerText)
                    Case "CMRI_MODE" : CMRI_MODE = CInt(Nde.InnerText)
                    Case "CMRI" : CMRI = CDbl(Nde.InnerText)
                    Case "DragCoefficientMode" : DragCoefficientMode = CInt(Nde.InnerText)
                    Case "Cd" : Cd = CDbl(Nde.InnerText)

                    Case "DebrisImpactMode" : DebrisImpactMode = CInt(Nde.InnerText)
                    Case "DebrisASCETYPE" : DebrisASCETYPE = CInt(Nde.InnerText)
                    Case "Wdebris" : Wdebris = CDbl(Nde.InnerText)
                    Case "Ke_debris" : Ke_debris = CDbl(Nde.InnerText)

                    Case "HoverGWTtoApply" : HoverGWTtoApply = CDbl(Nde.InnerText)
                    Case "DebrisDamningClosureMode" : DebrisDamningClosureMode = CInt(Nde.InnerText)
                    Case "Ccx_User" : Ccx_User = CDbl(Nde.InnerText)
                    Case "DebrisDamningHeightMode" : DebrisDamningHeightMode = CInt(Nde.InnerText)
                    Case "DebrisHeightUser" : DebrisHeightUser = CDbl(Nde.InnerText)
                    Case "WallSideMode" : WallSideMode = CInt(Nde.InnerText)
                    Case "WaterElevationMode" : WaterElevationMode = CInt(Nde.InnerText)
                    Case "DebrisDistributionWidth" : DebrisDistributionWidth = CDbl(Nde.InnerText)
                    Case "DebrisImpactDistribution" : DebrisImpactDistribution = CInt(Nde.InnerText)

                End Select
            Next
        End Sub

        ''' <summary>
        ''' Returns a label suffix only when CalculationMode is 1 (CALC_MODE_ASCE7_22),
        ''' WaterElevationMode is not WATEREL_MODEL, and SWEL100 differs from Zdatum. Otherwise it
        ''' returns an empty string.
        ''' </summary>
        Public Function WaterElevationSwellString(ByRef MyWallSide As Integer) As String
            If CalculationMode <> 1 Then Return ""
            If WaterElevationMode = 0 Then Return ""
            If SWEL100 = Zdatum Then Return ""

            ' The + is evaluated before the &, so the zero-based category is shown one-based. For
            ' example, RiskCategory 2 gives " (SWELL.CAT 3)".
            Dim tempstring As String = " (SWELL.CAT " & RiskCategory + 1 & ")"
            Select Case WaterElevationMode
                Case FloodAnalysisSettings.WATEREL_ALLSIDES
                    Return tempstring
                Case FloodAnalysisSettings.WATEREL_LEFT
                    ' A wall side of -1 matches the left-only mode and 1 matches the right-only
                    ' mode. Any other combination falls through to the empty string.
                    If MyWallSide = -1 Then
                        Return tempstring
                    End If
                Case FloodAnalysisSettings.WATEREL_RIGHT
                    If MyWallSide = 1 Then
                        Return tempstring
                    End If
            End Select
            Return ""
        End Function


        ''' <summary>
        ''' Length fields, and Vuser, are multiplied by U.L. Wdebris is multiplied by
        ''' U.PoissonRatio, and Ke_debris by U.PoissonRatio / U.L. VbasePercent, CMRI, Cd and
        ''' Ccx_User are left as they are.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByVal DoRound As Boolean)
            SWEL100 *= U.L
            Vuser *= U.L
            DebrisHeightUser *= U.L
            Zdatum *= U.L
            DSLR *= U.L
            DebrisDistributionWidth *= U.L
            Wdebris *= U.PoissonRatio
            Ke_debris *= (U.PoissonRatio / U.L)
            HoverGWTtoApply *= U.L

            ' Lengths are rounded to U.h decimals. Wdebris and Ke_debris are rounded to U.rF
            ' decimals.
            If DoRound = True Then
                SWEL100 = Math.Round(SWEL100, U.h)
                Vuser = Math.Round(Vuser, U.h)
                DebrisHeightUser = Math.Round(DebrisHeightUser, U.h)
                Zdatum = Math.Round(Zdatum, U.h)
                DSLR = Math.Round(DSLR, U.h)
                DebrisDistributionWidth = Math.Round(DebrisDistributionWidth, U.h)
                Wdebris = Math.Round(Wdebris, U.rF)
                Ke_debris = Math.Round(Ke_debris, U.rF)
                HoverGWTtoApply = Math.Round(HoverGWTtoApply, U.h)
            End If
        End Sub

    End Class
End Module
