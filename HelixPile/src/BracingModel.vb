''' <summary>
''' Models bracing lines, each held two ways: as a local profile whose X runs along the line from
''' its start, and as a copy of that profile rotated and placed in plan between two nodes. Each line
''' carries load patterns, and each pattern maps a range of the line to one support entry in a
''' DesignSection array. Through those patterns the line sums axial support loads over an interval
''' and looks up tieback data at a position. SetFromTwoNodes (or SetPTdrawCoordinatesFromPoints
''' after Nodes is filled) must run before the plan-coordinate methods, because they read DrawNodes
''' and PTref. Lines and patterns are saved and restored either as delimited text or as XML, and
''' each reader mirrors its writer's order or element names.
''' </summary>
Module BracingModel
    Public Class BracingLine
        Public Name As String
        Public Tag As String
        ''' <summary>
        ''' Local profile. X is the running position along the line from 0; SetFromTwoNodes leaves Y
        ''' at 0, and elevations are in Z.
        ''' </summary>
        Public Nodes As New List(Of NodeTools.Node)
        Public Property LoadingPatterns As New List(Of LoadPattern)
        Public POS As Integer = 1
        ''' <summary>
        ''' Plan copy of Nodes made by SetPTdrawCoordinatesFromPoints. Its first and last entries
        ''' set the line's angle in AngleFromX and in the one-argument FindRealNodeCoordinates.
        ''' </summary>
        Public DrawNodes As New List(Of NodeTools.Node)
        ''' <summary>
        ''' Plan origin of the line. SetFromTwoNodes sets it to the start node,
        ''' FindRealNodeCoordinates adds it to local results, and MovePointElevations shifts its
        ''' elevation.
        ''' </summary>
        Public PTref As New NodeTools.Node(False)


        ''' <summary>
        ''' B2 is ByRef, so a Nothing target is replaced by a new line that the caller receives. The
        ''' node lists are replaced with CloneList results. Load patterns are rebuilt field by field
        ''' through LoadPattern.CopyTo, so B2 gets its own pattern objects.
        ''' </summary>
        Sub CopyTo(ByRef B2 As BracingLine, Optional ByVal DoNotCopyNameAndTag As Boolean = False)
            If B2 Is Nothing Then B2 = New BracingLine
            If Not DoNotCopyNameAndTag Then
                B2.Name = Me.Name
                B2.Tag = Me.Tag
            End If
            B2.Nodes.Clear()
            B2.Nodes = NodeTools.Node.CloneList(Nodes)
            B2.POS = POS
            B2.DrawNodes.Clear()
            B2.DrawNodes = NodeTools.Node.CloneList(DrawNodes)
            B2.LoadingPatterns.Clear()
            For i = 0 To LoadingPatterns.Count - 1
                Dim newle As New LoadPattern
                LoadingPatterns.Item(i).CopyTo(newle)
                B2.LoadingPatterns.Add(newle)
            Next
            GeometryHelpers.Copy_Node3D(Me.PTref, B2.PTref)
        End Sub
        ''' <summary>
        ''' a works as the caller's running counter. With a = 3 the tag becomes "BRP3" and a returns
        ''' as 4; with DoNotIncrease it stays 3, so the next line reuses that tag number.
        ''' </summary>
        Sub SetTag(ByRef a As Integer, Optional ByVal DoNotIncrease As Boolean = False)
            Tag = "BRP" & a
            If Not DoNotIncrease Then a += +1
        End Sub
        ''' <summary>
        ''' Nodes must be rebuilt before SetPTdrawCoordinatesFromPoints, because that call
        ''' transforms the current Nodes into DrawNodes. Example: Node1 (0,0) and Node2 (3,4) give a
        ''' plan length of 5, local nodes (0,0,Zref) and (5,0,Zref), and draw nodes running from
        ''' Node1 toward Node2.
        ''' </summary>
        Sub SetFromTwoNodes(ByRef Node1 As NodeTools.Node, ByRef Node2 As NodeTools.Node, ByRef Zref As Double)
            Dim HEIGHT As Double = Math.Sqrt((Node1.X - Node2.X) ^ 2 + (Node1.Y - Node2.Y) ^ 2)
            Me.Nodes.Clear()
            Dim A As New NodeTools.Node(False)
            Dim B As New NodeTools.Node(False)
            A.X = 0
            A.Y = 0
            A.Z = Zref
            B.X = HEIGHT
            B.Y = 0
            B.Z = Zref
            Nodes.Add(A)
            Nodes.Add(B)
            SetPTdrawCoordinatesFromPoints(Node1, Node2)
            GeometryHelpers.Copy_Node3D(Node1, PTref)
        End Sub


        ''' <summary>
        ''' Replaces any existing patterns. A negative patternindex leaves the line with none, so
        ''' FindSupportTypeAtX returns -1 and IntegrateLoad returns 0 everywhere. Otherwise one
        ''' pattern spans the whole plan length from 0.
        ''' </summary>
        Sub SetWaleLoadingPatternFromOne(ByRef strutindex As Integer, ByRef patternindex As Integer, ByRef Node1 As NodeTools.Node, ByRef Node2 As NodeTools.Node, Optional ByVal DoNotAddGrdOnTop As Boolean = False)
            Me.LoadingPatterns.Clear()
            If patternindex < 0 Then Exit Sub
            Dim HEIGHT As Double = Math.Sqrt((Node1.X - Node2.X) ^ 2 + (Node1.Y - Node2.Y) ^ 2)
            Dim BPL As New LoadPattern
            BPL.XStart = 0
            BPL.XEnd = HEIGHT
            BPL.DSindex = strutindex
            BPL.SupportIndex = patternindex
            BPL.IsUnclipped = DoNotAddGrdOnTop
            Me.LoadingPatterns.Add(BPL)
        End Sub

        ''' <summary>
        ''' Builds Vx as cumulative length along the profile, using AddLength between neighbours and
        ''' rounding to 7 decimals, and pairs it with node elevations in Vz. The helper then
        ''' evaluates that profile at L - Xref. At least one node is required, because Nodes(0) is
        ''' read.
        ''' </summary>
        Public Function GetElevationAtL(ByRef L As Double, ByVal TakeFromX0Yo As Boolean, Optional ByRef returnInf As Boolean = False) As Double
            Dim Z As Double = 1.0E+99
            Dim N As Integer = Nodes.Count - 1
            Dim Vx(N) As Double
            Dim Vz(N) As Double
            Dim Xref As Double = 0
            ' Callers pass 1 for TakeFromX0Yo, which converts to True and keeps Xref at 0. With
            ' False, L is taken relative to the first node's X, as the hasLength = False branch of
            ' FindRealNodeCoordinates needs.
            If Not TakeFromX0Yo Then Xref = Nodes(0).X
            Vz(0) = Nodes(0).Z
            For i = 1 To N
                Vx(i) = Vx(i - 1) + AddLength(Nodes(i - 1), Nodes(i))
                Vx(i) = Math.Round(Vx(i), 7)
                Vz(i) = Nodes(i).Z
            Next
            Dim PosIndex As Integer
            returnInf = GeometryHelpers.Find_Path_surfaceY_at_x(
                Vx, Vz, L - Xref, Z, PosIndex)
            Return Z
        End Function
        ''' <summary>
        ''' Same cumulative-length table as GetElevationAtL, but paired with node X values and
        ''' without rounding. Example: nodes (0,0,0) and (3,0,4) give Vx = {0, 5} and Vo = {0, 3},
        ''' so L is looked up against 5 units of slope length over 3 units of X.
        ''' </summary>
        Public Function GetXAtL(ByRef L As Double) As Double
            Dim Z As Double = 1.0E+99
            Dim N As Integer = Nodes.Count - 1
            Dim Vx(N) As Double
            Dim Vo(N) As Double

            Vo(0) = Nodes(0).X
            For i = 1 To N
                Vx(i) = Vx(i - 1) + AddLength(Nodes(i - 1), Nodes(i))
                Vo(i) = Nodes(i).X
            Next
            Dim PosIndex As Integer
            GeometryHelpers.Find_Path_surfaceY_at_x(Vx, Vo, L, Z, PosIndex)
            Return Z
        End Function
        ''' <summary>
        ''' Distance in the X-Z plane only, with Y ignored. Example: (0,·,0) to (3,·,4) gives 5.
        ''' This makes sloped segments count their true length in the cumulative tables.
        ''' </summary>
        Public Function AddLength(ByRef A As NodeTools.Node, ByRef B As NodeTools.Node) As Double
            Return Math.Sqrt((A.X - B.X) ^ 2 + (A.Z - B.Z) ^ 2)
        End Function
        ''' <summary>
        ''' Each local node is cloned, shifted so the local origin sits on Node1, and rotated about
        ''' Node1 by the angle of Node1→Node2 from the X axis. Z keeps the local elevation. Because
        ''' Y is 0 after SetFromTwoNodes, a node at local X = d lands d along the Node1→Node2
        ''' direction.
        ''' </summary>
        Public Sub SetPTdrawCoordinatesFromPoints(ByRef Node1 As NodeTools.Node, ByRef Node2 As NodeTools.Node)

            Me.DrawNodes.Clear()

            Dim Angle As Double = GeometryHelpers.FindAnglefromX(Node1, Node2)
            For i = 0 To Nodes.Count - 1
                Dim P As NodeTools.Node = Nodes(i).Clone(False)
                P.X += Node1.X
                P.Y += Node1.Y
                GeometryHelpers.Rotate_Coordinates(P.X, P.Y, Node1.X, Node1.Y, Angle)
                Me.DrawNodes.Add(P)
            Next
            GeometryHelpers.Copy_Node3D(Node1, PTref)
        End Sub

        ''' <summary>
        ''' Turns a length along the line into plan coordinates placed at LEVELpoint and pointed
        ''' toward NODEpoint, independent of DrawNodes and PTref. Y starts at 0, so the rotation
        ''' about LEVELpoint carries the local X offset onto that direction.
        ''' </summary>
        Function FindRealNodeCoordinates(ByRef Length As Double,
                                         ByRef LEVELpoint As NodeTools.Node,
                                      ByRef NODEpoint As NodeTools.Node) As NodeTools.Node

            Dim P As New NodeTools.Node(False)
            Dim anglex As Double = GeometryHelpers.FindAnglefromX(LEVELpoint, NODEpoint)
            P.X = GetXAtL(Length)
            P.Z = GetElevationAtL(Length, 1)
            P.X += LEVELpoint.X
            P.Y += LEVELpoint.Y
            GeometryHelpers.Rotate_Coordinates(P.X, P.Y, LEVELpoint.X, LEVELpoint.Y, anglex)
            Return P


        End Function
        ''' <summary>
        ''' With hasLength True, Length is a distance along the profile, converted to local X
        ''' through GetXAtL and placed from PTref. With False, Length is used directly as local X,
        ''' the elevation lookup subtracts Nodes(0).X, and placement starts from DrawNodes(0). Both
        ''' need DrawNodes to have at least one entry.
        ''' </summary>
        Function FindRealNodeCoordinates(ByRef Length As Double,
                          Optional ByVal hasLength As Boolean = True) As NodeTools.Node

            Dim P As New NodeTools.Node(False)
            Dim anglex As Double = GeometryHelpers.FindAnglefromX(DrawNodes(0), DrawNodes(DrawNodes.Count - 1))
            If Not hasLength Then P.X = Length Else P.X = GetXAtL(Length)
            P.Z = GetElevationAtL(Length, hasLength)
            ' Rotation happens about the origin before translation. This gives the same result as
            ' translating and then rotating about the start point, as the other overload does.
            GeometryHelpers.Rotate_Coordinates(P.X, P.Y, 0, 0, anglex)
            If Not hasLength Then

                P.X += Me.DrawNodes(0).X
                P.Y += Me.DrawNodes(0).Y
            Else

                P.X += Me.PTref.X
                P.Y += Me.PTref.Y
            End If


            Return P


        End Function

        ''' <summary>
        ''' Record layout is Name;Tag;POS; then Nodes, then DrawNodes, then the pattern upper index
        ''' and each pattern. Counts are written as Count - 1, so an empty list writes -1 and
        ''' FromString reads that as none. FromString reads fields in exactly this order, so both
        ''' methods must change together.
        ''' </summary>
        Public Overloads Function ToString(ByRef delimeter As String,
                                      ByRef SlenON As Double) As String

            Dim gstr As String = Me.Name & ";"
            gstr += Me.Tag & ";"
            gstr += Me.POS & ";"


            gstr += NodeListToString(Nodes, delimeter)
            gstr += NodeListToString(DrawNodes, delimeter)

            Dim N As Integer = LoadingPatterns.Count - 1
            gstr += N & ";"
            If N >= 0 Then
                For i = 0 To N
                    gstr += LoadingPatterns(i).ToString(delimeter, SlenON)
                Next
            End If


            Return gstr

        End Function
        ''' <summary>
        ''' Every read receives the same ByRef startindex, so the order here must match ToString
        ''' field for field. Strings are converted implicitly to POS and N. Note that
        ''' LoadPattern.FromString takes startindex before SlenON, the reverse of this method's own
        ''' order.
        ''' </summary>
        Sub FromString(ByRef stre As String,
                                      ByRef SlenON As Double,
                                      ByRef DELIMITER As String,
                                      ByRef startindex As Integer)
            Me.Name = UnitConversions.GetTextToCharNew(stre, startindex, ";"c)
            Me.Tag = UnitConversions.GetTextToCharNew(stre, startindex, ";"c)
            Me.POS = UnitConversions.GetTextToCharNew(stre, startindex, ";"c)

            NodeListFromString(stre, startindex, Me.Nodes, DELIMITER)
            NodeListFromString(stre, startindex, Me.DrawNodes, DELIMITER)

            Dim N As Integer = UnitConversions.GetTextToCharNew(stre, startindex, ";"c)
            Me.LoadingPatterns.Clear()
            If N >= 0 Then
                ' N is an upper index, so N = 2 reads three patterns and N = -1 reads none.
                For i = 0 To N
                    Dim loadingpat As New LoadPattern
                    loadingpat.FromString(stre, startindex, SlenON, DELIMITER)
                    Me.LoadingPatterns.Add(loadingpat)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Writes the upper index, then each node as X, delimiter, Y, delimiter, Z and a closing
        ''' ';'. Example: one node (1,2,3) with delimiter "," gives "0;1,2,3;".
        ''' </summary>
        Function NodeListToString(ByRef LISTOFPOINTS As List(Of NodeTools.Node),
                              ByRef delimeter As String) As String
            Dim N As Integer = LISTOFPOINTS.Count - 1
            Dim nstr As String = N & ";"
            If N >= 0 Then

                For i = 0 To N
                    nstr += LISTOFPOINTS(i).X & delimeter &
                        LISTOFPOINTS(i).Y & delimeter &
                        LISTOFPOINTS(i).Z & ";"
                Next

            End If
            Return nstr
        End Function
        ''' <summary>
        ''' Clears the target list even when the stored count is -1, so an empty record empties the
        ''' list. X and Y end at the delimiter and Z ends at ';', the reverse of NodeListToString.
        ''' </summary>
        Sub NodeListFromString(ByRef stre As String,
                               ByRef startindex As Integer,
                              ByRef LISTOFPOINTS As List(Of NodeTools.Node),
                              ByRef delimeter As String)
            Dim N As Integer = UnitConversions.GetTextToCharNew(stre, startindex, ";"c)
            LISTOFPOINTS.Clear()
            If N >= 0 Then

                For i = 0 To N
                    Dim newPT As New NodeTools.Node(False)
                    newPT.X = UnitConversions.GetTextToCharNew(stre, startindex, delimeter)
                    newPT.Y = UnitConversions.GetTextToCharNew(stre, startindex, delimeter)
                    newPT.Z = UnitConversions.GetTextToCharNew(stre, startindex, ";"c)

                    LISTOFPOINTS.Add(newPT)
                Next


            End If
        End Sub

#Region "Loading ANALYSIS"

#Region "arxiko"

        ''' <summary>
        ''' Sums the contribution of every pattern over [XL, XR]. Each pattern clips the interval to
        ''' its own range, so patterns that do not overlap it add 0, and a line with no patterns
        ''' returns 0.
        ''' </summary>
        Public Function IntegrateLoad(ByRef DS() As SummaryTableBuilder.DesignSection,
                                      ByRef LoadingPatternIndex As Integer,
                                      ByVal XL As Double,
                                      ByVal XR As Double) As Double
            Dim S As Double
            If LoadingPatterns.Count > 0 Then

                For i = 0 To LoadingPatterns.Count - 1
                    S += LoadingPatterns(i).IntegrateLoad(DS, LoadingPatternIndex, XL, XR)
                Next


            End If
            Return S
        End Function
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''' ADDED on 08 09 2022
        Public Function AngleFromX(Optional ByVal defaultANGLE As Double = 0) As Double
            AngleFromX = defaultANGLE


            If Me.DrawNodes.Count > 1 Then
                AngleFromX = GeometryHelpers.FindAnglefromX(Me.DrawNodes(0), Me.DrawNodes(Me.DrawNodes.Count - 1))
            End If

        End Function
        ''' <summary>
        ''' Returns {part up to Distance, part beyond it}. The far part is rebased so Distance
        ''' becomes 0. Distance is compared with node X and is also passed as a length to
        ''' GetElevationAtL. Neither part takes Name, Tag, DrawNodes or PTref from this line.
        ''' </summary>
        Public Function SplitBracingLine(ByRef Distance As Double) As List(Of BracingLine)
            Dim A As New List(Of BracingLine)
            ' split bracing line at x distance.
            ' split both coordinates and actual support spaces
            ' divide support spacing if L0<Distance<L2
            Dim NewStrut As New BracingLine
            Dim NextP As New NodeTools.Node(False)
            NextP.Z = GetElevationAtL(Distance, 1)
            NewStrut.Nodes.Add(NextP)
            For i = 0 To Nodes.Count - 1
                If Nodes(i).X > Distance Then
                    GeometryHelpers.Copy_Node3D(Nodes(i), NextP)
                    NextP.X += -Distance
                    NewStrut.Nodes.Add(NextP)
                End If
            Next
            ' Unclipped patterns go whole to both parts. A clipped pattern goes to the far part
            ' only if it ends past Distance. Example: range 2..10 split at 6 becomes 0..4 there,
            ' because 2 - 6 = -4 is clamped to 0.
            For i = 0 To LoadingPatterns.Count - 1
                If LoadingPatterns(i).IsUnclipped Then
                    Dim NewSupport As New LoadPattern
                    LoadingPatterns(i).CopyTo(NewSupport)
                    NewStrut.LoadingPatterns.Add(NewSupport)
                Else

                    If LoadingPatterns(i).XEnd > Distance Then
                        Dim NewSupport As New LoadPattern
                        LoadingPatterns(i).CopyTo(NewSupport)
                        NewSupport.XEnd += -Distance
                        NewSupport.XStart += -Distance
                        NewSupport.XStart = Math.Max(NewSupport.XStart, 0)
                        NewStrut.LoadingPatterns.Add(NewSupport)
                    End If
                End If
            Next

            Dim NewMainStrut As New BracingLine
            For i = 0 To Nodes.Count - 1
                If Nodes(i).X <= Distance Then
                    GeometryHelpers.Copy_Node3D(Nodes(i), NextP)
                    NewMainStrut.Nodes.Add(NextP)
                End If
            Next
            ' If no node sits exactly at Distance, a closing node is added there with the profile
            ' elevation, so the near part ends at the cut.
            If NewMainStrut.Nodes.Count > 0 Then
                If NewMainStrut.Nodes(NewMainStrut.Nodes.Count - 1).X < Distance Then
                    NextP = New NodeTools.Node(False)
                    NextP.Z = GetElevationAtL(Distance, 1)
                    NextP.X = Distance
                    NewMainStrut.Nodes.Add(NextP)
                End If
            End If

            ' A clipped pattern goes to the near part only if it starts before Distance, with its
            ' end capped at Distance. Example: 2..10 at 6 becomes 2..6. A pattern ending exactly
            ' at Distance stays only on the near side, and one starting exactly there stays only
            ' on the far side.
            For i = 0 To LoadingPatterns.Count - 1
                If LoadingPatterns(i).IsUnclipped Then
                    Dim NewSupport As New LoadPattern
                    LoadingPatterns(i).CopyTo(NewSupport)
                    NewMainStrut.LoadingPatterns.Add(NewSupport)
                Else
                    If LoadingPatterns(i).XStart < Distance Then
                        Dim NewSupport As New LoadPattern
                        LoadingPatterns(i).CopyTo(NewSupport)
                        NewSupport.XEnd = Math.Min(NewSupport.XEnd, Distance)
                        NewMainStrut.LoadingPatterns.Add(NewSupport)
                    End If
                End If
            Next

            A.Add(NewMainStrut)
            A.Add(NewStrut)
            Return A
        End Function
#End Region
        ''' <summary>
        ''' The outputs are written only when the support found at X is of type Injected and both
        ''' indices resolve. Otherwise every ByRef argument keeps the caller's value.
        ''' </summary>
        Public Sub MatchTiebackSupportToDSatX(ByRef X As Double,
                                                                    ByRef DS() As SummaryTableBuilder.DesignSection,
                                                                    ByRef Lfix As Double, ByRef Lfree As Double,
                                                                    ByRef Index As Integer, ByRef Angle As Double,
                                                                    Optional ByRef prestress As Double = 0,
                                                                    Optional ByRef HasPrestress As Boolean = False)


            If FindSupportTypeAtX(X, DS) <> anchorNailType.Injected Then Exit Sub
            Dim SupPatternLine As Integer = -1
            Dim PatternIndex As Integer = -1
            SupPatternLine = FindDSindexAtX(X, DS, PatternIndex)
            If (SupPatternLine < 0) Or (PatternIndex < 0) Then Exit Sub
            Lfree = DS(SupPatternLine).Supports2(PatternIndex).Lfree
            Lfix = DS(SupPatternLine).Supports2(PatternIndex).Lfix
            Index = DS(SupPatternLine).Supports2(PatternIndex).Index
            Angle = DS(SupPatternLine).Supports2(PatternIndex).Angle
            ' Folds any angle into 0..90 degrees through acos(|cos a|). Example: 120° gives |cos|
            ' = 0.5, which gives 60°, and -30° gives 30°. The result is rounded to 2 decimals.
            Angle = Math.Round(Math.Acos(Math.Abs(Math.Cos(Angle * Math.PI / 180))) * 180 / Math.PI, 2)
            With DS(SupPatternLine).Supports2(PatternIndex)

                ' Takes the prestress of the first load stage that is both active and prestressed.
                ' If there is none, HasPrestress and prestress keep whatever the caller passed in.
                For i = 0 To .IsActive.GetUpperBound(0)
                    If .IsActive(i) Then
                        If .IsPrestressed(i) Then
                            HasPrestress = True
                            prestress = .Prestress(i)
                            Exit For
                        End If
                    End If
                Next
            End With

        End Sub

        ''' <summary>
        ''' Exit Function here returns the function's default value of 0, not s. So a support that
        ''' is not Injected yields 0, and 1.0E+99 comes back only when the type matches but the
        ''' indices are negative.
        ''' </summary>
        Public Function MatchTiebackSupportSpacingToDSatX(ByRef X As Double,
                                                                    ByRef DS() As SummaryTableBuilder.DesignSection) As Double
            Dim s As Double = 1.0E+99
            If FindSupportTypeAtX(X, DS) <> anchorNailType.Injected Then Exit Function
            Dim SupPatternLine As Integer = -1
            Dim PatternIndex As Integer = -1
            SupPatternLine = FindDSindexAtX(X, DS, PatternIndex)
            If (SupPatternLine >= 0) And (PatternIndex >= 0) Then


                s = DS(SupPatternLine).Supports2(PatternIndex).Spacing

            End If
            Return s
        End Function
        ''' <summary>
        ''' Returns the type of the first pattern whose inclusive range contains X, or -1 if none
        ''' does. At a point shared by two adjacent patterns, the earlier one in the list wins. The
        ''' check does not look at IsUnclipped.
        ''' </summary>
        Public Function FindSupportTypeAtX(ByRef X As Double,
                                           ByRef DS() As SummaryTableBuilder.DesignSection) As Integer
            FindSupportTypeAtX = -1
            For i = 0 To LoadingPatterns.Count - 1
                If LoadingPatterns(i).xIsWithin(X) Then
                    Return DS(LoadingPatterns(i).DSindex).Supports2(LoadingPatterns(i).SupportIndex).Type
                End If
            Next
        End Function
        ''' <summary>
        ''' Uses the same first-match rule as FindSupportTypeAtX, so both resolve to the same
        ''' pattern. Both returned indices are -1 when nothing matches.
        ''' </summary>
        Public Function FindDSindexAtX(ByRef X As Double,
                                           ByRef DS() As SummaryTableBuilder.DesignSection, ByRef PatternIndex As Integer) As Integer
            FindDSindexAtX = -1
            PatternIndex = -1
            For i = 0 To LoadingPatterns.Count - 1
                If LoadingPatterns(i).xIsWithin(X) Then
                    FindDSindexAtX = LoadingPatterns(i).DSindex
                    PatternIndex = LoadingPatterns(i).SupportIndex
                    Exit For
                End If
            Next
        End Function
#End Region

        ''''''''''''''''''''''''''''''''''' XML writer
        Shared Sub WriteXMLlist(ByRef wn As Xml.XmlWriter,
                                ByRef LISTNAME As String,
                                ByRef ELEMENTNAME As String,
                                ByRef LIST As List(Of BracingLine))
            ' ELEMENTNAME is stored only as an attribute. Children are always named "BracingLine",
            ' which is the only name ReadXMLlist accepts. The ID is the zero-based list position.
            wn.WriteStartElement(LISTNAME)
            wn.WriteAttributeString("ELEMENT", ELEMENTNAME)
            Dim i As Integer = -1
            For Each P In LIST
                i += 1
                P.WriteToXML(wn, "BracingLine", i)
            Next

            wn.WriteEndElement()
        End Sub

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''' BracingLine
        Shared Sub ReadXMLlist(ByRef xnodelist As Xml.XmlNodeList,
                               ByRef list As List(Of BracingLine))
            ' The list is cleared before reading, and child elements with any other name are
            ' skipped.
            If list Is Nothing Then list = New List(Of BracingLine)
            list.Clear()
            Dim ChildNodeMain As System.Xml.XmlNode

            For Each ChildNodeMain In xnodelist

                Select Case ChildNodeMain.LocalName
                    Case "BracingLine"
                        Dim sub1 As New BracingLine
                        sub1.ReadXML(ChildNodeMain.ChildNodes)
                        list.Add(sub1)
                End Select
            Next

        End Sub
        ''' dont change anything below this

        Sub WriteToXML(ByRef wn As Xml.XmlWriter,
                       ByRef GENNAME As String,
                       ByRef ID As String)
            ' These element names are exactly the cases ReadXML matches, so renaming one on either
            ' side loses that field on reload.
            wn.WriteStartElement(GENNAME)
            wn.WriteAttributeString("ID", ID)
            wn.WriteElementString("Name", Me.Name)
            wn.WriteElementString("TAG", Me.Tag)


            XmlStore.WriteNode3toXMLlist(wn, Me.Nodes, "PT", "N3")
            XmlStore.WriteNode3toXMLlist(wn, Me.DrawNodes, "PTdraw", "N3")

            wn.WriteElementString("POS", Me.POS)

            LoadPattern.WriteXMLlist(wn, "LoadingPatterns", Me.LoadingPatterns)
            XmlStore.WriteNode3ToXML(wn, Me.PTref, "Ref3")

            wn.WriteEndElement()
        End Sub

        Sub ReadXML(ByRef xnodelist As Xml.XmlNodeList)
            Dim ChildNodeMain As System.Xml.XmlNode

            ' Matches children by name, so their order does not matter. Any element that is absent
            ' leaves the current field value unchanged, and the ID attribute is not read back.
            For Each ChildNodeMain In xnodelist

                Select Case ChildNodeMain.LocalName

                    Case "Ref3"
                        XmlStore.ReadNodeFromXML(ChildNodeMain, Me.PTref)
                    Case "Name"
                        Me.Name = ChildNodeMain.InnerText
                    Case "TAG"
                        Me.Tag = ChildNodeMain.InnerText
                    Case "PT"
                        XmlStore.ReadNode3toXMLlist(ChildNodeMain.ChildNodes, Me.Nodes)
                    Case "PTdraw"
                        XmlStore.ReadNode3toXMLlist(ChildNodeMain.ChildNodes, Me.DrawNodes)

                    Case "POS"
                        Me.POS = ChildNodeMain.InnerText
                    Case "LoadingPatterns"
                        LoadPattern.ReadXMLlist(ChildNodeMain.ChildNodes, Me.LoadingPatterns)

                End Select

            Next

        End Sub
        ''' <summary>
        ''' Returns the first line whose Tag equals Tagkey, or Nothing when the list is Nothing or
        ''' has no match.
        ''' </summary>
        Public Shared Function ReturnFromTag(ByRef list As List(Of BracingLine),
       ByRef Tagkey As String) As BracingLine

            If list Is Nothing Then Return Nothing
            For Each element In list
                If element.Tag = Tagkey Then Return element
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' PTref is moved even when there are no nodes. DrawNodes are moved only when Nodes is not
        ''' empty.
        ''' </summary>
        Public Sub MovePointElevations(ByRef dz As Double)
            GeometryHelpers.MoveNodeZ(Me.PTref, dz)
            If Nodes.Count = 0 Then Exit Sub
            For i = 0 To Me.Nodes.Count - 1
                GeometryHelpers.MoveNodeZ(Me.Nodes(i), dz)
            Next
            For i = 0 To Me.DrawNodes.Count - 1
                GeometryHelpers.MoveNodeZ(Me.DrawNodes(i), dz)
            Next
        End Sub
    End Class

#Region "LoadPattern"
    ''' <summary>
    ''' One support range on a bracing line. DSindex selects the DesignSection, SupportIndex selects
    ''' its Supports2 entry, and XStart..XEnd is the inclusive range in line coordinates.
    ''' </summary>
    Public Class LoadPattern
        Public DSindex As Integer
        Public SupportIndex As Integer
        Public XStart As Double
        Public XEnd As Double
        ''' <summary>
        ''' When set, IntegrateLoad ignores the range and SplitBracingLine copies the pattern whole
        ''' to both parts. xIsWithin still checks the range.
        ''' </summary>
        Public IsUnclipped As Boolean
        Public Sub New()

        End Sub
        Public Sub CopyTo(ByRef w As LoadPattern)
            If w Is Nothing Then w = New LoadPattern
            w.DSindex = Me.DSindex
            w.SupportIndex = Me.SupportIndex
            w.XStart = Me.XStart
            w.XEnd = Me.XEnd
            w.IsUnclipped = Me.IsUnclipped
        End Sub
        ''' <summary>
        ''' Writes DSindex, SupportIndex, XStart and XEnd separated by the delimiter and closed by
        ''' ';'. IsUnclipped is appended as "True;" or "False;" only when SlenON &gt;= 7.9, and
        ''' FromString uses the same threshold to decide whether to read it.
        ''' </summary>
        Shadows Function ToString(ByRef delimeter As String,
                                      ByRef SlenON As Double) As String
            Dim stre As String =
            Me.DSindex & delimeter &
                Me.SupportIndex & delimeter &
                Me.XStart & delimeter &
          Me.XEnd & ";"
            If SlenON >= 7.9 Then
                stre += Me.IsUnclipped & ";"
            End If

            ToString = stre
        End Function
        Sub FromString(ByRef str As String,
                                      ByRef startindex As Integer, ByRef SlenON As Double,
                                 ByRef DELIMITER As String)
            Me.DSindex = UnitConversions.GetTextToCharNew(str, startindex, DELIMITER)
            Me.SupportIndex = UnitConversions.GetTextToCharNew(str, startindex, DELIMITER)
            Me.XStart = UnitConversions.GetTextToCharNew(str, startindex, DELIMITER)
            Me.XEnd = UnitConversions.GetTextToCharNew(str, startindex, ";"c)
            ' Below the 7.9 threshold the record has no flag, so the pattern is reset to clipped
            ' rather than keeping an earlier value.
            IsUnclipped = False
            If SlenON >= 7.9 Then
                Me.IsUnclipped = UnitConversions.GetTextToCharNew(str, startindex, ";"c)
            End If
        End Sub
        ''' <summary>
        ''' Puts the interval in order and, unless IsUnclipped is set, clips it to the pattern
        ''' range. It then multiplies the overlap by the axial force per unit spacing, projected
        ''' through the support angle. Example: XL = 8 and XR = 0 swap to 0..8 and clip to 2..6 for
        ''' a 2..6 pattern, giving DeltaL = 4. Axial 100 at 60° gives 50, over spacing 2 that is 25,
        ''' and 25 × 4 = 100.
        ''' </summary>
        Public Function IntegrateLoad(ByRef DS() As SummaryTableBuilder.DesignSection,
                                      ByRef LoadingPatternIndex As Integer,
                                      ByVal XL As Double,
                                      ByVal XR As Double) As Double

            Dim S As Double
            Dim Lx1 As Double = XL
            Dim Lx2 As Double = XR
            If Lx2 < Lx1 Then GeometryHelpers.SwapValues(Lx2, Lx1)
            If Not Me.IsUnclipped Then Lx2 = Math.Min(Lx2, XEnd)
            If Not Me.IsUnclipped Then Lx1 = Math.Max(Lx1, XStart)

            ' An interval that misses the range gives a negative difference, which Max turns into
            ' 0, so the early return covers both no overlap and a zero-width interval.
            Dim DeltaL As Double = Math.Max(Lx2 - Lx1, 0)
            If DeltaL = 0 Then Return 0
            With DS(DSindex)
                ' A count of zero converts to False and leaves S at 0. An out-of-range
                ' SupportIndex is clamped to the last support and written back into the field, and
                ' the load-stage index is clamped to the last IsActive entry.
                If .Supports2.Count Then
                    SupportIndex = Math.Min(SupportIndex, .Supports2.Count - 1)
                    Dim los As Integer = Math.Min(LoadingPatternIndex, .Supports2(SupportIndex).IsActive.GetUpperBound(0))
                    If Not .Supports2(SupportIndex).IsActive(los) Then Return 0
                    S = .Supports2(SupportIndex).AxialForces(los)
                    S *= Math.Cos(.Supports2(SupportIndex).Angle * Math.PI / 180)
                    S = Math.Abs(S / .Supports2(SupportIndex).Spacing) * DeltaL
                End If
            End With


            IntegrateLoad = S
        End Function
        ''' <summary>
        ''' Both ends count, so X = XStart and X = XEnd are both inside.
        ''' </summary>
        Public Function xIsWithin(ByVal x As Double) As Boolean
            xIsWithin =
                (x >= XStart) And
         (x <= XEnd)
        End Function


#Region "xml"

        Shared Sub WriteXMLlist(ByRef wn As Xml.XmlWriter,
                                ByRef LISTNAME As String,
                                ByRef LIST As List(Of LoadPattern))
            wn.WriteStartElement(LISTNAME)
            ' The ELEMENT attribute is fixed to "BEL", and each pattern is written as "BELe" with
            ' its zero-based position. A Nothing list still produces an empty element.
            wn.WriteAttributeString("ELEMENT", "BEL")

            If LIST IsNot Nothing Then
                Dim i As Integer = -1
                For Each P In LIST
                    i += 1
                    P.WriteToXML(wn, "BELe", i)
                Next

            End If
            wn.WriteEndElement()
        End Sub

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''' LoadPattern
        Shared Sub ReadXMLlist(ByRef xnodelist As Xml.XmlNodeList,
                               ByRef list As List(Of LoadPattern))
            ' Clears the list, then reads only the "BELe" children.
            If list Is Nothing Then list = New List(Of LoadPattern)
            list.Clear()
            Dim ChildNodeMain As System.Xml.XmlNode


            For Each ChildNodeMain In xnodelist
                Select Case ChildNodeMain.LocalName
                    Case "BELe"
                        Dim Sub1 As New LoadPattern
                        Sub1.ReadXML(ChildNodeMain.ChildNodes)
                        list.Add(Sub1)

                End Select
            Next


        End Sub
        ''' dont change anything below this
        Sub WriteToXML(ByRef wn As Xml.XmlWriter,
                       ByRef GENNAME As String,
                             ByRef ID As String)
            wn.WriteStartElement(GENNAME)
            wn.WriteAttributeString("ID", ID)
            ' The short element names ("a", "L1", "L2", "noz") are the keys ReadXML matches, so
            ' both sides must keep them identical.
            wn.WriteElementString("DSindex", Me.DSindex)
            wn.WriteElementString("a", Me.SupportIndex)
            wn.WriteElementString("L1", Me.XStart)
            wn.WriteElementString("L2", Me.XEnd)
            wn.WriteElementString("noz", Me.IsUnclipped)
            wn.WriteEndElement()
        End Sub

        Sub ReadXML(ByRef xnodelist As Xml.XmlNodeList)
            Dim ChildNodeMain As System.Xml.XmlNode

            For Each ChildNodeMain In xnodelist

                ' Matches by name in any order. InnerText is converted implicitly to Integer,
                ' Double or Boolean, and an absent element leaves the field's current value.
                Select Case ChildNodeMain.LocalName
                    Case "DSindex"
                        Me.DSindex = ChildNodeMain.InnerText
                    Case "a"
                        Me.SupportIndex = ChildNodeMain.InnerText
                    Case "L1"
                        Me.XStart = ChildNodeMain.InnerText
                    Case "L2"
                        Me.XEnd = ChildNodeMain.InnerText
                    Case "noz"
                        Me.IsUnclipped = ChildNodeMain.InnerText

                End Select

            Next

        End Sub


#End Region
    End Class
#End Region

    ' Support kinds that FindSupportTypeAtX returns. No file gives the number of the one used here.
    Public Enum anchorNailType
        Injected
    End Enum
End Module
