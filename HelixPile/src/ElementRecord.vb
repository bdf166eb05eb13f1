''' <summary>
''' Holds one pile element's identity, its two node numbers, a pair of soil response curves (Profile
''' and Counterpart), a material id, a weight and lists of distributed loads, and writes them as
''' text lines through the Visual Basic PrintLine call to the file number taken from
''' BinaryResources.GetInt(0). The writing methods build each line by joining decoded text pieces
''' with field values into one slot of an Object array. The zero-length element and spring writers
''' share one branching shape: a rotation equal to a resource value gives a fixed-orientation form,
''' and any other rotation turns orientation vectors through PlotRenderer.rotatePoint before writing
''' them. The material methods read Profile and Counterpart together: the text writer takes
''' Counterpart reversed and then Profile forward, while the array writer takes Profile reversed and
''' then Counterpart forward, both negated. The node lookups match LocalY against a mesh list, and
''' the element writers pass id and the nodes to a Section.
''' </summary>
Friend Class ElementRecord

    ''' <summary>
    ''' Written as the element number at the start of every line built in this class and passed to
    ''' the Section element writers; it is a Single, so it takes Single-to-text formatting when
    ''' concatenated.
    ''' </summary>
    Public id As Single
    ''' <summary>
    ''' LocalY and LocalZ are written as the element's two node numbers, and LocalY alone is the key
    ''' the DEEPFEM node lookups compare with mesh node ids.
    ''' </summary>
    Public LocalY, LocalZ As Single
    Public Kind As Integer
    ''' <summary>
    ''' Each response has parallel arrays P and y; the material methods read both arrays of each
    ''' response at matching indices, so P and y must be the same length.
    ''' </summary>
    Public Profile As MOD_HelicalPileResults.PYresponse, Counterpart As MOD_HelicalPileResults.PYresponse
    ''' <summary>
    ''' Written right after the decoded prefix of the material line, so it identifies the curve that
    ''' recordUniaxialMaterials emits.
    ''' </summary>
    Public matId As Integer
    ''' <summary>
    ''' Starts from one resource comparison; recordUniaxialMaterials overwrites it with a different
    ''' comparison when Profile cannot be written as a curve.
    ''' </summary>
    Public IsRigid As Boolean = BinaryResources.GetInt(0) <> 0
    ''' <summary>
    ''' recordLateral writes the whole value at both LeftNode and RightNode; it is not divided
    ''' between them.
    ''' </summary>
    Public Weight As Double

    ''' <summary>
    ''' Node numbers used only by recordLateral; they are separate from LocalY and LocalZ, which the
    ''' element writers use.
    ''' </summary>
    Public LeftNode, RightNode As Integer

    ''' <summary>
    ''' LoadsY drives the loop count of both trapezoidal load writers, and LoadsZ is read at the
    ''' same index, so the two lists are indexed in step.
    ''' </summary>
    Public LoadsY As New List(Of Single)
    ''' <summary>
    ''' Px supplies the first load value in both trapezoidal writers and is read at the LoadsY
    ''' index, so it must hold at least as many entries as those loops reach.
    ''' </summary>
    Public Px, Pz As New List(Of Single)
    Public LoadsZ As New List(Of Single)

    ''' <summary>
    ''' Writes one line that repeats id, LocalY and LocalZ and then appends the three untyped
    ''' arguments; untyped parameters are Object, so &amp; turns whatever is passed into text.
    ''' </summary>
    Public Sub recordZeroElement123(firstNode, secondNode, orientation)
        Dim fo As Integer = BinaryResources.GetInt(0)
        ' The array length comes from a resource value and only the slot at GetInt(1) is filled,
        ' so that slot is the line's content when PrintLine writes the array.
        Dim str(BinaryResources.GetInt(0) - 1) As Object
        str(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60291) & id & TextDecoder.Decode("", 62607) & LocalY & TextDecoder.Decode("", 62607) & LocalZ & TextDecoder.Decode("", 62689) & firstNode & TextDecoder.Decode("", 62607) & secondNode & TextDecoder.Decode("", 62607) & orientation & TextDecoder.Decode("", 61189)
        PrintLine(fo, str)
    End Sub
    ''' <summary>
    ''' Four cases chosen by comparing rotation and angle with the same resource value: neither
    ''' differs (nodes only), only angle differs (cosine and sine), only rotation differs (two
    ''' rotated base points), both differ (an angle vector and a base point, both rotated).
    ''' </summary>
    Public Sub recordZeroElement(firstNode As Object, secondNode As Object, angle As Object, Optional rotation As Object = 0)
        ' Comparisons are late-bound Object comparisons, and the default rotation of 0 only
        ' selects this branch if it equals the resource value.
        If rotation = BinaryResources.GetInt(1) Then

            If angle = BinaryResources.GetInt(1) Then
                Dim fo As Integer = BinaryResources.GetInt(0)
                Dim str(BinaryResources.GetInt(0) - 1) As Object
                str(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59743) & id & TextDecoder.Decode("", 57974) & LocalY & TextDecoder.Decode("", 57974) & LocalZ & TextDecoder.Decode("", 60133) & firstNode & TextDecoder.Decode("", 62230) & secondNode
                PrintLine(fo, str)
            Else
                Dim fo As Integer = BinaryResources.GetInt(0)
                Dim str(BinaryResources.GetInt(0) - 1) As Object
                ' The Cos term's last scale factor comes from GetDouble(1636) and the Sin term's
                ' from GetDouble(10), so a change to the angle scaling has to be made in both
                ' terms and in the matching lines of the other writers.
                str(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59743) & id & TextDecoder.Decode("", 57974) & LocalY & TextDecoder.Decode("", 57974) & LocalZ & TextDecoder.Decode("", 60133) & firstNode & TextDecoder.Decode("", 62230) & secondNode & TextDecoder.Decode("", 63494) & System.Math.Cos(angle / BinaryResources.GetInt(2109) * BinaryResources.GetInt(3) * BinaryResources.GetDouble(1636)) & TextDecoder.Decode("", 60991) & System.Math.Sin(angle / BinaryResources.GetInt(2109) * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10)) & TextDecoder.Decode("", 61989)
                PrintLine(fo, str)
            End If
        Else
            If angle = BinaryResources.GetInt(1) Then
                ' Two base points are built from the same two resource doubles, with the
                ' GetDouble(9) value in the first coordinate here and in the second coordinate for
                ' xj, yj, zj.
                Dim xi As Double = BinaryResources.GetDouble(9)
                Dim yi As Double = BinaryResources.GetDouble(8)
                Dim zi As Double = BinaryResources.GetDouble(8)
                ' rotatePoint gets the point, five resource integers and the rotation scaled like
                ' the angles; xi, yi and zi as they stand after this call are the first three
                ' numbers written.
                PlotRenderer.rotatePoint(xi, yi, zi, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), rotation / BinaryResources.GetInt(2109) * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10))
                Dim xj As Double = BinaryResources.GetDouble(8)
                Dim yj As Double = BinaryResources.GetDouble(9)
                Dim zj As Double = BinaryResources.GetDouble(8)
                PlotRenderer.rotatePoint(xj, yj, zj, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), rotation / BinaryResources.GetInt(2109) * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10))
                Dim fo As Integer = BinaryResources.GetInt(0)
                Dim str(BinaryResources.GetInt(0) - 1) As Object
                str(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59743) & id & TextDecoder.Decode("", 57974) & LocalY & TextDecoder.Decode("", 57974) & LocalZ & TextDecoder.Decode("", 60133) & firstNode & TextDecoder.Decode("", 62230) & secondNode & TextDecoder.Decode("", 63494) & xi & TextDecoder.Decode("", 59103) & yi & TextDecoder.Decode("", 59103) & zi & TextDecoder.Decode("", 59103) & xj & TextDecoder.Decode("", 59103) & yj & TextDecoder.Decode("", 59103) & zj
                PrintLine(fo, str)
            Else
                ' Here the first vector carries the angle: cosine in its first coordinate, a
                ' resource value in its middle one and sine in its third, and that whole vector is
                ' then rotated.
                Dim costheta As Double = System.Math.Cos(angle / BinaryResources.GetInt(2109) * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10))
                Dim xa As Double = BinaryResources.GetDouble(8)
                Dim sintheta As Double = System.Math.Sin(angle / BinaryResources.GetInt(2109) * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10))

                PlotRenderer.rotatePoint(costheta, xa, sintheta, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), rotation / BinaryResources.GetInt(2109) * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10))

                Dim xb As Double = BinaryResources.GetDouble(8)
                Dim yb As Double = BinaryResources.GetDouble(9)
                Dim zb As Double = BinaryResources.GetDouble(8)

                ' The second vector starts like xj, yj, zj in the angle-free branch and is turned
                ' by the same rotation, so both written vectors share the rotation.
                PlotRenderer.rotatePoint(xb, yb, zb, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), rotation / BinaryResources.GetInt(2109) * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10))

                Dim fo As Integer = BinaryResources.GetInt(0)
                Dim str(BinaryResources.GetInt(0) - 1) As Object
                str(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59743) & id & TextDecoder.Decode("", 57974) & LocalY & TextDecoder.Decode("", 57974) & LocalZ & TextDecoder.Decode("", 60133) & firstNode & TextDecoder.Decode("", 62230) & secondNode & TextDecoder.Decode("", 63494) & costheta & TextDecoder.Decode("", 59103) & xa & TextDecoder.Decode("", 59103) & sintheta & TextDecoder.Decode("", 59103) & xb & TextDecoder.Decode("", 59103) & yb & TextDecoder.Decode("", 59103) & zb
                PrintLine(fo, str)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same four-way branching as recordZeroElement with different decoded pieces, but rotation has
    ''' no default and the two unrotated forms add two resource integers after the nodes.
    ''' </summary>
    Public Sub recordZeroElement3D(firstNode, secondNode, angle, rotation)
        If rotation = BinaryResources.GetInt(1) Then

            If angle = BinaryResources.GetInt(1) Then
                Dim fo As Integer = BinaryResources.GetInt(0)
                Dim str(BinaryResources.GetInt(0) - 1) As Object
                str(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62424) & id & TextDecoder.Decode("", 57819) & LocalY & TextDecoder.Decode("", 57819) & LocalZ & TextDecoder.Decode("", 62096) & firstNode & TextDecoder.Decode("", 57819) & secondNode & TextDecoder.Decode("", 58040) & BinaryResources.GetInt(0) & TextDecoder.Decode("", 57429) & BinaryResources.GetInt(3)
                PrintLine(fo, str)
            Else
                Dim fo As Integer = BinaryResources.GetInt(0)
                Dim str(BinaryResources.GetInt(0) - 1) As Object
                str(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62424) & id & TextDecoder.Decode("", 57819) & LocalY & TextDecoder.Decode("", 57819) & LocalZ & TextDecoder.Decode("", 62096) & firstNode & TextDecoder.Decode("", 57819) & secondNode & TextDecoder.Decode("", 58040) & BinaryResources.GetInt(0) & TextDecoder.Decode("", 57429) & BinaryResources.GetInt(3) & TextDecoder.Decode("", 59526) & System.Math.Cos(angle / BinaryResources.GetInt(2109) * BinaryResources.GetInt(3) * BinaryResources.GetDouble(1636)) & TextDecoder.Decode("", 58453) & System.Math.Sin(angle / BinaryResources.GetInt(2109) * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10)) & TextDecoder.Decode("", 59780)
                PrintLine(fo, str)
            End If
        Else
            If angle = BinaryResources.GetInt(1) Then
                Dim xi As Double = BinaryResources.GetDouble(9)
                Dim yi As Double = BinaryResources.GetDouble(8)
                Dim zi As Double = BinaryResources.GetDouble(8)
                PlotRenderer.rotatePoint(xi, yi, zi, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), rotation / BinaryResources.GetInt(2109) * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10))
                Dim xj As Double = BinaryResources.GetDouble(8)
                Dim yj As Double = BinaryResources.GetDouble(9)
                Dim zj As Double = BinaryResources.GetDouble(8)
                PlotRenderer.rotatePoint(xj, yj, zj, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), rotation / BinaryResources.GetInt(2109) * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10))
                Dim fo As Integer = BinaryResources.GetInt(0)
                Dim str(BinaryResources.GetInt(0) - 1) As Object
                ' Two decoded pieces sit between the nodes and the six rotated coordinates, where
                ' the unrotated forms put the two resource integers.
                str(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62424) & id & TextDecoder.Decode("", 57819) & LocalY & TextDecoder.Decode("", 57819) & LocalZ & TextDecoder.Decode("", 62096) & firstNode & TextDecoder.Decode("", 57819) & secondNode & TextDecoder.Decode("", 60748) & TextDecoder.Decode("", 59526) & xi & TextDecoder.Decode("", 57429) & yi & TextDecoder.Decode("", 57429) & zi & TextDecoder.Decode("", 57429) & xj & TextDecoder.Decode("", 57429) & yj & TextDecoder.Decode("", 57429) & zj
                PrintLine(fo, str)
            Else
                Dim costheta As Double = System.Math.Cos(angle / BinaryResources.GetInt(2109) * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10))
                Dim xa As Double = BinaryResources.GetDouble(8)
                Dim sintheta As Double = System.Math.Sin(angle / BinaryResources.GetInt(2109) * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10))

                PlotRenderer.rotatePoint(costheta, xa, sintheta, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), rotation / BinaryResources.GetInt(2109) * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10))

                Dim xb As Double = BinaryResources.GetDouble(8)
                Dim yb As Double = BinaryResources.GetDouble(9)
                Dim zb As Double = BinaryResources.GetDouble(8)

                PlotRenderer.rotatePoint(xb, yb, zb, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), rotation / BinaryResources.GetInt(2109) * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10))

                Dim fo As Integer = BinaryResources.GetInt(0)
                Dim str(BinaryResources.GetInt(0) - 1) As Object
                str(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62424) & id & TextDecoder.Decode("", 57819) & LocalY & TextDecoder.Decode("", 57819) & LocalZ & TextDecoder.Decode("", 62096) & firstNode & TextDecoder.Decode("", 57819) & secondNode & TextDecoder.Decode("", 60748) & TextDecoder.Decode("", 59526) & costheta & TextDecoder.Decode("", 57429) & xa & TextDecoder.Decode("", 57429) & sintheta & TextDecoder.Decode("", 57429) & xb & TextDecoder.Decode("", 57429) & yb & TextDecoder.Decode("", 57429) & zb
                PrintLine(fo, str)
            End If


        End If

    End Sub
    ''' <summary>
    ''' Has no node arguments: the line carries only id, LocalY and LocalZ, plus cosine and sine of
    ''' the scaled angle when angle differs from the resource value.
    ''' </summary>
    Public Sub recordZeroSpring(angle)
        If angle = BinaryResources.GetInt(1) Then
            Dim fo As Integer = BinaryResources.GetInt(0)
            Dim str(BinaryResources.GetInt(0) - 1) As Object
            str(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61991) & id & TextDecoder.Decode("", 57682) & LocalY & TextDecoder.Decode("", 57682) & LocalZ & TextDecoder.Decode("", 57881)
            PrintLine(fo, str)
        Else
            Dim fo As Integer = BinaryResources.GetInt(0)
            Dim str(BinaryResources.GetInt(0) - 1) As Object
            str(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61991) & id & TextDecoder.Decode("", 57682) & LocalY & TextDecoder.Decode("", 57682) & LocalZ & TextDecoder.Decode("", 61160) & System.Math.Cos(angle / BinaryResources.GetInt(2109) * BinaryResources.GetInt(3) * BinaryResources.GetDouble(1636)) & TextDecoder.Decode("", 60412) & System.Math.Sin(angle / BinaryResources.GetInt(2109) * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10)) & TextDecoder.Decode("", 58793)
            PrintLine(fo, str)
        End If
    End Sub
    ''' <summary>
    ''' Spring counterpart of recordZeroElement3D: same rotation and angle cases and rotatePoint
    ''' steps, with no node arguments in the line.
    ''' </summary>
    Public Sub recordZeroSpring3D(angle, rotation)

        If rotation = BinaryResources.GetInt(1) Then

            If angle = BinaryResources.GetInt(1) Then
                Dim fo As Integer = BinaryResources.GetInt(0)
                Dim str(BinaryResources.GetInt(0) - 1) As Object
                str(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62312) & id & TextDecoder.Decode("", 59429) & LocalY & TextDecoder.Decode("", 59429) & LocalZ & TextDecoder.Decode("", 63477)
                PrintLine(fo, str)
            Else
                Dim fo As Integer = BinaryResources.GetInt(0)
                Dim str(BinaryResources.GetInt(0) - 1) As Object
                str(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62312) & id & TextDecoder.Decode("", 59429) & LocalY & TextDecoder.Decode("", 59429) & LocalZ & TextDecoder.Decode("", 58244) & System.Math.Cos(angle / BinaryResources.GetInt(2109) * BinaryResources.GetInt(3) * BinaryResources.GetDouble(1636)) & TextDecoder.Decode("", 59987) & System.Math.Sin(angle / BinaryResources.GetInt(2109) * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10)) & TextDecoder.Decode("", 59274)
                PrintLine(fo, str)
            End If
        Else
            If angle = BinaryResources.GetInt(1) Then
                Dim xi As Double = BinaryResources.GetDouble(9)
                Dim yi As Double = BinaryResources.GetDouble(8)
                Dim zi As Double = BinaryResources.GetDouble(8)
                PlotRenderer.rotatePoint(xi, yi, zi, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), rotation / BinaryResources.GetInt(2109) * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10))
                Dim xj As Double = BinaryResources.GetDouble(8)
                Dim yj As Double = BinaryResources.GetDouble(9)
                Dim zj As Double = BinaryResources.GetDouble(8)
                PlotRenderer.rotatePoint(xj, yj, zj, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), rotation / BinaryResources.GetInt(2109) * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10))
                Dim fo As Integer = BinaryResources.GetInt(0)
                Dim str(BinaryResources.GetInt(0) - 1) As Object
                str(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62312) & id & TextDecoder.Decode("", 59429) & LocalY & TextDecoder.Decode("", 59429) & LocalZ & TextDecoder.Decode("", 58244) & xi & TextDecoder.Decode("", 59519) & yi & TextDecoder.Decode("", 59519) & zi & TextDecoder.Decode("", 59519) & xj & TextDecoder.Decode("", 59519) & yj & TextDecoder.Decode("", 59519) & zj
                PrintLine(fo, str)
            Else
                Dim costheta As Double = System.Math.Cos(angle / BinaryResources.GetInt(2109) * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10))
                Dim xa As Double = BinaryResources.GetDouble(8)
                Dim sintheta As Double = System.Math.Sin(angle / BinaryResources.GetInt(2109) * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10))

                PlotRenderer.rotatePoint(costheta, xa, sintheta, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), rotation / BinaryResources.GetInt(2109) * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10))

                Dim xb As Double = BinaryResources.GetDouble(8)
                Dim yb As Double = BinaryResources.GetDouble(9)
                Dim zb As Double = BinaryResources.GetDouble(8)

                PlotRenderer.rotatePoint(xb, yb, zb, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), rotation / BinaryResources.GetInt(2109) * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10))

                Dim fo As Integer = BinaryResources.GetInt(0)
                Dim str(BinaryResources.GetInt(0) - 1) As Object
                str(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62312) & id & TextDecoder.Decode("", 59429) & LocalY & TextDecoder.Decode("", 59429) & LocalZ & TextDecoder.Decode("", 58244) & costheta & TextDecoder.Decode("", 59519) & xa & TextDecoder.Decode("", 59519) & sintheta & TextDecoder.Decode("", 59519) & xb & TextDecoder.Decode("", 59519) & yb & TextDecoder.Decode("", 59519) & zb
                PrintLine(fo, str)
            End If


        End If

    End Sub

    ''' <summary>
    ''' Writes one material line built from both response curves unless Profile marks the element as
    ''' rigid, in which case only IsRigid changes.
    ''' </summary>
    Public Sub recordUniaxialMaterials()
        ' Profile is not written when its P array has exactly the resource length or when its y
        ' value at the start index is infinite; both cases set IsRigid and leave without printing.
        If Profile.P.Length = BinaryResources.GetInt(3) Then
            IsRigid = BinaryResources.GetInt(1) <> 0
            Exit Sub
        Else
            If Double.IsInfinity(Profile.y(BinaryResources.GetInt(0))) Then
                IsRigid = BinaryResources.GetInt(1) <> 0
                Exit Sub
            End If

        End If
        Dim rev1 As String
        Dim rev2 As String
        ' The branches differ only in loop step: when the combined point count of the two curves
        ' exceeds the resource threshold, both loops step by GetInt(3) instead of GetInt(0).
        If Counterpart.P.Length + Profile.P.Length > BinaryResources.GetInt(312) Then
            rev1 = TextDecoder.Decode("", 57569)
            rev2 = TextDecoder.Decode("", 61514)
            ' With start value s, i runs from s to Length - s, so Counterpart is read at Length -
            ' s first and down to s, reversing it ahead of Profile's points.
            For i As Integer = BinaryResources.GetInt(0) To Counterpart.P.Length - BinaryResources.GetInt(0) Step BinaryResources.GetInt(3)
                rev1 = rev1 & TextDecoder.Decode("", 60097) & Counterpart.y(Counterpart.P.Length - i)
                rev2 = rev2 & TextDecoder.Decode("", 60097) & Counterpart.P(Counterpart.P.Length - i)
            Next
            ' Profile is read forward at i - s, from index 0 up to Length - s, so its points
            ' follow Counterpart's reversed points in both strings.
            For i = BinaryResources.GetInt(0) To Profile.P.Length Step BinaryResources.GetInt(3)
                rev1 = rev1 & TextDecoder.Decode("", 60097) & Profile.y(i - BinaryResources.GetInt(0))
                rev2 = rev2 & TextDecoder.Decode("", 60097) & Profile.P(i - BinaryResources.GetInt(0))
            Next

            Dim fo As Integer = BinaryResources.GetInt(0)
            Dim str(BinaryResources.GetInt(0) - 1) As Object
            ' The line is the decoded prefix, matId, then every collected y value (rev1) followed
            ' by every collected P value (rev2); each value is preceded by the same separator
            ' piece.
            str(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62626) & matId & rev1 & rev2
            PrintLine(fo, str)


        Else
            rev1 = TextDecoder.Decode("", 57569)
            rev2 = TextDecoder.Decode("", 61514)
            For i As Integer = BinaryResources.GetInt(0) To Counterpart.P.Length - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                rev1 = rev1 & TextDecoder.Decode("", 60097) & Counterpart.y(Counterpart.P.Length - i)
                rev2 = rev2 & TextDecoder.Decode("", 60097) & Counterpart.P(Counterpart.P.Length - i)
            Next
            For i = BinaryResources.GetInt(0) To Profile.P.Length Step BinaryResources.GetInt(0)
                rev1 = rev1 & TextDecoder.Decode("", 60097) & Profile.y(i - BinaryResources.GetInt(0))
                rev2 = rev2 & TextDecoder.Decode("", 60097) & Profile.P(i - BinaryResources.GetInt(0))
            Next

            Dim fo As Integer = BinaryResources.GetInt(0)
            Dim str(BinaryResources.GetInt(0) - 1) As Object
            str(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62626) & matId & rev1 & rev2
            PrintLine(fo, str)
        End If


    End Sub
    ''' <summary>
    ''' Writes two lines of the same form, one for LeftNode and one for RightNode, each carrying the
    ''' full Weight.
    ''' </summary>
    Public Sub recordLateral()
        Dim fo As Integer = BinaryResources.GetInt(0)
        Dim str(BinaryResources.GetInt(0) - 1) As Object
        str(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60995) & LeftNode & TextDecoder.Decode("", 59408) & Weight
        PrintLine(fo, str)

        fo = BinaryResources.GetInt(0)
        ' ReDim without Preserve gives a new empty array, so nothing from the first line carries
        ' over to the second.
        ReDim str(BinaryResources.GetInt(0) - 1)
        str(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60995) & RightNode & TextDecoder.Decode("", 59408) & Weight
        PrintLine(fo, str)
    End Sub

    ''' <summary>
    ''' Array form of the material curve: replaces the caller's Px and Py with the combined, negated
    ''' points instead of printing, and signals through the return flag whether they were filled.
    ''' </summary>
    Public Function recordUniaxialMaterialsDeepFEM(ByRef Px() As Double, ByRef Py() As Double) As Boolean

        ' Both arrays are sized for Counterpart's and Profile's points together before the rigid
        ' checks, so on an early exit the caller still receives resized arrays whose entries are
        ' all zero.
        ReDim Px(Counterpart.P.Length - BinaryResources.GetInt(0) + Profile.P.Length - BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1)
        ReDim Py(Counterpart.P.Length - BinaryResources.GetInt(0) + Profile.P.Length - BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1)
        ' Same two exit tests as recordUniaxialMaterials, but IsRigid is left as it is and only
        ' the returned flag reports the case.
        If Profile.P.Length = BinaryResources.GetInt(3) Then
            recordUniaxialMaterialsDeepFEM = BinaryResources.GetInt(1) <> 0
            Exit Function
        Else
            If Double.IsInfinity(Profile.y(BinaryResources.GetInt(0))) Then
                recordUniaxialMaterialsDeepFEM = BinaryResources.GetInt(1) <> 0
                Exit Function
            End If

        End If


        ' Profile is copied first, reversed and negated: with offset s, slot i - s takes minus the
        ' values at index Length - i.
        For i = BinaryResources.GetInt(0) To Profile.P.Length - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

            Py(i - BinaryResources.GetInt(0)) = -Profile.y(Profile.P.Length - i)
            Px(i - BinaryResources.GetInt(0)) = -Profile.P(Profile.P.Length - i)

        Next
        ' Counterpart follows forward and negated, shifted by Profile.P.Length, so the combined
        ' order is the reverse of the one the text writer uses.
        For i = BinaryResources.GetInt(0) To Counterpart.P.Length Step BinaryResources.GetInt(0)
            Py(i + Profile.P.Length - BinaryResources.GetInt(3)) = -Counterpart.y(i - BinaryResources.GetInt(0))
            Px(i + Profile.P.Length - BinaryResources.GetInt(3)) = -Counterpart.P(i - BinaryResources.GetInt(0))
        Next

        ' The filled path returns the other resource comparison, which lets callers tell it apart
        ' from the two early exits.
        recordUniaxialMaterialsDeepFEM = BinaryResources.GetInt(0) <> 0

    End Function
    ''' <summary>
    ''' Declared without a return type, so it returns Object; the first mesh node whose id equals
    ''' LocalY becomes a new FEnode3D with that node's coordinates, and without a match the result
    ''' is Nothing.
    ''' </summary>
    Public Function getnodeDEEPFEM(ByVal pointMesh As List(Of HelixPile.meshNodePY))

        For i As Integer = BinaryResources.GetInt(1) To pointMesh.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
            If LocalY = pointMesh(i).id Then
                ' Exit For makes the first matching id win, so later nodes with a duplicate id are
                ' ignored.
                getnodeDEEPFEM = New HelixPile.FEnode3D(BinaryResources.GetInt(1), pointMesh(i).x, pointMesh(i).y, pointMesh(i).z, BinaryResources.GetInt(17))
                Exit For

            End If
        Next i

    End Function
    ''' <summary>
    ''' Same search as getnodeDEEPFEM, but it returns the list position shifted by a resource offset
    ''' instead of a node, and Nothing when no id matches LocalY.
    ''' </summary>
    Public Function getnodeidDEEPFEM(ByVal pointMesh As List(Of HelixPile.meshNodePY))

        For i As Integer = BinaryResources.GetInt(1) To pointMesh.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
            If LocalY = pointMesh(i).id Then
                getnodeidDEEPFEM = i + BinaryResources.GetInt(0)
                Exit For

            End If
        Next i

    End Function


    ''' <summary>
    ''' Writes one load line per index only when LoadsY holds more entries than the resource
    ''' threshold; otherwise nothing is printed.
    ''' </summary>
    Public Sub recordtrapezoidalLoad()

        If LoadsY.Count > BinaryResources.GetInt(1) Then
            For i = BinaryResources.GetInt(1) To LoadsY.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                Dim fo As Integer = BinaryResources.GetInt(0)
                Dim str(BinaryResources.GetInt(0) - 1) As Object
                ' Values go in the order Px, LoadsZ, LoadsY at the same index; a shorter Px or
                ' LoadsZ makes the List indexer throw ArgumentOutOfRangeException.
                str(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58493) & id & TextDecoder.Decode("", 58053) & Px(i) & TextDecoder.Decode("", 62972) & LoadsZ(i) & TextDecoder.Decode("", 62972) & LoadsY(i)
                PrintLine(fo, str)
            Next
        End If
    End Sub

    ''' <summary>
    ''' 3D form of recordtrapezoidalLoad, with a different line layout and a loop bounded by both
    ''' load lists.
    ''' </summary>
    Public Sub recordtrapezoidalLoad3D()
        If LoadsY.Count > BinaryResources.GetInt(1) Then
            ' Taking the smaller of the two bounds stops the loop at the end of the shorter list,
            ' so no LoadsY or LoadsZ entry is read past its list end; Px still has to cover the
            ' same range.
            For i = BinaryResources.GetInt(1) To Math.Min(LoadsY.Count - BinaryResources.GetInt(0), LoadsZ.Count - BinaryResources.GetInt(0)) Step BinaryResources.GetInt(0)

                Dim fo As Integer = BinaryResources.GetInt(0)
                Dim str(BinaryResources.GetInt(0) - 1) As Object
                ' Unlike the 2D writer, Px is negated here and a resource integer takes the second
                ' value slot, ahead of LoadsZ and LoadsY.
                str(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57684) & id & TextDecoder.Decode("", 59111) & -Px(i) & TextDecoder.Decode("", 62320) & BinaryResources.GetInt(1) & TextDecoder.Decode("", 62320) & LoadsZ(i) & TextDecoder.Decode("", 62320) & LoadsY(i)
                PrintLine(fo, str)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Writes the beam element of this record (nodes LocalY and LocalZ) with the section's own element line.
    ''' </summary>
    Public Sub recordElement(ByRef sec As Section)
        ' The section gets only id and the two node numbers; material, weight and loads stay with
        ' this record and are written by its other methods.
        sec.elementRecorder(id, LocalY, LocalZ)
    End Sub

    ''' <summary>
    ''' Writes the 3D beam element of this record (nodes LocalY and LocalZ) with the section's own element line and geometric transformation geotrid.
    ''' </summary>
    Public Sub recordElement3D(ByRef sec As Section, ByVal geotrid As Object)
        ' geotrid is passed on unchanged as Object; this record does not inspect or convert it.
        sec.elementRecorder3D(id, LocalY, LocalZ, geotrid)
    End Sub

End Class
