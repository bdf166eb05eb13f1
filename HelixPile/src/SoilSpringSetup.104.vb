' Builds a grid of wall elevations in csur.ElementLengths and snaps some grid points onto soil
' levels. Points are spaced evenly from csur.Top down to Top minus L. Each stage's last
' left-surface Y then pulls the nearer of the two grid points around it onto that value. Boring
' layer elevations then pull nearby points the same way. All three passes rewrite the same array
' in place, so a layer snap can move a point that a stage snap already set.
Partial Module SoilSpringSetup


    Partial Public Class MseCalculator

        Public Shared Sub SetUpSideWallElevations(ByRef msh As BoringHelpers.Boring, ByRef Crossec As SummaryTableBuilder.DesignSection, ByRef csur As WallAnalysis3.WallSection)

            Dim ipoints As Integer = Crossec.GetNumberOfStages
            Dim indexj As Integer
            Dim pointindex As Integer
            Dim uppercs As Integer
            Dim maxy As Double
            Dim tope As Double = csur.Top
            Dim bottome As Double = csur.Top - csur.L
            Dim vert1 As Double = tope
            Dim vert2 As Double = bottome
            ' yc is the wall length L, the total drop spread over the grid.
            Dim yc As Double = vert1 - vert2
            'IMPORTANT
            'ALL OF THE FOLLOWING IS BASED ON THE ASSUMPTION THAT Y AXIS DECREASES
            'AT THE SAME TIME AS X AXIS INCREASES
            'IF THIS IS NOT THE CASE IT WILL NEED TO BE REVISED

            Dim ipoints2 As Integer = csur.GetElementUpperBound

            For indexj = BinaryResources.GetInt(1) To csur.GetElementUpperBound Step BinaryResources.GetInt(0)
                ' Element k gets Top minus L·k/upperBound. For example, Top 10, L 4 and upper
                ' bound 4 give element 3 the value 10 − 4·3/4 = 7.
                csur.ElementLengths(indexj) = vert1 - yc * indexj / ipoints2
            Next
            Dim uppercsneg As Integer = Crossec.Stages.Count - BinaryResources.GetInt(0)


            For pointindex = BinaryResources.GetInt(1) To uppercsneg Step BinaryResources.GetInt(0)
                uppercs = Crossec.Stages(pointindex).LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
                ' maxy is the Y of the last point in this stage's left surface, found through the
                ' upper bound of its first dimension.
                maxy = Crossec.Stages(pointindex).LeftSurface(uppercs).Y


                For indexj = BinaryResources.GetInt(0) To ipoints2 Step BinaryResources.GetInt(0)

                    ' This only matches when maxy lies strictly between two neighbouring
                    ' elevations, with the upper neighbour higher because the grid descends.
                    If maxy < csur.ElementLengths(indexj - BinaryResources.GetInt(0)) And maxy > csur.ElementLengths(indexj) Then
                        Dim disttoup As Double = Math.Abs(csur.ElementLengths(indexj - BinaryResources.GetInt(0)) - maxy)
                        Dim disttodown As Double = Math.Abs(maxy - csur.ElementLengths(indexj))

                        ' The upper neighbour moves only when it is strictly nearer and its index
                        ' passes the index check.
                        If disttoup < disttodown And indexj - BinaryResources.GetInt(0) > BinaryResources.GetInt(1) AndAlso indexj - BinaryResources.GetInt(0) > BinaryResources.GetInt(1) Then
                            csur.ElementLengths(indexj - BinaryResources.GetInt(0)) = maxy
                        End If


                        ' Ties go to the lower point. For example, with maxy 8.5 between 9 and 8,
                        ' both distances are 0.5, so the point at 8 becomes 8.5.
                        If disttoup >= disttodown Then
                            csur.ElementLengths(indexj) = maxy
                        End If

                    End If
                    ' Scanning stops once a point equals maxy, so each stage moves at most one
                    ' point.
                    If csur.ElementLengths(indexj) = maxy Then
                        Exit For
                    End If
                Next
            Next


            'this is to check for discrepancies between vertical boundaries and grounsurface
            'and correct the surface

            'this must be done according to what boundary is to the right (downstream)


            pointindex = BinaryResources.GetInt(1)
            For indexj = BinaryResources.GetInt(1) To ipoints2 - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                ' This fires only while layers remain and the next layer's EL is above both
                ' element indexj and the element after it.
                If msh.Nlayers > BinaryResources.GetInt(0) AndAlso (pointindex < msh.Nlayers And indexj + BinaryResources.GetInt(0) < ipoints2) AndAlso (If(Not (msh.Layers(pointindex + BinaryResources.GetInt(0)).EL <= csur.ElementLengths(indexj)), 1, 0) = BinaryResources.GetInt(1) And msh.Layers(pointindex + BinaryResources.GetInt(0)).EL > csur.ElementLengths(indexj + BinaryResources.GetInt(0))) Then

                    'calculate vertical distance between ground surface and table level
                    Dim disttoup As Double = Math.Abs(csur.ElementLengths(indexj) - msh.Layers(pointindex + BinaryResources.GetInt(0)).EL)
                    Dim disttodown As Double = Math.Abs(msh.Layers(pointindex + BinaryResources.GetInt(0)).EL - csur.ElementLengths(indexj + BinaryResources.GetInt(0)))

                    ' Here ties go to the upper point, the opposite of the stage pass.
                    If disttoup <= disttodown Then
                        csur.ElementLengths(indexj) = msh.Layers(pointindex + BinaryResources.GetInt(0)).EL
                    End If

                    If disttoup > disttodown Then
                        csur.ElementLengths(indexj + BinaryResources.GetInt(0)) = msh.Layers(pointindex + BinaryResources.GetInt(0)).EL
                    End If

                    pointindex += BinaryResources.GetInt(0)
                    ' pointindex advances only after a snap and is clamped at Nlayers, so layers
                    ' are taken in order as the grid descends.
                    If pointindex > msh.Nlayers Then : pointindex = msh.Nlayers : End If

                End If

            Next
        End Sub


    End Class


End Module
