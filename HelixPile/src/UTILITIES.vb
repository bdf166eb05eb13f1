''' <summary>
''' Models area loads that act on a footing, and stores joint reaction records for a second module.
''' Each AreaLoad keeps one StageAreaLoadParameters entry per stage, holding a pressure q and an
''' active flag, along with a perimeter polygon and an integer Type code. The stage lookups in q and
''' IsActive clamp the requested stage to the last stored entry, and IsSameAllStages makes q read
''' its value from entry 0. ReturnDesignPressure passes a stage pressure to CalculateStageLoad,
''' which picks a factor pair by Type from the first case of a soil code set and applies one of the
''' pair based on the pressure sign and POS_DIR. WriteToXml and ReadFromXML round-trip all of this
''' as child elements, and GetArea builds footing-placed perimeter coordinates before measuring
''' them.
''' </summary>
Module MOD_AreaLoad


    ''' <summary>
    ''' One user area load; the index of an entry in Load is the stage number it applies to.
    ''' </summary>
    Public Class AreaLoad

        Public Name As String
        Public IsPermanent As Boolean
        ''' <summary>
        ''' Selects the factor pair in CalculateStageLoad; codes 0 to 26 are handled by both factor
        ''' branches, while higher codes are handled only inside the Type &gt; 26 block.
        ''' </summary>
        Public Type As Integer
        Public LoadIsULT As Boolean
        Public IsSameAllStages As Boolean
        Public IsFullAreaLoad As Boolean
        ''' <summary>
        ''' Must hold at least one entry for the per-stage lookups to return a real value; an empty
        ''' list makes q return 0 and IsActive return False.
        ''' </summary>
        Public Load As New List(Of StageAreaLoadParameters)
        ''' <summary>
        ''' Perimeter points are relative to the footing and are used only when IsFullAreaLoad is
        ''' False; GetPerimeterPTS places them on the footing.
        ''' </summary>
        Public Perim As New SurfaceLineModule.SurfaceLine
        ''' <summary>
        ''' In this file this flag is only defaulted, copied and persisted; no calculation here
        ''' reads it.
        ''' </summary>
        Public LoadIsNormal As Boolean = True
        Public LoadVector As New SlabReinforcement.SlabPoint

        ''' <summary>
        ''' Starts with a single active stage whose q is the Double default 0; since IsSameAllStages
        ''' is True, that one entry serves every stage.
        ''' </summary>
        Public Sub New()
            Me.Name = "New area load"
            Me.IsSameAllStages = True
            Me.Load.Add(New StageAreaLoadParameters)
            Me.Load(0).IsActive = True
            Me.IsFullAreaLoad = True
            Me.Perim.MyName = "UserPTS"
            Me.LoadIsNormal = True
        End Sub
        ''' <summary>
        ''' The loop runs 0 To Nstages inclusive, so Nstages = 3 creates four entries indexed 0 to
        ''' 3, which matches nST being a last index in AdjustForNumberOfStages.
        ''' </summary>
        Public Sub New(ByVal Nstages As Integer)
            Me.Name = "New area load"
            Me.IsSameAllStages = True
            Dim i As Integer
            For i = 0 To Nstages
                Me.Load.Add(New StageAreaLoadParameters)
                Me.Load(i).IsActive = True
            Next
            Me.IsFullAreaLoad = True
            Me.Perim.MyName = "UserPTS"
        End Sub
        ''' <summary>
        ''' Because L2 is ByRef and is reassigned, the caller's variable ends up pointing at a fresh
        ''' AreaLoad rather than the object it held before.
        ''' </summary>
        Public Sub Copy(ByRef L2 As AreaLoad)

            L2 = New AreaLoad
            L2.Name = Me.Name
            L2.IsPermanent = Me.IsPermanent
            L2.LoadIsULT = Me.LoadIsULT
            L2.IsSameAllStages = Me.IsSameAllStages
            L2.IsFullAreaLoad = Me.IsFullAreaLoad
            L2.Type = Me.Type
            L2.LoadIsNormal = Me.LoadIsNormal

            ' The constructor has already added one default stage, so this list must be cleared;
            ' without it the copy would carry an extra leading entry and every stage index would
            ' shift by one.
            L2.Load.Clear()
            Dim K1 As StageAreaLoadParameters
            Dim k2 As StageAreaLoadParameters
            For Each K1 In Me.Load
                k2 = New StageAreaLoadParameters
                ' StageAreaLoadParameters.Copy reassigns its ByRef argument, so k2 is replaced by
                ' the instance Copy creates, and that instance is what gets added.
                K1.Copy(k2)
                L2.Load.Add(k2)
            Next

            Me.Perim.Copy(Me.Perim, L2.Perim)
            L2.LoadVector = Me.LoadVector.Clone

        End Sub

        ''' <summary>
        ''' The new entry keeps q = 1 only when it is the first in the list; otherwise CopyStage
        ''' overwrites it with the previous stage, so a list holding one entry with q = 5 gains a
        ''' second entry with q = 5 and the same active flag.
        ''' </summary>
        Public Sub AddStage()
            Dim l As New StageAreaLoadParameters
            l.IsActive = True
            l.q = 1
            Me.Load.Add(l)

            If Me.Load.Count > 1 Then
                CopyStage(Me.Load.Count - 2, Me.Load.Count - 1)
            End If

        End Sub
        ''' <summary>
        ''' Never removes the last remaining entry; an index outside the list raises the List(Of T)
        ''' out-of-range exception.
        ''' </summary>
        Public Sub DeleteStage(ByRef MyN As Integer)
            If Me.Load.Count > 1 Then
                Me.Load.RemoveAt(MyN)
            End If
        End Sub
        ''' <summary>
        ''' Passing Load(i2) ByRef to a method that reassigns its parameter makes Visual Basic write
        ''' the new instance back through the list indexer, so slot i2 gets a separate object
        ''' carrying i1's values.
        ''' </summary>
        Public Sub CopyStage(ByRef i1 As Integer, ByRef i2 As Integer)
            Me.Load(i1).Copy(Me.Load(i2))
        End Sub
        ''' <summary>
        ''' The active check uses the clamped requested stage before the index is switched to 0, so
        ''' a uniform load can still be turned off per stage. For example, with 3 entries and MyN =
        ''' 5, i becomes 2; if entry 2 is active and IsSameAllStages is True, Load(0).q is returned.
        ''' </summary>
        Public Function q(ByRef MyN As Integer) As Double
            If Me.Load.Count = 0 Then Return 0
            Dim i As Integer = Math.Min(Me.Load.Count - 1, MyN)
            If Me.Load(i).IsActive = False Then Return 0
            If Me.IsSameAllStages = True Then i = 0
            Return Me.Load(i).q
        End Function
        ''' <summary>
        ''' Only Cases(0) of the supplied code set is used, so factors from any later cases do not
        ''' affect the result.
        ''' </summary>
        Public Function ReturnDesignPressure(ByRef MyN As Integer, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef POS_DIR As Integer) As Double
            Return CalculateStageLoad(Me.q(MyN), tempUserCode.Cases(0), POS_DIR)
        End Function
        ''' <summary>
        ''' Uses the same clamping as q but ignores IsSameAllStages, so it reports the requested
        ''' stage's own flag.
        ''' </summary>
        Public Function IsActive(ByRef MyN As Integer) As Boolean
            If Me.Load.Count = 0 Then Return False
            Dim i As Integer = Math.Min(Me.Load.Count - 1, MyN)
            Return Me.Load(i).IsActive
        End Function
        ''' <summary>
        ''' Numbers and booleans reach WriteElementString through implicit conversion to String, so
        ''' they are written in their default text form and read back by ReadFromXML through the
        ''' reverse conversion.
        ''' </summary>
        Public Sub WriteToXml(ByRef w As Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement("AreaLoad")
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("Name", Me.Name)
            w.WriteElementString("IsPermanent", Me.IsPermanent)
            w.WriteElementString("IsFullAreaLoad", Me.IsFullAreaLoad)
            w.WriteElementString("Type", Me.Type)
            w.WriteElementString("LoadIsULT", Me.LoadIsULT)
            w.WriteElementString("IsSameAllStages", Me.IsSameAllStages)
            w.WriteElementString("LoadIsNormal", Me.LoadIsNormal)
            Me.LoadVector.WriteXML(w, "LoadVector", "DIR")
            Me.Perim.WriteToXML(w, "Perimeter", "SurfaceLine")
            ' Starting at -1 makes the first stage get ID 0, so IDs follow list order; the Integer
            ' is converted to the String ID parameter.
            Dim i As Integer = -1
            For Each K As StageAreaLoadParameters In Me.Load
                i += 1
                K.WriteToXML(w, i)
            Next
            w.WriteEndElement()
        End Sub
        Public Sub ReadFromXML(ByRef x2 As Xml.XmlNode)
            ' Stages come only from the file; if the node has no StageAreaLoadParameters children,
            ' Load stays empty and every stage reads as inactive with q = 0.
            Load.Clear()
            ' Elements may appear in any order, and names not listed are skipped. Boolean and
            ' numeric fields convert InnerText implicitly, so text that does not convert throws.
            For Each XMLS As Xml.XmlNode In x2.ChildNodes
                Select Case XMLS.LocalName
                    Case "Name"
                        Me.Name = XMLS.InnerText
                    Case "IsPermanent"
                        Me.IsPermanent = XMLS.InnerText
                    Case "IsFullAreaLoad"
                        Me.IsFullAreaLoad = XMLS.InnerText
                    Case "Type"
                        Me.Type = XMLS.InnerText
                    Case "LoadIsULT"
                        Me.LoadIsULT = XMLS.InnerText
                    Case "IsSameAllStages"
                        Me.IsSameAllStages = XMLS.InnerText
                    Case "SurfaceLine"
                        ' A fresh SurfaceLine is created so that points from an earlier perimeter
                        ' cannot mix with the ones being read.
                        Me.Perim = New SurfaceLineModule.SurfaceLine
                        Me.Perim.ReadFromXML(XMLS)
                    Case "StageAreaLoadParameters"
                        Dim l As New StageAreaLoadParameters
                        l.ReadFromXML(XMLS)
                        Me.Load.Add(l)
                    Case "LoadIsNormal"
                        Me.LoadIsNormal = XMLS.InnerText
                    Case "LoadVector"
                        ' Unlike Perim, LoadVector is read into the existing instance rather than
                        ' into a new one.
                        Me.LoadVector.ReadFromXML(XMLS)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Measures the same polygon GetPerimeterPTS produces, so a full-area load measures the
        ''' footing path while a partial load measures its own placed perimeter.
        ''' </summary>
        Public Function GetArea(ByRef F As FootingModule.Footing)
            Dim Px() As Double
            Dim Py() As Double
            GetPerimeterPTS(Px, Py, F)
            Return GeometryHelpers.Region_Area(Px, Py, True)
        End Function
        ''' <summary>
        ''' Fills X1 and Y1 in place through ByRef; a partial load with no perimeter points leaves
        ''' both arrays as Nothing.
        ''' </summary>
        Public Sub GetPerimeterPTS(ByRef X1() As Double, ByRef Y1() As Double, ByRef F As FootingModule.Footing)
            If Me.IsFullAreaLoad = True Then
                F.GeneratePathPTS(X1, Y1, True, False)
            Else
                Dim I As Integer
                X1 = Nothing
                Y1 = Nothing
                Dim N As Integer = Me.Perim.Points.Count - 1
                If N >= 0 Then
                    ReDim X1(0 To N)
                    ReDim Y1(0 To N)
                    For I = 0 To N
                        X1(I) = Me.Perim.Points(I).X
                        Y1(I) = Me.Perim.Points(I).Y
                    Next
                    ' The points are passed through Move_Coordinates with the footing centre
                    ' first, then through Rotate_CoordinatesMult about that same centre with THETA
                    ' converted by ToRadians. This order lets a perimeter stored relative to the
                    ' footing follow the footing's position and angle.
                    GeometryHelpers.Move_Coordinates(X1, Y1, F.CenterX, F.CenterY)
                    GeometryHelpers.Rotate_CoordinatesMult(X1, Y1, F.CenterX, F.CenterY, GeometryHelpers.ToRadians(F.THETA))
                End If
            End If
        End Sub

        '*******************************************************************************
        '*     This function returns the pressure load, q, acting on the selected slab surface
        '*     for a Stage MyStage according to the code user selects and the load group.
        '*******************************************************************************
        Public Function CalculateStageLoad(ByRef MyF As Double, ByRef S As SoilCodeDefaults.SoilCodeCase, ByRef POS_DIR As Integer) As Double

            ' Both factors start at 1, so any Type that no branch below matches leaves the
            ' pressure unfactored. For example, Type 52 with HasExtendedBS_6349_definitions set
            ' matches nothing and returns MyF unchanged.
            Dim F_Pos As Double = 1
            Dim F_Neg As Double = 1

            ' In this branch Types 3 to 11 reuse the permanent pair and Types 12 to 26 reuse the
            ' live pair, so 27 codes collapse onto three factor sets.
            If S.UseExtendedAASHTOdefinitions = False Then
                Select Case Me.Type
                    Case 0 'Permanent Load
                        F_Pos = S.F_LP
                        F_Neg = S.F_LPfavor
                    Case 1 'Live Load
                        F_Pos = S.F_LV
                        F_Neg = S.F_LVfavor
                    Case 2 'Earthquake
                        F_Pos = S.F_EQ
                        F_Neg = 0
                    Case 3 To 11
                        F_Pos = S.F_LP
                        F_Neg = S.F_LPfavor
                    Case 12 To 26
                        F_Pos = S.F_LV
                        F_Neg = S.F_LVfavor
                End Select
            Else

                ' Here each Type from 0 to 26 has its own min/max pair, except Type 20, which
                ' takes the live-load F_LV and F_LVfavor values.
                Select Case Me.Type
                    Case 0
                        F_Pos = S.FS_DeadLoad.ValMax
                        F_Neg = S.FS_DeadLoad.ValMin
                    Case 1
                        F_Pos = S.FS_LiveLoad.ValMax
                        F_Neg = S.FS_LiveLoad.ValMin
                    Case 2
                        F_Pos = S.FS_EQ.ValMax
                        F_Neg = S.FS_EQ.ValMin
                    Case 3
                        F_Pos = S.FS_CR.ValMax
                        F_Neg = S.FS_CR.ValMin
                    Case 4
                        F_Pos = S.FS_DW.ValMax
                        F_Neg = S.FS_DW.ValMin
                    Case 5
                        F_Pos = S.FS_DDRAG.ValMax
                        F_Neg = S.FS_DDRAG.ValMin
                    Case 6
                        F_Pos = S.FS_EH.ValMax
                        F_Neg = S.FS_EH.ValMin
                    Case 7
                        F_Pos = S.FS_EL.ValMax
                        F_Neg = S.FS_EL.ValMin
                    Case 8
                        F_Pos = S.FS_ES.ValMax
                        F_Neg = S.FS_ES.ValMin
                    Case 9
                        F_Pos = S.FS_EV.ValMax
                        F_Neg = S.FS_EV.ValMin
                    Case 10
                        F_Pos = S.FS_PS.ValMax
                        F_Neg = S.FS_PS.ValMin
                    Case 11
                        F_Pos = S.FS_SH.ValMax
                        F_Neg = S.FS_SH.ValMin
                    Case 12
                        F_Pos = S.FS_BR.ValMax
                        F_Neg = S.FS_BR.ValMin
                    Case 13
                        F_Pos = S.FS_CE.ValMax
                        F_Neg = S.FS_CE.ValMin
                    Case 14
                        F_Pos = S.FS_CT.ValMax
                        F_Neg = S.FS_CT.ValMin
                    Case 15
                        F_Pos = S.FS_CV.ValMax
                        F_Neg = S.FS_CV.ValMin
                    Case 16
                        F_Pos = S.FS_FR.ValMax
                        F_Neg = S.FS_FR.ValMin
                    Case 17
                        F_Pos = S.FS_Other.ValMax
                        F_Neg = S.FS_Other.ValMin
                    Case 18
                        F_Pos = S.FS_IM.ValMax
                        F_Neg = S.FS_IM.ValMin
                    Case 19
                        F_Pos = S.FS_LS.ValMax
                        F_Neg = S.FS_LS.ValMin
                    Case 20
                        F_Pos = S.F_LV
                        F_Neg = S.F_LVfavor
                    Case 21
                        F_Pos = S.FS_SE.ValMax
                        F_Neg = S.FS_SE.ValMin
                    Case 22
                        F_Pos = S.FS_TG.ValMax
                        F_Neg = S.FS_TG.ValMin
                    Case 23
                        F_Pos = S.FS_TU.ValMax
                        F_Neg = S.FS_TU.ValMin
                    Case 24
                        F_Pos = S.FS_WA.ValMax
                        F_Neg = S.FS_WA.ValMin
                    Case 25
                        F_Pos = S.FS_WL.ValMax
                        F_Neg = S.FS_WL.ValMin
                    Case 26
                        F_Pos = S.FS_WS.ValMax
                        F_Neg = S.FS_WS.ValMin
                End Select
            End If

            ' This block runs after either branch above, and codes above 26 match neither of them,
            ' so all factor choice for those codes happens here.
            If (Me.Type > 26) Then
                If S.HasExtendedBS_6349_definitions Then

                    Select Case Me.Type
                        Case 27
                            F_Pos = S.FS_WT.ValMax
                            F_Neg = S.FS_WT.ValMin
                        Case 28
                            F_Pos = S.FS_WV.ValMax
                            F_Neg = S.FS_WV.ValMin
                        Case 29
                            F_Pos = S.FS_FA_T.ValMax
                            F_Neg = S.FS_FA_T.ValMin
                        Case 30
                            F_Pos = S.FS_FA_C.ValMax
                            F_Neg = S.FS_FA_C.ValMin
                        Case 31
                            F_Pos = S.FS_FA_L.ValMax
                            F_Neg = S.FS_FA_L.ValMin
                        Case 32
                            F_Pos = S.FS_FA_B.ValMax
                            F_Neg = S.FS_FA_B.ValMin
                        Case 33
                            F_Pos = S.FS_BT_D.ValMax
                            F_Neg = S.FS_BT_D.ValMin
                        Case 34
                            F_Pos = S.FS_MR.ValMax
                            F_Neg = S.FS_MR.ValMin
                        Case 35
                            F_Pos = S.FS_MR_E.ValMax
                            F_Neg = S.FS_MR_E.ValMin
                        Case 36
                            F_Pos = S.FS_TH.ValMax
                            F_Neg = S.FS_TH.ValMin
                        Case 37
                            F_Pos = S.FS_SNOW.ValMax
                            F_Neg = S.FS_SNOW.ValMin
                        Case 38
                            F_Pos = S.FS_CRANE_LL.ValMax
                            F_Neg = S.FS_CRANE_LL.ValMin
                        Case 39
                            F_Pos = S.FS_CRANE_DL.ValMax
                            F_Neg = S.FS_CRANE_DL.ValMin
                    End Select
                Else


                    ' Without the extended set, any Type above 26 first takes the live-load pair;
                    ' Types 37 to 39 then override it, and the blocks below may override it again.
                    If S.UseExtendedAASHTOdefinitions = True Then
                        F_Pos = S.FS_LiveLoad.ValMax
                        F_Neg = S.FS_LiveLoad.ValMin
                    Else
                        F_Pos = S.F_LV
                        F_Neg = S.F_LVfavor
                    End If

                    Select Case Me.Type
                        Case 37
                            F_Pos = S.FS_SNOW.ValMax
                            F_Neg = S.FS_SNOW.ValMin
                        Case 38
                            F_Pos = S.FS_CRANE_LL.ValMax
                            F_Neg = S.FS_CRANE_LL.ValMin
                        Case 39
                            F_Pos = S.FS_CRANE_DL.ValMax
                            F_Neg = S.FS_CRANE_DL.ValMin
                    End Select

                End If
                ' Types 40 and 41 are resolved whether or not the extended set is present; for
                ' Type 41, HasAccidentalEC7 replaces the pair it just assigned.
                Select Case Me.Type
                    Case 40
                        F_Pos = S.FS_ICA.ValMax
                        F_Neg = S.FS_ICA.ValMin
                    Case 41
                        F_Pos = S.FS_BL.ValMax
                        F_Neg = S.FS_BL.ValMin
                        If S.HasAccidentalEC7 Then
                            F_Pos = S.FS_AccidentalEC7.ValMax
                            F_Neg = S.FS_AccidentalEC7.ValMin
                        End If
                End Select

                ' Types 42 to 51 take their own pairs when HasAS1170Factors is set; otherwise they
                ' fall back to the live-load pair.
                If (Me.Type >= 42 And Me.Type <= 51) Then
                    If S.HasAS1170Factors Then
                        Select Case Me.Type
                            Case 42
                                F_Pos = S.FS_AS1170_FLOORS_DISTRIBUTED.ValMax
                                F_Neg = S.FS_AS1170_FLOORS_DISTRIBUTED.ValMin
                            Case 43
                                F_Pos = S.FS_AS1170_FLOORS_DISTRIBUTED_STORAGE_OTHER.ValMax
                                F_Neg = S.FS_AS1170_FLOORS_DISTRIBUTED_STORAGE_OTHER.ValMin
                            Case 44
                                F_Pos = S.FS_AS1170_ROOFS_DISTRIBUTED_USED_FLOOR_ACT.ValMax
                                F_Neg = S.FS_AS1170_ROOFS_DISTRIBUTED_USED_FLOOR_ACT.ValMin
                            Case 45
                                F_Pos = S.FS_AS1170_ROOFS_DISTRIBUTED_OTHER.ValMax
                                F_Neg = S.FS_AS1170_ROOFS_DISTRIBUTED_OTHER.ValMin
                            Case 46
                                F_Pos = S.FS_AS1170_FLOORS_CONCENTRATED.ValMax
                                F_Neg = S.FS_AS1170_FLOORS_CONCENTRATED.ValMin
                            Case 47
                                F_Pos = S.FS_AS1170_FLOORS_CONCENTRATED_DOMESTIC.ValMax
                                F_Neg = S.FS_AS1170_FLOORS_CONCENTRATED_DOMESTIC.ValMin
                            Case 48
                                F_Pos = S.FS_AS1170_ROOFS_CONCENTRATED_USED_FLOOR_ACT.ValMax
                                F_Neg = S.FS_AS1170_ROOFS_CONCENTRATED_USED_FLOOR_ACT.ValMin
                            Case 49
                                F_Pos = S.FS_AS1170_ROOFS_CONCENTRATED_OTHER.ValMax
                                F_Neg = S.FS_AS1170_ROOFS_CONCENTRATED_OTHER.ValMin
                            Case 50
                                F_Pos = S.FS_AS1170_ROOFS_CONCENTRATED_BALLUSTRADES.ValMax
                                F_Neg = S.FS_AS1170_ROOFS_CONCENTRATED_BALLUSTRADES.ValMin
                            Case 51
                                F_Pos = S.FS_AS1170_LONG_TERM_MACHINE_TARE_WEIGHT.ValMax
                                F_Neg = S.FS_AS1170_LONG_TERM_MACHINE_TARE_WEIGHT.ValMin
                        End Select
                    Else
                        F_Neg = S.F_LVfavor
                        F_Pos = S.F_LV
                    End If
                End If
                ' Types 54 to 58 without HasAS1170Factors take F_WaterRES as the positive factor
                ' and F_WaterDR as the negative one.
                If (Me.Type >= 54 And Me.Type <= 58) Then
                    If S.HasAS1170Factors Then
                        Select Case Me.Type
                            Case 54
                                F_Pos = S.FS_AS1170_Flp_WellDefined.ValMax
                                F_Neg = S.FS_AS1170_Flp_WellDefined.ValMin
                            Case 55
                                F_Pos = S.FS_AS1170_Flp_NotWellDefined.ValMax
                                F_Neg = S.FS_AS1170_Flp_NotWellDefined.ValMin
                            Case 56 'Partial earth fill load due to difference between the High and the Low tide
                                F_Pos = S.FS_AS1170_FPND.ValMax
                                F_Neg = S.FS_AS1170_FPND.ValMin
                            Case 57 'Upthrust on basement floors and slabs 
                                F_Pos = S.FS_AS1170_FeU.ValMax
                                F_Neg = S.FS_AS1170_FeU.ValMin
                            Case 58 'Permanent stable (lateral earth) effects 
                                F_Pos = S.FS_AS1170_Fe.ValMax
                                F_Neg = S.FS_AS1170_Fe.ValMin
                        End Select
                    Else
                        F_Neg = S.F_WaterDR
                        F_Pos = S.F_WaterRES
                    End If
                End If

            End If

            ' POS_DIR > 0 applies F_Pos to non-negative pressures and F_Neg to negative ones,
            ' POS_DIR < 0 swaps that choice, and zero always uses F_Pos. For example, with F_Pos =
            ' 1.35 and F_Neg = 1.0, MyF = -10 gives -10 when POS_DIR = 1 and -13.5 when POS_DIR =
            ' -1.
            Dim Factor As Double = 1
            If POS_DIR > 0 Then
                If MyF >= 0 Then
                    Factor = F_Pos
                Else
                    Factor = F_Neg
                End If
            ElseIf POS_DIR < 0 Then
                If MyF >= 0 Then
                    Factor = F_Neg
                Else
                    Factor = F_Pos
                End If
            Else
                Factor = F_Pos
            End If
            Return MyF * Factor

        End Function

        ''' <summary>
        ''' Only the stage pressures are converted here; the perimeter and the load vector are left
        ''' unchanged.
        ''' </summary>
        Public Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            Dim L As StageAreaLoadParameters
            For Each L In Me.Load
                L.ModifyUnits(u, DoRound)
            Next
        End Sub
        ''' <summary>
        ''' nST is the last stage index, so the target is nST + 1 entries; a uniform load keeps its
        ''' single entry. For example, 5 entries with nST = 2 removes indices 4 and 3 from the top
        ''' down, which keeps the remaining indices valid, while nST = 6 calls AddStage twice, and
        ''' each new entry copies the one before it.
        ''' </summary>
        Public Sub AdjustForNumberOfStages(ByRef nST As Integer)
            If Me.IsSameAllStages = True Then Exit Sub
            Dim I As Integer
            Dim F As Integer = Me.Load.Count - 1
            If F > nST Then
                For I = F To nST + 1 Step -1
                    Me.Load.RemoveAt(I)
                Next
            ElseIf F < nST Then
                For I = F + 1 To nST
                    Me.AddStage()
                Next
            End If
        End Sub


    End Class


    ''' <summary>
    ''' One stage's pressure and whether the load acts in that stage; both fields start at their
    ''' type defaults, 0 and False.
    ''' </summary>
    Public Class StageAreaLoadParameters

        Public IsActive As Boolean
        Public q As Double

        Public Sub New()
        End Sub
        ''' <summary>
        ''' The ID attribute is the position given by the owning AreaLoad, and ReadFromXML does not
        ''' read it back.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement("StageAreaLoadParameters")
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("q", Me.q)
            w.WriteElementString("IsActive", Me.IsActive)
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Replaces the caller's reference with a new instance instead of filling the existing one,
        ''' so the caller must pass a variable or writable property to receive the result.
        ''' </summary>
        Public Sub Copy(ByRef S2 As StageAreaLoadParameters)
            S2 = New StageAreaLoadParameters
            S2.IsActive = Me.IsActive
            S2.q = Me.q
        End Sub
        ''' <summary>
        ''' Elements not present in the node keep their current values, which for a new instance
        ''' means q = 0 and inactive.
        ''' </summary>
        Public Sub ReadFromXML(ByRef x2 As Xml.XmlNode)
            For Each XMLS As Xml.XmlNode In x2.ChildNodes
                Select Case XMLS.LocalName
                    Case "q"
                        Me.q = XMLS.InnerText
                    Case "IsActive"
                        Me.IsActive = XMLS.InnerText()
                End Select
            Next
        End Sub
        ''' <summary>
        ''' q is multiplied by the SectionModulus factor of u; when DoRound is set, it is then
        ''' rounded to u.o decimal places.
        ''' </summary>
        Public Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            q *= u.SectionModulus
            If DoRound = True Then q = Math.Round(q, u.o)
        End Sub
    End Class
End Module
''' <summary>
''' Plain containers for joint reactions: a named joint with coordinates, and its list of
''' per-load-case force and moment results.
''' </summary>
Module MOD_ETABS_Joint

    Public Class JointReactionDataETABS

        Public Name As String
        Public X As Double
        Public Y As Double
        Public Z As Double
        Public RES As New List(Of JointResultsETABS)

        ''' <summary>
        ''' A linear scan that returns the first joint whose Name equals NAMEtoMatch under the =
        ''' operator; a null list, an empty list or no match all return Nothing.
        ''' </summary>
        Public Shared Function ReturnFromNameMatch(ByRef L As List(Of JointReactionDataETABS), ByRef NAMEtoMatch As String) As JointReactionDataETABS
            If L Is Nothing Then Return Nothing
            If L.Count = 0 Then Return Nothing
            For Each J In L
                If J.Name = NAMEtoMatch Then Return J
            Next
            Return Nothing
        End Function
    End Class
    Public Class JointResultsETABS
        Public LoadCase As String
        ''' <summary>
        ''' Starts True, so a result counts as active until it is switched off.
        ''' </summary>
        Public IsActive As Boolean = True
        Public FX As Double
        Public FY As Double
        Public FZ As Double
        Public MX As Double
        Public MY As Double
        Public MZ As Double
        Public StepNum As String
        Public StepTyp As String
        ''' <summary>
        ''' The sum of absolute values is zero only when all six components are exactly 0, so any
        ''' tiny non-zero value makes this False; a NaN component also gives False because NaN never
        ''' equals 0.
        ''' </summary>
        Public Function IsZERO() As Boolean
            If Math.Abs(FX) + Math.Abs(FY) + Math.Abs(FZ) + Math.Abs(MX) + Math.Abs(MY) + Math.Abs(MZ) = 0 Then Return True
            Return False
        End Function
    End Class

End Module
