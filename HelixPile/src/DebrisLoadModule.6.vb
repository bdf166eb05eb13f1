' Holds flood and debris-load analysis settings: it reads them from XML elements, builds a
' sea-level-rise warning caption from the chosen modes, and rescales stored values when units
' change. ReadXML fills the fields that WaterElevationSwellString and ModifyUnits later read, so
' XML values are assumed to be in the units current before any ModifyUnits call.
Imports System.Xml

Partial Module DebrisLoadModule
    Partial Public Class FloodAnalysisSettings
#Region "Variables"
        ' simulation variables

#End Region
#Region "XML Data"
        ''' <summary>
        ''' Matches each node by LocalName, so namespace prefixes are ignored. Unrecognised names
        ''' are skipped silently, and a repeated element overwrites the earlier value because the
        ''' last match wins.
        ''' </summary>
        Public Sub ReadXML(ByRef NL As XmlNodeList)

            Dim NODE As XmlNode
            Dim Procedure As String

            For Each NODE In NL
                Procedure = NODE.LocalName
                Select Case Procedure
                    Case "CalculationMode"
                        ' InnerText is a string, so each assignment relies on implicit conversion
                        ' to the field's type; text that cannot convert to a numeric field raises
                        ' an error at that node.
                        CalculationMode = NODE.InnerText
                    Case "Vuser"
                        Vuser = NODE.InnerText
                    Case "WaterVelocityDistribution"
                        WaterVelocityDistribution = NODE.InnerText
                    Case "VbasePercent"
                        VbasePercent = NODE.InnerText

                    Case "RiskCategory"
                        RiskCategory = NODE.InnerText
                    Case "LocationType"
                        LocationType = NODE.InnerText
                    Case "DSLR"
                        Dslr = NODE.InnerText

                    Case "Zdatum"
                        Zdatum = NODE.InnerText
                    Case "SWEL100"
                        SWEL100 = NODE.InnerText

                    Case "CMRI_MODE"
                        CMRI_MODE = NODE.InnerText
                    Case "CMRI"
                        Cmri = NODE.InnerText

                    Case "DragCoefficientMode"
                        DragCoefficientMode = NODE.InnerText
                    Case "Cd"
                        ' Several tags map to fields of a different name (Cd, Hdebris,
                        ' DistanceRatio, DSLR, CMRI), so renaming a field or a tag must keep this
                        ' mapping in step with whatever writes the XML.
                        DragCoefficient = NODE.InnerText
                    Case "DebrisImpactMode"
                        DebrisImpactMode = NODE.InnerText
                    Case "DebrisASCETYPE"
                        DebrisASCETYPE = NODE.InnerText
                    Case "Wdebris"
                        Wdebris = NODE.InnerText
                    Case "Ke_debris"
                        Ke_debris = NODE.InnerText
                    Case "Hdebris"
                        HoverGWTtoApply = NODE.InnerText

                    Case "DebrisDamningClosureMode"
                        DebrisDamningClosureMode = NODE.InnerText
                    Case "Ccx_User"
                        Ccx_User = NODE.InnerText
                    Case "DebrisDamningHeightMode"
                        DebrisDamningHeightMode = NODE.InnerText
                    Case "DebrisHeightUser"
                        DebrisHeightUser = NODE.InnerText
                    Case "WallSideMode"
                        WallSideMode = NODE.InnerText
                    Case "WaterElevationMode"
                        WaterElevationMode = NODE.InnerText

                    Case "DistanceRatio"
                        DebrisDistributionWidth = NODE.InnerText
                    Case "DebrisImpactDistribution"
                        DebrisImpactDistribution = NODE.InnerText

                End Select
            Next NODE
        End Sub

        ''' <summary>
        ''' Returns the caption only when all three guards pass and the mode/section pair matches.
        ''' For example, with CalculationMode 1, WaterElevationMode 2 and SWEL100 not equal to
        ''' Zdatum, SECTIONTYPE -1 yields the caption while SECTIONTYPE 1 yields an empty string.
        ''' </summary>
        Public Function WaterElevationSwellString(ByRef SECTIONTYPE As Integer) As String
            If CalculationMode <> 1 Then Return ""
            If WaterElevationMode = 0 Then Return ""
            ' Equal levels mean no surge above the datum, so there is nothing to warn about.
            If SWEL100 = Zdatum Then Return ""

            ' The caption shows RiskCategory + 1, so a stored value of 2 prints as Risk Category
            ' 3.
            Dim cap As String = "The ability to include Sea-Level Rise+100yr Surge is not allowed for Risk Category " & CStr(RiskCategory + 1) & " in the ASCE 7-16 Requirements."
            Dim outstring As String
            Select Case WaterElevationMode
                Case 1
                    outstring = cap
                Case 2
                    If SECTIONTYPE = -1 Then
                        outstring = cap
                    Else
                        outstring = ""
                    End If
                Case 3
                    If SECTIONTYPE = 1 Then
                        outstring = cap
                    Else
                        outstring = ""
                    End If
                Case Else
                    outstring = ""
            End Select
            Return outstring
        End Function


#End Region
        ''' <summary>
        ''' Multiplies the values in place, so calling it twice with the same factors scales them
        ''' twice. Lengths use U.L, Wdebris uses U.PoissonRatio, and Ke_debris uses U.PoissonRatio /
        ''' U.L; with U.L = 2 and U.PoissonRatio = 4, a Ke_debris of 10 becomes 20.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, DoRound As Boolean)
            SWEL100 *= U.L
            Vuser *= U.L
            DebrisHeightUser *= U.L
            Zdatum *= U.L
            Dslr *= U.L
            DebrisDistributionWidth *= U.L
            Wdebris *= U.PoissonRatio
            Ke_debris *= U.PoissonRatio / U.L
            HoverGWTtoApply *= U.L

            ' Rounding comes after scaling, so the digit counts apply in the target units: U.h for
            ' lengths and U.rF for Wdebris and Ke_debris. Math.Round uses midpoint-to-even
            ' rounding by default and rejects digit counts outside 0–15.
            If DoRound = True Then
                SWEL100 = Math.Round(SWEL100, U.h)
                Vuser = Math.Round(Vuser, U.h)
                DebrisHeightUser = Math.Round(DebrisHeightUser, U.h)
                Zdatum = Math.Round(Zdatum, U.h)
                Dslr = Math.Round(Dslr, U.h)
                DebrisDistributionWidth = Math.Round(DebrisDistributionWidth, U.h)
                Wdebris = Math.Round(Wdebris, U.rF)
                Ke_debris = Math.Round(Ke_debris, U.rF)
                HoverGWTtoApply = Math.Round(HoverGWTtoApply, U.h)
            End If

        End Sub

    End Class
End Module
