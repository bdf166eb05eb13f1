Imports System.Xml

''' <summary>
''' Groups the strut calculations: closed-form properties of a hollow circular section (four of them
''' also with an overload that writes an equation line), strut response and beam helper formulas,
''' XML and delimited-text persistence of StrutSection, a printed property table, and the loops that
''' redesign a strut group and then recheck its members.
''' </summary>
Module StrutFunctions
    ''' <summary>
    ''' Solves t² − xTheta·t + zTheta/k = 0 for t, where k is the constant read from
    ''' BinaryResources, and returns the smaller positive root. Example: xTheta = 10 with 4·zTheta/k
    ''' = 36 gives a discriminant of 64, roots 9 and 1, and the result 1. Both arguments are ByRef,
    ''' but neither is written.
    ''' </summary>
    Public Function GetPipeThickness(ByRef xTheta As Double, ByRef zTheta As Double) As Double
        Dim nThickness As Double
        Dim tt As Double
        ' Discriminant of the quadratic. It must be non-negative for the roots to be real.
        tt = (xTheta * xTheta) - (4 * zTheta / BinaryResources.GetDouble(10))
        ' Without a real root, no thickness can produce the requested values. The call fails here
        ' instead of letting Math.Sqrt return NaN.
        If tt < 0 Then Throw New Exception("Invalid Pipe Section Modulus")
        Dim nThickness1 As Double
        nThickness1 = (xTheta + Math.Sqrt(tt)) / 2
        Dim nThickness2 As Double
        nThickness2 = (xTheta - Math.Sqrt(tt)) / 2
        ' The square root is non-negative, so nThickness2 is never larger than nThickness1. The
        ' thinner positive solution is therefore taken first, and the larger one only when the
        ' smaller is zero or negative.
        If nThickness2 > 0 Then
            nThickness = nThickness2
        ElseIf nThickness1 > 0 Then
            nThickness = nThickness1
        Else
            ' Reached when both roots are zero or negative. For example, a negative xTheta with a
            ' positive zTheta/k makes the square root smaller than |xTheta|, so both roots are
            ' negative.
            Throw New Exception("Invalid Pipe Thickness")
        End If
        Return nThickness
    End Function
    ''' <summary>
    ''' Second moment of a hollow circular section: a resource constant times (D⁴ − (D − 2·D2)⁴),
    ''' rounded to Dim5 decimals. D − 2·D2 is the inner dimension when D2 is the wall thickness.
    ''' Example: D = 10 and D2 = 1 give 10000 − 4096 = 5904 before the constant and rounding.
    ''' </summary>
    Public Function PipeI(ByVal D As Double, ByVal D2 As Double, ByVal Dim5 As Integer) As Double
        ' A negative D2 is treated as zero. That makes the inner and outer terms equal and the
        ' result zero, instead of a negative value from an inner term larger than D.
        D2 = Math.Max(D2, 0)
        PipeI = Math.Round(BinaryResources.GetDouble(4216) * (D ^ 4 - (D - 2 * D2) ^ 4), Dim5)
    End Function
    ''' <summary>
    ''' Returns the same value as the plain overload and also appends an "I=" equation line to E.
    ''' The displayed value is rounded with US.Rounding, while the return is rounded with Dim5, so
    ''' the printout and the result can differ in decimals.
    ''' </summary>
    Public Function PipeI(ByVal D As Double, ByVal D2 As Double, ByVal Dim5 As Integer, _
                          ByRef E As FormulaFormatting.FractionBuilder, ByRef DimName As String, ByRef US As ProjectInfoHelper.ProjectInfo2) As Double
        D2 = Math.Max(D2, 0)
        Dim nI As Double = BinaryResources.GetDouble(4216) * (D ^ 4 - (D - 2 * D2) ^ 4)
        E.Add_SimpleEqual("I=", DimName, GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 58970) & Math.Round(nI, US.Rounding), US.Primer)
        PipeI = Math.Round(nI, Dim5)
    End Function
    ''' <summary>
    ''' Area of the same hollow section: a resource constant times (D² − (D − 2·D2)²), rounded to
    ''' Dim5. Example: D = 10 and D2 = 1 give 100 − 64 = 36 before the constant.
    ''' </summary>
    Public Function PipeA(ByVal D As Double, ByVal D2 As Double, ByVal Dim5 As Integer) As Double
        D2 = Math.Max(D2, 0)
        PipeA = Math.Round(BinaryResources.GetDouble(231) * (D ^ 2 - (D - 2 * D2) ^ 2), Dim5)
    End Function
    ''' <summary>
    ''' Adds an "A=" line to E, with the area rounded to US.Precision and formatted by US.Texture.
    ''' The return value is rounded separately, to Dim5.
    ''' </summary>
    Public Function PipeA(ByVal D As Double, ByVal D2 As Double, ByVal Dim5 As Integer, _
                      ByRef E As FormulaFormatting.FractionBuilder, ByRef DimName As String, ByRef US As ProjectInfoHelper.ProjectInfo2) As Double
        D2 = Math.Max(D2, 0)
        Dim nA As Double = BinaryResources.GetDouble(231) * (D ^ 2 - (D - 2 * D2) ^ 2)
        E.Add_SimpleEqual("A=", DimName, GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 60422) & Math.Round(nA, US.Precision), US.Texture)
        PipeA = Math.Round(nA, Dim5)
    End Function
    ''' <summary>
    ''' Section modulus: the unrounded fourth-power expression also used by PipeI, divided by half
    ''' of D. Example: D = 10 divides the moment by 5. The moment is not rounded before the
    ''' division, so the result can differ slightly from PipeI(...) / (D / 2).
    ''' </summary>
    Public Function PipeSxx(ByVal D As Double, ByVal D2 As Double, ByVal Dim5 As Integer) As Double
        D2 = Math.Max(D2, 0)
        Dim I As Double
        I = BinaryResources.GetDouble(4216) * (D ^ 4 - (D - 2 * D2) ^ 4)
        Dim Sxx As Double
        ' If the division raises an exception, the Catch sets the result to 0.
        Try
            Sxx = I / (D / 2)
        Catch ex As System.Exception
            Sxx = 0
        End Try
        PipeSxx = Math.Round(Sxx, Dim5)
    End Function
    Public Function PipeSxx(ByVal D As Double, ByVal D2 As Double, ByVal Dim5 As Integer, _
                                   ByRef E As FormulaFormatting.FractionBuilder, ByRef DimName As String, ByRef US As ProjectInfoHelper.ProjectInfo2) As Double
        D2 = Math.Max(D2, 0)
        Dim I As Double
        I = BinaryResources.GetDouble(4216) * (D ^ 4 - (D - 2 * D2) ^ 4)
        Dim Sxx As Double
        Try
            Sxx = I / (D / 2)
            E.Add_SimpleEqual("S=", DimName, GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 62248) & Math.Round(I, US.Decimals), US.Pattern)
        Catch ex As System.Exception
            Sxx = 0
        End Try
        PipeSxx = Math.Round(Sxx, Dim5)
    End Function
    ''' <summary>
    ''' Computes (D^p − (D − 2·D2)^p) / q, with the exponent p and the divisor q read from
    ''' BinaryResources. The result is rounded to one more decimal than Dim5, and any exception
    ''' gives 0.
    ''' </summary>
    Public Function PipeZ(ByVal D As Double, ByVal D2 As Double, ByVal Dim5 As Integer) As Double
        D2 = Math.Max(D2, 0)
        Dim Z As Double
        Try
            ' Both powers use the same exponent, so D2 = 0 (including a clamped negative D2) makes
            ' the numerator zero.
            Z = (D ^ BinaryResources.GetDouble(43) - (D - 2 * D2) ^ BinaryResources.GetDouble(43)) / BinaryResources.GetDouble(92)
        Catch ex As System.Exception
            Z = 0
        End Try
        PipeZ = Math.Round(Z, Dim5 + 1)
    End Function
    ''' <summary>
    ''' Returns the same value as the plain PipeZ. The "t=" line added to E reports the clamped
    ''' input D2, rounded to US.Decimals, rather than the computed Z.
    ''' </summary>
    Public Function PipeZ(ByVal D As Double, ByVal D2 As Double, ByVal Dim5 As Integer, _
                                ByRef E As FormulaFormatting.FractionBuilder, ByRef DimName As String, ByRef US As ProjectInfoHelper.ProjectInfo2) As Double
        D2 = Math.Max(D2, 0)
        Dim Z As Double
        Try
            Z = (D ^ BinaryResources.GetDouble(43) - (D - 2 * D2) ^ BinaryResources.GetDouble(43)) / BinaryResources.GetDouble(92)
            E.Add_SimpleEqual("t=", DimName, TextDecoder.Decode("", 59627) & Math.Round(D2, US.Decimals), US.Pattern)
        Catch ex As System.Exception
            Z = 0
        End Try
        PipeZ = Math.Round(Z, Dim5 + 1)
    End Function
    ''' <summary>
    ''' Uses the fourth-power difference of PipeI, scaled by two other resource constants, and
    ''' rounds to Dim5 + 1 decimals like PipeZ. Unlike the other Pipe functions, it has no overload
    ''' that writes an equation line.
    ''' </summary>
    Public Function PipeJ(ByVal D As Double, ByVal D2 As Double, ByVal Dim5 As Integer) As Double
        D2 = Math.Max(D2, 0)
        Dim J As Double
        Try
            J = BinaryResources.GetDouble(10) * (D ^ 4 - (D - 2 * D2) ^ 4) / BinaryResources.GetDouble(135)
        Catch ex As System.Exception
            J = 0
        End Try
        PipeJ = Math.Round(J, Dim5 + 1)
    End Function
    ''' <summary>
    ''' Computes a position as nSpacing plus a term proportional to the remaining force tt = FEnv −
    ''' FI − nF, then clamps it to the range nMinX..nMaxX. nF is both input and output. It is left
    ''' alone when the result lies inside the range; on clamping, it is replaced by tt minus the
    ''' force evaluated at the bound that was reached.
    ''' </summary>
    Public Function Strut_R(ByVal i As Integer, ByRef s As StrutSection, _
                            ByVal FEnv As Double, ByVal FI As Double, _
                            ByVal nSpacing As Double, ByVal nStage As Double, _
                            ByVal nMaxX As Double, ByVal nMinX As Double, _
                            ByRef nF As Double, ByRef US As ProjectInfoHelper.ProjectInfo2) As Double
        Dim tt As Double
        Dim F2 As Double
        Dim F3 As Double
        Dim nB As Double
        Dim nS As Double
        Dim nL As Double
        ' Scale, width and height of US are the three factors shared by every term below. Strut_Dx
        ' reads the same three fields.
        nB = US.Scale
        nS = US.Width
        nL = US.Height
        ' Any exception in this block is swallowed. The function then returns whatever Strut_R
        ' held at that point (0 if it was never assigned), and nF keeps its last value.
        Try
            ' F2 belongs to the upper bound and F3 to the lower one. Both are computed before the
            ' comparison, so whichever clamp applies has its force ready.
            F2 = (nB * nS * s.BeamData.E * nStage * (nMaxX - nSpacing)) / (s.BeamData.A * nL)
            F3 = (nB * nS * s.BeamData.E * nStage * (nMinX - nSpacing)) / (s.BeamData.A * nL)
            ' tt reads the caller's nF before any branch overwrites it.
            tt = FEnv - FI - nF
            Strut_R = nSpacing + ((nS * s.BeamData.E * s.BeamData.A * nL * tt) / (nStage * nB))
            ' Example: with nMinX = 0, nMaxX = 3 and an unclamped result of 5, the result becomes
            ' 3 and nF becomes tt − F2. With an unclamped result of −1, the result becomes 0 and
            ' nF becomes tt − F3.
            If Strut_R > nMaxX Then
                nF = tt - F2
                Strut_R = nMaxX
            ElseIf Strut_R < nMinX Then
                nF = tt - F3
                Strut_R = nMinX
            End If
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Computes FI + nC + a stiffness term and compares it with two thresholds built from FI and
    ''' the offsets nC − nC2 and nC − nC3. Above the first threshold it sets TC; below the second it
    ''' sets TC2. It only ever sets these flags to True, so the caller has to clear them between
    ''' calls. Exceptions are swallowed.
    ''' </summary>
    Public Function Strut_Dx(ByVal i As Integer, ByRef s As StrutSection, _
                             ByVal FEnv As Double, ByVal FI As Double, _
                             ByVal nC As Double, ByVal nStage As Double, _
                             ByVal nC2 As Double, ByVal nC3 As Double, _
                             ByRef nF As Double, ByRef TC As Boolean, ByRef TC2 As Boolean, _
                             ByRef US As ProjectInfoHelper.ProjectInfo2) As Double
        Dim tParasitic As Double
        Dim tParasitic2 As Double
        Dim nB As Double
        Dim nS As Double
        Dim nL As Double
        nB = US.Scale
        nS = US.Width
        nL = US.Height

        Try
            ' The two thresholds share the same factor and differ only in which offset, nC2 or
            ' nC3, is subtracted from nC.
            tParasitic = FI + ((nB * nS * s.BeamData.E * nStage * (nC - nC2)) / (s.BeamData.A * nL))
            tParasitic2 = FI + ((nB * nS * s.BeamData.E * nStage * (nC - nC3)) / (s.BeamData.A * nL))

            Strut_Dx = FI + nC + ((nS * s.BeamData.E * nStage * nB) / (s.BeamData.A * nL))
            ' The tests are exclusive: TC2 is tested only when the value does not exceed
            ' tParasitic.
            If Strut_Dx > tParasitic Then
                TC = True
            ElseIf Strut_Dx < tParasitic2 Then
                TC2 = True
            End If

        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Raises Ixx / A to a resource exponent. The result is preset to 0, so an exception in the
    ''' expression returns 0.
    ''' </summary>
    Public Function Radius_Gyration(ByVal Ixx As Double, ByVal A As Double) As Double
        Radius_Gyration = 0
        Try
            Radius_Gyration = (Ixx / A) ^ BinaryResources.GetDouble(17)
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Combines two reduced quantities into one result. xx comes from Ix and a power of J, xxy
    ''' comes from Iy and J, and rT = √(xx / xxy) plus a term in √(Ix / Iy). All constants are read
    ''' from BinaryResources.
    ''' </summary>
    Public Function rT_Beam(ByVal Ix As Double, ByVal Iy As Double, ByVal J As Double, _
                            ByVal D As Double, ByVal tw As Double, ByVal tf As Double) As Double
        Dim xx As Double
        Dim xxy As Double
        Dim rT As Double
        xx = (Ix / 2) - (D * (J ^ BinaryResources.GetDouble(43)) / BinaryResources.GetDouble(325))
        xxy = (Iy / 2) - (D * J / BinaryResources.GetDouble(43))
        ' Math.Sqrt returns NaN for a negative ratio, and that NaN is returned to the caller as it
        ' is.
        rT = Math.Sqrt(xx / xxy) + (BinaryResources.GetDouble(4217) * (Math.Sqrt(Ix / Iy) / BinaryResources.GetDouble(4218)))
        Return rT
    End Function
    ''' <summary>
    ''' Repeats the rT calculation of rT_Beam and returns rT² · xxy / F. For the same inputs, this
    ''' equals Iyc_Beam divided by F. Under Double division, F = 0 gives an infinite or NaN result
    ''' rather than an exception.
    ''' </summary>
    Public Function Sxc_Beam(ByVal Ix As Double, ByVal Iy As Double, ByVal J As Double, ByVal D As Double, ByVal tw As Double, ByVal tf As Double, ByVal F As Double) As Double
        Dim xx As Double
        Dim xxy As Double
        Dim rT As Double
        xx = (Ix / 2) - (D * (J ^ BinaryResources.GetDouble(43)) / BinaryResources.GetDouble(325))
        xxy = (Iy / 2) - (D * J / BinaryResources.GetDouble(43))
        rT = Math.Sqrt(xx / xxy) + (BinaryResources.GetDouble(4217) * (Math.Sqrt(Ix / Iy) / BinaryResources.GetDouble(4218)))
        Sxc_Beam = rT ^ 2 * xxy / F

        Return Sxc_Beam
    End Function
    ''' <summary>
    ''' Uses the same rT and xxy as rT_Beam and returns rT² · xxy. This is the numerator that
    ''' Sxc_Beam divides by F.
    ''' </summary>
    Public Function Iyc_Beam(ByVal Ix As Double, ByVal Iy As Double, ByVal J As Double, ByVal D As Double, ByVal tw As Double, ByVal tf As Double, ByVal F As Double) As Double
        Dim xx As Double
        Dim xxy As Double
        Dim rT As Double
        xx = (Ix / 2) - (D * (J ^ BinaryResources.GetDouble(43)) / BinaryResources.GetDouble(325))
        xxy = (Iy / 2) - (D * J / BinaryResources.GetDouble(43))
        rT = Math.Sqrt(xx / xxy) + (BinaryResources.GetDouble(4217) * (Math.Sqrt(Ix / Iy) / BinaryResources.GetDouble(4218)))
        Iyc_Beam = rT ^ 2 * xxy
        Return Iyc_Beam

    End Function
    ''' <summary>
    ''' Returns s1 · s2 · nV, where nV is a resource constant divided by a squared length factor
    ''' chosen by LengthToUse. The return type is Object, so callers receive a boxed Double.
    ''' </summary>
    Public Function Calc_AreaLineLoad(ByRef s1 As Double, ByRef s2 As Double, ByRef LengthToUse As Integer, ByRef US As ProjectInfoHelper.ProjectInfo2) As Object
        Dim sss As Double
        Dim nV As Double
        ' A value of 1 uses a fixed resource divisor, and 2 or more uses the square of US.Scale.
        ' Any other value (0 or negative) leaves nV at 0, so the load is 0. Example: LengthToUse =
        ' 3 with US.Scale = 12 divides by 144.
        Select Case LengthToUse
            Case 1
                sss = BinaryResources.GetDouble(305)
                nV = BinaryResources.GetDouble(9) / sss
            Case Is >= 2
                sss = US.Scale ^ 2
                nV = BinaryResources.GetDouble(9) / sss
            Case Else
        End Select
        Calc_AreaLineLoad = (s2 * s1 * nV)
    End Function
    ''' <summary>
    ''' Writes sName with an attribute, then a count element holding the upper bound of x, then one
    ''' child per strut from index 0 up to that bound. ReadStrutArrayXML sizes its array from this
    ''' count, so the count has to come before the strut children.
    ''' </summary>
    Public Sub WriteStrutArrayToXML(ByRef e As XmlWriter, ByRef x() As StrutSection, ByRef sName As String)
        Dim nStruts As Integer
        e.WriteStartElement(sName)
        e.WriteAttributeString(TextDecoder.Decode("", 60078), TextDecoder.Decode("", 58087))

        ' -1 marks both a Nothing array and an empty one, whose upper bound is also -1. Three
        ' struts write 2, not 3.
        nStruts = -1
        If x IsNot Nothing Then
            nStruts = x.GetUpperBound(0)
        End If
        e.WriteElementString(TextDecoder.Decode("", 57483), nStruts)
        ' The Then branch is empty, so no strut elements are written when the count is negative.
        If nStruts < 0 Then
        Else
            For i As Integer = 0 To nStruts
                ' The Integer loop index is passed to a ByRef String parameter, so it is converted
                ' and written as the text of the index attribute.
                WriteStrutToXML(e, x(i), i, TextDecoder.Decode("", 63137))
            Next
        End If

        e.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Writes one strut as an element with its index attribute and one child per field. The beam
    ''' section is nested through SteelBeamXml.WriteSteelBeamToXML. ReadStrutXML selects fields by
    ''' element name, so the order of the children here does not have to match the reader.
    ''' </summary>
    Public Sub WriteStrutToXML(ByRef e As XmlWriter, ByRef ts As StrutSection, Optional ByRef i As String = "0", Optional ByRef sName As String = "StrutSection")

        e.WriteStartElement(sName)
        e.WriteAttributeString(TextDecoder.Decode("", 58715), i)

        e.WriteElementString(TextDecoder.Decode("", 60481), ts.name)
        e.WriteElementString(TextDecoder.Decode("", 61346), ts.IsDoubleMember)
        e.WriteElementString(TextDecoder.Decode("", 63181), ts.UnbracedLength)
        e.WriteElementString(TextDecoder.Decode("", 63717), ts.Hspace)
        e.WriteElementString(TextDecoder.Decode("", 58108), ts.FlangeIsBraced)
        SteelBeamXml.WriteSteelBeamToXML(ts.BeamData, e, TextDecoder.Decode("", 60797), TextDecoder.Decode("", 60797))
        ' The colour is stored as its 32-bit ARGB integer and rebuilt with Color.FromArgb when
        ' read.
        e.WriteElementString(TextDecoder.Decode("", 58243), ts.MyColor.ToArgb)
        e.WriteElementString(TextDecoder.Decode("", 57868), ts.Fmax)
        e.WriteElementString(TextDecoder.Decode("", 61340), ts.Fall)
        e.WriteElementString(TextDecoder.Decode("", 62154), ts.FillWithConcrete)
        e.WriteElementString(TextDecoder.Decode("", 61278), ts.FcConc)
        e.WriteElementString(TextDecoder.Decode("", 59930), ts.Econc)
        e.WriteElementString(TextDecoder.Decode("", 62921), ts.SteelMatIndex)
        e.WriteElementString(TextDecoder.Decode("", 58124), ts.ConcMatIndex)
        e.WriteElementString(TextDecoder.Decode("", 60922), ts.ModelAsElastic)

        e.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Rebuilds the array from child nodes. The count node sizes x to count + 1 slots, and each
    ''' strut node fills the next slot in document order. x is set to Nothing first, so a missing
    ''' count node or a count of -1 leaves it Nothing. The count node has to come before any strut
    ''' node, because the strut branch writes into the array the count creates.
    ''' </summary>
    Public Sub ReadStrutArrayXML(ByRef e As XmlNodeList, ByRef x() As StrutSection)
        Dim iStruts As Integer = -1
        Dim nStruts As Integer = -1
        x = Nothing
        For Each xmlNode1 As XmlNode In e
            Select Case xmlNode1.LocalName
                Case TextDecoder.Decode("", 63740)
                    ' InnerText is turned into an Integer by implicit conversion, so non-numeric
                    ' text throws.
                    iStruts = xmlNode1.InnerText
                    If iStruts >= 0 Then
                        ReDim x(iStruts)
                    End If
                Case TextDecoder.Decode("", 61638)
                    ' nStruts starts at -1, so the first strut goes into slot 0.
                    nStruts += 1
                    x(nStruts) = New StrutSection
                    ReadStrutXML(xmlNode1.ChildNodes, x(nStruts))
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Assigns each recognised child to the matching field of ts, using implicit string
    ''' conversions. Unrecognised children are skipped, and fields with no matching child keep their
    ''' current values. ReadStrutArrayXML therefore passes a newly created StrutSection.
    ''' </summary>
    Public Sub ReadStrutXML(ByRef e As XmlNodeList, ByRef ts As StrutSection)

        For Each xmlNode1 As XmlNode In e
            Select Case xmlNode1.LocalName
                Case TextDecoder.Decode("", 58242)
                    ts.name = xmlNode1.InnerText
                Case TextDecoder.Decode("", 57922)
                    ts.IsDoubleMember = xmlNode1.InnerText
                Case TextDecoder.Decode("", 62037)
                    ts.UnbracedLength = xmlNode1.InnerText
                Case TextDecoder.Decode("", 62602)
                    ts.Hspace = xmlNode1.InnerText
                Case TextDecoder.Decode("", 58432)
                    ts.FlangeIsBraced = xmlNode1.InnerText
                Case TextDecoder.Decode("", 57842)
                    ' The nested beam element is handed to SteelBeamXml, which fills ts.BeamData
                    ' from that node.
                    SteelBeamXml.ReadSteelBeamFromXML(ts.BeamData, xmlNode1)
                Case TextDecoder.Decode("", 61124)
                    ts.MyColor = Color.FromArgb(xmlNode1.InnerText)
                Case TextDecoder.Decode("", 62730)
                    ts.Fmax = xmlNode1.InnerText
                Case TextDecoder.Decode("", 60245)
                    ts.Fall = xmlNode1.InnerText
                Case TextDecoder.Decode("", 59092)
                    ts.FillWithConcrete = xmlNode1.InnerText
                Case TextDecoder.Decode("", 61859)
                    ts.FcConc = xmlNode1.InnerText
                Case TextDecoder.Decode("", 57456)
                    ts.Econc = xmlNode1.InnerText
                Case TextDecoder.Decode("", 59149)
                    ts.SteelMatIndex = xmlNode1.InnerText
                Case TextDecoder.Decode("", 61541)
                    ts.ConcMatIndex = xmlNode1.InnerText
                Case TextDecoder.Decode("", 59709)
                    ts.ModelAsElastic = xmlNode1.InnerText
            End Select
        Next

    End Sub

    ''' <summary>
    ''' Appends one strut to OStr as delimited text. ObjChar separates values within a group, and a
    ''' second separator ends each group. Groups after the beam properties depend on Version, and
    ''' StringToStrut reads them back in exactly this order. An empty name or section is replaced on
    ''' s itself before writing, so the call changes its argument.
    ''' </summary>
    Public Sub StrutToString(ByRef OStr As String, ByRef s As StrutSection, _
                                 ByRef ObjChar As String, ByRef Version As Double)
        ' temp4 is a fixed True written as a placeholder. StringToStrut reads it back only to move
        ' its cursor past it.
        Dim temp4 As Boolean = True
        Dim temp As Boolean
        temp = False
        ' temp records whether the section is of type 1. StringToStrut uses this flag to restore
        ' the type for data older than 8.008.
        If s.BeamData.Type = 1 Then temp = True
        If s.name = "" Then s.name = TextDecoder.Decode("", 58835)
        If s.BeamData.Section = "" Then s.BeamData.Section = TextDecoder.Decode("", 58835)
        If s.BeamData.DES = TextDecoder.Decode("", 58835) Then s.BeamData.DES = TextDecoder.Decode("", 58835)

        ' Name and section each end with the group separator rather than ObjChar, which is why the
        ' reader steps over them by 2.
        OStr = OStr & s.name & TextDecoder.Decode("", 58675)
        OStr = OStr & s.BeamData.Section & TextDecoder.Decode("", 58675)


        OStr = OStr & s.BeamData.A & ObjChar _
        & s.BeamData.bf & ObjChar _
        & s.BeamData.Cw & ObjChar _
        & s.BeamData.D & ObjChar _
        & s.BeamData.E & ObjChar _
        & s.BeamData.Fy & ObjChar


        OStr = OStr & temp4 & ObjChar _
        & s.BeamData.IsComposite & ObjChar _
        & temp & ObjChar _
        & s.BeamData.IsCustom & ObjChar

        OStr = OStr & s.BeamData.IsFlat & ObjChar _
        & s.BeamData.Ixx & ObjChar _
        & s.BeamData.Iyy & ObjChar _
        & s.BeamData.J & ObjChar _
        & s.BeamData.k & ObjChar _
        & s.BeamData.Rotation & ObjChar

        OStr = OStr & s.BeamData.rT & ObjChar _
        & s.BeamData.rX & ObjChar _
        & s.BeamData.rY & ObjChar


        OStr = OStr & s.BeamData.Sxx & ObjChar _
        & s.BeamData.Syy & ObjChar _
        & s.BeamData.T & ObjChar _
        & s.BeamData.tf & ObjChar _
        & s.BeamData.tP & ObjChar _
        & s.BeamData.tw & ObjChar _
        & s.BeamData.W & ObjChar

        OStr = OStr & s.BeamData.Zxx & ObjChar _
        & s.BeamData.Zyy & TextDecoder.Decode("", 58675)

        OStr = OStr & s.ConcMatIndex & ObjChar _
        & s.SteelMatIndex & TextDecoder.Decode("", 58675)

        OStr = OStr & s.ModelAsElastic & TextDecoder.Decode("", 58675)

        ' The same version thresholds gate the matching reads in StringToStrut. The bracing group
        ' is written in the order IsDoubleMember, FlangeIsBraced, Hspace, UnbracedLength, followed
        ' by Type in a group of its own.
        If Version >= 8.008 Then
            OStr = OStr _
            & s.IsDoubleMember & ObjChar _
            & s.FlangeIsBraced & ObjChar _
            & s.Hspace & ObjChar _
            & s.UnbracedLength & TextDecoder.Decode("", 58675)
            OStr = OStr & s.BeamData.Type & TextDecoder.Decode("", 58675)
        End If
        ' The colour is the last field, written as an ARGB integer.
        If Version >= 17.0007 Then
            OStr = OStr & s.MyColor.ToArgb & TextDecoder.Decode("", 58675)
        End If

    End Sub
    ''' <summary>
    ''' Parses one strut starting at index i of OStr and returns the index just past it, so a caller
    ''' can walk several records in one string. Dim1 is a cursor. After each value it moves by the
    ''' length of that value's ToString, plus 1 for ObjChar or 2 for the group separator. This
    ''' relies on each value having been written with the same string conversion, as StrutToString
    ''' does. Example: a 6-character name read from index 0 moves the cursor to 8.
    ''' </summary>
    Public Function StringToStrut(ByRef OStr As String, ByVal i As Integer, ByRef s As StrutSection, _
                                  ByRef ObjChar As String, ByRef Version As Double) As Integer
        Dim TempStr As String
        Dim EndChar As Integer
        Dim Dim1 As Integer
        ' EndChar is the last valid index, and it bounds each GetTextToChar search.
        EndChar = OStr.Length - 1

        Dim1 = i

        s.name = UnitConversions.GetTextToChar(OStr, Dim1, EndChar, TextDecoder.Decode("", 58865), True)
        TempStr = s.name.ToString

        Dim1 = Dim1 + TempStr.Length + 2

        s.BeamData.Section = UnitConversions.GetTextToChar(OStr, Dim1, EndChar, TextDecoder.Decode("", 58865), True)
        TempStr = s.BeamData.Section.ToString

        Dim1 = Dim1 + TempStr.Length + 2

        TempStr = UnitConversions.GetTextToChar(OStr, Dim1, EndChar, ObjChar, True)
        s.BeamData.A = CDbl(TempStr)
        TempStr = s.BeamData.A.ToString

        Dim1 = Dim1 + TempStr.Length + 1
        TempStr = UnitConversions.GetTextToChar(OStr, Dim1, EndChar, ObjChar, True)
        s.BeamData.bf = CDbl(TempStr)
        TempStr = s.BeamData.bf.ToString

        Dim1 = Dim1 + TempStr.Length + 1
        TempStr = UnitConversions.GetTextToChar(OStr, Dim1, EndChar, ObjChar, True)
        s.BeamData.Cw = CDbl(TempStr)
        TempStr = s.BeamData.Cw.ToString

        Dim1 = Dim1 + TempStr.Length + 1
        TempStr = UnitConversions.GetTextToChar(OStr, Dim1, EndChar, ObjChar, True)
        s.BeamData.D = CDbl(TempStr)
        TempStr = s.BeamData.D.ToString

        Dim1 = Dim1 + TempStr.Length + 1
        TempStr = UnitConversions.GetTextToChar(OStr, Dim1, EndChar, ObjChar, True)
        s.BeamData.E = CDbl(TempStr)
        TempStr = s.BeamData.E.ToString

        Dim1 = Dim1 + TempStr.Length + 1
        TempStr = UnitConversions.GetTextToChar(OStr, Dim1, EndChar, ObjChar, True)
        s.BeamData.Fy = CDbl(TempStr)
        TempStr = s.BeamData.Fy.ToString

        Dim1 = Dim1 + TempStr.Length + 1
        ' Reads the placeholder written from temp4 in StrutToString. Only its length matters, for
        ' advancing the cursor.
        Dim tempstr4 As Boolean = UnitConversions.GetTextToChar(OStr, Dim1, EndChar, ObjChar, True)
        TempStr = tempstr4.ToString

        Dim1 = Dim1 + TempStr.Length + 1
        s.BeamData.IsComposite = UnitConversions.GetTextToChar(OStr, Dim1, EndChar, ObjChar, True)
        TempStr = s.BeamData.IsComposite.ToString

        Dim1 = Dim1 + TempStr.Length + 1
        ' Holds the type-1 flag written from temp. It is used below only for data older than
        ' 8.008, which has no Type field.
        Dim tempBool As Boolean = UnitConversions.GetTextToChar(OStr, Dim1, EndChar, ObjChar, True)
        TempStr = tempBool.ToString

        Dim1 = Dim1 + TempStr.Length + 1
        s.BeamData.IsCustom = UnitConversions.GetTextToChar(OStr, Dim1, EndChar, ObjChar, True)
        TempStr = s.BeamData.IsCustom.ToString

        Dim1 = Dim1 + TempStr.Length + 1
        s.BeamData.IsFlat = UnitConversions.GetTextToChar(OStr, Dim1, EndChar, ObjChar, True)
        TempStr = s.BeamData.IsFlat.ToString

        Dim1 = Dim1 + TempStr.Length + 1
        TempStr = UnitConversions.GetTextToChar(OStr, Dim1, EndChar, ObjChar, True)
        s.BeamData.Ixx = CDbl(TempStr)
        TempStr = s.BeamData.Ixx.ToString

        Dim1 = Dim1 + TempStr.Length + 1
        TempStr = UnitConversions.GetTextToChar(OStr, Dim1, EndChar, ObjChar, True)
        s.BeamData.Iyy = CDbl(TempStr)
        TempStr = s.BeamData.Iyy.ToString

        Dim1 = Dim1 + TempStr.Length + 1
        TempStr = UnitConversions.GetTextToChar(OStr, Dim1, EndChar, ObjChar, True)
        s.BeamData.J = CDbl(TempStr)
        TempStr = s.BeamData.J.ToString

        Dim1 = Dim1 + TempStr.Length + 1
        TempStr = UnitConversions.GetTextToChar(OStr, Dim1, EndChar, ObjChar, True)
        s.BeamData.k = CDbl(TempStr)
        TempStr = s.BeamData.k.ToString

        Dim1 = Dim1 + TempStr.Length + 1
        TempStr = UnitConversions.GetTextToChar(OStr, Dim1, EndChar, ObjChar, True)
        s.BeamData.Rotation = CDbl(TempStr)
        TempStr = s.BeamData.Rotation.ToString

        Dim1 = Dim1 + TempStr.Length + 1
        TempStr = UnitConversions.GetTextToChar(OStr, Dim1, EndChar, ObjChar, True)
        s.BeamData.rT = CDbl(TempStr)
        TempStr = s.BeamData.rT.ToString

        Dim1 = Dim1 + TempStr.Length + 1
        TempStr = UnitConversions.GetTextToChar(OStr, Dim1, EndChar, ObjChar, True)
        s.BeamData.rX = CDbl(TempStr)
        TempStr = s.BeamData.rX.ToString

        Dim1 = Dim1 + TempStr.Length + 1
        TempStr = UnitConversions.GetTextToChar(OStr, Dim1, EndChar, ObjChar, True)
        s.BeamData.rY = CDbl(TempStr)
        TempStr = s.BeamData.rY.ToString

        Dim1 = Dim1 + TempStr.Length + 1
        TempStr = UnitConversions.GetTextToChar(OStr, Dim1, EndChar, ObjChar, True)
        s.BeamData.Sxx = CDbl(TempStr)
        TempStr = s.BeamData.Sxx.ToString

        Dim1 = Dim1 + TempStr.Length + 1
        TempStr = UnitConversions.GetTextToChar(OStr, Dim1, EndChar, ObjChar, True)
        s.BeamData.Syy = CDbl(TempStr)
        TempStr = s.BeamData.Syy.ToString

        Dim1 = Dim1 + TempStr.Length + 1
        s.BeamData.T = UnitConversions.GetTextToChar(OStr, Dim1, EndChar, ObjChar, True)
        TempStr = s.BeamData.T.ToString

        Dim1 = Dim1 + TempStr.Length + 1
        s.BeamData.tf = UnitConversions.GetTextToChar(OStr, Dim1, EndChar, ObjChar, True)
        TempStr = s.BeamData.tf.ToString

        Dim1 = Dim1 + TempStr.Length + 1
        s.BeamData.tP = UnitConversions.GetTextToChar(OStr, Dim1, EndChar, ObjChar, True)
        TempStr = s.BeamData.tP.ToString

        Dim1 = Dim1 + TempStr.Length + 1
        s.BeamData.tw = UnitConversions.GetTextToChar(OStr, Dim1, EndChar, ObjChar, True)
        TempStr = s.BeamData.tw.ToString

        Dim1 = Dim1 + TempStr.Length + 1
        s.BeamData.W = UnitConversions.GetTextToChar(OStr, Dim1, EndChar, ObjChar, True)
        TempStr = s.BeamData.W.ToString

        Dim1 = Dim1 + TempStr.Length + 1
        s.BeamData.Zxx = UnitConversions.GetTextToChar(OStr, Dim1, EndChar, ObjChar, True)
        TempStr = s.BeamData.Zxx.ToString

        Dim1 = Dim1 + TempStr.Length + 1
        ' Zyy closes the beam group, so it is read up to the group separator.
        s.BeamData.Zyy = CDbl(UnitConversions.GetTextToChar(OStr, Dim1, EndChar, TextDecoder.Decode("", 58865), True))
        TempStr = s.BeamData.Zyy.ToString

        Dim1 = Dim1 + TempStr.Length + 2
        ' Material indexes are read only from versions at or above a resource threshold; older
        ' data leaves them untouched. They are read in the written order, ConcMatIndex then
        ' SteelMatIndex. From here on, the cursor moves by the raw text length rather than by a
        ' re-formatted value.
        If Version >= BinaryResources.GetDouble(295) Then
            Dim temp As String
            temp = UnitConversions.GetTextToChar(OStr, Dim1, EndChar, ObjChar, True)
            s.ConcMatIndex = CInt(temp)
            Dim1 = Dim1 + temp.Length + 1
            temp = UnitConversions.GetTextToChar(OStr, Dim1, EndChar, TextDecoder.Decode("", 58865), True)
            s.SteelMatIndex = CInt(temp)
            Dim1 = Dim1 + temp.Length + 2
        End If

        ' Data older than 14.0003 carries no elastic flag, so the flag defaults to True.
        If Version >= 14.0003 Then
            Dim temp As String
            temp = UnitConversions.GetTextToChar(OStr, Dim1, EndChar, TextDecoder.Decode("", 58865), True)
            s.ModelAsElastic = CBool(temp)
            Dim1 = Dim1 + temp.Length + 2
        Else
            s.ModelAsElastic = True
        End If

        ' LightGray is set first so that data older than 17.0007, which has no colour field, keeps
        ' it.
        s.MyColor = Color.LightGray
        If Version >= 8.008 Then
            Dim temp As String
            temp = UnitConversions.GetTextToChar(OStr, Dim1, EndChar, ObjChar, True)
            s.IsDoubleMember = CBool(temp)
            Dim1 = Dim1 + temp.Length + 1

            temp = UnitConversions.GetTextToChar(OStr, Dim1, EndChar, ObjChar, True)
            s.FlangeIsBraced = CBool(temp)
            Dim1 = Dim1 + temp.Length + 1

            temp = UnitConversions.GetTextToChar(OStr, Dim1, EndChar, ObjChar, True)
            s.Hspace = CDbl(temp)
            Dim1 = Dim1 + temp.Length + 1

            temp = UnitConversions.GetTextToChar(OStr, Dim1, EndChar, TextDecoder.Decode("", 58865), True)
            s.UnbracedLength = CDbl(temp)
            Dim1 = Dim1 + temp.Length + 2
            ' Type is read from its own group after the bracing group, matching the writer.
            temp = UnitConversions.GetTextToChar(OStr, Dim1, EndChar, TextDecoder.Decode("", 58865), True)
            s.BeamData.Type = CInt(temp)
            Dim1 = Dim1 + temp.Length + 2
        Else
            ' Defaults for data older than 8.008. The unbraced length is a resource constant, or 2
            ' when the unit system is 1. Hspace is the larger of that length and 2 · bf · Span,
            ' rounded to 3 decimals. Example: unit system 1, bf = 0.3 and Span = 5 give max(2, 3)
            ' = 3.
            s.BeamData.Type = 0
            s.UnbracedLength = BinaryResources.GetDouble(17)
            s.IsDoubleMember = False
            s.FlangeIsBraced = False
            If CountryLookup.GeneralInfo.UnitSystem = 1 Then
                s.UnbracedLength = 2
            End If
            s.Hspace = s.UnbracedLength
            s.Hspace = Math.Max(s.Hspace, 2 * s.BeamData.bf * CountryLookup.GeneralInfo.Span)
            s.Hspace = Math.Round(s.Hspace, 3)
            ' Restores type 1 from the old flag, since these records carry no Type field.
            If tempBool = True Then
                s.BeamData.Type = 1
            End If
        End If
        If Version >= 17.0007 Then
            ' The colour is read with GetTextToCharNew up to a carriage return, so the record is
            ' expected to end there.
            s.MyColor = Color.FromArgb(UnitConversions.GetTextToCharNew(OStr, Dim1, ControlChars.Cr))
        End If

        StringToStrut = Dim1
    End Function
    ''' <summary>
    ''' Prints a strut property table on the page and returns the Y coordinate below it. Outputs(p,
    ''' 0) is the label of property p, Outputs(p, 1) its unit, and Outputs(p, k) for k ≥ 2 the value
    ''' for strut k − 2. When drawn, each property becomes a column of width RectLengths(p), and
    ''' each strut becomes a row under the header box.
    ''' </summary>
    Public Function PrintStrutData(ByRef s() As StrutSection, ByVal i As Integer, ByVal nextY As Integer, _
                                   ByRef E As System.Drawing.Printing.PrintPageEventArgs, _
                                   ByVal Title As String, ByRef US As ProjectInfoHelper.ProjectInfo2) As Integer
        Dim RectLengths() As Integer
        Dim Outputs(,) As String
        Dim j1 As Integer
        Dim nextX As Integer
        Dim newX As Single
        Dim newY As Single
        Dim newW As Single
        Dim newH As Single
        Dim j2 As Integer
        Dim i1 As Integer
        Dim tempstring As String
        ' The value 14 serves as the size of the first font, which is replaced before any text is
        ' drawn.
        Dim CalcsPerPage As Integer = 14
        Dim myFont As New Font(TextDecoder.Decode("", 63056), CalcsPerPage, System.Drawing.FontStyle.Bold)
        Dim myPen As New Pen(Drawing.Color.Black)
        Dim myBrush As New SolidBrush(Drawing.Color.Black)

        j2 = s.GetUpperBound(0)
        ' Columns 0 and 1 of the second dimension hold label and unit, so strut n lands at column
        ' n + 2. Properties are indexed up to 18 below, so the resource row bound has to reach
        ' that.
        ReDim Preserve Outputs(BinaryResources.GetInt(66) - 1, j2 + 2)
        ReDim RectLengths(BinaryResources.GetInt(66) - 1)
        Outputs(1, 0) = TextDecoder.Decode("", 63014)
        Outputs(2, 0) = TextDecoder.Decode("", 62820)
        Outputs(3, 0) = TextDecoder.Decode("", 62594)

        Outputs(4, 0) = TextDecoder.Decode("", 61653)

        Outputs(5, 0) = TextDecoder.Decode("", 63618)

        Outputs(6, 0) = TextDecoder.Decode("", 57912)

        Outputs(7, 0) = TextDecoder.Decode("", 60968)

        Outputs(8, 0) = TextDecoder.Decode("", 60859)

        Outputs(9, 0) = TextDecoder.Decode("", 60717)

        Outputs(10, 0) = TextDecoder.Decode("", 61249)

        Outputs(11, 0) = TextDecoder.Decode("", 61090)

        Outputs(12, 0) = TextDecoder.Decode("", 57590)

        Outputs(13, 0) = TextDecoder.Decode("", 62761)

        Outputs(14, 0) = TextDecoder.Decode("", 60229)

        Outputs(15, 0) = TextDecoder.Decode("", 63599)

        Outputs(16, 0) = TextDecoder.Decode("", 58898)

        Outputs(17, 0) = TextDecoder.Decode("", 58894)

        Outputs(18, 0) = TextDecoder.Decode("", 61265)


        ' Only unit systems 1 and 2 fill in the unit texts. Properties 1 and 2, name and section,
        ' have no unit.
        Select Case US.UnitSystem
            Case 1
                Outputs(1, 1) = ""
                Outputs(2, 1) = ""
                Outputs(3, 1) = TextDecoder.Decode("", 63452)
                Outputs(4, 1) = TextDecoder.Decode("", 60393)
                Outputs(5, 1) = TextDecoder.Decode("", 57988)

                Outputs(6, 1) = TextDecoder.Decode("", 57988)

                Outputs(7, 1) = TextDecoder.Decode("", 57988)

                Outputs(8, 1) = TextDecoder.Decode("", 57988)

                Outputs(9, 1) = TextDecoder.Decode("", 57988)

                Outputs(10, 1) = TextDecoder.Decode("", 63164)

                Outputs(11, 1) = TextDecoder.Decode("", 60926)
                Outputs(12, 1) = TextDecoder.Decode("", 57988)

                Outputs(13, 1) = TextDecoder.Decode("", 63164)

                Outputs(14, 1) = TextDecoder.Decode("", 60926)
                Outputs(15, 1) = TextDecoder.Decode("", 57988)

                Outputs(16, 1) = TextDecoder.Decode("", 57988)

                Outputs(17, 1) = TextDecoder.Decode("", 59956)

                Outputs(18, 1) = TextDecoder.Decode("", 62726)


            Case 2
                Outputs(1, 1) = ""
                Outputs(2, 1) = ""
                Outputs(3, 1) = TextDecoder.Decode("", 59484)
                Outputs(4, 1) = TextDecoder.Decode("", 59544)
                Outputs(5, 1) = TextDecoder.Decode("", 60522)
                Outputs(6, 1) = TextDecoder.Decode("", 60522)
                Outputs(7, 1) = TextDecoder.Decode("", 60522)
                Outputs(8, 1) = TextDecoder.Decode("", 60522)
                Outputs(9, 1) = TextDecoder.Decode("", 60522)
                Outputs(10, 1) = TextDecoder.Decode("", 57825)
                Outputs(11, 1) = TextDecoder.Decode("", 63384)
                Outputs(12, 1) = TextDecoder.Decode("", 60522)
                Outputs(13, 1) = TextDecoder.Decode("", 57825)
                Outputs(14, 1) = TextDecoder.Decode("", 63384)
                Outputs(15, 1) = TextDecoder.Decode("", 60522)
                Outputs(16, 1) = TextDecoder.Decode("", 60522)
                Outputs(17, 1) = TextDecoder.Decode("", 59486)
                Outputs(18, 1) = TextDecoder.Decode("", 60406)

        End Select

        For j1 = 2 To j2 + 2
            ' Type 0 and custom sections list flange and web dimensions. Type 1 lists tP in place
            ' of tw, and placeholder text for bf, tf, k and Cw. A custom type-1 section passes
            ' both tests and keeps the values of the second block, which runs last.
            If s(j1 - 2).BeamData.Type = 0 Or s(j1 - 2).BeamData.IsCustom = True Then
                Outputs(1, j1) = s(j1 - 2).name
                Outputs(2, j1) = s(j1 - 2).BeamData.Section
                Outputs(3, j1) = Math.Round(s(j1 - 2).BeamData.W, 1)
                Outputs(4, j1) = Math.Round(s(j1 - 2).BeamData.A, 2)

                Outputs(5, j1) = Math.Round(s(j1 - 2).BeamData.D, 1)

                Outputs(6, j1) = Math.Round(s(j1 - 2).BeamData.tw, 3)

                Outputs(7, j1) = Math.Round(s(j1 - 2).BeamData.bf, 3)

                Outputs(8, j1) = Math.Round(s(j1 - 2).BeamData.tf, 3)

                Outputs(9, j1) = Math.Round(s(j1 - 2).BeamData.k, 3)

                Outputs(10, j1) = Math.Round(s(j1 - 2).BeamData.Ixx, 0)

                Outputs(11, j1) = Math.Round(s(j1 - 2).BeamData.Sxx, 1)

                Outputs(12, j1) = Math.Round(s(j1 - 2).BeamData.rX, 2)

                Outputs(13, j1) = Math.Round(s(j1 - 2).BeamData.Iyy, 0)

                Outputs(14, j1) = Math.Round(s(j1 - 2).BeamData.Syy, 1)

                Outputs(15, j1) = Math.Round(s(j1 - 2).BeamData.rY, 2)

                Outputs(16, j1) = Math.Round(s(j1 - 2).BeamData.rT, 2)

                Outputs(17, j1) = Math.Round(s(j1 - 2).BeamData.Cw, 1)


                Outputs(18, j1) = Math.Round(s(j1 - 2).BeamData.Fy, 1)

            End If
            If s(j1 - 2).BeamData.Type = 1 Then
                Outputs(1, j1) = s(j1 - 2).name
                Outputs(2, j1) = s(j1 - 2).BeamData.Section
                Outputs(3, j1) = Math.Round(s(j1 - 2).BeamData.W, 1)
                Outputs(4, j1) = Math.Round(s(j1 - 2).BeamData.A, 2)

                Outputs(5, j1) = Math.Round(s(j1 - 2).BeamData.D, 1)

                Outputs(6, j1) = Math.Round(s(j1 - 2).BeamData.tP, 3)

                Outputs(7, j1) = TextDecoder.Decode("", 60411)

                Outputs(8, j1) = TextDecoder.Decode("", 60411)

                Outputs(9, j1) = TextDecoder.Decode("", 60411)

                Outputs(10, j1) = Math.Round(s(j1 - 2).BeamData.Ixx, 0)

                Outputs(11, j1) = Math.Round(s(j1 - 2).BeamData.Sxx, 1)

                Outputs(12, j1) = Math.Round(s(j1 - 2).BeamData.rX, 2)

                Outputs(13, j1) = Math.Round(s(j1 - 2).BeamData.Iyy, 0)

                Outputs(14, j1) = Math.Round(s(j1 - 2).BeamData.Syy, 1)

                Outputs(15, j1) = Math.Round(s(j1 - 2).BeamData.rY, 2)

                Outputs(16, j1) = Math.Round(s(j1 - 2).BeamData.rT, 2)

                Outputs(17, j1) = TextDecoder.Decode("", 60411)

                Outputs(18, j1) = Math.Round(s(j1 - 2).BeamData.Fy, 1)

            End If
        Next
        ' Columns 2 to 16 first get a common width, then selected columns are given other widths.
        ' Columns 17 and 18 are only set afterwards.
        RectLengths(1) = BinaryResources.GetInt(364)
        For j1 = 2 To 16
            RectLengths(j1) = BinaryResources.GetInt(37)
        Next
        RectLengths(2) = BinaryResources.GetInt(290)
        RectLengths(3) = BinaryResources.GetInt(76)
        RectLengths(5) = BinaryResources.GetInt(76)

        RectLengths(12) = BinaryResources.GetInt(76)

        RectLengths(14) = BinaryResources.GetInt(37)
        RectLengths(15) = BinaryResources.GetInt(76)
        RectLengths(17) = BinaryResources.GetInt(37)
        RectLengths(16) = BinaryResources.GetInt(76)
        RectLengths(18) = BinaryResources.GetInt(76)

        myFont = New Font(TextDecoder.Decode("", 63690), BinaryResources.GetFloat(8), FontStyle.Underline)
        tempstring = Title
        E.Graphics.DrawString(tempstring, myFont, myBrush, _
            i, nextY)
        nextY = nextY + BinaryResources.GetInt(71)

        newX = i
        nextX = i

        ' With column 0 at width 0, nextX becomes the left edge of each column: i plus the running
        ' sum of the earlier widths. Example: widths of 50 and 30 for columns 1 and 2 put column 1
        ' at i and column 2 at i + 50.
        RectLengths(0) = 0
        For j1 = 1 To 18
            newW = RectLengths(j1)
            newH = BinaryResources.GetFloat(16)

            nextX += RectLengths(j1 - 1)


            newX = nextX

            newY = nextY
            E.Graphics.DrawRectangle(myPen, newX, newY, newW, newH)
            myFont = New Font(TextDecoder.Decode("", 63690), BinaryResources.GetFloat(5), FontStyle.Italic)
            ' Centres text roughly by subtracting a per-character width from the column centre.
            ' Headers use a resource width per character; data rows use 3.
            i1 = (newX) + (newW) / BinaryResources.GetFloat(2) - Outputs(j1, 0).Length * BinaryResources.GetDouble(101)
            E.Graphics.DrawString(Outputs(j1, 0), myFont, myBrush, i1, _
               nextY + BinaryResources.GetInt(21))

            myFont = New Font(TextDecoder.Decode("", 63690), BinaryResources.GetFloat(5), FontStyle.Regular)
            i1 = (newX) + (newW) / BinaryResources.GetFloat(2) - Outputs(j1, 1).Length * BinaryResources.GetDouble(101)
            E.Graphics.DrawString(Outputs(j1, 1), myFont, myBrush, i1, _
               nextY + BinaryResources.GetInt(71))

            ' Data rows start directly below the header box of height newH.
            newY = newY + newH

            ' Each column draws j2 + 1 rows, one per strut, each with the same resource height.
            For j = 2 To j2 + 2

                E.Graphics.DrawRectangle(myPen, newX, newY, newW, BinaryResources.GetFloat(17))
                i1 = (newX) + (newW) / BinaryResources.GetFloat(2) - Outputs(j1, j).Length * 3
                E.Graphics.DrawString(Outputs(j1, j), myFont, myBrush, i1, _
                    newY + BinaryResources.GetFloat(3))
                newY = newY + BinaryResources.GetFloat(17)
            Next
        Next
        ' Every column has the same number of rows, so the bottom of the last column is the bottom
        ' of the table.
        nextY = newY
        Return nextY
    End Function

    ''' <summary>
    ''' Copies the strut's beam values field by field into B, which the steel optimisers work on.
    ''' B.DES is set to the section name, so both fields hold the same text.
    ''' </summary>
    Public Sub Pass_Strut_To_Beam(ByRef S As StrutSection, ByRef B As SteelBeamXml.SteelBeamSection)
        B.Section = S.BeamData.Section
        B.DES = S.BeamData.Section
        B.A = S.BeamData.A
        B.bf = S.BeamData.bf
        B.Cw = S.BeamData.Cw
        B.D = S.BeamData.D
        B.E = S.BeamData.E
        B.Fy = S.BeamData.Fy
        B.Type = S.BeamData.Type
        B.IsCustom = S.BeamData.IsCustom
        B.IsFlat = S.BeamData.IsFlat
        B.Ixx = S.BeamData.Ixx
        B.Iyy = S.BeamData.Iyy
        B.J = S.BeamData.J
        B.k = S.BeamData.k
        B.rT = S.BeamData.rT
        B.rX = S.BeamData.rX
        B.rY = S.BeamData.rY
        B.Section = S.BeamData.Section
        B.Sxx = S.BeamData.Sxx
        B.Syy = S.BeamData.Syy
        B.T = S.BeamData.T
        B.tf = S.BeamData.tf
        B.tP = S.BeamData.tP
        B.tw = S.BeamData.tw
        B.W = S.BeamData.W
        B.Zxx = S.BeamData.Zxx
        B.Zyy = S.BeamData.Zyy

    End Sub
    ''' <summary>
    ''' Copies optimised values back into the strut. Section is first taken from B.DES and then
    ''' overwritten by B.Section, so the final value is B.Section. Redesign_StrutSupport sets it to
    ''' DES again right after this call.
    ''' </summary>
    Public Sub Pass_Beam_To_Strut(ByRef B As SteelBeamXml.SteelBeamSection, ByRef S As StrutSection)
        S.BeamData.Section = B.DES
        S.BeamData.A = B.A
        S.BeamData.bf = B.bf
        S.BeamData.Cw = B.Cw
        S.BeamData.D = B.D
        S.BeamData.E = B.E
        S.BeamData.Fy = B.Fy
        S.BeamData.Type = B.Type
        S.BeamData.IsCustom = B.IsCustom
        S.BeamData.IsFlat = B.IsFlat
        S.BeamData.Ixx = B.Ixx
        S.BeamData.Iyy = B.Iyy
        S.BeamData.J = B.J
        S.BeamData.k = B.k
        S.BeamData.rT = B.rT
        S.BeamData.rX = B.rX
        S.BeamData.rY = B.rY
        S.BeamData.Section = B.Section
        S.BeamData.Sxx = B.Sxx
        S.BeamData.Syy = B.Syy
        S.BeamData.T = B.T
        S.BeamData.tf = B.tf
        S.BeamData.tP = B.tP
        S.BeamData.tw = B.tw
        S.BeamData.W = B.W
        S.BeamData.Zxx = B.Zxx
        S.BeamData.Zyy = B.Zyy

    End Sub
    ''' <summary>
    ''' Resizes Struts to three slots and sets up default type-1 sections in slots 0 and 1; slot 2
    ''' is not touched. Slots 0 and 1 must already hold StrutSection objects, because the loop
    ''' writes into them without creating them. The section properties come from PipeSxx, PipeA and
    ''' PipeI, each with its own project rounding setting.
    ''' </summary>
    Public Sub SetDefaultStruts(ByRef P As ProjectInfoHelper.ProjectInfo2, ByRef Struts() As StrutSection)
        Dim istrut As Integer
        ReDim Preserve Struts(2)
        For istrut = 0 To 1
            Struts(istrut).name = TextDecoder.Decode("", 59963) & istrut
            Struts(istrut).BeamData.Type = 1
            Struts(istrut).BeamData.IsCustom = False
            Struts(istrut).BeamData.IsComposite = False
            Struts(istrut).MyColor = Color.LightGray
            Struts(istrut).BeamData.Rotation = 0
            Struts(istrut).BeamData.E = CountryLookup.Steel(0).E
            Struts(istrut).BeamData.IsFlat = True
            ' D and tP for slot 1 each exceed those of slot 0 by one resource step.
            Struts(istrut).BeamData.D = BinaryResources.GetInt(76) + BinaryResources.GetInt(17) * istrut
            Struts(istrut).BeamData.tP = BinaryResources.GetDouble(17) + BinaryResources.GetDouble(1) * istrut
            Struts(istrut).BeamData.Sxx = PipeSxx(Struts(istrut).BeamData.D, Struts(istrut).BeamData.tP, _
                CountryLookup.Project3D.GeneralInfo.Decimals)
            ' The hollow section is symmetric, so the weak-axis values repeat the strong-axis
            ' ones.
            Struts(istrut).BeamData.Syy = Struts(istrut).BeamData.Sxx

            Struts(istrut).BeamData.A = PipeA(Struts(istrut).BeamData.D, Struts(istrut).BeamData.tP, _
                CountryLookup.Project3D.GeneralInfo.Precision)

            Struts(istrut).BeamData.Ixx = PipeI(Struts(istrut).BeamData.D, Struts(istrut).BeamData.tP, _
                CountryLookup.Project3D.GeneralInfo.Rounding)

            Struts(istrut).BeamData.Iyy = PipeI(Struts(istrut).BeamData.D, Struts(istrut).BeamData.tP, _
                CountryLookup.Project3D.GeneralInfo.Rounding)

            Struts(istrut).BeamData.bf = BinaryResources.GetDouble(9)
            Struts(istrut).BeamData.tf = BinaryResources.GetDouble(9)
            Struts(istrut).BeamData.tw = BinaryResources.GetDouble(9)
            Struts(istrut).BeamData.T = BinaryResources.GetDouble(9)
            Struts(istrut).BeamData.k = BinaryResources.GetDouble(9)


            Struts(istrut).BeamData.J = BinaryResources.GetDouble(9)
            ' rX is √(Ixx / A), computed from the already rounded Ixx and A.
            Struts(istrut).BeamData.rX = Math.Sqrt(Struts(istrut).BeamData.Ixx / Struts(istrut).BeamData.A)
            Struts(istrut).BeamData.rY = Struts(istrut).BeamData.rX

            Struts(istrut).BeamData.W = Struts(istrut).BeamData.A / P.Height * CountryLookup.Steel(istrut).g
            Struts(istrut).BeamData.Fy = CountryLookup.Steel(0).Ft(0)
            Struts(istrut).Fmax = 20.5 * Struts(istrut).BeamData.Fy * _
                Struts(istrut).BeamData.A * P.Width * P.Height
            Struts(istrut).Fall = 16.5 * Struts(istrut).Fmax
            ' The section text is a prefix followed by D, "x" and tP. Slots 0 and 1 therefore get
            ' different texts.
            Struts(istrut).BeamData.Section = TextDecoder.Decode("", 63537) & Struts(istrut).BeamData.D & "x" & Struts(istrut).BeamData.tP
            Struts(istrut).SteelMatIndex = 0
            Struts(istrut).ConcMatIndex = 0
        Next

    End Sub

    ''' <summary>
    ''' Builds a header of Version, ObjChar, the unit system and a separator, then lets
    ''' StrutToString append the strut. i(0) reads the function's own return value before it is
    ''' assigned. That value is Nothing, which String.Concat treats as empty.
    ''' </summary>
    Public Function StrutToDatabase(ByRef Struts As StrutSection, ByRef Version As Double, ByRef P As ProjectInfoHelper.ProjectInfo2, ByRef ObjChar As String) As String
        Dim i() As String
        ReDim i(4)
        i(0) = StrutToDatabase
        i(1) = Version
        i(2) = ObjChar
        i(3) = P.UnitSystem
        i(4) = TextDecoder.Decode("", 62257)
        StrutToDatabase = String.Concat(i)
        Call StrutToString(StrutToDatabase, Struts, ObjChar, Version)

    End Function
    ''' <summary>
    ''' Redesigns a group of struts that share the section type and Index of support s, then
    ''' rechecks the rest of the group. It collects the list positions of all type-1 and type-2
    ''' supports that match, picks one by stress, and redesigns it through Redesign_StrutSupport. On
    ''' success, it recomputes capacities and stress checks for the other members at each active
    ''' stage. With no match, the result stays False.
    ''' </summary>
    Public Function Redesign_StrutSupports(ByVal s As Integer, ByRef AllSupports As List(Of SoilReinforcement.Support), ByRef StrutDesign As List(Of StrutSection), _
                                                    ByRef ObjChar As String, ByRef SoilCodes As SteelCodes.SteelCode, ByVal IncludeSeismic As Boolean, ByVal UsersToRedesign As Boolean, _
                                                    ByRef HorSize As Double, ByRef StDesignGroups As Double, _
                                                    ByRef MinStFc As Double, ByRef MaxStFc As Double, ByRef MinStEc As Double, _
                                                    ByRef MaxStEc As Double, ByRef MaxG As Double, ByRef MinG As Double, _
                                                    ByVal P As ProjectInfoHelper.ProjectInfo2, ByRef Sh() As SummaryTableBuilder.DesignSection, ByRef Sht As Integer, _
                                                    ByRef Project As CountryLookup.ProjectModel, ByVal IsThisShoreIA As Boolean) As Boolean

        Dim LargestStressIteration As Integer
        Dim ActiveMembers() As Integer
        Dim LargestStress As Double = 0
        Dim sstry As Boolean
        Dim tC As Integer
        Dim si As Integer
        Dim tf As Double
        Dim tI As Integer
        Dim i As Integer

        Dim MyStruts As SteelBeamXml.BeamCheckData
        MyStruts = New SteelBeamXml.BeamCheckData
        Dim mySupport As BeamLoadFunctions.BeamLoad
        mySupport = New BeamLoadFunctions.BeamLoad

        Dim Fails As String = ""

        ' MaxIteration is the Index of s, which every group member must share.
        Dim MaxIteration As Integer = AllSupports(s).Index


        Dim ii As Integer
        ii = -1

        ' ActiveMembers grows by one slot per match, and ii ends as its upper bound: -1 for no
        ' match, 0 for one.
        For i = 0 To AllSupports.Count - 1
            If AllSupports(i).Type = 1 Or AllSupports(i).Type = 2 Then
                If AllSupports(i).StrutSectionType = AllSupports(s).StrutSectionType Then
                    If AllSupports(i).Index = MaxIteration Then
                        ii += 1
                        ReDim Preserve ActiveMembers(ii)
                        ActiveMembers(ii) = i
                    End If
                End If
            End If
        Next


        ' The stage count is taken from AllSupports(0), so every member's IsActive and StressCheck
        ' arrays must be at least that long. LargestStressIteration takes the list position of a
        ' member whose StressCheck at an active stage exceeds LargestStress. A later match in loop
        ' order replaces an earlier one.
        For tI = 0 To AllSupports(0).IsActive.GetUpperBound(0)
            For si = 0 To ii
                tC = ActiveMembers(si)
                If AllSupports(tC).IsActive(tI) = True Then
                    If AllSupports(tC).StressCheck(tI) > LargestStress Then
                        LargestStressIteration = tC
                    End If
                End If
            Next
        Next

        ' tf is passed as the factor argument to Redesign_StrutSupport and to the ultimate checks.
        tf = BinaryResources.GetDouble(9)
        ' A single match is redesigned through s itself, at list position s.
        If ii = 0 Then
            sstry = Redesign_StrutSupport(AllSupports(s), _
                                                       StrutDesign, _
            ObjChar, _
            SoilCodes, _
            IncludeSeismic, _
            UsersToRedesign, _
            HorSize, _
            StDesignGroups, _
            MinStFc, _
            MaxStFc, _
            MinStEc, _
            MaxStEc, _
            MaxG, _
            MinG, _
            P.UnitSystem, _
            Sh, _
            s, _
            Sht, _
            tf, _
            Project, IsThisShoreIA)
        End If

        ' With several matches, the chosen member is redesigned. If that succeeds, every other
        ' member active at a stage is rechecked against the new section.
        If ii > 0 Then
            sstry = Redesign_StrutSupport(AllSupports(LargestStressIteration), _
                                                           StrutDesign, _
                ObjChar, _
                SoilCodes, _
                IncludeSeismic, _
                UsersToRedesign, _
                HorSize, _
                StDesignGroups, _
                MinStFc, _
                MaxStFc, _
                MinStEc, _
                MaxStEc, _
                MaxG, _
                MinG, _
                P.UnitSystem, _
                Sh, _
                LargestStressIteration, _
                Sht, _
                tf, _
                Project, IsThisShoreIA)

            If sstry = True Then
                For tI = 0 To AllSupports(0).IsActive.GetUpperBound(0)
                    For si = 0 To ii
                        tC = ActiveMembers(si)
                        'Update the strut results
                        If AllSupports(tC).IsActive(tI) = True And (tC = LargestStressIteration) = False Then
                            ' Type-1 members are checked against their StrutDesign entry, and
                            ' type-2 members against Project.Corners.
                            Select Case AllSupports(tC).Type
                                Case 1
                                    MyStruts.IsSwayFrame = True
                                    Try
                                        Call SoilReinforcement.Check_Steel_Strut(tI, MyStruts, mySupport, AllSupports(tC), StrutDesign(AllSupports(tC).Index), _
                                            SteelCodes.CodeRecords(Sh(Sht).MySupportSteelCodeULT), True, True, Fails, P.UnitSystem, _
                                            tC, P, False, Sh(Sht), AllSupports(tC).MyXML(tI), AllSupports(tC).IncludeSecondaryPY, tf)

                                        ' Ultimate results are stored first. If the allowable code
                                        ' differs, a second check overwrites MyStruts, so Pall
                                        ' reflects the allowable code; otherwise Pall repeats the
                                        ' ultimate capacity.
                                        AllSupports(tC).ResultsExist(tI) = True
                                        AllSupports(tC).Pult(tI) = MyStruts.Pa
                                        AllSupports(tC).PultSTR(tI) = MyStruts.Pa
                                        If Sh(Sht).MySupportSteelCodeULT <> Sh(Sht).MySupportSteelCodeALL Then
                                            Call SoilReinforcement.Check_Steel_Strut(tI, MyStruts, mySupport, AllSupports(tC), StrutDesign(AllSupports(tC).Index), _
                                                SteelCodes.CodeRecords(Sh(Sht).MySupportSteelCodeALL), True, True, Fails, P.UnitSystem, _
                                                tC, P, True, Sh(Sht), AllSupports(tC).MyXML(tI), AllSupports(tC).IncludeSecondaryPY, BinaryResources.GetDouble(9))
                                            AllSupports(tC).ResultsExist(tI) = True
                                        End If
                                        AllSupports(tC).Pall(tI) = MyStruts.Pa
                                        AllSupports(tC).PallSTR(tI) = MyStruts.Pa
                                        ' The stored stress check comes from the last check run,
                                        ' rounded to 3 decimals.
                                        AllSupports(tC).StressCheck(tI) = Math.Round(MyStruts.StressCheck, 3)
                                    Catch ex As Exception
                                    End Try
                                Case 2
                                    MyStruts.IsSwayFrame = True
                                    ' For corner members, the support's Angle is passed as
                                    ' AppliedLoad before the check.
                                    MyStruts.AppliedLoad = AllSupports(tC).Angle
                                    Try
                                        Call SoilReinforcement.Check_Steel_Strut(tI, MyStruts, mySupport, AllSupports(tC), Project.Corners(AllSupports(tC).Index), _
                                            SteelCodes.CodeRecords(Sh(Sht).MySupportSteelCodeULT), True, True, Fails, P.UnitSystem, _
                                            tC, P, False, Sh(Sht), AllSupports(tC).MyXML(tI), False, tf)

                                        AllSupports(tC).ResultsExist(tI) = True
                                        AllSupports(tC).Pult(tI) = MyStruts.Pa
                                        AllSupports(tC).PultSTR(tI) = MyStruts.Pa
                                        If Sh(Sht).MySupportSteelCodeULT <> Sh(Sht).MySupportSteelCodeALL Then
                                            Call SoilReinforcement.Check_Steel_Strut(tI, MyStruts, mySupport, AllSupports(tC), Project.Corners(AllSupports(tC).Index), _
                                                SteelCodes.CodeRecords(Sh(Sht).MySupportSteelCodeALL), True, True, Fails, P.UnitSystem, _
                                                tC, P, True, Sh(Sht), AllSupports(tC).MyXML(tI), False, BinaryResources.GetDouble(9))
                                            AllSupports(tC).ResultsExist(tI) = True
                                        End If
                                        AllSupports(tC).Pall(tI) = MyStruts.Pa
                                        AllSupports(tC).PallSTR(tI) = MyStruts.Pa
                                        AllSupports(tC).StressCheck(tI) = Math.Round(MyStruts.StressCheck, 3)
                                    Catch ex As Exception
                                    End Try
                            End Select
                        End If
                    Next
                Next

            End If
        End If
        Return sstry
    End Function
    ''' <summary>
    ''' Redesigns one strut in three phases. It finds the governing stage of the matching support
    ''' across all calculated design sections, builds the check data for that stage, and runs the
    ''' steel beam, steel pipe or timber optimiser. If the result is accepted, it rechecks every
    ''' matching support in every section. It also returns True when no stressed match is found,
    ''' because redesign starts True and the later phases are skipped.
    ''' </summary>
    Public Function Redesign_StrutSupport(ByRef s As SoilReinforcement.Support, ByRef NewStrutSections As List(Of StrutSection), ByRef ObjChar As String, ByRef SoilCodes As SteelCodes.SteelCode, ByVal isSeis As Boolean, ByVal UsersToRedesign As Boolean, _
                                   ByRef HorSize As Double, ByRef StDesignGroups As Double, _
                                   ByRef MinStFc As Double, ByRef MaxStFc As Double, ByRef MinStEc As Double, _
                                   ByRef MaxStEc As Double, ByRef MaxG As Double, ByRef MinG As Double, ByRef US As Integer, ByRef Sh() As SummaryTableBuilder.DesignSection, ByRef sFromIA As Integer, ByRef Sht As Integer, ByRef nFS As Double, ByRef Project As CountryLookup.ProjectModel, _
                                   ByVal IsThisShoreIA As Boolean)
        Dim Pult As Double
        Dim Pall As Double
        Dim MyStruts As SteelBeamXml.BeamCheckData
        MyStruts = New SteelBeamXml.BeamCheckData
        Dim mySupport As BeamLoadFunctions.BeamLoad
        mySupport = New BeamLoadFunctions.BeamLoad
        Dim redesign As Boolean = True
        Dim CheckFails As String

        Dim myIndex As Integer = s.Index
        Dim i1 As Integer
        Dim i2 As Integer
        Dim i3 As Integer
        Dim i4 As Integer
        Dim stressoil As Double = 0
        Dim stressnail As Double = 0
        Dim soilindex As Integer = -1
        Dim nailIndex As Integer = -1
        Dim ifromia As Integer = -1
        ' FSA is the factor applied to the axial force before optimisation. It takes the FS_ULT
        ' value of the governing stage.
        Dim FSA As Double = BinaryResources.GetDouble(9)

        Try
            ' Sections that are not calculated are skipped. An exception inside one section skips
            ' only the rest of that section.
            For i1 = 0 To Sh.GetUpperBound(0)
                If Sh(i1).IsCalculated = True Then
                    Try
                        i3 = Sh(i1).GetNumberOfStages()
                        For i2 = 0 To Sh(i1).Supports2.Count - 1
                            If Sh(i1).Supports2(i2).Index = s.Index And Sh(i1).Supports2(i2).Type = s.Type Then
                                ' Stages run from 0 through GetNumberOfStages inclusive, filtered
                                ' by s.IsActive.
                                For i4 = 0 To i3
                                    If s.IsActive(i4) = True Then
                                        ' stressoil keeps the largest axial force seen. soilindex,
                                        ' ifromia and nailIndex keep the position of the largest
                                        ' stress check, so the two maxima can come from different
                                        ' stages.
                                        stressoil = Math.Max(stressoil, Sh(i1).Supports2(i2).AxialForces(i4))
                                        If Sh(i1).Supports2(i2).StressCheck(i4) > stressnail Then
                                            soilindex = i2
                                            ifromia = i1
                                            nailIndex = i4
                                            stressnail = Sh(i1).Supports2(i2).StressCheck(i4)
                                            FSA = Sh(i1).Supports2(i2).FS_ULT(i4)

                                        End If
                                    End If
                                Next
                            End If
                        Next
                    Catch ex As Exception
                    End Try



                End If
            Next
        Catch ex As Exception
        End Try

        If soilindex >= 0 Then
            ' Service codes replace the stage factor with a resource constant.
            If SoilCodes.IsService Then
                FSA = BinaryResources.GetDouble(9)
            End If
            Try
                Dim MyBeam As New FormulaFormatting.FractionBuilder
                mySupport.AxialForce = Sh(ifromia).Supports2(soilindex).AxialForces(nailIndex)
                MyStruts.AppliedLoad = 0
                MyStruts.PhiFactor = 0
                MyStruts.Eccentricity = BinaryResources.GetDouble(9)
                MyStruts.FlexuralCapacity = BinaryResources.GetDouble(9)
                MyStruts.ShearCapacity = BinaryResources.GetDouble(9)
                MyStruts.Kx = BinaryResources.GetDouble(9)
                MyStruts.Ky = BinaryResources.GetDouble(9)
                ' All lengths start at the support's free length. They are overridden only when
                ' custom unbraced lengths are requested.
                MyStruts.Lb = s.Lfree
                MyStruts.Lx = s.Lfree
                MyStruts.Ly = s.Lfree
                MyStruts.Ltotal = s.Lfree
                MyStruts.IsLocalBuckling = Sh(ifromia).IsSeismic(nailIndex)
                MyStruts.IsSwayFrame = True
                Select Case s.StrutSectionType
                    Case 0
                        MyStruts.IsBraced = True
                        MyStruts.PhiFactor = NewStrutSections(s.Index).BeamData.Rotation
                        If s.UseCustomUnbraced = True Then
                            ' At a rotation of 90, the vertical and horizontal lengths swap axes.
                            ' A rotation of 0 and any other rotation use the same assignment.
                            If NewStrutSections(s.Index).BeamData.Rotation = 0 Then
                                MyStruts.Lx = s.LuV
                                MyStruts.Ly = s.LuH
                                MyStruts.Lb = Math.Min(s.LuV, s.LuH)
                            ElseIf NewStrutSections(s.Index).BeamData.Rotation = 90 Then
                                MyStruts.Lx = s.LuH
                                MyStruts.Ly = s.LuV
                                MyStruts.Lb = Math.Min(s.LuV, s.LuH)
                            Else
                                MyStruts.Lx = s.LuV
                                MyStruts.Ly = s.LuH
                                MyStruts.Lb = Math.Min(s.LuV, s.LuH)
                            End If
                        End If
                    Case 2
                        If s.UseCustomUnbraced = True Then
                            MyStruts.Lx = s.LuV
                            MyStruts.Ly = s.LuH
                            MyStruts.Lb = Math.Min(s.LuV, s.LuH)
                        End If
                End Select

                ' When IncludeSecondaryPY is set, a moment is added: the absolute value of a
                ' centre-settlement factor times Span times the axial force. Pall and Pult serve
                ' only as temporaries here.
                If Sh(ifromia).Supports2(soilindex).IncludeSecondaryPY = True Then
                    Select Case Sh(ifromia).Supports2(soilindex).StrutSectionType
                        Case 0
                            Pall = SoilReinforcement.StrutCenterSettlement(MyStruts.Lx, NewStrutSections(s.Index), MyBeam, Project.GeneralInfo)
                        Case 2
                            Pall = SoilReinforcement.StrutCenterSettlementTimber(MyStruts.Lx, _
                                        Project.Stiffeners(s.Index), MyBeam, Project.GeneralInfo, Project.StructuralMaterials)
                    End Select
                    Pult = Math.Abs(Pall * Project.GeneralInfo.Span * mySupport.AxialForce)
                    mySupport.MomentX = Pult
                End If


                Dim mySoils As New FormulaFormatting.FractionBuilder
                Dim fSoil As Double = BinaryResources.GetDouble(9)
                MyStruts.Overstress = fSoil
                ' When the stage uses a soil code, its first case supplies fSoil and the
                ' overstress of MyStruts; otherwise both keep the resource default.
                If Sh(ifromia).Walls(0).Stages(nailIndex).SoilCode_Use Or Sh(ifromia).Walls(0).Stages(nailIndex).UseMultipleCodes Then
                    Dim mySoils2 As New SoilCodeDefaults.SoilCodeSet
                    SoilCodeDefaults.Reset_SoilCode(mySoils2)

                    Sh(ifromia).Return_TempUserCode(nailIndex, Sh(ifromia).Walls(0).Stages(nailIndex).SoilCode_Index, mySoils2)
                    fSoil = mySoils2.Cases(0).F_LV
                    Sh(ifromia).SetBeamCheckOverstress(mySoils2.Cases(0), MyStruts)
                End If


                ' The accidental load is added once the moment and overstress are in place, and
                ' before the optimisers receive mySupport and MyStruts.
                Call SoilReinforcement.Add_AccidentalLoadFromSupport(mySupport, MyStruts, _
                        Sh(ifromia).Supports2(soilindex), nailIndex, mySoils, fSoil, Project.GeneralInfo)


                ' Fails is a label built from a prefix, the elevation to 3 decimals and the panel,
                ' and it is passed to the optimiser.
                Dim Fails As String = TextDecoder.Decode("", 62101) & Math.Round(s.Elevation, 3) & Project.GeneralInfo.Panel
                Dim PileIndex As Integer = -1
                Select Case s.StrutSectionType
                    Case 0
                        Dim MyStruts2 As New SteelBeamXml.SteelBeamSection

                        ' The section is copied into a separate beam object for the optimiser.
                        ' Only an accepted result is copied back into NewStrutSections.
                        Call Pass_Strut_To_Beam(NewStrutSections(myIndex), MyStruts2)
                        Dim JX As Integer = NewStrutSections(myIndex).SteelMatIndex
                        ' Steel optimisation runs only when some stage had a non-zero axial force,
                        ' and the force is first scaled by FSA. Type 0 goes through the beam
                        ' optimiser; type 1 goes through the pipe optimiser with the Min and Max
                        ' limit arguments.
                        If MyStruts2.Type = 0 And Math.Abs(stressoil) > 0 Then
                            mySupport.AxialForce *= FSA
                            redesign = SteelBeamXml.Optimize_Steel_Beam(MyStruts2, mySupport, MyStruts, ObjChar, SoilCodes, _
                                isSeis, UsersToRedesign, HorSize, StDesignGroups, US, Sh(Sht).ProjectInfo, Sh(Sht).SizeStandard, JX, BinaryResources.GetDouble(9), 0, Fails, Project.Steel, Nothing, Project.DesignSections(0).AnalysisSettings.STR_KLR_MAX, IsThisShoreIA)

                            If redesign = True Then
                                Call Pass_Beam_To_Strut(MyStruts2, NewStrutSections(myIndex))
                                ' After acceptance, the strut's name and section both take the
                                ' optimiser's DES.
                                NewStrutSections(myIndex).name = MyStruts2.DES
                                NewStrutSections(myIndex).BeamData.Section = MyStruts2.DES
                            End If
                        End If
                        If MyStruts2.Type = 1 And Math.Abs(stressoil) > 0 Then
                            mySupport.AxialForce *= FSA
                            redesign = SteelBeamXml.Optimize_Steel_Pipe(MyStruts2, mySupport, MyStruts, ObjChar, SoilCodes, _
                                isSeis, UsersToRedesign, MaxStFc, MinStFc, _
                                MinStEc, MaxStEc, MaxG, MinG, US, Sh(Sht).ProjectInfo, JX, BinaryResources.GetDouble(9), 0, Fails, Project.Steel, Project.DesignSections(0).AnalysisSettings.STR_KLR_MAX, IsThisShoreIA)
                            If redesign = True Then

                                Call Pass_Beam_To_Strut(MyStruts2, NewStrutSections(myIndex))
                                NewStrutSections(myIndex).name = MyStruts2.DES
                                NewStrutSections(myIndex).BeamData.Section = MyStruts2.DES
                            End If
                        End If
                    Case 2
                        Dim MyStruts2 As New TimberDesignModule.DesignCalculator
                        ' The timber optimiser returns an index into Project.Stiffeners. When that
                        ' index is non-negative, redesign is set to False.
                        PileIndex = MyStruts2.Optimize(Project.Stiffeners, Project.Stiffeners(s.Index), mySupport, MyStruts, Project.GeneralInfo, _
                            TimberDesignModule.TimberDesignCodes(Sh(Sht).ConcCodeUlt), fSoil, TextDecoder.Decode("", 58623), True, True, True, Project.StructuralMaterials)

                        If PileIndex >= 0 Then
                            redesign = False
                        End If

                End Select

                ' Rechecks every support with the same Type and Index in every calculated section,
                ' using the updated NewStrutSections entries.
                If redesign = True Then
                    For i1 = 0 To Sh.GetUpperBound(0)
                        i3 = Sh(i1).GetNumberOfStages()
                        If Sh(i1).IsCalculated = True Then
                            Try
                                For i2 = 0 To Sh(i1).Supports2.Count - 1
                                    If Sh(i1).Supports2(i2).Type = s.Type And Sh(i1).Supports2(i2).Index = s.Index Then

                                        Select Case Sh(i1).Supports2(i2).StrutSectionType
                                            Case 0
                                                For i4 = 0 To i3
                                                    Try
                                                        If s.IsActive(i4) = True Then
                                                            Call SoilReinforcement.Check_Steel_Strut(i4, MyStruts, mySupport, Sh(i1).Supports2(i2), _
                                                        NewStrutSections(Sh(i1).Supports2(i2).Index), SteelCodes.CodeRecords(Sh(i1).MySupportSteelCodeULT), True, True, CheckFails, US, _
                                                        i2, Sh(i1).ProjectInfo, False, Sh(i1), Sh(i1).Supports2(i2).MyXML(i4), Sh(i1).Supports2(i2).IncludeSecondaryPY, fSoil)


                                                            ' ResultsExist, Pult and PultSTR are written to s,
                                                            ' while Pall, PallSTR and the stress check go to the
                                                            ' section's own support entry.
                                                            s.ResultsExist(i4) = True
                                                            s.Pult(i4) = MyStruts.Pa
                                                            s.PultSTR(i4) = MyStruts.Pa
                                                            ' The allowable check runs only when the ultimate
                                                            ' and allowable codes of Sh(Sht) differ; otherwise
                                                            ' Pall repeats the ultimate capacity.
                                                            If Sh(Sht).MySupportSteelCodeULT <> Sh(Sht).MySupportSteelCodeALL Then
                                                                Call SoilReinforcement.Check_Steel_Strut(i4, MyStruts, mySupport, s, _
            NewStrutSections(s.Index), SteelCodes.CodeRecords(Sh(i1).MySupportSteelCodeALL), True, True, CheckFails, US, _
            i2, Sh(i1).ProjectInfo, True, Sh(i1), Sh(i1).Supports2(i2).MyXML(i4), Sh(i1).Supports2(i2).IncludeSecondaryPY, BinaryResources.GetDouble(9))
                                                                s.ResultsExist(i4) = True

                                                            End If
                                                            Sh(i1).Supports2(i2).Pall(i4) = MyStruts.Pa
                                                            Sh(i1).Supports2(i2).PallSTR(i4) = MyStruts.Pa
                                                            Sh(i1).Supports2(i2).StressCheck(i4) = Math.Round(MyStruts.StressCheck, 3)
                                                        End If
                                                    Catch ex As Exception

                                                    End Try
                                                Next

                                            Case 2
                                                ' Timber supports take the index returned by the
                                                ' timber optimiser.
                                                Sh(i1).Supports2(i2).Index = PileIndex
                                        End Select



                                    End If

                                Next

                            Catch ex As Exception
                            End Try

                        End If

                    Next
                End If

            Catch ex As Exception
            End Try
        End If

        Return redesign
    End Function

    ''' <summary>
    ''' Holds one strut definition: the section in BeamData, plus bracing, colour, force limits,
    ''' concrete fill and material indexes. Instances are stored and restored by WriteStrutToXML and
    ''' ReadStrutXML, and by StrutToString and StringToStrut.
    ''' </summary>
    Public Class StrutSection
        Public name As String
        ''' <summary>
        ''' Values of a support's StrutSectionType: 0 takes the support's own section (Corners),
        ''' as the strength check reads it; another value the main strut section of its hanger.
        ''' </summary>
        Public Const SPECIFIED As Integer = 0
        Public Const GENERAL As Integer = 1
        Public IsDoubleMember As Boolean
        Public UnbracedLength As Double
        Public Hspace As Double
        Public FlangeIsBraced As Boolean
        ''' <summary>
        ''' Each instance creates its own BeamData, so readers such as ReadStrutXML can fill it
        ''' without creating it first.
        ''' </summary>
        Public BeamData As New SteelBeamXml.SteelBeamSection
        ''' <summary>
        ''' Stored as an ARGB integer in both XML and text. Text data older than 17.0007 sets it to
        ''' LightGray.
        ''' </summary>
        Public MyColor As Color
        Public Fmax As Double
        Public Fall As Double
        Public FillWithConcrete As Boolean
        Public FcConc As Double
        Public Econc As Double
        Public SteelMatIndex As Integer
        Public ConcMatIndex As Integer

        ''' <summary>
        ''' Text data older than 14.0003 sets this flag to True.
        ''' </summary>
        Public ModelAsElastic As Boolean
        ''' <summary>
        ''' Returns a new list holding a Clone of each element, in order. An empty list gives an
        ''' empty list.
        ''' </summary>
        Public Shared Function CloneList(ByRef l As List(Of StrutSection)) As List(Of StrutSection)
            Dim Clone As New List(Of StrutSection)
            For Each c As StrutSection In l
                Clone.Add(CType(c.Clone, StrutSection))
            Next
            Return Clone
        End Function
        ''' <summary>
        ''' Resizes CC to the upper bound of C and fills it with clones. C must not be Nothing,
        ''' because GetUpperBound is called on it.
        ''' </summary>
        Public Shared Sub StrutArrayCopy(ByRef C() As StrutSection, ByRef CC() As StrutSection)
            Dim z As Integer
            z = C.GetUpperBound(0)
            ReDim CC(z)
            For i As Integer = 0 To z
                CC(i) = C(i).Clone
            Next
        End Sub
        ''' <summary>
        ''' Replaces the caller's CC reference with a newly built list rather than filling the
        ''' existing one.
        ''' </summary>
        Public Shared Sub StrutArrayCopy(ByRef C As List(Of StrutSection), ByRef CC As List(Of StrutSection))
            CC = StrutSection.CloneList(C)
        End Sub
        ''' <summary>
        ''' Builds a new StrutSection from the listed fields. MyColor is a Color structure, so it is
        ''' copied by value.
        ''' </summary>
        Public Function Clone() As StrutSection
            Clone = New StrutSection With {.name = name, .UnbracedLength = UnbracedLength, .Hspace = Hspace, .FlangeIsBraced = FlangeIsBraced}
            Clone.BeamData = BeamData
            Clone.MyColor = MyColor
            Clone.Fmax = Fmax
            Clone.Fall = Fall
            Clone.FillWithConcrete = FillWithConcrete
            Clone.FcConc = FcConc
            Clone.Econc = Econc
            Clone.SteelMatIndex = SteelMatIndex
            Clone.ConcMatIndex = ConcMatIndex

            Clone.ModelAsElastic = ModelAsElastic
        End Function
    End Class
End Module
