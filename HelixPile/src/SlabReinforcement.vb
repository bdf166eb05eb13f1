Partial Friend Module SlabReinforcement

    Public Slabs() As Slab
    ''' <summary>
    ''' Each element is called late-bound through Object: WriteSlabsToXML calls
    ''' WriteSlabToXML(writer, index) on every entry, so each element must expose that method or the
    ''' call fails at run time.
    ''' </summary>
    Public SlabWriters() As Object

    Public Const LayerNone As Integer = 0
    Public Const LayerSingle As Integer = 1
    Public Const LayerDouble As Integer = 2
    Public Const LayerTriple As Integer = 3
    Public Const LayerQuad As Integer = 4

    Public DefaultReinfStrings() As String

    ''' <summary>
    ''' The Slab constructor reads this value, so a change only reaches slabs constructed
    ''' afterwards; existing Description fields keep their old text.
    ''' </summary>
    Public DefaultOcoLabel As String = "Κ"
    Public NoteText As String = ""
    Public TitleText As String = ""
    Public HeaderText As String = ""
    Public FooterText As String = ""
    Public PrefixText As String = ""
    Public SuffixText As String = ""
    Public SeparatorText As String = ""
    Public ColumnText As String = ""
    Public RowText As String = ""
    Public EmptyText As String = "S"
    Public FormatText As String = ""
    Public MarkerText As String = ""
    Public CaptionText As String = ""
    Public ValueText As String = ""
    Public LabelText As String = ""

    Public Sub SLAB_PopulateLanguageStrings()
    End Sub

    ''' <summary>
    ''' Emits one SectionsC element of type S that holds an nms value and then, for each slab in
    ''' order, that slab's own section XML followed by its two Layers elements, so a reader must
    ''' consume them interleaved slab by slab.
    ''' </summary>
    Public Sub WriteSlabSectionsToXML(ByRef writer As Xml.XmlWriter, ByRef _ProgPath As String, ByRef dxfSlabs() As Slab)

        writer.WriteStartElement("SectionsC")
        writer.WriteAttributeString("type", "S")

        ' nms is the upper bound, not the count: a Nothing array gives -1 and no slab is written,
        ' while three slabs give 2 and the loop covers indexes 0 to 2.
        Dim nms = If(dxfSlabs Is Nothing, -1, dxfSlabs.GetUpperBound(0)) : writer.WriteElementString("nms", CStr(nms))
        If nms >= 0 Then
            For i = 0 To nms
                dxfSlabs(i).WriteSlabSectionToXML(writer, i)
                WriteRebarsOfSlabsToXML(writer, i, dxfSlabs(i))
            Next
        End If

        writer.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Writes two sibling Layers elements of type A, indexed 0 and 1 and both tagged Top: the first
    ''' from BottomRebars(0), the second from BottomRebars2(0). Only element 0 of each array is
    ''' written, so each array must hold at least one entry; the Slab constructor gives new slabs
    ''' one entry in each.
    ''' </summary>
    Public Sub WriteRebarsOfSlabsToXML(ByRef writer As Xml.XmlWriter, ByRef _ProgPath As String, ByRef slb As Slab)
        writer.WriteStartElement("Layers")
        writer.WriteAttributeString("type", "A")
        SlabDesign.WriteRebarToXML(writer, CStr(0), slb.BottomRebars(0), "Top")
        writer.WriteEndElement()

        writer.WriteStartElement("Layers")
        writer.WriteAttributeString("type", "A")
        SlabDesign.WriteRebarToXML(writer, CStr(1), slb.BottomRebars2(0), "Top")
        writer.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Makes slab2 a field-by-field copy of slab1. The layer arrays on slab2 are resized to slab1's
    ''' upper bounds and copied index by index, and each rebar array is rebuilt with the same upper
    ''' bound, copying Diameter, SteelArea, Standard and Name per element.
    ''' </summary>
    Public Sub Copy_Slab_Sections(ByRef slab1 As Slab, ByRef slab2 As Slab)
        Dim AST1, AST1t, AST1b As Integer
        ' Both bounds are read first so the copy loops below stay in range; if either array is
        ' Nothing, GetUpperBound throws and the Catch path gives slab1 one-element arrays so that
        ' index 0 exists.
        Try
            AST1t = slab1.Diameters.GetUpperBound(0)
            AST1b = slab1.Areas.GetUpperBound(0)

        Catch ex As Exception
            AST1 = 0
            AST1t = 0
            AST1b = 0
            ' ReDim Preserve creates a one-element array when the field is Nothing, so this path
            ' changes slab1 itself as well as preparing it for the copy.
            SlabResetReinforcementLayers_RC(slab1, 0, 0, 0)
        End Try
        ' slab2 is sized before the copy loops; ReDim Preserve keeps its old leading values, which
        ' the loops then overwrite, and drops entries above the new bound.
        SlabResetReinforcementLayers_RC(slab2, AST1, AST1t, AST1b)

        slab2.Name = slab1.Name
        slab2.Type = slab1.Type

        slab2.Height = slab1.Height
        slab2.EffectiveDepth = slab1.EffectiveDepth

        slab2.Cover = slab1.Cover
        slab2.Direction = slab1.Direction
        slab2.Edge_Is_Fixed = slab1.Edge_Is_Fixed
        slab2.Type = slab1.Type
        slab2.Description = slab1.Description
        ' A Nothing rebar array on the source stays Nothing on the copy instead of becoming an
        ' empty array.
        If slab1.BottomRebars Is Nothing Then
            slab2.BottomRebars = Nothing
        Else
            Dim t = slab1.BottomRebars.GetUpperBound(0)
            ReDim slab2.BottomRebars(t)
            For j = 0 To t
                slab2.BottomRebars(j).Diameter = slab1.BottomRebars(j).Diameter
                slab2.BottomRebars(j).SteelArea = slab1.BottomRebars(j).SteelArea
                slab2.BottomRebars(j).Standard = slab1.BottomRebars(j).Standard
                slab2.BottomRebars(j).Name = slab1.BottomRebars(j).Name
            Next
        End If


        If slab1.BottomRebars2 Is Nothing Then
            slab2.BottomRebars2 = Nothing
        Else
            Dim tt = slab1.BottomRebars2.GetUpperBound(0)
            ReDim slab2.BottomRebars2(tt)
            For j = 0 To tt
                slab2.BottomRebars2(j).Diameter = slab1.BottomRebars2(j).Diameter
                slab2.BottomRebars2(j).SteelArea = slab1.BottomRebars2(j).SteelArea
                slab2.BottomRebars2(j).Standard = slab1.BottomRebars2(j).Standard
                slab2.BottomRebars2(j).Name = slab1.BottomRebars2(j).Name
            Next
        End If


        For j = 0 To AST1
            slab2.LayerAreaX(j) = slab1.LayerAreaX(j)
        Next
        For j = 0 To AST1t
            slab2.Diameters(j) = slab1.Diameters(j)
        Next
        For j = 0 To AST1b
            slab2.Areas(j) = slab1.Areas(j)
        Next

        ' Material indexes and strengths are copied as stored rather than looked up again, so
        ' slab2 keeps slab1's values even if the material tables changed after slab1 was built.
        slab2.RebarMatIndex = slab1.RebarMatIndex

        slab2.ConcMatIndex = slab1.ConcMatIndex


        slab2.ConcreteStrength = slab1.ConcreteStrength
        slab2.SteelYield = slab1.SteelYield
        slab2.DesignConcreteStrength = slab1.DesignConcreteStrength
        slab2.DesignSteelYield = slab1.DesignSteelYield
    End Sub

    ''' <summary>
    ''' Negative bounds are raised to 0 and, because the parameters are ByRef, the clamped values
    ''' are written back to the caller. Each array ends with its upper bound equal to the given
    ''' value: AST = -1 becomes 0 and LayerAreaX keeps only its first value, while AST = 3 grows it
    ''' to four entries and keeps the existing ones.
    ''' </summary>
    Public Sub SlabResetReinforcementLayers_RC(ByRef slab As Slab, ByRef AST As Integer, ByRef AST2T As Integer, ByRef AST2B As Integer)
        AST = Math.Max(AST, 0)
        AST2T = Math.Max(AST2T, 0)
        AST2B = Math.Max(AST2B, 0)

        ReDim Preserve slab.LayerAreaX(AST)
        ReDim Preserve slab.Diameters(AST2T)
        ReDim Preserve slab.Areas(AST2B)
    End Sub


    ''' <summary>
    ''' Writes a tsopoim element whose NumberOfSlabs child is the upper bound of SlabWriters, -1
    ''' when it is Nothing, followed by each writer's own output tagged with its index.
    ''' </summary>
    Public Sub WriteSlabsToXML(ByRef writer As Xml.XmlWriter, ByRef filename As String)
        Dim i As Integer
        Dim NumberOfSlabs As Integer

        writer.WriteStartElement("tsopoim")

        If (SlabWriters Is Nothing) Then NumberOfSlabs = -1 Else NumberOfSlabs = SlabWriters.GetUpperBound(0)
        writer.WriteElementString("NumberOfSlabs", CStr(NumberOfSlabs))


        If (NumberOfSlabs >= 0) Then
            For i = 0 To NumberOfSlabs

                SlabWriters(i).WriteSlabToXML(writer, i)
            Next
        End If

        writer.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Copies an RcSlab into slab2. Sections receive new Slab objects filled by Copy_Slab_Sections,
    ''' so they are not shared with slab1. The moment and shear loops write into slab2's existing
    ''' arrays without resizing them, so those four arrays on slab2 must already be at least as long
    ''' as slab1's, or an index error is raised.
    ''' </summary>
    Public Sub Copy_Slab_RC(ByRef slab1 As RcSlab, ByRef slab2 As RcSlab)
        Dim t, sp, sp1 As Integer
        slab2.Type = slab1.Type
        slab2.LengthX = slab1.LengthX
        slab2.LengthY = slab1.LengthY

        slab2.Loads_Defined_Slab = slab1.Loads_Defined_Slab
        t = slab1.Sections.GetUpperBound(0)

        slab2.Node_index1 = slab1.Node_index1
        slab2.Node_index2 = slab1.Node_index2
        slab2.Node_index3 = slab1.Node_index3
        slab2.Node_index4 = slab1.Node_index4


        slab2.X_Edges = slab1.X_Edges
        slab2.Y_Edges = slab1.Y_Edges
        slab2.MainDirection = slab1.MainDirection

        slab2.Group = slab1.Group

        ' Each new Slab runs its constructor, which reads the CountryLookup material and rebar
        ' tables, before Copy_Slab_Sections overwrites its fields; those tables must already be
        ' filled.
        ReDim slab2.Sections(t)
        For i = 0 To t
            slab2.Sections(i) = New Slab
            Copy_Slab_Sections(slab1.Sections(i), slab2.Sections(i))
        Next


        Copy_Slab_Reinforcements(slab2.Reinforcements, slab1.Reinforcements)

        slab2.IsCalculated = slab1.IsCalculated

        ' t is reused here for MomentX after serving as the Sections bound.
        t = slab1.MomentX.GetUpperBound(0)
        sp = slab1.MomentY.GetUpperBound(0)
        sp1 = slab1.ShearX.GetUpperBound(0)
        Dim s2p1 = slab1.ShearY.GetUpperBound(0)


        For i = 0 To t
            slab2.MomentX(i) = slab1.MomentX(i)
        Next
        For i = 0 To sp
            slab2.MomentY(i) = slab1.MomentY(i)
        Next
        For i = 0 To sp1
            slab2.ShearX(i) = slab1.ShearX(i)
        Next
        For i = 0 To s2p1
            slab2.ShearY(i) = slab1.ShearY(i)
        Next

        ' Points is resized to fifteen entries, but only indexes 0 to 3 get new SlabPoint objects
        ' with copied coordinates; the rest stay Nothing. slab1.Points must hold at least four
        ' entries.
        ReDim slab2.Points(14)
        For i = 0 To 3
            slab2.Points(i) = New SlabPoint
            slab2.Points(i).X = slab1.Points(i).X
            slab2.Points(i).Y = slab1.Points(i).Y
            slab2.Points(i).Z = slab1.Points(i).Z
        Next


    End Sub

    ''' <summary>
    ''' Replaces the caller's array with nineteen entries, indexes 0 to 18; only 0 to 3 and 15 to 18
    ''' receive text, so 4 to 14 stay Nothing and readers must allow for that.
    ''' </summary>
    Public Sub SetDefaultSlabReinfStrings(ByRef sts() As String)
        ReDim sts(19 - 1)

        sts(0) = "D 3412"
        sts(1) = "D 3221"
        sts(2) = "D 2525"
        sts(3) = "D 2034"

        sts(15) = "15"
        sts(16) = "16"
        sts(17) = "17"
        sts(18) = "Lo"
    End Sub

    ''' <summary>
    ''' Copies every field of one bar segment into sl2; sl1.Points must not be Nothing, because its
    ''' upper bound sizes the new Points array on sl2.
    ''' </summary>
    Public Sub Copy_SL_Reinf(ByRef sl1 As BarSegment, ByVal sl2 As BarSegment)
        sl2.Rebar = sl1.Rebar

        sl2.Length1 = sl1.Length1
        sl2.Length2 = sl1.Length2
        sl2.Depth = sl1.Depth
        sl2.Tail = sl1.Tail
        sl2.Cover = sl1.Cover

        sl2.Span = sl1.Span

        sl2.Kind = sl1.Kind

        Dim t = sl1.Points.GetUpperBound(0)
        ReDim sl2.Points(t)

        For j = 0 To t
            sl2.Points(j) = New SlabPoint
            sl2.Points(j) = sl1.Points(j)
        Next

        sl2.HasHooks = sl1.HasHooks

        sl2.Reserve = sl1.Reserve


        sl2.Area = sl1.Area
        sl2.HasStartHook = sl1.HasStartHook
        sl2.IsBent = sl1.IsBent
        sl2.IsSecondary = sl1.IsSecondary
        sl2.Grade = sl1.Grade
        sl2.IsBent2 = sl1.IsBent2
    End Sub


    Public Sub Copy_Slab_Reinforcements(ByRef sl1() As BarSegment, ByVal sl2() As BarSegment)
        Dim t = sl1.GetUpperBound(0)
        ReDim sl2(t)

        ' Each slot gets a fresh BarSegment before Copy_SL_Reinf fills it, so Copy_SL_Reinf never
        ' receives a Nothing target.
        For i = 0 To t
            sl2(i) = New BarSegment
            Copy_SL_Reinf(sl1(i), sl2(i))
        Next
    End Sub


    ''' <summary>
    ''' Counts bars per distinct Kind in two lists. CreateGroupArrays puts the distinct Kinds of
    ''' secondary bars in iL and those of all other bars in iR; each count then scans the whole of
    ''' RR, so a Kind used in both groups is counted over both. Example: Kinds 2 (secondary), 2 and
    ''' 5 give iL = {2}, NBarsIdenticalL = {2}, and in NBarsIdenticalR a 2 for Kind 2 and a 1 for
    ''' Kind 5. RR must not be Nothing, and an output array whose group is empty is left untouched.
    ''' </summary>
    Public Sub CreatNumberOfIdenticalBarsArray(ByRef RR() As BarSegment, ByRef NBarsIdenticalL() As Integer, ByRef NBarsIdenticalR() As Integer)
        Dim iL() As Integer
        Dim iR() As Integer
        CreateGroupArrays(RR, iL, iR)

        Dim T = RR.GetUpperBound(0)

        If iL IsNot Nothing Then

            Dim o = iL.GetUpperBound(0)
            ReDim NBarsIdenticalL(o)
            For j = 0 To o
                NBarsIdenticalL(j) = 0
                For i = 0 To T
                    If RR(i).Kind = iL(j) Then NBarsIdenticalL(j) += 1
                Next
            Next
        End If

        If iR IsNot Nothing Then

            Dim o = iR.GetUpperBound(0)
            ReDim NBarsIdenticalR(o)
            For j = 0 To o
                NBarsIdenticalR(j) = 0
                For i = 0 To T
                    If RR(i).Kind = iR(j) Then NBarsIdenticalR(j) += 1
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Sends the Kind of each bar to L when IsSecondary is set and to R otherwise, growing that
    ''' array by one with ReDim Preserve each time, then removes repeated Kinds. The counters start
    ''' at -1 so the first match makes a one-element array; an array passed in with data is
    ''' overwritten from index 0 and cut to the new length. A Nothing RR leaves both arrays as they
    ''' were.
    ''' </summary>
    Public Sub CreateGroupArrays(ByRef RR() As BarSegment, ByRef L() As Integer, ByRef R() As Integer)
        Dim i As Integer
        Dim tsuk As Integer = -1
        Dim ntsuk As Integer = -1

        If (RR IsNot Nothing) Then
            For i = 0 To RR.GetUpperBound(0)
                If RR(i).IsSecondary Then
                    tsuk += 1

                    ReDim Preserve L(tsuk)
                    L(tsuk) = RR(i).Kind
                Else
                    ntsuk += 1

                    ReDim Preserve R(ntsuk)
                    R(ntsuk) = RR(i).Kind
                End If
            Next

            If L IsNot Nothing Then Array_removeDuplicates(L)
            If R IsNot Nothing Then Array_removeDuplicates(R)


        End If
    End Sub

    Public Sub Copy_Node3DC(ByRef nd1 As SlabPoint, ByRef nd2 As SlabPoint)
        nd2.X = nd1.X
        nd2.Y = nd1.Y
        nd2.Z = nd1.Z
    End Sub

    Partial Public Class Slab ' Concrete slab section
        Public Name As String = "010"
        Public Type As Integer
        Public Description As String
        Public Height, EffectiveDepth, OffsetX As Double
        Public OffsetY As Double
        Public Beff As Double
        Public BottomRebars() As SlabDesign.Rebar
        Public BottomRebars2() As SlabDesign.Rebar
        Public Cover As Double
        Public Edge_Is_Fixed As Boolean
        Public Direction As Integer
        Public ConcreteStrength, SteelYield, DesignConcreteStrength, DesignSteelYield As Double
        Public ConcMatIndex, RebarMatIndex As Integer
        Public LayerAreaX() As Double
        Public Diameters() As Double
        Public Areas() As Double
        Public Ratio As Double
        Public Dx, Dy, Spacing As Double
        Public SpacingX(0), SpacingY(0) As Double
        Public As_UL_slab(1), As_DL_slab(1), Extra_reinf_area(1) As Double
        Public spacing_UL_slab(1), spacing_DL_slab(1) As SlabDesign.Rebar

        ''' <summary>
        ''' These constants share values: Option01 to Option08 alternate between 0 and 1, and
        ''' Option09 to Option24 run from 0 to 15. A stored value therefore cannot show which of the
        ''' equal constants produced it.
        ''' </summary>
        Public Const Option01 As Integer = 0
        Public Const Option02 As Integer = 1
        Public Const Option03 As Integer = 0
        Public Const Option04 As Integer = 1
        Public Const Option05 As Integer = 0
        Public Const Option06 As Integer = 1
        Public Const Option07 As Integer = 0
        Public Const Option08 As Integer = 1
        Public Const Option09 As Integer = 0
        Public Const Option10 As Integer = 1
        Public Const Option11 As Integer = 2
        Public Const Option12 As Integer = 3
        Public Const Option13 As Integer = 4
        Public Const Option14 As Integer = 5
        Public Const Option15 As Integer = 6
        Public Const Option16 As Integer = 7
        Public Const Option17 As Integer = 8
        Public Const Option18 As Integer = 9
        Public Const Option19 As Integer = 10
        Public Const Option20 As Integer = 11
        Public Const Option21 As Integer = 12
        Public Const Option22 As Integer = 13
        Public Const Option23 As Integer = 14
        Public Const Option24 As Integer = 15

        ''' <summary>
        ''' Each rebar array starts with one entry, the first CountryLookup rebar, and each layer
        ''' array with one value, so the index 0 reads in WriteRebarsOfSlabsToXML and
        ''' Copy_Slab_Sections succeed on a new slab. The strengths come from entry 0 of the
        ''' concrete table and the first Ft value of entry 0 of the rebar steel table, so both
        ''' tables must be loaded before any Slab is created.
        ''' </summary>
        Public Sub New()
            Me.Height = 0.82
            Me.EffectiveDepth = 0.75
            Me.Cover = 0.07
            Me.Beff = 0.09
            Me.Type = Option01
            Me.Description = DefaultOcoLabel

            Me.BottomRebars = {CountryLookup.Rebars(0)}
            Me.Edge_Is_Fixed = True

            Me.BottomRebars2 = {CountryLookup.Rebars(0)}

            Me.OffsetX = 0.08
            Me.LayerAreaX = {0.08}
            Me.Diameters = {0.08}
            Me.Areas = {0.08}
            Me.Direction = 0
            Me.RebarMatIndex = 0
            Me.ConcMatIndex = 0
            Me.ConcreteStrength = CountryLookup.Concrete(Me.ConcMatIndex).Fc
            Me.SteelYield = CountryLookup.RebarSteel(Me.RebarMatIndex).Ft(0)
            Me.DesignConcreteStrength = CountryLookup.Concrete(Me.ConcMatIndex).Fc
            Me.DesignSteelYield = CountryLookup.RebarSteel(Me.RebarMatIndex).Ft(0)
        End Sub
    End Class

End Module
