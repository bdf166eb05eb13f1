' Converts a helical pile description into a chain of 3D Euler beam elements for a finite-element
' model, plus matching section graphics and depth spans. ListOfPileElementsHelical first builds
' parallel lists of elastic cross-sections and their drawings for each shaft build-up present
' (bare steel, grout, external pipe, both, reinforced concrete). It then cuts the pile length into
' spans, each tagged with an index into those lists, and turns every span into one beam element.
' SortScalarList and addNewLhel order and deduplicate the span break depths. DKlegacyRedim
' separately resizes the per-stage input and result storage of every pile in a footing.
Partial Friend Class FeModelImporter
#Region "Properties"

#End Region
    ''' <summary>
    ''' Appends one graphic to beamSections per span, without clearing it first, and replaces
    ''' outSections. The returned beams, the new outSections entries and the appended graphics share
    ''' one order, so item i of each describes the same span.
    ''' </summary>
    Friend Function ListOfPileElementsHelical(ByRef helical As MOD_Helical.Helical_Anchor, ByRef beamSections As List(Of Graphics3DbeamSection), ByRef pile As MOD_Helical.Helical_Pile, ByRef outSections As List(Of Lsection)) As List(Of FEbeamEuler3D)
        Dim sections As New List(Of Section)
        Dim lSections As New List(Of Lsection)
        Dim beamGraphics As New List(Of Graphics3DbeamSection)
        Dim eFactor As Double
        ' Lengths are scaled by x, areas by x^2 and inertias by x^4. The modulus factor is 1/x^2
        ' for the CGS, FPS and MKS systems and the factor s for any other system.
        If CountryLookup.GeneralInfo().UnitSystem = eAnalysisUnitSystem.CGS Or CountryLookup.GeneralInfo().UnitSystem = eAnalysisUnitSystem.FPS Or CountryLookup.GeneralInfo().UnitSystem = eAnalysisUnitSystem.MKS Then
            eFactor = 1 / CountryLookup.GeneralInfo().x ^ 2
        Else
            eFactor = CountryLookup.GeneralInfo().s
        End If
        Dim lengthPow4 As Double = CountryLookup.GeneralInfo().x ^ 4
        Dim lengthPow2 As Double = CountryLookup.GeneralInfo().x ^ 2
        Dim lengthUnit As Double = CountryLookup.GeneralInfo().x

        'SOIL PILE
        sections.Add(New ElasticSection)
        ' beamGraphics grows in step with sections: every block below adds exactly one of each. A
        ' span's NonHelicalIndex therefore picks both its section and its drawing.
        beamGraphics.Add(getStrutSteelBeam(helical.GetSteelBeamForFEM, Drawing.Color.IndianRed))

        'SET S.BH.E. BEAM USED FOR WPP
        Dim GBH As Double = helical.A * lengthPow2 * CountryLookup.Steel(0).g
        ' The section id passed is sections.Count after the Add, so ids run from 1 while list
        ' positions run from 0. Iy and Iz get the same value, and both sizes are the pipe
        ' diameter, which treats the shaft as round. GBH is area times the steel g value, for
        ' example A=0.01, x=1, g=78.5 gives 0.785.
        sections(sections.Count - 1).inputElastic(sections.Count, helical.A * lengthPow2, helical.E * eFactor, helical.I * lengthPow4, helical.I * lengthPow4, GBH, helical.Dp * lengthUnit, helical.Dp * lengthUnit)
        'SET GROUT PILE

        Dim EBH As Double
        Dim IBH As Double
        Dim GBHgeo As Double
        If pile.ShaftIsGrouted Then
            ' Grout is added as an equivalent area and inertia: the ratio Ec/E times 1000 times
            ' D^2/4 or D^4/64. For example, Ec/E=0.1 and D=0.2 give EBH = 0.1*1000*0.04/4 = 1.
            EBH = (helical.Ec / helical.E) * 1000 * ((pile.ShaftGroutDiameter) ^ 2) / 4
            IBH = (helical.Ec / helical.E) * 1000 * ((pile.ShaftGroutDiameter) ^ 4) / 64
            sections.Add(New ElasticSection)
            ' The drawing shows whichever is wider, the steel pipe or the grout column.
            If helical.Dp > pile.ShaftGroutDiameter Then
                beamGraphics.Add(getStrutSteelBeam(helical.GetSteelBeamForFEM, Drawing.Color.IndianRed))
            Else
                beamGraphics.Add(New Gr3D_Circle(pile.ShaftGroutDiameter * lengthUnit, 0, Drawing.Color.LightGray))
            End If
            ' This weight adds the steel and grout terms, then divides by the product of the first
            ' design section's water height and ProjectInfo.v. A zero in either value makes the
            ' division fail to give a finite number.
            GBHgeo = (helical.A * lengthPow2 * CountryLookup.Steel(0).g + EBH * lengthPow2 * CountryLookup.Concrete(0).g) / (CountryLookup.Project3D.DesignSections(0).Water().Height * CountryLookup.Project3D.DesignSections(0).ProjectInfo.v)
            sections(sections.Count - 1).inputElastic(sections.Count, (helical.A + EBH) * lengthPow2, helical.E * eFactor, (helical.I + IBH) * lengthPow4, (helical.I + IBH) * lengthPow4, GBHgeo, Math.Max(helical.Dp, pile.ShaftGroutDiameter) * lengthUnit, Math.Max(helical.Dp, pile.ShaftGroutDiameter) * lengthUnit)
        End If
        'SET EXTERNAL PIPE

        If helical.HasExternalPipe Then
            sections.Add(New ElasticSection)
            GBHgeo = (helical.A + helical.ExternalPipe.A) * lengthPow2 * CountryLookup.Steel(0).g / (CountryLookup.Project3D.DesignSections(0).Water().Height * CountryLookup.Project3D.DesignSections(0).ProjectInfo.v)
            sections(sections.Count - 1).inputElastic(sections.Count, (helical.A + helical.ExternalPipe.A) * lengthPow2, helical.E * eFactor, (helical.I + helical.ExternalPipe.I) * lengthPow4, (helical.I + helical.ExternalPipe.I) * lengthPow4, GBHgeo, (helical.ExternalPipe.Dp) * lengthUnit, (helical.ExternalPipe.Dp) * lengthUnit)
            beamGraphics.Add(New Gr3D_Circle(helical.ExternalPipe.Dp * lengthUnit, 0, Drawing.Color.IndianRed))
        End If

        'SET EXTERNAL PIPE and GROUT 
        Dim EBHPipe As Double
        Dim IBHPipe As Double
        ' This section is added only when both a pipe and grout exist. Its area and inertia stack
        ' the grout equivalent, the core pipe and the external pipe, and its size is the larger of
        ' grout and pipe diameter.
        If helical.HasExternalPipe And pile.ShaftIsGrouted Then
            EBHPipe = (helical.Ec / helical.E) * 1000 * ((pile.ShaftGroutDiameter) ^ 2) / 4
            IBHPipe = (helical.Ec / helical.E) * 1000 * ((pile.ShaftGroutDiameter) ^ 4) / 64
            sections.Add(New ElasticSection)
            GBHgeo = (helical.A + helical.ExternalPipe.A) * lengthPow2 * CountryLookup.Steel(0).g + EBHPipe * lengthPow2 * CountryLookup.Concrete(0).g
            GBHgeo = GBHgeo / (CountryLookup.Project3D.DesignSections(0).Water().Height * CountryLookup.Project3D.DesignSections(0).ProjectInfo.v)
            sections(sections.Count - 1).inputElastic(sections.Count, (EBHPipe + helical.A + helical.ExternalPipe.A) * lengthPow2, helical.E * eFactor, (IBHPipe + helical.I + helical.ExternalPipe.I) * lengthPow4, (IBHPipe + helical.I + helical.ExternalPipe.I) * lengthPow4, GBHgeo, Math.Max(pile.ShaftGroutDiameter, helical.ExternalPipe.Dp) * lengthUnit, Math.Max(pile.ShaftGroutDiameter, helical.ExternalPipe.Dp) * lengthUnit)
            beamGraphics.Add(New Gr3D_Circle(helical.ExternalPipe.Dp * lengthUnit, 0, Drawing.Color.IndianRed))
        End If
        'SET RC
        Dim ERC As Double
        Dim IRC As Double
        If helical.HasExternalRC Then
            Dim concreteE As Double = CountryLookup.Concrete(helical.RC.ConcMatIndex).E
            ' The area term uses RC.Area, while the inertia treats RC.Height as the diameter of a
            ' circle, (Height^4)/64. Both are scaled by the concrete-to-steel modulus ratio times
            ' 1000, as for grout.
            ERC = (concreteE / helical.E) * 1000 * (helical.RC.Area)
            IRC = (concreteE / helical.E) * 1000 * ((helical.RC.Height) ^ 4) / 64
            sections.Add(New ElasticSection)
            GBHgeo = (helical.A + helical.ExternalPipe.A) * lengthPow2 * CountryLookup.Steel(0).g + ERC * lengthPow2 * CountryLookup.Concrete(0).g
            GBHgeo = GBHgeo / (CountryLookup.Project3D.DesignSections(0).Water().Height * CountryLookup.Project3D.DesignSections(0).ProjectInfo.v)
            sections(sections.Count - 1).inputElastic(sections.Count, (ERC + helical.A) * lengthPow2, helical.E * eFactor, (IRC + helical.I) * lengthPow4, (IRC + helical.I) * lengthPow4, GBHgeo, helical.RC.Height * lengthUnit, helical.RC.Height * lengthUnit)
            beamGraphics.Add(New Gr3D_Circle(helical.RC.Height * lengthUnit, 0, Drawing.Color.LightGray))
            'SET RC ONLY
            If pile.LrcONLY > 0 Then
                sections.Add(New ElasticSection)
                GBHgeo = ERC * lengthPow2 * CountryLookup.Concrete(0).g
                GBHgeo = GBHgeo / (CountryLookup.Project3D.DesignSections(0).Water().Height * CountryLookup.Project3D.DesignSections(0).ProjectInfo.v)
                sections(sections.Count - 1).inputElastic(sections.Count, (ERC) * lengthPow2, helical.E * eFactor, (IRC) * lengthPow4, (IRC) * lengthPow4, GBHgeo, helical.RC.Height * lengthUnit, helical.RC.Height * lengthUnit)
                beamGraphics.Add(New Gr3D_Circle(helical.RC.Height * lengthUnit, 0, Drawing.Color.LightGray))
            End If
        End If
        '-----------CREATE LIST OF HELICAL LENGTHS----------
        ' This subroutine creates a list of linear pile elements that have different cross-sections, 
        ' materials etc
        lSections.Clear()
        ' The branches are tested in order, so a pile with neither pipe nor grout gets one
        ' bare-steel span over Lfree+Lfix even when it has RC.
        If Not helical.HasExternalPipe And Not pile.ShaftIsGrouted Then
            lSections.Add(New Lsection(0, pile.Lfree + pile.Lfix, pile.Lfree + pile.Lfix, 0))
            beamSections.Add(beamGraphics(0))
        ElseIf helical.HasExternalRC Then
            If pile.Lexternal > 0 Then
                If pile.Lexternal >= pile.Lfree + pile.Lfix Then
                    lSections.Add(New Lsection(0, pile.Lfree + pile.Lfix, pile.Lfree + pile.Lfix, 1))
                    beamSections.Add(beamGraphics(1))
                ElseIf pile.LrcONLY <= 0 Then
                    lSections.Add(New Lsection(0, pile.Lexternal, pile.Lexternal, 1))
                    beamSections.Add(beamGraphics(1))
                    lSections.Add(New Lsection(pile.Lexternal, pile.Lfree + pile.Lfix, pile.Lfree + pile.Lfix - pile.Lexternal, 0))
                    beamSections.Add(beamGraphics(0))
                Else
                    lSections.Add(New Lsection(0, pile.LrcONLY, pile.LrcONLY, 2))
                    beamSections.Add(beamGraphics(2))
                    lSections.Add(New Lsection(pile.LrcONLY, pile.Lexternal, pile.Lexternal - pile.LrcONLY, 1))
                    beamSections.Add(beamGraphics(1))
                    lSections.Add(New Lsection(pile.Lexternal, pile.Lfree + pile.Lfix, pile.Lfree + pile.Lfix - pile.Lexternal, 0))
                    beamSections.Add(beamGraphics(0))
                End If
            Else
                lSections.Add(New Lsection(0, pile.Lfree + pile.Lfix, pile.Lfree + pile.Lfix, 0))
                beamSections.Add(beamGraphics(0))
            End If
        ElseIf (helical.HasExternalPipe And Not pile.ShaftIsGrouted) Then
            If pile.Lexternal > 0 Then
                If pile.Lexternal >= pile.Lfree + pile.Lfix Then
                    lSections.Add(New Lsection(0, pile.Lfree + pile.Lfix, pile.Lfree + pile.Lfix, 1))
                    beamSections.Add(beamGraphics(1))
                Else
                    lSections.Add(New Lsection(0, pile.Lexternal, pile.Lexternal, 1))
                    beamSections.Add(beamGraphics(1))
                    lSections.Add(New Lsection(pile.Lexternal, pile.Lfree + pile.Lfix, pile.Lfree + pile.Lfix - pile.Lexternal, 0))
                    beamSections.Add(beamGraphics(0))
                End If
            Else
                lSections.Add(New Lsection(0, pile.Lfree + pile.Lfix, pile.Lfree + pile.Lfix, 0))
                beamSections.Add(beamGraphics(0))
            End If
        ElseIf (Not helical.HasExternalPipe And pile.ShaftIsGrouted) Or (helical.HasExternalPipe And pile.ShaftIsGrouted And pile.Lexternal <= 0) Then
            ' Grout covers from Lfree down to ShaftGrout_Offset above the tip, and the free length
            ' and the offset zone stay bare. For example, Lfree=2, Lfix=10, offset=1 gives [0,2]
            ' 0, [2,11] 1, [11,12] 0.
            If pile.ShaftGrout_Offset > 0 Then
                If pile.Lfree = 0 Then
                    lSections.Add(New Lsection(0, pile.Lfree + pile.Lfix - pile.ShaftGrout_Offset, pile.Lfree + pile.Lfix - pile.ShaftGrout_Offset, 1))
                    beamSections.Add(beamGraphics(1))
                    lSections.Add(New Lsection(pile.Lfree + pile.Lfix - pile.ShaftGrout_Offset, pile.Lfree + pile.Lfix, pile.ShaftGrout_Offset, 0))
                    beamSections.Add(beamGraphics(0))
                Else
                    lSections.Add(New Lsection(0, pile.Lfree, pile.Lfree, 0))
                    beamSections.Add(beamGraphics(0))
                    lSections.Add(New Lsection(pile.Lfree, pile.Lfree + pile.Lfix - pile.ShaftGrout_Offset, pile.Lfix - pile.ShaftGrout_Offset, 1))
                    beamSections.Add(beamGraphics(1))
                    lSections.Add(New Lsection(pile.Lfree + pile.Lfix - pile.ShaftGrout_Offset, pile.Lfree + pile.Lfix, pile.ShaftGrout_Offset, 0))
                    beamSections.Add(beamGraphics(0))
                End If
            Else
                If pile.Lfree = 0 Then
                    lSections.Add(New Lsection(0, pile.Lfree + pile.Lfix, pile.Lfree + pile.Lfix, 1))
                    beamSections.Add(beamGraphics(1))
                Else
                    lSections.Add(New Lsection(0, pile.Lfree, pile.Lfree, 0))
                    beamSections.Add(beamGraphics(0))
                    lSections.Add(New Lsection(pile.Lfree, pile.Lfree + pile.Lfix, pile.Lfix, 1))
                    beamSections.Add(beamGraphics(1))
                End If
            End If
        ElseIf pile.Lexternal >= pile.Lfree + pile.Lfix Then
            If pile.ShaftGrout_Offset > 0 Then
                If pile.Lfree = 0 Then
                    lSections.Add(New Lsection(0, pile.Lfree + pile.Lfix - pile.ShaftGrout_Offset, pile.Lfree + pile.Lfix - pile.ShaftGrout_Offset, 3))
                    beamSections.Add(beamGraphics(3))
                    lSections.Add(New Lsection(pile.Lfree + pile.Lfix - pile.ShaftGrout_Offset, pile.Lfree + pile.Lfix, pile.ShaftGrout_Offset, 2))
                    beamSections.Add(beamGraphics(2))
                Else
                    lSections.Add(New Lsection(0, pile.Lfree, pile.Lfree, 0))
                    beamSections.Add(beamGraphics(0))
                    lSections.Add(New Lsection(pile.Lfree, pile.Lfree + pile.Lfix - pile.ShaftGrout_Offset, pile.Lfix - pile.ShaftGrout_Offset, 3))
                    beamSections.Add(beamGraphics(3))
                    lSections.Add(New Lsection(pile.Lfree + pile.Lfix - pile.ShaftGrout_Offset, pile.Lfree + pile.Lfix, pile.ShaftGrout_Offset, 2))
                    beamSections.Add(beamGraphics(2))
                End If
            Else
                If pile.Lfree = 0 Then
                    lSections.Add(New Lsection(0, pile.Lfree + pile.Lfix, pile.Lfree + pile.Lfix, 3))
                    beamSections.Add(beamGraphics(3))
                Else
                    ' When the pipe covers the whole pile and no offset is set, the free length
                    ' uses the pipe-only section and only the fixed length gets pipe plus grout.
                    lSections.Add(New Lsection(0, pile.Lfree, pile.Lfree, 2))
                    beamSections.Add(beamGraphics(2))
                    lSections.Add(New Lsection(pile.Lfree, pile.Lfree + pile.Lfix, pile.Lfix, 3))
                    beamSections.Add(beamGraphics(3))
                End If
            End If
        Else
            ' A pipe that ends partway down is handled with break depths. Each interval is
            ' classified by its midpoint, so the grout and pipe limits need no fixed order.
            Dim depths As New List(Of Double)
            addNewLhel(depths, 0)
            addNewLhel(depths, pile.Lfree)
            addNewLhel(depths, pile.Lfree + pile.Lfix - pile.ShaftGrout_Offset)
            addNewLhel(depths, Math.Min(pile.Lexternal, pile.Lfree + pile.Lfix))
            addNewLhel(depths, pile.Lfree + pile.Lfix)
            'Sort depths, from top to bottom
            depths = SortScalarList(0, depths)
            For jj1 = 0 To depths.Count - 2
                ' Midpoints from that example are 1, 3.5, 8 and 11.5. They give cases 2 (pipe
                ' only), 3 (pipe and grout), 1 (grout only) and 0 (bare steel).
                Dim jjZSame As Boolean = ((pile.Lfree <= (depths(jj1 + 1) + depths(jj1)) / 2) And ((depths(jj1 + 1) + depths(jj1)) / 2 <= pile.Lfree + pile.Lfix - pile.ShaftGrout_Offset))
                Dim jjHasExRC As Boolean = ((depths(jj1 + 1) + depths(jj1)) / 2 <= pile.Lexternal)
                Dim CaseH As Integer = 0
                If jjHasExRC And jjZSame Then CaseH = 3
                If jjHasExRC And Not jjZSame Then CaseH = 2
                If jjZSame And Not jjHasExRC Then CaseH = 1
                ' The deeper depth is passed first here, unlike the other branches, and the loop
                ' below reorders the two bounds.
                lSections.Add(New Lsection(depths(jj1 + 1), depths(jj1), depths(jj1 + 1) - depths(jj1), CaseH))
                beamSections.Add(beamGraphics(CaseH))
            Next
        End If

        ' outSections always holds the smaller depth as the first bound, whichever order the span
        ' was built with. The increment and section index are kept unchanged.
        outSections = New List(Of Lsection)
        For i1 = 0 To lSections.Count - 1
            'first the min
            Dim LD0, LD1 As Double
            If lSections(i1).UpperBound > lSections(i1).LowerBound Then
                LD0 = lSections(i1).LowerBound
                LD1 = lSections(i1).UpperBound
            Else
                LD0 = lSections(i1).UpperBound
                LD1 = lSections(i1).LowerBound

            End If
            outSections.Add(New Lsection(LD0, LD1, lSections(i1).Increment, lSections(i1).NonHelicalIndex))
        Next
        Dim outList As New List(Of FEbeamEuler3D)
        Dim nodesI As Integer = -1
        Dim nodesJ, nodesK As FEnode3D
        ' Beams are built from lSections in their build order, not sorted by depth, so they follow
        ' the span order chosen by the branch above.
        For Each jjj In lSections
            Dim jjjSec As Section = sections(jjj.NonHelicalIndex)
            lengthPow4 = CountryLookup.Project3D.GeneralInfo.x ^ 4
            lengthPow2 = CountryLookup.Project3D.GeneralInfo.x ^ 2
            lengthUnit = CountryLookup.Project3D.GeneralInfo.x
            If CountryLookup.Project3D.GeneralInfo.UnitSystem = eAnalysisUnitSystem.CGS Then
                eFactor = 1 / CountryLookup.Project3D.GeneralInfo.x ^ 2
            Else
                eFactor = CountryLookup.Project3D.GeneralInfo.s
            End If
            Dim jjjE As Double = CType(jjjSec.getE(), Double)
            ' The shear modulus is taken as E/2.6 for every section, for example E=200000 gives G
            ' of about 76923.
            Dim jjjG As Double = jjjE / 2.6
            Dim jjjIy As Double = CType(jjjSec.getIy(), Double)
            Dim jjjIz As Double = CType(jjjSec.GetIz(), Double)
            Dim jjjA As Double = CType(jjjSec.getA(), Double)
            ' RH combines the two inertias as sqrt(Iy^2+Iz^2). With equal inertias this is
            ' Iy*sqrt(2).
            Dim RH As Double = Math.Sqrt(jjjIy ^ 2 + jjjIz ^ 2)
            Dim eulerBeam As FEbeamEuler3D = New FEbeamEuler3D(nodesI, nodesJ, nodesK, jjjA, jjjE, jjjG, jjjIy, jjjIz, RH, 0, 0)
            ' Mass per element uses the first concrete g value for every span, including
            ' bare-steel spans.
            eulerBeam.Mass = jjjA * CountryLookup.Project3D.Concrete(0).g
            outList.Add(eulerBeam)
        Next
        Return outList
    End Function

    ''' <summary>
    ''' This is an insertion sort by distance from origin, |v-origin|, done on a copy, so the list
    ''' passed in is left unchanged. Using &lt;= keeps equal distances in input order. With origin
    ''' 0, the list 5,-1,3 becomes -1,3,5.
    ''' </summary>
    Public Function SortScalarList(ByRef origin As Double, ByRef values As List(Of Double)) 'SORTS FROM TOP TO BOTTOM
        Dim j As Integer

        Dim tmp, tmp0 As Double

        Dim ShiraDou As List(Of Double)
        ShiraDou = New List(Of Double)

        For i = 0 To values.Count - 1
            ShiraDou.Add(values(i))
        Next

        For i = 1 To ShiraDou.Count - 1
            ' values(i) still equals ShiraDou(i) here, because earlier passes only write to
            ' positions below i.
            tmp0 = Math.Sqrt((values(i) - origin) ^ 2)
            tmp = ShiraDou(i)
            j = i - 1
            Do While j >= 0
                ' Shifting stops at the first earlier item that is no farther from origin, which
                ' keeps the sort stable.
                If Math.Sqrt((ShiraDou(j) - origin) ^ 2) <= tmp0 Then Exit Do
                ShiraDou(j + 1) = ShiraDou(j)
                j = j - 1
            Loop
            ShiraDou(j + 1) = tmp
        Next i

        Return ShiraDou

    End Function
    ''' <summary>
    ''' Adds a depth only when no existing entry lies within 1e-6 of it, so repeated limits such as
    ''' Lfree=0 alongside 0 give no zero-length span.
    ''' </summary>
    Public Sub addNewLhel(depths As List(Of Double), depth As Double)
        'SCAN THE LIST OF LHEL
        For i1 = 0 To depths.Count - 1
            If Math.Abs(depths(i1) - depth) < 0.000001 Then Exit Sub
        Next
        depths.Add(depth)
    End Sub

    ''' <summary>
    ''' For every pile in the footing, result and input arrays are resized to the global Nstages
    ''' before values can be written into them.
    ''' </summary>
    Friend Sub DKlegacyRedim(ByRef Fo As FootingModule.Footing)
        'B5. REDIM NULL RESULT MATRICES TO ALLOW IMPORT OF RESULTS OUTSIDE OF DeepEX2
        Dim StagesNlist As Integer = Nstages
        For i = 0 To Fo.Piles.Count() - 1
            ' Tip-plate results are resized first, then pile input data (passing True), then
            ' element results sized by the element's plate count.
            Fo.Piles(i).Element.MyRes.MyTipPlate.RedimStages(StagesNlist) 'multiple stages
            Fo.Piles(i).Element.MyPile.Redim_InputDataNstages(StagesNlist, True)
            Fo.Piles(i).Element.MyPile.IsNotRedundant = True
            Dim NPlates As Integer = Fo.Piles(i).Element.nPlates()
            Fo.Piles(i).Element.MyRes.Redim_ResultsNstages(StagesNlist, False, NPlates)
            ' The loop includes index Nstages itself, so both IsActive arrays must accept
            ' Nstages+1 entries. Each pile's stage activity is copied from the footing's.
            For stage1 = 0 To StagesNlist
                Fo.Piles(i).Element.MyRes.IsActive(stage1) = Fo.IsActive(stage1)
            Next
        Next
    End Sub

End Class
