' Computes the geometric properties of a weld group and writes them into the ConnectionResults
' passed by reference: total length, second moments about two axes, and section moduli. For
' secondary-beam types 0 and 2 it first runs a weld-sizing helper. It then fills tables of weld
' lines with their lengths, coordinates and slopes, and sums them into a weighted length and first
' moments to locate the centroid. Two closing loops add each line's own and offset terms to the
' second moments and track the farthest distances, which divide those moments into moduli. Type 1
' instead uses closed-form pipe or thin-sector formulas and returns early.
Partial Friend Module StiffenerDesignModule

    ''' <summary>
    ''' [out] Cs.WeldsLength, Cs.Ixwelds, Cs.Iywelds, Cs.Sxwelds, Cs.Sywelds
    ''' </summary>
    Partial Public Class StiffenerDesigner

        ''' <summary>
        ''' Hb is passed ByVal and reassigned in the closing loops, so the caller's value stays
        ''' unchanged; each line uses it scaled by that line's direction factor. Every result is
        ''' written to Cs. For types 0 and 2, Cs also supplies the flange and web weld lengths read
        ''' after the sizing helper runs.
        ''' </summary>
        Public Sub DetermineWeldProperties(ByRef So As SteelConnection.ConnectionInput, ByVal Hb As Double, ByRef Cs As SteelConnection.ConnectionResults)

            ' These scratch doubles change meaning by branch. In Type 1, bw is a flange width, but
            ' in the first closing loop it holds a centroid distance. Zbotw and Ztopw carry a
            ' sector angle or radius before being reused as extreme distances. zobu is never
            ' assigned before its first += and relies on VB's default zero for local doubles.
            Dim w, Zbotw, Ztopw, bw, Zo0w, Zo1w, zobu As Double

            'number of weld lines in section
            Dim Nlines As Double = BinaryResources.GetDouble(95)
            ' Lw, Zw, Yw and Slope are parallel tables indexed by weld line: length, coordinate on
            ' each of the two axes, and the angle whose sine or cosine gives a line's reach along
            ' an axis. Their shared upper bound comes from resource values, so every index used
            ' below must fall inside it or an IndexOutOfRangeException is thrown.
            Dim Lw(CInt(Nlines) + BinaryResources.GetInt(0) - 1) As Double
            Dim Zw(CInt(Nlines) + BinaryResources.GetInt(0) - 1) As Double
            Dim Yw(CInt(Nlines) + BinaryResources.GetInt(0) - 1) As Double
            Dim Slope(CInt(Nlines) + BinaryResources.GetInt(0) - 1) As Double

            Dim STn As Double
            Dim bu2, Zbot2, Ztop2, bu3, Zow, Process, L1, LF, CosF As Double, i As Integer
            ' HbIn keeps the incoming value because Hb is overwritten on every pass of the closing
            ' loops, and each line must start from the original, not from the previous line's
            ' scaled value.
            Dim HbIn As Double = Hb

            ' STn and Process, together with zobu, accumulate weighted sums over the weld lines,
            ' so they must start from zero before the Type 0 or Type 2 loop adds to them.
            Zow = 0.0#
            STn = 0.0#
            Process = 0.0#

            ' Types 0 and 2 fill the line tables and fall through to the shared centroid and
            ' second-moment code after End Select, while Type 1 exits on its own. Any other Type
            ' matches no Case. The tables then keep VB's default zeros and Process stays 0, so the
            ' divisions that follow produce NaN instead of throwing.
            Select Case So.SecondaryBeam.Type

                Case 0
                    ' Every line first gets the default slope from the resource table, and the
                    ' assignments below override selected lines with a second value. This loop
                    ' must run first, or those overrides would be lost.
                    For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(23) Step BinaryResources.GetInt(0)
                        Slope(i) = BinaryResources.GetDouble(12)
                    Next i
                    Slope(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(8)
                    Slope(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(8)
                    Slope(BinaryResources.GetInt(17)) = BinaryResources.GetDouble(8)
                    Slope(BinaryResources.GetInt(19)) = BinaryResources.GetDouble(8)
                    Slope(BinaryResources.GetInt(21)) = BinaryResources.GetDouble(8)
                    Slope(BinaryResources.GetInt(23)) = BinaryResources.GetDouble(8)
                    ' The sizing helper runs before Cs.LweldFlange and Cs.LweldWeb are read into
                    ' Lw below, so those lengths reflect whatever that call leaves in Cs.
                    DetermineStrutWeldSizes(So, Cs)
                    Lw(BinaryResources.GetInt(0)) = Cs.LweldFlange
                    ' CDbl of a Boolean in VB is -1 for True and 0 for False. With no web
                    ' stiffener the angle is zero, Math.Cos(0) is 1, and the length is just tf.
                    ' With one, PlateGap enters the cosine and lengthens the line as the angle
                    ' grows; for example, tf = 10 with a cosine of 0.9 gives about 11.1.
                    Lw(BinaryResources.GetInt(3)) = So.SecondaryBeam.tf / Math.Cos(So.PlateGap * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * CDbl(So.HasWebStiffener))
                    ' This length comes from the flange weld length less the web thickness, scaled
                    ' by a resource factor. It is projected through PlateOffset in the same way,
                    ' but gated by the flange-stiffener flag instead of the web one.
                    Lw(BinaryResources.GetInt(2)) = (Cs.LweldFlange - So.SecondaryBeam.tw) / BinaryResources.GetDouble(11) / Math.Cos(So.PlateOffset * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * CDbl(So.HasFlangeStiffener))
                    ' Clamps this length from below at the resource constant, so a negative
                    ' difference from the line above cannot pass through. Several later lines copy
                    ' this entry, so the clamp must run before those copies.
                    If Lw(BinaryResources.GetInt(2)) < BinaryResources.GetDouble(8) Then
                        Lw(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(8)
                    End If
                    Lw(BinaryResources.GetInt(15)) = Cs.LweldWeb
                    ' Later entries reuse lengths already computed at earlier indices instead of
                    ' recomputing them, so those earlier entries must be set first.
                    Lw(BinaryResources.GetInt(16)) = Lw(BinaryResources.GetInt(2))
                    Lw(BinaryResources.GetInt(17)) = So.SecondaryBeam.tf / Math.Cos(So.PlateGap * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * CDbl(So.HasWebStiffener))
                    Lw(BinaryResources.GetInt(18)) = Lw(BinaryResources.GetInt(0))
                    Lw(BinaryResources.GetInt(19)) = So.SecondaryBeam.tf / Math.Cos(So.PlateGap * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * CDbl(So.HasWebStiffener))
                    Lw(BinaryResources.GetInt(20)) = Lw(BinaryResources.GetInt(2))
                    Lw(BinaryResources.GetInt(21)) = Cs.LweldWeb 'need for web end weld 
                    Lw(BinaryResources.GetInt(22)) = Lw(BinaryResources.GetInt(2))
                    Lw(BinaryResources.GetInt(23)) = So.SecondaryBeam.tf / Math.Cos(So.PlateGap * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * CDbl(So.HasWebStiffener))

                    ' Zw coordinates derive from D and tf scaled by a resource factor. Each is
                    ' divided by the web-stiffener cosine, as the lengths are, so they stay at D
                    ' and tf terms when there is no web stiffener.
                    Zw(BinaryResources.GetInt(0)) = So.SecondaryBeam.D / BinaryResources.GetDouble(11) / Math.Cos(So.PlateGap * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * CDbl(So.HasWebStiffener))
                    Zw(BinaryResources.GetInt(3)) = (So.SecondaryBeam.D - So.SecondaryBeam.tf) / BinaryResources.GetDouble(11) / Math.Cos(So.PlateGap * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * CDbl(So.HasWebStiffener))
                    Zw(BinaryResources.GetInt(2)) = (So.SecondaryBeam.D / BinaryResources.GetDouble(11) - So.SecondaryBeam.tf) / Math.Cos(So.PlateGap * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * CDbl(So.HasWebStiffener))
                    Zw(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(8)
                    ' The opposite side is built by negating earlier coordinates, which keeps the
                    ' two groups mirror images. This only works because those earlier Zw entries
                    ' are already filled.
                    Zw(BinaryResources.GetInt(16)) = -Zw(BinaryResources.GetInt(2))
                    Zw(BinaryResources.GetInt(17)) = -Zw(BinaryResources.GetInt(3))
                    Zw(BinaryResources.GetInt(18)) = -Zw(BinaryResources.GetInt(0))
                    ' This copies Zw(GetInt(17)), which was itself a negated value, so the line
                    ' shares the mirrored coordinate rather than the original one.
                    Zw(BinaryResources.GetInt(19)) = Zw(BinaryResources.GetInt(17))
                    Zw(BinaryResources.GetInt(20)) = -Zw(BinaryResources.GetInt(2))
                    Zw(BinaryResources.GetInt(21)) = BinaryResources.GetDouble(8)
                    Zw(BinaryResources.GetInt(22)) = Zw(BinaryResources.GetInt(2))
                    Zw(BinaryResources.GetInt(23)) = Zw(BinaryResources.GetInt(3))

                    ' Yw coordinates on the second axis derive from bf and tw through the
                    ' flange-stiffener cosine. The second group negates the first to mirror it.
                    Yw(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(8)
                    Yw(BinaryResources.GetInt(3)) = -So.SecondaryBeam.bf / BinaryResources.GetDouble(11) / Math.Cos(So.PlateOffset * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * CDbl(So.HasFlangeStiffener))
                    ' Yw(GetInt(2)) reads the clamped Lw(GetInt(2)), so it depends on the floor
                    ' applied above; changing that clamp shifts this coordinate too.
                    Yw(BinaryResources.GetInt(2)) = -(Lw(BinaryResources.GetInt(2)) / BinaryResources.GetDouble(11)) + So.SecondaryBeam.tw / BinaryResources.GetDouble(11) / Math.Cos(So.PlateOffset * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * CDbl(So.HasFlangeStiffener))
                    Yw(BinaryResources.GetInt(15)) = -So.SecondaryBeam.tw / BinaryResources.GetDouble(11) / Math.Cos(So.PlateOffset * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * CDbl(So.HasFlangeStiffener))
                    Yw(BinaryResources.GetInt(16)) = Yw(BinaryResources.GetInt(2))
                    Yw(BinaryResources.GetInt(17)) = Yw(BinaryResources.GetInt(3))
                    Yw(BinaryResources.GetInt(18)) = BinaryResources.GetDouble(8)
                    Yw(BinaryResources.GetInt(19)) = -Yw(BinaryResources.GetInt(3))
                    Yw(BinaryResources.GetInt(20)) = -Yw(BinaryResources.GetInt(2))
                    Yw(BinaryResources.GetInt(21)) = -Yw(BinaryResources.GetInt(15))
                    Yw(BinaryResources.GetInt(22)) = -Yw(BinaryResources.GetInt(2))
                    Yw(BinaryResources.GetInt(23)) = -Yw(BinaryResources.GetInt(3))
                    ' For each weld line, adds to the weighted length and to the first moments
                    ' about each axis. joint2 from So.UseWeldsInteger scales every term, so 0
                    ' drops the line entirely and 2 counts it twice.
                    For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(23) Step BinaryResources.GetInt(0)

                        Dim joint2 As Integer = So.UseWeldsInteger(i)

                        ' Each case builds CosF from a base angle plus or minus a plate angle
                        ' gated by CDbl of a stiffener flag. Because CDbl(True) is -1, a written
                        ' plus subtracts the angle when the flag is set. With PlateGap = 10 and
                        ' HasWebStiffener True, the bracket in Case 0 becomes GetDouble(198) − 10
                        ' and in Case 2 GetDouble(198) + 10. Values outside 0 to 11 match no case
                        ' and keep the previous CosF.
                        Select Case i - BinaryResources.GetInt(0)
                            Case 0
                                CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) + CDbl(So.HasWebStiffener) * So.PlateGap) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                            Case 1
                                CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) - CDbl(So.HasFlangeStiffener) * So.PlateOffset) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                            Case 2
                                CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) - CDbl(So.HasWebStiffener) * So.PlateGap) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                            Case 3
                                CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) - CDbl(So.HasFlangeStiffener) * So.PlateOffset) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                            Case 4
                                CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) + CDbl(So.HasWebStiffener) * So.PlateGap) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                            Case 5
                                CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) - CDbl(So.HasFlangeStiffener) * So.PlateOffset) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                            Case 6
                                CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) - CDbl(So.HasWebStiffener) * So.PlateGap) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                            Case 7
                                CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) + CDbl(So.HasFlangeStiffener) * So.PlateOffset) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                            Case 8
                                CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) + CDbl(So.HasWebStiffener) * So.PlateGap) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                            Case 9
                                CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) + CDbl(So.HasFlangeStiffener) * So.PlateOffset) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                            Case 10
                                CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) - CDbl(So.HasWebStiffener) * So.PlateGap) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                            Case 11
                                CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) + CDbl(So.HasFlangeStiffener) * So.PlateOffset) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))

                        End Select

                        ' The length sum uses the magnitude of CosF while both moment sums keep
                        ' its sign. A line with negative CosF therefore still adds length, but its
                        ' moment contribution reverses.
                        Process += joint2 * Lw(i) * Math.Abs(CosF)
                        STn += joint2 * Lw(i) * Yw(i) * CosF
                        zobu += joint2 * Lw(i) * Zw(i) * CosF
                    Next i
                ' Case 2 follows Type 0's layout but calls the HSS sizing helper. Every line other
                ' than the two flange and two web lines is set to the resource constant used as
                ' the clamp floor in Type 0, so only those four lengths come from Cs.
                Case 2
                    For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(23) Step BinaryResources.GetInt(0)
                        Slope(i) = BinaryResources.GetDouble(12)
                    Next i
                    Slope(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(8)
                    Slope(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(8)
                    Slope(BinaryResources.GetInt(17)) = BinaryResources.GetDouble(8)
                    Slope(BinaryResources.GetInt(19)) = BinaryResources.GetDouble(8)
                    Slope(BinaryResources.GetInt(21)) = BinaryResources.GetDouble(8)
                    Slope(BinaryResources.GetInt(23)) = BinaryResources.GetDouble(8)
                    DetermineStrutWeldSizesHSS(So, Cs)
                    Lw(BinaryResources.GetInt(0)) = Cs.LweldFlange
                    Lw(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(8)
                    Lw(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(8)
                    Lw(BinaryResources.GetInt(15)) = Cs.LweldWeb
                    Lw(BinaryResources.GetInt(16)) = BinaryResources.GetDouble(8)
                    Lw(BinaryResources.GetInt(17)) = BinaryResources.GetDouble(8)
                    Lw(BinaryResources.GetInt(18)) = Lw(BinaryResources.GetInt(0))
                    Lw(BinaryResources.GetInt(19)) = BinaryResources.GetDouble(8)
                    Lw(BinaryResources.GetInt(20)) = BinaryResources.GetDouble(8)
                    Lw(BinaryResources.GetInt(21)) = Cs.LweldWeb 'need for web end weld 
                    Lw(BinaryResources.GetInt(22)) = BinaryResources.GetDouble(8)
                    Lw(BinaryResources.GetInt(23)) = BinaryResources.GetDouble(8)

                    Zw(BinaryResources.GetInt(0)) = So.SecondaryBeam.D / BinaryResources.GetDouble(11) / Math.Cos(So.PlateGap * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * CDbl(So.HasWebStiffener))
                    Zw(BinaryResources.GetInt(3)) = (So.SecondaryBeam.D - So.SecondaryBeam.tf) / BinaryResources.GetDouble(11) / Math.Cos(So.PlateGap * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * CDbl(So.HasWebStiffener))
                    Zw(BinaryResources.GetInt(2)) = (So.SecondaryBeam.D / BinaryResources.GetDouble(11) - So.SecondaryBeam.tf) / Math.Cos(So.PlateGap * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * CDbl(So.HasWebStiffener))
                    Zw(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(8)
                    Zw(BinaryResources.GetInt(16)) = -Zw(BinaryResources.GetInt(2))
                    Zw(BinaryResources.GetInt(17)) = -Zw(BinaryResources.GetInt(3))
                    Zw(BinaryResources.GetInt(18)) = -Zw(BinaryResources.GetInt(0))
                    Zw(BinaryResources.GetInt(19)) = Zw(BinaryResources.GetInt(17))
                    Zw(BinaryResources.GetInt(20)) = -Zw(BinaryResources.GetInt(2))
                    Zw(BinaryResources.GetInt(21)) = BinaryResources.GetDouble(8)
                    Zw(BinaryResources.GetInt(22)) = Zw(BinaryResources.GetInt(2))
                    Zw(BinaryResources.GetInt(23)) = Zw(BinaryResources.GetInt(3))

                    Yw(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(8)
                    Yw(BinaryResources.GetInt(3)) = -So.SecondaryBeam.bf / BinaryResources.GetDouble(11) / Math.Cos(So.PlateOffset * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * CDbl(So.HasFlangeStiffener))
                    ' Here Lw(GetInt(2)) holds the resource constant rather than a clamped flange
                    ' length, so this coordinate depends only on that constant and tw.
                    Yw(BinaryResources.GetInt(2)) = -(Lw(BinaryResources.GetInt(2)) / BinaryResources.GetDouble(11)) + So.SecondaryBeam.tw / BinaryResources.GetDouble(11) / Math.Cos(So.PlateOffset * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * CDbl(So.HasFlangeStiffener))
                    ' Unlike Type 0, this web-line coordinate is based on the full depth D instead
                    ' of the web thickness tw, and its mirror below inherits that.
                    Yw(BinaryResources.GetInt(15)) = -So.SecondaryBeam.D / BinaryResources.GetDouble(11) / Math.Cos(So.PlateOffset * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * CDbl(So.HasFlangeStiffener))
                    Yw(BinaryResources.GetInt(16)) = Yw(BinaryResources.GetInt(2))
                    Yw(BinaryResources.GetInt(17)) = Yw(BinaryResources.GetInt(3))
                    Yw(BinaryResources.GetInt(18)) = BinaryResources.GetDouble(8)
                    Yw(BinaryResources.GetInt(19)) = -Yw(BinaryResources.GetInt(3))
                    Yw(BinaryResources.GetInt(20)) = -Yw(BinaryResources.GetInt(2))
                    Yw(BinaryResources.GetInt(21)) = -Yw(BinaryResources.GetInt(15))
                    Yw(BinaryResources.GetInt(22)) = -Yw(BinaryResources.GetInt(2))
                    Yw(BinaryResources.GetInt(23)) = -Yw(BinaryResources.GetInt(3))
                    ' Same per-line accumulation as Type 0, run over the Type 2 tables.
                    For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(23) Step BinaryResources.GetInt(0)

                        Dim joint2 As Integer = So.UseWeldsInteger(i)

                        Select Case i - BinaryResources.GetInt(0)
                            Case 0
                                CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) + CDbl(So.HasWebStiffener) * So.PlateGap) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                            Case 1
                                CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) - CDbl(So.HasFlangeStiffener) * So.PlateOffset) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                            Case 2
                                CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) - CDbl(So.HasWebStiffener) * So.PlateGap) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                            Case 3
                                CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) - CDbl(So.HasFlangeStiffener) * So.PlateOffset) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                            Case 4
                                CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) + CDbl(So.HasWebStiffener) * So.PlateGap) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                            Case 5
                                CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) - CDbl(So.HasFlangeStiffener) * So.PlateOffset) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                            Case 6
                                CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) - CDbl(So.HasWebStiffener) * So.PlateGap) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                            Case 7
                                CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) + CDbl(So.HasFlangeStiffener) * So.PlateOffset) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                            Case 8
                                CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) + CDbl(So.HasWebStiffener) * So.PlateGap) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                            Case 9
                                CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) + CDbl(So.HasFlangeStiffener) * So.PlateOffset) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                            Case 10
                                CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) - CDbl(So.HasWebStiffener) * So.PlateGap) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                            Case 11
                                CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) + CDbl(So.HasFlangeStiffener) * So.PlateOffset) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                        End Select

                        Process += joint2 * Lw(i) * Math.Abs(CosF)
                        STn += joint2 * Lw(i) * Yw(i) * CosF
                        zobu += joint2 * Lw(i) * Zw(i) * CosF
                    Next i

                ' Type 1 derives the weld properties from closed-form formulas instead of summing
                ' weld lines. It writes them straight to Cs and exits before the shared code.
                Case 1

                    ' bw starts as the primary beam's flange width. With multiple beams it grows
                    ' to nBeams widths plus plate thicknesses; for example, bf = 150 and nBeams =
                    ' 2 give 300 plus (2 − GetInt(0)) × PlateThickness.
                    bw = So.Beam.bf
                    ' botAngles starts from one resource flag. A second resource flag replaces it
                    ' only when the connection is not rigid and the projected depth exceeds bw.
                    Dim botAngles As Boolean = (BinaryResources.GetInt(0) And &HFF) <> 0
                    If So.UseMultipleBeams Then
                        bw = bw * So.nBeams + (So.nBeams - BinaryResources.GetInt(0)) * So.PlateThickness
                    End If

                    If Not So.IsRigid Then
                        Dim depth As Double = So.SecondaryBeam.D
                        If So.HasFlangeStiffener Then
                            ' Dividing by |cos PlateOffset| lengthens the depth as the
                            ' flange-stiffener angle grows. An inclined stiffener can therefore
                            ' make depth exceed bw even when D alone does not.
                            depth *= BinaryResources.GetDouble(9) / Math.Abs(Math.Cos(GeometryHelpers.ToRadians(So.PlateOffset)))
                        End If
                        If depth > bw Then
                            botAngles = (BinaryResources.GetInt(1) And &HFF) <> 0
                        End If
                    End If

                    ' The pipe branch takes the second moment and modulus from StrutFunctions pipe
                    ' helpers on D and the throat thickness, with both axes starting equal. Only
                    ' the x-axis values and the length are then scaled for the flange-stiffener
                    ' angle.
                    If botAngles Then
                        bu2 = StrutFunctions.PipeI(So.SecondaryBeam.D, So.ThroatThickness, BinaryResources.GetInt(23))
                        bu3 = bu2
                        Zo0w = StrutFunctions.PipeSxx(So.SecondaryBeam.D, So.ThroatThickness, BinaryResources.GetInt(23))
                        Zo1w = Zo0w
                        LF = BinaryResources.GetDouble(10) * So.SecondaryBeam.D
                        If So.HasFlangeStiffener Then
                            w = BinaryResources.GetDouble(9) / Math.Abs(Math.Cos(GeometryHelpers.ToRadians(So.PlateOffset)))
                            Zo0w *= w
                            bu2 *= w
                            LF *= w
                        End If
                    Else
                        ' L1 is a non-negative angle from Math.Atan of bw over D. For bw = D it is
                        ' about 0.785 rad, and for bw = 2D about 1.107 rad. It drives both the
                        ' length LF and the sector angle passed to the thin-sector helpers.
                        L1 = Math.Abs(Math.Atan(bw / So.SecondaryBeam.D))
                        LF = BinaryResources.GetDouble(15) * L1 * So.SecondaryBeam.D / BinaryResources.GetDouble(11)

                        ' Zbotw and Ztopw serve here as arguments, not distances. The Ixx call
                        ' receives the angle term then the radius. The reassignment before the Iyy
                        ' call swaps which variable holds which value, so that call also receives
                        ' the angle first and the radius second.
                        Zbotw = L1 * BinaryResources.GetDouble(11)
                        Ztopw = So.SecondaryBeam.D / BinaryResources.GetDouble(11)
                        bu2 = GeometryHelpers.ThinPipeSymmetricalSectorIxx(Zbotw, Ztopw, So.ThroatThickness)
                        Ztopw = L1 * BinaryResources.GetDouble(11)
                        Zbotw = So.SecondaryBeam.D / BinaryResources.GetDouble(11)
                        bu3 = GeometryHelpers.ThinPipeSymmetricalSectorIyy(Ztopw, Zbotw, So.ThroatThickness)
                        ' Both moduli divide bu2 by a resource factor times a dimension: D for
                        ' Zo0w and bw for Zo1w. bu3 reaches Cs only as Iywelds.
                        Zo0w = bu2 / (BinaryResources.GetDouble(17) * So.SecondaryBeam.D)
                        Zo1w = bu2 / (BinaryResources.GetDouble(17) * bw)

                    End If

                    ' The web-stiffener angle scales the x-axis values again. In the pipe branch
                    ' this compounds with any flange-stiffener factor and also scales LF. In the
                    ' sector branch only Zo0w and bu2 change, and LF stays unscaled. bu3 and Zo1w
                    ' are never scaled.
                    If botAngles Then
                        If So.HasWebStiffener Then
                            w = BinaryResources.GetDouble(9) / Math.Abs(Math.Cos(GeometryHelpers.ToRadians(So.PlateGap)))

                            Zo0w *= w
                            bu2 *= w
                            LF *= w
                        End If
                    Else
                        If So.HasWebStiffener Then
                            w = BinaryResources.GetDouble(9) / Math.Abs(Math.Cos(GeometryHelpers.ToRadians(So.PlateGap)))

                            Zo0w *= w
                            bu2 *= w
                        End If
                    End If

                    Cs.Ixwelds = bu2
                    Cs.Iywelds = bu3
                    Cs.Sxwelds = Zo0w
                    Cs.Sywelds = Zo1w
                    Cs.WeldsLength = LF

                    ' Exit Sub skips the centroid and second-moment loops, which read tables that
                    ' Type 1 never fills.
                    Exit Sub
            End Select

            ' Process is the weighted total length. Dividing the first moments by it gives the
            ' centroid coordinates: Zow from the Yw moments and zobu from the Zw moments, so Zow
            ' measures along Yw. A zero Process makes both divisions give NaN or infinity.
            Cs.WeldsLength = Math.Abs(Process)
            Zow = STn / Process
            zobu = zobu / Process

            ' c0 and c1 accumulate the second moments about the two axes, and db and de the
            ' largest centroid distances along Yw and Zw. All four start at the same resource
            ' constant.
            Dim c0 As Double = BinaryResources.GetDouble(8)
            Dim c1 As Double = BinaryResources.GetDouble(8)
            Dim db As Double = BinaryResources.GetDouble(8)
            Dim de As Double = BinaryResources.GetDouble(8)

            ' The first closing loop strides by GetInt(3) starting at GetInt(0); the second uses
            ' the same stride starting at GetInt(3). Each loop gives the lines it visits its own
            ' arrangement of the own-axis terms.
            For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(22) Step BinaryResources.GetInt(3)

                Dim joint2 As Integer = So.UseWeldsInteger(i)

                Select Case i - BinaryResources.GetInt(0)
                    Case 0
                        CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) + CDbl(So.HasWebStiffener) * So.PlateGap) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                    Case 1
                        CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) - CDbl(So.HasFlangeStiffener) * So.PlateOffset) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                    Case 2
                        CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) - CDbl(So.HasWebStiffener) * So.PlateGap) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                    Case 3
                        CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) - CDbl(So.HasFlangeStiffener) * So.PlateOffset) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                    Case 4
                        CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) + CDbl(So.HasWebStiffener) * So.PlateGap) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                    Case 5
                        CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) - CDbl(So.HasFlangeStiffener) * So.PlateOffset) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                    Case 6
                        CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) - CDbl(So.HasWebStiffener) * So.PlateGap) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                    Case 7
                        CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) + CDbl(So.HasFlangeStiffener) * So.PlateOffset) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                    Case 8
                        CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) + CDbl(So.HasWebStiffener) * So.PlateGap) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                    Case 9
                        CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) + CDbl(So.HasFlangeStiffener) * So.PlateOffset) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                    Case 10
                        CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) - CDbl(So.HasWebStiffener) * So.PlateGap) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                    Case 11
                        CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) + CDbl(So.HasFlangeStiffener) * So.PlateOffset) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                End Select

                ' Each line uses the original Hb scaled by its direction factor, made non-negative
                ' here.
                Hb = HbIn * CosF
                Hb = Math.Abs(Hb)

                ' Each line adds an own term plus an offset term. The own term is a resource
                ' factor times Lw times a power of Hb for c0, or Hb times a power of Lw for c1.
                ' The offset term is length times Hb times the distance from the centroid raised
                ' to a resource power, the parallel-axis form. For example, Lw = 100 and Hb = 5 at
                ' 20 from zobu add 100 × 5 × 20^p to c0's offset part.
                c0 += joint2 * (BinaryResources.GetDouble(304) * Lw(i) * Math.Pow(Hb, BinaryResources.GetDouble(43)) + Math.Pow(Zw(i) - zobu, BinaryResources.GetDouble(11)) * Lw(i) * Hb)
                c1 += joint2 * (BinaryResources.GetDouble(304) * Hb * Math.Pow(Lw(i), BinaryResources.GetDouble(43)) + Math.Pow(Yw(i) - Zow, BinaryResources.GetDouble(11)) * Lw(i) * Hb)

                ' Only lines whose weight exceeds GetInt(1) can move the extreme distances. The
                ' candidates are the line's two ends, offset from Yw by Lw times a resource factor
                ' and the sine of its slope, measured from Zow and multiplied by joint2.
                If joint2 > BinaryResources.GetInt(1) Then
                    Zbotw = joint2 * Math.Abs(Yw(i) - Lw(i) / BinaryResources.GetDouble(11) * Math.Sin(Slope(i)) - Zow)
                    Ztopw = joint2 * Math.Abs(Yw(i) + Lw(i) / BinaryResources.GetDouble(11) * Math.Sin(Slope(i)) - Zow)
                    db = Math.Max(db, Zbotw)
                    db = Math.Max(db, Ztopw)

                    ' bw now holds this line's Zw distance from zobu; its earlier role as a width
                    ' does not apply here.
                    bw = joint2 * Math.Abs(Zw(i) - zobu)
                    de = Math.Max(de, bw)
                End If
            Next i

            ' The second closing loop adds each visited line to both second moments and can widen
            ' both extreme distances.
            For i = BinaryResources.GetInt(3) To BinaryResources.GetInt(23) Step BinaryResources.GetInt(3)

                Dim joint2 As Integer = So.UseWeldsInteger(i)

                Select Case i - BinaryResources.GetInt(0)
                    Case 0
                        CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) + CDbl(So.HasWebStiffener) * So.PlateGap) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                    Case 1
                        CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) - CDbl(So.HasFlangeStiffener) * So.PlateOffset) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                    Case 2
                        CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) - CDbl(So.HasWebStiffener) * So.PlateGap) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                    Case 3
                        CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) - CDbl(So.HasFlangeStiffener) * So.PlateOffset) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                    Case 4
                        CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) + CDbl(So.HasWebStiffener) * So.PlateGap) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                    Case 5
                        CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) - CDbl(So.HasFlangeStiffener) * So.PlateOffset) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                    Case 6
                        CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) - CDbl(So.HasWebStiffener) * So.PlateGap) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                    Case 7
                        CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) + CDbl(So.HasFlangeStiffener) * So.PlateOffset) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                    Case 8
                        CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) + CDbl(So.HasWebStiffener) * So.PlateGap) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                    Case 9
                        CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) + CDbl(So.HasFlangeStiffener) * So.PlateOffset) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                    Case 10
                        CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) - CDbl(So.HasWebStiffener) * So.PlateGap) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                    Case 11
                        CosF = Math.Cos(BinaryResources.GetDouble(17) * (BinaryResources.GetDouble(198) + CDbl(So.HasFlangeStiffener) * So.PlateOffset) * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Cos(BinaryResources.GetDouble(231))
                End Select

                ' No Math.Abs is applied here, so a negative CosF gives this line a negative Hb,
                ' and its terms then subtract from c0 and c1.
                Hb = HbIn * CosF

                ' The own terms swap roles from the first loop: c0 now takes the power of Lw and
                ' c1 the power of Hb.
                c0 += joint2 * (BinaryResources.GetDouble(304) * Hb * Math.Pow(Lw(i), BinaryResources.GetDouble(43)) + Math.Pow(Zw(i) - zobu, BinaryResources.GetDouble(11)) * Lw(i) * Hb)
                c1 += joint2 * (BinaryResources.GetDouble(304) * Lw(i) * Math.Pow(Hb, BinaryResources.GetDouble(43)) + Math.Pow(Yw(i) - Zow, BinaryResources.GetDouble(11)) * Lw(i) * Hb)

                ' For qualifying lines, de takes the larger end distance along Zw. Here the ends
                ' are offset by Lw times the cosine of the slope instead of the sine.
                If joint2 > BinaryResources.GetInt(1) Then
                    Zbot2 = Math.Abs(Zw(i) - Lw(i) / BinaryResources.GetDouble(11) * Math.Cos(Slope(i)) - zobu)
                    Ztop2 = Math.Abs(Zw(i) + Lw(i) / BinaryResources.GetDouble(11) * Math.Cos(Slope(i)) - zobu)
                    de = Math.Max(de, Zbot2)
                    de = Math.Max(de, Ztop2)
                End If

                ' Unlike de, db is updated for every line here, with joint2 scaling the Yw
                ' distance from Zow, so a weight of 0 contributes a distance of 0.
                Zbotw = joint2 * Math.Abs(Yw(i) - Zow)
                db = Math.Max(db, Zbotw)
            Next i

            ' When So.Comment equals the decoded text, db is replaced by D plus a resource
            ' multiple of tf, multiplied rather than divided by the web-stiffener cosine. With no
            ' web stiffener that cosine is 1 and db is just the sum.
            If So.Comment = TextDecoder.Decode("", 59703) Then
                db = (So.SecondaryBeam.D + BinaryResources.GetDouble(11) * So.SecondaryBeam.tf) * Math.Cos(BinaryResources.GetDouble(10) * So.PlateGap / BinaryResources.GetDouble(90) * CDbl(So.HasWebStiffener))
            End If

            ' The section moduli divide each second moment by the extreme distance on its axis: c0
            ' by de along Zw, and c1 by db along Yw. A zero distance yields infinity or NaN rather
            ' than an exception.
            Cs.Ixwelds = c0
            Cs.Iywelds = c1
            Cs.Sxwelds = c0 / de
            Cs.Sywelds = c1 / db
        End Sub
    End Class

End Module
