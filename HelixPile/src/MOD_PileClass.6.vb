' Builds the 3D graphic objects for one pile and appends them to the shared graphicObjects list.
' The helical routines look up the anchor in ModMain.HelicalAnchors by the pile's index and raise
' the base point by the pile's Z. They then add the shaft, the optional shaft grout, the external
' pipe and external grout, and each plate; the shaft and plates are placed along Lfree() + Lfix().
' The deformed variant repeats that sequence, passing a stage and a scale to the deformed drawing
' functions. The non-helical routine builds one mesh per length element by joining two cross
' sections of that element's section into a prism.
Partial Module MOD_PileClass
    ''' <summary>
    ''' CLASS Pile
    ''' It contains the variables and the methods for the objects pile_element class
    ''' </summary>

    Partial Public Class Pile

        ' variables specific for helical pile

#Region "3D Private class graphic functions"

        ''' <summary>
        ''' Function to update the 3D Pile #3d
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub update3Dhelical(xc, yc, zc, wireOffset)

            Dim ih As Integer



            ih = MyPile.Index


            ' MyPile.Index selects the anchor record, so ModMain.HelicalAnchors must hold an entry
            ' at that position for this pile.
            Dim myanchor As Helical_Anchor = ModMain.HelicalAnchors(ih)
            ' zc is an untyped parameter passed ByVal, so adding the pile's own Z only moves the
            ' local base point used by every drawing call below, not the caller's value.
            zc = zc + MyPile.Z


            ' draw the circular section
            Select Case myanchor.SectionType
                ' The section type picks the shaft shape, and every shaft runs from 0 to Lfree() +
                ' Lfix(). A value other than 0, 1 or 2 draws no shaft, but the grout, casings and
                ' plates are still added.
                Case 0 'pipe
                    graphicObjects.Add(FunDrawPipe(myanchor.Dp * MOD_3D_Project.GeneralInfo.ConvDX, myanchor.Tp * MOD_3D_Project.GeneralInfo.ConvDX, Color.Gray, xc, yc, zc, 0, Lfree() + Lfix(), wireOffset))
                Case 2 ' equal leg angle

                    graphicObjects.Add(FunDrawRec(myanchor.Dp * MOD_3D_Project.GeneralInfo.ConvDX, myanchor.Tp * MOD_3D_Project.GeneralInfo.ConvDX, Color.Gray, xc, yc, zc, 0, Lfree() + Lfix(), wireOffset))
                Case 1 ' Hp section
                    ' The H section is drawn as a rectangle whose two dimensions both come from
                    ' Dp: Dp and Dp/2.02. Tp is not used for this case.
                    graphicObjects.Add(FunDrawRec(myanchor.Dp * MOD_3D_Project.GeneralInfo.ConvDX, myanchor.Dp * MOD_3D_Project.GeneralInfo.ConvDX / 2.02, Color.Gray, xc, yc, zc, 0, Lfree() + Lfix(), wireOffset))
            End Select

            'helical shaft grout
            If MyPile.ShaftIsGrouted Then


                ' The grout spans from the end of the free length to ShaftGrout_Offset short of
                ' the full length; for Lfree 2, Lfix 8 and offset 0.5 it runs from 2 to 9.5. Its
                ' wall of diameter/2.02, just under the radius, draws it as a near-solid cylinder.
                Dim zhin As Double = Lfree()
                Dim zhfin As Double = Lfree() + Lfix() - MyPile.ShaftGrout_Offset
                'draw grout
                graphicObjects.Add(FunDrawPipe(MyPile.ShaftGroutDiameter * MOD_3D_Project.GeneralInfo.ConvDX, MyPile.ShaftGroutDiameter / 2.02 * MOD_3D_Project.GeneralInfo.ConvDX, Color.LightGray, xc, yc, zc, zhin, zhfin, wireOffset))


            End If


            'External Pipe
            If myanchor.HasExternalPipe Then
                'draw external pipe
                Dim ze = MyPile.Lexternal
                'external pipe
                graphicObjects.Add(FunDrawPipe(myanchor.ExternalPipe.Dp * MOD_3D_Project.GeneralInfo.ConvDX, myanchor.ExternalPipe.Tp * MOD_3D_Project.GeneralInfo.ConvDX, Color.DarkGray, xc, yc, zc, 0, ze, wireOffset))
            End If

            'External Grouted
            If myanchor.HasExternalRC Then
                'draw external grout
                Dim ze = MyPile.Lexternal

                ' A wall thickness of half the RC height equals the radius, so the external grout
                ' is drawn as a solid cylinder of diameter RC.Height from 0 to Lexternal.
                graphicObjects.Add(FunDrawPipe(myanchor.RC.Height * MOD_3D_Project.GeneralInfo.ConvDX, myanchor.RC.Height * 0.5 * MOD_3D_Project.GeneralInfo.ConvDX, Color.LightGray, xc, yc, zc, 0, ze, wireOffset))
            End If
            ' draw the plates
            Dim dl, lprogr As Double
            ' Plates are placed at a distance lprogr back from the end Lfree() + Lfix(). The first
            ' sits at InitialOffset, and each later one adds its own S to the previous position,
            ' so plate 0's S is never read. With the end at 10, InitialOffset 0.5 and plate 1's S
            ' equal to 1, the plates start at 9.5 and 8.5.
            For i = 0 To myanchor.MyPlates.Count - 1
                ' dl is the radial width from the shaft surface to the plate edge. It is passed as
                ' the wall thickness, so the plate is drawn as an annulus around the shaft; a
                ' plate no wider than Dp gives a zero or negative width.
                dl = (myanchor.MyPlates(i).Dh - myanchor.Dp) / 2
                If i = 0 Then
                    lprogr = myanchor.InitialOffset
                Else
                    lprogr = lprogr + myanchor.MyPlates(i).S
                End If
                ' The plate extends from its position toward the larger length by Th scaled with
                ' ConvDX, while lprogr is used as stored.
                graphicObjects.Add(FunDrawPipe(myanchor.MyPlates(i).Dh * MOD_3D_Project.GeneralInfo.ConvDX, dl * MOD_3D_Project.GeneralInfo.ConvDX, Color.DarkGray, xc, yc, zc, Lfree() + Lfix() - lprogr, Lfree() + Lfix() - lprogr + myanchor.MyPlates(i).Th * MOD_3D_Project.GeneralInfo.ConvDX, wireOffset))

            Next


        End Sub

        ''' <summary>
        ''' Function to update the 3D helical pile #3d
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub update3DhelicalDeformed(xc, yc, zc, scale, istg)

            Dim rot As Double
            Dim ih As Integer

            ' rot stays 0 and is passed in the argument slot that the undeformed routine uses for
            ' wireOffset.
            rot = 0

            ih = MyPile.Index


            Dim myanchor As Helical_Anchor = ModMain.HelicalAnchors(ih)
            ' As in update3Dhelical, the Z shift stays local to this call.
            zc = zc + MyPile.Z


            ' draw the circular section
            If myanchor.SectionType = 0 Then 'pipe
                ' Same three section cases as the Select Case in update3Dhelical; istg and scale
                ' are forwarded unchanged to each deformed drawing call.
                graphicObjects.Add(FunDrawPipeDeformed(istg, scale, myanchor.Dp * MOD_3D_Project.GeneralInfo.ConvDX, myanchor.Tp * MOD_3D_Project.GeneralInfo.ConvDX, Color.Gray, xc, yc, zc, 0, Lfree() + Lfix(), rot))
            ElseIf myanchor.SectionType = 2 Then ' equal leg angle

                graphicObjects.Add(FunDrawRecDeformed(istg, scale, myanchor.Dp * MOD_3D_Project.GeneralInfo.ConvDX, myanchor.Tp * MOD_3D_Project.GeneralInfo.ConvDX, Color.Gray, xc, yc, zc, 0, Lfree() + Lfix(), rot))
            ElseIf myanchor.SectionType = 1 Then ' Hp section
                graphicObjects.Add(FunDrawRecDeformed(istg, scale, myanchor.Dp * MOD_3D_Project.GeneralInfo.ConvDX, myanchor.Dp * MOD_3D_Project.GeneralInfo.ConvDX / 2.02, Color.Gray, xc, yc, zc, 0, Lfree() + Lfix(), rot))
            End If
            'helical shaft grout
            If MyPile.ShaftIsGrouted Then


                Dim zhin As Double = Lfree()
                Dim zhfin As Double = Lfree() + Lfix() - MyPile.ShaftGrout_Offset
                'draw grout
                graphicObjects.Add(FunDrawPipeDeformed(istg, scale, MyPile.ShaftGroutDiameter * MOD_3D_Project.GeneralInfo.ConvDX, MyPile.ShaftGroutDiameter / 2.02 * MOD_3D_Project.GeneralInfo.ConvDX, Color.LightGray, xc, yc, zc, zhin, zhfin, rot))


            End If


            'External Pipe
            If myanchor.HasExternalPipe Then
                'draw external pipe
                Dim ze = MyPile.Lexternal
                'external pipe
                graphicObjects.Add(FunDrawPipeDeformed(istg, scale, myanchor.ExternalPipe.Dp * MOD_3D_Project.GeneralInfo.ConvDX, myanchor.ExternalPipe.Tp * MOD_3D_Project.GeneralInfo.ConvDX, Color.DarkGray, xc, yc, zc, 0, ze, rot))
            End If

            'External Grouted
            If myanchor.HasExternalRC Then
                'draw external grout
                Dim ze = MyPile.Lexternal

                graphicObjects.Add(FunDrawPipeDeformed(istg, scale, myanchor.RC.Height * MOD_3D_Project.GeneralInfo.ConvDX, myanchor.RC.Height * 0.5 * MOD_3D_Project.GeneralInfo.ConvDX, Color.LightGray, xc, yc, zc, 0, ze, rot))
            End If
            ' draw the plates
            Dim dl, lprogr As Double
            For i = 0 To myanchor.MyPlates.Count - 1
                dl = (myanchor.MyPlates(i).Dh - myanchor.Dp) / 2
                If i = 0 Then
                    lprogr = myanchor.InitialOffset
                Else
                    lprogr = lprogr + myanchor.MyPlates(i).S
                End If


                ' Plates go through FunDrawPipe rather than a deformed function, so they receive
                ' neither istg nor scale and keep the placement computed above.
                graphicObjects.Add(FunDrawPipe(myanchor.MyPlates(i).Dh * MOD_3D_Project.GeneralInfo.ConvDX, dl * MOD_3D_Project.GeneralInfo.ConvDX, Color.DarkGray, xc, yc, zc, Lfree() + Lfix() - lprogr, Lfree() + Lfix() - lprogr + myanchor.MyPlates(i).Th * MOD_3D_Project.GeneralInfo.ConvDX, rot))


            Next


        End Sub

        ''' <summary>
        ''' Function to update the 3D non-helical pile #3d
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub update3dNonhelical(xc, yc, zc, wireOffset)

            ' Nelem is the last index, so an empty Li adds nothing; each element becomes its own
            ' GraphicsObjectInt.
            Dim Nelem = MyPile.Li.Count - 1
            For i = 0 To Nelem

                Dim tmpGraphicsObject As GraphicsObjectInt = New GraphicsObjectInt
                ' elemListIDtoClone is the number of cross sections joined into one prism: the
                ' section at Li and the one at Lf. Side indices exist only between consecutive
                ' sections, hence the (count - 1) terms in the sizes below.
                Dim elemListIDtoClone = 2
                '### get the instance of the first element with same entity
                Dim myObject = ModMain.NonHelicalSections(MyPile.Li(i).NonHelicalIndex)
                ' adjustNumVertexes runs before sizing, so the counts used for the arrays are
                ' current. The copy loops assume DrawSection3D returns no more than those counts
                ' and would run past the arrays otherwise.
                myObject.adjustNumVertexes()
                ' For numVertex 24, the vertex, wire and colour arrays hold 48 values, one block
                ' of 24 per section.
                Dim verteces(elemListIDtoClone * myObject.numVertex - 1) As Single
                Dim wireverteces(elemListIDtoClone * myObject.numVertex - 1) As Single
                Dim colors(elemListIDtoClone * myObject.numVertex - 1) As Single
                Dim indexes(elemListIDtoClone * myObject.numIndices + (elemListIDtoClone - 1) * myObject.numSideNdices - 1) As Integer
                Dim wireColors(elemListIDtoClone * myObject.numVertex - 1) As Single
                Dim wireIndexes(elemListIDtoClone * myObject.numWireIndices + (elemListIDtoClone - 1) * myObject.numWireSideIndices - 1) As Integer
                Dim vi As Integer = 0
                Dim ci As Integer = 0
                Dim ii As Integer = 0
                Dim wi As Integer = 0
                '### get the location of the point
                Dim X0 As Double = xc
                Dim Y0 As Double = yc
                ' Z0 is the element's start, Li below zc after the pile's Z shift.
                Dim Z0 As Double = zc - MyPile.Li(i).Li + MyPile.Z

                ' An inclined pile is tilted by 90 - Angle degrees converted to radians, given in
                ' the second angle argument; for Angle 60 this is 30 degrees, about 0.524 rad. It
                ' is then turned in plan by AnglePlan through the third. A vertical pile (Angle
                ' 90) gets neither rotation, so AnglePlan is ignored for it. The pivot passed is
                ' (xc, yc, zc), without the Z shift.
                If Not MyPile.Angle = 90 Then PlotRenderer.rotatePoint(X0, Y0, Z0, xc, yc, zc, 0, -(MyPile.Angle - 90) / 360 * 2 * Math.PI, 0)
                If Not MyPile.AnglePlan = 0 And Not MyPile.Angle = 90 Then PlotRenderer.rotatePoint(X0, Y0, Z0, xc, yc, zc, 0, 0, MyPile.AnglePlan / 360 * 2 * Math.PI)

                '### get the section
                Dim S As SectionGraphicsStorage
                ' The first section uses index offset 0 and False. Its data fill the start of each
                ' array, and the counters vi, ci, ii and wi carry on into the later sections.
                S = myObject.DrawSection3D(X0, Y0, Z0, 0, False, 0, 0, 0, wireOffset)
                tmpGraphicsObject.renderingStyle = S.renderingstyle
                For k = 0 To S.Sectionvertices.Count - 1
                    verteces(vi) = S.Sectionvertices(k)
                    wireverteces(vi) = S.Wirevertices(k)
                    vi += 1
                    colors(ci) = S.Sectioncolors(k)
                    ci += 1
                Next
                For k = 0 To S.Sectionindices.Count - 1
                    indexes(ii) = S.Sectionindices(k)
                    ii += 1
                Next
                For k = 0 To S.Wireindices.Count - 1
                    wireIndexes(wi) = S.Wireindices(k)
                    wi += 1
                Next
                '### draw until next object
                For J = 1 To elemListIDtoClone - 1
                    X0 = xc
                    Y0 = yc
                    ' Each later section sits at the element's end Lf, and the same two rotations
                    ' are applied so both ends stay on one axis.
                    Z0 = zc - MyPile.Li(i).Lf + MyPile.Z

                    If Not MyPile.Angle = 90 Then PlotRenderer.rotatePoint(X0, Y0, Z0, xc, yc, zc, 0, -(MyPile.Angle - 90) / 360 * 2 * Math.PI, 0)
                    If Not MyPile.AnglePlan = 0 And Not MyPile.Angle = 90 Then PlotRenderer.rotatePoint(X0, Y0, Z0, xc, yc, zc, 0, 0, MyPile.AnglePlan / 360 * 2 * Math.PI)


                    ' numVertex counts coordinates, so numVertex / 3 is the point count, and
                    ' section J numbers its points after the J earlier sections. With numVertex
                    ' 24, the second section starts at point 8. This call passes True, and its
                    ' side indices are appended below.
                    S = myObject.DrawSection3D(X0, Y0, Z0, myObject.numVertex / 3 + (myObject.numVertex / 3 * (J - 1)), True, 0, 0, 0, wireOffset)


                    For k = 0 To S.Sectionvertices.Count - 1
                        verteces(vi) = S.Sectionvertices(k)
                        wireverteces(vi) = S.Wirevertices(k)
                        vi += 1
                        colors(ci) = S.Sectioncolors(k)
                        ci += 1
                    Next
                    For k = 0 To S.Sectionindices.Count - 1
                        indexes(ii) = S.Sectionindices(k)
                        ii += 1
                    Next
                    For k = 0 To S.SideIndices.Count - 1
                        indexes(ii) = S.SideIndices(k)
                        ii += 1
                    Next
                    ' The last section's wire outline is added only once, after the first
                    ' section's outline, while wire side lines are added for every joined section.
                    If J = elemListIDtoClone - 1 Then
                        For k = 0 To S.Wireindices.Count - 1
                            wireIndexes(wi) = S.Wireindices(k)
                            wi += 1
                        Next
                    End If
                    For k = 0 To S.WireSideIndices.Count - 1
                        wireIndexes(wi) = S.WireSideIndices(k)
                        wi += 1
                    Next
                Next
                tmpGraphicsObject.vertices = verteces
                tmpGraphicsObject.Wirevertices = wireverteces
                tmpGraphicsObject.colors = colors
                tmpGraphicsObject.indices = indexes
                tmpGraphicsObject.Wirecolors = wireColors
                tmpGraphicsObject.Wireindices = wireIndexes

                ' One object is appended per element, so each call grows graphicObjects by
                ' Li.Count entries.
                graphicObjects.Add(tmpGraphicsObject)

            Next

        End Sub

#End Region

    End Class

End Module
