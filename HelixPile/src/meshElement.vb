''' <summary>
''' One zero-length soil spring between Nodei and Nodej, with its materials and point loads. Every
''' record method writes with PrintLine to file number 1, which must already be open for output.
''' </summary>
Class meshElement
    Public id As Single
    Public Nodei As Single
    Public Nodej As Single
    Public sectionId As Integer
    Public PYresponsep As MOD_HelicalPileResults.PYresponse
    Public PYresponsen As MOD_HelicalPileResults.PYresponse
    Public matId As Integer
    Public enable As Boolean = True
    Public Klater As Double
    Public matidLat1 As Integer
    Public matidLat2 As Integer
    Public Py As New List(Of Single)
    Public Px As New List(Of Single)
    Public Pz As New List(Of Single)
    Public xl As New List(Of Single)

    ''' <summary>
    ''' Materials pair with directions in order: mat1 with 1, mat2 with 2 and mat3 with 3.
    ''' </summary>
    Public Sub recordZeroElement123(mat1, mat2, mat3)

        PrintLine(1, "element" & Chr(9) & "zeroLength " & id & "  " & Nodei & "  " & Nodej & " -mat   " & mat1 & "  " & mat2 & "  " & mat3 & " -dir 1 2 3")

    End Sub

    ''' <summary>
    ''' angle and rot are in degrees and are turned into radians as value / 360 * 2 * pi. For
    ''' example, rot 90 gives pi/2. With angle 0 and rot 0 no -orient is written, so the element
    ''' keeps the global axes.
    ''' </summary>
    Public Sub recordZeroElement(materialIDx, dir, angle, Optional rot = 0)


        If rot = 0 Then 'this is just making sure we have not 3d case here
            If angle = 0 Then

                PrintLine(1, "element" & Chr(9) & "zeroLength " & id & "  " & Nodei & "  " & Nodej & " -mat   " & materialIDx & " -dir " & dir)
            Else
                ' The local x axis lies in the global x-z plane and the second vector is global y.
                ' With angle 30 this writes about 0.866 0 0.5 0 1 0.
                PrintLine(1, "element" & Chr(9) & "zeroLength " & id & "  " & Nodei & "  " & Nodej & " -mat   " & materialIDx & " -dir " & dir & " -orient " & Math.Cos(angle / 360 * 2 * Math.PI) & " 0 " & Math.Sin(angle / 360 * 2 * Math.PI) & " 0 1 0")
            End If
        Else
            'transformation points 

            If angle = 0 Then
                'element with increased stiffness
                Dim xo As Double = 1.0, yo As Double = 0.0, zo As Double = 0.0
                ' These are declared without a type, so they are Object. They carry the Doubles
                ' into rotatePoint, and the values it leaves in them are copied back.
                Dim xo1, yo1, zo1
                xo1 = xo
                yo1 = yo
                zo1 = zo

                ' Only the last angle argument is non-zero, so rot alone sets the rotation.
                Call rotatePoint(xo1, yo1, zo1, 0, 0, 0, 0, 0, rot / 360 * 2 * Math.PI)
                zo = zo1
                yo = yo1
                xo = xo1


                ' Set the origin (x,y,z) for the rotated local y-axis using the least strong resistance in Y
                Dim xoy As Double = 0.0, yoy As Double = 1.0, zoy As Double = 0.0
                Dim xoy1, yoy1, zoy1
                xoy1 = xoy
                yoy1 = yoy
                zoy1 = zoy

                Call rotatePoint(xoy1, yoy1, zoy1, 0, 0, 0, 0, 0, rot / 360 * 2 * Math.PI)

                zoy = zoy1
                yoy = yoy1
                xoy = xoy1


                ' The -orient values are the rotated local x vector followed by the rotated vector
                ' for local y.
                PrintLine(1, "element" & Chr(9) & "zeroLength " & id & "  " & Nodei & "  " & Nodej & " -mat   " & materialIDx & " -dir " & dir & " -orient " & xo & " " & yo & " " & zo & " " & xoy & " " & yoy & " " & zoy)
            Else

                ' the lateral pile displacement direction in local geometry
                Dim xl As Double = Math.Cos(angle / 360 * 2 * Math.PI), yl As Double = 0.0, zl As Double = Math.Sin(angle / 360 * 2 * Math.PI)
                Dim xl1, yl1, zl1
                xl1 = xl
                yl1 = yl
                zl1 = zl

                Call rotatePoint(xl1, yl1, zl1, 0, 0, 0, 0, 0, rot / 360 * 2 * Math.PI)
                zl = zl1
                yl = yl1
                xl = xl1


                ' Set the origin (x,y,z) for the rotated local y-axis
                Dim xoy As Double = 0.0, yoy As Double = 1.0, zoy As Double = 0.0
                Dim xoy1, yoy1, zoy1
                xoy1 = xoy
                yoy1 = yoy
                zoy1 = zoy

                Call rotatePoint(xoy1, yoy1, zoy1, 0, 0, 0, 0, 0, rot / 360 * 2 * Math.PI)

                zoy = zoy1
                yoy = yoy1
                xoy = xoy1

                PrintLine(1, "element" & Chr(9) & "zeroLength " & id & "  " & Nodei & "  " & Nodej & " -mat   " & materialIDx & " -dir " & dir & " -orient " & xl & " " & yl & " " & zl & " " & xoy & " " & yoy & " " & zoy)

            End If
        End If
    End Sub
    Public Sub recordZeroElement3D(materialIDx, materialIDy, angle, rot)

        If rot = 0 Then
            If angle = 0 Then

                ' materialIDx acts in local direction 1 and materialIDy in local direction 2.
                PrintLine(1, "element" & Chr(9) & "zeroLength " & id & "  " & Nodei & "  " & Nodej & " -mat   " & materialIDx & "  " & materialIDy & " -dir " & 1 & " " & 2)
            Else
                PrintLine(1, "element" & Chr(9) & "zeroLength " & id & "  " & Nodei & "  " & Nodej & " -mat   " & materialIDx & "  " & materialIDy & " -dir " & 1 & " " & 2 & " -orient " & Math.Cos(angle / 360 * 2 * Math.PI) & " 0 " & Math.Sin(angle / 360 * 2 * Math.PI) & " 0 1 0")

            End If
        Else
            ' to define the local axis with vectors in space we need two vectors
            ' x that is along the pile axis
            ' y that is the lateral displacement direction


            If angle = 0 Then
                'element with increased stiffness
                Dim xo As Double = 1.0, yo As Double = 0.0, zo As Double = 0.0
                Dim xo1, yo1, zo1
                xo1 = xo
                yo1 = yo
                zo1 = zo

                Call rotatePoint(xo1, yo1, zo1, 0, 0, 0, 0, 0, rot / 360 * 2 * Math.PI)
                zo = zo1
                yo = yo1
                xo = xo1


                ' Set the origin (x,y,z) for the rotated local y-axis using the least strong resistance in Y
                Dim xoy As Double = 0.0, yoy As Double = 1.0, zoy As Double = 0.0
                Dim xoy1, yoy1, zoy1
                xoy1 = xoy
                yoy1 = yoy
                zoy1 = zoy

                Call rotatePoint(xoy1, yoy1, zoy1, 0, 0, 0, 0, 0, rot / 360 * 2 * Math.PI)

                zoy = zoy1
                yoy = yoy1
                xoy = xoy1


                PrintLine(1, "element" & Chr(9) & "zeroLength " & id & "  " & Nodei & "  " & Nodej & " -mat   " & materialIDx & "  " & materialIDy & " -dir 1 2" & " -orient " & xo & " " & yo & " " & zo & " " & xoy & " " & yoy & " " & zoy)
            Else

                ' the lateral pile displacement direction in local geometry
                Dim xl As Double = Math.Cos(angle / 360 * 2 * Math.PI), yl As Double = 0.0, zl As Double = Math.Sin(angle / 360 * 2 * Math.PI)
                Dim xl1, yl1, zl1
                xl1 = xl
                yl1 = yl
                zl1 = zl

                Call rotatePoint(xl1, yl1, zl1, 0, 0, 0, 0, 0, rot / 360 * 2 * Math.PI)
                zl = zl1
                yl = yl1
                xl = xl1


                ' Set the origin (x,y,z) for the rotated local y-axis
                Dim xoy As Double = 0.0, yoy As Double = 1.0, zoy As Double = 0.0
                Dim xoy1, yoy1, zoy1
                xoy1 = xoy
                yoy1 = yoy
                zoy1 = zoy

                Call rotatePoint(xoy1, yoy1, zoy1, 0, 0, 0, 0, 0, rot / 360 * 2 * Math.PI)

                zoy = zoy1
                yoy = yoy1
                xoy = xoy1

                PrintLine(1, "element" & Chr(9) & "zeroLength " & id & "  " & Nodei & "  " & Nodej & " -mat   " & materialIDx & "  " & materialIDy & " -dir 1 2" & " -orient " & xl & " " & yl & " " & zl & " " & xoy & " " & yoy & " " & zoy)

            End If
        End If


    End Sub

    ''' <summary>
    ''' Material tag 10000001 is not defined in this class, so it must be written to the file before
    ''' the analysis uses it.
    ''' </summary>
    Public Sub recordZeroSpring(angle)


        If angle = 0 Then
            PrintLine(1, "element" & Chr(9) & "zeroLength " & id & "  " & Nodei & "  " & Nodej & " -mat   " & "10000001" & " -dir 1")
        Else
            ' Unlike the other methods, this orientation puts local x in the global x-y plane.
            PrintLine(1, "element" & Chr(9) & "zeroLength " & id & "  " & Nodei & "  " & Nodej & " -mat   " & "10000001" & " -dir 1  -orient " & Math.Cos(angle / 360 * 2 * Math.PI) & " " & Math.Sin(angle / 360 * 2 * Math.PI) & " 0 1 1 0")
        End If
    End Sub
    Public Sub recordZeroSpring3D(angle, rot)


        If rot = 0 Then
            If angle = 0 Then
                ' The same fixed material is used in both local directions 1 and 2.
                PrintLine(1, "element" & Chr(9) & "zeroLength " & id & "  " & Nodei & "  " & Nodej & " -mat   " & "10000001" & " 10000001 -dir 1 2")
            Else
                PrintLine(1, "element" & Chr(9) & "zeroLength " & id & "  " & Nodei & "  " & Nodej & " -mat   " & "10000001" & " 10000001 -dir 1 2 -orient " & Math.Cos(angle / 360 * 2 * Math.PI) & " 0 " & Math.Sin(angle / 360 * 2 * Math.PI) & " 0 1 0")
            End If
        Else
            'transformation points 

            If angle = 0 Then
                'element with increased stiffness
                Dim xo As Double = 1.0, yo As Double = 0.0, zo As Double = 0.0
                Dim xo1, yo1, zo1
                xo1 = xo
                yo1 = yo
                zo1 = zo

                Call rotatePoint(xo1, yo1, zo1, 0, 0, 0, 0, 0, rot / 360 * 2 * Math.PI)
                zo = zo1
                yo = yo1
                xo = xo1


                ' Set the origin (x,y,z) for the rotated local y-axis using the least strong resistance in Y
                Dim xoy As Double = 0.0, yoy As Double = 1.0, zoy As Double = 0.0
                Dim xoy1, yoy1, zoy1
                xoy1 = xoy
                yoy1 = yoy
                zoy1 = zoy

                Call rotatePoint(xoy1, yoy1, zoy1, 0, 0, 0, 0, 0, rot / 360 * 2 * Math.PI)

                zoy = zoy1
                yoy = yoy1
                xoy = xoy1


                PrintLine(1, "element" & Chr(9) & "zeroLength " & id & "  " & Nodei & "  " & Nodej & " -mat   " & "10000001" & " 10000001 -dir 1 2 -orient " & xo & " " & yo & " " & zo & " " & xoy & " " & yoy & " " & zoy)
            Else

                ' the lateral pile displacement direction in local geometry
                Dim xl As Double = Math.Cos(angle / 360 * 2 * Math.PI), yl As Double = 0.0, zl As Double = Math.Sin(angle / 360 * 2 * Math.PI)
                Dim xl1, yl1, zl1
                xl1 = xl
                yl1 = yl
                zl1 = zl

                Call rotatePoint(xl1, yl1, zl1, 0, 0, 0, 0, 0, rot / 360 * 2 * Math.PI)
                zl = zl1
                yl = yl1
                xl = xl1


                ' Set the origin (x,y,z) for the rotated local y-axis
                Dim xoy As Double = 0.0, yoy As Double = 1.0, zoy As Double = 0.0
                Dim xoy1, yoy1, zoy1
                xoy1 = xoy
                yoy1 = yoy
                zoy1 = zoy

                Call rotatePoint(xoy1, yoy1, zoy1, 0, 0, 0, 0, 0, rot / 360 * 2 * Math.PI)

                zoy = zoy1
                yoy = yoy1
                xoy = xoy1

                PrintLine(1, "element" & Chr(9) & "zeroLength " & id & "  " & Nodei & "  " & Nodej & " -mat   " & "10000001" & " 10000001 -dir 1 2 -orient " & xl & " " & yl & " " & zl & " " & xoy & " " & yoy & " " & zoy)

            End If
        End If


    End Sub


    Public Sub recordUniaxialMaterials()

        ' A positive curve of exactly two points, or one whose second y is infinite, gives no
        ' material. enable is cleared so callers can skip this element.
        If PYresponsep.P.Length = 2 Then
            enable = False
            Exit Sub
        End If
        If Double.IsInfinity(PYresponsep.y(1)) Then
            enable = False
            Exit Sub
        End If

        'this is only one element

        ' in total not more than 35 points 

        If PYresponsen.P.Length + PYresponsep.P.Length > 69 Then

            Dim yval As String = " -strain  "
            Dim Pval As String = " -stress  "
            For i = 1 To PYresponsen.P.Length - 1 Step 2
                'the material is taken as the max between the two profiles 
                'because is only one material the full depth is modeld with the same information
                yval = yval & "  " & PYresponsen.y(PYresponsen.P.Length - i)
                Pval = Pval & "  " & PYresponsen.P(PYresponsen.P.Length - i)
            Next
            For i = 1 To PYresponsep.P.Length Step 2
                'the material is taken as the max between the two profiles 
                'because is only one material the full depth is modeld with the same information
                yval = yval & "  " & (PYresponsep.y(i - 1))
                Pval = Pval & "  " & (PYresponsep.P(i - 1))
            Next
            PrintLine(1, "uniaxialMaterial ElasticMultiLinear " & matId & yval & Pval)
        Else

            Dim yval As String = " -strain  "
            Dim Pval As String = " -stress  "
            ' Index 0 of the negative curve is never written here. With 30 and 30 points the
            ' material gets 29 + 30 = 59 pairs.
            For i = 1 To PYresponsen.P.Length - 1
                'the material is taken as the max between the two profiles 
                'because is only one material the full depth is modeld with the same information
                yval = yval & "  " & PYresponsen.y(PYresponsen.P.Length - i)
                Pval = Pval & "  " & PYresponsen.P(PYresponsen.P.Length - i)
            Next
            For i = 1 To PYresponsep.P.Length
                'the material is taken as the max between the two profiles 
                'because is only one material the full depth is modeld with the same information
                yval = yval & "  " & PYresponsep.y(i - 1)
                Pval = Pval & "  " & PYresponsep.P(i - 1)
            Next
            PrintLine(1, "uniaxialMaterial ElasticMultiLinear " & matId & yval & Pval)
        End If

    End Sub

    Public Sub recordLateral()

        ' Both lateral materials get the same stiffness Klater, so matidLat1 and matidLat2 must be
        ' different tags.
        PrintLine(1, "uniaxialMaterial Elastic " & matidLat1 & " " & Klater)

        PrintLine(1, "uniaxialMaterial Elastic " & matidLat2 & " " & Klater)

    End Sub


    ''' <summary>
    ''' Writes this element as a pile beam between Nodei and Nodej through the section's own recorder.
    ''' </summary>
    Public Sub recordElement(ByRef section As Section)
        section.elementRecorder(id, Nodei, Nodej)
    End Sub

    Public Sub recordElement3D(ByRef section As Section, ByVal geotrid As Integer)
        section.elementRecorder3D(id, Nodei, Nodej, geotrid)
    End Sub

    Public Sub recordtrapezoidalLoad()

        ' With no loads in Py nothing is written.
        If Not Py.Count > 0 Then
            Exit Sub
        End If
        ' Px and xl are indexed with Py's count, so each must hold at least as many entries as Py.
        For i = 0 To Py.Count - 1

            ' The arguments follow the beamPoint order: transverse load, position along the
            ' element, then axial load. Px fills the transverse slot and Py the axial one.
            PrintLine(1, "eleLoad -ele " & id & " -type -beamPoint " & Px(i) & " " & xl(i) & " " & Py(i))
        Next
    End Sub
    Public Sub recordtrapezoidalLoad3D()

        If Not Py.Count > 0 Then
            Exit Sub
        End If
        ' This loop stops at the shorter of Py and xl, but Px still needs an entry for each index.
        For i = 0 To Math.Min(Py.Count - 1, xl.Count - 1)

            ' Px is negated into the first transverse slot, the second transverse slot is always
            ' 0, and Py is the axial load.
            PrintLine(1, "eleLoad -ele " & id & " -type -beamPoint " & -Px(i) & " " & 0 & " " & xl(i) & " " & Py(i))
        Next
    End Sub
End Class
