''' <summary>
''' Builds and looks up catalogs of prestressing strand and wire sizes, each held as a rebar record
''' whose diameter is converted into the project's unit system and whose steel area is the nominal
''' circle area scaled by an effective-area factor. SetDefaultStrands clears a list and refills it
''' in a fixed order: two inch sizes, two millimetre sizes, then eleven CN entries. PopulateComboBox
''' filters that list by standard code into a combo box of names, and ReturnMatch maps a chosen name
''' back to its entry, so names act as keys. The catalog methods are instance members, so callers
''' need a SteelStrand instance to reach them.
''' </summary>
Module MOD_Strands
    Public SteelStrands As New List(Of SteelStrand)
    Public Class SteelStrand
        Public R As SlabDesign.Rebar
        ''' <summary>
        ''' Extra standard codes under which PopulateComboBox also lists this entry, besides
        ''' R.Standard.
        ''' </summary>
        Public MultStandards As New List(Of Integer)
        ''' <summary>
        ''' Factor behind the last computed SteelArea; every SetStrand call overwrites this default
        ''' with its Aeff.
        ''' </summary>
        Public AeffectPercent As Double = 0.767
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            ' Only R is converted; AeffectPercent is a pure ratio and needs no unit change.
            Call MOD_Concrete.ModifyUnits_Rebar(R, U, DoRound)
        End Sub
        ''' <summary>
        ''' Wraps the bare unit system code in a new project info, so the catalog can be rebuilt
        ''' without a full project.
        ''' </summary>
        Public Sub SetDefaultStrands(ByRef S As List(Of SteelStrand), ByRef MyU As Integer)
            Dim MyI As New ProjectInfoHelper.ProjectInfo2
            MyI.UnitSystem = MyU
            Call SetDefaultStrands(S, MyI)
        End Sub
        Public Sub SetDefaultStrands(ByRef S As List(Of SteelStrand), ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            ' Because S is ByRef, a Nothing list is replaced and the new list reaches the caller.
            If S Is Nothing Then
                S = New List(Of SteelStrand)
            End If
            ' Clearing first makes repeated calls rebuild the catalog rather than append
            ' duplicates.
            S.Clear()
            Call SetDefaultUSwires(S, MyI)
            Call SetDefaultMMwires(S, MyI)
            Call SetDefaultCNwires(S, MyI)
        End Sub
        Public Sub SetDefaultUSwires(ByRef S As List(Of SteelStrand), ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            Dim MySt As New SteelStrand
            MySt.SetStrandInch(0.6, MyI, 0.76748)
            MySt.R.Standard = 1
            S.Add(MySt)
            MySt = New SteelStrand
            MySt.SetStrandInch(0.5, MyI, 0.76748)
            MySt.R.Standard = 1
            S.Add(MySt)
        End Sub
        Public Sub SetDefaultMMwires(ByRef S As List(Of SteelStrand), ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            Dim MySt As New SteelStrand
            MySt.SetStrandMM(15.24, MyI, 0.76748)
            MySt.R.Standard = 2
            ' Beyond its primary code 2, this entry also appears when filtering by 3 or 4.
            MySt.MultStandards.Add(3)
            MySt.MultStandards.Add(4)
            S.Add(MySt)
            MySt = New SteelStrand
            MySt.SetStrandMM(12.7, MyI, 0.76748)
            MySt.R.Standard = 2
            MySt.MultStandards.Add(3)
            MySt.MultStandards.Add(4)
            S.Add(MySt)
        End Sub
        ''' <summary>
        ''' Variant that tags both sizes with one caller-chosen standard and adds no extra codes;
        ''' SetDefaultStrands does not call it.
        ''' </summary>
        Public Sub SetDefaultMMwires(ByRef S As List(Of SteelStrand), ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByVal MySTD As Integer)
            Dim MySt As New SteelStrand
            MySt.SetStrandMM(15.24, MyI, 0.76748)
            MySt.R.Standard = MySTD
            S.Add(MySt)
            MySt = New SteelStrand
            MySt.SetStrandMM(12.7, MyI, 0.76748)
            MySt.R.Standard = MySTD
            S.Add(MySt)
        End Sub
        Public Sub SetDefaultCNwires(ByRef S As List(Of SteelStrand), ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            Dim MySt As New SteelStrand
            ' The prefix keeps names unique, so "1x7-15.2 mm" stays distinct from the plain "15.2
            ' mm" entry in name lookups. The plain wires below use factor 1.0, so their area is
            ' the full circle.
            MySt.SetStrandMM(9.5, MyI, 0.773114, "1x7-")
            MySt.R.Standard = 5
            S.Add(MySt)
            MySt = New SteelStrand
            MySt.SetStrandMM(12.7, MyI, 0.779148, "1x7-")
            MySt.R.Standard = 5
            S.Add(MySt)
            MySt = New SteelStrand
            MySt.SetStrandMM(15.2, MyI, 0.771527, "1x7-")
            MySt.R.Standard = 5
            S.Add(MySt)
            MySt = New SteelStrand
            MySt.SetStrandMM(17.8, MyI, 0.767544, "1x7-")
            MySt.R.Standard = 5
            S.Add(MySt)
            MySt = New SteelStrand
            MySt.SetStrandMM(21.6, MyI, 0.777763, "1x7-")
            MySt.R.Standard = 5
            S.Add(MySt)
            MySt = New SteelStrand
            MySt.SetStrandMM(8.6, MyI, 0.649015, "1x3-")
            MySt.R.Standard = 5
            S.Add(MySt)
            MySt = New SteelStrand
            MySt.SetStrandMM(10.8, MyI, 0.642951, "1x3-")
            MySt.R.Standard = 5
            S.Add(MySt)
            MySt = New SteelStrand
            MySt.SetStrandMM(12.9, MyI, 0.648823, "1x3-")
            MySt.R.Standard = 5
            S.Add(MySt)
            MySt = New SteelStrand
            MySt.SetStrandMM(5.0, MyI, 1.0, "Wire-")
            MySt.R.Standard = 5
            S.Add(MySt)
            MySt = New SteelStrand
            MySt.SetStrandMM(7.0, MyI, 1.0, "Wire-")
            MySt.R.Standard = 5
            S.Add(MySt)
            MySt = New SteelStrand
            MySt.SetStrandMM(9.0, MyI, 1.0, "Wire-")
            MySt.R.Standard = 5
            S.Add(MySt)
        End Sub
        ''' <summary>
        ''' The diameter is kept as given when UnitSystem is 1, otherwise scaled by the ratio of
        ''' conversion entries 0 and UnitSystem - 1. Example with UnitSystem 1: 0.5 and factor
        ''' 0.76748 give area pi/4 x 0.25 x 0.76748 ≈ 0.1507 and name "0.5 in".
        ''' </summary>
        Public Sub SetStrandInch(ByRef Dinch As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef Aeff As Double)
            Dim MyD As Double = Dinch
            If MyI.UnitSystem = 1 Then
                'lasciare cosi
            Else
                MyD = MyD * (UnitConvert(0).Dx / UnitConvert(MyI.UnitSystem - 1).Dx)
            End If
            R.Diameter = MyD
            ' Area is computed after conversion, so it is in the square of the project's length
            ' unit.
            R.SteelArea = Math.PI / 4 * MyD ^ 2 * Aeff
            R.Name = Math.Round(Dinch, 3) & " in"
            AeffectPercent = Aeff
        End Sub
        ''' <summary>
        ''' Dividing by 10 turns millimetres into centimetres, kept when UnitSystem is 2 and
        ''' otherwise scaled from conversion entry 1. Example: 15.24 gives 1.524 and area pi/4 x
        ''' 2.3226 x 0.76748 ≈ 1.400, while the name rounds to "15.2 mm".
        ''' </summary>
        Public Sub SetStrandMM(ByRef Dmm As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef Aeff As Double)
            Dim MyD As Double = Dmm / 10
            If MyI.UnitSystem = 2 Then
                'lasciare cosi
            Else
                MyD = MyD * (UnitConvert(1).Dx / UnitConvert(MyI.UnitSystem - 1).Dx)
            End If
            R.Diameter = MyD
            R.SteelArea = Math.PI / 4 * MyD ^ 2 * Aeff
            R.Name = Math.Round(Dmm, 1) & " mm"
            AeffectPercent = Aeff
        End Sub
        ''' <summary>
        ''' Same conversion as the overload above, with BaseName1 prefixed to the label.
        ''' </summary>
        Public Sub SetStrandMM(ByRef Dmm As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef Aeff As Double, ByVal BaseName1 As String)
            Dim MyD As Double = Dmm / 10
            If MyI.UnitSystem = 2 Then
                'lasciare cosi
            Else
                MyD = MyD * (UnitConvert(1).Dx / UnitConvert(MyI.UnitSystem - 1).Dx)
            End If
            R.Diameter = MyD
            R.SteelArea = Math.PI / 4 * MyD ^ 2 * Aeff
            R.Name = BaseName1 & Math.Round(Dmm, 1) & " mm"
            AeffectPercent = Aeff
        End Sub
        '*******************************************
        Public Sub PopulateComboBox(ByRef S As List(Of SteelStrand), ByRef C As System.Windows.Forms.ComboBox, ByRef MyStandard As Integer, ByRef OptAddNoSelection As Boolean)
            ' When "Not selected" is added, item indexes no longer match list positions, so
            ' selections map back by name through ReturnMatch.
            C.Items.Clear()
            If OptAddNoSelection Then
                C.Items.Add("Not selected")
            End If
            Dim n As Integer
            ' Code 0 lists every entry regardless of standard.
            If MyStandard = 0 Then
                For n = 0 To S.Count - 1
                    C.Items.Add(S(n).R.Name)
                Next
            Else
                Dim MyOk As Boolean
                For l As Integer = 0 To S.Count - 1
                    MyOk = False
                    ' An entry qualifies if its primary code or any MultStandards code equals
                    ' MyStandard; the 15.2 mm entry (code 2, extras 3 and 4) shows for 2, 3 or 4.
                    If S(l).R.Standard = MyStandard Then MyOk = True
                    If S(l).MultStandards.Count > 0 Then
                        For j As Integer = 0 To S(l).MultStandards.Count - 1
                            If S(l).MultStandards(j) = MyStandard Then MyOk = True
                        Next
                    End If
                    If MyOk Then
                        C.Items.Add(S(l).R.Name)
                    End If
                Next
            End If
        End Sub

        Public Function ReturnMatch(ByRef S As List(Of SteelStrand), ByRef LookForS As String) As SteelStrand
            ' A miss returns a fresh blank SteelStrand rather than Nothing, so a Nothing check
            ' cannot detect it; with duplicate names the first match wins.
            Dim MyS As New SteelStrand
            For n As Integer = 0 To S.Count - 1
                If S(n).R.Name = LookForS Then
                    Return S(n)
                End If
            Next
            Return MyS
        End Function
    End Class
End Module
