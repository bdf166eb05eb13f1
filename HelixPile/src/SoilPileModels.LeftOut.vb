''' <summary>
''' This module include all samplers properties and members
''' </summary>
'''
Module SoilPileModels
    ''' <summary>
    ''' One sounding reading: a depth and the blow count recorded there. BoreholeData keeps a list
    ''' of these, ordered by depth, for its lookups.
    ''' </summary>
    Public Class SptPoint
        Public Depth As Double
        Public BlowCount As Integer
        '-----------------------------------
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Creates a new instance with the same two values, so edits to the copy leave the original
        ''' unchanged.
        ''' </summary>
        Public Function Clone() As SptPoint
            Dim A As New SptPoint
            A.Depth = Depth : A.BlowCount = BlowCount
            Return A
        End Function
        ''' <summary>
        ''' Clones each element into a new list; X must not be Nothing, because For Each reads it.
        ''' </summary>
        Public Shared Function CloneList(ByRef X As List(Of SptPoint)) As List(Of SptPoint)
            Dim A As New List(Of SptPoint)
            For Each T In X
                A.Add(T.Clone)
            Next
            Return A
        End Function
        '====================================================
        Public Shared Sub WriteXMLLIST(ByRef xmlwriter As Xml.XmlWriter, ByRef X As List(Of SptPoint), ByRef ID As String, Optional ByVal TagName As String = "DCP_PointList")
            xmlwriter.WriteStartElement(TagName)
            xmlwriter.WriteAttributeString("Count", ID)
            Dim i As Integer = -1
            For Each S As SptPoint In X
                i += 1
                ' The Integer i is converted to the String that WriteToXML takes by reference.
                S.WriteToXML(xmlwriter, i)
            Next
            xmlwriter.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Values are written through implicit conversion to text, so a depth such as 2.5 is
        ''' written with the current culture's decimal separator.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String)
            Dim TagName As String = "DCP_Point"
            w.WriteStartElement(TagName)
            w.WriteAttributeString("ID", ID)
            '------------------------------------------
            w.WriteElementString("Z", Depth)
            w.WriteElementString("N10", BlowCount)
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Reads Z and N10 by local name and ignores other nodes. A missing node keeps the current
        ''' value, and text that does not convert to a number throws InvalidCastException.
        ''' </summary>
        Public Sub ReadXML(ByRef XL As Xml.XmlNodeList)
            For Each xNode As Xml.XmlNode In XL
                Select Case xNode.LocalName
                    Case "Z" : Depth = xNode.InnerText
                    Case "N10" : BlowCount = xNode.InnerText
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Appends a point for each DCP_Point node and skips other nodes. X is not cleared first,
        ''' so points already in X stay ahead of the ones read here.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef XL As Xml.XmlNodeList, ByRef X As List(Of SptPoint))
            For Each xnode As Xml.XmlNode In XL
                If xnode.LocalName = "DCP_Point" Then
                    Dim p As New SptPoint
                    p.ReadXML(xnode.ChildNodes)
                    X.Add(p)
                End If
            Next
        End Sub
    End Class
    ''' <summary>
    ''' Sounding record holding header data, a sampler TYPE, and the depth-ordered Points list that
    ''' the lookups in this class read.
    ''' </summary>
    Public Class BoreholeData
        Public Name As String
        Public MyDate As Date = Today '------ Date of Analysis
        Public MyOperator As String = "" '-----Operator name
        Public MyCompany As String '----Company
        Public WaterEL As Double '----Water EL
        ''' <summary>
        ''' Qc in SetFrictionAtElevation scales by nEfficiency / 89, so this default leaves Qc equal
        ''' to the converted blow count.
        ''' </summary>
        Public nEfficiency As Double = 89 '------- n efficiency in %
        Public TopEL As Double = 0 '------- top ELevation for analysis
        ''' <summary>
        ''' DCP points by depth
        ''' </summary>
        Public Points As New List(Of SptPoint)
        '-----Boring/SPT---
        Public TYPE As Integer
        ''' <summary>
        ''' Values stored in TYPE, which NSPT_FromDCP selects on; a fresh record has TYPE 0, which
        ''' is KindDcp.
        ''' </summary>
        Public Const KindDcp As Integer = 0
        Public Const KindSpt As Integer = 1
        ' Friction angle methods for sands, numbered as the DCP sampler (MOD_DCP SetFrictionAtElevation)
        ' takes them; 7 is the construction project case, where a cohesionless soil (type 4) keeps its own angle.
        Private Const BoringPile_FS_on_Sand_Coef_and_Ks_LiaoWhitman As Integer = 1
        Private Const BoringPile_FS_on_Sand_Ftc As Integer = 2
        Private Const BoringPile_FS_on_Sand_Ks_Kullhawy As Integer = 3
        Private Const BoringPile_FS_on_Sand_Mayne As Integer = 4
        Private Const BoringPile_FS_on_Sand_Min_Kullhawy_Mayne As Integer = 5
        Private Const BoringPile_FS_on_Sand_IGM_Friction As Integer = 6
        Private Const BoringPile_Bearing_Always As Integer = 7
        ' Soil types that the same routine tests: 4 granular without cohesion, 5 organic clay
        Private Const es_Granular_Cohesionless As Integer = 4
        Private Const es_Cohesive_Clay_organic As Integer = 5
        ' Minimum depth of the stress floor in the OCR estimate (MOD_DCP SetOCRatElevation)
        Private Const Q27PrecastStandards As Double = 7.5

        ''' <summary>
        ''' Starts with one point at depth 16 with a blow count of 0. This gives data to the
        ''' lookups, which read Points(0) and the last point, on a fresh record.
        ''' </summary>
        Public Sub New()
            Points.Clear()
            Points.Add(New SptPoint)
            Points(0).Depth = 16 : Points(0).BlowCount = 0
        End Sub
        ''' <summary>
        ''' Writes the header fields, then the points under DCP_DATA, the name ReadFromXML looks
        ''' for. MyDate is written as an OLE Automation number of its date part only, so the time of
        ''' day is dropped.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String)
            Dim TagName As String = "SAMPLER"
            '----------------------------------
            w.WriteStartElement(TagName)
            w.WriteAttributeString("ID", ID)
            '------------------------------------------
            w.WriteElementString("Name", Name)
            w.WriteElementString("MyDate", MyDate.Date.ToOADate)
            w.WriteElementString("MyOperator", MyOperator)
            w.WriteElementString("MyCompany", MyCompany)
            w.WriteElementString("nEfficiency", nEfficiency)
            w.WriteElementString("TopEL", TopEL)
            w.WriteElementString("TYPE", TYPE)
            '------------------------------------------
            SptPoint.WriteXMLLIST(w, Points, "SAMPLE_DATA", "DCP_DATA")
            '--------------------END WELL-----------------
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Matches children by local name, so their order does not matter. Numeric fields convert
        ''' from text implicitly and throw on text that is not a number. Points read under DCP_DATA
        ''' are added after any points already in Points, such as the one the constructor adds.
        ''' </summary>
        Public Sub ReadFromXML(ByRef XL As Xml.XmlNode)
            For Each xnode As Xml.XmlNode In XL.ChildNodes
                Select Case xnode.LocalName
                    Case "Name" : Name = xnode.InnerText
                    ' FromOADate turns the stored number back into a date; a value written by
                    ' WriteToXML has no fraction, so the time comes back as midnight.
                    Case "MyDate" : Dim A As Double = xnode.InnerText : MyDate = Date.FromOADate(A)
                    Case "MyOperator" : MyOperator = xnode.InnerText
                    Case "MyCompany" : MyCompany = xnode.InnerText
                    Case "nEfficiency" : nEfficiency = xnode.InnerText
                    Case "TopEL" : TopEL = xnode.InnerText
                    Case "TYPE" : TYPE = xnode.InnerText
                    Case "DCP_DATA" : SptPoint.ReadXMLlist(xnode.ChildNodes, Points)
                End Select
            Next

        End Sub
        ''' <summary>
        ''' Copies the record into S2, which is created when Nothing. The points are cloned, so
        ''' later edits to either record stay separate.
        ''' </summary>
        Public Sub CopyTo(ByRef S2 As BoreholeData)
            If S2 Is Nothing Then S2 = New BoreholeData
            S2.Name = Name
            S2.MyDate = MyDate
            S2.MyOperator = MyOperator
            S2.MyCompany = MyCompany
            S2.WaterEL = WaterEL
            S2.nEfficiency = nEfficiency
            S2.TopEL = TopEL
            S2.TYPE = TYPE
            ' A fresh list is set before cloning, so S2 never keeps its old list or old points; if
            ' Points is Nothing, S2 ends with an empty list.
            S2.Points = New List(Of SptPoint)
            If Points IsNot Nothing Then S2.Points = SptPoint.CloneList(Points)
        End Sub
        ''' <summary>
        ''' Inserts a point with depth Z and blow count 0 before position i, and ignores a negative
        ''' i. An i greater than Count raises an exception that the empty Catch swallows, so nothing
        ''' is added. The caller must choose i so depths stay ascending, because GetN10atDepth reads
        ''' the list in that order.
        ''' </summary>
        Public Sub InsertPoint(ByRef i As Integer, ByRef Z As Double)
            Try
                If i < 0 Then Exit Sub
                Dim A As New SptPoint
                A.Depth = Z
                Points.Insert(i, A)
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Multiplies TopEL, WaterEL and every depth by un.L, leaving blow counts unchanged. With
        ''' ConvertPoints set, depths are then rounded to 2 decimals and the two elevations to un.h
        ''' decimals. For example, depth 10 with un.L = 0.3048 becomes 3.048, then 3.05.
        ''' </summary>
        Public Sub ConvertUnits(ByRef un As UnitConversions.UnitConversion, ByRef ConvertPoints As Boolean)
            With Me
                .TopEL = un.L * .TopEL
                .WaterEL = un.L * .WaterEL
                '---------------------------------------------
                If Me.Points IsNot Nothing Then
                    For i As Integer = 0 To Points.Count - 1
                        Me.Points(i).Depth = un.L * Me.Points(i).Depth
                    Next
                    If ConvertPoints Then
                        For i = 0 To Points.Count - 1
                            Me.Points(i).Depth = Math.Round(Me.Points(i).Depth, 2)
                        Next
                    End If
                End If
                '====================================================================
                'round
                If ConvertPoints Then
                    .TopEL = Math.Round(.TopEL, un.h)
                    .WaterEL = Math.Round(.WaterEL, un.h)
                End If
            End With
        End Sub
        ''' <summary>
        ''' Step lookup of the nearest recorded point. Depths above the first point give its count,
        ''' and depths at or past the last point give the last count. Between two points the nearer
        ''' one wins, and a tie at the midpoint takes the smaller count. With points (2, 5) and (4,
        ''' 9): Z = 2.9 gives 5, Z = 3.1 gives 9, and Z = 3 gives 5. Points must hold at least one
        ''' entry.
        ''' </summary>
        Public Function GetN10atDepth(ByRef Z As Double) As Double
            Dim mx As Integer = Points.Count - 1
            GetN10atDepth = 0
            '----------------------------
            If Z >= Points(mx).Depth Then GetN10atDepth = Points(mx).BlowCount : Exit Function
            If Z < Points(0).Depth Then GetN10atDepth = Points(0).BlowCount : Exit Function
            If mx = 0 Then GetN10atDepth = Points(0).BlowCount : Exit Function
            '-----------------------------------------
            Dim ELRef As Double
            ' The bounds checks above have already returned for depths outside the list, so the
            ' first pair (i, i + 1) that brackets Z decides the result.
            For i As Integer = 0 To Points.Count - 1
                If Z >= Points(i).Depth And Z <= Points(i + 1).Depth Then
                    ELRef = 0.5 * (Points(i).Depth + Points(i + 1).Depth)
                    If Z < ELRef Then
                        GetN10atDepth = Points(i).BlowCount
                    ElseIf Z > ELRef Then
                        GetN10atDepth = Points(i + 1).BlowCount
                    Else
                        If Z = ELRef Then
                            GetN10atDepth = Math.Min(Points(i + 1).BlowCount, Points(i).BlowCount)
                        End If
                    End If
                    Exit Function
                End If
                '------------------------------------------
            Next
            '-------------------------------
        End Function
        ''' <summary>
        ''' Samples nPts + 1 evenly spaced depths from Z1 to Z1 + dZ and returns the lowest count.
        ''' For example, Z1 = 2, dZ = 1 and nPts = 4 sample 2, 2.25, 2.5, 2.75 and 3. nPts must be
        ''' positive.
        ''' </summary>
        Public Function GetLowN10(ByRef Z1 As Double, ByRef dZ As Double, ByRef nPts As Integer) As Double
            Dim dx(nPts), Zx(nPts) As Double
            Dim dZi As Double = dZ / nPts
            For i As Integer = 0 To nPts
                Zx(i) = Z1 + i * dZi
                dx(i) = GetN10atDepth(Zx(i))
            Next
            Return GeometryHelpers.Array_FindMin(dx)
        End Function
        ''' <summary>
        ''' Splits the depth range into nSect + 1 sample points and, at each one, gets the blow
        ''' count, the soil and a modulus E. End bearing is Fb = ParameterA(soil type) × count ×
        ''' UnitFactor, capped at Qmax where the type has the cap flag, and replaced for the
        ''' matching N_DES case in soil types 0 and 3. Returns the lowest Fb. The ByRef outputs
        ''' carry the averages of E (nAvg10), of E / (0.75 (1 + Poisson ratio)) (nAvgEs), and of
        ''' EurRatio (AvgFS).
        ''' </summary>
        Public Function GetLowBearingPressure(ByRef DCP_Unit As Integer, ByRef Stratum As SummaryTableBuilder.DesignSection, ByRef GeneralSoilStrata As StageListHelpers.StageSettings, ByRef CPT_dataRC As BoringHelpers.Boring, ByRef DCP_Boring As List(Of EarthPressure.SoilLayer2), ByRef Boring_M As SoilCodeDefaults.SoilCodeSet, ByRef SPTBR As SptAnalysis.SPT_Bearing_Analysis, ByRef Boring_Ftop As Double, ByRef StartElevation As Double, ByVal nSection As Double, ByVal SurfaceEL As Double, ByRef UseEs As Boolean, ByRef writeGraph As Boolean, ByRef nAvg10 As Double, ByRef nAvgEs As Double, ByRef AverageQult As Double, ByRef SXR As FormulaFormatting.FractionBuilder, ByRef N_DES As Integer, ByRef AvgFS As Double, ByRef General_SPTColIndex As CountryLookup.ProjectModel) As Double
            ' Assigning nSection to an Integer rounds half to even (4.5 gives 4), while dEL
            ' divides by the unrounded value. SurfaceEL 10 and nSection 4 give dEL 2.5 and five
            ' samples, i = 0 to 4.
            Dim nSect As Integer = nSection, dZ(), EL(), L(), Fb() As Double
            ReDim dZ(nSect), EL(nSect), L(nSect), Fb(nSect)
            Dim dEL As Double = SurfaceEL / nSection
            ' The depth into the sounding grows by dEL per sample from dZT, while the soil lookup
            ' below uses elevation Boring_Ftop - i × dEL, so both move down together.
            Dim dZT As Double = CPT_dataRC.EL(0) - Boring_Ftop
            Dim nSoils As New EarthPressure.SoilLayer2(False)
            '-----------------------------------
            Dim E As Double, fi As Double, Qpt As Double, Qf As Double, rEur As Double, Ud As Double, Qtip As Double, Npt As Double
            Dim WaterLevel As Double = FlowBoundaryHelpers.Water_EL(DCP_Unit, StartElevation, Stratum, 0)
            Ud = FlowBoundaryHelpers.Water_U(DCP_Unit, Stratum.Stages(DCP_Unit).WaterData, StartElevation, Boring_Ftop, Stratum.ProjectInfo.UnitSystem, Stratum.ProjectInfo, Stratum)
            ' Computed once at the top; it is recomputed per sample only when writeGraph is set
            ' and i > 0, so otherwise every sample reuses this value.
            Qtip = SurfaceCalculations.SVE(DCP_Unit, StartElevation, Boring_Ftop, WaterLevel, Ud, CPT_dataRC, False, Stratum.ProjectInfo.UnitSystem, DCP_Boring, Stratum, True, UseEs, Boring_M, False, General_SPTColIndex)
            '------------------for end bearing-------
            Dim qLimit As Double = BinaryResources.GetDouble(485)
            Dim FHWA_SandBearing As New FhwaPileCapacity.FhwaCalculator
            '---------------------------------
            AverageQult = 3
            For i As Integer = 0 To nSect
                EL(i) = dZT + i * dEL
                dZ(i) = GetN10atDepth(EL(i))
                nSoils = UnitConversions.SoilAt_XYZ(DCP_Unit, StartElevation, Boring_Ftop - i * dEL, GeneralSoilStrata, CPT_dataRC, DCP_Boring, Boring_M, False, Stratum, UseEs, False, False)
                rEur += nSoils.EurRatio
                '-----if water below fill side in sampler
                If writeGraph And i > 0 Then
                    Ud = FlowBoundaryHelpers.Water_U(DCP_Unit, Stratum.Stages(DCP_Unit).WaterData, StartElevation, Boring_Ftop - i * dEL, Stratum.ProjectInfo.UnitSystem, Stratum.ProjectInfo, Stratum)
                    Qtip = SurfaceCalculations.SVE(DCP_Unit, StartElevation, Boring_Ftop - i * dEL, WaterLevel, Ud, CPT_dataRC, True, Stratum.ProjectInfo.UnitSystem, DCP_Boring, Stratum, True, UseEs, Boring_M, False, General_SPTColIndex)
                End If
                E = EarthPressure.SoilModel_ReturnE(nSoils, Qtip, False)
                ' On a single-line If, every colon-separated statement after Then runs only when
                ' the flag is set. The depth FT is clamped at 0, and the modulus comes from
                ' General_SPTColIndex's record at Stratum.SPTindex, not from this record.
                If GeneralSoilStrata.GeneralInfo.Soil_EstimateE_FromSPT Then Dim YS As Integer = 0 : Dim FT As Double = SurfaceCalculations.Y_SurfaceGeneral(YS, StartElevation, Stratum) - Boring_Ftop : FT = Math.Max(FT, 0) : E = General_SPTColIndex.SptRecords(Stratum.SPTindex).SetElasticityAtElevation(FT, nSoils, Qtip, Boring_M)
                ' For example, E = 1000 with Poisson ratio 0.3 gives 1000 / 0.975 ≈ 1025.6.
                fi = E / (0.75 * (1 + nSoils.PoissonRatio))
                Qpt += E
                Qf += fi
                L(i) = SPTBR.ParameterA(nSoils.SoilType)
                ' For example, ParameterA 2, count 10 and UnitFactor 0.5 give Fb = 10.
                Fb(i) = L(i) * dZ(i) * SPTBR.UnitFactor
                '--Report-----------------------------------------------------------------------------------------------------------------------
                Call SXR.Add_ThreeParameterMultiply(ft_Layer & " #" & SensitivePileNumber, ft_Elevation & " = " & Math.Round(EL(i), 2), GeometryHelpers.ConfigTextOne, ft_ToEstimate & ft_End_Bearing_Lowest_N10B & fs_g, ft_RequiresMinimum, "", GeometryHelpers.ConfigTextOne, "", Math.Round(L(i), 2), Math.Round(dZ(i), 2), Math.Round(SPTBR.UnitFactor, 15), Math.Round(Fb(i), 2), CountryLookup.Project3D.GeneralInfo.UnitName)

                If SPTBR.CapQmaxFlag(nSoils.SoilType) Then
                    If SPTBR.Qmax(nSoils.SoilType) < Fb(i) Then
                        Call SXR.Add_SimpleEqual(ft_Layer & " #" & SensitivePileNumber, ft_ExceedesMaximum, Math.Round(SPTBR.Qmax(nSoils.SoilType), 2), CountryLookup.Project3D.GeneralInfo.UnitName & ft_per_s_ft)
                        Fb(i) = SPTBR.Qmax(nSoils.SoilType)
                    End If
                End If
                '------------------end bearing

                If N_DES = BinaryResources.GetInt(17) AndAlso (nSoils.SoilType = 0 Or nSoils.SoilType = 3) AndAlso (nSoils.PercentFines >= 0 And nSoils.WellGradedPercent >= 0) Then
                    Npt = dZ(i)
                    Fb(i) = FHWA_SandBearing.FHWA_DDpiles_Qbearing_N60_SandsSilts(Npt, CountryLookup.Project3D.GeneralInfo, nSoils)
                    Call SXR.Add_SimpleEqual(ft_Layer & " #" & SensitivePileNumber, ft_PY_Qp, CStr(Math.Round(Fb(i), 2)), CountryLookup.Project3D.GeneralInfo.UnitName & ft_kips_Per_Square)
                End If
                ' Only the last sample below qLimit is kept, and it is kept as its blow count, not
                ' its bearing.
                If Fb(i) < qLimit Then AverageQult = dZ(i)

                '------------------for end bearing--------
            Next
            ' Each average divides by nSect + 1, the number of samples.
            nAvg10 = Qpt / (1 + nSect) : nAvgEs = Qf / (1 + nSect)
            AvgFS = rEur / (1 + nSect)
            Return GeometryHelpers.Array_FindMin(Fb)

        End Function
        '================================================================================================================================================================
        Public Function GetAverageBearingPressure(ByRef DCP_Unit As Integer, ByRef Stratum As SummaryTableBuilder.DesignSection, ByRef GeneralSoilStrata As StageListHelpers.StageSettings, ByRef CPT_dataRC As BoringHelpers.Boring, ByRef DCP_Boring As List(Of EarthPressure.SoilLayer2), ByRef Boring_M As SoilCodeDefaults.SoilCodeSet, ByRef SPTBR As SptAnalysis.SPT_Bearing_Analysis, ByRef Boring_Ftop As Double, ByRef StartElevation As Double, ByVal nSection As Double, ByVal SurfaceEL As Double, ByRef UseEs As Boolean, ByRef writeGraph As Boolean, ByRef nAvg10 As Double, ByRef nAvgEs As Double, ByRef AverageQult As Double, ByRef SXR As FormulaFormatting.FractionBuilder, ByRef N_DES As Integer, ByRef AvgFS As Double, ByRef General_SPTColIndex As CountryLookup.ProjectModel) As Double
            ' Uses the same sampling as GetLowBearingPressure, but converts each count with
            ' NSPT_FromDCP and averages the results into AverageQult. The result comes from
            ' ReturnQult, using the soil type of the last (deepest) sample, ze, and the Qtip at
            ' the top (QTs); no per-sample bearing is formed.
            Dim nSect As Integer = nSection, N60s(), dZ(), EL() As Double
            ReDim N60s(nSect), dZ(nSect), EL(nSect)
            Dim dEL As Double = SurfaceEL / nSection
            Dim dZT As Double = CPT_dataRC.EL(0) - Boring_Ftop
            Dim nSoils As New EarthPressure.SoilLayer2(False)
            '-----------------------------------
            Dim E, Fi2, E_Spr, ze, Qf, rEur, Ud, Qtip As Double
            Dim WaterLevel As Double = FlowBoundaryHelpers.Water_EL(DCP_Unit, StartElevation, Stratum, 0)
            Ud = FlowBoundaryHelpers.Water_U(DCP_Unit, Stratum.Stages(DCP_Unit).WaterData, StartElevation, Boring_Ftop, Stratum.ProjectInfo.UnitSystem, Stratum.ProjectInfo, Stratum)
            Qtip = SurfaceCalculations.SVE(DCP_Unit, StartElevation, Boring_Ftop, WaterLevel, Ud, CPT_dataRC, False, Stratum.ProjectInfo.UnitSystem, DCP_Boring, Stratum, True, UseEs, Boring_M, False, General_SPTColIndex)
            ' QTs keeps the first Qtip, because Qtip may be recomputed in the loop.
            Dim QTs As Double = Qtip
            Dim SPTBearingResult As New CalculationModule2.StressCalculator
            AverageQult = 3
            For i As Integer = 0 To nSect
                EL(i) = dZT + i * dEL
                dZ(i) = GetN10atDepth(EL(i))
                nSoils = UnitConversions.SoilAt_XYZ(DCP_Unit, StartElevation, Boring_Ftop - i * dEL, GeneralSoilStrata, CPT_dataRC, DCP_Boring, Boring_M, False, Stratum, UseEs, False, False)
                ' dZ(i) is a Double passed to an Integer ByRef parameter, so it is first rounded
                ' half to even (12.5 gives 12), and the converted count is an Integer.
                N60s(i) = NSPT_FromDCP(nSoils.SoilType, dZ(i))
                rEur += nSoils.EurRatio
                '-----if water below fill side in sampler
                If writeGraph And i > 0 Then
                    Ud = FlowBoundaryHelpers.Water_U(DCP_Unit, Stratum.Stages(DCP_Unit).WaterData, StartElevation, Boring_Ftop - i * dEL, Stratum.ProjectInfo.UnitSystem, Stratum.ProjectInfo, Stratum)
                    Qtip = SurfaceCalculations.SVE(DCP_Unit, StartElevation, Boring_Ftop - i * dEL, WaterLevel, Ud, CPT_dataRC, True, Stratum.ProjectInfo.UnitSystem, DCP_Boring, Stratum, True, UseEs, Boring_M, False, General_SPTColIndex)
                End If
                E = EarthPressure.SoilModel_ReturnE(nSoils, Qtip, False)
                ' FT, and so ze, does not depend on i, so every sample and the final ReturnQult
                ' get the same clamped depth.
                Dim FT As Double = SurfaceCalculations.Y_SurfaceGeneral(0, StartElevation, Stratum)
                ze = FT - Boring_Ftop : ze = Math.Max(ze, 0)

                If GeneralSoilStrata.GeneralInfo.Soil_EstimateE_FromSPT Then E = SetElasticityAtElevation(ze, nSoils, Qtip, Boring_M)

                E_Spr = E / (0.75 * (1 + nSoils.PoissonRatio))
                Fi2 += E
                Qf += E_Spr
            Next
            nAvg10 = Fi2 / (1 + nSect) : nAvgEs = Qf / (1 + nSect)
            AvgFS = rEur / (1 + nSect)
            AverageQult = GeometryHelpers.Array_FindAverage(N60s)
            ' nSoils here is the soil of the last sample from the loop.
            Return SPTBearingResult.ReturnQult(nSoils.SoilType, AverageQult, Stratum.ProjectInfo, Stratum.Stages(DCP_Unit).GeneralInfo.CPT_fs_PercentToUpper, ze, QTs)
        End Function
        '============================-------
        Public Function MaxN10() As Double
            Dim nc As Integer = Points.Count - 1
            '----------------------------
            For i As Integer = 0 To nc
                MaxN10 = Math.Max(MaxN10, Points(i).BlowCount)
            Next
        End Function

        ''' <summary>
        ''' Starts from the stratum's own friction angle. It replaces that angle only for soil types
        ''' other than 1 and 5 with XDist &gt; 0, using the method numbered by BearingLayer; method
        ''' 7 and unknown numbers fall through the Select and keep the stratum angle. Through ByRef
        ''' it also returns the raw count in GraphEl, the converted count in FHWA_BearingWt and Nc,
        ''' and Qc.
        ''' </summary>
        Public Function SetFrictionAtElevation(ByRef Z As Double, ByRef Stratum As EarthPressure.SoilLayer2, ByRef XDist As Double, ByRef General_Friction As SoilCodeDefaults.SoilCodeSet, ByRef BearingLayer As Integer, ByRef Use_Gradation As Boolean, ByRef MyUnitsAnalysis As ProjectInfoHelper.ProjectInfo2, ByRef SXR As FormulaFormatting.FractionBuilder, ByRef FHWA_BearingWt As Double, ByRef Nc As Double, ByRef Qc As Double, ByRef Layer_Num As Integer, ByRef GraphEl As Double) As Double
            SetFrictionAtElevation = Stratum.FrictionAngle
            Dim NC2 As Integer = Points.Count
            ' An empty list returns the stratum angle before GetN10atDepth is reached.
            If NC2 = 0 Then Exit Function
            '-------------------------------
            Dim n10 As Double = GetN10atDepth(Z) : GraphEl = n10
            ' Floors the count at 16: a raw 9 becomes 16, and a raw 20 stays 20.
            n10 = Math.Max(GraphEl, 16)
            Call SXR.Add_SimpleEqual(ft_Layer & " #" & SensitivePileNumber, ft_Blow_Count_at_Elevation & " = ", Math.Round(n10, 0), ft_Elevation & " = " & Math.Round(Z, 2) & CountryLookup.GeneralInfo().Panel)
            ' The Double count is rounded to an Integer on the way into NSPT_FromDCP.
            n10 = NSPT_FromDCP(Stratum.SoilType, n10)
            FHWA_BearingWt = n10 : Nc = n10
            NC2 = BearingLayer
            ' Forces method 7 for cohesionless type 4 soil with zero cohesion when Layer_Num is 7
            ' and a method was chosen.
            If Layer_Num = BoringPile_Bearing_Always AndAlso (Stratum.SoilType = es_Granular_Cohesionless And Stratum.Cohesion = 0) AndAlso NC2 > 0 Then NC2 = BoringPile_Bearing_Always
            ' For example, a count of 20 with nEfficiency 60 gives Qc = 20 × 60 / 89 ≈ 13.48.
            Qc = n10 * nEfficiency / 89
            If Stratum.SoilType <> 1 And _
               Stratum.SoilType <> es_Cohesive_Clay_organic Then
                Call SXR.Add_SimpleEqual(ft_Layer & " #" & SensitivePileNumber, ft_NqSPt & " = ", Math.Round(n10, 2), ft_Elevation & " = " & Math.Round(Z, 2) & CountryLookup.GeneralInfo().Panel)
                If XDist > 0 Then
                    Select Case NC2
                        Case BoringPile_FS_on_Sand_Coef_and_Ks_LiaoWhitman
                            Dim N60 As Double = 88
                            If MyUnitsAnalysis.UnitSystem <> 3 Then N60 *= UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(MyUnitsAnalysis.UnitSystem - 1).SectionModulus
                            Dim EstN60 As Double = EarthPressure.Soil_EST_N60_LiaoWhitman(n10, XDist, nEfficiency, CountryLookup.Project3D.GeneralInfo.UnitSystem, N60, SXR)
                            SetFrictionAtElevation = MODsoils.EstimateFrictionFromSPT(EstN60, XDist, CountryLookup.Project3D.GeneralInfo, Use_Gradation)
                        Case BoringPile_FS_on_Sand_Ftc
                            SetFrictionAtElevation = EarthPressure.EstimateFrictionFromSPT_Ftc(n10, XDist, CountryLookup.Project3D.GeneralInfo, Use_Gradation, SXR)
                        Case BoringPile_FS_on_Sand_Ks_Kullhawy
                            Dim N60 As Double = 88 : Dim Est As Double = EarthPressure.Soil_EST_N60_LiaoWhitman(n10, XDist, nEfficiency, CountryLookup.Project3D.GeneralInfo.UnitSystem, N60, SXR)
                            SetFrictionAtElevation = EarthPressure.EstimateFrictionFromSPT_KullhawyChen_2007(Est,
                            Use_Gradation, SXR)
                        Case BoringPile_FS_on_Sand_Mayne ' Mayne
                            SetFrictionAtElevation = EarthPressure.Soil_EST_FR_Sand_Nspt(n10)
                            ' Type 3 scales the angle by 0.25 and gradation by a further 0.8, so
                            ' 32 becomes 8, then 6.4.
                            If Stratum.SoilType = 3 Then SetFrictionAtElevation *= 0.25
                            If Use_Gradation Then SetFrictionAtElevation *= 0.8
                        Case BoringPile_FS_on_Sand_Min_Kullhawy_Mayne 'minimum {kullhawy, Mayne}
                            Dim QSand As Double = EarthPressure.Soil_EST_FR_Sand_Nspt(n10)
                            If Stratum.SoilType = 3 Then QSand *= 0.25
                            If Use_Gradation Then QSand *= 0.8
                            Dim N60 As Double = 88 : Dim Est As Double = EarthPressure.Soil_EST_N60_LiaoWhitman(n10, XDist, nEfficiency, CountryLookup.Project3D.GeneralInfo.UnitSystem, N60, SXR)
                            Dim FS_Kullhawy As Double = EarthPressure.EstimateFrictionFromSPT_KullhawyChen_2007(Est, Use_Gradation, SXR)

                            ' Takes the smaller estimate plus a tenth of the gap, so 30 and 34
                            ' give 30 + 0.4 = 30.4.
                            Dim Blend As Double = 0.1
                            SetFrictionAtElevation = Math.Min(FS_Kullhawy, QSand) + Blend * Math.Abs(FS_Kullhawy - QSand)

                        Case BoringPile_FS_on_Sand_IGM_Friction
                            SetFrictionAtElevation = EarthPressure.Estimate_IGM_FrictionAngle_FHWA_1999(Qc, XDist, CountryLookup.Project3D.GeneralInfo, Not Use_Gradation)
                    End Select
                    ' Applied after whichever method ran, including the fall-through that kept the
                    ' stratum angle, and only when F_Fr is positive and not 1.
                    If General_Friction.Cases(0).F_Fr <> 1 And General_Friction.Cases(0).F_Fr > 0 Then
                        Dim f0d As Double = SetFrictionAtElevation, K As Double = 1
                        If Not Use_Gradation Then f0d = SetFrictionAtElevation * 0.9 / 89 : K = 189
                        SetFrictionAtElevation = Math.Atan(Math.Tan(f0d) / General_Friction.Cases(0).F_Fr) * K
                    End If
                End If
            End If
        End Function
        '--------------------------
        Public Function SetUndrainedStrengthAtElevation(ByRef Z As Double, ByRef Stratum As EarthPressure.SoilLayer2, ByRef XDist As Double, ByRef General_Friction As SoilCodeDefaults.SoilCodeSet, ByRef SXR As FormulaFormatting.FractionBuilder, ByRef GraphEl As Double) As Double
            Dim n10 As Double = GetN10atDepth(Z), Suc As Double
            GraphEl = n10
            If Stratum.SoilType = 1 And _
                n10 > 0 Then
                Call SXR.Add_SimpleEqual(ft_Layer & " #" & SensitivePileNumber, ft_NqSPt & " = ", Math.Round(
                n10, 2), ft_Elevation & " = " & Math.Round(Z, 2) & CountryLookup.GeneralInfo().Panel)
                ' For type 1, the conversion adds 2 to the count.
                n10 = NSPT_FromDCP(Stratum.SoilType, n10)
                Call SXR.Add_SimpleEqual(ft_Layer & " #" & SensitivePileNumber, ft_Nc_Blows_Under_Layer & " = ", Math.Round(n10, 2), ft_Elevation & " = " & Math.Round(Z, 2) & CountryLookup.GeneralInfo().Panel)
                Suc = EarthPressure.Soil_EST_Su_Nspt_KSF(n10, CountryLookup.Project3D.GeneralInfo.UnitSystem, SXR)
                If General_Friction.Cases(0).F_Su <> 1 Then
                    Dim SU0 As Double = Suc
                    Suc = Suc / General_Friction.Cases(0).F_Su
                    Call SXR.Add_TwoParameterFractionExtended(ft_Layer & " #" & SensitivePileNumber, ft_SiN & fr_Open_Parenthesis & ft_EL & ft_UnitConvert & "=", ft_Layer & " #" & SensitivePileNumber, ft_per_s_ft, "", fr_Open_Parenthesis, fr_Close_Parenthesis, "", Math.Round(Suc, 2), CountryLookup.Project3D.GeneralInfo.UnitName, Math.Round(SU0, 2), 0, 0, Math.Round(General_Friction.Cases(0).F_Su, 2))
                End If
            End If
            Return Suc
        End Function
        '--------------------------
        Public Function SetElasticityAtElevation(ByRef Z As Double, ByRef Stratum As EarthPressure.SoilLayer2, ByRef XDist As Double, ByRef General_Friction As SoilCodeDefaults.SoilCodeSet) As Double
            Dim Eu As Double = Stratum.ElasticModulus
            Dim n10 As Double = GetN10atDepth(Z)
            '-------------------------------------------------------------------------
            Select Case Stratum.SoilType
                Case 0
                    Dim coE As Double = BinaryResources.GetDouble(103)
                    Eu = Math.Min(EarthPressure.Soil_EST_E_RandolphNSPT(n10, coE, CountryLookup.Project3D.GeneralInfo.UnitSystem), EarthPressure.Soil_EST_E_DApollonia1970(n10, CountryLookup.Project3D.GeneralInfo.UnitSystem))
                Case 3
                    Eu = EarthPressure.Soil_EST_E_BowlesSandGravel2(n10, CountryLookup.Project3D.GeneralInfo.UnitSystem)
                Case 2
                    Eu = EarthPressure.Soil_EST_E_BowlesSiltySand(n10, CountryLookup.Project3D.GeneralInfo.UnitSystem)
                    ' For fines strictly between 0 and 88, the weight xSand = fines / 88 goes to
                    ' the silty-sand value and the rest to Es1; fines 22 gives 0.25 × Eu + 0.75 ×
                    ' Es1.
                    If Stratum.PercentFines > 0 And Stratum.PercentFines < 88 Then
                        Dim coE As Double = BinaryResources.GetDouble(103)
                        Dim Es1 As Double = EarthPressure.Soil_EST_E_RandolphNSPT(n10, coE, CountryLookup.Project3D.GeneralInfo.UnitSystem), Es2 As Double = EarthPressure.Soil_EST_E_DApollonia1970(n10, CountryLookup.Project3D.GeneralInfo.UnitSystem)
                        Dim xSand As Double = Stratum.PercentFines / 88
                        Eu = Eu * xSand + Es1 * (1 - xSand)
                    End If
                Case 4
                    Eu = EarthPressure.Soil_EST_E_BowlesSandGravel1(n10, CountryLookup.Project3D.GeneralInfo.UnitSystem)
                Case 1
                    Eu = EarthPressure.Soil_EST_E_RandolphNSPT(n10, 0.1, CountryLookup.Project3D.GeneralInfo.UnitSystem)
                Case 5
            End Select
            Return Eu
        End Function
        '------ESTIMATE elasticity from SPT CORRELATiON----------
        Public Function SetElasticityFromSPT(ByRef s_Group As Integer, ByRef NC As Double, ByRef General_Friction As ProjectInfoHelper.ProjectInfo2) As Double
            SetElasticityFromSPT = 0
            Dim n10 As Double = NC
            '---------------------------------------------------------------------------------------
            Select Case s_Group
                Case 0
                    Dim coE As Double = BinaryResources.GetDouble(103)
                    Dim Eu = Math.Min(EarthPressure.Soil_EST_E_RandolphNSPT(n10, coE, CountryLookup.Project3D.GeneralInfo.UnitSystem), EarthPressure.Soil_EST_E_DApollonia1970(n10, CountryLookup.Project3D.GeneralInfo.UnitSystem))
                    Return Eu
                Case 3
                    Return EarthPressure.Soil_EST_E_BowlesSandGravel2(n10, CountryLookup.Project3D.GeneralInfo.UnitSystem)
                Case 2
                    Return EarthPressure.Soil_EST_E_BowlesSiltySand(n10, CountryLookup.Project3D.GeneralInfo.UnitSystem)
                Case 4
                    Return EarthPressure.Soil_EST_E_BowlesSandGravel1(n10, CountryLookup.Project3D.GeneralInfo.UnitSystem)
                Case 1
                    Return EarthPressure.Soil_EST_E_RandolphNSPT(n10, 0.1, CountryLookup.Project3D.GeneralInfo.UnitSystem)
            End Select
            Return 0
        End Function
        '-----------------------------
        Public Sub SetLateralAnalysisParametersAtElevation(ByRef CurrentSoil As EarthPressure.SoilLayer2, ByRef Unit_System As Integer)
            Select Case CurrentSoil.SoilType
                Case 0 : CurrentSoil.kReese = EarthPressure.Estimate_KreeseFromFrictionAngle(CurrentSoil.FrictionAngle, 0, Unit_System)
                Case 3 : CurrentSoil.kReese = EarthPressure.Estimate_KreeseFromFrictionAngle(CurrentSoil.FrictionAngle, 0, Unit_System)
                Case 2 : CurrentSoil.kReese = EarthPressure.Estimate_KreeseFromFrictionAngle(CurrentSoil.FrictionAngle, 0, Unit_System)
                Case 4 : CurrentSoil.kReese = EarthPressure.Estimate_KreeseFromFrictionAngle(CurrentSoil.FrictionAngle, 0, Unit_System)
                Case 1 : CurrentSoil.e50 = EarthPressure.Estimate_e50_FromSu(CurrentSoil.UndrainedShearStrength, Unit_System)
                Case 5
                Case Else
            End Select
        End Sub

        ''' <summary>
        ''' Removes entry i by calling each later record's CopyTo on the slot before it, then
        ''' shrinking the array. With upper bound 3 and i = 1, records 2 and 3 copy into slots 1 and
        ''' 2, and the bound becomes 2. A one-element array becomes Nothing. ReDim Preserve makes a
        ''' new array, which reaches the caller because Strt is ByRef.
        ''' </summary>
        Public Sub RemoveAt(ByRef i As Integer, ByRef Strt() As SptAnalysis.BoringRecord)
            Dim j As Integer
            If Strt Is Nothing Then Exit Sub
            Dim nc As Integer = Strt.GetUpperBound(0)
            If nc = 0 Then Strt = Nothing : Exit Sub
            For j = i To nc - 1 : Strt(j + 1).CopyTo(Strt(j)) : Next
            ReDim Preserve Strt(nc - 1)
        End Sub
        '---------------------------------------------

        Public Function SetOCRatElevation(ByRef Z As Double, ByRef Stratum As EarthPressure.SoilLayer2, ByVal GroupDepth As Double, ByRef nSPTOut As Double, ByRef nSPTLimit As Double) As Double
            '----------------------------
            Dim n10 As Double = GetN10atDepth(Z), OCR As Double
            '---convert
            nSPTOut = NSPT_FromDCP(Stratum.SoilType, n10)
            Dim p As Double, gd As Double
            p = Q27PrecastStandards
            If CountryLookup.GeneralInfo().UnitSystem > 1 Then p *= 8.3451
            ' gd keeps the depth as passed in; GroupDepth is ByVal, so the floor below affects
            ' only this call.
            gd = GroupDepth
            GroupDepth = Math.Max(GroupDepth, Stratum.UnitWeightDry * CountryLookup.GeneralInfo().Gap * p)
            OCR = EarthPressure.Estimate_OCR_FrictionalSoils_Mayne_SPT(nSPTOut, Stratum, GroupDepth, CountryLookup.Project3D.GeneralInfo)
            nSPTOut = EarthPressure.SPT_N1_60(Stratum, nSPTOut, GroupDepth, CountryLookup.Project3D.GeneralInfo)
            If nSPTLimit <> gd Then
                If nSPTLimit > 0 And gd > 0 Then
                    OCR *= gd / nSPTLimit
                End If
            End If
            OCR = Math.Max(OCR, 1)
            Return OCR
        End Function
        '=========================================================
        Public Function GetAverageN10from_EL1_To_EL2(ByRef cvLOC As BoringHelpers.Boring, ByRef EL1 As Double, ByRef EL2 As Double) As Double
            Dim nSect As Integer = 16, n10 As Double, Zn As Double, ZTop As Double = cvLOC.Layers(0).EL
            Dim Nv As New List(Of Double), AvgV As Double
            For i As Integer = 0 To nSect
                Zn = EL1 + (EL2 - EL1) * i / nSect
                n10 = GetN10atDepth(ZTop - Zn)
                If n10 >= 0 Then
                    Nv.Add(n10)
                End If
            Next
            '-------------------------
            If Nv.Count = 0 Then GetAverageN10from_EL1_To_EL2 = 3 : Exit Function
            For i As Integer = 0 To Nv.Count - 1
                AvgV += Nv(i)
            Next
            AvgV /= Nv.Count
            Return AvgV
        End Function
        '-------------------------------------------------
        '-----------------N10 to SPT CONVERSION------------------
        '---------------------------------------------------------------
        Public Function NSPT_FromDCP(ByRef _StrataSoilType As Integer, ByRef N10 As Integer) As Integer
            Const fc As Double = 0.85
            Select Case TYPE
                Case KindSpt
                    Select Case _StrataSoilType
                        Case 1
                            Return N10 + 2
                        Case Else
                            Return CInt(0.8 * fc * N10)
                    End Select
                Case Else
                    Select Case _StrataSoilType
                        Case 1
                            Return N10 + 2
                        Case Else
                            Return CInt(0.8 * fc * N10)
                    End Select
            End Select
        End Function
    End Class
End Module
