' Defines the lagging members of a retaining wall and how they are stored and sized. TimberLagging
' holds a board's thickness, material index and derived section modulus, moment and shear
' capacities, and SetProperties fills the derived values from project geometry and material
' stresses. OptimizeThickness finds the least board thickness that carries the largest lagging
' moment in the wall solver's results, can ask the user before applying it, and then updates
' Thickness, Sxx and Name. ConcreteLagging wraps a concrete section plus a depth, and
' LaggingSettings holds mode, bending type and pressure factors. Every class writes and reads its
' fields as XML and as delimited text, and can rescale them between unit systems.
Partial Module LaggingDesign
Partial Public Class TimberLagging
#Region "Variables"
Public Name As String
Public Thickness As Double
Public Kind As Integer
Public Moment As Double
Public Shear As Double
Public Sxx As Double

#End Region
''' <summary>
''' Runs the constructor with placeholder arguments, then the initializer overwrites all six fields,
''' so the clone matches the source field for field.
''' </summary>
Public Function Clone() As TimberLagging
Return New TimberLagging("", 3, 0) With {.Name = Name, .Thickness = Thickness,
                                          .Kind = Me.Kind,
                                          .Moment = Me.Moment,
                                          .Shear = Me.Shear,
                                          .Sxx = Sxx
                                          }
End Function


#Region "Initializer"
    Public Sub New(ByVal a As String, ByVal b As Double, ByVal c As Integer)
        Name = a
        Me.Thickness = b
        Me.Kind = c
        Me.Moment = 0
        Me.Shear = 0
    End Sub
#End Region

    ''' <summary>
    ''' Writes the upper bound, not the item count, as element N, with -1 for a null array. Each
    ''' item is written as an "i" element whose ST attribute is its index. The Count attribute is
    ''' always "-1", so readers size the array from N.
    ''' </summary>
    Public Shared Sub WriteXMLarray(ByRef a As System.Xml.XmlWriter, ByRef b() As TimberLagging, ByRef c As String)
        a.WriteStartElement(c)
        a.WriteAttributeString("Count", "-1")
        Dim upper As Integer = -1
        If Not b Is Nothing Then upper = b.GetUpperBound(0)
        a.WriteElementString("N", upper)
        If upper >= 0 Then
            For ii As Integer = 0 To upper
                b(ii).WriteToXML(a, "i", ii)
            Next
        End If
        a.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Element tags map to fields as NM=Name, T=Thickness, b=Kind, Sy=Moment, Sv=Shear and J=Sxx.
    ''' ReadXML uses the same tags to restore the fields.
    ''' </summary>
    Public Sub WriteToXML(ByRef wn As System.Xml.XmlWriter, ByRef GENNAME As String, ByRef ID As String)
        wn.WriteStartElement(GENNAME)
        wn.WriteAttributeString("ST", ID)

        wn.WriteElementString("NM", Name)
        wn.WriteElementString("T", CStr(Thickness))
        wn.WriteElementString("b", CStr(Me.Kind))
        wn.WriteElementString("Sy", CStr(Me.Moment))
        wn.WriteElementString("Sv", CStr(Me.Shear))
        wn.WriteElementString("J", CStr(Me.Sxx))
        wn.WriteEndElement()
    End Sub

    ''' <summary>
    ''' The array is rebuilt from scratch. N must come before any "i" element, because N allocates
    ''' slots 0..N. The items then fill slots in document order, and their ST index is not read. A
    ''' negative N leaves the array Nothing.
    ''' </summary>
    Public Shared Sub ReadXMLarray(ByRef a As System.Xml.XmlNodeList, ByRef b() As TimberLagging)
        b = Nothing
        Dim upper As Integer = -1
        For Each wnl As System.Xml.XmlNode In a
            Select Case wnl.LocalName
                Case "N"
                    Dim count As Integer = CInt(wnl.InnerText)
                    If count < 0 Then Continue For
                    ReDim b(count)
                Case "i"
                    upper += 1
                    b(upper) = New TimberLagging("", 0, 0)
                    b(upper).ReadXML(wnl.ChildNodes)

            End Select
        Next
    End Sub

    ''' <summary>
    ''' Tags that are not recognised are ignored. A field whose tag is absent keeps its current
    ''' value, which is the constructor default when ReadXMLarray calls this.
    ''' </summary>
    Public Sub ReadXML(ByRef a As System.Xml.XmlNodeList)
        For Each wnl As System.Xml.XmlNode In a
            Select Case wnl.LocalName
                Case "NM"
                    Name = wnl.InnerText
                Case "T"
                    Thickness = CDbl(wnl.InnerText)
                Case "b"
                    Kind = CInt(wnl.InnerText)
                Case "Sy"
                    Moment = CDbl(wnl.InnerText)
                Case "Sv"
                    Shear = CDbl(wnl.InnerText)
                Case "J"
                    Sxx = CDbl(wnl.InnerText)
            End Select
        Next
    End Sub

#Region "FUNCTIONS"
    ''' <summary>
    ''' The section modulus grows with the square of the thickness. Doubling Thickness from 2 to 4
    ''' multiplies Sxx by 4, with the resource constant and U.Scale as fixed factors.
    ''' </summary>
    Public Function CalcSxx(ByRef U As ProjectInfoHelper.ProjectInfo2) As Double
        Return BinaryResources.GetDouble(710) * U.Scale * Thickness ^ 2
    End Function
    ''' <summary>
    ''' Reads Sxx from the lagging passed in, so that lagging's Sxx must already be current.
    ''' SetProperties ensures this by computing Sxx first.
    ''' </summary>
    Public Function MomentCapacity(ByRef U As TimberLagging, ByRef Ft As Double, ByRef V As ProjectInfoHelper.ProjectInfo2) As Double
        Return U.Sxx * Ft * V.Height * V.Span * V.Width
    End Function
    ''' <summary>
    ''' Unlike moment capacity, shear capacity is linear in thickness.
    ''' </summary>
    Public Function ShearCap(ByRef U As TimberLagging, ByRef Fv As Double, ByRef V As ProjectInfoHelper.ProjectInfo2) As Double
        Return V.Scale * U.Thickness * Fv * V.Ratio
    End Function
    ''' <summary>
    ''' The order matters. MomentCapacity reads Me.Sxx, so computing Sxx after it would use a stale
    ''' modulus. V.Stresses(0) is taken as the bending stress.
    ''' </summary>
    Public Sub SetProperties(ByRef U As ProjectInfoHelper.ProjectInfo2, ByRef V As MaterialRoutines.Material)
        Me.Sxx = CalcSxx(U)
        Me.Moment = MomentCapacity(Me, V.Stresses(0), U)
        Me.Shear = ShearCap(Me, V.ShearStrength, U)
    End Sub
    ''' <summary>
    ''' Sxx is left unconverted. Thickness is rounded to U.j digits, and both capacities to U.rF
    ''' digits, only when DoRound is set.
    ''' </summary>
    Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByVal DoRound As Boolean)
        Thickness *= U.Dx
        Me.Moment *= U.Moment / U.L
        Me.Shear *= U.PoissonRatio / U.L
        If DoRound Then
            Thickness = Math.Round(Thickness, U.j)
            Me.Moment = Math.Round(Me.Moment, U.rF)
            Me.Shear = Math.Round(Me.Shear, U.rF)
        End If
    End Sub
    ''' <summary>
    ''' Produces "Name, a, Thickness, a, Kind, &lt;", the layout that FromString parses.
    ''' </summary>
    Public Function ToString(ByVal a As String) As String
        ToString = Name & a & Thickness & a & Me.Kind & "<"
    End Function
    ''' <summary>
    ''' Parses the ToString layout starting at index a, advancing a past each field and its
    ''' delimiter d. After Kind it skips 2 characters, the "&lt;" plus one more. For example, with
    ''' d="," and "Pine,3,1&lt;" from a=0: Name="Pine", a=5; Thickness=3, a=7; Kind=1, a=10. A
    ''' missing delimiter makes IndexOf return -1, and Substring then throws.
    ''' </summary>
    Public Sub FromString(ByRef a As Integer, ByRef b As String, ByVal c As Double, ByVal d As String)
        Dim len As Integer
        Dim ongitudPart As String
        len = b.IndexOf(d, a)
        ongitudPart = b.Substring(a, len - a)
        Name = ongitudPart
        a += ongitudPart.Length + 1
        len = b.IndexOf(d, a)
        ongitudPart = b.Substring(a, len - a)
        Thickness = CDbl(ongitudPart)
        a += ongitudPart.Length + 1
        len = b.IndexOf("<", a)
        ongitudPart = b.Substring(a, len - a)
        Me.Kind = CInt(ongitudPart)
        a += ongitudPart.Length + 2
    End Sub
    ''' <summary>
    ''' Same parsing as the overload above, but it fills e instead of Me and ends the Kind field at
    ''' "&gt;" rather than "&lt;".
    ''' </summary>
    Public Sub FromString(ByRef a As Integer, ByRef b As String, ByVal c As Double, ByVal d As String, ByRef e As TimberLagging)
        Dim len As Integer
        Dim ongitudPart As String
        len = b.IndexOf(d, a)
        ongitudPart = b.Substring(a, len - a)
        e.Name = ongitudPart
        a += ongitudPart.Length + 1
        len = b.IndexOf(d, a)
        ongitudPart = b.Substring(a, len - a)
        e.Thickness = CDbl(ongitudPart)
        a += ongitudPart.Length + 1
        len = b.IndexOf(">", a)
        ongitudPart = b.Substring(a, len - a)
        e.Kind = CInt(ongitudPart)
        a += ongitudPart.Length + 2
    End Sub

    ' Least timber thickness whose moment capacity (as Lagging_Design takes it) carries the largest
    ' lagging design moment of the stages (RES.cr); YESNO is False where no moment was found.
    Public Function OptimizeLaggingThickness(ByRef U As ProjectInfoHelper.ProjectInfo2, ByRef YESNO As Boolean, ByRef V As WallAnalysis.WallSolver, ByRef Cs() As MaterialRoutines.Material) As Double
        YESNO = False
        Dim Mreq As Double = GeometryHelpers.Array_FindMax(V.RES.cr)
        ' Capacity equals CalcSxx times the stress times the geometry terms from MomentCapacity,
        ' so it scales with Thickness squared. This value is the capacity at unit thickness, times
        ' a further resource factor. The material is picked by using Kind as an index into Cs.
        Dim McapPerT2 As Double = BinaryResources.GetDouble(710) * U.Scale * Cs(Kind).Stresses(0) * U.Height * U.Span * U.Width * BinaryResources.GetDouble(251)
        ' When there is no positive demand or capacity, the current thickness is returned
        ' unchanged and YESNO stays False.
        If Mreq <= 0 OrElse McapPerT2 <= 0 Then Return Thickness
        YESNO = True
        ' Solves Mreq = McapPerT2 * T^2 for T. For example, Mreq=8 and McapPerT2=2 give T=2.
        Return Math.Sqrt(Mreq / McapPerT2)
    End Function
    Public Function OptimizeLaggingThickness(ByRef Me_Wall As WallDesign.Wall, ByRef U As ProjectInfoHelper.ProjectInfo2, ByRef YESNO As Boolean, ByRef V As WallAnalysis.WallSolver, ByRef Cs() As MaterialRoutines.Material, ByRef Lagging() As TimberLagging) As Double
        YESNO = False
        ' Only LagType 0 is optimised. Any other type returns the current thickness with YESNO
        ' False, so the caller reports that no data is available.
        If Me_Wall.LagType <> 0 Then Return Thickness
        Return OptimizeLaggingThickness(U, YESNO, V, Cs)
    End Function
    ''' <summary>
    ''' With ShowMsg off, a valid result is applied without asking. On acceptance, Sxx is recomputed
    ''' for the new thickness but Moment and Shear keep their old values until SetProperties runs
    ''' again. Name records the unrounded thickness followed by U.Finish and "x(Min)".
    ''' </summary>
    Public Sub OptimizeThickness(ByRef Me_Wall As WallDesign.Wall, ByRef U As ProjectInfoHelper.ProjectInfo2, ByRef ShowMsg As Boolean, ByRef V As WallAnalysis.WallSolver, ByRef Cs() As MaterialRoutines.Material, ByRef Lagging() As TimberLagging)
        Dim YESNO As Boolean
        Dim Th As Double = OptimizeLaggingThickness(Me_Wall, U, YESNO, V, Cs, Lagging)
        Dim Accept As Boolean
        If YESNO = True Then
            If ShowMsg Then
                If MsgBox("Minimum Calculated Steel Thickness = " & Math.Round(Th, U.Alignment) & U.Finish & ". Do you like to use this optimized solution?", MsgBoxStyle.YesNo, UnitConversions.AppTitle & " - Optimize Minimum Timber Thickness") = MsgBoxResult.Yes Then
                    Accept = True
                End If
            Else
                Accept = True
            End If
            If Accept = True Then
                Thickness = Th
                Sxx = CalcSxx(U)
                Name = Th & U.Finish & "x(Min)"
            End If
        Else
            If ShowMsg = True Then
                MsgBox("Data Unavailable for Design Optimization", MsgBoxStyle.OkOnly, UnitConversions.AppTitle & " - Optimize Minimum Sheetpile Thickness")
            End If
        End If

    End Sub
    ''' <summary>
    ''' Same flow as the overload above, but it calls the thickness search directly, without the
    ''' wall's lagging-type check.
    ''' </summary>
    Public Sub OptimizeThickness(ByRef U As ProjectInfoHelper.ProjectInfo2, ByRef ShowMsg As Boolean, ByRef V As WallAnalysis.WallSolver, ByRef Cs() As MaterialRoutines.Material)
        Dim YESNO As Boolean
        Dim Th As Double = OptimizeLaggingThickness(U, YESNO, V, Cs)
        Dim Accept As Boolean
        If YESNO = True Then
            If ShowMsg Then
                If MsgBox("Minimum Calculated Steel Thickness = " & Math.Round(Th, U.Alignment) & U.Finish & ". Do you like to use this optimized solution?", MsgBoxStyle.YesNo, UnitConversions.AppTitle & " - Optimize Minimum Timber Thickness") = MsgBoxResult.Yes Then
                    Accept = True
                End If
            Else
                Accept = True
            End If
            If Accept = True Then
                Thickness = Th
                Sxx = CalcSxx(U)
                Name = Th & U.Finish & "x(Min)"
            End If
        Else
            If ShowMsg = True Then
                MsgBox("Data Unavailable for Design Optimization", MsgBoxStyle.OkOnly, UnitConversions.AppTitle & " - Optimize Minimum Sheetpile Thickness")
            End If
        End If

    End Sub

#End Region
End Class

''' <summary>
''' Pairs a concrete section with a depth. The section is created in the constructor, so Section is
''' not Nothing after New.
''' </summary>
Public Class ConcreteLagging
    Public Section As SectionModule.ConcreteSection
    Public Depth As Double
    ''' <summary>
    ''' Null entries are skipped when writing, but N still records the full upper bound. The reader
    ''' places items in sequential slots, so any nulls that were skipped end up as trailing empty
    ''' slots.
    ''' </summary>
    Public Shared Sub WriteXMLarray(ByRef a As System.Xml.XmlWriter, ByRef b() As ConcreteLagging, ByRef c As String)
        a.WriteStartElement(c)
        a.WriteAttributeString("Count", "-1")
        Dim upper As Integer = -1
        If Not b Is Nothing Then upper = b.GetUpperBound(0)
        a.WriteElementString("N", upper)
        If upper >= 0 Then
            For ii As Integer = 0 To upper
                If b(ii) IsNot Nothing Then
                    b(ii).WriteToXML(a, "i", ii)
                End If
            Next
        End If
        a.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Depth goes under "ntc", and the section is delegated to its own writer with the "O" and "s"
    ''' arguments when present.
    ''' </summary>
    Public Sub WriteToXML(ByRef wn As System.Xml.XmlWriter, ByRef GENNAME As String, ByRef ID As String)
        wn.WriteStartElement(GENNAME)
        wn.WriteAttributeString("ST", ID)
        wn.WriteElementString("ntc", CStr(Depth))

        If Not (Section Is Nothing) Then Section.WriteConcreteSectionToXML(wn, "O", "s")

        wn.WriteEndElement()
    End Sub
    ''' <summary>
    ''' N must come before any "i" element, as in TimberLagging. Each item starts from a fresh
    ''' ConcreteLagging, so its section already exists before ReadXML fills it.
    ''' </summary>
    Public Shared Sub ReadXMLarray(ByRef a As System.Xml.XmlNodeList, ByRef b() As ConcreteLagging)
        b = Nothing
        Dim upper As Integer = -1
        For Each wnl As System.Xml.XmlNode In a
            Select Case wnl.LocalName
                Case "N"
                    Dim count As Integer = CInt(wnl.InnerText)
                    If count < 0 Then Continue For
                    ReDim b(count)
                Case "i"
                    upper += 1
                    b(upper) = New ConcreteLagging("")
                    b(upper).ReadXML(wnl.ChildNodes)

            End Select
        Next
    End Sub
    Public Sub ReadXML(ByRef a As System.Xml.XmlNodeList)
        For Each wnl As System.Xml.XmlNode In a
            Select Case wnl.LocalName
                Case "ntc"
                    Depth = CDbl(wnl.InnerText)
                Case "Os"
                    ' Relies on Section having been created by the constructor. A Section set to
                    ' Nothing afterwards would throw here.
                    Me.Section.ReadConcreteSectionXML(wnl, BinaryResources.GetDouble(97))
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Builds an empty single-layer section named a: reinforcement is reset to zero, and there are
    ''' no top or bottom layers.
    ''' </summary>
    Public Sub New(ByVal a As String)
        Me.Section = New SectionModule.ConcreteSection(0)
        Me.Section = New SectionModule.ConcreteSection(0)
        Me.Section.Name = a
        SlabReportHelpers.SlabResetReinforcementLayers(Me.Section, 0, 0)
        Me.Section.Type = 0
        Me.Section.UseMultipleLayers = False
        Me.Section.nLbot = 0
        Me.Section.nLtop = 0
    End Sub
    ''' <summary>
    ''' C2 is passed ByRef, so a caller passing Nothing receives a new instance. C2 always gets a
    ''' new section object that is filled from C1's, so the two never share a section.
    ''' </summary>
    Public Sub Copy(ByRef C1 As ConcreteLagging, ByRef C2 As ConcreteLagging)
        If C2 Is Nothing Then C2 = New ConcreteLagging("old")
        C2.Section = New SectionModule.ConcreteSection(0)
        C1.Section.Copy(C2.Section)
        C2.Depth = C1.Depth
    End Sub
    Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByVal DoRound As Boolean)
        Section.ModifyUnits(U, DoRound)
    End Sub
    ''' <summary>
    ''' Appends the depth and a "&lt;" terminator after the slab text. FromString expects this
    ''' layout.
    ''' </summary>
    Public Function ToString(ByVal a As String, ByRef b As Double) As String
        Dim Ultimate As String
        SlabReportHelpers.SlabToString(Ultimate, Me.Section, a, b)

        Ultimate += Depth & "<"
        ToString = Ultimate
    End Function
    ''' <summary>
    ''' StringToSlab consumes the section text and returns the position after it. The depth is then
    ''' read up to "&lt;", and a skips the "&lt;" plus one more character.
    ''' </summary>
    Public Sub FromString(ByRef a As Integer, ByRef b As String, ByVal c As Double, ByVal d As String, ByRef e As ProjectInfoHelper.ProjectInfo2)
        a = SlabReportHelpers.StringToSlab(b, a, Me.Section, d, c, e)

        Dim len As Integer
        Dim ongitudPart As String
        len = b.IndexOf("<", a)
        ongitudPart = b.Substring(a, len - a)
        Depth = CDbl(ongitudPart)
        a += ongitudPart.Length + 2
    End Sub
    Public Sub FromString(ByRef a As Integer, ByRef b As String, ByVal c As Double, ByVal d As String, ByRef e As ConcreteLagging, ByRef f As ProjectInfoHelper.ProjectInfo2)
        a = SlabReportHelpers.StringToSlab(b, a, e.Section, d, c, f)

        Dim len As Integer
        Dim ongitudPart As String
        len = b.IndexOf("<", a)
        ongitudPart = b.Substring(a, len - a)
        e.Depth = CDbl(ongitudPart)
        a += ongitudPart.Length + 2
    End Sub
End Class
''' <summary>
''' Mode takes the Setting constants and BendingType takes the Bending constants. The numeric
''' defaults come from the resource table.
''' </summary>
Public Class LaggingSettings
    Public Const SettingAutomatic As Integer = 0
    Public Const SettingFixed As Integer = 1
    Public Const SettingCustom As Integer = 2

    Public Const BendingStandard As Integer = 0
    Public Const BendingSteelPlate As Integer = 1
    Public Const BendingCustom As Integer = 2

    Public Mode As Integer = SettingAutomatic

    Public BendingType As Integer = BendingStandard
    Public AllowableStress As Double = BinaryResources.GetDouble(467)

    Public StressFactor As Double = BinaryResources.GetDouble(17)
    Public PressureFactor As Double = BinaryResources.GetDouble(111)
    Public MaxPressure As Double = BinaryResources.GetDouble(22)

#Region "FUNCTIONS"
    ''' <summary>
    ''' Every field, including the last, is followed by the delimiter, so the text ends with one.
    ''' </summary>
    Public Function ToString(ByVal Delimeter As String) As String
        Dim ret As New System.Text.StringBuilder

        ret.Append(CStr(Me.Mode))
        ret.Append(Delimeter)
        ret.Append(CStr(Me.BendingType))
        ret.Append(Delimeter)
        ret.Append(CStr(Me.AllowableStress))
        ret.Append(Delimeter)
        ret.Append(CStr(Me.StressFactor))
        ret.Append(Delimeter)
        ret.Append(CStr(Me.PressureFactor))
        ret.Append(Delimeter)
        ret.Append(CStr(Me.MaxPressure))
        ret.Append(Delimeter)
        Return ret.ToString
    End Function
    ''' <summary>
    ''' Reads the six fields in the same order ToString writes them, with c as the shared running
    ''' position. The first five end at delimiter b, and the last ends at a carriage return.
    ''' </summary>
    Public Sub FromString(ByRef a As String, ByRef b As String, ByRef c As Integer, ByRef d As Double)
        Mode = UnitConversions.GetTextToCharNew(a, c, b)
        BendingType = UnitConversions.GetTextToCharNew(a, c, b)

        AllowableStress = UnitConversions.GetTextToCharNew(a, c, b)
        StressFactor = UnitConversions.GetTextToCharNew(a, c, b)
        PressureFactor = UnitConversions.GetTextToCharNew(a, c, b)
        MaxPressure = UnitConversions.GetTextToCharNew(a, c, ChrW(13))
    End Sub
    ''' <summary>
    ''' Assigns a new object to L2, so the caller's variable is repointed, and whatever L2 referred
    ''' to before is left unchanged.
    ''' </summary>
    Public Sub CopyTo(ByRef L2 As LaggingSettings)
        L2 = New LaggingSettings

        L2.Mode = Mode
        L2.BendingType = BendingType

        L2.AllowableStress = AllowableStress
        L2.StressFactor = StressFactor
        L2.MaxPressure = MaxPressure
        L2.PressureFactor = PressureFactor

    End Sub
    ''' <summary>
    ''' The tags map to fields as LoadingType=Mode, NormativeType=BendingType,
    ''' MathCenterOfGravity=AllowableStress, TnB_T=StressFactor, MaxPressure=MaxPressure and
    ''' Arch_Ratio=PressureFactor.
    ''' </summary>
    Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef GENNAME As String, ByRef ID As String)
        w.WriteStartElement(GENNAME)
        w.WriteAttributeString("ST", ID)
        w.WriteElementString("LoadingType", CStr(Mode))

        w.WriteElementString("NormativeType", CStr(BendingType))
        w.WriteElementString("MathCenterOfGravity", CStr(AllowableStress))
        w.WriteElementString("TnB_T", CStr(StressFactor))
        w.WriteElementString("MaxPressure", CStr(MaxPressure))
        w.WriteElementString("Arch_Ratio", CStr(PressureFactor))

        w.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Takes the settings element itself and walks its children, unlike the other ReadXML methods,
    ''' which receive a child list. Absent tags keep their defaults.
    ''' </summary>
    Public Sub ReadXML(ByRef a As System.Xml.XmlNode)
        For Each chNode As System.Xml.XmlNode In a.ChildNodes
            Select Case chNode.LocalName
                Case "LoadingType"
                    Mode = CInt(chNode.InnerText)
                Case "NormativeType"
                    BendingType = CInt(chNode.InnerText)
                Case "MathCenterOfGravity"
                    AllowableStress = CDbl(chNode.InnerText)
                Case "TnB_T"
                    StressFactor = CDbl(chNode.InnerText)
                Case "MaxPressure"
                    MaxPressure = CDbl(chNode.InnerText)
                Case "Arch_Ratio"
                    PressureFactor = CDbl(chNode.InnerText)
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Only MaxPressure is converted, and it is rounded to U.o digits when DoRound is set. The
    ''' stress and the factors keep their values.
    ''' </summary>
    Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
        MaxPressure *= U.SectionModulus
        If DoRound = True Then

            MaxPressure = Math.Round(MaxPressure, U.o)
        End If
    End Sub

#End Region

End Class
End Module
