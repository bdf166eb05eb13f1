''' <summary>
''' Keeps the loads acting at a point on a pile and turns them into factored design actions for each
''' construction stage. A LoadGroup has a position and a list of BasicLoad objects. Each BasicLoad
''' keeps one StagePointLoad per stage. CalculateAllLoadsAllStages walks the stages and asks every
''' load to scale one component by the partial factor that its Type code picks from a SoilCodeCase;
''' it caches the sums in per-stage arrays that the drawing and reporting methods then read.
''' StagedLoad is a separate linearly varying load, held in parallel per-stage arrays, that uses the
''' same factor choice. All four classes save to an XmlWriter and load from XmlNode children, and
''' LoadGroup passes each stage edit to every one of its loads so that their stage indexes stay
''' aligned.
''' </summary>
Module Loads
    ' Load type codes of StagedLoad.Type (5 is the downdrag load, 'DD' in CalculateStageLoad, as MOD_DownDrag sets it)
    Public Enum enLoadType
        ''' <summary>
        ''' Only code 5 is named here. CalculateStageLoad factors it with F_LP/F_LPfavor, or with
        ''' FS_DDRAG under the extended AASHTO definitions, and SetIsPermanent marks it permanent.
        ''' </summary>
        LateralStrain_SoilMaterial = 5
    End Enum
    ''' <summary>
    ''' A load location (X, Y, Z), its point loads, and the per-stage factored totals of those
    ''' loads. The Calculate* functions compute sums on demand, and CalculateAllLoadsAllStages
    ''' caches them in the result arrays. The Draw, DrawMoment and ReturnCriticalLoad* methods read
    ''' those arrays without recomputing, so the arrays must be sized and filled for the stage
    ''' before any of these methods run.
    ''' </summary>
    Public Class LoadGroup
        Public DetectPath As PathDetection.PathShape 'selection outline, built by the drawing routines
        Sub New()

        End Sub
        ''' <summary>
        ''' Starts the group with one unnamed load at the pile's X and Z, with OffsetY left at 0.
        ''' The load is Type 1, active in every stage, and has FZ 0 and FX 1 from SetLoadsStages(0,
        ''' 1). ResetStages receives the upper bound of BasePoint.IsActive, so a pile with 4 stage
        ''' flags (upper bound 3) yields a load with 4 stage entries, indexes 0 to 3.
        ''' </summary>
        Sub New(ByRef BasePoint As MOD_Helical.Helical_Pile)
            X = BasePoint.X
            Z = BasePoint.Z
            Y = BasePoint.Y
            MyLoads = New List(Of BasicLoad)
            'We set the new point load at the variable OutLoad
            MyLoads.Add(New BasicLoad)
            MyLoads(0) = New BasicLoad
            MyLoads(0).ResetStages(BasePoint.IsActive.GetUpperBound(0))
            MyLoads(0).Type = 1
            MyLoads(0).Name = ""
            ' SetIsPermanent reads Type, so it must run after Type is assigned; Type 1 leaves the
            ' load non-permanent.
            MyLoads(0).SetIsPermanent()
            MyLoads(0).SetActiveState(True)
            MyLoads(0).SetLoadsStages(0, 1)
            MyLoads(0).OffsetX = X
            MyLoads(0).OffsetZ = Z
        End Sub

        ''' <summary>
        ''' Writes the groups under one element named GENNAME. Nothing entries are skipped, and the
        ''' IDs given to the rest run 0, 1, 2 without gaps, so a list (A, Nothing, B) writes A as 0
        ''' and B as 1.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef W As Xml.XmlWriter, ByRef GENNAME As String, ByRef MyList As List(Of LoadGroup))
            W.WriteStartElement(GENNAME)
            W.WriteAttributeString("Count", "0")
            Dim i As Integer = -1
            For Each L In MyList
                If Not L Is Nothing Then
                    i += 1
                    L.WriteToXML(W, i)
                End If
            Next
            W.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Clears the caller's list and rebuilds it from the child nodes named LoadGroup, in
        ''' document order. Other node names are ignored and the ID attribute is not consulted, so
        ''' list positions come from order alone.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef XNODES As Xml.XmlNodeList, ByRef MyList As List(Of LoadGroup))
            MyList.Clear()
            For Each xl As Xml.XmlNode In XNODES
                Select Case xl.LocalName
                    Case "LoadGroup"
                        Dim L As New LoadGroup
                        L.ReadFromXML(xl)
                        MyList.Add(L)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Writes the location and then the loads. LoadsCount holds the upper index (Count-1): 3
        ''' loads write 2, and an empty or Nothing list writes -1 and no LoadsList element.
        ''' ReadFromXML needs LoadsCount to come before LoadsList, and this write order provides
        ''' that.
        ''' </summary>
        Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement("LoadGroup")
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("X", X)
            w.WriteElementString("Y", Y)
            w.WriteElementString("Z", Z)
            Dim i As Integer = -1
            If MyLoads Is Nothing = False Then i = MyLoads.Count - 1
            w.WriteElementString("LoadsCount", i)
            If i >= 0 Then
                w.WriteStartElement("LoadsList")
                For j = 0 To i
                    MyLoads(j).WriteToXML(w, j)
                Next
                w.WriteEndElement()
            End If
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Rebuilds MyLoads in two passes that depend on element order. LoadsCount first creates
        ''' Count+1 placeholder loads, then each BasicLoad inside LoadsList overwrites the slot
        ''' named by its ID attribute. X, Y and Z are converted from text by VB's implicit,
        ''' culture-aware conversion, which raises InvalidCastException on text that does not parse.
        ''' </summary>
        Sub ReadFromXML(ByRef xl As Xml.XmlNode)
            MyLoads.Clear()

            For Each XL2 As Xml.XmlNode In xl.ChildNodes
                Select Case XL2.LocalName
                    Case "X"
                        X = XL2.InnerText
                    Case "Y"
                        Y = XL2.InnerText
                    Case "Z"
                        Z = XL2.InnerText
                    Case "LoadsCount"
                        Dim n As Integer = XL2.InnerText
                        ' A negative count, such as the -1 written for a group without loads,
                        ' leaves MyLoads empty.
                        If n < 0 Then Exit Select
                        For i = 0 To n
                            MyLoads.Add(New BasicLoad)
                        Next
                    Case "LoadsList"
                        For Each XL3 As Xml.XmlNode In XL2.ChildNodes
                            Select Case XL3.LocalName
                                Case "BasicLoad"
                                    ' The ID is the position WriteToXML gave the load. It must
                                    ' fall inside the slots LoadsCount created, or the list
                                    ' indexer raises ArgumentOutOfRangeException.
                                    Dim j As Integer = XL3.Attributes("ID").InnerText
                                    MyLoads(j) = New BasicLoad
                                    MyLoads(j).ReadFromXML(XL3)
                            End Select
                        Next
                End Select
            Next

        End Sub
        Public Name As String
        Public X, Y, Z As Double
        ''' <summary>
        ''' The field initializer gives every new group an empty list, and ReadFromXML's Clear
        ''' depends on that.
        ''' </summary>
        Public MyLoads As New List(Of BasicLoad)
        ''' <summary>
        ''' Cached per-stage totals, indexed by stage and sized by ResizeResults. The Primary arrays
        ''' hold the sums made with StageType 1 on FZ, FX and FY, and the Secondary arrays hold the
        ''' same sums with StageType -1. MomentResults, ExtraResultsH and ExtraResultsI hold the Mx,
        ''' My and Mz sums.
        ''' </summary>
        Public AxialPrimary, AxialSecondary, HorizontalXPrimary, HorizontalXSecondary, HorizontalYPrimary, HorizontalYSecondary, MomentResults, ExtraResultsH, ExtraResultsI As Double()
        ' Per stage, the pile's imposed displacements (horizontal, vertical): the stage report draws the
        ' displacement graphs of the stages where either is not zero.
        Public DD_Pile_SH, DD_Pile_SV As Double()
        ' Per stage, the surface option and the input option of the group's loads (the quick summary reads them).
        Public surfaceRadiobutton1 As Double()
        Public InputOption As Integer()

        Public Foundation As PathDetection.PathShape
        ''' <summary>
        ''' Sums the factored FZ of every load at Stage, skipping dynamic-excitation loads. It uses
        ''' StageType 1, so a positive FZ takes the factor FS and a negative FZ takes the favourable
        ''' FSfav. The function has no declared return type, so the Double sum comes back as Object.
        ''' Example: a dead load FZ 100 (F_LP 1.35) and a live load FZ -30 (F_LVfavor 0) give 135 +
        ''' 0 = 135.
        ''' </summary>
        Public Function CalculateLoadVerticalCompression(ByRef Stage As Integer, ByRef SoilCase As SoilCodeDefaults.SoilCodeCase)

            Dim FS, d As Double
            FS = 0

            If MyLoads Is Nothing = False Then
                For j = 0 To MyLoads.Count - 1
                    If MyLoads(j).isDynamicExcitation = False Then
                        d = MyLoads(j).CalculateStageLoad(MyLoads(j).FZ(Stage), SoilCase, 1, Stage)
                        FS += d
                    End If
                Next
            End If
            Return FS
        End Function


        ''' <summary>
        ''' Same sum with StageType -1, which swaps the factors: a positive FZ takes FSfav and a
        ''' negative FZ takes FS. With the loads of the compression example, F_LPfavor 1.0 and F_LV
        ''' 1.5 give 100×1.0 + (-30)×1.5 = 55, so the two totals bound the axial action.
        ''' </summary>
        Public Function CalculateLoadVerticalTension(ByRef Stage As Integer, ByRef SoilCase As SoilCodeDefaults.SoilCodeCase)

            Dim FS, d As Double
            FS = 0

            If MyLoads Is Nothing = False Then
                For j = 0 To MyLoads.Count - 1
                    If MyLoads(j).isDynamicExcitation = False Then
                        d = MyLoads(j).CalculateStageLoad(MyLoads(j).FZ(Stage), SoilCase, -1, Stage)
                        FS += d
                    End If
                Next
            End If
            Return FS
        End Function
        ''' <summary>
        ''' FX counterpart of the compression sum. It uses StageType 1, so a positive FX gets the
        ''' unfavourable factor, and its result is cached in HorizontalXPrimary.
        ''' </summary>
        Public Function CalculateLoadHorizontalRight(ByRef Stage As Integer, ByRef SoilCase As SoilCodeDefaults.SoilCodeCase)

            Dim FS As Double
            FS = 0

            If MyLoads Is Nothing = False Then
                For j = 0 To MyLoads.Count - 1
                    If MyLoads(j).isDynamicExcitation = False Then
                        FS += MyLoads(j).CalculateStageLoad(MyLoads(j).FX(Stage), SoilCase, 1, Stage)
                    End If
                Next
            End If
            Return FS
        End Function
        ''' <summary>
        ''' FX with StageType -1, cached in HorizontalXSecondary. For one load with FX 10, FS 1.5
        ''' and FSfav 0.9, this returns 9 while CalculateLoadHorizontalRight returns 15.
        ''' </summary>
        Public Function CalculateLoadHorizontalLeft(ByRef Stage As Integer, ByRef SoilCase As SoilCodeDefaults.SoilCodeCase)

            Dim FS As Double
            FS = 0

            If MyLoads Is Nothing = False Then
                For j = 0 To MyLoads.Count - 1
                    If MyLoads(j).isDynamicExcitation = False Then
                        FS += MyLoads(j).CalculateStageLoad(MyLoads(j).FX(Stage), SoilCase, -1, Stage)
                    End If
                Next
            End If
            Return FS
        End Function
        ''' <summary>
        ''' FY with StageType 1, cached in HorizontalYPrimary. The drawing methods use the Y totals
        ''' in place of the X totals when dr2d is set or angleID is above 0.
        ''' </summary>
        Public Function CalculateLoadHorizontalUP(ByRef Stage As Integer, ByRef SoilCase As SoilCodeDefaults.SoilCodeCase)

            Dim FS As Double
            FS = 0

            If MyLoads Is Nothing = False Then
                For j = 0 To MyLoads.Count - 1
                    If MyLoads(j).isDynamicExcitation = False Then
                        FS += MyLoads(j).CalculateStageLoad(MyLoads(j).FY(Stage), SoilCase, 1, Stage)
                    End If
                Next
            End If
            Return FS
        End Function

        ''' <summary>
        ''' FY with StageType -1, cached in HorizontalYSecondary.
        ''' </summary>
        Public Function CalculateLoadHorizontalDown(ByRef Stage As Integer, ByRef SoilCase As SoilCodeDefaults.SoilCodeCase)

            Dim FS As Double
            FS = 0

            If MyLoads Is Nothing = False Then
                For j = 0 To MyLoads.Count - 1
                    If MyLoads(j).isDynamicExcitation = False Then
                        FS += MyLoads(j).CalculateStageLoad(MyLoads(j).FY(Stage), SoilCase, -1, Stage)
                    End If
                Next
            End If
            Return FS
        End Function
        ''' <summary>
        ''' Sums Mx. Unlike the force sums, the factor side comes from the caller's StageType, which
        ''' defaults to 1; passing 0 makes every moment take FS whatever its sign. The result is
        ''' cached in MomentResults and drawn by DrawMoment.
        ''' </summary>
        Public Function CalculateLoadMoment(ByRef Stage As Integer, ByRef SoilCase As SoilCodeDefaults.SoilCodeCase, Optional ByVal StageType As Integer = 1)

            Dim FS, d As Double
            FS = 0

            If MyLoads Is Nothing = False Then
                For j = 0 To MyLoads.Count - 1
                    If MyLoads(j).isDynamicExcitation = False Then
                        d = MyLoads(j).CalculateStageLoad(MyLoads(j).Mx(Stage), SoilCase, StageType, Stage)
                        FS += d
                    End If
                Next
            End If
            Return FS
        End Function
        ''' <summary>
        ''' Same as CalculateLoadMoment but for My; the result is cached in ExtraResultsH.
        ''' </summary>
        Public Function CalculateLoadMomentYY(ByRef Stage As Integer, ByRef SoilCase As SoilCodeDefaults.SoilCodeCase, Optional ByVal StageType As Integer = 1)

            Dim FS, d As Double
            FS = 0

            If MyLoads Is Nothing = False Then
                For j = 0 To MyLoads.Count - 1
                    If MyLoads(j).isDynamicExcitation = False Then
                        d = MyLoads(j).CalculateStageLoad(MyLoads(j).My(Stage), SoilCase, StageType, Stage)
                        FS += d
                    End If
                Next
            End If
            Return FS
        End Function
        ''' <summary>
        ''' Same as CalculateLoadMoment but for Mz; the result is cached in ExtraResultsI.
        ''' </summary>
        Public Function CalculateLoadMomentZZ(ByRef Stage As Integer, ByRef SoilCase As SoilCodeDefaults.SoilCodeCase, Optional ByVal StageType As Integer = 1)

            Dim FS, d As Double
            FS = 0

            If MyLoads Is Nothing = False Then
                For j = 0 To MyLoads.Count - 1
                    If MyLoads(j).isDynamicExcitation = False Then
                        d = MyLoads(j).CalculateStageLoad(MyLoads(j).Mz(Stage), SoilCase, StageType, Stage)
                        FS += d
                    End If
                Next
            End If
            Return FS
        End Function


        ''' <summary>
        ''' Returns whichever cached axial total has the larger magnitude, keeping its sign; a tie
        ''' goes to the primary value. Example: primary 120 and secondary -150 return -150. Both
        ''' arrays must already hold values for Stage.
        ''' </summary>
        Public Function ReturnCriticalLoadAxial(ByRef Stage As Integer) As Double
            If Math.Abs(AxialPrimary(Stage)) >= Math.Abs(AxialSecondary(Stage)) Then
                ReturnCriticalLoadAxial = AxialPrimary(Stage)
                Exit Function
            End If
            ReturnCriticalLoadAxial = AxialSecondary(Stage)
        End Function
        ''' <summary>
        ''' Same choice, made between the two cached X totals.
        ''' </summary>
        Public Function ReturnCriticalLoadHorizontalxx(ByRef Stage As Integer) As Double
            If Math.Abs(HorizontalXPrimary(Stage)) >= Math.Abs(HorizontalXSecondary(Stage)) Then
                ReturnCriticalLoadHorizontalxx = HorizontalXPrimary(Stage)
                Exit Function
            End If
            ReturnCriticalLoadHorizontalxx = HorizontalXSecondary(Stage)
        End Function


        ''' <summary>
        ''' Same choice, made between the two cached Y totals.
        ''' </summary>
        Public Function ReturnCriticalLoadHorizontalyy(ByRef Stage As Integer) As Double
            If Math.Abs(HorizontalYPrimary(Stage)) >= Math.Abs(HorizontalYSecondary(Stage)) Then
                ReturnCriticalLoadHorizontalyy = HorizontalYPrimary(Stage)
                Exit Function
            End If
            ReturnCriticalLoadHorizontalyy = HorizontalYSecondary(Stage)
        End Function


        ''' <summary>
        ''' Recomputes and caches every total for stages 0 to N. DS is typed Object, so
        ''' GetNumberOfStages, Return_UserCodeIndex and Return_TempUserCode are bound at run time.
        ''' Each stage gets its own code set through TempCode, and only the first case of that set
        ''' is used.
        ''' </summary>
        Public Sub CalculateAllLoadsAllStages(ByVal DS As Object, Optional ByVal LastStage As Integer = -1)
            'Factored totals of the group for every stage, with each stage's user code (first case), as the trapezoidal load group does
            On Error Resume Next
            ' Under On Error Resume Next, any statement that raises an error is skipped and the
            ' loop continues, so a result that fails to compute stays at the zero ResizeResults
            ' put there. A LastStage of 0 or more replaces the stage count, and N serves as both
            ' the array upper bound and the last loop index.
            Dim N As Integer = If(LastStage < 0, DS.GetNumberOfStages(), LastStage)
            Dim nCase As Integer = DS.Return_UserCodeIndex()
            Dim TempCode As SoilCodeDefaults.SoilCodeSet = Nothing
            ' This must run before the loop, because it reallocates the result arrays to upper
            ' bound N and so zeroes them.
            ResizeResults(N)
            For i As Integer = 0 To N
                DS.Return_TempUserCode(i, nCase, TempCode)
                AxialPrimary(i) = CalculateLoadVerticalCompression(i, TempCode.Cases(0))
                AxialSecondary(i) = CalculateLoadVerticalTension(i, TempCode.Cases(0))
                HorizontalXPrimary(i) = CalculateLoadHorizontalRight(i, TempCode.Cases(0))
                HorizontalXSecondary(i) = CalculateLoadHorizontalLeft(i, TempCode.Cases(0))
                HorizontalYPrimary(i) = CalculateLoadHorizontalUP(i, TempCode.Cases(0))
                HorizontalYSecondary(i) = CalculateLoadHorizontalDown(i, TempCode.Cases(0))
                MomentResults(i) = CalculateLoadMoment(i, TempCode.Cases(0))
                ExtraResultsH(i) = CalculateLoadMomentYY(i, TempCode.Cases(0))
                ExtraResultsI(i) = CalculateLoadMomentZZ(i, TempCode.Cases(0))
            Next
        End Sub
        ''' <summary>
        ''' Sizes the arrays from a DesignSection's stage count.
        ''' </summary>
        Public Sub ResizeResults(ByRef BasePoint As SummaryTableBuilder.DesignSection)
            ResizeResults(BasePoint.GetNumberOfStages)
        End Sub
        ''' <summary>
        ''' The result arrays are reallocated without Preserve and come back zeroed. The DD_Pile_*,
        ''' surfaceRadiobutton1 and InputOption arrays use Preserve, so they keep their per-stage
        ''' values and either gain zero entries or lose their tail. NumOfStages is an upper bound:
        ''' passing 3 gives four slots, 0 to 3.
        ''' </summary>
        Public Sub ResizeResults(ByRef NumOfStages As Integer)

            ReDim HorizontalXPrimary(NumOfStages)
            ReDim HorizontalXSecondary(NumOfStages)

            ReDim AxialPrimary(NumOfStages)
            ReDim AxialSecondary(NumOfStages)

            ReDim MomentResults(NumOfStages)
            ReDim HorizontalYPrimary(NumOfStages)
            ReDim HorizontalYSecondary(NumOfStages)
            ReDim ExtraResultsH(NumOfStages)
            ReDim ExtraResultsI(NumOfStages)
            ReDim Preserve DD_Pile_SH(NumOfStages)
            ReDim Preserve DD_Pile_SV(NumOfStages)
            ReDim Preserve surfaceRadiobutton1(NumOfStages)
            ReDim Preserve InputOption(NumOfStages)

        End Sub


        ''' <summary>
        ''' Deep-copies each group through Clone, keeping list order; no entry may be Nothing.
        ''' </summary>
        Public Shared Function CloneList(ByRef MyList As List(Of LoadGroup)) As List(Of LoadGroup)
            Dim NewList As New List(Of LoadGroup)
            For Each L2 In MyList
                NewList.Add(L2.Clone)
            Next
            Return NewList
        End Function

        ''' <summary>
        ''' Builds an independent copy that holds the name, the location, one cloned BasicLoad per
        ''' load, and the cached result arrays. Only the fields assigned below reach the copy; every
        ''' other field keeps the new group's defaults.
        ''' </summary>
        Public Function Clone() As LoadGroup

            Dim newLoadGroup As New LoadGroup
            newLoadGroup.Name = Name
            newLoadGroup.X = X
            newLoadGroup.Y = Y
            newLoadGroup.Z = Z
            Dim i, numOfLoads As Integer
            numOfLoads = -1
            newLoadGroup.MyLoads = New List(Of BasicLoad)
            If MyLoads Is Nothing = False Then
                numOfLoads = MyLoads.Count - 1
                For i = 0 To numOfLoads
                    newLoadGroup.MyLoads.Add(New BasicLoad)

                    ' VB passes the list indexer ByRef by copy-in/copy-out, so the fresh clone
                    ' that CopyTo assigns is written back into slot i. It replaces the placeholder
                    ' added on the line before.
                    MyLoads(i).CopyTo(newLoadGroup.MyLoads(i))
                Next
            End If

            ' Exceptions raised while copying the results are swallowed, so the clone is returned
            ' with whatever had been copied up to that point. The upper bound of MomentResults
            ' sets the length of every copied array.
            Try
                If Me.MomentResults Is Nothing Then
                    'do nothing
                Else
                    numOfLoads = MomentResults.GetUpperBound(0)
                    ' An upper bound below 0 means a zero-length source array, which the copy
                    ' stores as Nothing.
                    If numOfLoads >= 0 Then
                        ReDim newLoadGroup.HorizontalXPrimary(numOfLoads)
                        ReDim newLoadGroup.HorizontalXSecondary(numOfLoads)
                        ReDim newLoadGroup.AxialPrimary(numOfLoads)
                        ReDim newLoadGroup.AxialSecondary(numOfLoads)

                        ReDim newLoadGroup.MomentResults(numOfLoads)
                        ReDim newLoadGroup.HorizontalYPrimary(numOfLoads)
                        ReDim newLoadGroup.HorizontalYSecondary(numOfLoads)
                        ReDim newLoadGroup.ExtraResultsH(numOfLoads)
                        ReDim newLoadGroup.ExtraResultsI(numOfLoads)

                        For i = 0 To numOfLoads
                            newLoadGroup.HorizontalXPrimary(i) = HorizontalXPrimary(i)
                            newLoadGroup.HorizontalXSecondary(i) = HorizontalXSecondary(i)

                            newLoadGroup.AxialPrimary(i) = AxialPrimary(i)
                            newLoadGroup.AxialSecondary(i) = AxialSecondary(i)

                            newLoadGroup.MomentResults(i) = MomentResults(i)
                            newLoadGroup.HorizontalYPrimary(i) = HorizontalYPrimary(i)
                            newLoadGroup.HorizontalYSecondary(i) = HorizontalYSecondary(i)
                        Next
                    Else
                        newLoadGroup.HorizontalXPrimary = Nothing
                        newLoadGroup.HorizontalXSecondary = Nothing

                        newLoadGroup.AxialPrimary = Nothing
                        newLoadGroup.AxialSecondary = Nothing

                        newLoadGroup.MomentResults = Nothing
                        newLoadGroup.HorizontalYPrimary = Nothing
                        newLoadGroup.HorizontalYSecondary = Nothing
                        newLoadGroup.ExtraResultsH = Nothing
                        newLoadGroup.ExtraResultsI = Nothing
                    End If
                End If
            Catch ex As Exception
            End Try
            Return newLoadGroup
        End Function
        ''' <summary>
        ''' Assigns a new clone to the caller's variable, replacing whatever it referred to; the
        ''' object it pointed to before is not modified.
        ''' </summary>
        Public Sub CopyTo(ByRef L2 As LoadGroup)
            If L2 Is Nothing Then L2 = New LoadGroup
            L2 = Clone()
        End Sub


        ''' <summary>
        ''' Appends a load named "Point Load n", where n is its 1-based position. The new load has
        ''' NSTAGES+1 stage entries, is active, has FZ 0 and FX 1, and sits at the group's X, Y and
        ''' Z. Example: a group with 2 loads and NSTAGES 3 gets "Point Load 3" holding stages 0 to
        ''' 3.
        ''' </summary>
        Sub AddLoad(ByVal NSTAGES As Integer)

            Dim i As Integer = -1
            If MyLoads Is Nothing = False Then i = MyLoads.Count - 1

            i += 1
            MyLoads.Add(New BasicLoad)
            MyLoads(i).ResetStages(NSTAGES)
            MyLoads(i).Type = 1
            MyLoads(i).Name = "Point Load " & i + 1
            MyLoads(i).SetIsPermanent()
            MyLoads(i).SetActiveState(True)
            MyLoads(i).SetLoadsStages(0, 1)
            MyLoads(i).OffsetX = X
            MyLoads(i).OffsetY = Y
            MyLoads(i).OffsetZ = Z
        End Sub

        ''' <summary>
        ''' Draws the cached stage-i action at the group's point, then a marker. When
        ''' MyForcesIsChecked is True it draws one leader for the resultant of the horizontal and
        ''' primary axial totals. Otherwise it draws an axial leader and a separate horizontal one.
        ''' dr2d switches the horizontal component from the X totals to the Y totals.
        ''' </summary>
        Public Sub Draw(ByRef g As Graphics, ByVal i As Integer, ByVal xc0 As Integer, ByVal yc0 As Integer, ByRef MyScaleXY As GraphDrawing2.GraphSettings, ByVal drawAllScale As ProjectInfoHelper.ProjectInfo2, ByVal LoadFactor As Double, ByRef printing As Boolean, ByRef extcolor As Integer, ByRef TheFontX As System.Drawing.Font, ByRef MyForcesIsChecked As Boolean, ByRef dr2d As Boolean)
            Dim xc, yc As Integer
            Dim Factor As Double

            Factor = LoadFactor
            Dim L As Integer = 8
            Dim MyLoadPen As New Pen(System.Drawing.Color.DimGray)
            Dim MyBrush As New SolidBrush(System.Drawing.Color.Red)

            Dim kx As Double = MyScaleXY.XScale
            Dim ky As Double = MyScaleXY.YScale
            Dim flipX, flipY, mnx, mny As Double
            ' Maps world coordinates to the screen; a reversed axis measures from Xmax with the
            ' sign flipped. Example: Xmin 0, XScale 20, xc0 50 and X 3 give xc 110. Reversed, with
            ' Xmax 10, the same X gives 50 + (3-10)×(-1)×20 = 190.
            If MyScaleXY.ReverseXAxis = False Then
                flipX = 1
                mnx = MyScaleXY.Xmin
            Else
                flipX = -1
                mnx = MyScaleXY.Xmax
            End If
            ' DrawCurve flips the vertical axis in the same way, measuring from Ymax.
            If MyScaleXY.DrawCurve = False Then
                flipY = 1
                mny = MyScaleXY.Ymin
            Else
                flipY = -1
                mny = MyScaleXY.Ymax
            End If
            MyLoadPen.Width = 1.0F
            xc = CInt(xc0 + (X - mnx) * flipX * kx)
            ' The group's Z, not its Y, sets the screen row, so the picture lies in the X–Z plane.
            yc = CInt(yc0 + (Z - mny) * flipY * ky)
            MyLoadPen.Color = System.Drawing.Color.Red
            Dim Angle, NF As Double
            Dim HorPrimary As Double = HorizontalXPrimary(i)
            Dim HorSecondary As Double = HorizontalXSecondary(i)
            If dr2d Then
                HorPrimary = HorizontalYPrimary(i)
                HorSecondary = HorizontalYSecondary(i)
            End If
            Dim q As GraphDrawing2.SeriesStyle
            ' If FindAnglefromX throws, the error is ignored and Angle stays at 0.
            Try
                Angle = GeometryHelpers.FindAnglefromX(HorPrimary, AxialPrimary(i), 0, 0)
            Catch ex As Exception

            End Try

            q.MarkerSize = 3
            MyLoadPen.Width = 2.0F
            MyLoadPen.Color = System.Drawing.Color.Red
            MyLoadPen.DashStyle = Drawing2D.DashStyle.Solid
            q.LineColor = System.Drawing.Color.Red
            q.BackColor = System.Drawing.Color.White
            q.UseBackColor = True
            q.MarkerSize = 4
            q.LineWidth = 4

            ' When printing, extcolor becomes the alpha channel of the pen and brush colours, and
            ' their RGB values are kept.
            If printing = True Then
                MyLoadPen.Color = System.Drawing.Color.FromArgb(extcolor, MyLoadPen.Color.R, MyLoadPen.Color.G, MyLoadPen.Color.B)
                MyBrush.Color = System.Drawing.Color.FromArgb(extcolor, MyBrush.Color.R, MyBrush.Color.G, MyBrush.Color.B)
            End If

            ' Resultant magnitude rounded to 3 decimals, drawn with length NF × LoadFactor.
            ' Example: horizontal 3 and axial 4 give 5.
            NF = Math.Round((HorPrimary ^ 2 + AxialPrimary(i) ^ 2) ^ 0.5, 3)

            If MyForcesIsChecked Then
                GraphDrawing2.DrawLeader(g, xc, yc, NF * Factor, Angle, L, 0, NF & " kN/m" & drawAllScale.Material, MyLoadPen, TheFontX)
            Else
                ' In this branch the axial leader points along the axial component alone, but
                ' keeps the resultant's length and label.
                Angle = GeometryHelpers.FindAnglefromX(0, AxialPrimary(i), 0, 0)
                GraphDrawing2.DrawLeader(g, xc, yc, NF * Factor, Angle, L, 0, NF & " kN/m" & drawAllScale.Material, MyLoadPen, TheFontX)
                Angle = 0
                ' The horizontal leader shows the horizontal total of larger magnitude at Angle 0.
                ' Its sign goes into the length and its absolute value into the label.
                If HorPrimary <> 0 Or HorSecondary <> 0 Then
                    If Math.Abs(HorPrimary) >= Math.Abs(HorizontalXSecondary(i)) Then
                        NF = Math.Round(HorPrimary, 3)
                    Else
                        NF = Math.Round(HorSecondary, 3)
                    End If
                    GraphDrawing2.DrawLeader(g, xc, yc, NF * Factor, Angle, L, 0, Math.Abs(NF) & " kN/m" & drawAllScale.Material, MyLoadPen, TheFontX)
                End If
            End If

            GraphDrawing2.DrawMark(g, xc, yc, q)
        End Sub


        ''' <summary>
        ''' Variant for an inclined pile, whose inclination is bd4.Angle. angleID above 0 takes the
        ''' Y totals as the horizontal component, and dr3d takes the secondary axial total in place
        ''' of the primary one. Every leader angle derived from the axial total is then rotated by
        ''' an amount computed from the pile angle and the two axis scales.
        ''' </summary>
        Public Sub Draw(ByRef g As Graphics, ByVal i As Integer, ByVal xc0 As Integer, ByVal yc0 As Integer, ByRef MyScaleXY As GraphDrawing2.GraphSettings, ByVal drawAllScale As ProjectInfoHelper.ProjectInfo2, ByVal LoadFactor As Double, ByRef printing As Boolean, ByRef extcolor As Integer, ByRef TheFontX As System.Drawing.Font, ByRef bd4 As MOD_Helical.Helical_Pile, ByRef dr3d As Boolean, ByRef MyForcesIsChecked As Boolean, ByRef angleID As Integer)
            Dim xc, yc As Integer
            Dim Factor As Double

            Factor = LoadFactor
            Dim Angle As Double
            Dim L As Integer = 8
            Dim MyLoadPen As New Pen(System.Drawing.Color.DimGray)
            Dim MyBrush As New SolidBrush(System.Drawing.Color.Red)

            Dim kx As Double = MyScaleXY.XScale
            Dim ky As Double = MyScaleXY.YScale
            Dim flipX, flipY, mnx, mny As Double
            If MyScaleXY.ReverseXAxis = False Then
                flipX = 1
                mnx = MyScaleXY.Xmin
            Else
                flipX = -1
                mnx = MyScaleXY.Xmax
            End If
            If MyScaleXY.DrawCurve = False Then
                flipY = 1
                mny = MyScaleXY.Ymin
            Else
                flipY = -1
                mny = MyScaleXY.Ymax
            End If
            MyLoadPen.Width = 1.0F
            xc = CInt(xc0 + (X - mnx) * flipX * kx)
            yc = CInt(yc0 + (Z - mny) * flipY * ky)
            MyLoadPen.Color = System.Drawing.Color.Red
            Dim Fn As Double
            Dim HorPrimary As Double = HorizontalXPrimary(i)
            Dim HorSecondary As Double = HorizontalXSecondary(i)
            If angleID > 0 Then
                HorPrimary = HorizontalYPrimary(i)
                HorSecondary = HorizontalYSecondary(i)
            End If
            Dim q As GraphDrawing2.SeriesStyle
            Try
                If dr3d = False Then
                    Angle = GeometryHelpers.FindAnglefromX(HorPrimary, AxialPrimary(i), 0, 0)
                Else
                    Angle = GeometryHelpers.FindAnglefromX(HorPrimary, AxialSecondary(i), 0, 0)
                End If
                ' The added rotation is atan(tan(90° − pile angle) × XScale/YScale). Example: a
                ' pile angle of 90° adds atan(0) = 0, and 45° with equal scales adds atan(1) =
                ' π/4. If FindAnglefromX throws, this line is skipped and Angle stays 0.
                Angle += Math.Atan(Math.Tan((Math.PI / 2) - bd4.Angle * Math.PI / 180) * MyScaleXY.XScale / MyScaleXY.YScale)
            Catch ex As Exception

            End Try

            q.MarkerSize = 3
            MyLoadPen.Width = 2.0F
            MyLoadPen.Color = System.Drawing.Color.Red
            MyLoadPen.DashStyle = Drawing2D.DashStyle.Solid
            q.LineColor = System.Drawing.Color.Red
            q.BackColor = System.Drawing.Color.White
            q.UseBackColor = True
            q.MarkerSize = 4
            q.LineWidth = 4

            If printing = True Then
                MyLoadPen.Color = System.Drawing.Color.FromArgb(extcolor, MyLoadPen.Color.R, MyLoadPen.Color.G, MyLoadPen.Color.B)
                MyBrush.Color = System.Drawing.Color.FromArgb(extcolor, MyBrush.Color.R, MyBrush.Color.G, MyBrush.Color.B)
            End If

            ' In the resultant branch, the magnitude comes from the horizontal total and whichever
            ' axial total dr3d selects, rounded to 3 decimals.
            If MyForcesIsChecked Then
                If dr3d = False Then
                    Fn = Math.Round((HorPrimary ^ 2 + AxialPrimary(i) ^ 2) ^ 0.5, 3)
                Else
                    Fn = Math.Round((HorPrimary ^ 2 + AxialSecondary(i) ^ 2) ^ 0.5, 3)
                End If
                GraphDrawing2.DrawLeader(g, xc, yc, Fn * Factor, Angle, L, 0, Fn & " kN/m" & drawAllScale.Material, MyLoadPen, TheFontX)
            Else
                ' In the split branch, the axial leader's length and label are the absolute axial
                ' total, not rounded, drawn along the rotated axial direction.
                If dr3d = False Then
                    Angle = GeometryHelpers.FindAnglefromX(0, AxialPrimary(i), 0, 0)
                    Fn = Math.Abs(AxialPrimary(i))
                Else
                    Angle = GeometryHelpers.FindAnglefromX(0, AxialSecondary(i), 0, 0)
                    Fn = Math.Abs(AxialSecondary(i))
                End If
                Angle += Math.Atan(Math.Tan((Math.PI / 2) - bd4.Angle * Math.PI / 180) * MyScaleXY.XScale / MyScaleXY.YScale)
                GraphDrawing2.DrawLeader(g, xc, yc, Fn * Factor, Angle, L, 0, Fn & " kN/m" & drawAllScale.Material, MyLoadPen, TheFontX)
                Angle = 0
                If HorPrimary <> 0 Or HorSecondary <> 0 Then
                    If Math.Abs(HorPrimary) >= Math.Abs(HorSecondary) Then
                        Fn = Math.Round(HorPrimary, 3)
                    Else
                        Fn = Math.Round(HorSecondary, 3)
                    End If
                    ' A horizontal total that rounds to 0 at 3 decimals, such as 0.0004, draws no
                    ' leader.
                    If Fn <> 0 Then
                        GraphDrawing2.DrawLeader(g, xc, yc, Fn * Factor, Angle, L, 0, Math.Abs(Fn) & " kN/m" & drawAllScale.Material, MyLoadPen, TheFontX)
                    End If
                End If
            End If
            GraphDrawing2.DrawMark(g, xc, yc, q)
        End Sub


        ''' <summary>
        ''' Returns True when the stage's vertical loads are to be taken in the reverse direction.
        ''' That is always the case when VerReverseDowns is set. When only VerReverseUps is set, it
        ''' is the case if the report's StressCheckGEOcomp at Stage is below its m value. An
        ''' uncalculated design section returns False before either flag is checked.
        ''' </summary>
        Public Function DetermineLoadDirection(ByRef Stage As Integer, ByRef PROJreport As SummaryTableBuilder.DesignSection, ByRef Report As MOD_HelicalPileResults.HelicalPileResults, ByRef VerReverseUps As Boolean, ByRef VerReverseDowns As Boolean) As Boolean
            Dim LoadDirectionIsUp As Boolean = False
            If PROJreport.IsCalculated = False Then Return LoadDirectionIsUp


            If VerReverseDowns = True Then
                'Translate all vertical loads to the opposite direction, i.e. compression is the tension and vice versa
                Return True
            Else
                If VerReverseUps = True Then
                    If Report.StressCheckGEOcomp(Stage) < Report.m(Stage) Then
                        Return True
                    End If
                End If
            End If
            Return LoadDirectionIsUp
        End Function

        ''' <summary>
        ''' Draws the cached Mx total of Stage as a circle at the group's point, a 42-pixel line to
        ''' its right, and a curved leader labelled with the rounded moment; a zero moment draws
        ''' nothing. The point maps as xc + k × (X − Scale.Left) and yc + (Scale.Top − Z) × l, so Z
        ''' rises up the screen when l is positive.
        ''' </summary>
        Public Sub DrawMoment(ByRef g As Graphics, ByRef Stage As Integer, ByRef k As Double, ByRef l As Double,
                              ByRef xc As Double, ByRef yc As Double, ByRef Scale As ProjectInfoHelper.ProjectInfo2, ByRef Factor As Double, ByRef GraphicsFont As Font)
            Dim c As System.Drawing.Color
            Dim xMomentTemp, yMomentTemp As Double
            Dim Xc1, Yc1 As Single
            Dim txt As String
            Dim KatPinmoment As System.Drawing.Pen
            Dim ULTF As GraphDrawing2.SeriesStyle

            If MomentResults(Stage) = 0 Then Exit Sub
            c = Color.Red
            KatPinmoment = New Drawing.Pen(Color.Red)
            Dim MyBrush As New System.Drawing.SolidBrush(System.Drawing.Color.White)
            ULTF.ShowLine = False
            ULTF.LineWidth = 1
            ULTF.LinePen = New Drawing.Pen(System.Drawing.Color.DarkGray)
            ULTF.LinePen.Width = 2.0F
            ULTF.UseBackColor = True
            ULTF.BackColor = System.Drawing.Color.White
            ULTF.LineColor = System.Drawing.Color.DarkGray
            xMomentTemp = xc + k * (X - Scale.Left)
            yMomentTemp = yc + (Scale.Top - Z) * l
            txt = Math.Round(MomentResults(Stage), 3) & " kN" & Scale.Packaging
            c = Color.Red
            KatPinmoment.Color = Color.Red
            ULTF.LineColor = Color.Red
            Dim xL1, yL1 As Integer
            xL1 = CInt(xMomentTemp)
            yL1 = CInt(yMomentTemp)
            Xc1 = CSng(xMomentTemp - 4)
            Yc1 = CSng(yMomentTemp - 4)
            ' The circle is 8 pixels across and is centred on the point by the 4-pixel offset. It
            ' is filled white before the red outline is drawn, so the fill does not cover the
            ' outline.
            g.FillEllipse(MyBrush, Xc1, Yc1, 8.0F, 8.0F)
            g.DrawEllipse(KatPinmoment, Xc1, Yc1, 8.0F, 8.0F)
            g.DrawLine(KatPinmoment, xL1, yL1, xL1 + 42, yL1)
            ' The moment's sign picks the leader's start angle: 110° for a positive moment and 40°
            ' for a negative one, with the same 110° sweep argument in both cases.
            If MomentResults(Stage) > 0 Then
                Call GraphDrawing2.DrawLeaderAngle(g, xMomentTemp, yMomentTemp, 0, 110 * Math.PI / 180, 2, 1.5, Math.PI * 110 / 180, txt, c, GraphicsFont)
            ElseIf MomentResults(Stage) < 0 Then
                Call GraphDrawing2.DrawLeaderAngle(g, xMomentTemp, yMomentTemp, 0, 40 * Math.PI / 180, 2, 1.5, Math.PI * 110 / 180, txt, c, GraphicsFont)
            End If

        End Sub

        ''' <summary>
        ''' Sets the active flag of stages StartID to StopID on every load, with the range clamped
        ''' for each load by SetActiveState.
        ''' </summary>
        Sub SetActive(ByVal A As Boolean, ByVal StartID As Integer, ByVal StopID As Integer)

            For Each L In MyLoads
                L.SetActiveState(A, StartID, StopID)
            Next

        End Sub
        ''' <summary>
        ''' Stage edits go to every load so that all VAL lists keep the same stage indexing.
        ''' </summary>
        Sub AddStage()
            For Each L In MyLoads : L.AddStage() : Next
        End Sub
        Sub InsertStage(ByRef ID As Integer)
            For Each L In MyLoads : L.InsertStage(ID) : Next
        End Sub
        ''' <summary>
        ''' Removes the stage entry at ID from every load, and later stages move down one index. An
        ''' ID past a load's last stage raises ArgumentOutOfRangeException.
        ''' </summary>
        Sub DeleteStage(ByRef ID As Integer)
            For Each L In MyLoads : L.VAL.RemoveAt(ID) : Next
        End Sub
        ''' <summary>
        ''' The target stage receives a clone, so later edits to either stage do not affect the
        ''' other.
        ''' </summary>
        Sub CopyStage(ByVal FromID As Integer, ByVal ToID As Integer)
            For Each L In MyLoads : L.VAL(ToID) = L.VAL(FromID).Clone() : Next
        End Sub
        ''' <summary>
        ''' Scales coordinates and offsets by U.L, forces by U.PoissonRatio and moments by U.Moment.
        ''' When DoRound is set, forces and moments are rounded to U.rF decimals; lengths are not
        ''' rounded.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByVal DoRound As Boolean)
            X *= U.L : Y *= U.L : Z *= U.L
            For Each L In MyLoads
                L.OffsetX *= U.L : L.OffsetY *= U.L : L.OffsetZ *= U.L
                For Each S In L.VAL
                    S.FX *= U.PoissonRatio : S.FY *= U.PoissonRatio : S.FZ *= U.PoissonRatio
                    S.Mxx *= U.Moment : S.Myy *= U.Moment : S.Mzz *= U.Moment
                    If DoRound Then
                        S.FX = Math.Round(S.FX, U.rF) : S.FY = Math.Round(S.FY, U.rF) : S.FZ = Math.Round(S.FZ, U.rF)
                        S.Mxx = Math.Round(S.Mxx, U.rF) : S.Myy = Math.Round(S.Myy, U.rF) : S.Mzz = Math.Round(S.Mzz, U.rF)
                    End If
                Next
            Next
        End Sub
    End Class


    Partial Public Class BasicLoad
        'This is a very important sub class. It contains all loads for 
        Public Name As String
        ''' <summary>
        ''' One entry per stage, where index k holds stage k. The accessors below cap the stage
        ''' index at the last entry, so a list with one entry acts as the same load in every stage.
        ''' </summary>
        Public VAL As New List(Of StagePointLoad)
        ''' <summary>
        ''' Load position, copied from the group's coordinates when the load is created; DrawLoad
        ''' maps OffsetX and OffsetZ to the screen.
        ''' </summary>
        Public OffsetX, OffsetZ, OffsetY As Double
        Public Li As Double
        Public IsPermanent As Boolean
        ''' <summary>
        ''' Load category code. It selects the partial factors in CalculateStageLoad and the value
        ''' SetIsPermanent assigns.
        ''' </summary>
        Public Type As Integer
        Public LoadIsULT As Boolean
        Public IsSameAllStages As Boolean
        ''' <summary>
        ''' Loads flagged True are left out of every LoadGroup sum.
        ''' </summary>
        Public isDynamicExcitation As Boolean = False
        Public excitationMultiplierId As Integer = 0
        ''' <summary>
        ''' Compared by the two ReturnListMatchingExternalConnectionTag functions.
        ''' </summary>
        Public ExternalLoadConnectionTag As String = ""
        Sub New()
            IsSameAllStages = False
        End Sub
        ''' <summary>
        ''' Writes the load's settings and then its stage list. A load with no stages is first given
        ''' one default StagePointLoad, so saving changes the object and StagesCount is never below
        ''' 0. WriteXMLlist writes the stage list under its default element name StagePointLoadList,
        ''' with StagesList as the ID attribute.
        ''' </summary>
        Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)

            w.WriteStartElement("BasicLoad")
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("Name", Name)
            w.WriteElementString("X", OffsetX)
            w.WriteElementString("Y", OffsetY)
            w.WriteElementString("Z", OffsetZ)
            w.WriteElementString("IsPermanent", IsPermanent)
            w.WriteElementString("Type", Type)
            w.WriteElementString("LoadIsULT", LoadIsULT)
            w.WriteElementString("IsSameStages", IsSameAllStages)
            w.WriteElementString("IsDynamicExcitation", isDynamicExcitation)
            w.WriteElementString("excitationMultiplierId", excitationMultiplierId)
            w.WriteElementString("ExternalLoadConnectionTag", ExternalLoadConnectionTag)

            Dim i As Integer = -1
            If VAL Is Nothing = True Then VAL = New List(Of StagePointLoad)
            If VAL.Count = 0 Then
                VAL.Add(New StagePointLoad)
            End If

            i = VAL.Count - 1
            w.WriteElementString("StagesCount", i)

            StagePointLoad.WriteXMLlist(w, VAL, "StagesList")

            w.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Reads each known child element by name, so element order matters only for stages.
        ''' StagesCount replaces VAL with Count+1 default stages, which the per-stage "Stage"
        ''' elements then fill by ID; a "StagesList" element replaces VAL with the list parsed from
        ''' it. Values pass through VB's implicit conversion from text, which raises
        ''' InvalidCastException on text that does not parse.
        ''' </summary>
        Sub ReadFromXML(ByRef XL As Xml.XmlNode)

            For Each XL2 As Xml.XmlNode In XL.ChildNodes
                Select Case XL2.LocalName
                    Case "Name"
                        Name = XL2.InnerText
                    Case "X"
                        OffsetX = XL2.InnerText
                    Case "Z"
                        OffsetZ = XL2.InnerText
                    Case "IsPermanent"
                        IsPermanent = XL2.InnerText
                    Case "Type"
                        Type = XL2.InnerText
                    Case "LoadIsULT"
                        LoadIsULT = XL2.InnerText
                    Case "IsSameStages"
                        IsSameAllStages = XL2.InnerText
                    Case "IsDynamicExcitation"
                        isDynamicExcitation = XL2.InnerText
                    Case "excitationMultiplierId"
                        excitationMultiplierId = XL2.InnerText
                    Case "ExternalLoadConnectionTag"
                        ExternalLoadConnectionTag = XL2.InnerText
                    Case "StagesCount"
                        ' A negative count is raised to 0, so at least one stage exists.
                        Dim n As Integer = Math.Max(CInt(XL2.InnerText), 0)
                        VAL = New List(Of StagePointLoad)
                        For i = 0 To n
                            VAL.Add(New StagePointLoad)
                        Next
                    Case "Stage"
                        ' A Stage element must come after StagesCount, because its ID indexes the
                        ' slots created there.
                        Dim j As Integer = XL2.Attributes("ID").InnerText
                        For Each XL3 As Xml.XmlNode In XL2.ChildNodes
                            Select Case XL3.LocalName
                                Case "IsActive"
                                    VAL(j).IsActive = XL3.InnerText
                                Case "FX"
                                    VAL(j).FX = XL3.InnerText
                                Case "FZ"
                                    VAL(j).FZ = XL3.InnerText
                                Case "FY"
                                    VAL(j).FY = XL3.InnerText
                                Case "Mxx"
                                    VAL(j).Mxx = XL3.InnerText
                                Case "Myy"
                                    VAL(j).Myy = XL3.InnerText
                            End Select
                        Next
                    Case "StagesList"
                        StagePointLoad.ReadXMLlist(XL2.ChildNodes, VAL)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Codes 0 and 3 to 11 are permanent. Codes 1, 2 and 12 to 26, and any code not listed,
        ''' leave IsPermanent False. Call it again whenever Type changes.
        ''' </summary>
        Sub SetIsPermanent()
            IsPermanent = False
            Select Case Type
                Case 0 'LP,
                    IsPermanent = True
                Case 3 'LP,
                    IsPermanent = True
                Case 4 'LP,
                    IsPermanent = True
                Case 5 'LP,
                    IsPermanent = True
                Case 6 'LP,
                    IsPermanent = True
                Case 7 'LP,
                    IsPermanent = True
                Case 8 'LP,
                    IsPermanent = True
                Case 9 'LP,
                    IsPermanent = True
                Case 10 'LP,
                    IsPermanent = True
                Case 11 'PS
                    IsPermanent = True
                Case 1 'LS, 
                Case 2 'EQ,
                Case 12 'BR,
                Case 13 'CE, 
                Case 14 'CT,
                Case 15 'CV,
                Case 16 'FR, 
                Case 17 'ΓΔΣ,
                Case 18 'SH,
                Case 19 'IM,
                Case 20 'WA,
                Case 21 'ST
                Case 22 'WS, 
                Case 23 'WL,
                Case 24 'TG,
                Case 25 'TU,
                Case 26 'SE, 
            End Select
        End Sub
        ''' <summary>
        ''' When NumberOfStages is larger, default StagePointLoad entries are appended until the
        ''' last index equals it. Example: 2 entries and NumberOfStages 4 add indexes 2, 3 and 4. A
        ''' smaller target removes entries from the end of the list.
        ''' </summary>
        Sub ResetStages(ByRef NumberOfStages As Integer)
            Dim oldcount As Integer
            oldcount = VAL.Count - 1

            If (NumberOfStages <> oldcount) Then
                If NumberOfStages < oldcount Then
                    For i = oldcount To NumberOfStages - 1 Step -1
                        VAL.RemoveAt(i)
                    Next
                Else
                    For i = oldcount + 1 To NumberOfStages
                        VAL.Add(New StagePointLoad)
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' The new last stage is a clone of the previous last stage, so it starts with the same
        ''' forces and active flag. On an empty list, the new stage is active with zero forces.
        ''' </summary>
        Sub AddStage()
            Dim Stage0 As New StagePointLoad
            Dim LastStageCount = VAL.Count - 1
            If LastStageCount < 0 Then
                Stage0.IsActive = True
                VAL.Add(Stage0)
            Else
                Stage0 = VAL(LastStageCount).Clone()
                VAL.Add(Stage0)
            End If
        End Sub

        ''' <summary>
        ''' Gives the caller's variable a new deep clone. When a list element is passed, VB writes
        ''' the clone back into that list slot.
        ''' </summary>
        Sub CopyTo(ByRef B2 As BasicLoad)
            B2 = Clone()

        End Sub
        ''' <summary>
        ''' Clones stage ID and inserts the copy at ID, so stages ID and ID+1 hold equal values and
        ''' the old stage ID+1 and later move up one. Example: A, B, C with ID 1 become A, B, B, C.
        ''' </summary>
        Sub InsertStage(ByRef ID As Integer)
            Dim stg0 As New StagePointLoad
            stg0 = VAL.Item(ID).Clone
            VAL.Insert(ID, stg0)
        End Sub
        ''' <summary>
        ''' MemberwiseClone copies the value and string fields. VAL is then rebuilt from stage
        ''' clones, so the copy and the original share no StagePointLoad objects.
        ''' </summary>
        Function Clone() As BasicLoad
            Dim B2 As BasicLoad = DirectCast(MemberwiseClone(), BasicLoad)
            B2.VAL = New List(Of StagePointLoad)
            For Each S In VAL : B2.VAL.Add(S.Clone()) : Next
            Return B2
        End Function
        ''' <summary>
        ''' A StopID below 0 means the last stage. StopID is capped at the last index, and a StartID
        ''' beyond it changes nothing.
        ''' </summary>
        Sub SetActiveState(ByVal A As Boolean, Optional ByVal StartID As Integer = 0, Optional ByVal StopID As Integer = -1)
            If StopID < 0 Then StopID = VAL.Count - 1
            For i = StartID To Math.Min(StopID, VAL.Count - 1)
                VAL(i).IsActive = A
            Next
        End Sub
        ''' <summary>
        ''' NVL goes to FZ and NLL to FX; the other components and the active flags are left alone.
        ''' </summary>
        Sub SetLoadsStages(ByRef NVL As Double, ByRef NLL As Double, ByVal StartID As Integer, ByVal StopID As Integer)
            'vertical (FZ) and lateral (FX) load of the stages StartID to StopID
            For i = StartID To Math.Min(StopID, VAL.Count - 1)
                VAL(i).FZ = NVL : VAL(i).FX = NLL
            Next
        End Sub
        ''' <summary>
        ''' Writes all six components into every existing stage. It creates no stages and does not
        ''' touch IsActive.
        ''' </summary>
        Sub PassSameLoadToAllStages(ByRef FX As Double, ByRef FZ As Double, ByRef Mx As Double, ByRef FY As Double, ByRef [My] As Double, ByRef Mz As Double)

            For i = 0 To VAL.Count - 1
                VAL(i).FX = FX
                VAL(i).FZ = FZ
                VAL(i).Mxx = Mx
                VAL(i).FY = FY
                VAL(i).Myy = [My]
                VAL(i).Mzz = Mz
            Next

        End Sub
        Sub SetLoadsStages(ByRef NVL As Double, ByRef NLL As Double)
            SetLoadsStages(NVL, NLL, 0, VAL.Count - 1)
        End Sub

        ''' <summary>
        ''' Returns Pressure multiplied by a partial factor chosen from Type, the code case and the
        ''' sign of Pressure, or 0 when the load is inactive in the stage. StageID is capped at the
        ''' last stage, so a load with fewer entries repeats its last stage. VAL must hold at least
        ''' one entry; otherwise the index is -1 and the list throws.
        ''' </summary>
        Function CalculateStageLoad(ByRef Pressure As Double, ByRef SoilCase As SoilCodeDefaults.SoilCodeCase, ByRef StageType As Integer, ByRef StageID As Integer) As Double
            Dim FS, FSfav As Double
            FS = 1
            FSfav = 1

            Dim StageID2 As Integer = Math.Min(StageID, VAL.Count - 1)


            If IsActive(StageID2) = False Then
                Return 0
            End If
            ' Without the extended AASHTO definitions, codes 0 and 3–11 take F_LP/F_LPfavor and
            ' codes 1 and 12–26 take F_LV/F_LVfavor. Code 2 takes F_EQ with a favourable factor of
            ' 0, so an EQ load on its favourable side contributes nothing.
            If SoilCase.UseExtendedAASHTOdefinitions = False Then
                Select Case Type
                    Case 0 'LP
                        FS = SoilCase.F_LP
                        FSfav = SoilCase.F_LPfavor
                    Case 1 'LS
                        FS = SoilCase.F_LV
                        FSfav = SoilCase.F_LVfavor
                    Case 2 'EQ
                        FS = SoilCase.F_EQ
                        FSfav = 0
                    Case 3 'CR
                        FS = SoilCase.F_LP
                        FSfav = SoilCase.F_LPfavor
                    Case 4 'DW
                        FS = SoilCase.F_LP
                        FSfav = SoilCase.F_LPfavor
                    Case 5 'DD
                        FS = SoilCase.F_LP
                        FSfav = SoilCase.F_LPfavor
                    Case 6 'EH
                        FS = SoilCase.F_LP
                        FSfav = SoilCase.F_LPfavor
                    Case 7 'EL
                        FS = SoilCase.F_LP
                        FSfav = SoilCase.F_LPfavor
                    Case 8 'ES
                        FS = SoilCase.F_LP
                        FSfav = SoilCase.F_LPfavor
                    Case 9 'EV
                        FS = SoilCase.F_LP
                        FSfav = SoilCase.F_LPfavor
                    Case 10 'PS
                        FS = SoilCase.F_LP
                        FSfav = SoilCase.F_LPfavor
                    Case 11 'SH
                        FS = SoilCase.F_LP
                        FSfav = SoilCase.F_LPfavor
                    Case 12 'BR
                        FS = SoilCase.F_LV
                        FSfav = SoilCase.F_LVfavor
                    Case 13 'CE
                        FS = SoilCase.F_LV
                        FSfav = SoilCase.F_LVfavor
                    Case 14 'CT
                        FS = SoilCase.F_LV
                        FSfav = SoilCase.F_LVfavor
                    Case 15 'CV
                        FS = SoilCase.F_LV
                        FSfav = SoilCase.F_LVfavor
                    Case 16 'FR
                        FS = SoilCase.F_LV
                        FSfav = SoilCase.F_LVfavor
                    Case 17 'LL
                        FS = SoilCase.F_LV
                        FSfav = SoilCase.F_LVfavor
                    Case 18 'IM
                        FS = SoilCase.F_LV
                        FSfav = SoilCase.F_LVfavor
                    Case 19 'LS
                        FS = SoilCase.F_LV
                        FSfav = SoilCase.F_LVfavor
                    Case 20 'WA
                        FS = SoilCase.F_LV
                        FSfav = SoilCase.F_LVfavor
                    Case 21 'SE
                        FS = SoilCase.F_LV
                        FSfav = SoilCase.F_LVfavor
                    Case 22 'TG
                        FS = SoilCase.F_LV
                        FSfav = SoilCase.F_LVfavor
                    Case 23 'TU
                        FS = SoilCase.F_LV
                        FSfav = SoilCase.F_LVfavor
                    Case 24 'WA
                        FS = SoilCase.F_LV
                        FSfav = SoilCase.F_LVfavor
                    Case 25 'WL
                        FS = SoilCase.F_LV
                        FSfav = SoilCase.F_LVfavor
                    Case 26 'WS
                        FS = SoilCase.F_LV
                        FSfav = SoilCase.F_LVfavor
                End Select
            Else
                ' With the extended AASHTO definitions, each code 0–26 reads its own ValMax/ValMin
                ' pair, except code 20, which keeps F_LV/F_LVfavor. Codes 27 to 72 match no case
                ' in either table and keep the starting factors of 1, so they pass through
                ' unfactored.
                Select Case Type
                    Case 0
                        FS = SoilCase.FS_DeadLoad.ValMax
                        FSfav = SoilCase.FS_DeadLoad.ValMin
                    Case 1
                        FS = SoilCase.FS_LiveLoad.ValMax
                        FSfav = SoilCase.FS_LiveLoad.ValMin
                    Case 2
                        FS = SoilCase.FS_EQ.ValMax
                        FSfav = SoilCase.FS_EQ.ValMin
                    Case 3
                        FS = SoilCase.FS_CR.ValMax
                        FSfav = SoilCase.FS_CR.ValMin
                    Case 4
                        FS = SoilCase.FS_DW.ValMax
                        FSfav = SoilCase.FS_DW.ValMin
                    Case 5
                        FS = SoilCase.FS_DDRAG.ValMax
                        FSfav = SoilCase.FS_DDRAG.ValMin
                    Case 6
                        FS = SoilCase.FS_EH.ValMax
                        FSfav = SoilCase.FS_EH.ValMin
                    Case 7
                        FS = SoilCase.FS_EL.ValMax
                        FSfav = SoilCase.FS_EL.ValMin
                    Case 8
                        FS = SoilCase.FS_ES.ValMax
                        FSfav = SoilCase.FS_ES.ValMin
                    Case 9
                        FS = SoilCase.FS_EV.ValMax
                        FSfav = SoilCase.FS_EV.ValMin
                    Case 10
                        FS = SoilCase.FS_PS.ValMax
                        FSfav = SoilCase.FS_PS.ValMin
                    Case 11
                        FS = SoilCase.FS_SH.ValMax
                        FSfav = SoilCase.FS_SH.ValMin
                    Case 12
                        FS = SoilCase.FS_BR.ValMax
                        FSfav = SoilCase.FS_BR.ValMin
                    Case 13
                        FS = SoilCase.FS_CE.ValMax
                        FSfav = SoilCase.FS_CE.ValMin
                    Case 14
                        FS = SoilCase.FS_CT.ValMax
                        FSfav = SoilCase.FS_CT.ValMin
                    Case 15
                        FS = SoilCase.FS_CV.ValMax
                        FSfav = SoilCase.FS_CV.ValMin
                    Case 16
                        FS = SoilCase.FS_FR.ValMax
                        FSfav = SoilCase.FS_FR.ValMin
                    Case 17
                        FS = SoilCase.FS_Other.ValMax
                        FSfav = SoilCase.FS_Other.ValMin
                    Case 18
                        FS = SoilCase.FS_IM.ValMax
                        FSfav = SoilCase.FS_IM.ValMin
                    Case 19
                        FS = SoilCase.FS_LS.ValMax
                        FSfav = SoilCase.FS_LS.ValMin
                    Case 20
                        FS = SoilCase.F_LV
                        FSfav = SoilCase.F_LVfavor
                    Case 21
                        FS = SoilCase.FS_SE.ValMax
                        FSfav = SoilCase.FS_SE.ValMin
                    Case 22
                        FS = SoilCase.FS_TG.ValMax
                        FSfav = SoilCase.FS_TG.ValMin
                    Case 23
                        FS = SoilCase.FS_TU.ValMax
                        FSfav = SoilCase.FS_TU.ValMin
                    Case 24
                        FS = SoilCase.FS_WA.ValMax
                        FSfav = SoilCase.FS_WA.ValMin
                    Case 25
                        FS = SoilCase.FS_WL.ValMax
                        FSfav = SoilCase.FS_WL.ValMin
                    Case 26
                        FS = SoilCase.FS_WS.ValMax
                        FSfav = SoilCase.FS_WS.ValMin
                End Select
            End If

            ' For codes above 72 with BS 6349 definitions, codes 73–85 take their own pairs and
            ' the live-load fallback below is skipped. Without them, the live-load pair of the
            ' active definitions is used, with codes 82–84 overriding it. Under BS 6349, codes
            ' above 85 keep factors of 1 unless an AS1170 range below applies.
            If Type > 72 Then
                If SoilCase.HasExtendedBS_6349_definitions = True Then
                    Select Case Type
                        Case 73 'WT
                            FS = SoilCase.FS_WT.ValMax
                            FSfav = SoilCase.FS_WT.ValMin
                        Case 74 'WV
                            FS = SoilCase.FS_WV.ValMax
                            FSfav = SoilCase.FS_WV.ValMin
                        Case 75 'FA_T
                            FS = SoilCase.FS_FA_T.ValMax
                            FSfav = SoilCase.FS_FA_T.ValMin
                        Case 76 'FA_C
                            FS = SoilCase.FS_FA_C.ValMax
                            FSfav = SoilCase.FS_FA_C.ValMin
                        Case 77 'FA_L
                            FS = SoilCase.FS_FA_L.ValMax
                            FSfav = SoilCase.FS_FA_L.ValMin
                        Case 78 'FA_B
                            FS = SoilCase.FS_FA_B.ValMax
                            FSfav = SoilCase.FS_FA_B.ValMin
                        Case 79 'BT_D
                            FS = SoilCase.FS_BT_D.ValMax
                            FSfav = SoilCase.FS_BT_D.ValMin
                        Case 80 'MR
                            FS = SoilCase.FS_MR.ValMax
                            FSfav = SoilCase.FS_MR.ValMin
                        Case 81 'MR_E
                            FS = SoilCase.FS_MR_E.ValMax
                            FSfav = SoilCase.FS_MR_E.ValMin
                        Case 82 'TH
                            FS = SoilCase.FS_TH.ValMax
                            FSfav = SoilCase.FS_TH.ValMin
                        Case 83 'Snow
                            FS = SoilCase.FS_SNOW.ValMax
                            FSfav = SoilCase.FS_SNOW.ValMin
                        Case 84 'CRANE_LL
                            FS = SoilCase.FS_CRANE_LL.ValMax
                            FSfav = SoilCase.FS_CRANE_LL.ValMin
                        Case 85 'CRANE_DL
                            FS = SoilCase.FS_CRANE_DL.ValMax
                            FSfav = SoilCase.FS_CRANE_DL.ValMin
                    End Select
                    GoTo HereFS
                End If
                If SoilCase.UseExtendedAASHTOdefinitions = True Then
                    FS = SoilCase.FS_LiveLoad.ValMax
                    FSfav = SoilCase.FS_LiveLoad.ValMin
                Else
                    FS = SoilCase.F_LV
                    FSfav = SoilCase.F_LVfavor
                End If
                Select Case Type
                    Case 82 'SNOW
                        FS = SoilCase.FS_SNOW.ValMax
                        FSfav = SoilCase.FS_SNOW.ValMin
                    Case 83 'CRANE_LL
                        FS = SoilCase.FS_CRANE_LL.ValMax
                        FSfav = SoilCase.FS_CRANE_LL.ValMin
                    Case 84 'CRANE_DL
                        FS = SoilCase.FS_CRANE_DL.ValMax
                        FSfav = SoilCase.FS_CRANE_DL.ValMin
                End Select
HereFS:
                Select Case Type
                    Case 37 'EC7
                        FS = SoilCase.FS_AccidentalPrimary.ValMax
                        FSfav = SoilCase.FS_AccidentalPrimary.ValMin
                    Case 39 'EC7ACC
                        FS = SoilCase.FS_AccidentalSecondary.ValMax
                        FSfav = SoilCase.FS_AccidentalSecondary.ValMin
                        If SoilCase.HasAccidentalEC7 = True Then
                            FS = SoilCase.FS_AccidentalTertiary.ValMax
                            FSfav = SoilCase.FS_AccidentalTertiary.ValMin
                        End If
                End Select
                ' Codes 172–263 take the AS1170 pairs when the case has them, and codes 182–263
                ' then keep the factors chosen above. When the case has no AS1170 factors, these
                ' codes fall back to F_LV/F_LVfavor.
                If Type >= 172 And Type <= 263 Then
                    If SoilCase.HasAS1170Factors = True Then
                        Select Case Type
                            Case 172 'Floors Distributed
                                FS = SoilCase.FS_AS1170_FLOORS_DISTRIBUTED.ValMax
                                FSfav = SoilCase.FS_AS1170_FLOORS_DISTRIBUTED.ValMin
                            Case 173 'Floors Distributed Storage Other
                                FS = SoilCase.FS_AS1170_FLOORS_DISTRIBUTED_STORAGE_OTHER.ValMax
                                FSfav = SoilCase.FS_AS1170_FLOORS_DISTRIBUTED_STORAGE_OTHER.ValMin
                            Case 174 'Roofs Distributed Used As Floor
                                FS = SoilCase.FS_AS1170_ROOFS_DISTRIBUTED_USED_FLOOR_ACT.ValMax
                                FSfav = SoilCase.FS_AS1170_ROOFS_DISTRIBUTED_USED_FLOOR_ACT.ValMin
                            Case 175 'Roofs Distributed Other
                                FS = SoilCase.FS_AS1170_ROOFS_DISTRIBUTED_OTHER.ValMax
                                FSfav = SoilCase.FS_AS1170_ROOFS_DISTRIBUTED_OTHER.ValMin
                            Case 176 'Floors Concentrated
                                FS = SoilCase.FS_AS1170_FLOORS_CONCENTRATED.ValMax
                                FSfav = SoilCase.FS_AS1170_FLOORS_CONCENTRATED.ValMin
                            Case 177 'Floors Concentrated Domestic Offices
                                FS = SoilCase.FS_AS1170_FLOORS_CONCENTRATED_DOMESTIC.ValMax
                                FSfav = SoilCase.FS_AS1170_FLOORS_CONCENTRATED_DOMESTIC.ValMin
                            Case 178 'Roofs Concentrated Used As Floor
                                FS = SoilCase.FS_AS1170_ROOFS_CONCENTRATED_USED_FLOOR_ACT.ValMax
                                FSfav = SoilCase.FS_AS1170_ROOFS_CONCENTRATED_USED_FLOOR_ACT.ValMin
                            Case 179 'Roofs Concentrated Other
                                FS = SoilCase.FS_AS1170_ROOFS_CONCENTRATED_OTHER.ValMax
                                FSfav = SoilCase.FS_AS1170_ROOFS_CONCENTRATED_OTHER.ValMin
                            Case 180 'Roofs Concentrated Ballustrades Etc
                                FS = SoilCase.FS_AS1170_ROOFS_CONCENTRATED_BALLUSTRADES.ValMax
                                FSfav = SoilCase.FS_AS1170_ROOFS_CONCENTRATED_BALLUSTRADES.ValMin
                            Case 181 'Long Term Tare Weight
                                FS = SoilCase.FS_AS1170_LONG_TERM_MACHINE_TARE_WEIGHT.ValMax
                                FSfav = SoilCase.FS_AS1170_LONG_TERM_MACHINE_TARE_WEIGHT.ValMin
                        End Select
                    Else
                        FSfav = SoilCase.F_LVfavor
                        FS = SoilCase.F_LV
                    End If
                End If
                ' Codes 301–305 take the five additional pairs when AS1170 factors exist.
                ' Otherwise F_WaterRES becomes the factor and F_WaterDR the favourable one.
                If Type >= 301 And Type <= 305 Then
                    If SoilCase.HasAS1170Factors = True Then
                        Select Case Type
                            Case 301
                                FS = SoilCase.FS_Additional1.ValMax
                                FSfav = SoilCase.FS_Additional1.ValMin
                            Case 302
                                FS = SoilCase.FS_Additional2.ValMax
                                FSfav = SoilCase.FS_Additional2.ValMin
                            Case 303
                                FS = SoilCase.FS_Additional3.ValMax
                                FSfav = SoilCase.FS_Additional3.ValMin
                            Case 304
                                FS = SoilCase.FS_Additional4.ValMax
                                FSfav = SoilCase.FS_Additional4.ValMin
                            Case 305
                                FS = SoilCase.FS_Additional5.ValMax
                                FSfav = SoilCase.FS_Additional5.ValMin
                        End Select
                    Else
                        FSfav = SoilCase.F_WaterDR
                        FS = SoilCase.F_WaterRES
                    End If
                End If
            End If
            Dim Fres As Double
            Fres = 1
            ' Sign rule: with StageType above 0, a Pressure of zero or more takes FS and a
            ' negative one takes FSfav. StageType below 0 reverses this, and StageType 0 always
            ' takes FS. Example with FS 1.5 and FSfav 0.9: Pressure 10 gives 15 for StageType 1
            ' and 9 for -1, and Pressure -10 gives -9 for 1 and -15 for -1.
            If StageType > 0 Then
                If Pressure >= 0 Then
                    Fres = FS
                Else
                    Fres = FSfav
                End If
            ElseIf StageType < 0 Then
                If Pressure >= 0 Then
                    Fres = FSfav
                Else
                    Fres = FS
                End If

            Else
                Fres = FS
            End If
            CalculateStageLoad = Pressure * Fres
        End Function
        ''' <summary>
        ''' Draws this load's stage-i force as one leader from the load's own offset. The direction
        ''' comes from FX and FZ through FindAnglefromX, and the length is the rounded resultant ×
        ''' LoadFactor, labelled with the number only. A stage past the last entry draws the last
        ''' stage. Inactive stages are drawn as a thin dashed grey leader with an unfilled marker.
        ''' </summary>
        Sub DrawLoad(ByRef g As Graphics, ByVal i As Integer, ByVal xc0 As Integer, ByVal yc0 As Integer, ByRef MyScaleXY As GraphDrawing2.GraphSettings, ByVal drawAllScale As ProjectInfoHelper.ProjectInfo2, ByVal LoadFactor As Double, ByRef printing As Boolean, ByRef extcolor As Integer, ByRef TheFontX As System.Drawing.Font)


            Dim xc, yc As Integer
            Dim Factor As Double

            Factor = LoadFactor
            Dim L As Integer = 8
            Dim MyLoadPen As New Pen(System.Drawing.Color.DimGray)
            Dim MyBrush As New SolidBrush(System.Drawing.Color.Red)

            Dim kx As Double = MyScaleXY.XScale
            Dim ky As Double = MyScaleXY.YScale
            Dim flipX, flipY, mnx, mny As Double
            If MyScaleXY.ReverseXAxis = False Then
                flipX = 1
                mnx = MyScaleXY.Xmin
            Else
                flipX = -1
                mnx = MyScaleXY.Xmax
            End If
            If MyScaleXY.DrawCurve = False Then
                flipY = 1
                mny = MyScaleXY.Ymin
            Else
                flipY = -1
                mny = MyScaleXY.Ymax
            End If
            MyLoadPen.Width = 1.0F
            xc = CInt(xc0 + (OffsetX - mnx) * flipX * kx)
            yc = CInt(yc0 + (OffsetZ - mny) * flipY * ky)
            MyLoadPen.Color = System.Drawing.Color.Red
            Dim Angle, NF As Double

            Dim q As GraphDrawing2.SeriesStyle
            Try
                Angle = GeometryHelpers.FindAnglefromX(FX(i), FZ(i), 0, 0)
            Catch ex As Exception

            End Try
            q.MarkerSize = 3
            If IsActive(i) Then
                MyLoadPen.Width = 2.0F
                MyLoadPen.Color = System.Drawing.Color.Red
                MyLoadPen.DashStyle = Drawing2D.DashStyle.Solid
                q.LineColor = System.Drawing.Color.Red
                q.BackColor = System.Drawing.Color.White
                q.UseBackColor = True
                q.MarkerSize = 4
                q.LineWidth = 4
            Else
                MyLoadPen.Width = 1.0F
                MyLoadPen.Color = System.Drawing.Color.DimGray
                MyLoadPen.DashStyle = Drawing2D.DashStyle.Dash
                q.LineColor = System.Drawing.Color.DimGray
                q.BackColor = System.Drawing.Color.White
                q.UseBackColor = False
                q.MarkerSize = 4
                q.LineWidth = 4
            End If
            If printing = True Then
                MyLoadPen.Color = System.Drawing.Color.FromArgb(extcolor, MyLoadPen.Color.R, MyLoadPen.Color.G, MyLoadPen.Color.B)
                MyBrush.Color = System.Drawing.Color.FromArgb(extcolor, MyBrush.Color.R, MyBrush.Color.G, MyBrush.Color.B)
            End If
            ' Example: FX 6 and FZ 8 give NF 10.
            NF = Math.Round((FX(i) ^ 2 + FZ(i) ^ 2) ^ 0.5, 3)
            GraphDrawing2.DrawLeader(g, xc, yc, NF * Factor, Angle, L, 0, CStr(NF), MyLoadPen, TheFontX)

            GraphDrawing2.DrawMark(g, xc, yc, q)

        End Sub

        ''' <summary>
        ''' Fills a string table whose first index is the row: 0 the stage number, 1 ON/OFF, 2–4 FZ,
        ''' FX, FY, and 5–6 Mxx, Myy. The second index is the column: columns 0 and 1 hold headings
        ''' and column i+2 holds stage i, so 3 stages size the table (6, 4). Forces are rounded to
        ''' sng.Style digits and moments to sng.Flags digits, and inactive stages show N/A.
        ''' </summary>
        Sub GenerateTable(ByRef MyTable(,) As String, ByRef sng As ProjectInfoHelper.ProjectInfo2)
            Dim NStages As Integer = VAL.Count - 1

            ReDim MyTable(6, NStages + 2)

            MyTable(0, 0) = "Load Group"
            MyTable(0, 1) = ""
            MyTable(1, 0) = "α/α"
            MyTable(1, 1) = "Φάση/Phase"
            MyTable(2, 0) = "Fz"
            MyTable(2, 1) = "Total Load" & " (" & sng.Material & ")"
            MyTable(3, 0) = "Fx"
            MyTable(3, 1) = "Total Load" & " (" & sng.Material & ")"
            MyTable(4, 0) = "Fy"
            MyTable(4, 1) = "Total Load" & " (" & sng.Material & ")"
            MyTable(5, 0) = "Mxx"
            MyTable(5, 1) = "Total Load" & " (" & sng.Packaging & ")"
            MyTable(6, 0) = "Myy"
            MyTable(6, 1) = "Total Load" & " (" & sng.Packaging & ")"
            For i = 0 To NStages
                Dim j As Integer = i + 2
                MyTable(0, j) = i

                If IsActive(i) = True Then
                    MyTable(1, j) = "ON"
                    MyTable(2, j) = Math.Round(FZ(i), sng.Style)
                    MyTable(3, j) = Math.Round(FX(i), sng.Style)
                    MyTable(4, j) = Math.Round(FY(i), sng.Style)
                    MyTable(5, j) = Math.Round(Mx(i), sng.Flags)
                    MyTable(6, j) = Math.Round([My](i), sng.Flags)

                Else
                    MyTable(1, j) = "OFF"
                    MyTable(2, j) = "N/A"
                    MyTable(3, j) = "N/A"
                    MyTable(4, j) = "N/A"
                    MyTable(5, j) = "N/A"
                    MyTable(6, j) = "N/A"
                End If


            Next
        End Sub
        ''' <summary>
        ''' Stage accessors cap the index at the last stage, so index 5 on a 3-stage load reads
        ''' stage 2. A negative index or an empty VAL throws.
        ''' </summary>
        Function FX(ByRef i As Integer) As Double
            Dim j As Integer = Math.Min(i, VAL.Count - 1)
            Return VAL(j).FX
        End Function
        Function FY(ByRef i As Integer) As Double
            Dim j As Integer = Math.Min(i, VAL.Count - 1)
            Return VAL(j).FY
        End Function
        Function FZ(ByRef i As Integer) As Double
            Dim j As Integer = Math.Min(i, VAL.Count - 1)
            Return VAL(j).FZ
        End Function
        Function Mx(ByRef i As Integer) As Double
            Dim j As Integer = Math.Min(i, VAL.Count - 1)
            Return VAL(j).Mxx
        End Function
        Function [My](ByRef i As Integer) As Double
            Dim j As Integer = Math.Min(i, VAL.Count - 1)
            Return VAL(j).Myy
        End Function
        Function Mz(ByRef i As Integer) As Double
            Dim j As Integer = Math.Min(i, VAL.Count - 1)
            Return VAL(j).Mzz
        End Function
        Function IsActive(ByRef i As Integer) As Boolean
            Dim j As Integer = Math.Min(i, VAL.Count - 1)
            Return VAL(j).IsActive
        End Function
        ''' <summary>
        ''' Returns the loads whose tag equals the given one, in list order. The entries are the
        ''' same objects, not copies, so edits to them reach the source list.
        ''' </summary>
        Public Shared Function ReturnListMatchingExternalConnectionTag(ByRef ExternalLoadConnectionTag As String, ByRef ListB As List(Of BasicLoad)) As List(Of BasicLoad)
            Dim newList As New List(Of BasicLoad)
            For Each B In ListB
                If B.ExternalLoadConnectionTag = ExternalLoadConnectionTag Then newList.Add(B)
            Next
            Return newList
        End Function
        ''' <summary>
        ''' Returns the positions of the matching loads in ascending order instead of the loads; an
        ''' empty list means no match.
        ''' </summary>
        Public Shared Function ReturnListMatchingExternalConnectionTagIndex(ByRef ExternalLoadConnectionTag As String, ByRef ListB As List(Of BasicLoad)) As List(Of Integer)
            Dim newList As New List(Of Integer)
            For i = 0 To ListB.Count - 1
                If ListB(i).ExternalLoadConnectionTag = ExternalLoadConnectionTag Then newList.Add(i)
            Next
            Return newList
        End Function
    End Class
    Partial Public Class StagedLoad
        Public DetectPath As PathDetection.PathShape 'selection outline, built by the drawing routines

        ''' <summary>
        ''' Sizes every per-stage array to Stages entries (upper bound Stages−1). Stages is typed
        ''' Object, so the subtraction is late-bound and the value must be numeric. The
        ''' parameterless constructor leaves all arrays Nothing until ResetStages or ReadFromXML
        ''' sizes them.
        ''' </summary>
        Sub New(ByVal Stages As Object)
            IsSameAllStages = False
            ReDim Qxs(Stages - 1)
            ReDim Qxf(Stages - 1)
            ReDim Qys(Stages - 1)
            ReDim Qyf(Stages - 1)
            ReDim Qzs(Stages - 1)
            ReDim Qzf(Stages - 1)
            ReDim Li(Stages - 1)
            ReDim Lf(Stages - 1)
            ReDim IsActive(Stages - 1)
        End Sub
        Sub New()

        End Sub

        Public name As String

        Public Type As Integer
        ''' <summary>
        ''' Per-stage intensities at the two ends of the loaded length Li to Lf, one pair per axis.
        ''' ForceHor and ForceVer multiply their average by that length, so the load varies linearly
        ''' between the ends.
        ''' </summary>
        Public Qxs() As Double
        Public Qxf() As Double
        Public Qys() As Double
        Public Qyf() As Double

        Public Qzs() As Double
        Public Qzf() As Double
        Public Li() As Double
        Public Lf() As Double
        Public IsActive() As Boolean
        Public IsPermanent As Boolean
        Public LoadIsULT As Boolean
        Public IsSameAllStages As Boolean
        Public FoundationModel As PathDetection.PathShape


        ''' <summary>
        ''' Copies every stage and the three flags into a new object sized by Qxs. The function has
        ''' no declared type, so the result comes back as Object and callers must cast it. Only the
        ''' fields assigned here reach the copy.
        ''' </summary>
        Function copyme()
            Dim G0 As New StagedLoad(Qxs.GetUpperBound(0) + 1)
            G0.name = name
            G0.Type = Type
            For i = 0 To Qxs.GetUpperBound(0)
                G0.Qxs(i) = Qxs(i)
                G0.Qxf(i) = Qxf(i)
                G0.Qys(i) = Qys(i)
                G0.Qyf(i) = Qyf(i)
                G0.Qzs(i) = Qzs(i)
                G0.Qzf(i) = Qzf(i)
                G0.Lf(i) = Lf(i)
                G0.Li(i) = Li(i)
                G0.IsActive(i) = IsActive(i)
            Next
            G0.IsPermanent = IsPermanent
            G0.LoadIsULT = LoadIsULT
            G0.IsSameAllStages = IsSameAllStages
            Return G0
        End Function
        ''' <summary>
        ''' Writes the load under an element named lCopyArray, with one Stage element per index. If
        ''' IsActive is Nothing, each array is first given one zeroed slot, so saving changes the
        ''' object. StagesCount is the upper index.
        ''' </summary>
        Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement("lCopyArray")
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("Name", name)
            w.WriteElementString("IsPermanent", IsPermanent)
            w.WriteElementString("Type", Type)
            w.WriteElementString("LoadIsULT", LoadIsULT)
            w.WriteElementString("IsSameStages", IsSameAllStages)
            Dim i As Integer = -1
            If IsActive Is Nothing = True Then
                ReDim Preserve IsActive(0)
                ReDim Preserve Qxs(0)
                ReDim Preserve Qxf(0)
                ReDim Preserve Qys(0)
                ReDim Preserve Qyf(0)
                ReDim Preserve Qzs(0)
                ReDim Preserve Qzf(0)
                ReDim Preserve Li(0)
                ReDim Preserve Lf(0)
                i = 0
            End If
            i = IsActive.GetUpperBound(0)

            w.WriteElementString("StagesCount", i)
            For j = 0 To i
                w.WriteStartElement("Stage")
                w.WriteAttributeString("ID", j)
                w.WriteElementString("IsActive", IsActive(j))
                w.WriteElementString("Qxs", Qxs(j))
                w.WriteElementString("Qxf", Qxf(j))
                w.WriteElementString("Qys", Qys(j))
                w.WriteElementString("Qyf", Qyf(j))
                w.WriteElementString("Qzs", Qzs(j))
                w.WriteElementString("Qzf", Qzf(j))
                w.WriteElementString("Li", Li(j))
                w.WriteElementString("Lf", Lf(j))
                w.WriteEndElement()
            Next

            w.WriteEndElement()

        End Sub

        ''' <summary>
        ''' StagesCount must come before the Stage elements. It reallocates all nine arrays to that
        ''' upper bound, raising negative counts to 0, and each Stage element then writes its values
        ''' at its ID. A Stage ID past the upper bound raises IndexOutOfRangeException.
        ''' </summary>
        Sub ReadFromXML(ByRef XL As Xml.XmlNode)
            For Each XL2 As Xml.XmlNode In XL.ChildNodes
                Select Case XL2.LocalName
                    Case "Name"
                        name = XL2.InnerText
                    Case "IsPermanent"
                        IsPermanent = XL2.InnerText
                    Case "Type"
                        Type = XL2.InnerText
                    Case "LoadIsULT"
                        LoadIsULT = XL2.InnerText
                    Case "IsSameStages"
                        IsSameAllStages = XL2.InnerText
                    Case "StagesCount"
                        Dim n As Integer = XL2.InnerText
                        n = Math.Max(n, 0)
                        ReDim IsActive(n)
                        ReDim Qxs(n)
                        ReDim Qxf(n)
                        ReDim Qys(n)
                        ReDim Qyf(n)
                        ReDim Qzs(n)
                        ReDim Qzf(n)
                        ReDim Li(n)
                        ReDim Lf(n)
                    Case "Stage"
                        Dim j As Integer = XL2.Attributes("ID").InnerText

                        For Each XL3 As Xml.XmlNode In XL2.ChildNodes
                            Select Case XL3.LocalName
                                Case "IsActive"
                                    IsActive(j) = XL3.InnerText
                                Case "Qxs"
                                    Qxs(j) = XL3.InnerText
                                Case "Qxf"
                                    Qxf(j) = XL3.InnerText
                                Case "Qys"
                                    Qys(j) = XL3.InnerText
                                Case "Qyf"
                                    Qyf(j) = XL3.InnerText
                                Case "Qzs"
                                    Qzs(j) = XL3.InnerText
                                Case "Qzf"
                                    Qzf(j) = XL3.InnerText
                                Case "Li"
                                    Li(j) = XL3.InnerText
                                Case "Lf"
                                    Lf(j) = XL3.InnerText
                            End Select
                        Next
                End Select
            Next

        End Sub

        ''' <summary>
        ''' Resultant of a linearly varying load: the loaded length times the mean intensity.
        ''' Example: Li 1, Lf 4, Qxs 10 and Qxf 20 give 3 × 15 = 45. The untyped parameter and the
        ''' missing return type make both functions late-bound.
        ''' </summary>
        Function ForceHor(ByVal i)
            Return (Lf(i) - Li(i)) * (Qxf(i) + Qxs(i)) / 2
        End Function

        ''' <summary>
        ''' Same formula, applied to the Z intensities.
        ''' </summary>
        Function ForceVer(ByVal i)
            Return (Lf(i) - Li(i)) * (Qzf(i) + Qzs(i)) / 2
        End Function
        ''' <summary>
        ''' Uses the same factor choice and sign rule as BasicLoad.CalculateStageLoad, but has no
        ''' stage index and no active check, so the caller must skip inactive stages itself. Under
        ''' the extended AASHTO definitions, codes 37, 38 and 39 also take the snow, crane live and
        ''' crane dead pairs.
        ''' </summary>
        Function CalculateStageLoad(ByRef Pressure As Double, ByRef SoilCase As SoilCodeDefaults.SoilCodeCase, ByRef StageType As Integer) As Double
            Dim FS, FSfav As Double
            FS = 1
            FSfav = 1

            If SoilCase.UseExtendedAASHTOdefinitions = False Then
                Select Case Type
                    Case 0 'LP
                        FS = SoilCase.F_LP
                        FSfav = SoilCase.F_LPfavor
                    Case 1 'LS
                        FS = SoilCase.F_LV
                        FSfav = SoilCase.F_LVfavor
                    Case 2 'EQ
                        FS = SoilCase.F_EQ
                        FSfav = 0
                    Case 3 'CR
                        FS = SoilCase.F_LP
                        FSfav = SoilCase.F_LPfavor
                    Case 4 'DW
                        FS = SoilCase.F_LP
                        FSfav = SoilCase.F_LPfavor
                    Case 5 'DD
                        FS = SoilCase.F_LP
                        FSfav = SoilCase.F_LPfavor
                    Case 6 'EH
                        FS = SoilCase.F_LP
                        FSfav = SoilCase.F_LPfavor
                    Case 7 'EL
                        FS = SoilCase.F_LP
                        FSfav = SoilCase.F_LPfavor
                    Case 8 'ES
                        FS = SoilCase.F_LP
                        FSfav = SoilCase.F_LPfavor
                    Case 9 'EV
                        FS = SoilCase.F_LP
                        FSfav = SoilCase.F_LPfavor
                    Case 10 'PS
                        FS = SoilCase.F_LP
                        FSfav = SoilCase.F_LPfavor
                    Case 11 'SH
                        FS = SoilCase.F_LP
                        FSfav = SoilCase.F_LPfavor
                    Case 12 'BR
                        FS = SoilCase.F_LV
                        FSfav = SoilCase.F_LVfavor
                    Case 13 'CE
                        FS = SoilCase.F_LV
                        FSfav = SoilCase.F_LVfavor
                    Case 14 'CT
                        FS = SoilCase.F_LV
                        FSfav = SoilCase.F_LVfavor
                    Case 15 'CV
                        FS = SoilCase.F_LV
                        FSfav = SoilCase.F_LVfavor
                    Case 16 'FR
                        FS = SoilCase.F_LV
                        FSfav = SoilCase.F_LVfavor
                    Case 17 'LL
                        FS = SoilCase.F_LV
                        FSfav = SoilCase.F_LVfavor
                    Case 18 'IM
                        FS = SoilCase.F_LV
                        FSfav = SoilCase.F_LVfavor
                    Case 19 'LS
                        FS = SoilCase.F_LV
                        FSfav = SoilCase.F_LVfavor
                    Case 20 'WA
                        FS = SoilCase.F_LV
                        FSfav = SoilCase.F_LVfavor
                    Case 21 'SE
                        FS = SoilCase.F_LV
                        FSfav = SoilCase.F_LVfavor
                    Case 22 'TG
                        FS = SoilCase.F_LV
                        FSfav = SoilCase.F_LVfavor
                    Case 23 'TU
                        FS = SoilCase.F_LV
                        FSfav = SoilCase.F_LVfavor
                    Case 24 'WA
                        FS = SoilCase.F_LV
                        FSfav = SoilCase.F_LVfavor
                    Case 25 'WL
                        FS = SoilCase.F_LV
                        FSfav = SoilCase.F_LVfavor
                    Case 26 'WS
                        FS = SoilCase.F_LV
                        FSfav = SoilCase.F_LVfavor
                End Select
            Else
                Select Case Type
                    Case 0
                        FS = SoilCase.FS_DeadLoad.ValMax
                        FSfav = SoilCase.FS_DeadLoad.ValMin
                    Case 1
                        FS = SoilCase.FS_LiveLoad.ValMax
                        FSfav = SoilCase.FS_LiveLoad.ValMin
                    Case 2
                        FS = SoilCase.FS_EQ.ValMax
                        FSfav = SoilCase.FS_EQ.ValMin
                    Case 3
                        FS = SoilCase.FS_CR.ValMax
                        FSfav = SoilCase.FS_CR.ValMin
                    Case 4
                        FS = SoilCase.FS_DW.ValMax
                        FSfav = SoilCase.FS_DW.ValMin
                    Case 5
                        FS = SoilCase.FS_DDRAG.ValMax
                        FSfav = SoilCase.FS_DDRAG.ValMin
                    Case 6
                        FS = SoilCase.FS_EH.ValMax
                        FSfav = SoilCase.FS_EH.ValMin
                    Case 7
                        FS = SoilCase.FS_EL.ValMax
                        FSfav = SoilCase.FS_EL.ValMin
                    Case 8
                        FS = SoilCase.FS_ES.ValMax
                        FSfav = SoilCase.FS_ES.ValMin
                    Case 9
                        FS = SoilCase.FS_EV.ValMax
                        FSfav = SoilCase.FS_EV.ValMin
                    Case 10
                        FS = SoilCase.FS_PS.ValMax
                        FSfav = SoilCase.FS_PS.ValMin
                    Case 11
                        FS = SoilCase.FS_SH.ValMax
                        FSfav = SoilCase.FS_SH.ValMin
                    Case 12
                        FS = SoilCase.FS_BR.ValMax
                        FSfav = SoilCase.FS_BR.ValMin
                    Case 13
                        FS = SoilCase.FS_CE.ValMax
                        FSfav = SoilCase.FS_CE.ValMin
                    Case 14
                        FS = SoilCase.FS_CT.ValMax
                        FSfav = SoilCase.FS_CT.ValMin
                    Case 15
                        FS = SoilCase.FS_CV.ValMax
                        FSfav = SoilCase.FS_CV.ValMin
                    Case 16
                        FS = SoilCase.FS_FR.ValMax
                        FSfav = SoilCase.FS_FR.ValMin
                    Case 17
                        FS = SoilCase.FS_Other.ValMax
                        FSfav = SoilCase.FS_Other.ValMin
                    Case 18
                        FS = SoilCase.FS_IM.ValMax
                        FSfav = SoilCase.FS_IM.ValMin
                    Case 19
                        FS = SoilCase.FS_LS.ValMax
                        FSfav = SoilCase.FS_LS.ValMin
                    Case 20
                        FS = SoilCase.F_LV
                        FSfav = SoilCase.F_LVfavor
                    Case 21
                        FS = SoilCase.FS_SE.ValMax
                        FSfav = SoilCase.FS_SE.ValMin
                    Case 22
                        FS = SoilCase.FS_TG.ValMax
                        FSfav = SoilCase.FS_TG.ValMin
                    Case 23
                        FS = SoilCase.FS_TU.ValMax
                        FSfav = SoilCase.FS_TU.ValMin
                    Case 24
                        FS = SoilCase.FS_WA.ValMax
                        FSfav = SoilCase.FS_WA.ValMin
                    Case 25
                        FS = SoilCase.FS_WL.ValMax
                        FSfav = SoilCase.FS_WL.ValMin
                    Case 26
                        FS = SoilCase.FS_WS.ValMax
                        FSfav = SoilCase.FS_WS.ValMin
                    Case 37 'SNOW
                        FS = SoilCase.FS_SNOW.ValMax
                        FSfav = SoilCase.FS_SNOW.ValMin
                    Case 38 'CRANE_LL
                        FS = SoilCase.FS_CRANE_LL.ValMax
                        FSfav = SoilCase.FS_CRANE_LL.ValMin
                    Case 39 'CRANE_DL
                        FS = SoilCase.FS_CRANE_DL.ValMax
                        FSfav = SoilCase.FS_CRANE_DL.ValMin
                End Select
            End If
            ' Codes above 72 are handled in the same order as in BasicLoad: BS 6349 pairs first,
            ' otherwise the live-load pair with codes 82–84 overridden, and then the AS1170
            ' ranges.
            If Type > 72 Then
                If SoilCase.HasExtendedBS_6349_definitions = True Then
                    Select Case Type
                        Case 73 'WT
                            FS = SoilCase.FS_WT.ValMax
                            FSfav = SoilCase.FS_WT.ValMin
                        Case 74 'WV
                            FS = SoilCase.FS_WV.ValMax
                            FSfav = SoilCase.FS_WV.ValMin
                        Case 75 'FA_T
                            FS = SoilCase.FS_FA_T.ValMax
                            FSfav = SoilCase.FS_FA_T.ValMin
                        Case 76 'FA_C
                            FS = SoilCase.FS_FA_C.ValMax
                            FSfav = SoilCase.FS_FA_C.ValMin
                        Case 77 'FA_L
                            FS = SoilCase.FS_FA_L.ValMax
                            FSfav = SoilCase.FS_FA_L.ValMin
                        Case 78 'FA_B
                            FS = SoilCase.FS_FA_B.ValMax
                            FSfav = SoilCase.FS_FA_B.ValMin
                        Case 79 'BT_D
                            FS = SoilCase.FS_BT_D.ValMax
                            FSfav = SoilCase.FS_BT_D.ValMin
                        Case 80 'MR
                            FS = SoilCase.FS_MR.ValMax
                            FSfav = SoilCase.FS_MR.ValMin
                        Case 81 'MR_E
                            FS = SoilCase.FS_MR_E.ValMax
                            FSfav = SoilCase.FS_MR_E.ValMin
                        Case 82 'TH
                            FS = SoilCase.FS_TH.ValMax
                            FSfav = SoilCase.FS_TH.ValMin
                        Case 83 'Snow
                            FS = SoilCase.FS_SNOW.ValMax
                            FSfav = SoilCase.FS_SNOW.ValMin
                        Case 84 'CRANE_LL
                            FS = SoilCase.FS_CRANE_LL.ValMax
                            FSfav = SoilCase.FS_CRANE_LL.ValMin
                        Case 85 'CRANE_DL
                            FS = SoilCase.FS_CRANE_DL.ValMax
                            FSfav = SoilCase.FS_CRANE_DL.ValMin
                    End Select
                    GoTo HereFS
                End If
                If SoilCase.UseExtendedAASHTOdefinitions = True Then
                    FS = SoilCase.FS_LiveLoad.ValMax
                    FSfav = SoilCase.FS_LiveLoad.ValMin
                Else
                    FS = SoilCase.F_LV
                    FSfav = SoilCase.F_LVfavor
                End If
                Select Case Type
                    Case 82 'SNOW
                        FS = SoilCase.FS_SNOW.ValMax
                        FSfav = SoilCase.FS_SNOW.ValMin
                    Case 83 'CRANE_LL
                        FS = SoilCase.FS_CRANE_LL.ValMax
                        FSfav = SoilCase.FS_CRANE_LL.ValMin
                    Case 84 'CRANE_DL
                        FS = SoilCase.FS_CRANE_DL.ValMax
                        FSfav = SoilCase.FS_CRANE_DL.ValMin
                End Select
HereFS:
                Select Case Type

                    Case 37 'EC7
                        FS = SoilCase.FS_AccidentalPrimary.ValMax
                        FSfav = SoilCase.FS_AccidentalPrimary.ValMin
                    Case 39 'EC7ACC
                        FS = SoilCase.FS_AccidentalSecondary.ValMax
                        FSfav = SoilCase.FS_AccidentalSecondary.ValMin
                        If SoilCase.HasAccidentalEC7 = True Then
                            FS = SoilCase.FS_AccidentalTertiary.ValMax
                            FSfav = SoilCase.FS_AccidentalTertiary.ValMin
                        End If
                End Select
                If Type >= 172 And Type <= 263 Then
                    If SoilCase.HasAS1170Factors = True Then
                        Select Case Type
                            Case 172 'Floors Distributed
                                FS = SoilCase.FS_AS1170_FLOORS_DISTRIBUTED.ValMax
                                FSfav = SoilCase.FS_AS1170_FLOORS_DISTRIBUTED.ValMin
                            Case 173 'Floors Distributed Storage Other
                                FS = SoilCase.FS_AS1170_FLOORS_DISTRIBUTED_STORAGE_OTHER.ValMax
                                FSfav = SoilCase.FS_AS1170_FLOORS_DISTRIBUTED_STORAGE_OTHER.ValMin
                            Case 174 'Roofs Distributed Used As Floor
                                FS = SoilCase.FS_AS1170_ROOFS_DISTRIBUTED_USED_FLOOR_ACT.ValMax
                                FSfav = SoilCase.FS_AS1170_ROOFS_DISTRIBUTED_USED_FLOOR_ACT.ValMin
                            Case 175 'Roofs Distributed Other
                                FS = SoilCase.FS_AS1170_ROOFS_DISTRIBUTED_OTHER.ValMax
                                FSfav = SoilCase.FS_AS1170_ROOFS_DISTRIBUTED_OTHER.ValMin
                            Case 176 'Floors Concentrated
                                FS = SoilCase.FS_AS1170_FLOORS_CONCENTRATED.ValMax
                                FSfav = SoilCase.FS_AS1170_FLOORS_CONCENTRATED.ValMin
                            Case 177 'Floors Concentrated Domestic Offices
                                FS = SoilCase.FS_AS1170_FLOORS_CONCENTRATED_DOMESTIC.ValMax
                                FSfav = SoilCase.FS_AS1170_FLOORS_CONCENTRATED_DOMESTIC.ValMin
                            Case 178 'Roofs Concentrated Used As Floor
                                FS = SoilCase.FS_AS1170_ROOFS_CONCENTRATED_USED_FLOOR_ACT.ValMax
                                FSfav = SoilCase.FS_AS1170_ROOFS_CONCENTRATED_USED_FLOOR_ACT.ValMin
                            Case 179 'Roofs Concentrated Other
                                FS = SoilCase.FS_AS1170_ROOFS_CONCENTRATED_OTHER.ValMax
                                FSfav = SoilCase.FS_AS1170_ROOFS_CONCENTRATED_OTHER.ValMin
                            Case 180 'Roofs Concentrated Ballustrades Etc
                                FS = SoilCase.FS_AS1170_ROOFS_CONCENTRATED_BALLUSTRADES.ValMax
                                FSfav = SoilCase.FS_AS1170_ROOFS_CONCENTRATED_BALLUSTRADES.ValMin
                            Case 181 'Long Term Tare Weight
                                FS = SoilCase.FS_AS1170_LONG_TERM_MACHINE_TARE_WEIGHT.ValMax
                                FSfav = SoilCase.FS_AS1170_LONG_TERM_MACHINE_TARE_WEIGHT.ValMin
                        End Select
                    Else
                        FSfav = SoilCase.F_LVfavor
                        FS = SoilCase.F_LV
                    End If
                End If
                If Type >= 301 And Type <= 305 Then
                    If SoilCase.HasAS1170Factors = True Then
                        Select Case Type
                            Case 301
                                FS = SoilCase.FS_Additional1.ValMax
                                FSfav = SoilCase.FS_Additional1.ValMin
                            Case 302
                                FS = SoilCase.FS_Additional2.ValMax
                                FSfav = SoilCase.FS_Additional2.ValMin
                            Case 303
                                FS = SoilCase.FS_Additional3.ValMax
                                FSfav = SoilCase.FS_Additional3.ValMin
                            Case 304
                                FS = SoilCase.FS_Additional4.ValMax
                                FSfav = SoilCase.FS_Additional4.ValMin
                            Case 305
                                FS = SoilCase.FS_Additional5.ValMax
                                FSfav = SoilCase.FS_Additional5.ValMin
                        End Select
                    Else
                        FSfav = SoilCase.F_WaterDR
                        FS = SoilCase.F_WaterRES
                    End If
                End If
            End If
            Dim Fres As Double
            Fres = 1
            ' Example with FS 1.35 and FSfav 1.0: Pressure -20 gives -27 with StageType -1 and -20
            ' with StageType 1.
            If StageType > 0 Then
                If Pressure >= 0 Then
                    Fres = FS
                Else
                    Fres = FSfav
                End If
            ElseIf StageType < 0 Then
                If Pressure >= 0 Then
                    Fres = FSfav
                Else
                    Fres = FS
                End If

            Else
                Fres = FS
            End If
            Return Pressure * Fres
        End Function
        ''' <summary>
        ''' Draws a fixed leader and marker at the screen point of the world origin (0, 0). The
        ''' leader has length 100 × LoadFactor, the label "100" and Angle 0, since Angle is never
        ''' assigned. The stage flag or IsSameAllStages chooses the solid red style over the dashed
        ''' grey one.
        ''' </summary>
        Sub DrawtrapLoad(ByRef g As Graphics, ByVal i As Integer, ByVal xc0 As Integer, ByVal yc0 As Integer, ByRef MyScaleXY As GraphDrawing2.GraphSettings, ByVal drawAllScale As ProjectInfoHelper.ProjectInfo2, ByVal LoadFactor As Double, ByRef printing As Boolean, ByRef extcolor As Integer, ByRef TheFontX As System.Drawing.Font)


            Dim xc, yc As Integer
            Dim Factor As Double

            Factor = LoadFactor
            Dim L As Integer = 8
            Dim MyLoadPen As New Pen(System.Drawing.Color.DimGray)
            Dim MyBrush As New SolidBrush(System.Drawing.Color.Red)

            Dim kx As Double = MyScaleXY.XScale
            Dim ky As Double = MyScaleXY.YScale
            Dim flipX, flipY, mnx, mny As Double
            If MyScaleXY.ReverseXAxis = False Then
                flipX = 1
                mnx = MyScaleXY.Xmin
            Else
                flipX = -1
                mnx = MyScaleXY.Xmax
            End If
            If MyScaleXY.DrawCurve = False Then
                flipY = 1
                mny = MyScaleXY.Ymin
            Else
                flipY = -1
                mny = MyScaleXY.Ymax
            End If
            MyLoadPen.Width = 1.0F
            ' Example of the origin mapping: Xmin -2, XScale 20 and xc0 50 give 50 + 2×20 = 90.
            xc = CInt(xc0 + -mnx * flipX * kx)
            yc = CInt(yc0 + -mny * flipY * ky)
            MyLoadPen.Color = System.Drawing.Color.Red
            Dim Angle, NF As Double

            Dim q As GraphDrawing2.SeriesStyle
            q.MarkerSize = 3
            If IsActive(i) = True Or IsSameAllStages = True Then
                MyLoadPen.Width = 2.0F
                MyLoadPen.Color = System.Drawing.Color.Red
                MyLoadPen.DashStyle = Drawing2D.DashStyle.Solid
                q.LineColor = System.Drawing.Color.Red
                q.BackColor = System.Drawing.Color.White
                q.UseBackColor = True
                q.MarkerSize = 4
                q.LineWidth = 4
            Else
                MyLoadPen.Width = 1.0F

                MyLoadPen.Color = System.Drawing.Color.DimGray
                MyLoadPen.DashStyle = Drawing2D.DashStyle.Dash
                q.LineColor = System.Drawing.Color.DimGray
                q.BackColor = System.Drawing.Color.White
                q.UseBackColor = False
                q.MarkerSize = 4
                q.LineWidth = 4
            End If
            If printing = True Then
                MyLoadPen.Color = System.Drawing.Color.FromArgb(extcolor, MyLoadPen.Color.R, MyLoadPen.Color.G, MyLoadPen.Color.B)
                MyBrush.Color = System.Drawing.Color.FromArgb(extcolor, MyBrush.Color.R, MyBrush.Color.G, MyBrush.Color.B)
            End If
            NF = 100
            GraphDrawing2.DrawLeader(g, xc, yc, NF * Factor, Angle, L, 0, CStr(NF), MyLoadPen, TheFontX)


            GraphDrawing2.DrawMark(g, xc, yc, q)

        End Sub

        ''' <summary>
        ''' Resizes every per-stage array to upper bound NumberOfPhases with Preserve. Existing
        ''' values are kept, and the arrays either gain zero/False slots or drop their tail.
        ''' </summary>
        Sub ResetStages(ByRef NumberOfPhases As Integer)
            ReDim Preserve Qxs(NumberOfPhases)
            ReDim Preserve Qxf(NumberOfPhases)
            ReDim Preserve Qys(NumberOfPhases)
            ReDim Preserve Qyf(NumberOfPhases)
            ReDim Preserve Qzs(NumberOfPhases)
            ReDim Preserve Qzf(NumberOfPhases)
            ReDim Preserve Li(NumberOfPhases)
            ReDim Preserve Lf(NumberOfPhases)
            ReDim Preserve IsActive(NumberOfPhases)
        End Sub

        ''' <summary>
        ''' Grows each array by one slot and copies the previous last stage into it, active flag
        ''' included. Example: stages 0–2 become 0–3, with stage 3 equal to stage 2.
        ''' </summary>
        Sub AddStage()

            Dim i As Integer
            i = IsActive.GetUpperBound(0) + 1
            ResetStages(i)

            CopyStage(i - 1, i, True)

        End Sub
        ''' <summary>
        ''' Adds a stage, then moves stages StageID and later up one by copying from the top down,
        ''' so stage StageID ends up duplicated. Example: A, B, C with StageID 1 become A, B, C, C
        ''' after AddStage; the loop copies 2→3 and 1→2, giving A, B, B, C.
        ''' </summary>
        Sub InsertStage(ByRef StageID As Integer)
            AddStage()

            ' Copying downward from the top index keeps each source intact until it has been
            ' copied.
            For j = IsActive.GetUpperBound(0) To StageID + 1 Step -1
                CopyStage(j - 1, j, True)
            Next

        End Sub
        ''' <summary>
        ''' With CopyActive False, the values are copied but the target keeps its own active flag.
        ''' </summary>
        Sub CopyStage(ByVal FromID As Integer, ByVal ToID As Integer, ByVal CopyActive As Boolean)
            Qxs(ToID) = Qxs(FromID) : Qxf(ToID) = Qxf(FromID)
            Qys(ToID) = Qys(FromID) : Qyf(ToID) = Qyf(FromID)
            Qzs(ToID) = Qzs(FromID) : Qzf(ToID) = Qzf(FromID)
            Li(ToID) = Li(FromID) : Lf(ToID) = Lf(FromID)
            If CopyActive Then IsActive(ToID) = IsActive(FromID)
        End Sub
        ''' <summary>
        ''' Moves the stages after StageID down one, then trims the last slot. Example: A, B, C, D
        ''' with StageID 1 become A, C, D, D and then A, C, D.
        ''' </summary>
        Sub DeleteStage(ByRef StageID As Integer)
            Dim n As Integer = IsActive.GetUpperBound(0)
            For j = StageID To n - 1
                CopyStage(j + 1, j, True)
            Next
            ResetStages(n - 1)
        End Sub
        ''' <summary>
        ''' Pressures scale by U.SectionModulus and lengths by U.L. When DoRound is set, only the
        ''' lengths are rounded, to U.h digits.
        ''' </summary>
        Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByVal DoRound As Boolean)
            'Q are pressures (kPa), Li and Lf the lengths they act on
            For i = 0 To IsActive.GetUpperBound(0)
                Qxs(i) *= U.SectionModulus : Qxf(i) *= U.SectionModulus : Qys(i) *= U.SectionModulus
                Qyf(i) *= U.SectionModulus : Qzs(i) *= U.SectionModulus : Qzf(i) *= U.SectionModulus
                Li(i) *= U.L : Lf(i) *= U.L
                If DoRound Then
                    Li(i) = Math.Round(Li(i), U.h) : Lf(i) = Math.Round(Lf(i), U.h)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Builds an 8-row table: row 0 the index, row 1 the status, and rows 2–7 Li, Lf, Qxs, Qxf,
        ''' Qzs, Qzf, with column i+2 holding stage i. With IsSameAllStages, every column shows the
        ''' stage 0 values and reads ACTIVE whatever the stage flag says. Values are rounded to the
        ''' project's RoundingDigits.
        ''' </summary>
        Sub GenerateTable(ByRef MyTable(,) As String)
            Dim NStages As Integer = IsActive.GetUpperBound(0)
            ReDim MyTable(7, NStages + 2)

            MyTable(0, 0) = "S/N"
            MyTable(0, 1) = ""
            MyTable(1, 0) = "Status/Κατάσταση"
            MyTable(1, 1) = "Stage/Φάση"
            MyTable(2, 0) = "Li"
            MyTable(2, 1) = "Initial Load " & CountryLookup.GeneralInfo().Panel & " (kPa)"
            MyTable(3, 0) = "Lf"
            MyTable(3, 1) = "Initial Load " & CountryLookup.GeneralInfo().Panel & " (kPa)"
            MyTable(4, 0) = "Qxs"
            MyTable(4, 1) = "Final Load " & CountryLookup.GeneralInfo().Material & "x " & CountryLookup.GeneralInfo().Panel & " (kPa)"
            MyTable(5, 0) = "Qxf"
            MyTable(5, 1) = "Final Load " & CountryLookup.GeneralInfo().Material & "x " & CountryLookup.GeneralInfo().Panel & " (kPa)"
            MyTable(6, 0) = "Qzs"
            MyTable(6, 1) = "Final Load " & CountryLookup.GeneralInfo().Material & "z " & CountryLookup.GeneralInfo().Panel & " (kPa)"
            MyTable(7, 0) = "Qzf"
            MyTable(7, 1) = "Final Load " & CountryLookup.GeneralInfo().Material & "z " & CountryLookup.GeneralInfo().Panel & " (kPa)"

            For i = 0 To NStages
                Dim j As Integer = i + 2
                MyTable(0, j) = i

                If IsActive(i) = True Or IsSameAllStages = True Then
                    If IsSameAllStages = True Then
                        MyTable(1, j) = "ACTIVE"
                        MyTable(2, j) = Math.Round(Li(0), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                        MyTable(3, j) = Math.Round(Lf(0), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                        MyTable(4, j) = Math.Round(Qxs(0), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                        MyTable(5, j) = Math.Round(Qxf(0), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                        MyTable(6, j) = Math.Round(Qzs(0), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                        MyTable(7, j) = Math.Round(Qzf(0), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                    Else
                        MyTable(1, j) = "ACTIVE"
                        MyTable(2, j) = Math.Round(Li(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                        MyTable(3, j) = Math.Round(Lf(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                        MyTable(4, j) = Math.Round(Qxs(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                        MyTable(5, j) = Math.Round(Qxf(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                        MyTable(6, j) = Math.Round(Qzs(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                        MyTable(7, j) = Math.Round(Qzf(i), CountryLookup.Project3D.GeneralInfo.RoundingDigits)

                    End If

                Else
                    MyTable(1, j) = "INACTIVE"
                    MyTable(2, j) = "N/A"
                    MyTable(3, j) = "N/A"
                    MyTable(4, j) = "N/A"
                    MyTable(5, j) = "N/A"
                    MyTable(6, j) = "N/A"
                    MyTable(7, j) = "N/A"
                End If


            Next
        End Sub

    End Class
    ''' <summary>
    ''' Values of one point load in one stage: an active flag, three forces, three moments, and
    ''' three strings that are stored, copied and saved but not used in any calculation here.
    ''' </summary>
    Public Class StagePointLoad

        Public IsActive As Boolean
        Public FX, FY, FZ As Double
        Public Mxx, Myy, Mzz As Double

        Public OutputCase As String = ""
        Public CaseType As String = ""
        Public StepType As String = ""

        ''' <summary>
        ''' Copies field by field. Every field is a value type or a String, so the result shares no
        ''' mutable state with the source.
        ''' </summary>
        Public Function Clone() As StagePointLoad
            Dim A As New StagePointLoad

            A.IsActive = IsActive
            A.FX = FX
            A.FY = FY
            A.FZ = FZ
            A.Mxx = Mxx
            A.Myy = Myy
            A.Mzz = Mzz
            A.OutputCase = OutputCase
            A.CaseType = CaseType
            A.StepType = StepType

            Return A
        End Function

        ''' <summary>
        ''' Writes the list under GENNAME, with ListID as its ID attribute. Each entry becomes a
        ''' StagePointLoad element whose ID is its position, and a Nothing list writes only the
        ''' empty wrapper.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef W As Xml.XmlWriter, ByRef MyList As List(Of StagePointLoad), ByRef ListID As String, Optional ByVal GENNAME As String = "StagePointLoadList")
            W.WriteStartElement(GENNAME)
            W.WriteAttributeString("ID", ListID)
            Dim i As Integer = -1
            If MyList Is Nothing = False Then
                For Each L In MyList
                    i += 1
                    L.WriteToXML(W, i, "StagePointLoad")

                Next
            End If
            W.WriteEndElement()
        End Sub


        ''' <summary>
        ''' Replaces the caller's list, passed ByRef, with a new list built from the StagePointLoad
        ''' children in document order. The ID attributes are not read, so positions come from order
        ''' alone.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef XNODES As Xml.XmlNodeList, ByRef MyList As List(Of StagePointLoad))
            MyList = New List(Of StagePointLoad)
            For Each xl As Xml.XmlNode In XNODES
                Select Case xl.LocalName
                    Case "StagePointLoad"
                        Dim L As New StagePointLoad
                        L.ReadXML(xl.ChildNodes)
                        MyList.Add(L)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' OutputCase is written under the tag Output_Case, which is the tag ReadXML reads it back
        ''' from.
        ''' </summary>
        Sub WriteToXML(ByRef W As Xml.XmlWriter, ByRef ID As String, Optional ByVal GENNAME As String = "StagePointLoad")
            W.WriteStartElement(GENNAME)
            W.WriteAttributeString("ID", ID)
            W.WriteElementString("IsActive", IsActive)
            W.WriteElementString("FX", FX)
            W.WriteElementString("FY", FY)
            W.WriteElementString("FZ", FZ)
            W.WriteElementString("Mxx", Mxx)
            W.WriteElementString("Myy", Myy)
            W.WriteElementString("Mzz", Mzz)
            W.WriteElementString("Output_Case", OutputCase)
            W.WriteElementString("CaseType", CaseType)
            W.WriteElementString("StepType", StepType)
            W.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Sets each field from the element of the same name. A missing element leaves its field at
        ''' the default (False, 0 or empty), and unknown elements are ignored.
        ''' </summary>
        Sub ReadXML(ByRef XL As Xml.XmlNodeList)

            For Each n As Xml.XmlNode In XL

                Select Case n.LocalName
                    Case "IsActive"
                        IsActive = n.InnerText
                    Case "FX"
                        FX = n.InnerText
                    Case "FY"
                        FY = n.InnerText
                    Case "FZ"
                        FZ = n.InnerText
                    Case "Mxx"
                        Mxx = n.InnerText
                    Case "Myy"
                        Myy = n.InnerText
                    Case "Mzz"
                        Mzz = n.InnerText
                    Case "Output_Case"
                        OutputCase = n.InnerText
                    Case "CaseType"
                        CaseType = n.InnerText
                    Case "StepType"
                        StepType = n.InnerText
                End Select
            Next

        End Sub

    End Class
End Module
