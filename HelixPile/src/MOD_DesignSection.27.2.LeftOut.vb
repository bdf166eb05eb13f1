' Holds a set of staged trapezoidal loads on one pile and works out, stage by stage, which load
' factor applies to each of them. CalculateAllLoadsAllStages gets a soil code case for each stage
' and hands it to calculateLoadFactors. That method adds the factored loads to the pile's own
' anchor loads, picks the +1 or -1 factor branch for each direction, and writes factored start and
' end intensities into Combinations. Draw reads only Combinations and paints each active load as a
' filled quadrilateral beside a rotated pile. Combinations is matched to myLoads by index, and
' every stage edit is applied to both lists so their per-stage arrays stay the same length.
Imports HelixPile.MOD_GlobalConstants
Imports HelixPile.MODgraphs
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports System.Math

Imports OpenTK
Imports OpenTK.Graphics
Imports OpenTK.Graphics.OpenGL
Imports System.Numerics
Imports DeepExCloud.MODeec7
Imports HelixPile.MODcpt
Imports HelixPile.MOD_LoadGroup
Imports HelixPile.MOD_Helical
Imports System.Linq
Imports DeepExCloud

Partial Module MOD_DesignSection


    ''' <summary>
    ''' Combinations must hold at least as many entries as myLoads, because calculateLoadFactors
    ''' writes Combinations(i) for every index i of myLoads.
    ''' </summary>
    Public Class TrapLoadGroup

        ''' <summary>
        ''' Loads as entered; their per-stage ForceHor/ForceVer drive the factor choice, and their
        ''' Qxs/Qxf/Qzs/Qzf are the unfactored intensities that get multiplied.
        ''' </summary>
        Public myLoads As New List(Of Loads.StagedLoad)
        ''' <summary>
        ''' Same index as myLoads; receives the factored intensities for each stage and is the only
        ''' list Draw reads.
        ''' </summary>
        Public Combinations As New List(Of Loads.StagedLoad)
        Public alongPile As Boolean = True

        Public Sub New()

        End Sub

        Public Sub CalculateAllLoadsAllStages(ByRef DS As SummaryTableBuilder.DesignSection, ByRef iPile As Integer)
            ' A failure in any stage skips that statement and carries on, so Combinations can keep
            ' values from an earlier run for the stage that failed.
            On Error Resume Next
            Dim nCase As Integer = DS.Return_UserCodeIndex()
            Dim TempCode As SoilCodeDefaults.SoilCodeSet = Nothing
            ' TempCode is reset once and then refilled for each stage by Return_TempUserCode
            ' before it is used.
            Reset_SoilCode(TempCode)
            With DS
                For i = 0 To .Stages.Count - 1
                    'looping in stages
                    .Return_TempUserCode(i, nCase, TempCode)
                    ' Only the first case of the per-stage code set is used for factoring.
                    calculateLoadFactors(i, TempCode.Cases(0), DS, iPile)
                Next
            End With

        End Sub

        ''' <summary>
        ''' Each total starts from the anchor's own load for this stage and adds every trapezoidal
        ''' load factored with sign +1 (Xmax, Zcomp) and -1 (Xmin, ZTension). If
        ''' CalculateStageLoad(5,S,1) returned 7.5 and CalculateStageLoad(5,S,-1) returned 5, then
        ''' with anchor loads of 10 and 10 the totals are 17.5 and 15, and the +1 branch below is
        ''' taken.
        ''' </summary>
        Public Sub calculateLoadFactors(ByVal nstage As Integer, ByRef S As SoilCodeCase, ByRef DS As SummaryTableBuilder.DesignSection, ByRef iPile As Integer)
            'Returns the total force to consider for bearing capacity calculation
            Dim TotalXmax As Single = DS.Anchors3(iPile).MyLoads.HorizontalXPrimary(nstage)
            Dim TotalXmin As Single = DS.Anchors3(iPile).MyLoads.HorizontalXSecondary(nstage)
            Dim TotalZcomp As Single = DS.Anchors3(iPile).MyLoads.AxialPrimary(nstage)
            Dim TotalZTension As Single = DS.Anchors3(iPile).MyLoads.AxialSecondary(nstage)

            For i = 0 To Me.myLoads.Count - 1
                TotalXmax = TotalXmax + Me.myLoads(i).CalculateStageLoad(Me.myLoads(i).ForceHor(nstage), S, 1)
                TotalXmin = TotalXmin + Me.myLoads(i).CalculateStageLoad(Me.myLoads(i).ForceHor(nstage), S, -1)
                TotalZcomp = TotalZcomp + Me.myLoads(i).CalculateStageLoad(Me.myLoads(i).ForceVer(nstage), S, 1)
                TotalZTension = TotalZTension + Me.myLoads(i).CalculateStageLoad(Me.myLoads(i).ForceVer(nstage), S, -1)
            Next
            'now rank loads on qmax and qtens
            For i = 0 To Me.myLoads.Count - 1
                ' When Xmin is smaller, the +1 factor governs; equal totals fall to the -1 branch.
                ' Passing Math.Sign of the force gives the factor for a unit load of that sign,
                ' which then scales the unfactored start (s) and end (f) intensities.
                If TotalXmin < TotalXmax Then
                    Me.Combinations(i).Qxs(nstage) = Me.myLoads(i).CalculateStageLoad(Math.Sign(Me.myLoads(i).ForceHor(nstage)), S, 1) * myLoads(i).Qxs(nstage)
                    Me.Combinations(i).Qxf(nstage) = Me.myLoads(i).CalculateStageLoad(Math.Sign(Me.myLoads(i).ForceHor(nstage)), S, 1) * myLoads(i).Qxf(nstage)
                Else
                    Me.Combinations(i).Qxs(nstage) = Me.myLoads(i).CalculateStageLoad(Math.Sign(Me.myLoads(i).ForceHor(nstage)), S, -1) * myLoads(i).Qxs(nstage)
                    Me.Combinations(i).Qxf(nstage) = Me.myLoads(i).CalculateStageLoad(Math.Sign(Me.myLoads(i).ForceHor(nstage)), S, -1) * myLoads(i).Qxf(nstage)
                End If
                ' The vertical direction gets the same choice, made independently of the
                ' horizontal one, so a load can take different factor branches for X and Z.
                If TotalZTension < TotalZcomp Then
                    Me.Combinations(i).Qzs(nstage) = Me.myLoads(i).CalculateStageLoad(Math.Sign(Me.myLoads(i).ForceVer(nstage)), S, 1) * myLoads(i).Qzs(nstage)
                    Me.Combinations(i).Qzf(nstage) = Me.myLoads(i).CalculateStageLoad(Math.Sign(Me.myLoads(i).ForceVer(nstage)), S, 1) * myLoads(i).Qzf(nstage)
                Else
                    Me.Combinations(i).Qzs(nstage) = Me.myLoads(i).CalculateStageLoad(Math.Sign(Me.myLoads(i).ForceVer(nstage)), S, -1) * myLoads(i).Qzs(nstage)
                    Me.Combinations(i).Qzf(nstage) = Me.myLoads(i).CalculateStageLoad(Math.Sign(Me.myLoads(i).ForceVer(nstage)), S, -1) * myLoads(i).Qzf(nstage)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Sums the factored vertical forces of the loads active at stage MyN1, with +1 for
        ''' compression and -1 for tension. A Nothing or empty list returns 0. It reads myLoads
        ''' directly, not Combinations.
        ''' </summary>
        Public Function ReturnTrapezoidalLoadAxial(ByRef MyN1 As Integer, ByVal IsTension As Boolean, ByRef S As SoilCodeCase) As Double
            Dim myload, result As Double
            result = 0
            Dim n1 As Integer
            If myLoads Is Nothing Then Return 0
            If myLoads.Count = 0 Then Return 0
            If Not IsTension Then
                For i = 0 To myLoads.Count - 1
                    ' A stage index past a load's IsActive array is clamped to that load's last
                    ' stage.
                    n1 = Min(MyN1, myLoads(i).IsActive.GetUpperBound(0))
                    If myLoads(i).IsActive(n1) Then
                        myload = myLoads(i).CalculateStageLoad(myLoads(i).ForceVer(n1), S, 1)
                        result = result + myload
                    End If
                Next
            Else
                For i = 0 To Me.myLoads.Count - 1
                    n1 = Min(MyN1, myLoads(i).IsActive.GetUpperBound(0))
                    If myLoads(i).IsActive(n1) Then
                        myload = myLoads(i).CalculateStageLoad(myLoads(i).ForceVer(n1), S, -1)
                        result = result + myload
                    End If
                Next
            End If
            Return result
        End Function

        ''' <summary>
        ''' Draws each active combination as four points. Pt2 and Pt4 lie on the pile face at Li and
        ''' Lf, and Pt1 and Pt3 are pushed off the face by the scaled start and end intensities. All
        ''' four are rotated to the pile angle and moved to screen coordinates.
        ''' </summary>
        Public Sub Draw(ByRef g As Graphics, ByVal MyStage As Integer, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphDrawing2.GraphSettings, ByVal MyI As ProjectInfoHelper.ProjectInfo2, ByVal SCLLOAD As Double, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef MyFont As Font, ByRef MySP As Helical_Pile, ByRef OptShowTensionB As Boolean, ByRef OptCombineLatAxial As Boolean)
            Dim MyPen As New Pen(Color.DimGray)
            Dim MyBrush As New SolidBrush(Color.Orange)
            Dim i As Integer
            Dim sclX As Double, sclY As Double
            sclX = MyG.XScale
            sclY = MyG.YScale
            Dim SignRotX, SignRotY As Integer
            Dim Xmin, Ymin As Double

            ' A pile angle of 90 gives ANGLE 0, so Cos is 1, Sin is 0, and points are placed
            ' without rotation.
            Dim ANGLE As Single = 90 - MySP.Angle
            ' A reversed X axis flips the sign of X offsets and measures from Xmax instead of
            ' Xmin.
            If Not MyG.ReverseXAxis Then
                SignRotX = 1
                Xmin = MyG.Xmin
            Else
                SignRotX = -1
                Xmin = MyG.Xmax
            End If

            ' DrawCurve flips the Y direction in the same way, measuring from Ymax.
            If Not MyG.DrawCurve Then
                SignRotY = 1
                Ymin = MyG.Ymin
            Else
                SignRotY = -1
                Ymin = MyG.Ymax
            End If

            'Find maximum dimension

            MyPen.Width = 1.0!
            Dim Dpile, maxF As Single
            ' Dpile is the widest outer dimension of the shaft: helical diameter, grout, external
            ' pipe or RC height, or for other piles the largest getDside over the sections in Li.
            If MySP.IsHelical Then
                Dpile = 0
                Dpile = Math.Max(Dpile, ModMain.HelicalAnchors(MySP.Index).Dp)
                If MySP.ShaftIsGrouted Then Dpile = Math.Max(Dpile, MySP.ShaftGroutDiameter)
                If ModMain.HelicalAnchors(MySP.Index).HasExternalPipe Then Dpile = Math.Max(Dpile, ModMain.HelicalAnchors(MySP.Index).ExternalPipe.Dp)
                If ModMain.HelicalAnchors(MySP.Index).HasExternalRC Then Dpile = Math.Max(Dpile, ModMain.HelicalAnchors(MySP.Index).RC.Height)
            Else
                Dpile = 0
                For i = 1 To MySP.Li.Count
                    If ModMain.NonHelicalSections(MySP.Li(i - 1).NonHelicalIndex).getDside > Dpile Then Dpile = ModMain.NonHelicalSections(MySP.Li(i - 1).NonHelicalIndex).getDside
                Next
            End If
            Dim n1 As Integer
            For i = 0 To Me.Combinations.Count - 1
                ' Loads that are the same in all stages always read stage 0.
                If Combinations(i).IsSameAllStages Then n1 = 0 Else n1 = MyStage
                maxF = Math.Max(maxF, Math.Max(Math.Max(Math.Max(Math.Abs(Combinations(i).Qxf(n1)), Math.Abs(Combinations(i).Qxs(n1))), Math.Abs(Combinations(i).Qzf(n1))), Math.Abs(Combinations(i).Qzs(n1))))
            Next
            ' Guards the divisions below when every intensity at this stage is zero.
            If maxF = 0 Then maxF = 1

            Dim Pt1, Pt2, Pt3, Pt4 As Point
            Dim rescX, rescY As Single
            Dim MyDSForPile As New GraphDrawing2.SeriesStyle
            For i = 0 To Me.Combinations.Count - 1
                If Combinations(i).IsSameAllStages Then n1 = 0 Else n1 = MyStage
                If Combinations(i).IsActive(n1) Or Combinations(i).IsSameAllStages Then
                    ' scl is half of the larger of the pile width and 60 pixels expressed in model
                    ' units. With sclX=2, ConvDX=1 and Dpile=10, the result is max(10,30)/2=15, so
                    ' the largest intensity is drawn 15 units (30 pixels) off the face.
                    Dim scl As Single = Math.Max(Dpile, 60 / MyI.ConvDX / sclX) * MyI.ConvDX / 2
                    MyPen.Color = Color.Red
                    ' The offset starts at the pile face (-Dpile/2) and moves by scl*Q/maxF, so
                    ' the largest magnitude reaches exactly scl. The Z intensity shifts the point
                    ' along the pile from Li measured below the pile top Z.
                    rescX = -Dpile * MyI.ConvDX / 2 * SignRotX - scl * Combinations(i).Qxs(n1) / maxF 'convert to pixels
                    rescY = Combinations(i).Li(n1) - MySP.Z - scl * Combinations(i).Qzs(n1) / maxF 'convert to pixels
                    ' This is a 2D rotation by ANGLE degrees. Both the X rotation term and the
                    ' rescX term of Y use sclX.
                    Pt1.X = Xo + (-Xmin * SignRotX * sclX + rescX * sclX * Cos(ANGLE / 180 * PI) - rescY * sclX * Sin(ANGLE / 180 * PI))
                    Pt1.Y = Yo + (-Ymin * SignRotY * sclY + rescY * sclY * Cos(ANGLE / 180 * PI) + rescX * sclX * Sin(ANGLE / 180 * PI))
                    rescX = -Dpile * MyI.ConvDX / 2 * SignRotX ''convert to pixels
                    rescY = Combinations(i).Li(n1) - MySP.Z ''convert to pixels
                    Pt2.X = Xo + (-Xmin * SignRotX * sclX + rescX * sclX * Cos(ANGLE / 180 * PI) - rescY * sclX * Sin(ANGLE / 180 * PI))
                    Pt2.Y = Yo + (-Ymin * SignRotY * sclY + rescY * sclY * Cos(ANGLE / 180 * PI) + rescX * sclX * Sin(ANGLE / 180 * PI))
                    rescX = -Dpile * MyI.ConvDX / 2 * SignRotX - scl * Combinations(i).Qxf(n1) / maxF 'convert to pixels
                    rescY = Combinations(i).Lf(n1) - MySP.Z - scl * Combinations(i).Qzf(n1) / maxF 'convert to pixels
                    Pt3.X = Xo + (-Xmin * SignRotX * sclX + rescX * sclX * Cos(ANGLE / 180 * PI) - rescY * sclX * Sin(ANGLE / 180 * PI))
                    Pt3.Y = Yo + (-Ymin * SignRotY * sclY + rescY * sclY * Cos(ANGLE / 180 * PI) + rescX * sclX * Sin(ANGLE / 180 * PI))
                    rescX = -Dpile * MyI.ConvDX / 2 * SignRotX ''convert to pixels
                    rescY = Combinations(i).Lf(n1) - MySP.Z ''convert to pixels
                    Pt4.X = Xo + (-Xmin * SignRotX * sclX + rescX * sclX * Cos(ANGLE / 180 * PI) - rescY * sclX * Sin(ANGLE / 180 * PI))
                    Pt4.Y = Yo + (-Ymin * SignRotY * sclY + rescY * sclY * Cos(ANGLE / 180 * PI) + rescX * sclX * Sin(ANGLE / 180 * PI))

                    MyDSForPile.MarkerSize = 2
                    MyPen.Width = 2
                    MyPen.Color = Color.Red
                    MyPen.DashStyle = Drawing2D.DashStyle.Solid
                    MyDSForPile.LineColor = Color.Red
                    MyDSForPile.BackColor = Color.White
                    MyDSForPile.UseBackColor = True
                    MyDSForPile.MarkerSize = 2
                    MyDSForPile.LineWidth = MarkerStyle.Triangles

                    ' Alpha TranLevel is applied to the pen used for the quadrilateral's two long
                    ' sides.
                    If ShowTransparentB = True Then
                        MyPen.Color = Color.FromArgb(TranLevel, MyPen.Color.R, MyPen.Color.G, MyPen.Color.B)
                        MyBrush.Color = Color.FromArgb(TranLevel, MyBrush.Color.R, MyBrush.Color.G, MyBrush.Color.B)
                    End If
                    drawTrapLoad(g, Pt1, Pt2, Pt3, Pt4, MyPen, MyFont)
                    Dim s As String, wd As Double, he As Double
                    'Draw label near nodes
                    s = Math.Round(Math.Sqrt(Combinations(i).Qxs(n1) ^ 2 + Combinations(i).Qzs(n1) ^ 2), 3) & MyI.UnitF
                    wd = g.MeasureString(s, MyFont).Width : he = g.MeasureString(s, MyFont).Height
                    Dim myBrushRed As New SolidBrush(Color.Red)
                    g.DrawString(s, MyFont, myBrushRed, New RectangleF(CSng(Pt1.X - wd * 1.3), CSng(Pt1.Y - he / 2), CSng(wd), CSng(he)))
                    s = Math.Round(Math.Sqrt(Combinations(i).Qxf(n1) ^ 2 + Combinations(i).Qzf(n1) ^ 2), 3) & MyI.UnitF
                    wd = g.MeasureString(s, MyFont).Width : he = g.MeasureString(s, MyFont).Height
                    g.DrawString(s, MyFont, myBrushRed, New RectangleF(CSng(Pt3.X - wd * 1.3), CSng(Pt3.Y - he / 2), CSng(wd), CSng(he)))
                    myBrushRed.Dispose()
                End If
            Next
            MyPen.Dispose()
            MyBrush.Dispose()
        End Sub

        ''' <summary>
        ''' Fills the quadrilateral in semi-transparent yellow, then draws red arrowed lines from
        ''' each outer point onto the pile face. The passed pen draws the face (p2-p4) and the load
        ''' envelope (p1-p3).
        ''' </summary>
        Public Sub drawTrapLoad(ByRef g As Graphics, ByRef p1 As Point, ByRef p2 As Point, ByRef p3 As Point, ByRef p4 As Point, ByVal MyPen As Pen, ByRef MyFont As Font)
            Dim arr As Integer = 2
            'arr is the size of the arrow

            Dim RedPen As New Pen(Color.Red, 2)
            Dim MyBrush As New System.Drawing.Drawing2D.GraphicsPath()


            ' The path is a small triangle with its tip at the origin, used as the arrow head at
            ' the end of each red line.
            MyBrush.AddLine(0, 0, arr, -arr)
            MyBrush.AddLine(0, 0, -arr, -arr)
            MyBrush.AddLine(-arr, -arr, arr, -arr)


            Dim MyCap As New Drawing2D.CustomLineCap(MyBrush, Nothing)
            RedPen.CustomEndCap = MyCap
            Dim MyBrushFilling As New SolidBrush(Color.FromArgb(128, 200, 200, 0))
            ' The order p1,p2,p4,p3 walks around the shape so the polygon outline does not cross
            ' itself.
            Dim thePoints() As Point = {p1, p2, p4, p3}
            g.FillPolygon(MyBrushFilling, thePoints)

            g.DrawLine(RedPen, p1, p2)
            g.DrawLine(MyPen, p2, p4)
            g.DrawLine(RedPen, p3, p4)
            g.DrawLine(MyPen, p1, p3)
            RedPen.Dispose()
            MyCap.Dispose()
            MyBrush.Dispose()
            MyBrushFilling.Dispose()
        End Sub

        ''' <summary>
        ''' LoadNumber is written as count minus one, so -1 means no loads, and MyTrapLoads is only
        ''' written when there is at least one. Combinations is not saved, because ReadFromXML
        ''' rebuilds it.
        ''' </summary>
        Public Sub WriteToXML(ByRef x As Xml.XmlWriter, ByRef ID As String)
            x.WriteStartElement("LoadGroup")
            x.WriteAttributeString("ID", ID)
            ' Stays -1 when myLoads is Nothing.
            Dim Ntot As Integer = -1
            If Not IsNothing(Me.myLoads) Then
                Ntot = Me.myLoads.Count - 1
            End If
            x.WriteElementString("LoadNumber", CStr(Ntot))

            'and  Traps
            If Ntot >= 0 Then
                x.WriteStartElement("MyTrapLoads")
                For i = 0 To Ntot
                    Me.myLoads(i).WriteToXML(x, i)
                Next
                x.WriteEndElement() 'close traploads
            End If
            x.WriteEndElement() 'close loadgroup
        End Sub

        ''' <summary>
        ''' Rebuilds myLoads from a LoadGroup node written by WriteToXML, then recreates
        ''' Combinations from it.
        ''' </summary>
        Public Sub ReadFromXML(ByRef xl As Xml.XmlNode)
            Dim Ntot As Integer
            Me.myLoads.Clear()
            For Each off As Xml.XmlNode In xl.ChildNodes
                Select Case off.LocalName
                    Case "LoadNumber"
                        Ntot = CInt(off.InnerText)
                    Case "MyTrapLoads"

                        For Each csec As Xml.XmlNode In off.ChildNodes
                            Select Case csec.LocalName
                                Case "BasicLoad"
                                    ' A new load is appended and then read through its ID, so the
                                    ' IDs must arrive as 0,1,2… in order, as WriteToXML numbers
                                    ' them. An ID past the current count throws.
                                    Dim index As Integer = CInt(csec.Attributes("ID").InnerText)
                                    Me.myLoads.Add(New Loads.StagedLoad)
                                    Me.myLoads.Item(index).ReadFromXML(csec)
                            End Select
                        Next

                End Select
            Next
            ' Makes one entry per load through copyme, so the indexes match those of myLoads. Its
            ' Q values hold whatever was read until calculateLoadFactors overwrites them.
            Me.Combinations.Clear()
            For i = 0 To Me.myLoads.Count - 1
                Me.Combinations.Add(CType(Me.myLoads(i).copyme, Loads.StagedLoad))
            Next

        End Sub


        ''' <summary>
        ''' Applies the change to both lists so their stage arrays keep the same length.
        ''' Combinations is only touched when myLoads exists. With On Error Resume Next, a failing
        ''' load is skipped and the loop continues.
        ''' </summary>
        Public Sub AddStage()
            On Error Resume Next
            If Not myLoads Is Nothing Then
                For i = 0 To Me.myLoads.Count - 1
                    Me.myLoads(i).AddStage()
                Next
                For i = 0 To Me.Combinations.Count - 1
                    Me.Combinations(i).AddStage()
                Next
            End If

        End Sub
        ''' <summary>
        ''' Each list is checked for Nothing on its own here, unlike AddStage and InsertStage.
        ''' </summary>
        Public Sub DeleteStage(ByRef iST As Integer)
            On Error Resume Next
            If Not IsNothing(Me.myLoads) Then
                For i = 0 To Me.myLoads.Count - 1
                    Me.myLoads(i).DeleteStage(iST)
                Next
            End If
            If Not IsNothing(Me.Combinations) Then
                For i = 0 To Me.Combinations.Count - 1
                    Me.Combinations(i).DeleteStage(iST)
                Next
            End If

        End Sub
        Public Sub InsertStage(ByRef iST As Integer)
            On Error Resume Next
            If Not myLoads Is Nothing Then
                For i = 0 To Me.myLoads.Count - 1
                    Me.myLoads(i).InsertStage(iST)
                Next
                For i = 0 To Me.Combinations.Count - 1
                    Me.Combinations(i).InsertStage(iST)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Both lists receive the same stage indices and the same True flag.
        ''' </summary>
        Public Sub CopyStage(ByRef i1 As Integer, ByRef i2 As Integer)
            On Error Resume Next
            If Not myLoads Is Nothing Then
                For i = 0 To Me.myLoads.Count - 1
                    Me.myLoads(i).CopyStage(i1, i2, True)
                Next
                For i = 0 To Me.Combinations.Count - 1
                    Me.Combinations(i).CopyStage(i1, i2, True)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Both lists get the same conversion. There is no Nothing check; On Error Resume Next
        ''' skips any failure.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByVal DoRound As Boolean)
            On Error Resume Next
            For i = 0 To Me.myLoads.Count - 1
                Me.myLoads(i).ModifyUnits(U, DoRound)
            Next
            For i = 0 To Me.Combinations.Count - 1
                Me.Combinations(i).ModifyUnits(U, DoRound)
            Next
        End Sub
    End Class

End Module
