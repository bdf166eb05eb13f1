' Stores penetrometer soundings as depth-ordered lists of readings and turns them into soil design
' parameters. Each DCP_Record holds points that pair a depth Z with a blow count N10. The record
' can be cloned, written to and read from XML, converted between units, imported from a
' tab-delimited file and plotted. GetN10atDepth picks the N10 of the nearest point and is the
' entry point for all depth lookups. NSPT_FromDCP turns that N10 into an SPT-style count, which
' feeds the friction, undrained strength, modulus, OCR and bearing-pressure correlations. Every
' lookup assumes the points are sorted by ascending Z and that at least one point exists.
Option Explicit On

Module MOD_DCP

    ''' <summary>
    ''' One reading: Z is the depth that GetN10atDepth compares against, and N10 is the blow count
    ''' recorded there.
    ''' </summary>
    Public Class DCP_Point
        Public Z As Double
        Public N10 As Integer
        Sub New()
        End Sub

        ''' <summary>
        ''' Copies both fields into a new instance, so later edits to the copy never reach the
        ''' source point.
        ''' </summary>
        Public Function Clone() As DCP_Point
            Dim NP As New DCP_Point
            NP.Z = Me.Z
            NP.N10 = Me.N10
            Return NP
        End Function
        ''' <summary>
        ''' Builds a new list of cloned points, so the returned list shares no point objects with L;
        ''' L itself is only read.
        ''' </summary>
        Public Shared Function CloneList(ByRef L As List(Of DCP_Point)) As List(Of DCP_Point)
            Dim Lout As New List(Of DCP_Point)
            For Each M In L
                Lout.Add(M.Clone)
            Next
            Return Lout
        End Function
        ''' <summary>
        ''' Wraps the points in an element named GENNAME that carries the given ID. Each point is
        ''' written with its zero-based list position as its ID, so the first point gets ID 0.
        ''' </summary>
        Public Shared Sub WriteXMLLIST(ByRef w As System.Xml.XmlWriter, ByRef L As List(Of DCP_Point), ByRef ID As String, Optional GENNAME As String = "DCP_PointList")
            w.WriteStartElement(GENNAME) : w.WriteAttributeString("ID", ID)
            Dim I As Integer = -1
            For Each M In L
                I += 1
                M.WriteToXML(w, I)
            Next
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Z and N10 go to text through VB's implicit conversion, and ReadXML converts them back
        ''' the same way, so both sides use the current culture's number format.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement("DCP_Point") : w.WriteAttributeString("ID", ID)
            w.WriteElementString("Z", Z)
            w.WriteElementString("N10", N10)
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Element names it does not recognise are ignored, and a missing element leaves the
        ''' field's current value. Text that cannot convert to a number raises an exception.
        ''' </summary>
        Public Sub ReadXML(ByRef wn As Xml.XmlNodeList)
            For Each chnode As Xml.XmlNode In wn
                Select Case chnode.LocalName
                    Case "Z" : Z = chnode.InnerText
                    Case "N10" : N10 = chnode.InnerText
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Appends to P without clearing it first and reads only children named DCP_Point. The ID
        ''' attribute written by WriteXMLLIST is not read back, so the order of the elements alone
        ''' sets the list order.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef wn As Xml.XmlNodeList, ByRef P As List(Of DCP_Point))
            For Each wN1 As Xml.XmlNode In wn
                Select Case wN1.LocalName
                    Case "DCP_Point"
                        Dim FN As New DCP_Point
                        FN.ReadXML(wN1.ChildNodes)
                        P.Add(FN)
                End Select
            Next
        End Sub
    End Class

    ''' <summary>
    ''' One sounding. It holds header data, a point list DP and a TYPE that selects the branch
    ''' NSPT_FromDCP uses; TYPE_DHP and TYPE_DHSP are the two named values.
    ''' </summary>
    Public Class DCP_Record
        Public Name As String
        Public MyDate As Date
        Public MyOperator As String
        Public MyCompany As String
        Public WaterEL As Double
        ''' <summary>
        ''' A percentage: SetFrictionAtElevation divides it by 60 to scale counts, and it is passed
        ''' to the energy correction.
        ''' </summary>
        Public nEfficiency As Double
        Public TopEL As Double
        Public DP As New List(Of DCP_Point)
        Public TYPE As Integer
        Public Const TYPE_DHP As Integer = 0
        Public Const TYPE_DHSP As Integer = 1

        ''' <summary>
        ''' Seeds DP with one point at Z = 0.1 and N10 = 0, so GetN10atDepth never meets an empty
        ''' list on a new record. Because ReadFromXML and ImportFromTabFile append to DP, this seed
        ''' point stays first in records built through them.
        ''' </summary>
        Sub New()
            MyDate = Today
            MyOperator = ""
            DP.Clear()
            DP.Add(New DCP_Point)
            DP(0).Z = 0.1
            DP(0).N10 = 0
            nEfficiency = 70
            TopEL = 0.0#
        End Sub


        ''' <summary>
        ''' Every failing assignment is skipped silently because of On Error Resume Next. S2 is
        ''' passed ByRef, so a Nothing target is replaced by a new record the caller receives. TYPE
        ''' is not among the copied fields, so S2 keeps its own value.
        ''' </summary>
        Public Sub CopyTo(ByRef S2 As DCP_Record)

            On Error Resume Next
            If S2 Is Nothing Then S2 = New DCP_Record
            S2.Name = Me.Name
            S2.MyDate = Me.MyDate
            S2.MyOperator = MyOperator
            S2.MyCompany = MyCompany
            S2.WaterEL = WaterEL
            S2.nEfficiency = nEfficiency
            S2.TopEL = TopEL


            ' DP is reset first, so when this record's DP is Nothing the target ends with an empty
            ' list rather than sharing or keeping old points.
            S2.DP = New List(Of DCP_Point)
            If Me.DP IsNot Nothing Then
                Dim NP As Integer = Me.DP.Count - 1
                S2.DP = DCP_Point.CloneList(Me.DP)
            End If
        End Sub
        ''' <summary>
        ''' WaterEL is not among the written elements, so a record read back keeps the WaterEL the
        ''' constructor left. Only the date part of MyDate is written, as an OLE Automation number.
        ''' The points go under a PointData element with the ID "List".
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement("DCP_Record")
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("Name", Name)
            w.WriteElementString("MyDate", MyDate.Date.ToOADate)
            w.WriteElementString("MyOperator", MyOperator)
            w.WriteElementString("MyCompany", MyCompany)
            w.WriteElementString("nEfficiency", nEfficiency)
            w.WriteElementString("TopEL", TopEL)
            w.WriteElementString("TYPE", TYPE)
            If Me.DP IsNot Nothing Then
                Dim IP As Integer = Me.DP.Count - 1
            End If
            DCP_Point.WriteXMLLIST(w, Me.DP, "List", "PointData")
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Element names it does not recognise are ignored. PointData points are appended to the
        ''' existing DP, so they follow any points already there, such as the constructor's seed.
        ''' </summary>
        Public Sub ReadFromXML(ByRef XL As Xml.XmlNode)
            For Each M As Xml.XmlNode In XL.ChildNodes
                Select Case M.LocalName

                    Case "Name"
                        Name = M.InnerText
                    Case "MyDate"
                        ' The text converts implicitly to Double with the current culture,
                        ' matching how WriteToXML produced it. FromOADate then rebuilds the date.
                        Dim SD As Double = M.InnerText
                        MyDate = Date.FromOADate(SD)
                    Case "MyOperator"
                        MyOperator = M.InnerText
                    Case "MyCompany"
                        MyCompany = M.InnerText

                    Case "nEfficiency"
                        nEfficiency = M.InnerText
                    Case "TopEL"
                        TopEL = M.InnerText
                    Case "TYPE"
                        TYPE = M.InnerText
                    Case "PointData"
                        DCP_Point.ReadXMLlist(M.ChildNodes, Me.DP)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' A negative index is ignored. An index above DP.Count makes List.Insert throw, and the
        ''' empty Catch swallows it, so no point is added. The new point's N10 stays 0.
        ''' </summary>
        Public Sub InsertPoint(ByRef iIns As Integer, ByRef VALins As Double)
            Try
                If iIns < 0 Then Exit Sub
                Dim NP As New DCP_Point
                NP.Z = VALins
                DP.Insert(iIns, NP)
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Multiplies every length by U.L, which covers TopEL, WaterEL and each point's Z; N10 is a
        ''' count and is left unchanged. With DoRound, Z is rounded to 3 decimals and the elevations
        ''' to U.h decimals. For example, Z = 1.0 with U.L = 3.28084 becomes 3.281.
        ''' </summary>
        Public Sub ConvertUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            TopEL *= U.L
            WaterEL *= U.L
            If DP IsNot Nothing Then
                For i = 0 To DP.Count - 1
                    DP(i).Z *= U.L
                Next
                If DoRound = True Then
                    For i = 0 To DP.Count - 1
                        DP(i).Z = Math.Round(DP(i).Z, 3)
                    Next
                End If
            End If

            If DoRound = True Then
                TopEL = Math.Round(TopEL, U.h)
                WaterEL = Math.Round(WaterEL, U.h)
            End If
        End Sub


        ''' <summary>
        ''' Returns the N10 of the point nearest to D, with no interpolation. Depths outside the
        ''' range clamp to the first or last point. Example with points (1.0, 5) and (2.0, 9): D =
        ''' 1.4 is below the midpoint 1.5 and returns 5; D = 1.6 returns 9; D = 1.5 exactly returns
        ''' the smaller count, 5. The points must be in ascending Z order.
        ''' </summary>
        Public Function GetN10atDepth(ByRef D As Double) As Double
            Dim CP As Integer = DP.Count - 1
            If D >= DP(CP).Z Then Return DP(CP).N10
            If D < DP(0).Z Then Return DP(0).N10
            ' A single point was already handled by the first clamp; this line only guards the
            ' pair loop below.
            If CP = 0 Then Return DP(0).N10
            Dim ZM As Double
            For i = 0 To DP.Count - 1
                If D >= DP(i).Z And D <= DP(i + 1).Z Then
                    ZM = 0.5 * (DP(i).Z + DP(i + 1).Z)
                    If D < ZM Then Return DP(i).N10
                    If D > ZM Then Return DP(i + 1).N10
                    ' At the exact midpoint the lower of the two counts wins, which keeps the
                    ' lookup on the conservative side.
                    If D = ZM Then Return Math.Min(DP(i + 1).N10, DP(i).N10)
                    Exit For
                End If
            Next
        End Function

        ''' <summary>
        ''' Samples Steps + 1 evenly spaced depths from D to D + Dplus and passes their N10 values
        ''' to Array_FindMin. Example: D = 2, Dplus = 1 and Steps = 4 sample depths 2, 2.25, 2.5,
        ''' 2.75 and 3.
        ''' </summary>
        Public Function GetLowN10(ByRef D As Double, ByRef Dplus As Double, ByRef Steps As Integer) As Double
            Dim ND As Integer = Steps
            Dim N10(ND) As Double
            Dim DEP(ND) As Double
            Dim dDEP As Double = Dplus / Steps
            For i = 0 To ND
                DEP(i) = D + i * dDEP
                N10(i) = GetN10atDepth(DEP(i))
            Next
            Return Array_FindMin(N10)
        End Function
        ''' <summary>
        ''' Walks Steps + 1 levels downward from elevation EL over a span of Dplus. At each level it
        ''' finds the soil layer, its modulus E and shear modulus G, and a bearing pressure Ed
        ''' derived from the nearest N10; each step is logged to MyXL. E, G and EurRatio are
        ''' averaged over all levels and returned through the ByRef arguments, and the function
        ''' returns Array_FindMin of the Ed values.
        ''' </summary>
        Public Function GetLowBearingPressure(ByRef MyN As Integer,
                                               ByRef DS1 As SummaryTableBuilder.DesignSection,
                                               ByRef ST As StageListHelpers.StageSettings,
                                               ByRef MyB As BoringHelpers.Boring,
                                               ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                                               ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet,
                                               ByRef SPA As SptAnalysis.SPT_Bearing_Analysis,
                                               ByRef EL As Double, ByRef X As Double,
                                               ByVal Steps As Double, ByVal Dplus As Double,
                                               ByRef UseCustomLineMode As Boolean,
                                               ByRef OptConsiderSressChanges As Boolean,
                                               ByRef EsoilAve As Double,
                                               ByRef GsoilAve As Double,
                                               ByRef MyNSPT As Double,
                                               ByRef MyXL As FormulaFormatting.FractionBuilder,
                                               ByRef PILETYPE As Integer,
                                               ByRef rEURave As Double, ByRef P3 As CountryLookup.ProjectModel) As Double
            ' Steps arrives as a Double and is converted to Integer here, so a fractional value is
            ' rounded.
            Dim ND As Integer = Steps
            Dim N10(ND) As Double
            Dim DEP(ND) As Double
            Dim Ed(ND) As Double
            Dim LamN10(ND) As Double
            Dim dDEP As Double = Dplus / Steps
            ' Turns elevation EL into a depth below the boring's EL(1), in the same frame as Z.
            ' Example: EL(1) = 100 and EL = 92 give 8; with Dplus = 2 and Steps = 4, N10 is read
            ' at depths 8, 8.5, …, 10 while soil is taken at elevations 92, 91.5, …, 90.
            Dim DeltaZfirst As Double = MyB.EL(1) - EL
            Dim MySL As New EarthPressure.SoilLayer2
            Dim MyU As Integer
            Dim E, G, LA As Double
            Dim MYWEL As Double = FlowBoundaryHelpers.Water_EL(MyN, X, DS1)
            Dim MYW As Double = MODwater.Water_U(MyN, DS1.Stages(MyN).WaterData, X, EL, DS1.ProjectInfo.UnitSystem, DS1.ProjectInfo, DS1)
            Dim MySVE As Double = ModMain.SVE(MyN, X, EL, MYWEL, MYW, MyB, False, DS1.ProjectInfo.UnitSystem, MySoils, DS1, True, UseCustomLineMode, tempUserCode, False, P3)
            Dim EcumV, GmodCum, rEURcum As Double
            Dim WPos, WNeg As Double
            Dim NSPTminimum As Double = 1000000000.0#
            Dim LoadReduc As New FHWA_CFA_Methods

            ' -1 stays in MyNSPT unless a step in the loop assigns it.
            MyNSPT = -1
            For i = 0 To ND
                DEP(i) = DeltaZfirst + i * dDEP
                N10(i) = GetN10atDepth(DEP(i))
                MySL = ModMain.SoilAt_XYZ(MyN, X, EL - i * dDEP, ST, MyB, MySoils, tempUserCode, False, DS1, UseCustomLineMode, False, False)
                rEURcum += MySL.EurRatio
                ' Only when the option is on are pore pressure and effective stress recomputed for
                ' the deeper levels. Otherwise every level reuses the values computed at EL before
                ' the loop.
                If OptConsiderSressChanges = True And i > 0 Then
                    MYW = MODwater.Water_U(MyN, DS1.Stages(MyN).WaterData, X, EL - i * dDEP, DS1.ProjectInfo.UnitSystem, DS1.ProjectInfo, DS1)
                    MySVE = ModMain.SVE(MyN, X, EL - i * dDEP, MYWEL, MYW, MyB, True, DS1.ProjectInfo.UnitSystem, MySoils, DS1, True, UseCustomLineMode, tempUserCode, False, P3)
                End If

                E = MODsoils.SoilModel_ReturnE(MySL, MySVE, False)

                ' ELLL is the depth of EL below the ground surface at X, clamped at 0. It uses EL
                ' rather than the level of the current step, so every step passes the same depth
                ' to the SPT record.
                If ST.GeneralInfo.Soil_EstimateE_FromSPT = True Then
                    Dim ELLL As Double = ModMain.Y_SurfaceGeneral(0, X, DS1)
                    ELLL = ELLL - EL
                    ELLL = Math.Max(ELLL, 0)
                    E = P3.SptRecords(DS1.SPTindex).SetElasticityAtElevation(ELLL, MySL, MySVE, tempUserCode)
                End If

                ' Shear modulus from isotropic elasticity. Example: E = 20000 with a Poisson ratio
                ' of 0.3 gives 20000 / 2.6 ≈ 7692.3.
                G = E / (2 * (1 + MySL.PoissonRatio))
                EcumV += E : GmodCum += G
                LamN10(i) = SPA.ParameterA(MySL.SoilType)
                ' Bearing pressure is the soil-type factor times N10 times the unit factor.
                ' Example: λ = 0.4, N10 = 12 and UnitFactor = 100 give Ed = 480.
                Ed(i) = LamN10(i) * N10(i) * SPA.UnitFactor
                MyXL.Add_ThreeParameterMultiply("q", "depth." & Math.Round(DEP(i), 3), GeometryHelpers.GREEK_Lamda, "soil", "N", "SPT", GeometryHelpers.GREEK_Lamda, "", Math.Round(LamN10(i), 3), Math.Round(N10(i), 3), Math.Round(SPA.UnitFactor, 4), Math.Round(Ed(i), 3), MOD_3D_Project.Project3D.GeneralInfo.UnitS)

                ' When the user has enabled a cap for this soil type, Ed is cut to Qmax and the
                ' limit is noted in the log.
                If SPA.CapQmaxFlag(MySL.SoilType) = True Then
                    If SPA.Qmax(MySL.SoilType) < Ed(i) Then
                        MyXL.Add_SimpleEqual("q", "depth.SOIL", Math.Round(SPA.Qmax(MySL.SoilType), 3), MOD_3D_Project.Project3D.GeneralInfo.UnitS & " limited by user settings")
                        Ed(i) = SPA.Qmax(MySL.SoilType)
                    End If
                End If

                ' For PILETYPE 6, in soil types 0 or 2 with non-negative fines and grading
                ' percentages, the λ·N10 value is replaced by the FHWA correlation computed from
                ' N10.
                If PILETYPE = 6 Then
                    If (MySL.SoilType = 0 Or MySL.SoilType = 2) And MySL.PercentFines >= 0.0# And MySL.WellGradedPercent >= 0.0# Then
                        Ed(i) = LoadReduc.FHWA_DDpiles_Qbearing_N60_SandsSilts(N10(i), MOD_3D_Project.Project3D.GeneralInfo, MySL)
                        MyXL.Add_SimpleEqual("q", "depth", Math.Round(Ed(i), 3), MOD_3D_Project.Project3D.GeneralInfo.UnitS & " set according to FHWA GEC8 - Drilled-in-disp. piles")
                    End If
                End If

                If Ed(i) < NSPTminimum Then
                    MyNSPT = N10(i)
                End If

            Next
            ' Each average divides by ND + 1, the number of sampled levels.
            EsoilAve = EcumV / (1 + ND)
            GsoilAve = GmodCum / (1 + ND)
            rEURave = rEURcum / (1 + ND)
            Return Array_FindMin(Ed)
        End Function

        ''' <summary>
        ''' Samples the same levels as GetLowBearingPressure, but converts each N10 to an SPT count
        ''' and averages those counts. The result is passed to DCP_TRM_DuctileN10.ReturnQult
        ''' together with the soil type of the deepest sampled level, the surface depth of EL and
        ''' the effective stress at EL. E, G and EurRatio are averaged over the levels as before.
        ''' </summary>
        Public Function GetAverageBearingPressure(ByRef MyN As Integer,
                                               ByRef DS1 As SummaryTableBuilder.DesignSection,
                                               ByRef ST As StageListHelpers.StageSettings,
                                               ByRef MyB As BoringHelpers.Boring,
                                               ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                                               ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet,
                                               ByRef SPA As SptAnalysis.SPT_Bearing_Analysis,
                                               ByRef EL As Double, ByRef X As Double,
                                               ByVal Steps As Double, ByVal Dplus As Double,
                                               ByRef UseCustomLineMode As Boolean,
                                               ByRef OptConsiderSressChanges As Boolean,
                                               ByRef EsoilAve As Double,
                                               ByRef GsoilAve As Double,
                                               ByRef MyNSPT As Double,
                                               ByRef MyXL As FormulaFormatting.FractionBuilder,
                                               ByRef PILETYPE As Integer,
                                               ByRef rEURave As Double, ByRef P3 As CountryLookup.ProjectModel) As Double
            Dim ND As Integer = Steps
            Dim N10(ND) As Double
            Dim DEP(ND) As Double
            Dim Ed(ND) As Double
            Dim LamN10(ND) As Double
            Dim NSPT(ND) As Double
            Dim dDEP As Double = Dplus / Steps
            Dim DeltaZfirst As Double = MyB.EL(1) - EL
            Dim MySL As New EarthPressure.SoilLayer2
            Dim MyU As Integer
            Dim E, G, LA, ELLL As Double
            Dim MYWEL As Double = FlowBoundaryHelpers.Water_EL(MyN, X, DS1)
            Dim MYW As Double
            Dim MySVE As Double
            Dim Ecum, Gcum As Double
            Dim WPos, WNeg As Double
            Dim CAP As Double
            Dim EcumV, GmodCum, rEURcum As Double
            Dim MySPTestimate As New DCP_TRM_DuctileN10

            ' The effective stress at EL is computed once and kept in CAP, so later per-level
            ' updates of MySVE do not change the value passed to ReturnQult.
            MyW = MODwater.Water_U(MyN, DS1.Stages(MyN).WaterData, X, EL, DS1.ProjectInfo.UnitSystem, DS1.ProjectInfo, DS1)
            MySVE = ModMain.SVE(MyN, X, EL, MYWEL, MYW, MyB, True, DS1.ProjectInfo.UnitSystem, MySoils, DS1, True, UseCustomLineMode, tempUserCode, False, P3)
            CAP = MySVE

            MyNSPT = -1
            For i = 0 To ND
                DEP(i) = DeltaZfirst + i * dDEP
                N10(i) = GetN10atDepth(DEP(i))

                MySL = ModMain.SoilAt_XYZ(MyN, X, EL - i * dDEP, ST, MyB, MySoils, tempUserCode, False, DS1, UseCustomLineMode, True, False)
                ' Stores the SPT-style count for this level; these counts are what gets averaged
                ' into MyNSPT.
                NSPT(i) = NSPT_FromDCP(MySL.SoilType, N10(i))
                ' In this method EcumV sums EurRatio, so its average becomes rEURave.
                EcumV += MySL.EurRatio
                If OptConsiderSressChanges = True And i > 0 Then
                    MyW = MODwater.Water_U(MyN, DS1.Stages(MyN).WaterData, X, EL - i * dDEP, DS1.ProjectInfo.UnitSystem, DS1.ProjectInfo, DS1)
                    MySVE = ModMain.SVE(MyN, X, EL - i * dDEP, MYWEL, MyW, MyB, True, DS1.ProjectInfo.UnitSystem, MySoils, DS1, True, UseCustomLineMode, tempUserCode, False, P3)
                End If

                E = MODsoils.SoilModel_ReturnE(MySL, MySVE, False)
                Dim ELL As Double = ModMain.Y_SurfaceGeneral(0, X, DS1)
                ELLL = ELL - EL
                ELLL = Math.Max(ELLL, 0.0#)
                If ST.GeneralInfo.Soil_EstimateE_FromSPT = True Then
                    ' Uses this record's own SetElasticityAtElevation, whereas
                    ' GetLowBearingPressure calls the method on the project's SPT record.
                    E = SetElasticityAtElevation(ELLL, MySL, MySVE, tempUserCode)
                End If

                G = E / (2 * (1 + MySL.PoissonRatio))


                Ecum += E
                Gcum += G

            Next
            EsoilAve = Ecum / (1 + ND)
            GsoilAve = Gcum / (1 + ND)
            rEURave = EcumV / (1 + ND)
            ' MyNSPT is overwritten with Array_FindAverage of the per-level SPT counts, and that
            ' value drives the returned capacity.
            MyNSPT = Array_FindAverage(NSPT)

            Return MySPTestimate.ReturnQult(MySL.SoilType, MyNSPT, DS1.ProjectInfo, DS1.Stages(MyN).GeneralInfo.CPT_fs_PercentToUpper, ELLL, CAP)

        End Function

        ''' <summary>
        ''' Starts at Nothing, which is 0 for a Double, so the result is never negative and an empty
        ''' list returns 0.
        ''' </summary>
        Public Function MaxN10() As Double
            MaxN10 = Nothing
            Dim CP As Integer = DP.Count - 1
            For i = 0 To DP.Count - 1
                MaxN10 = Math.Max(MaxN10, DP(i).N10)
            Next
        End Function

        ''' <summary>
        ''' Builds axis settings for a horizontal N10 scale placed beside the section drawing, draws
        ''' the axis, then plots each point's N10 against its elevation. Any runtime error jumps to
        ''' L0 and drawing stops without a message.
        ''' </summary>
        Sub DrawDCPgraph(ByRef g As Graphics,
                         ByRef MyInfo As ProjectInfoHelper.ProjectInfo2,
                         ByRef SCLy As Double, ByRef Ymax As Double,
                         ByRef Xo As Integer, ByRef Yo As Integer,
                         ByRef MyFontTitle As Font, ByRef MyFont As Font,
                         ByRef MyWidth As Integer, ByRef MyGS As GraphDrawing2.GraphSettings,
                         ByRef DS As SummaryTableBuilder.DesignSection, ByRef AddYtittle As Integer)
            On Error GoTo L0
            Dim MYGRAPH As GraphDrawing2.GraphSettings
            ' Rounds the maximum up to the next multiple of 10 and adds one more step of 10 when
            ' the maximum is already a multiple. Examples: a maximum of 23 gives 30, and 30 gives
            ' 40.
            Dim N10max As Integer = MaxN10() : N10max = Int(N10max / 10) * 10 + 10

            'Set up horizontal Grapgh axii
            MYGRAPH.Xmax = N10max
            MYGRAPH.Xmin = 0.0#


            MYGRAPH.MinValue = 10
            MYGRAPH.MaxValue = 5


            MYGRAPH.FramePen = New Pen(Brushes.Black)
            MYGRAPH.FramePen.Width = 1.0!
            MYGRAPH.ShowGrid = False
            MYGRAPH.MinorGridPen = New Pen(Brushes.DarkGray)
            MYGRAPH.MinorGridPen.Width = 1.0!
            MYGRAPH.ZeroLinePen = New Pen(Brushes.LightGray)
            MYGRAPH.ZeroLinePen.Width = 1.0!
            MYGRAPH.MajorGridPen = New Pen(Brushes.LightGray)
            MYGRAPH.MajorGridPen.Width = 1.0!
            MYGRAPH.TickPen = New Pen(Brushes.DarkGray)
            MYGRAPH.TickPen.Width = 1.0!
            MYGRAPH.SelectedIndex = 3
            MYGRAPH.ShowLegend = True

            MYGRAPH.PlotWidth = 8
            MYGRAPH.PlotHeight = 10
            MYGRAPH.ShowPoints = True
            MYGRAPH.Enabled = True
            MYGRAPH.ShowFill = True
            MYGRAPH.ShowBorder = True
            MYGRAPH.AutoScale = False
            MYGRAPH.Visible = False
            MYGRAPH.AbsoluteLabels = True
            MYGRAPH.ShowAxisNames = False
            MYGRAPH.DrawCurve = True
            ' The axis label depends on the project's unit system: UnitSystem 1 gets "DCP N10",
            ' any other value gets "DCP N/10cm".
            If MyInfo.UnitSystem = 1 Then
                MYGRAPH.XLabel = "DCP N10"
            Else
                MYGRAPH.XLabel = "DCP N/10cm"
            End If
            MYGRAPH.YScale = SCLy

            MYGRAPH.ShowGrid = False
            MYGRAPH.ReverseXAxis = False


            MYGRAPH.Ymax = MyGS.Ymax
            MYGRAPH.Ymin = MyGS.Ymin
            MYGRAPH.HasCustomPosition = True
            ' Places the graph 100 pixels right of the section's left edge, converted from model X
            ' to pixels with MyGS's scale.
            Dim ZeroX As Integer = Xo + (DS.ProjectInfo.Left - MyGS.Xmin) * MyGS.XScale + 100
            ' The plot width is a quarter of the pixel gap between the section's left edge and the
            ' first anchor, less 100, with a floor of 70. Example: a 500 px gap gives 0.25 × 400 =
            ' 100.
            MyWidth = Math.Max(70, 0.25 * ((DS.Anchors3(0).X - DS.ProjectInfo.Left) * MyGS.XScale - 100))
            Dim ZeroY As Integer = Yo + (MyInfo.Top - Ymax) * SCLy
            MYGRAPH.CustomPosition.X = ZeroX
            MYGRAPH.CustomPosition.Y = ZeroY
            ' Pixels per N10 unit. Example: a width of 100 over an axis of 0 to 30 gives about
            ' 3.33.
            MYGRAPH.XScale = MyWidth / (MYGRAPH.Xmax - MYGRAPH.Xmin)
            'Draw Horizontal Grapgh axis
            DrawXAxis(g, ZeroX, ZeroY - 40 - AddYtittle, MYGRAPH, MyFontTitle, MyFont)
            ' MyWidth is ByRef and is reset to 100 after the scale is fixed, so the caller always
            ' receives 100 on a run that reaches this line.
            MyWidth = 100
            Dim XXI(DP.Count - 1), ZXX(DP.Count - 1) As Double
            For i = 0 To DP.Count - 1
                ' Converts depth to a vertical coordinate measured from Ymax, so deeper points
                ' plot lower.
                ZXX(i) = Ymax - DP(i).Z
                XXI(i) = DP(i).N10
            Next
            Draw_NewSingleArrayGraph(g, XXI, ZXX, 1.0#, MYGRAPH, ModMain.DrawResultsSettings(35), MYGRAPH.XScale, ZeroX, Xo, Yo, False, "", 0, Brushes.LightBlue, False, MYGRAPH, 2, MyFont)


L0:
        End Sub

        ''' <summary>
        ''' Reads a tab-delimited file. On the first line, columns 1 onward are sounding names, and
        ''' a new record is appended to SPR for each one. On every later line, column 0 is a depth Z
        ''' and columns 1 onward are N10 values for those records; "-" means no reading. SPR must
        ''' already exist. Any error jumps to L0, which closes the file and leaves the records and
        ''' points added so far in SPR.
        ''' </summary>
        Sub ImportFromTabFile(ByRef nFile As Integer, ByRef FName As String, ByRef SPR As List(Of DCP_Record))
            ' Closes whatever file is open on this number before reuse, so a handle left open
            ' earlier does not block FileOpen.
            FileClose(nFile)
            On Error GoTo L0
            FileOpen(nFile, FName, OpenMode.Input)
            Dim MyL, IR, IC, MyW, MyPosis, MyReportR, MyTot As Integer, MyS() As String
            IR = -1

            Dim OldMyReportR As Integer = -1
            ' Offsets the column-to-record mapping past the records already in SPR. Example: with
            ' 2 existing records, column 1 maps to index 2.
            If SPR IsNot Nothing Then OldMyReportR = SPR.Count - 1

            Do While EOF(nFile) = False
                ' INPUT LINE
                MyS = LineInput(nFile).Split(vbTab)


                If IR = -1 Then 'Read first line
                    ' The column count comes from the header line only. A later line with fewer
                    ' columns makes MyS(IC) raise an error, which ends the import at L0.
                    MyTot = MyS.Count - 1

                    For IC = 1 To MyTot
                        Dim NNN As New DCP_Record
                        MyReportR = IC + OldMyReportR
                        NNN.Name = MyS(IC)
                        NNN.nEfficiency = 70.0#
                        NNN.MyDate = Today
                        SPR.Add(NNN)
                    Next
                Else

                    For IC = 1 To MyTot
                        MyReportR = IC + OldMyReportR
                        If MyS(IC) <> "-" Then
                            Dim XIndex As Integer = -1
                            If SPR(MyReportR).DP IsNot Nothing Then XIndex = SPR(MyReportR).DP.Count - 1
                            XIndex += 1
                            Dim NP As New DCP_Point
                            ' Z and N10 convert implicitly from the text. A non-numeric cell
                            ' raises an error and ends the import at L0.
                            NP.Z = MyS(0)
                            NP.N10 = MyS(IC)
                            ' The new points follow the constructor's seed point at Z = 0.1, in
                            ' file order.
                            SPR(MyReportR).DP.Add(NP)
                        End If
                    Next
                End If
                IR += 1
            Loop

L0:
            FileClose(nFile)
        End Sub

        ''' <summary>
        ''' Returns a friction angle estimated from the N10 at MyDepth1. The raw N10 is returned
        ''' through N10, the converted SPT count through N60 and NsptUsed, and the count scaled by
        ''' efficiency through N60_NoDepthCorr. The layer's own friction angle is returned when DP
        ''' is empty, for soil types 1 and 5, when MySVE is not positive, or when MyEQ_TYPE matches
        ''' no case below.
        ''' </summary>
        Public Function SetFrictionAtElevation(ByRef MyDepth1 As Double,
                                  ByRef MySL As EarthPressure.SoilLayer2,
                                  ByRef MySVE As Double,
                                  ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet,
                                  ByRef EQ_TYPE1 As Integer, ByRef IsRad As Boolean,
                                  ByRef MyI As ProjectInfoHelper.ProjectInfo2,
                                  ByRef MyXL As FormulaFormatting.FractionBuilder,
                                  ByRef N60 As Double,
                                  ByRef NsptUsed As Double,
                                  ByRef N60_NoDepthCorr As Double,
                                  ByRef AnalysisMethodTYP As Integer, ByRef N10 As Double) As Double

            SetFrictionAtElevation = MySL.FrictionAngle
            Dim N101 As Double
            If DP.Count = 0 Then Exit Function
            N101 = GetN10atDepth(MyDepth1)
            ' The unclamped N10 is reported to the caller before the 0.1 floor is applied for
            ' logging and conversion.
            N10 = N101
            N101 = Math.Max(N101, 0.1)
            MyXL.Add_SimpleEqual("N", "10",
                                 Math.Round(N101, 0),
                                 " at depth " & Math.Round(MyDepth1, 3) & MOD_3D_Project.GeneralInfo.UnitL)

            'Translate DCP N10 to SPT value

            N101 = NSPT_FromDCP(MySL.SoilType, N101)

            N60 = N101

            Dim MyEQ_TYPE As Integer = EQ_TYPE1
            ' For AnalysisMethodTYP 7 with soil type 4 and zero cohesion, any positive equation
            ' choice becomes 7. The Select below has no Case 7, so the layer's angle passes on to
            ' the user-factor step.
            If AnalysisMethodTYP = 7 Then 'IF Construction PROJECT
                If MySL.SoilType = 4 And MySL.Cohesion = 0.0# Then
                    If MyEQ_TYPE > 0 Then
                        MyEQ_TYPE = 7
                    End If
                End If
            End If
            NsptUsed = N101
            ' Scales the count by nEfficiency/60. Example: 20 blows at 70 give 20 × 70 / 60 ≈
            ' 23.33.
            N60_NoDepthCorr = N101 * nEfficiency / 60.0#
            Dim KF As Integer = 0

            If MySL.SoilType <> 1 And MySL.SoilType <> 5 Then

                MyXL.Add_SimpleEqual("N", "SPT", Math.Round(N101, 3),
                                        " at depth " & Math.Round(MyDepth1, 3) & MOD_3D_Project.GeneralInfo.UnitL)

                If MySVE > 0.0# Then
                    Select Case MyEQ_TYPE
                        Case 1
                            'Extrapolate Friction Angle from SPT
                            'Friction Angle and Suh N10
                            Dim N72 As Double
                            Dim EneffCorrDCP As Double = 100.0#
                            If MyI.UnitSystem <> 2 Then
                                ' When UnitSystem is not 2, the energy value is rescaled by the
                                ' ratio of the SectionModulus entries for table 1 and the
                                ' project's unit-system table.
                                EneffCorrDCP = EneffCorrDCP * UnitConvert(1).SectionModulus / UnitConvert(MyI.UnitSystem - 1).SectionModulus
                            End If
                            N72 = MODsoils.Soil_EST_N60_LiaoWhitman(N101, MySVE, nEfficiency, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem, EneffCorrDCP, MyXL)
                            'Estimate cohesion-less soil shear strength parameter % FA
                            SetFrictionAtElevation = EstimateFrictionFromSPT(N72, MySVE, MOD_3D_Project.Project3D.GeneralInfo, IsRad)

                        Case 2
                            'Extrapolate Friction Angle from SPT Ftc Method
                            SetFrictionAtElevation = MODsoils.EstimateFrictionFromSPT_Ftc(N101, MySVE, MOD_3D_Project.Project3D.GeneralInfo, IsRad, MyXL)

                        Case 3
                            'GEC 3 APPROPRIATE FOR DRIVEN CONIC PILES
                            'BUT THIS HAS BEEN USED FOR BORED PILES FOR LONG TIME.

                            Dim N72 As Double
                            Dim EneffCorr As Double = 100.0#
                            N72 = MODsoils.Soil_EST_N60_LiaoWhitman(N101, MySVE, nEfficiency, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem, EneffCorr, MyXL)

                            SetFrictionAtElevation = MODsoils.EstimateFrictionFromSPT_KullhawyChen_2007(N72, IsRad, MyXL)
                        Case 4
                            SetFrictionAtElevation = MODsoils.Soil_EST_FR_Sand_Nspt(N101)
                            ' Soil type 2 takes 85% of the correlated angle. Example: 34° becomes
                            ' 28.9°.
                            If MySL.SoilType = 2 Then SetFrictionAtElevation *= 0.85

                            If IsRad = True Then
                                ' The correlation result is converted from degrees to radians only
                                ' when the caller asked for radians.
                                SetFrictionAtElevation *= (Math.PI / 180.0#)
                            Else
                            End If
                        Case 5
                            'SILT SAND
                            Dim IRF As Double
                            IRF = MODsoils.Soil_EST_FR_Sand_Nspt(N101)
                            If MySL.SoilType = 2 Then IRF *= 0.85

                            If IsRad = True Then
                                IRF *= (Math.PI / 180.0#)
                            End If

                            Dim N72, FRFHWA, FRKC, MyF As Double
                            Dim EneffCorr As Double = 100.0#
                            N72 = MODsoils.Soil_EST_N60_LiaoWhitman(N101, MySVE, nEfficiency, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem, EneffCorr, MyXL)
                            FRKC = MODsoils.EstimateFrictionFromSPT_KullhawyChen_2007(N72, IsRad, MyXL)
                            MyF = 0.4
                            ' Starts from the lower of the two estimates and moves 40% of the way
                            ' toward the higher one. Example: FRKC = 36° and IRF = 31° give 31 +
                            ' 0.4 × 5 = 33°.
                            SetFrictionAtElevation = Math.Min(FRKC, IRF) + MyF * Math.Abs(FRKC - IRF)
                        Case 6
                            ' This routine takes the opposite flag, so Not IsRad is passed.
                            SetFrictionAtElevation = MODsoils.Estimate_IGM_FrictionAngle_FHWA_1999(N60_NoDepthCorr, MySVE, MOD_3D_Project.Project3D.GeneralInfo, Not IsRad)
                    End Select
                    'user code check to modify friction angle
                    If tempUserCode.Cases(0).F_Fr <> 1.0# And tempUserCode.Cases(0).F_Fr > 0.0# Then
                        Dim fr As Double = SetFrictionAtElevation 'friction angle
                        Dim RADCF As Double = 1.0#
                        If IsRad = False Then 'need radians
                            fr = SetFrictionAtElevation * Math.PI / 180.0#
                            RADCF = 180.0# / Math.PI
                        End If
                        Dim tanfr As Double = Math.Tan(fr)
                        SetFrictionAtElevation = Math.Atan(tanfr / tempUserCode.Cases(0).F_Fr) * RADCF
                    End If

                End If

            End If
        End Function
        ''' <summary>
        ''' Only soil type 1 with a positive N10 gets an estimate. N10 is converted to an SPT count,
        ''' Su is correlated from it, and the result is divided by the user factor F_Su when that
        ''' factor is not 1. Example: 50 / 1.5 = 33.333. Other cases return the function default of
        ''' 0. The raw N10 is returned through N10.
        ''' </summary>
        Public Function SetUndrainedStrengthAtElevation(ByRef MyDepth1 As Double,
                                          ByRef MySL As EarthPressure.SoilLayer2, ByRef MySVE As Double,
                                          ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef MyXL As FormulaFormatting.FractionBuilder, ByRef N10 As Double) As Double
            Dim N101 As Double
            N101 = GetN10atDepth(MyDepth1)
            N10 = N101
            If MySL.SoilType = 1 And N101 > 0.0# Then
                'Estimate Cohesive soil strength parameters
                MyXL.Add_SimpleEqual("Calculated N", "10",
                                             Math.Round(N101, 3), " at depth " & Math.Round(MyDepth1, 3) & MOD_3D_Project.GeneralInfo.UnitL)

                N101 = NSPT_FromDCP(MySL.SoilType, N101)

                MyXL.Add_SimpleEqual("Estimated N", "SPT",
                                             Math.Round(N101, 3), " at depth " & Math.Round(MyDepth1, 3) & MOD_3D_Project.GeneralInfo.UnitL)

                SetUndrainedStrengthAtElevation = MODsoils.Soil_EST_Su_Nspt_KSF(N101, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem, MyXL)

                If tempUserCode.Cases(0).F_Su <> 1.0# Then
                    Dim SU As Double = SetUndrainedStrengthAtElevation
                    SetUndrainedStrengthAtElevation /= tempUserCode.Cases(0).F_Su
                    MyXL.Add_TwoParameterFractionExtended("S", "u.des", "S", "u.Base", "", "FS", "SU", "", Math.Round(SetUndrainedStrengthAtElevation, 3), MOD_3D_Project.Project3D.GeneralInfo.UnitS, Math.Round(SU, 3), 0, 0, Math.Round(tempUserCode.Cases(0).F_Su, 3))
                End If
            End If
        End Function

        ''' <summary>
        ''' Starts from the layer's elastic modulus and replaces it by soil type; type 5 and
        ''' unlisted types keep the layer value. The N10 from GetN10atDepth goes straight into the
        ''' SPT correlations, without NSPT_FromDCP. Gravel takes the smaller of two estimates.
        ''' </summary>
        Public Function SetElasticityAtElevation(ByRef MyDepth1 As Double,
                                          ByRef MySL As EarthPressure.SoilLayer2, ByRef MySVE As Double,
                                          ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet) As Double

            SetElasticityAtElevation = MySL.ElasticModulus
            Dim N101 As Double
            N101 = GetN10atDepth(MyDepth1)
            Dim MySPT As Double = N101
            Dim Randolph_Eel, MYPF As Double
            Dim EEL As Double = 0.0#

            Select Case MySL.SoilType
                Case 0 'gravel
                    MYPF = 0.35
                    Dim ESPT As Double
                    ESPT = MODsoils.Soil_EST_E_RandolphNSPT(MySPT, MYPF, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
                    EEL = MODsoils.Soil_EST_E_DApollonia1970(MySPT, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
                    SetElasticityAtElevation = Math.Min(ESPT, EEL)
                Case 3 'sand gravel
                    SetElasticityAtElevation = MODsoils.Soil_EST_E_BowlesSandGravel2(MySPT, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
                Case 2 'silty sand
                    SetElasticityAtElevation = MODsoils.Soil_EST_E_BowlesSiltySand(MySPT, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
                    ' Fines strictly between 0 and 100 percent blend the silty-sand value with the
                    ' Randolph estimate by fines fraction. Example: 30% fines, 12000 and 18000
                    ' give 3600 + 12600 = 16200. Outside that range the silty-sand value stands.
                    If MySL.PercentFines > 0.0# And MySL.PercentFines < 100.0# Then
                        MYPF = 0.35
                        Dim ESPT As Double = MODsoils.Soil_EST_E_RandolphNSPT(MySPT, MYPF, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
                        EEL = MODsoils.Soil_EST_E_DApollonia1970(MySPT, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
                        Dim MyA As Double = ESPT
                        Dim PF As Double = MySL.PercentFines / 100.0#
                        SetElasticityAtElevation = SetElasticityAtElevation * PF + MyA * (1.0# - PF)
                    Else '100 percent clay, no fines, or 0 percent Fines use Sand and gravel
                    End If
                Case 4 'sand
                    SetElasticityAtElevation = MODsoils.Soil_EST_E_BowlesSandGravel1(MySPT, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
                Case 1 'clay
                    MYPF = 0.4
                    SetElasticityAtElevation = MODsoils.Soil_EST_E_RandolphNSPT(MySPT, MYPF, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
                Case 5

            End Select

        End Function

        ''' <summary>
        ''' Uses the same soil-type correlations as SetElasticityAtElevation, but takes Nvalue
        ''' directly and has no fines blend. Types without a case return 0, because there is no
        ''' layer default here.
        ''' </summary>
        Public Function SetElasticityFromSPT(ByRef MySoilType As Integer, ByRef Nvalue As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double


            Dim MySPT As Double = Nvalue
            Dim Randolph_Eel, MYPF As Double
            Dim EEL As Double = 0.0#

            Select Case MySoilType
                Case 0 'gravel
                    MYPF = 0.35
                    Dim ESPT As Double
                    ESPT = MODsoils.Soil_EST_E_RandolphNSPT(MySPT, MYPF, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
                    EEL = MODsoils.Soil_EST_E_DApollonia1970(MySPT, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
                    SetElasticityFromSPT = Math.Min(ESPT, EEL)
                Case 3 'sand gravel
                    SetElasticityFromSPT = MODsoils.Soil_EST_E_BowlesSandGravel2(MySPT, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
                Case 2 'silty sand
                    SetElasticityFromSPT = MODsoils.Soil_EST_E_BowlesSiltySand(MySPT, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
                Case 4 'sand
                    SetElasticityFromSPT = MODsoils.Soil_EST_E_BowlesSandGravel1(MySPT, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
                Case 1 'clay
                    MYPF = 0.4
                    SetElasticityFromSPT = MODsoils.Soil_EST_E_RandolphNSPT(MySPT, MYPF, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
                Case 5

            End Select

        End Function

        ''' <summary>
        ''' Fills lateral-analysis inputs in place on MySL: kReese from the friction angle for soil
        ''' types 0, 2, 3 and 4, and e50 from Su for clay. Type 5 is left unchanged.
        ''' </summary>
        Public Sub SetLateralAnalysisParametersAtElevation(ByRef MySL As EarthPressure.SoilLayer2, ByRef MyU As Integer)

            Select Case MySL.SoilType
                Case 0 'gravel
                    MySL.kReese = MODsoils.Estimate_KreeseFromFrictionAngle(MySL.FrictionAngle, 0.0#, MyU)
                Case 3 'sand gravel
                    MySL.kReese = MODsoils.Estimate_KreeseFromFrictionAngle(MySL.FrictionAngle, 0.0#, MyU)
                Case 2 'silty sand
                    MySL.kReese = MODsoils.Estimate_KreeseFromFrictionAngle(MySL.FrictionAngle, 0.0#, MyU)
                Case 4 'sand
                    MySL.kReese = MODsoils.Estimate_KreeseFromFrictionAngle(MySL.FrictionAngle, 0.0#, MyU)
                Case 1 'clay
                    MySL.e50 = MODsoils.Estimate_e50_FromSu(MySL.UndrainedShearStrength, MyU)
                Case 5
            End Select

        End Sub


        ''' <summary>
        ''' Deletes element iDEL by copying each later element one slot down with CopyTo, then
        ''' shrinking the array by one. Example: bounds 0..3 with iDEL = 1 copy T(2)→T(1) and
        ''' T(3)→T(2), then ReDim to 0..2. A one-element array becomes Nothing.
        ''' </summary>
        Public Sub RemoveAt(ByRef iDEL As Integer, ByRef T() As SptAnalysis.BoringRecord)
            If T Is Nothing Then Exit Sub
            Dim i As Integer
            Dim QTY As Integer = T.GetUpperBound(0)
            If QTY = 0 Then T = Nothing : Exit Sub
            For i = iDEL To QTY - 1
                Dim M As Integer = i + 1
                T(M).CopyTo(T(i))
            Next
            ReDim Preserve T(QTY - 1)
        End Sub

        ''' <summary>
        ''' Estimates OCR from the converted N10 count at MyDepth1. The initial stress gets a floor
        ''' before the Mayne correlation, and the result is rescaled when the current stress differs
        ''' from the original initial stress. N60 first holds the SPT count and is then replaced by
        ''' the SPT_N1_60 result. The returned OCR is never below 1.
        ''' </summary>
        Public Function SetOCRatElevation(ByRef MyDepth1 As Double,
                   ByRef MySL As EarthPressure.SoilLayer2,
                   ByVal MySVEinitial As Double,
                   ByRef N60 As Double, ByRef MySVEcurrent As Double) As Double
            Dim N101 As Double
            Dim MydNdz100 As Double
            N101 = GetN10atDepth(MyDepth1)
            N60 = NSPT_FromDCP(MySL.SoilType, N101)
            MydNdz100 = 7.5
            ' For UnitSystem values above 1 the factor is scaled by 0.3048.
            If MOD_3D_Project.GeneralInfo.UnitSystem > 1 Then MydNdz100 *= 0.3048
            Dim MyEL As Double
            ' MyEL keeps the caller's initial stress from before the floor below; the later
            ' rescaling compares against it.
            MyEL = MySVEinitial
            ' Floors the initial stress at dry unit weight × ConvG × MydNdz100. MySVEinitial is
            ' ByVal, so the caller's value is untouched.
            MySVEinitial = Math.Max(MySVEinitial, (MySL.UnitWeightDry * MOD_3D_Project.GeneralInfo.ConvG) * MydNdz100)
            SetOCRatElevation = MODsoils.Estimate_OCR_FrictionalSoils_Mayne_SPT(N60, MySL, MySVEinitial, MOD_3D_Project.Project3D.GeneralInfo)

            N60 = MODsoils.SPT_N1_60(MySL, N60, MySVEinitial, MOD_3D_Project.Project3D.GeneralInfo)
            If MySVEcurrent <> MyEL Then
                If MySVEcurrent > 0 And MyEL > 0.0# Then
                    ' Scales by initial over current stress when both are positive. Example: OCR 4
                    ' with an initial stress of 50 and a current stress of 100 gives 2.
                    SetOCRatElevation *= MyEL / MySVEcurrent
                End If
            End If
            SetOCRatElevation = Math.Max(SetOCRatElevation, 1.0#)

        End Function


        ''' <summary>
        ''' Takes 6 evenly spaced elevations from EL1 to EL2 inclusive and converts each to a depth
        ''' below the first layer's elevation. It averages the non-negative N10 values found there,
        ''' or returns -1 when none qualify. Example: EL1 = 10 and EL2 = 8 sample 10, 9.6, 9.2, 8.8,
        ''' 8.4 and 8.
        ''' </summary>
        Public Function GetAverageN10from_EL1_To_EL2(ByRef MyB As BoringHelpers.Boring, ByRef EL1 As Double, ByRef EL2 As Double) As Double
            Dim ELSur As Double = MyB.Layers(1).EL
            Dim DZ As Double
            Dim N101 As Double = -1
            Dim NP As Integer = 5
            Dim EL As Double
            Dim MYN10s As New List(Of Double)
            Dim NC As Double
            For i = 0 To NP
                EL = EL1 + (EL2 - EL1) * i / NP
                DZ = ELSur - EL
                N101 = GetN10atDepth(DZ)
                If N101 >= 0 Then
                    MYN10s.Add(N101)
                End If
            Next
            If MYN10s.Count = 0 Then Return -1.0#
            For i = 0 To MYN10s.Count - 1
                NC += MYN10s(i)
            Next
            NC /= MYN10s.Count
            Return NC

        End Function


        ''' <summary>
        ''' Both TYPE branches apply the same formulas, so the result depends only on SOIL_TYPE and
        ''' N10. Soil type 1 adds 3; every other type multiplies by 1.4, and the Integer return
        ''' rounds the product. Examples: 7 in clay gives 10, and 7 in sand gives 9.8, which rounds
        ''' to 10.
        ''' </summary>
        Public Function NSPT_FromDCP(ByRef SOIL_TYPE As Integer, ByRef N10 As Integer) As Integer
            'Translate DCP N10 to SPT Value
            Select Case TYPE
                Case 1
                    Select Case SOIL_TYPE
                        Case 1 : NSPT_FromDCP = N10 + 3
                        Case Else : NSPT_FromDCP = 1.4 * N10
                    End Select
                Case Else
                    'Used FHWA - ADSC - TXDOT DRIVEN PILES VOL 5
                    Select Case SOIL_TYPE
                        Case 1 : NSPT_FromDCP = N10 + 3
                        Case Else : NSPT_FromDCP = 1.4 * N10
                    End Select

            End Select
        End Function

    End Class

End Module
