' Builds a solid rectangular reinforced-concrete fiber section. inputConcreteRectangular fills the
' b by h rectangle with a confined core patch and four unconfined cover strips of thickness hc,
' lays two straight steel layers along the core edges, then computes XC and adds to the inherited
' FlexuralRigidity. SectionRecorder prints the section with XC, so it needs
' inputConcreteRectangular to run first; until then XC holds the Single default 0. The element
' recorders print comma-separated lines to file number 1, which must already be open.
Imports Microsoft.VisualBasic.CompilerServices

Public Class ConcreteRec
    Inherits InelasticSection
    Dim XC As Single
    Public Overrides Sub inputConcreteRectangular(ConfinedConcreteID, _
                                                  UnconfinedConcreteID, _
                                                  steelId, _
                                                  h, _
                                                  b, _
                                                  hc, _
                                                  numbarsx, _
                                                  numbarsy, _
                                                  barArea, _
                                                  Ec)

        DiameterValue = h
        Width = h
        Height = b

        ' The core patch is the rectangle inset by hc on every side. For example, b=400, h=600 and
        ' hc=50 give a first coordinate of -150..150 and a second of -250..250.
        InputSqPatch(ConfinedConcreteID, _
                     NumericConstants.GetInt(19), NumericConstants.GetInt(19), _
                     -(b / 2 - hc), _
                     -(h / 2 - hc), _
                     b / 2 - hc, _
                     h / 2 - hc)


        ' The four cover patches tile the rest without overlap. The top and bottom strips run the
        ' full width b, while the side strips cover only the core height, so each corner is
        ' counted once. Each strip has 2 divisions across its thickness.
        InputSqPatch(UnconfinedConcreteID, _
                     NumericConstants.GetInt(19), _
                     2, _
                     -(b / 2), _
                     +(h / 2 - hc), _
                     b / 2, _
                     h / 2)

        ' The bottom strip mirrors the top one, with the second coordinate running from -h/2 to
        ' -(h/2-hc).
        InputSqPatch(UnconfinedConcreteID, _
                     NumericConstants.GetInt(19), 2, _
                     -(b / 2), _
                     -(h) / 2, _
                     (b) / 2, _
                     -(h / 2 - hc))

        ' The left strip lies between the top and bottom strips; in the example it spans
        ' -200..-150 by -250..250.
        InputSqPatch(UnconfinedConcreteID, _
                     2, NumericConstants.GetInt(19), _
                     -(b / 2), _
                     -(h / 2 - hc), _
                     -(b / 2 - hc), _
                     h / 2 - hc)

        InputSqPatch(UnconfinedConcreteID, _
                     2, NumericConstants.GetInt(19), _
                     +(b / 2 - hc), _
                     -(h / 2 - hc), _
                     b / 2, _
                     h / 2 - hc)

        ' Both steel layers run along the second coordinate at the core boundary, each with
        ' numbarsx bars of barArea. This one sits at -(b/2-hc), and the next mirrors it at
        ' +(b/2-hc).
        InputstraightLayer(steelId, _
                           numbarsx, _
                           barArea, _
                           -(b / 2 - hc), _
                           -(h / 2 - hc), _
                           -(b / 2 - hc), _
                           h / 2 - hc)

        InputstraightLayer(steelId, _
                           numbarsx, _
                           barArea, _
                           b / 2 - hc, _
                           -(h / 2 - hc), _
                           b / 2 - hc, _
                           h / 2 - hc)

        Dim barSpacing As Single = (h - 2 * hc) / (numbarsy + 1)

        Dim firstSide, secondSide As Single

        ' This late-bound call passes h and b to a Math member. The copy-back flags let any ByRef
        ' parameter write back into h and b, and the result is narrowed to Single.
        Dim firstArgs As Object() = New Object() {h, b}
        Dim firstCopyBack As Boolean() = New Boolean() {True, True}
        Dim firstResult As Object = NewLateBinding.LateGet(Nothing, GetType(Math), StringResources.Decode("", 63040), firstArgs, Nothing, Nothing, firstCopyBack)
        If firstCopyBack(0) Then h = firstArgs(0)
        If firstCopyBack(1) Then b = firstArgs(1)
        firstSide = CSng(firstResult)

        Dim secondArgs As Object() = New Object() {h, b}
        Dim secondCopyBack As Boolean() = New Boolean() {True, True}
        Dim secondResult As Object = NewLateBinding.LateGet(Nothing, GetType(Math), StringResources.Decode("", 60841), secondArgs, Nothing, Nothing, secondCopyBack)
        If secondCopyBack(0) Then h = secondArgs(0)
        If secondCopyBack(1) Then b = secondArgs(1)
        secondSide = CSng(secondResult)

        ' The ratio secondSide / firstSide divides by firstSide, so a zero side yields infinity or
        ' NaN in floating point rather than an exception.
        XC = Ec / NumericConstants.GetDouble(52) * (firstSide * secondSide ^ NumericConstants.GetDouble(43) * (NumericConstants.GetDouble(430) - NumericConstants.GetDouble(1026) * secondSide / firstSide * (NumericConstants.GetDouble(9) - secondSide ^ NumericConstants.GetDouble(15) / NumericConstants.GetDouble(95) / firstSide ^ NumericConstants.GetDouble(15))))
        ' This adds to FlexuralRigidity instead of assigning it, so calling the method twice on
        ' one instance counts the section twice.
        FlexuralRigidity += Ec * (b * h ^ NumericConstants.GetInt(2) / NumericConstants.GetInt(23))

    End Sub
    Public Overrides Sub SectionRecorder(ByVal id As Object)

        PrintSection(id, XC)
    End Sub

    Public Overrides Sub elementRecorder3D(ByVal id As Object, nodei As Object, nodej As Object, geotrid As Object)
        Dim n = 1

        ' This line starts with the separator and names no element type. A literal 2 comes before
        ' the inherited sectionid and the geotrid passed in.
        PrintLine(n, ConcatSep & id & ConcatSep & nodei & ConcatSep & nodej & ConcatSep & 2 & ConcatSep & sectionid & ConcatSep & geotrid)

    End Sub

    Public Overrides Sub elementRecorder(ByVal id As Object, nodei As Object, nodej As Object)
        Dim n = 1

        ' The 2D line puts the fixed TransfTag where the 3D line puts geotrid.
        PrintLine(n, "element nonlinearBeamColumn" & ConcatSep & id & ConcatSep & nodei & ConcatSep & nodej & ConcatSep & 2 & ConcatSep & sectionid & ConcatSep & TransfTag)

    End Sub
    ' Field separator of the element lines that the recorders print; the sister sections (ConcreteOct,
    ' ConcreteCirHollow, ElasticSection) separate the same fields with a comma.
    Private Const ConcatSep As String = ","
    ' Geometric transformation tag of the 2D element line: the sister sections (ConcreteOct,
    ' ConcreteCirHollow) name transformation 3 in the same place.
    Private Const TransfTag As Integer = 3
End Class
