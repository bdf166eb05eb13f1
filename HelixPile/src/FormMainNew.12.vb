Partial Public Class FormMainNew
    Inherits System.Windows.Forms.UserControl

#Region "Temp LineLoad"
    ''' <summary>
    ''' Sizes the line-load buffer to the section's stage count (nn is the highest index) and fills
    ''' default X and Z loads for every stage. Surface loads and plain loads get the same pair,
    ''' while wall loads get the pair swapped.
    ''' </summary>
    Private Sub TempLineLoad_Redim(ByRef IsSurface As Boolean,
                                   ByRef IsOnWall As Boolean)
        Dim nn As Integer = CountryLookup.Project3D.DesignSections(nSectionCur).Stages.Count - 1
        SummaryTableBuilder.RedimLineLoad(_lineLoadBuffer, nn)
        _lineLoadBuffer.IsSurface = IsSurface
        _lineLoadBuffer.IsOnWall = IsOnWall

        If IsSurface Then
            For iSt = 0 To nn
                _lineLoadBuffer.PzLoads(iSt) = BinaryResources.GetDouble(9)
                _lineLoadBuffer.PxLoads(iSt) = BinaryResources.GetDouble(8)
            Next
        ElseIf IsSurface = 0 And IsOnWall = 0 Then
            For iSt = 0 To nn
                _lineLoadBuffer.PzLoads(iSt) = BinaryResources.GetDouble(9)
                _lineLoadBuffer.PxLoads(iSt) = BinaryResources.GetDouble(8)
            Next
        End If
        ' This check is separate from the one above. When both flags are set, the wall values are
        ' written last and win.
        If IsOnWall Then
            For iSt = 0 To nn
                _lineLoadBuffer.PzLoads(iSt) = BinaryResources.GetDouble(8)
                _lineLoadBuffer.PxLoads(iSt) = BinaryResources.GetDouble(9)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Moves the preview line load to the mouse. X follows MouseX, and Z either snaps to the ground
    ''' surface height of stage iSt at that X, for surface loads, or follows MouseY.
    ''' </summary>
    Private Sub TempLineLoad_Draw(ByRef g As Graphics,
                                  ByRef proj As SummaryTableBuilder.DesignSection, ByRef iSt As Integer, ByVal XY As GraphDrawing2.GraphSettings, ByRef off2X As Integer, ByRef off2Y As Integer, ByRef k As Double)
        _lineLoadBuffer.XPosition = MouseX
        If _lineLoadBuffer.IsSurface Then
            _lineLoadBuffer.ZPositions(iSt) = SurfaceCalculations.Y_SurfaceNoWalls(iSt, MouseX, proj.Stages(iSt))
        Else
            _lineLoadBuffer.ZPositions(iSt) = MouseY
        End If
        SummaryTableBuilder.DrawLineLoad(g, _lineLoadBuffer, iSt, off2X, off2Y, XY, proj.Geometry, k, False, 0, UnitConversions.LabelFont)
    End Sub

    ''' <summary>
    ''' Sizes the surcharge to the section's stage count and activates every stage. It then fills
    ''' both end points with default loads, using the same surface, plain and wall rules as
    ''' TempLineLoad_Redim.
    ''' </summary>
    Private Sub TempSurcharge_Redim(ByRef IsSurface As Boolean, ByRef IsOnWall As Boolean)
        Dim nn As Integer = CountryLookup.Project3D.DesignSections(nSectionCur).Stages.Count - 1
        SummaryTableBuilder.Redim_SurchargeNstages(Structures, nn)
        Structures.IsSurface = IsSurface
        Structures.IsOnWall = IsOnWall
        For iSt = 0 To nn
            Structures.Stages(iSt).IsActive = True
        Next
        If IsSurface Then
            For iSt = 0 To nn
                Structures.Stages(iSt).qZ1 = BinaryResources.GetDouble(9)
                Structures.Stages(iSt).qX1 = BinaryResources.GetDouble(8)

                Structures.Stages(iSt).qZ2 = BinaryResources.GetDouble(9)
                Structures.Stages(iSt).qX2 = BinaryResources.GetDouble(8)
            Next
        ElseIf IsSurface = 0 And IsOnWall = 0 Then
            For iSt = 0 To nn
                Structures.Stages(iSt).qZ1 = BinaryResources.GetDouble(9)
                Structures.Stages(iSt).qX1 = BinaryResources.GetDouble(8)

                Structures.Stages(iSt).qZ2 = BinaryResources.GetDouble(9)
                Structures.Stages(iSt).qX2 = BinaryResources.GetDouble(8)
            Next
        End If
        If IsOnWall Then
            For iSt = 0 To nn
                Structures.Stages(iSt).qZ1 = BinaryResources.GetDouble(8)
                Structures.Stages(iSt).qX1 = BinaryResources.GetDouble(9)

                Structures.Stages(iSt).qZ2 = BinaryResources.GetDouble(8)
                Structures.Stages(iSt).qX2 = BinaryResources.GetDouble(9)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Moves the second end point of an active surcharge to the mouse and draws it with the routine
    ''' for its kind. Inactive stages draw nothing.
    ''' </summary>
    Private Sub TempSurcharge_Draw(ByRef g As Graphics,
                                   ByRef proj As SummaryTableBuilder.DesignSection, ByRef iSt As Integer, ByVal XY As GraphDrawing2.GraphSettings, ByRef off2X As Integer, ByRef off2Y As Integer, ByRef k As Double)
        If Structures.Stages(iSt).IsActive Then
            Structures.X2 = MouseX
            If Structures.IsSurface Then
                Structures.Stages(iSt).Z2 = SurfaceCalculations.Y_SurfaceNoWalls(iSt, MouseX, proj.Stages(iSt))
            Else
                Structures.Stages(iSt).Z2 = MouseY
            End If

            If Not Structures.IsSurface Then
                If Structures.IsOnWall Then
                    ' Wall surcharges ignore the mouse X and copy X1, so both ends share one X.
                    Structures.X2 = Structures.X1
                    SummaryTableBuilder.DrawWallSurcharge(g, Structures, iSt, off2X, off2Y, XY, proj.Geometry, k, False, 0, UnitConversions.LabelFont)
                Else
                    SummaryTableBuilder.DrawSurcharge(g, Structures, iSt, off2X, off2Y, XY, proj.Geometry, k, False, 0, UnitConversions.LabelFont, Color.Red)
                End If
            Else

                ' Surface surcharges get the full stage list so the drawing can follow the ground
                ' between the two ends.
                SummaryTableBuilder.DrawSurfaceSurcharge(g, Structures, proj.Stages, iSt, off2X, off2Y, XY, proj.Geometry, k, False, 0, UnitConversions.LabelFont)
            End If
        End If
    End Sub

#End Region


    ''' <summary>
    ''' Resizes the surcharge (which reactivates every stage) and fixes its first point at the
    ''' mouse. Only IsActive depends on iStg inside the loop, while X1 and Z1 of stage iSt get the
    ''' same value on each pass.
    ''' </summary>
    Private Sub TempSurcharge_PassFirstPoint(ByRef proj As SummaryTableBuilder.DesignSection, ByRef iSt As Integer, ByRef IsSurface As Boolean, ByRef IsOnWall As Boolean)
        TempSurcharge_Redim(IsSurface, IsOnWall)
        For iStg = 0 To proj.Stages.Count - 1
            Structures.Stages(iStg).IsActive = True
            Structures.X1 = MouseX
            ' Structures.IsSurface was set by the redim call above from the IsSurface argument.
            If Structures.IsSurface Then
                Structures.Stages(iSt).Z1 = SurfaceCalculations.Y_SurfaceNoWalls(iSt, MouseX, proj.Stages(iSt))
            Else
                Structures.Stages(iSt).Z1 = MouseY
            End If

        Next

    End Sub


    ''' <summary>
    ''' Sizes the pile's per-stage data to the section's stage count, anchors it at the mouse,
    ''' activates every stage and stores Y2 as the pile type.
    ''' </summary>
    Private Sub TempSupport_AddFirstPoint(ByRef proj As SummaryTableBuilder.DesignSection, ByRef iSt As Integer, ByRef IsSurface As Boolean, ByRef IsOnWall As Boolean, ByVal X2 As Integer, ByVal Y2 As Integer)
        Dim nSt As Integer = proj.Stages.Count - 1

        _support.MyPile.Redim_Support_Nstages(nSt)
        _support.MyPile.X = MouseX
        _support.MyPile.Z = MouseY
        For iStg = 0 To nSt
            _support.MyPile.IsActive(iStg) = True
        Next
        _support.MyPile.Type = Y2
    End Sub

    ''' <summary>
    ''' Rubber-band preview of a helical support. The angle and length come from the mouse position
    ''' relative to _support.X and _support.Z, and it is drawn through DrawSupport.
    ''' </summary>
    Private Sub TempHelicalSupport_Draw(ByRef g As Graphics,
                                        ByRef proj As SummaryTableBuilder.DesignSection, ByRef iSt As Integer, ByVal XY As GraphDrawing2.GraphSettings, ByRef off2X As Integer, ByRef off2Y As Integer, ByRef k As Double)
        If ClickCount >= 1 Then
            Dim dL As Double
            Dim Ang As Double
            Try
                Ang = GeometryHelpers.FindAnglefromX(MouseX, MouseY, _support.X, _support.Z) - BinaryResources.GetDouble(10)
            Catch ex As Exception
                Ang = BinaryResources.GetDouble(8)
            End Try
            Ang *= BinaryResources.GetDouble(194)
            dL = Math.Sqrt((_support.X - MouseX) ^ BinaryResources.GetDouble(11) + (_support.Z - MouseY) ^ BinaryResources.GetDouble(11))
            ' Both lengths are the same resource factor times dL, so Lfix and Lfree always match
            ' in the preview.
            Dim dL1 As Double = BinaryResources.GetDouble(17) * dL
            Dim dL2 As Double = BinaryResources.GetDouble(17) * dL
            _support.MyPile.Angle = Ang
            _support.MyPile.Lfix = dL2
            _support.MyPile.Lfree = dL1
            MOD_DesignSection.DrawSupport(g, _support, XY, proj.Geometry, off2X, off2Y, k,
                           iSt, False, 0, False, 0, UnitConversions.LabelFont, proj)
        End If
    End Sub

    ''' <summary>
    ''' Draws a line from the last entry of NodalLoads and NodalDisplacements to the mouse. World
    ''' values are mapped to pixels as off2X + (x - Xmin) * XScale and off2Y + (Ymax - y) * YScale,
    ''' with Y flipped. For example, Xmin 0, XScale 10, off2X 5 and x 3 give 35.
    ''' </summary>
    Private Sub TempLineDraw(ByRef g As Graphics, ByVal XY As GraphDrawing2.GraphSettings, ByRef off2X As Integer, ByRef off2Y As Integer, ByRef myPen As Pen)
        Try
            ' An empty array has upper bound -1, so the index throws and nothing is drawn. A
            ' Nothing array is handled the same way through the Catch.
            Dim gCenter As Integer = UnitConversions.NodalLoads.GetUpperBound(0)

            Dim offx As Integer = CInt(off2X + (UnitConversions.NodalLoads(gCenter) - XY.Xmin) * XY.XScale)
            Dim offx2 As Integer = CInt(off2X + (MouseX - XY.Xmin) * XY.XScale)
            Dim offy As Integer = CInt(off2Y + (XY.Ymax - UnitConversions.NodalDisplacements(gCenter)) * XY.YScale)
            Dim offy2 As Integer = CInt(off2Y + (XY.Ymax - MouseY) * XY.YScale)

            g.DrawLine(myPen, offx, offy, offx2, offy2)
        Catch ex As Exception

        End Try

    End Sub

    Public Sub UpdateDrawing()
        DrawRoutines123()
    End Sub


    ''' <summary>
    ''' Clears the calculated state of item iItem on the section's stages, then checks
    ''' linked-section limits and rechecks the stages. The reset comes first so the checks see the
    ''' cleared state. An exception can leave only part of this done.
    ''' </summary>
    Private Sub ExamineResultConditionsAndItems(ByRef nSection As Integer, ByRef iStage As Integer, ByRef iItem As Integer,
                                                ByVal txtCallerFunct As String)
        Try
            Dim Dstg As List(Of StageListHelpers.StageSettings) = CountryLookup.Project3D.DesignSections(nSection).Stages

            SummaryTableBuilder.ResetCalculated(Dstg, iItem, True)


            MOD_DesignSection.CheckLinkedDS_Limitations(CountryLookup.Project3D.DesignSections, nSection, iItem, iStage, False, txtCallerFunct, True, False)

            UnitConversions.ShowNews = True
            StageArrayUtils.Recheck_Stages(CountryLookup.Project3D.DesignSections(nSection).ProjectInfo, CountryLookup.Project3D.DesignSections(nSection), CountryLookup.Project3D)


        Catch ex As Exception

        End Try


    End Sub

#Region "Reset forms locale"


    ''' <summary>
    ''' Localizes all child controls, then every entry of each menu. PassLanguageToMenus must run
    ''' last because it copies texts that are only final after this localization.
    ''' </summary>
    Public Sub InitFormLocale()
        FormLocalizer.RecursiveInitFormLocale(Me, Name)
        For Each tmp As MenuItem In LayerMenu.MenuItems
            FormLocalizer.InitMenuItem(tmp, Name)
        Next

        For Each tmp As MenuItem In ItemMenu.MenuItems
            FormLocalizer.InitMenuItem(tmp, Name)
        Next

        For Each tmp As MenuItem In SurfaceMenu.MenuItems
            FormLocalizer.InitMenuItem(tmp, Name)
        Next

        For Each tmp As MenuItem In SupportMenu.MenuItems
            FormLocalizer.InitMenuItem(tmp, Name)
        Next
        For Each tmp As MenuItem In BoringMenu.MenuItems
            FormLocalizer.InitMenuItem(tmp, Name)
        Next

        For Each tmp As MenuItem In HelicalMenu.MenuItems
            FormLocalizer.InitMenuItem(tmp, Name)
        Next

        For Each tmp As MenuItem In HelicalContextMenu.MenuItems
            ' Entries with empty Text in this menu are skipped and keep their empty text.
            If tmp.Text <> "" Then
                FormLocalizer.InitMenuItem(tmp, Name)
            End If
        Next

        For Each tmp As MenuItem In GridContextMenu.MenuItems
            FormLocalizer.InitMenuItem(tmp, Name)
        Next
        ' Each entry in these tool strips must be a ToolStripMenuItem, or the typed loop variable
        ' throws on the cast.
        For Each tmp As ToolStripMenuItem In ItemContextMenu.Items

            FormLocalizer.InitToolMenuItem(tmp, Name)
        Next

        For Each tmp As ToolStripMenuItem In ItemToolStrip.Items
            FormLocalizer.InitToolMenuItem(tmp, Name)
        Next

        For Each tmp As MenuItem In GenMenuContextMenu.MenuItems
            FormLocalizer.InitMenuItem(tmp, Name)
        Next
        PassLanguageToMenus()

    End Sub

    ''' <summary>
    ''' Duplicate menu items take their captions from one localized source item each, so they need
    ''' no localization of their own. A source's text must be final before this runs.
    ''' </summary>
    Private Sub PassLanguageToMenus()

        ContextFirstLabel.Text = GenActClickMenuItem.Text
        ContextSecondLabel.Text = GenDeactMenuItem.Text
        GenBeforeActMenuItem.Text = GenActClickMenuItem.Text
        GenBeforeDeactMenuItem.Text = GenDeactMenuItem.Text
        GenAllActMenuItem.Text = GenActClickMenuItem.Text
        GenAllDeactMenuItem.Text = GenDeactMenuItem.Text


        LineFirstTarget.Text = LineFirstSource.Text
        LineSecondTarget.Text = LineSecondSource.Text
        LineThirdTarget.Text = LineFirstSource.Text
        LineFourthTarget.Text = LineSecondSource.Text
        LineFifthTarget.Text = LineFirstSource.Text
        LineSixthTarget.Text = LineSecondSource.Text

        ActivateFromStageItem.Text = ActivateSupportItem.Text
        DeactivateFromStageItem.Text = DeactivateSupportItem.Text
        ActivateBeforeStageItem.Text = ActivateSupportItem.Text
        DeactivateBeforeStageItem.Text = DeactivateSupportItem.Text
        ActivateAllStagesItem.Text = ActivateSupportItem.Text
        DeactivateAllStagesItem.Text = DeactivateSupportItem.Text

        LineAllActItem.Text = LineActItem.Text
        LineAllDeactItem.Text = LineDeactItem.Text
        LineBeforeActItem.Text = LineActItem.Text
        LineBeforeDeactItem.Text = LineDeactItem.Text
        LineFromActItem.Text = LineActItem.Text
        LineFromDeactItem.Text = LineDeactItem.Text

        ContextMenuItem11.Text = ContextMenuItem1.Text
        ContextMenuItem12.Text = ContextMenuItem2.Text
        ContextMenuItem7.Text = ContextMenuItem1.Text
        ContextMenuItem8.Text = ContextMenuItem2.Text
        ContextMenuItem9.Text = ContextMenuItem1.Text
        ContextMenuItem10.Text = ContextMenuItem2.Text

    End Sub

#End Region


    Public Function CNTM_LayerLines_ActLostFocus(sender As Object, e As EventArgs) As Integer Handles LayerSendBackMenuItem.Click, LayerBringFrontMenuItem.Click, LayerDeleteMenuItem.Click
        ' The sender's Name must be a numeric string, or the conversion throws out of the handler,
        ' since there is no Try here.
        CNTM_LayerLines_ActLostFocus = CInt(CStr(sender.Name))
    End Function

    Public Sub SetTemporarySurfaceForAutoIteration(ByVal C As Object)
        Dim _CSET As New SlopeStability2.SlopeAnalysis
        ' Copy and then CopySlices fill the single _temporarySurface from C, using a fresh
        ' SlopeAnalysis only as the helper that performs the copy.
        _CSET.Copy(C, _temporarySurface)
        _CSET.CopySlices(C, _temporarySurface)
    End Sub

    Public Sub SetTemporarySurfaceForAutoIteration(ByVal C As Object, ByVal indx As Integer)
        Dim _CSET As New SlopeStability2.SlopeAnalysis

        ' The list grows until index indx exists. The loop runs from Count - 1, so Count 2 with
        ' indx 4 adds 4 entries (Count becomes 6), and an empty list with indx 0 adds 2.
        If _temporarySurfaces.Count - 1 < indx Then
            For i1 As Integer = _temporarySurfaces.Count - 1 To indx
                _temporarySurfaces.Add(New SlopeStability2.SlopeAnalysis)
            Next
        End If
        _CSET.Copy(C, _temporarySurfaces(indx))
        _CSET.CopySlices(C, _temporarySurfaces(indx))
    End Sub

    Public Sub ClearTemporarySurfaceList()
        ' A new list replaces the old one rather than clearing it. Any other reference to the
        ' previous list keeps its entries.
        _temporarySurfaces = New List(Of SlopeStability2.SlopeAnalysis)
    End Sub
End Class
