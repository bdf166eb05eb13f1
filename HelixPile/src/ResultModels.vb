''' <summary>
''' Holds pile result records on three levels and the steps that combine, save and tabulate them.
''' NodeResult is one point's displacements, strains and score. StageResult keeps the node list of
''' one stage and folds it into a stage maximum with PassToMaxFromOtherNode. OwnerResult keeps one
''' owner's stages and folds the stage maxima into its own maximum, so StageResult.SetMaxResults
''' must run before OwnerResult.SetMax and before any max table is built. Each level writes nested
''' XML elements and reads them back by element name, and GenerateResultArray and GetResultYaxis
''' share one index for a graph's data and axis title.
''' </summary>
Module ResultModels
    ''' <summary>
    ''' Κλάση που αντιστοιχεί αποτελέσματα ελέγχου στους κόμβους για συγκεκριμένο slice πχ (dxyz, dy, dz κλπ)
    ''' και περιλαμβάνονται όλοι οι κόμβοι του λογικού φορέα 
    ''' </summary>
    Public Class OwnerResult
        ''' <summary>
        ''' Shared across all OwnerResult instances; no code in this file reads or writes it.
        ''' </summary>
        Public Shared IsEnabled As Boolean
        ''' <summary>
        ''' Shared across all instances; the ColorCodings enum below is what this value selects.
        ''' </summary>
        Public Shared SharedCounter As Integer
        Public Const SlotZero As Integer = 0
        Public Const SlotOne As Integer = 1
        Public Const SlotTwo As Integer = 2
        Public Const SlotThree As Integer = 3
        Public Const SlotFour As Integer = 4
        Public Const SlotFive As Integer = 5
        Public Const SlotSix As Integer = 6
        ''' <summary>
        ''' One StageResult per analysed stage, searched by StageIndex; list order sets the column
        ''' order of GenerateTableWithMaxResultsAllStages.
        ''' </summary>
        Public RES As New List(Of StageResult)
        ''' <summary>
        ''' -1 marks an owner type not yet set; ReturnMatch needs both this and TAG_OWNER to match.
        ''' </summary>
        Public OWNER_TYPE As Integer = -1
        Public Const ChannelZero As Integer = 0
        Public Const ChannelOne As Integer = 1
        Public Const ChannelTwo As Integer = 2
        Public OwnerNameRef As String
        Public TAG_OWNER As String
        Public TAG_OWNER2 As String
        ''' <summary>
        ''' Saved and loaded through its own WriteToXML/ReadXML under the "MyRef" element.
        ''' </summary>
        Public MyRef As New PairItemModule.PairItemSelection
        ''' <summary>
        ''' Filled by SetMax from the stage maxima; stays a blank NodeResult until then.
        ''' </summary>
        Public MaxResults As NodeResult = New NodeResult
        Public MAT_TYPE As Integer
        Public DiamDX As Double
        ''' <summary>
        ''' Largest DamageLengthProduct over all stages, floored at 0; set by SetMax or
        ''' SetMaxDamageLength.
        ''' </summary>
        Public MaxDamageLengthProduct As Double
        ''' <summary>
        ''' Only GenerateTableWithMaxDamageCostsList reads these; WriteToXML and ReadXML do not
        ''' carry them, so after a reload they are 0 until set again.
        ''' </summary>
        Public DamageCost2, DamageReplacementCost2, DisruptionCost2 As Double

        ''' <summary>
        ''' Linear search for the first stage whose StageIndex equals sindex; returns Nothing for an
        ''' empty list, a Nothing list or no match.
        ''' </summary>
        Public Function ReturnSetOnStage(ByRef sindex As Integer) As StageResult
            If RES Is Nothing Then Return Nothing
            If RES.Count = 0 Then Return Nothing
            For Each p In RES
                If p.StageIndex = sindex Then
                    Return p
                End If
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' Same lookup as ReturnSetOnStage but by position: the first stage with a matching
        ''' StageIndex wins, and no match gives Nothing.
        ''' </summary>
        Public Function ReturnStageResults(ByRef sindexINDEX As Integer) As StageResult
            If RES Is Nothing Then Return Nothing
            If RES.Count = 0 Then Return Nothing
            For ip = 0 To RES.Count - 1
                If RES(ip).StageIndex = sindexINDEX Then Return RES(ip)
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' Returns the first owner whose TAG_OWNER equals TAG, ignoring OWNER_TYPE; a Nothing list
        ''' or no match gives Nothing.
        ''' </summary>
        Public Shared Function ReturnFromTagOwner(ByRef TAG As String, ByRef LIST As List(Of OwnerResult)) As OwnerResult
            If LIST Is Nothing Then Return Nothing
            For Each p In LIST
                If p.TAG_OWNER = TAG Then Return p
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' Writes a wrapper element carrying ID and, inside it, one "LineResults3DLIST" element per
        ''' owner; ReadXMLlist only picks up that child name, so it must stay the same on both
        ''' sides.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef w As Xml.XmlWriter, ByRef LIST As List(Of OwnerResult), ByRef ID As String, Optional ByRef GENNAME As String = "LineResults3DLIST")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)
            If LIST IsNot Nothing Then
                ' Starts at -1 so the first owner gets ID 0; the integer becomes the string ID
                ' through implicit conversion.
                Dim z As Integer = -1
                For Each p In LIST
                    z += 1
                    Call p.WriteToXML(w, z, "LineResults3DLIST")
                Next
            End If
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Always replaces LIST with a new list, so the caller's previous list is dropped even when
        ''' c holds no matching elements.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef c As Xml.XmlNodeList, ByRef LIST As List(Of OwnerResult))
            LIST = New List(Of OwnerResult)
            For Each nn As Xml.XmlNode In c
                Select Case nn.LocalName
                    ' Each matching element gives a fresh OwnerResult filled from its children;
                    ' other element names are skipped.
                    Case "LineResults3DLIST" : Dim d As New OwnerResult : d.ReadXML(nn.ChildNodes) : LIST.Add(d)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Writes the scalar fields, MyRef, one "LineResults3D" child per stage, and then the
        ''' maximum record; ReadXML matches children by name, so their order in the file does not
        ''' matter.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "LineResults3D")
            'dont write elements that are refered by this class
            w.WriteStartElement(GENNAME)
            'restore the element that you want, might not be 1 to 1 relation so restore by storing in a list
            w.WriteAttributeString("ID", ID)
            'or use in this section the unique identifiers that are needed to identify it like OWNER_TYPE TAG_OWNER
            w.WriteElementString("OWNER_TYPE", OWNER_TYPE)
            w.WriteElementString("TAG_OWNER", TAG_OWNER) '(πχ το TAG του LINESet για ένα κορμό) ή το πραγματικό TAG του στοιχείου ράβδου πχ B3 ή Column on A
            w.WriteElementString("TAG_OWNER2", TAG_OWNER2)
            MyRef.WriteToXML(w, "MyRef", "MyRef")
            w.WriteElementString("OwnerNameRef", OwnerNameRef)
            w.WriteElementString("DiamDX", DiamDX)
            w.WriteElementString("MAT_TYPE", MAT_TYPE)
            w.WriteElementString("MaxDamageLengthProduct", MaxDamageLengthProduct)
            ' Stage IDs are written as 0, 1, 2… by list position, not by StageIndex; StageIndex is
            ' saved inside each stage element.
            If RES IsNot Nothing Then
                Dim z As Integer = -1
                For Each p In RES
                    z += 1
                    p.WriteToXML(w, z, "LineResults3D")
                Next
            End If
            If MaxResults IsNot Nothing Then MaxResults.WriteToXML(w, "MaxResults", "ResultsMax")
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Rebuilds RES from scratch, so stages are not merged with ones already in memory.
        ''' </summary>
        Public Sub ReadXML(ByRef c As Xml.XmlNodeList)
            ' Numeric fields take InnerText through implicit conversion, so text that is not a
            ' number throws here.
            RES = New List(Of StageResult)
            For Each nn As Xml.XmlNode In c
                Select Case nn.LocalName
                    ' Numeric fields below take InnerText through implicit conversion, so text
                    ' that is not a number throws here.
                    Case "OWNER_TYPE" : OWNER_TYPE = nn.InnerText
                    Case "TAG_OWNER" : TAG_OWNER = nn.InnerText
                    Case "TAG_OWNER2" : TAG_OWNER2 = nn.InnerText
                    Case "MyRef" : MyRef.ReadXML(nn.ChildNodes)
                    Case "LineResults3D" : Dim d As New StageResult : d.ReadXML(nn.ChildNodes) : RES.Add(d)
                    Case "OwnerNameRef" : OwnerNameRef = nn.InnerText
                    Case "DiamDX" : DiamDX = nn.InnerText
                    Case "MAT_TYPE" : MAT_TYPE = nn.InnerText
                    Case "MaxDamageLengthProduct" : MaxDamageLengthProduct = nn.InnerText
                    Case "MaxResults" : MaxResults = New NodeResult
                        MaxResults.ReadXML(nn.ChildNodes)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Finds the first owner whose TAG_OWNER equals Tag and whose OWNER_TYPE equals OwnerType;
        ''' a Nothing or empty list, or no match, gives Nothing.
        ''' </summary>
        Public Shared Function ReturnMatch(ByRef LINERES As List(Of OwnerResult), ByRef Tag As String, ByRef OwnerType As Integer) As OwnerResult
            If LINERES Is Nothing Then Return Nothing
            If LINERES.Count = 0 Then Return Nothing
            For Each p In LINERES
                ' Evaluates as (TAG_OWNER = Tag) = True, so it is a plain tag equality combined
                ' with the type test.
                If p.TAG_OWNER = Tag = True And p.OWNER_TYPE = OwnerType Then
                    Return p
                End If
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' Starts from a blank NodeResult and a 0 product each time, so repeated calls do not keep
        ''' values from earlier runs; an empty RES leaves both blank.
        ''' </summary>
        Public Sub SetMax()
            MaxResults = New NodeResult
            MaxDamageLengthProduct = 0
            For Each p In RES
                ' Merges each stage's maximum, not its nodes, so every stage's SetMaxResults must
                ' have run first.
                StageResult.PassToMaxFromOtherNode(MaxResults, p.MaxResults)
                MaxDamageLengthProduct = Math.Max(MaxDamageLengthProduct, p.DamageLengthProduct)
            Next
        End Sub
        ''' <summary>
        ''' Builds an 11-row string table: column 0 holds row labels, column 1 units, then one
        ''' column per stage in RES order, then a final "MAX" column from this owner's MaxResults.
        ''' </summary>
        Public Function GenerateTableWithMaxResultsAllStages(ByRef projectInfo As ProjectInfoHelper.ProjectInfo2) As String(,)
            ' Two stages give FinalColumn 4 and columns 0 to 4: labels, units, stage 0, stage 1
            ' and MAX.
            Dim FinalColumn As Integer = RES.Count + 2
            Dim TB(10, FinalColumn) As String
            Dim Col As Integer = 0
            TB(0, Col) = "Parameter"
            TB(1, Col) = GeometryHelpers.ConfigTextTen & "Dxyz"
            TB(2, Col) = GeometryHelpers.ConfigTextTen & "Dxy"
            TB(3, Col) = ChrW(916) & "z"
            TB(4, Col) = GeometryHelpers.ConfigTextTen & "DX"
            TB(5, Col) = GeometryHelpers.ConfigTextTwelve & "Ex.10ˆ3"
            TB(6, Col) = GeometryHelpers.ConfigTextNine & "Exz.10ˆ3"
            TB(7, Col) = GeometryHelpers.ConfigTextNine & "Ez.10ˆ3"
            TB(8, Col) = GeometryHelpers.ConfigTextNine & "Exz.10ˆ3"
            TB(9, Col) = "Score"
            TB(10, Col) = "Rod Damage"
            Col += 1
            TB(0, Col) = "Value"
            TB(1, Col) = projectInfo.Finish
            TB(2, Col) = projectInfo.Finish
            TB(3, Col) = projectInfo.Finish
            TB(4, Col) = projectInfo.Finish
            TB(5, Col) = GeometryHelpers.ConfigTextFifteen & "Ex.10ˆ3" & GeometryHelpers.ConfigTextTwelve
            TB(6, Col) = "x 10-3"
            TB(7, Col) = "x 10-3"
            TB(8, Col) = "x 10-3"
            TB(9, Col) = ""
            TB(10, Col) = ""
            ' Stage columns are numbered 0, 1, 2… by position in RES, not by StageIndex.
            Dim CountSTG As Integer = -1
            For Each P In RES
                Col += 1
                CountSTG += 1
                ' Numbers assigned to the String array become text through implicit conversion.
                TB(0, Col) = CountSTG
                ' Lengths are rounded to projectInfo.Alignment + 1 decimals, e.g. Alignment 2
                ' gives 3 decimals; Math.Round rejects a digit count outside 0 to 15.
                TB(1, Col) = Math.Round(P.MaxResults.Dxyz, projectInfo.Alignment + 1)
                TB(2, Col) = Math.Round(P.MaxResults.Dxy, projectInfo.Alignment + 1)
                TB(3, Col) = Math.Round(P.MaxResults.Displacement.Z, projectInfo.Alignment + 1)
                TB(4, Col) = Math.Round(P.MaxResults.AxialDX, projectInfo.Alignment + 1)
                ' Strains are scaled by factors from BinaryResources before rounding; the axial
                ' row uses a different factor and rounding from the shear rows.
                TB(5, Col) = Math.Round(P.MaxResults.StrainAxial * BinaryResources.GetDouble(320), 1)
                TB(6, Col) = Math.Round(P.MaxResults.ShearStrainCOMB * BinaryResources.GetDouble(88), 3) 'x10-3
                TB(7, Col) = Math.Round(P.MaxResults.ShearStrainZ * BinaryResources.GetDouble(88), 3) 'x.10-3
                TB(8, Col) = Math.Round(P.MaxResults.ShearStrainH * BinaryResources.GetDouble(88), 3) 'x.10-3
                TB(9, Col) = Math.Round(P.MaxResults.CategoryScore, 3)
            Next
            'Adding MAX FOR ALL STAGES
            Col += 1
            ' Row 10 ("Rod Damage") is filled only in this column; the stage columns leave it as
            ' Nothing.
            TB(0, Col) = "MAX"
            TB(1, Col) = Math.Round(MaxResults.Dxyz, projectInfo.Alignment + 1)
            TB(2, Col) = Math.Round(MaxResults.Dxy, projectInfo.Alignment + 1)
            TB(3, Col) = Math.Round(MaxResults.Displacement.Z, projectInfo.Alignment + 1)
            TB(4, Col) = Math.Round(MaxResults.AxialDX, projectInfo.Alignment + 1)
            TB(5, Col) = Math.Round(MaxResults.StrainAxial * BinaryResources.GetDouble(320), 1)
            TB(6, Col) = Math.Round(MaxResults.ShearStrainCOMB * BinaryResources.GetDouble(88), 3) 'x10-3
            TB(7, Col) = Math.Round(MaxResults.ShearStrainZ * BinaryResources.GetDouble(88), 3) 'x.10-3
            TB(8, Col) = Math.Round(MaxResults.ShearStrainH * BinaryResources.GetDouble(88), 3) 'x.10-3
            TB(9, Col) = Math.Round(MaxResults.CategoryScore, 3)
            ' Reads MaxDamageLengthProduct as last set by SetMax or SetMaxDamageLength.
            TB(10, Col) = Math.Round(MaxDamageLengthProduct, 2)
            Return TB
        End Function
        ''' <summary>
        ''' Sets the score of every node in every stage; the stage and owner maxima keep their old
        ''' scores until SetMaxResults and SetMax run again.
        ''' </summary>
        Public Sub ResetCategorieScoreToVal(ByRef val As Double)
            For Each p As StageResult In RES
                p.ResetCategorieScoreToVal(val)
            Next
        End Sub
        ''' <summary>
        ''' Updates only the damage-length maximum and leaves MaxResults untouched, unlike SetMax.
        ''' </summary>
        Public Sub SetMaxDamageLength()
            MaxDamageLengthProduct = 0
            For Each p As StageResult In RES
                MaxDamageLengthProduct = Math.Max(MaxDamageLengthProduct, p.DamageLengthProduct)
            Next
        End Sub
        ''' <summary>
        ''' Returns positions in LISTt, ordered from the largest MaxDamageLengthProduct down; owners
        ''' with a product of 0 or below are left out, a Nothing or empty list gives Nothing, and no
        ''' positive product gives an empty list.
        ''' </summary>
        Public Shared Function ReturnListIndexMostCritical(ByRef LISTt As List(Of OwnerResult), Optional N_Max As Integer = -1) As List(Of Integer)
            If LISTt Is Nothing Then Return Nothing
            If LISTt.Count = 0 Then Return Nothing
            Dim OUTLIST As New List(Of Integer)
            Dim NEWLIST As New List(Of GraphDrawing2.DataPoint)
            For i = 0 To LISTt.Count - 1
                ' Each candidate keeps its list position in X and its product in Y, so positions
                ' survive the sort.
                If LISTt(i).MaxDamageLengthProduct > 0 Then
                    Dim p As New GraphDrawing2.DataPoint With {.X = i, .Y = LISTt(i).MaxDamageLengthProduct}
                    NEWLIST.Add(p)
                End If
            Next
            ' With SwapDpoints exchanging the pair, this exchange sort moves the largest Y to the
            ' front, e.g. products 0, 5, 2, 9 give candidates (1,5), (2,2), (3,9) and the result
            ' 3, 1, 2.
            If NEWLIST.Count > 1 Then
                For i = 0 To NEWLIST.Count - 2
                    For j = i + 1 To NEWLIST.Count - 1
                        If NEWLIST(j).Y > NEWLIST(i).Y Then
                            GeometryHelpers.SwapDpoints(NEWLIST(j), NEWLIST(i))
                        End If
                    Next
                Next
                ' When N_Max is positive, entries past position N_Max in the sorted list are
                ' removed from the tail; 0 or the default -1 keeps all of them.
                If N_Max > 0 Then
                    For k = NEWLIST.Count - 1 To N_Max + 1 Step -1
                        NEWLIST.RemoveAt(k)
                    Next
                End If
                ' X holds an integer position, so CInt gives it back exactly.
                For i = 0 To NEWLIST.Count - 1
                    OUTLIST.Add(CInt(NEWLIST(i).X))
                Next
            ElseIf NEWLIST.Count = 1 Then
                OUTLIST.Add(CInt(NEWLIST(0).X))
            End If
            Return OUTLIST
        End Function
        ''' <summary>
        ''' Builds an 11-row table with column 0 for labels, column 1 for units and one column per
        ''' owner, headed by OwnerNameRef; it reads each owner's MaxResults, so SetMax must have run
        ''' for each, and a Nothing list throws.
        ''' </summary>
        Public Shared Function GenerateTableWithMaxResultsList(ByRef LISTc As List(Of OwnerResult),
                                                               ByRef projectInfo As ProjectInfoHelper.ProjectInfo2) As String(,)
            ' Three owners give FinalColumn 4 and columns 0 to 4.
            Dim FinalColumn As Integer = LISTc.Count + 1
            Dim TB(10, FinalColumn) As String
            Dim Col As Integer = 0
            TB(0, Col) = "Tag"
            TB(1, Col) = GeometryHelpers.ConfigTextTen & "Dxyz"
            TB(2, Col) = GeometryHelpers.ConfigTextTen & "Dxy"
            TB(3, Col) = ChrW(916) & "z"
            TB(4, Col) = GeometryHelpers.ConfigTextTen & "DX"
            TB(5, Col) = GeometryHelpers.ConfigTextTwelve & "Ex.10ˆ3"
            TB(6, Col) = GeometryHelpers.ConfigTextNine & "Exz.10ˆ3"
            TB(7, Col) = GeometryHelpers.ConfigTextNine & "Ez.10ˆ3"
            TB(8, Col) = GeometryHelpers.ConfigTextNine & "Exz.10ˆ3"
            TB(9, Col) = "Score"
            TB(10, Col) = "Rod Damage"
            Col += 1
            TB(0, Col) = "Value"
            TB(1, Col) = projectInfo.Finish
            TB(2, Col) = projectInfo.Finish
            TB(3, Col) = projectInfo.Finish
            TB(4, Col) = projectInfo.Finish
            TB(5, Col) = GeometryHelpers.ConfigTextFifteen & "Ex.10ˆ3" & GeometryHelpers.ConfigTextTwelve
            TB(6, Col) = "x 10-3"
            TB(7, Col) = "x 10-3"
            TB(8, Col) = "x 10-3"
            TB(9, Col) = ""
            TB(10, Col) = ""
            Dim CountLNS As Integer = -1
            For Each P In LISTc
                Col += 1
                CountLNS += 1
                ' The header is the owner's display name, not its TAG_OWNER.
                TB(0, Col) = P.OwnerNameRef
                TB(1, Col) = Math.Round(P.MaxResults.Dxyz, projectInfo.Alignment + 1)
                TB(2, Col) = Math.Round(P.MaxResults.Dxy, projectInfo.Alignment + 1)
                TB(3, Col) = Math.Round(P.MaxResults.Displacement.Z, projectInfo.Alignment + 1)
                TB(4, Col) = Math.Round(P.MaxResults.AxialDX, projectInfo.Alignment + 1)
                TB(5, Col) = Math.Round(P.MaxResults.StrainAxial * BinaryResources.GetDouble(320), 1)
                TB(6, Col) = Math.Round(P.MaxResults.ShearStrainCOMB * BinaryResources.GetDouble(88), 3) 'x10-3
                TB(7, Col) = Math.Round(P.MaxResults.ShearStrainZ * BinaryResources.GetDouble(88), 3) 'x.10-3
                TB(8, Col) = Math.Round(P.MaxResults.ShearStrainH * BinaryResources.GetDouble(88), 3) 'x.10-3
                TB(9, Col) = Math.Round(P.MaxResults.CategoryScore, 3)
                TB(10, Col) = Math.Round(P.MaxDamageLengthProduct, 3)
            Next
            Return TB
        End Function
        ''' <summary>
        ''' Builds a 7-row table of score, damage product and the three cost fields per owner, plus
        ''' their sum in the last row; the cost fields must be set beforehand because they are not
        ''' loaded from XML.
        ''' </summary>
        Public Shared Function GenerateTableWithMaxDamageCostsList(ByRef LISTc As List(Of OwnerResult),
                                                              ByRef projectInfo As ProjectInfoHelper.ProjectInfo2) As String(,)
            Dim FinalColumn As Integer = LISTc.Count + 1
            Dim TB(6, FinalColumn) As String
            Dim Col As Integer = 0
            TB(0, Col) = "Tag"
            TB(1, Col) = "Score"
            TB(2, Col) = "Rod Damage"
            TB(3, Col) = "TENS "
            TB(4, Col) = "COMP "
            TB(5, Col) = "BUCK"
            TB(6, Col) = "T+C+B"
            ' Takes the currency code from the first cost input, so at least one entry must exist
            ' or this line throws.
            Dim myDEsCode As String = CountryLookup.Project3D.CostInputs(0).CUR.DES
            Col += 1
            TB(0, Col) = ""
            TB(1, Col) = ""
            TB(2, Col) = ""
            ' Each cost unit label joins UNIT_OF_MOMENT, the currency code and "(kNm)".
            TB(3, Col) = UNIT_OF_MOMENT & myDEsCode & "(kNm)"
            TB(4, Col) = UNIT_OF_MOMENT & myDEsCode & "(kNm)"
            TB(5, Col) = UNIT_OF_MOMENT & myDEsCode & "(kNm)"
            TB(6, Col) = UNIT_OF_MOMENT & myDEsCode & "(kNm)"
            Dim CountLNS As Integer = -1
            For Each P In LISTc
                Col += 1
                CountLNS += 1
                TB(0, Col) = P.OwnerNameRef
                TB(1, Col) = Math.Round(P.MaxResults.CategoryScore, 3)
                TB(2, Col) = Math.Round(P.MaxDamageLengthProduct, 3)
                TB(3, Col) = Math.Round(P.DamageCost2, 2)
                TB(4, Col) = Math.Round(P.DamageReplacementCost2, 2)
                TB(5, Col) = Math.Round(P.DisruptionCost2, 2)
                ' The total is summed before rounding and kept to 3 decimals, while the single
                ' costs are rounded to 2.
                TB(6, Col) = Math.Round(P.DamageCost2 + P.DamageReplacementCost2 + P.DisruptionCost2, 3)
            Next
            Return TB
        End Function


    End Class
    ''' <summary>
    ''' Κλάση που αντιστοιχεί στα αποτελέσματα ελέγχου στάσης στους κόμβους του φορέα με δεδομένο TAG, για ΕΝΑ STAGE
    ''' Για παράδειγμα έχουμε αποτελέσματα ελέγχου από ανάλυση με βήμα move_1,0.25,0.50,0.75,1,1.25,... κτλ
    ''' Τότε για το TAG = STORY_0, θα υπάρχει αντικείμενο αποτελεσμάτων NodeResult για κάθε Κόμβο που περιέχεται στο λογιικό φορέα και για κάθε STAGE Up
    ''' </summary>
    Public Class StageResult
        ''' <summary>
        ''' Matched by ReturnSetOnStage and ReturnStageResults; it is the stage's identity, not its
        ''' list position.
        ''' </summary>
        Public StageIndex As Integer
        Public RES As New List(Of NodeResult)
        ''' <summary>
        ''' Filled by SetMaxResults; OwnerResult.SetMax reads it.
        ''' </summary>
        Public MaxResults As New NodeResult
        ''' <summary>
        ''' Folded into OwnerResult.MaxDamageLengthProduct by SetMax and SetMaxDamageLength.
        ''' </summary>
        Public DamageLengthProduct As Double
        Public DamageCost As Double
        Public DamageReplacementCost As Double
        Public DisruptionCost As Double
        ''' <summary>
        ''' Folds every node into a fresh record, so an empty or Nothing RES leaves a blank
        ''' NodeResult with zero values.
        ''' </summary>
        Public Sub SetMaxResults()
            MaxResults = New NodeResult
            If RES IsNot Nothing Then
                For Each p As NodeResult In RES
                    PassToMaxFromOtherNode(MaxResults, p)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Merges otherM into OwnM in place, field by field, so OwnM ends up holding the largest
        ''' value of each quantity, not the values of any single node.
        ''' </summary>
        Public Shared Sub PassToMaxFromOtherNode(ByRef OwnM As NodeResult, ByRef otherM As NodeResult)
            ' POS follows the node with the largest combined shear strain, so the stored position
            ' marks that node and no other quantity.
            If otherM.ShearStrainCOMB > OwnM.ShearStrainCOMB Then
                OwnM.POS = otherM.POS.Clone
                OwnM.ShearStrainCOMB = otherM.ShearStrainCOMB
            End If
            ' DIR is taken from whichever node holds the largest Dxyz, independent of where POS
            ' came from.
            If otherM.Dxyz > OwnM.Dxyz Then
                OwnM.Dxyz = Math.Max(OwnM.Dxyz, otherM.Dxyz)
                OwnM.DIR = otherM.DIR
            End If
            ' Dxy, Dxyz and CategoryScore are compared as signed values, while the fields below
            ' compare magnitudes.
            OwnM.Dxy = Math.Max(OwnM.Dxy, otherM.Dxy)
            ' Each component keeps the largest absolute value, so the result has lost its sign,
            ' e.g. -0.03 against 0.02 stores 0.03.
            OwnM.Displacement.X = Math.Max(Math.Abs(OwnM.Displacement.X), Math.Abs(otherM.Displacement.X))
            OwnM.Displacement.Y = Math.Max(Math.Abs(OwnM.Displacement.Y), Math.Abs(otherM.Displacement.Y))
            OwnM.Displacement.Z = Math.Max(Math.Abs(OwnM.Displacement.Z), Math.Abs(otherM.Displacement.Z))
            OwnM.AxialDX = Math.Max(Math.Abs(OwnM.AxialDX), Math.Abs(otherM.AxialDX))
            OwnM.StrainAxial = Math.Max(Math.Abs(OwnM.StrainAxial), Math.Abs(otherM.StrainAxial))
            OwnM.StrainBending = Math.Max(Math.Abs(OwnM.StrainBending), Math.Abs(otherM.StrainBending))
            OwnM.ShearStrainZ = Math.Max(Math.Abs(OwnM.ShearStrainZ), Math.Abs(otherM.ShearStrainZ))
            OwnM.ShearStrainH = Math.Max(Math.Abs(OwnM.ShearStrainH), Math.Abs(otherM.ShearStrainH))
            ' With a blank start, a list whose scores are all negative ends with a score of 0.
            OwnM.CategoryScore = Math.Max(OwnM.CategoryScore, otherM.CategoryScore)
        End Sub
        ''' <summary>
        ''' Writes the stage fields, the maximum record, one "LineResults3D" child per node (IDs 0,
        ''' 1, 2… by position) and the three costs.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "NodeResult3DSET")
            'dont write elements that are refered by this class
            w.WriteStartElement(GENNAME)
            'restore the element that you want, might not be 1 to 1 relation so restore by storing in a list
            w.WriteAttributeString("ID", ID)
            'or use in this section the unique identifiers that are needed to identify it like OWNER_TYPE TAG_OWNER
            w.WriteElementString("StageIndex", StageIndex)
            w.WriteElementString("DamageLengthProduct", DamageLengthProduct)
            ' Called without a Nothing check, so MaxResults must exist here.
            MaxResults.WriteToXML(w, "MaxResults", "ResultsMax")
            Dim z As Integer = -1
            For Each p In RES
                z += 1
                p.WriteToXML(w, z, "LineResults3D")
            Next
            w.WriteElementString("DamageCost", DamageCost)
            w.WriteElementString("DamageReplacementCost", DamageReplacementCost)
            w.WriteElementString("DisruptionCost", DisruptionCost)
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Rebuilds the node list from scratch; fields whose elements are absent keep their current
        ''' values.
        ''' </summary>
        Public Sub ReadXML(ByRef c As Xml.XmlNodeList)
            RES = New List(Of NodeResult)
            For Each nn As Xml.XmlNode In c
                Select Case nn.LocalName
                    Case "StageIndex" : StageIndex = nn.InnerText
                    ' Reads into the existing MaxResults instead of creating a new one, so fields
                    ' missing from the file keep their earlier values.
                    Case "MaxResults" : MaxResults.ReadXML(nn.ChildNodes)
                    Case "DamageLengthProduct" : DamageLengthProduct = nn.InnerText
                    Case "LineResults3D" : Dim d As New NodeResult : d.ReadXML(nn.ChildNodes) : RES.Add(d)
                    Case "DamageCost" : DamageCost = nn.InnerText
                    Case "DamageReplacementCost" : DamageReplacementCost = nn.InnerText
                    Case "DisruptionCost" : DisruptionCost = nn.InnerText
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Returns graph points with X as the running sum of Node_Distance between consecutive
        ''' nodes in RES order and Y as the quantity chosen by Index; an Index outside 0 to 12 gives
        ''' an empty list.
        ''' </summary>
        Public Function GenerateResultArray(ByRef Index As Integer, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2) As List(Of GraphDrawing2.DataPoint)
            Dim Items As Integer = RES.Count - 1
            Dim L As New List(Of GraphDrawing2.DataPoint)
            Dim LSUM As Double
            Select Case Index
                ' Node order in RES is taken as the order along the line; the same Index is used
                ' by GetResultYaxis for the axis title.
                Case 0
                    For iv = 0 To RES.Count - 1
                        ' Math.Max(iv - 1, 0) makes the first node measure against itself, so the
                        ' first point is at the start of the path.
                        LSUM += GeometryHelpers.Node_Distance(RES(iv).POS, RES(Math.Max(iv - 1, 0)).POS)
                        L.Add(New GraphDrawing2.DataPoint With {.X = LSUM, .Y = RES(iv).Dxyz})
                    Next
                Case 1
                    For iv = 0 To RES.Count - 1
                        LSUM += GeometryHelpers.Node_Distance(RES(iv).POS, RES(Math.Max(iv - 1, 0)).POS)
                        L.Add(New GraphDrawing2.DataPoint With {.X = LSUM, .Y = RES(iv).Displacement.Z})
                    Next
                Case 2
                    For iv = 0 To RES.Count - 1
                        LSUM += GeometryHelpers.Node_Distance(RES(iv).POS, RES(Math.Max(iv - 1, 0)).POS)
                        L.Add(New GraphDrawing2.DataPoint With {.X = LSUM, .Y = RES(iv).Dxy})
                    Next
                Case 3
                    For iv = 0 To RES.Count - 1
                        LSUM += GeometryHelpers.Node_Distance(RES(iv).POS, RES(Math.Max(iv - 1, 0)).POS)
                        L.Add(New GraphDrawing2.DataPoint With {.X = LSUM, .Y = RES(iv).Displacement.X})
                    Next
                Case 4
                    For iv = 0 To RES.Count - 1
                        LSUM += GeometryHelpers.Node_Distance(RES(iv).POS, RES(Math.Max(iv - 1, 0)).POS)
                        L.Add(New GraphDrawing2.DataPoint With {.X = LSUM, .Y = RES(iv).Displacement.Y})
                    Next
                Case 5
                    For iv = 0 To RES.Count - 1
                        LSUM += GeometryHelpers.Node_Distance(RES(iv).POS, RES(Math.Max(iv - 1, 0)).POS)
                        L.Add(New GraphDrawing2.DataPoint With {.X = LSUM, .Y = RES(iv).StrainAxial * BinaryResources.GetDouble(88)})
                    Next
                Case 6
                    For iv = 0 To RES.Count - 1
                        LSUM += GeometryHelpers.Node_Distance(RES(iv).POS, RES(Math.Max(iv - 1, 0)).POS)
                        L.Add(New GraphDrawing2.DataPoint With {.X = LSUM, .Y = RES(iv).AxialDX})
                    Next
                Case 7
                    For iv = 0 To RES.Count - 1
                        LSUM += GeometryHelpers.Node_Distance(RES(iv).POS, RES(Math.Max(iv - 1, 0)).POS)
                        L.Add(New GraphDrawing2.DataPoint With {.X = LSUM, .Y = RES(iv).ShearStrainCOMB * BinaryResources.GetDouble(88)})
                    Next
                Case 8
                    For iv = 0 To RES.Count - 1
                        LSUM += GeometryHelpers.Node_Distance(RES(iv).POS, RES(Math.Max(iv - 1, 0)).POS)
                        L.Add(New GraphDrawing2.DataPoint With {.X = LSUM, .Y = RES(iv).ShearStrainH * BinaryResources.GetDouble(88)})
                    Next
                Case 9
                    For iv = 0 To RES.Count - 1
                        LSUM += GeometryHelpers.Node_Distance(RES(iv).POS, RES(Math.Max(iv - 1, 0)).POS)
                        L.Add(New GraphDrawing2.DataPoint With {.X = LSUM, .Y = RES(iv).ShearStrainZ * BinaryResources.GetDouble(88)})
                    Next
                Case 10
                    For iv = 0 To RES.Count - 1
                        LSUM += GeometryHelpers.Node_Distance(RES(iv).POS, RES(Math.Max(iv - 1, 0)).POS)
                        L.Add(New GraphDrawing2.DataPoint With {.X = LSUM, .Y = RES(iv).POS.Z})
                    Next
                ' Both the distance and Y use displaced positions, so the X values differ from the
                ' other cases wherever nodes have moved.
                Case 11
                    For iv = 0 To RES.Count - 1
                        LSUM += GeometryHelpers.Node_Distance(RES(iv).ReturnDisplacedNode(projectInfo),
                               RES(Math.Max(iv - 1, 0)).ReturnDisplacedNode(projectInfo))
                        L.Add(New GraphDrawing2.DataPoint With {.X = LSUM, .Y = RES(iv).ReturnDisplacedNode(projectInfo).Z})
                    Next
                Case 12
                    For iv = 0 To RES.Count - 1
                        LSUM += GeometryHelpers.Node_Distance(RES(iv).POS, RES(Math.Max(iv - 1, 0)).POS)
                        L.Add(New GraphDrawing2.DataPoint With {.X = LSUM, .Y = RES(iv).CategoryScore})
                    Next
            End Select
            Return L
        End Function
        ''' <summary>
        ''' Gives the Y-axis title for the same Index as GenerateResultArray; lengths add
        ''' projectInfo.Finish, the Z cases add projectInfo.Panel, and strains and the score have no
        ''' unit.
        ''' </summary>
        Public Shared Function GetResultYaxis(ByRef IND As Integer, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2) As String
            Dim S As String = "STRESS"
            Select Case IND
                Case 0 : Return GeometryHelpers.ConfigTextTen & "Dxyz" & projectInfo.Finish & ""
                Case 1 : Return "Dz" & projectInfo.Finish & ""
                Case 2 : Return GeometryHelpers.ConfigTextTen & "Dxy" & projectInfo.Finish & ""
                Case 3 : Return GeometryHelpers.ConfigTextTen & "DX" & projectInfo.Finish & ""
                Case 4 : Return GeometryHelpers.ConfigTextTen & "DY" & projectInfo.Finish & ""
                Case 5 : Return GeometryHelpers.ConfigTextTwelve & "Ex"
                Case 6 : Return GeometryHelpers.ConfigTextTen & "DAX" & projectInfo.Finish & ""
                Case 7 : Return GeometryHelpers.ConfigTextNine & "Exz"
                Case 8 : Return GeometryHelpers.ConfigTextNine & "Ex"
                Case 9 : Return GeometryHelpers.ConfigTextNine & "Ez"
                Case 10 : Return "Z" & projectInfo.Panel & ""
                Case 11 : Return "Z" & projectInfo.Panel & ""
                Case 12 : Return "Safety Score"
                ' An unknown index falls back to "STRESS".
                Case Else : Return S
            End Select
        End Function
        ''' <summary>
        ''' Sets the score on every node of this stage; MaxResults is not updated until
        ''' SetMaxResults runs again.
        ''' </summary>
        Public Sub ResetCategorieScoreToVal(ByRef val As Double)
            For Each p As NodeResult In RES
                p.CategoryScore = val
            Next
        End Sub
        ''' <summary>
        ''' Zeros displacements, Dxy and Dxyz but keeps POS, strains and scores; with Dxyz at 0,
        ''' ReturnDisplacedNode then returns an unmoved copy of POS.
        ''' </summary>
        Public Sub ResetDisplacementsToZero()
            For Each p As NodeResult In RES
                p.Displacement.X = 0
                p.Displacement.Y = 0
                p.Displacement.Z = 0
                p.Dxy = 0
                p.Dxyz = 0
            Next
        End Sub
    End Class
    ''' <summary>
    ''' One point's result: its position, its displacement vector and the derived strains and score
    ''' that the stage and owner maxima are built from.
    ''' </summary>
    Public Class NodeResult
        ''' <summary>
        ''' The point's own position; PassToMaxFromOtherNode replaces it with a clone from the node
        ''' that has the largest combined shear strain.
        ''' </summary>
        Public POS As New SlabReinforcement.SlabPoint
        ''' <summary>
        ''' Used as a vector, not a point; maxima store the absolute value of each component.
        ''' </summary>
        Public Displacement As New SlabReinforcement.SlabPoint
        Public Dxyz As Double
        Public Dxy As Double
        Public DIR As Double
        Public AxialDX As Double
        Public StrainAxial As Double
        Public StrainBending As Double
        Public ShearStrainZ As Double
        Public ShearStrainH As Double
        Public ShearStrainCOMB As Double
        Public CategoryScore As Double
        Public DamageCost As Double
        Public DamageReplacementCost As Double
        ''' <summary>
        ''' Returns a shifted copy of POS and leaves POS itself unchanged; displacement components
        ''' are scaled by projectInfo.Span.
        ''' </summary>
        Public Function ReturnDisplacedNode(ByRef projectInfo As ProjectInfoHelper.ProjectInfo2) As SlabReinforcement.SlabPoint
            Dim P As New SlabReinforcement.SlabPoint
            P = POS.Clone
            ' A Dxyz of 0 or below returns the unmoved copy, whatever Displacement holds.
            If Dxyz > 0 Then
                If Displacement.X = 0 And Displacement.Y = 0 Then
                    ' Z is lowered by the scaled displacement, e.g. POS.Z 10, Displacement.Z 0.02
                    ' and Span 100 give 8.
                    P.Z = P.Z - Displacement.Z * projectInfo.Span
                Else
                    P.X = P.X + Displacement.X * projectInfo.Span
                    P.Y = P.Y + Displacement.Y * projectInfo.Span
                    P.Z = P.Z - Displacement.Z * projectInfo.Span
                End If
            End If
            Return P
        End Function
        ''' <summary>
        ''' Writes each field as its own element, and POS and Displacement through XmlStore; ReadXML
        ''' matches the same names, so renaming one side alone loses that value.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "NodeResult3D")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)
            XmlStore.WriteNode3D(w, POS, "POS", "POS")
            XmlStore.WriteNode3D(w, Displacement, "Displacement", "Displacement")
            w.WriteElementString("Dxyz", Dxyz)
            w.WriteElementString("Dxy", Dxy)
            w.WriteElementString("DIR", DIR)
            w.WriteElementString("AxialDX", AxialDX)
            w.WriteElementString("StrainAxial", StrainAxial)
            w.WriteElementString("StrainBending", StrainBending)
            w.WriteElementString("ShearStrainZ", ShearStrainZ)
            w.WriteElementString("ShearStrainH", ShearStrainH)
            w.WriteElementString("ShearStrainCOMB", ShearStrainCOMB)
            w.WriteElementString("CategoryScore", CategoryScore)
            w.WriteElementString("DamageCost", DamageCost)
            w.WriteElementString("DamageReplacementCost", DamageReplacementCost)
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Fields whose elements are missing keep their current values, since nothing is reset
        ''' first.
        ''' </summary>
        Public Sub ReadXML(ByRef c As Xml.XmlNodeList)
            For Each nn As Xml.XmlNode In c
                Select Case nn.LocalName
                    Case "POS" : XmlStore.ReadNode3DFromXML(nn, POS)
                    Case "Displacement" : XmlStore.ReadNode3DFromXML(nn, Displacement)
                    ' Values come back through implicit conversion of InnerText, so text that is
                    ' not a number throws.
                    Case "Dxyz" : Dxyz = nn.InnerText
                    Case "Dxy" : Dxy = nn.InnerText
                    Case "DIR" : DIR = nn.InnerText
                    Case "AxialDX" : AxialDX = nn.InnerText
                    Case "StrainAxial" : StrainAxial = nn.InnerText
                    Case "StrainBending" : StrainBending = nn.InnerText
                    Case "ShearStrainZ" : ShearStrainZ = nn.InnerText
                    Case "ShearStrainH" : ShearStrainH = nn.InnerText
                    Case "ShearStrainCOMB" : ShearStrainCOMB = nn.InnerText
                    Case "CategoryScore" : CategoryScore = nn.InnerText
                    Case "DamageCost" : DamageCost = nn.InnerText
                    Case "DamageReplacementCost" : DamageReplacementCost = nn.InnerText
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Builds a 3-row table (name, unit, value) with column 0 as the header column and one
        ''' column per quantity; an ExtraValue of 0 or above adds an "Extra" column.
        ''' </summary>
        Public Function GenerateTable(ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, Optional ExtraValue As Double = -1) As String(,)
            Dim FinalColumn As Integer = 9
            ' The default -1 leaves FinalColumn at 9; e.g. ExtraValue 0 gives 10 and adds the
            ' Extra column.
            If ExtraValue >= 0 Then FinalColumn += 1
            Dim TB(2, FinalColumn) As String
            TB(0, 0) = "Parameter"
            TB(1, 0) = "Unit"
            TB(2, 0) = "Value"
            Dim Col As Integer = 0
            Col += 1
            TB(0, Col) = "Score"
            TB(1, Col) = ""
            TB(2, Col) = Math.Round(CategoryScore, 3)
            Col += 1
            TB(0, Col) = GeometryHelpers.ConfigTextTen & "Dxyz"
            TB(1, Col) = projectInfo.Finish
            TB(2, Col) = Math.Round(Dxyz, projectInfo.Alignment + 1)
            Col += 1
            TB(0, Col) = GeometryHelpers.ConfigTextTen & "Dxy"
            TB(1, Col) = projectInfo.Finish
            TB(2, Col) = Math.Round(Dxy, projectInfo.Alignment + 1)
            Col += 1
            TB(0, Col) = ChrW(916) & "z"
            TB(1, Col) = projectInfo.Finish
            TB(2, Col) = Math.Round(Displacement.Z, projectInfo.Alignment + 1)
            Col += 1
            TB(0, Col) = GeometryHelpers.ConfigTextTen & "DX"
            TB(1, Col) = projectInfo.Finish
            TB(2, Col) = Math.Round(AxialDX, projectInfo.Alignment + 1)
            Col += 1
            TB(0, Col) = GeometryHelpers.ConfigTextTwelve & "Ex.10ˆ3"
            TB(1, Col) = "x 10-3"
            TB(2, Col) = Math.Round(StrainAxial * BinaryResources.GetDouble(320), 1)
            Col += 1
            TB(0, Col) = GeometryHelpers.ConfigTextNine & "Exz.10ˆ3"
            TB(1, Col) = "x 10-3"
            TB(2, Col) = Math.Round(ShearStrainCOMB * BinaryResources.GetDouble(88), 3)
            Col += 1
            TB(0, Col) = GeometryHelpers.ConfigTextNine & "Ez.10ˆ3"
            TB(1, Col) = "x 10-3"
            TB(2, Col) = Math.Round(ShearStrainZ * BinaryResources.GetDouble(88), 3)
            Col += 1
            TB(0, Col) = GeometryHelpers.ConfigTextNine & "Ex.10ˆ3"
            TB(1, Col) = "x 10-3"
            TB(2, Col) = Math.Round(ShearStrainH * BinaryResources.GetDouble(88), 3)
            ' Tested on FinalColumn instead of ExtraValue; both follow from the same check above.
            If FinalColumn = 10 Then
                Col += 1
                TB(0, Col) = "Extra"
                TB(1, Col) = projectInfo.Panel
                TB(2, Col) = Math.Round(ExtraValue, 1)
            End If
            Return TB
        End Function
    End Class
    ''' <summary>
    ''' Κλάση που αντιστοιχεί στα αποτελέσματα ελέγχου στάσης σε κόμβους, για κατα τα άλλα ορισμένο Owner όπως Open Area
    ''' ή για BACKBONE PATH ή για Guide Line..
    ''' πρόκειται για ειδική μοναδική περίπτωση που οδήγησε στην ανάγκη ύπαρξης άλλης κλάσης 
    ''' ενώ left standing θα μπορούσε να οδηγήσει σε λανθασμένη συμπερίληψη στην κλάση OwnerResult
    ''' του αποτελέσματος που αφορά στο αν τελικά λειτουργεί  ο ανάντης κορμός (πχ ένας τοίχος λόγω λύγισης)
    ''' </summary>
    Public Class MaxUtilityResult
        ''' <summary>
        ''' A single maximum record, kept apart from OwnerResult.
        ''' </summary>
        Public MaxResults As New NodeResult
        Public MaxDamageLengthProduct As Double
        Public DamageCost3, DamageReplacementCost3, DisruptionCost3 As Double
        ''' <summary>
        ''' Writes the product, the maximum record and the three costs; the costs go under the short
        ''' element names m, n and o, which ReadXML maps back.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional GENNAME As String = "MaxUtilityDamageResult")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("MaxDamageLengthProduct", MaxDamageLengthProduct)
            If MaxResults IsNot Nothing Then MaxResults.WriteToXML(w, "MaxResults", "ResultsMax")
            ' Element names m, n and o must match the cases in ReadXML.
            w.WriteElementString("m", DamageCost3)
            w.WriteElementString("n", DamageReplacementCost3)
            w.WriteElementString("o", DisruptionCost3)
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Resets MaxResults and the product before reading, but not the three cost fields, which
        ''' keep earlier values when their elements are missing.
        ''' </summary>
        Public Sub ReadXML(ByRef c As Xml.XmlNodeList)
            ' A fresh record so nothing from an earlier read carries over.
            MaxResults = New NodeResult
            MaxDamageLengthProduct = 0
            For Each nn As Xml.XmlNode In c
                Select Case nn.LocalName
                    Case "MaxResults" : MaxResults.ReadXML(nn.ChildNodes)
                    Case "MaxDamageLengthProduct" : MaxDamageLengthProduct = nn.InnerText
                    Case "m" : DamageCost3 = nn.InnerText
                    Case "n" : DamageReplacementCost3 = nn.InnerText
                    Case "o" : DisruptionCost3 = nn.InnerText
                End Select
            Next
        End Sub
    End Class

    ' What the plan colours its result points by (OwnerResult.SharedCounter). No file gives
    ' the numbers: the members are numbered in the order the plan drawing handles them.
    Public Enum ColorCodings
        ''' <summary>
        ''' No explicit values, so the members count up from 0: Displacements_V is 0 and
        ''' DamageScores is 5.
        ''' </summary>
        Displacements_V
        AxialStrains
        ShearStrainsV
        ShearStrainsH
        ShearStrainsC
        DamageScores
    End Enum
End Module
