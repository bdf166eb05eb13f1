' Spreads a total seismic soil force FEQ over the wall nodes as a straight-line pressure profile
' and then writes such profiles into the wall solver's earthquake load tables.
' EQ_DistributeTrapezoid reads node elevations from MyW.RES.EL and fills EQ_I and EQ_J node by
' node. It returns the height it used through H, appends a text trace to tempECHO and, when
' OptRecordXML is set, appends formula lines to MyXML. EQ_PassToWall copies arrays of that form
' into column MyN of MyW.EarthquakeAc and MyW.EarthquakeAd, with a sign set by DR_SIDE. In both
' methods, ST.EQ_Hexc decides whether pressure is cut off at an excavation node.
Partial Module MOD_Seismic
    Partial Public Class SeismicWallResultCalculator
   
#Region "RESULT CALCULATION - Earth Pressure Coefficient - CSA & Ishihara & Machairas & Tsai"
        ''' <summary>
        ''' In the default shape the pressure is 1.6F/H at the surface node and falls linearly to
        ''' 0.4F/H at depth H. Its area is therefore F and its centroid sits 0.6H above the bottom;
        ''' for example, F=100 and H=10 give a top of 16, a bottom of 4 and a drop of 1.2 per unit
        ''' depth. The user shape takes its top value from ST.EQ_TrapTopPercent, and nodes below
        ''' nBase are cleared at the end.
        ''' </summary>
        Public Shared Sub EQ_DistributeTrapezoid(ByRef ST As StageListHelpers.StageSettings, ByRef MyW As WallAnalysis.WallSolver, ByRef iSUR As Integer,
                        ByRef H As Double, ByRef FEQ As Double, ByRef nBase As Integer, ByRef nEXC As Integer, ByRef tempECHO As String, ByRef MySpaceS As String,
                        ByRef EQ_I() As Double, ByRef EQ_J() As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef OptRecordXML As Boolean, ByRef MyXML As FormulaFormatting.FractionBuilder)
            Dim i As Integer
            Dim myak As Double
            Dim myaki As Double
            '
            If ST.EQ_UseCustomTrapezoid = False Then
                If (ST.EQ_Hexc = False) Then
                    i = iSUR
                    ' Here H spans from the surface node to the last node, while the loop below
                    ' fills only down to nBase, so the profile is scaled over the full wall
                    ' height.
                    H = (MyW.RES.EL(iSUR) - MyW.RES.EL(MyW.NodeCount()))
                    ' myak = 2F/H and myaki = 0.6·myak/H = 1.2F/H², so 0.8·myak gives the 1.6F/H
                    ' top value and myaki is the decrease per unit depth that brings it to 0.4F/H
                    ' at depth H.
                    myak = 2.0# * FEQ / H
                    myaki = 0.6 * myak / H
                    tempECHO &= MySpaceS & "*     Soil seismic surcharge at surface EQK.top= 1.6 x Feqk x / H = 2 x " & Math.Round(FEQ, 3) & "/" & Math.Round(H, 3) & " = " & Math.Round(0.8 * myak, 3) & MyI.UnitS & vbCrLf
                    tempECHO &= MySpaceS & "*     Soil seismic surcharge at bottom EQK.bot= 0.4 x Feqk x / H = 0.4 x " & Math.Round(FEQ, 3) & "/" & Math.Round(H, 3) & " = " & Math.Round(0.4 * FEQ / H, 3) & MyI.UnitS & vbCrLf
                    If OptRecordXML Then
                        MyXML.Add_SimpleText("Redistribute M-O soil induced seismic pressures as an inverted trapezoid with centroid at 60% of H:")
                        MyXML.Add_TwoParameterFraction(GeometryHelpers.GREEK_DELTA_CAP & "EQ", "top", "1.6 F", "eqk", "H", "wall", Math.Round(0.8 * myak, 3), MyI.UnitS & " (M-O soil seismic pressure at top)")
                        MyXML.Add_TwoParameterFraction(GeometryHelpers.GREEK_DELTA_CAP & "EQ", "bot", "0.4 F", "eqk", "H", "wall", Math.Round(0.4 * FEQ / H, 3), MyI.UnitS & " (M-O soil Seismic pressure at top)")
                    End If
                    ' Both arrays receive the same value at each node, taken from that node's
                    ' depth below the surface node.
                    For i = iSUR To nBase
                        'calculate horizontal surcharge projected
                        EQ_I(i) = 0.8 * myak - myaki * (MyW.RES.EL(iSUR) - MyW.RES.EL(i))
                        EQ_J(i) = 0.8 * myak - myaki * (MyW.RES.EL(iSUR) - MyW.RES.EL(i))
                    Next i
                    ' After the loop, EQ_I at the surface node and EQ_J at the last node are set
                    ' to zero, so those two entries carry no pressure.
                    EQ_I(iSUR) = 0.0#
                    EQ_J(MyW.NodeCount()) = 0.0#
                Else
                    'The effect of exacavation level nEXC is it forces the application of seismic pressures to occur from surface down to excavation level nEXC
                    i = iSUR
                    ' With EQ_Hexc the height stops at nBase, so the whole force F is packed
                    ' between the surface node and nBase instead of over the full wall.
                    H = (MyW.RES.EL(i) - MyW.RES.EL(nBase))
                    myak = 2.0# * FEQ / H
                    myaki = 0.6 * myak / H
                    tempECHO &= MySpaceS & "*     Soil seismic surcharge at surface EQK.top= 1.6 x Feqk x / H = 2 x " & Math.Round(FEQ, 3) & "/" & Math.Round(H, 3) & " = " & Math.Round(0.8 * myak, 3) & MyI.UnitS & vbCrLf
                    tempECHO &= MySpaceS & "*     Soil seismic surcharge at bottom EQK.bot= 0.4 x Feqk x / H = 0.4 x " & Math.Round(FEQ, 3) & "/" & Math.Round(H, 3) & " = " & Math.Round(0.4 * FEQ / H, 3) & MyI.UnitS & vbCrLf
                    tempECHO &= MySpaceS & "*     Seismic pressures below bottom set to zero. " & vbCrLf
                    If OptRecordXML Then
                        MyXML.Add_SimpleText("Redistribute M-O soil induced seismic pressures as an inverted trapezoid with centroid at 60% of H:")
                        MyXML.Add_TwoParameterFraction(GeometryHelpers.GREEK_DELTA_CAP & "EQ", "top", "1.6 F", "eqk", "H", "exc", Math.Round(0.8 * myak, 3), MyI.UnitS & " (M-O soil seismic pressure at top)")
                        MyXML.Add_TwoParameterFraction(GeometryHelpers.GREEK_DELTA_CAP & "EQ", "bot", "0.4 F", "eqk", "H", "exc", Math.Round(0.4 * FEQ / H, 3), MyI.UnitS & " (M-O soil Seismic pressure at top)")
                    End If
                    For i = iSUR To nBase
                        'calculate horizontal surcharge projected
                        EQ_I(i) = 0.8 * myak - myaki * (MyW.RES.EL(iSUR) - MyW.RES.EL(i))
                        EQ_J(i) = 0.8 * myak - myaki * (MyW.RES.EL(iSUR) - MyW.RES.EL(i))
                    Next i
                    EQ_I(iSUR) = 0.0#
                    ' When nEXC lies above nBase, EQ_J at nEXC and both arrays from nEXC+1 to
                    ' nBase become zero. The part of the trapezoid below nEXC is dropped, not
                    ' redistributed, so the applied total is then less than F.
                    If nEXC < nBase Then
                        EQ_J(nEXC) = 0.0#
                        For i = nEXC + 1 To nBase
                            EQ_I(i) = 0.0#
                            EQ_J(i) = 0.0#
                        Next i
                        EQ_I(MyW.NodeCount()) = 0.0#
                        EQ_J(MyW.NodeCount()) = 0.0#
                    End If
                End If
            Else
                'User defined trapezoidal distribution for Mononobe Okabe, top percent
                tempECHO &= MySpaceS & "*     User defined trapezoidal distribution for Mononobe Okabe, top percent= " & Math.Round(ST.EQ_TrapTopPercent, 2) & "%" & vbCrLf
                Dim myLoadPercTop As Double = ST.EQ_TrapTopPercent
                '
                If (ST.EQ_Hexc = False) Then
                    'calculate unit loads at surface top
                    i = iSUR
                    H = (MyW.RES.EL(iSUR) - MyW.RES.EL(MyW.NodeCount()))
                    ' The top value is p percent of 2F/H; for example, F=100, H=10 and p=60 give
                    ' myak = 12.
                    myak = 2.0# * FEQ * (myLoadPercTop / 100.0#) / H
                    myaki = 0
                    If myLoadPercTop < 100 Then
                        'the excavation zone is set zero
                        myaki = Math.Max(FEQ * 2.0# / H - myak, 0)
                    End If
                    If OptRecordXML Then
                        MyXML.Add_SimpleText("Redistribute M-O soil induced seismic pressures as an inverted trapezoid defined by user:")
                        MyXML.Add_TwoParameterFraction(GeometryHelpers.GREEK_DELTA_CAP & "EQ", "top", "2 " & Math.Round(myLoadPercTop, 3) & "% F", "eqk", "100 H", "wall", Math.Round(myak, 3), MyI.UnitS & " (M-O soil seismic pressure at top)")
                        MyXML.Add_OneParameterMergeTwoParameterFraction("EQ", "bot", "- EQ", "top", "-", "2 F", "eqk", "H", "wall", Math.Round(myaki, 3), MyI.UnitS)
                    End If
                    ' Interpolates linearly from myak at the surface node down to myaki at depth H
                    ' below it.
                    For i = iSUR To nBase
                        'calculate horizontal surcharge projected
                        EQ_I(i) = myak - (myak - myaki) * (MyW.RES.EL(iSUR) - MyW.RES.EL(i)) / H
                        EQ_J(i) = myak - (myak - myaki) * (MyW.RES.EL(iSUR) - MyW.RES.EL(i)) / H
                    Next i
                    EQ_I(iSUR) = 0.0#
                    EQ_J(MyW.NodeCount()) = 0.0#
                Else
                    'The effect of exacavation level nEXC is it forces the application of seismic pressures to occur from surface down to excavation level nEXC
                    'calculate unit loads at surface top
                    i = iSUR
                    ' H ends at nBase, as in the default EQ_Hexc branch, so the user shape is
                    ' fitted between the surface node and nBase.
                    H = (MyW.RES.EL(i) - MyW.RES.EL(nBase))
                    myak = 2.0# * FEQ * (myLoadPercTop / 100.0#) / H
                    myaki = 0
                    If myLoadPercTop < 100 Then
                        'the excavation zone is set zero
                        myaki = Math.Max(FEQ * 2.0# / H - myak, 0)
                    End If
                    tempECHO &= MySpaceS & "*     Seismic pressures below bottom set to zero. " & vbCrLf
                    If OptRecordXML Then
                        MyXML.Add_SimpleText("Redistribute M-O soil induced seismic pressures as an inverted trapezoid defined by user:")
                        MyXML.Add_TwoParameterFraction(GeometryHelpers.GREEK_DELTA_CAP & "EQ", "top", "2 " & Math.Round(myLoadPercTop, 3) & "% F", "eqk", "100 H", "exc", Math.Round(myak, 3), MyI.UnitS & " (M-O soil seismic pressure at top)")
                        MyXML.Add_OneParameterMergeTwoParameterFraction("EQ", "bot", "- EQ", "top", "-", "2 F", "eqk", "H", "exc", Math.Round(myaki, 3), MyI.UnitS)
                    End If
                    For i = iSUR To nBase
                        'calculate horizontal surcharge projected
                        EQ_I(i) = myak - (myak - myaki) * (MyW.RES.EL(iSUR) - MyW.RES.EL(i)) / H
                        EQ_J(i) = myak - (myak - myaki) * (MyW.RES.EL(iSUR) - MyW.RES.EL(i)) / H
                    Next i
                    EQ_I(iSUR) = 0.0#
                    ' Cuts the profile off at nEXC in the same way as the default branch, clearing
                    ' every entry from nEXC+1 to nBase and the last node.
                    If nEXC < nBase Then
                        EQ_J(nEXC) = 0.0#
                        For i = nEXC + 1 To nBase
                            EQ_I(i) = 0.0#
                            EQ_J(i) = 0.0#
                        Next i
                        EQ_I(MyW.NodeCount()) = 0.0#
                        EQ_J(MyW.NodeCount()) = 0.0#
                    End If
                End If
            End If
            '
            If nBase < MyW.NodeCount() Then
                'the depth of the wall is below excavation level, so there is no seismic pressure acting behind the wall below excavation level
                For i = nBase + 1 To MyW.NodeCount()
                    EQ_I(i) = 0.0#
                    EQ_J(i) = 0.0#
                Next i
            End If
        End Sub
        '
#Region "CALC EQ_R Mononobe-Okabe Values-- Machairas Iskander    4 Nov 2015"
        '
        Public Shared Sub EQ_PassToWall(ByRef MyW As WallAnalysis.WallSolver, ByRef MyN As Integer, ByRef DR_SIDE As Integer,
                                        ByRef EQI() As Double, ByRef EQJ() As Double, ByRef ST As StageListHelpers.StageSettings, ByRef n As Integer)
            '--------------------------------
            '/ ASSIGN SEISMIC PRESSURE TO WALL
            Select Case DR_SIDE
                ' DR_SIDE 0 and -1 copy the arrays unchanged and 1 negates them, so the pressure
                ' acts the other way. Any other value writes nothing. Only nodes 0 to n of column
                ' MyN are set.
                Case 0
                    For i As Integer = 0 To n                   '// DEEP SOIL
                        MyW.EarthquakeAc(i, MyN) = EQI(i)
                        MyW.EarthquakeAd(i, MyN) = EQJ(i)
                    Next i
                Case -1
                    For i As Integer = 0 To n
                        MyW.EarthquakeAc(i, MyN) = EQI(i)
                        MyW.EarthquakeAd(i, MyN) = EQJ(i)
                    Next i
                Case 1
                    For i As Integer = 0 To n
                        MyW.EarthquakeAc(i, MyN) = -EQI(i)
                        MyW.EarthquakeAd(i, MyN) = -EQJ(i)
                    Next i
            End Select
            '
            If (ST.EQ_Hexc = True) Then
                ' With EQ_Hexc, EarthquakeAd at node n is zeroed and both tables are cleared from
                ' n+1 up to, but not including, the last node. The i < NodeCount test leaves
                ' whatever the last node already held.
                MyW.EarthquakeAd(n, MyN) = 0.0# 'excavation at surface
                For i As Integer = n + 1 To MyW.NodeCount()
                    If i < MyW.NodeCount() Then                        '// DEEP SOIL
                        MyW.EarthquakeAc(i, MyN) = 0
                        MyW.EarthquakeAd(i, MyN) = 0
                    End If
                Next i
            End If
        End Sub

#End Region '== ROUTINE COULOMB ACTIVE EARTH PRESSURE FOR DISPLACEMENT THRESHHOLD
#End Region


    End Class
End Module
