Partial Friend Module PlanDrawing
    Partial Public Class PlanRenderer 'general graphic functions
        ''' <summary>
        ''' Shared string table; DrawTotalCost3D builds its cost caption from entries picked by
        ''' index and the current language.
        ''' </summary>
        Private Shared ReadOnly dk As New HiddenStringTable("dk")

#Region "Top DTM TAB Draw Methods"
        ''' <summary>
        ''' Returns at once when ActiveCount is zero, so nothing is drawn in that state; otherwise
        ''' it draws the project's initial surface with its options.
        ''' </summary>
        Public Shared Sub DrawElevationDTM(ByRef g As Graphics, ByRef d30 As GraphDrawing2.GraphSettings, ByRef X0 As Integer, ByRef Y0 As Integer, ByRef Mydata As CountryLookup.ProjectModel)
            If CountryLookup.ProjectModel.ActiveCount = 0 Then Return
            DrawElevationDTMBase(g, d30, X0, Y0, Mydata.InitialSurface, Mydata.Options)
        End Sub
        Public Shared Sub DrawElevationDTMBase(ByRef g As Graphics, ByRef d30 As GraphDrawing2.GraphSettings, ByRef X0 As Integer, ByRef Y0 As Integer, ByRef Mydtm As ObbeNiaMark2.Dtm.sDtmLite, ByRef mydg As CountryLookup.ProjectOptions)
            If Mydtm Is Nothing Then Return
            ' The palette's MinValue comes from EndValue, its MaxValue from StartValue and its
            ' step from DefaultValue; both fill colors have alpha 45, so the surface stays mostly
            ' transparent.
            Dim gr As New HelixPile.ColorGradient With {.MinColor = Color.FromArgb(45, 0, 45, 0), .MaxColor = Color.FromArgb(45, 255, 255, 0), .ContourColor = Color.Gray, .PerimeterColor = Color.Brown, .ValueStep = mydg.DefaultValue, .MinValue = mydg.EndValue, .MaxValue = mydg.StartValue} 'Elevation palette
            Dim CosmeticTriangleEdges As Boolean = False, CosmeticTrianglePerimeter As Boolean = False
            ' ActiveCount works as two flags: 1 turns on triangle edges, 2 the perimeter and 3
            ' both, while 0 or any other value leaves both off.
            Select Case CountryLookup.ProjectModel.ActiveCount
                Case 0
                Case 1
                    CosmeticTriangleEdges = True
                Case 2
                    CosmeticTrianglePerimeter = True
                Case 3
                    CosmeticTriangleEdges = True
                    CosmeticTrianglePerimeter = True
            End Select

            ' When the lock flag is set, vertex points are drawn after every triangle, so they lie
            ' on top of the surface.
            Dim B30 As Boolean = CountryLookup.ProjectModel.IsLocked
            For i As Integer = 0 To Mydtm.triangleList.Count - 1 Step 1
                ContourState.ContourModel.DrawTriangle(g, d30, Mydtm, i, gr, CountryLookup.ProjectModel.SharedFlagB, CosmeticTriangleEdges, CosmeticTrianglePerimeter, X0, Y0)
            Next

            If (B30) Then
                ' Vertex points appear only when XScale is above 2.
                If (d30.XScale > 2) Then
                    ContourState.ContourModel.DrawPointList(g, UnitConversions.LabelFont, X0, Y0, d30, "", Mydtm.vertexList)
                End If
            End If
        End Sub

        Public Shared Sub DrawTotalCost3D(ByRef g As Graphics, ByRef stage As Integer, ByRef M As CountryLookup.ProjectModel, ByRef X0 As Integer, ByRef Y0 As Integer, ByRef d30 As GraphDrawing2.GraphSettings)
            If CostStatics.Current.nrw Is Nothing Then Return
            ' The stage is clamped to the last index, so stage 7 with an upper bound of 4 shows
            ' entry 4; an empty array gives an upper bound of -1, which returns on the next check.
            Dim x As Integer = Math.Min(stage, CostStatics.Current.nrw.GetUpperBound(0))
            If x < 0 Then Return
            Dim pl As CostReports.CostResult = CostStatics.Current.nrw(x)
            ' The caption shows Factor1 rounded to two places with the first cost input's
            ' currency; a positive dn adds Factor1 minus dn and dn itself, so Factor1 120.456 with
            ' dn 20 gives 100.46 and 20.
            Dim str As String = dk.Long_Strings(485, Localization.language) & Math.Round(pl.Factor1, 2) & dk.Long_Strings(486, Localization.language) & M.CostInputs(0).CUR.DES & dk.Long_Strings(487, Localization.language)
            If (pl.dn > 0) Then
                str += dk.Long_Strings(488, Localization.language) & Math.Round(pl.Factor1 - pl.dn, 2) & dk.Long_Strings(486, Localization.language) & M.CostInputs(0).CUR.DES & dk.Long_Strings(487, Localization.language)
                str += dk.Long_Strings(489, Localization.language) & Math.Round(pl.dn, 2) & dk.Long_Strings(486, Localization.language) & M.CostInputs(0).CUR.DES & dk.Long_Strings(487, Localization.language)
            End If

            ' x1 is the middle of the plotted X range: X0 10, XScale 2, Xmin 0 and Xmax 100 give
            ' 110.
            Dim x1 As Single = X0 + (d30.XScale * (d30.Xmax - d30.Xmin) / 2)

            Dim background As New SolidBrush(Color.FromArgb(128, Color.LightGray))

            GraphDrawing2.DrawCenterTextAt(g, str, UnitConversions.ValueFont, Brushes.Black, x1, Y0, background)
        End Sub

#End Region


    End Class
End Module

''' <summary>
''' The cost statics' current state: the stage costs the plan drawing shows (PlanDrawing.DrawTotalCost3D),
''' one per stage. No file works them out into it, so it stays empty and the drawing shows nothing. The
''' other part of the class (CostStatics.vb) holds the tunnel station's cost calculator.
''' </summary>
Partial Friend Class CostStatics
    Public Shared Current As New CostStatics
    ''' <summary>
    ''' One cost result per stage, indexed by stage number; Nothing makes DrawTotalCost3D draw
    ''' nothing.
    ''' </summary>
    Public nrw() As CostReports.CostResult
End Class
