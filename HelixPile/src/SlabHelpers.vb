''' <summary>
''' Models a 3D slab: its geometry is found by index into the project's perimeters, surfaces, slab
''' types and design sections, and it carries per-stage activation flags, attached cuts and loads,
''' and XML and legacy text persistence. Elevations are worked out on demand. GetTopElevation picks
''' a source (stored Z, a design-section support, or Z shifted by alignment), and bottom and center
''' build on it using the slab type's height times the project's GeneralInfo.x factor. The IsActive
''' array is the shared state behind every stage operation. Reads clamp the stage to the last entry,
''' so later stages inherit the final flag, and AddStage, InsertStage and DeleteStage resize it as
''' stages are edited. Shared helpers work on whole slab lists, for tag lookup, stage edits and
''' renumbering after a design section is deleted.
''' </summary>
Module SlabHelpers

    ''' <summary>
    ''' Type selects how the outline is found: 0 uses the perimeter at PER_Index, and 1 uses the
    ''' perimeter of the surface at SUR_Index, as in DrawPlan and ReturnDrawPerimeter.
    ''' </summary>
    Public Class Slab
        'Slab
        Public Name As String
        ''' <summary>
        ''' Set by SetTag as "S" followed by a counter value; ReturnFromTag and ReturnIndexFromTag
        ''' match on it exactly.
        ''' </summary>
        Public Tag As String 'String used for searching slabs
        Public Type As Integer 'Slab type
        Public SL_Index As Integer
        Public DS_Index As Integer
        Public SUR_Index As Integer
        Public PER_Index As Integer
        Public SP_Index As Integer
        Public ACT_SUR As Boolean
        Public UserZ As Boolean
        Public Z As Double
        Public RelateToDS As Boolean
        Public AutoSupZ As Boolean
        ''' <summary>
        ''' Chooses how GetTopElevation treats Z when UserZ is set: 0 adds Zoff, 2 adds half the
        ''' height, 3 adds the full height, and 1 or any other value leaves Z as the top.
        ''' </summary>
        Public Allign As Integer = 1
        Public Zoff As Double
        Public UserActive As Boolean
        ''' <summary>
        ''' One flag per construction stage. Readers such as GetActiveState clamp the stage to the
        ''' last index, so stages past the end inherit the final flag.
        ''' </summary>
        Public IsActive() As Boolean
        Public IsBaseSlab As Boolean

        ''' <summary>
        ''' Holds one of the Connection constants below; it is written to and read from XML as a
        ''' plain integer.
        ''' </summary>
        Public ConnectionType As Integer = ConnectionNone
        Public ConnectionPartial As Double = 0.9
        Public Const ConnectionNone = 0
        Public Const ConnectionHinged = 1
        Public Const ConnectionRigid = 2
        Public Const ConnectionContinuous = 3

        Public VerticalConnection As Integer = VerticalNone
        Public Const VerticalNone = 0
        Public Const VerticalConnected = 1

        ''' <summary>
        ''' Defaults to -1; it is stored, read and copied as a plain integer.
        ''' </summary>
        Public SealAfterStage As Integer = -1

        Public Cuts As New List(Of TunnelData.LiningSegment)
        Public MyAreaLoads As New List(Of WallAreaLoadModule.WallAreaLoadItem)
        Public MyLoadGroups As New List(Of Loads.LoadGroup)
        Public MyLinearLoads As New List(Of LinearLoadModule.LinearLoad)
        ''' <summary>
        ''' Defaults to True, so a slab read from XML without a MODELASVOLUME element keeps True.
        ''' </summary>
        Public ModelAsVolumeElement As Boolean = True

        Sub New()
        End Sub

        ''' <summary>
        ''' Starts with an empty name and tag. With SetNewTag, the project's GroupIndex is passed by
        ''' reference to SetTag, so the project counter advances and the next slab receives the next
        ''' tag.
        ''' </summary>
        Sub New(SetNewTag As Boolean, ByRef P1 As CountryLookup.ProjectModel)
            Name = ""
            Tag = ""
            If SetNewTag Then
                SetTag(P1.GroupIndex)
            End If
        End Sub

        ''' <summary>
        ''' Post-increments the caller's counter: a counter of 7 gives Tag "S7" and leaves the
        ''' counter at 8.
        ''' </summary>
        Sub SetTag(ByRef counter As Integer)
            Tag = "S" & counter
            counter += 1
        End Sub

        ''' <summary>
        ''' Returns False when no flags exist. A stage beyond the array reads the last flag: with
        ''' IsActive = {False, True}, stage 5 is clamped to 1 and returns True.
        ''' </summary>
        Function GetActiveState(ByRef iStage As Integer) As Boolean

            If IsActive Is Nothing Then Return False
            Dim SA As Integer = IsActive.GetUpperBound(0)
            SA = Math.Min(iStage, SA)
            Return IsActive(SA)

        End Function

        ''' <summary>
        ''' Scans stages 0 to LastStage and returns the first active one, or -1. Because
        ''' GetActiveState clamps, stages past the array end repeat the last flag.
        ''' </summary>
        Function GetFirstActiveStage(ByRef LastStage As Integer) As Integer
            For A1 As Integer = 0 To LastStage
                If GetActiveState(A1) Then
                    Return A1
                End If
            Next
            Return -1
        End Function
        ''' <summary>
        ''' Finds the first inactive stage after the slab first becomes active. With IsActive =
        ''' {False, True, True, False} and LastStage 5, the first active stage is 1 and the result
        ''' is 3. A result of -1 means the slab is never active, or stays active through LastStage.
        ''' </summary>
        Function GetFirstDeactivatedStage(ByRef LastStage As Integer) As Integer
            Dim SST = GetFirstActiveStage(LastStage)
            If SST < 0 Then Return -1
            For A1 As Integer = SST To LastStage
                If Not GetActiveState(A1) Then
                    Return A1
                End If
            Next
            Return -1
        End Function
        ''' <summary>
        ''' Grows IsActive to the higher of the two stages before writing, filling new slots with
        ''' the old last flag, then sets State for FromStage through ToStage. With {True, False} and
        ''' stages 3 to 4 set to True, the array becomes {True, False, False, True, True}. If
        ''' FromStage exceeds ToStage, nothing is written.
        ''' </summary>
        Sub SetActiveState(ByRef FromStage As Integer, ByRef ToStage As Integer, ByRef State As Boolean)
            Try
                Dim SA As Integer = IsActive.GetUpperBound(0)
                If SA < Math.Max(FromStage, ToStage) Then
                    Dim Ne As Integer = Math.Max(FromStage, ToStage)
                    ReDim Preserve IsActive(Ne)
                    If SA >= 0 Then
                        For b1 = SA To Ne
                            IsActive(b1) = IsActive(SA)
                        Next
                    End If
                End If
            Catch ex As Exception
            End Try
            ' Exceptions are swallowed in both blocks, so when IsActive is Nothing the call leaves
            ' the slab unchanged.
            Try
                For A1 = FromStage To ToStage
                    IsActive(A1) = State
                Next
            Catch ex As Exception
            End Try


        End Sub
        ''' <summary>
        ''' Writes the list as one GENNAME element flagged List="True", with each slab as a Slab3d
        ''' child whose ID is its zero-based position in the list.
        ''' </summary>
        Shared Sub WriteXMLlist(ByRef WN As Xml.XmlWriter, ByRef GENNAME As String, ByRef LIST As List(Of Slab))


            WN.WriteStartElement(GENNAME)
            WN.WriteAttributeString("List", "True")


            'Write Number
            Dim i As Integer = -1
            For Each itm In LIST
                i += 1
                itm.WriteToXML(WN, "Slab3d", i)
            Next

            'End Slabs
            WN.WriteEndElement()

        End Sub
        ''' <summary>
        ''' Clears LIST first, so the result holds only what the nodes describe. Each Slab3d node
        ''' becomes a new Slab, and nodes with other names are ignored.
        ''' </summary>
        Shared Sub ReadXMLlist(ByRef XN As Xml.XmlNodeList, ByRef LIST As List(Of Slab))


            'Delete List
            LIST.Clear()


            For Each FNode As Xml.XmlNode In XN
                Dim EN As String = FNode.LocalName
                Select Case EN
                    Case "Slab3d"
                        Dim NEW_ As New Slab
                        NEW_.ReadXML(FNode.ChildNodes)
                        LIST.Add(NEW_)
                End Select
            Next

        End Sub
        ''' <summary>
        ''' Writes every scalar field as a child element, letting Boolean and numeric values convert
        ''' to text implicitly. ReadXML picks fields by element name, so the order of these writes
        ''' does not matter to it.
        ''' </summary>
        Sub WriteToXML(ByRef wn As Xml.XmlWriter, ByRef GENNAME As String, ByRef ID As String)


            'Begin slab
            wn.WriteStartElement(GENNAME)
            wn.WriteAttributeString("ID", ID)

            'Propertys
            'Name
            wn.WriteElementString("Name", Name)

            'Write Tag
            wn.WriteElementString("TAG", Tag)


            'Write Type
            wn.WriteElementString("TYPE", Type)

            'Write SL_Index
            wn.WriteElementString("SL_INDEX", SL_Index)

            'Write DS_Index
            wn.WriteElementString("DS_INDEX", DS_Index)

            'Write SR_Index
            wn.WriteElementString("SUR_INDEX", SUR_Index)

            'Write PER_Index
            wn.WriteElementString("PER_INDEX", PER_Index)

            'Write SP_Index
            wn.WriteElementString("SP_INDEX", SP_Index)

            'Write ACT_SR
            wn.WriteElementString("ACT_SUR", ACT_SUR)


            'Write UserZ
            wn.WriteElementString("USER_Z", UserZ)


            'Write Z
            wn.WriteElementString("Z", Z)


            'Write RelateToDS
            wn.WriteElementString("DS_SIDE", RelateToDS)

            'Write AutoSupZ
            wn.WriteElementString("AUTOSUP_Z", AutoSupZ)

            'Write Allign
            wn.WriteElementString("ALLIGN", Allign)

            'Write Z Offset
            wn.WriteElementString("Z_OFFSET", Zoff)

            'Write UserActive
            wn.WriteElementString("USER_ACTIVE", UserActive)

            'Write IsActive
            XmlStore.WriteBooleanArrayToXM(wn, "Is_Active", IsActive, "ACTIVE")

            'Write IsBaseSlab
            wn.WriteElementString("BASE_SLAB", IsBaseSlab)


            'Write ConnectionType
            wn.WriteElementString("CONNECTIONTYPE", ConnectionType)
            wn.WriteElementString("CONNECTIONPARTIAL", ConnectionPartial)
            wn.WriteElementString("SEALAFTERSTAGE", SealAfterStage)
            wn.WriteElementString("VERTICALCONNECTION", VerticalConnection)
            wn.WriteElementString("MODELASVOLUME", ModelAsVolumeElement)

            ' Each attached list is written only when it is not Nothing, nested through its own
            ' module's WriteXMLlist under the given element name.
            If Not Cuts Is Nothing Then
                TunnelData.LiningSegment.WriteXMLlist(wn, Cuts, "CUTS")
            End If

            If Not MyAreaLoads Is Nothing Then
                WallAreaLoadModule.WallAreaLoadItem.WriteXMLlist(wn, "AREALOADS", MyAreaLoads)
            End If

            If Not MyLinearLoads Is Nothing Then
                LinearLoadModule.LinearLoad.WriteXMLlist(wn, "linearloads", MyLinearLoads)
            End If
            If Not MyLoadGroups Is Nothing Then
                Loads.LoadGroup.WriteXMLlist(wn, "loadgroups", MyLoadGroups)
            End If

            'End slab
            wn.WriteEndElement()

        End Sub
        ''' <summary>
        ''' Dispatches on each child's name. Absent elements leave the field at its current value,
        ''' so a freshly made Slab keeps its declared defaults, and unknown names are skipped. CInt,
        ''' CDbl and CBool raise on text they cannot convert.
        ''' </summary>
        Sub ReadXML(ByRef XN As Xml.XmlNodeList)


            For Each FNode As Xml.XmlNode In XN


                Dim reading As String = FNode.LocalName


                Select Case reading

                    Case "Name"
                        Name = FNode.InnerText
                    Case "TAG"
                        Tag = FNode.InnerText

                    Case "TYPE"
                        Type = CInt(FNode.InnerText)

                    Case "SL_INDEX"
                        SL_Index = CInt(FNode.InnerText)

                    Case "DS_INDEX"
                        DS_Index = CInt(FNode.InnerText)

                    Case "SUR_INDEX"
                        SUR_Index = CInt(FNode.InnerText)

                    Case "PER_INDEX"
                        PER_Index = CInt(FNode.InnerText)

                    Case "SP_INDEX"
                        SP_Index = CInt(FNode.InnerText)

                    Case "ACT_SUR"
                        ACT_SUR = CBool(FNode.InnerText)

                    Case "USER_Z"
                        UserZ = CBool(FNode.InnerText)

                    Case "Z"
                        Z = CDbl(FNode.InnerText)

                    Case "DS_SIDE"
                        RelateToDS = CBool(FNode.InnerText)

                    Case "AUTOSUP_Z"
                        AutoSupZ = CBool(FNode.InnerText)

                    Case "ALLIGN"
                        Allign = CInt(FNode.InnerText)

                    Case "Z_OFFSET"
                        Zoff = CDbl(FNode.InnerText)

                    Case "USER_ACTIVE"
                        UserActive = CBool(FNode.InnerText)

                    ' XmlStore fills IsActive from the ACTIVE items that WriteToXML writes under
                    ' Is_Active.
                    Case "Is_Active"
                        XmlStore.ReadBooleanArrayFromXML(FNode, IsActive)

                    Case "BASE_SLAB"
                        IsBaseSlab = CBool(FNode.InnerText)

                    Case "CONNECTIONTYPE"
                        ConnectionType = CInt(FNode.InnerText)


                    Case "CONNECTIONPARTIAL"
                        ConnectionPartial = CDbl(FNode.InnerText)


                    Case "SEALAFTERSTAGE"
                        SealAfterStage = CInt(FNode.InnerText)

                    Case "VERTICALCONNECTION"
                        VerticalConnection = CInt(FNode.InnerText)

                    ' Child lists are filled in place through each module's ReadXMLlist.
                    Case "CUTS"

                        TunnelData.LiningSegment.ReadXMLlist(FNode.ChildNodes, Cuts)
                    Case "AREALOADS"
                        WallAreaLoadModule.WallAreaLoadItem.ReadXMLlist(FNode.ChildNodes, MyAreaLoads)
                    Case "MODELASVOLUME"
                        ModelAsVolumeElement = CBool(FNode.InnerText)

                    Case "morphs"
                        LinearLoadModule.LinearLoad.ReadXMLlist(FNode.ChildNodes, MyLinearLoads)
                    Case "loadgroups"
                        Loads.LoadGroup.ReadXMLlist(FNode.ChildNodes, MyLoadGroups)

                End Select

            Next


        End Sub
        ''' <summary>
        ''' Copies this slab's state into A2. The tag is copied only on request, so a duplicate can
        ''' keep its own tag.
        ''' </summary>
        Sub Copy(ByRef A2 As Slab, ByRef OptionCopyTag As Boolean)

            'Copy slab
            A2.Name = Name

            'Tag
            If OptionCopyTag Then
                A2.Tag = Tag
            End If

            'Is Active array (active for stage)
            Dim MX As Integer
            ' GetUpperBound raises when IsActive is Nothing; the Catch treats that case like an
            ' empty array.
            Try
                MX = IsActive.GetUpperBound(0)
            Catch
                MX = -1
            End Try
            ' A2's array is resized to match before the element-by-element copy, so A2 does not
            ' share this slab's array. An empty or missing source leaves A2.IsActive as Nothing.
            If MX >= 0 Then
                ReDim Preserve A2.IsActive(MX)
                For I = 0 To MX
                    A2.IsActive(I) = IsActive(I)
                Next
            Else
                Try
                    A2.IsActive = Nothing
                Catch
                End Try

            End If

            'TYPE()
            A2.Type = Type

            'SL_INDEX
            A2.SL_Index = SL_Index

            'DS_INDEX()
            A2.DS_Index = DS_Index

            'SUR_INDEX()
            A2.SUR_Index = SUR_Index

            'A2.PER_INDEX()
            A2.PER_Index = PER_Index

            'A2.SP_INDEX()
            A2.SP_Index = SP_Index

            'ACT_SUR()
            A2.ACT_SUR = ACT_SUR

            'USER_Z()
            A2.UserZ = UserZ

            'Z()
            A2.Z = Z

            'DS_SIDE()
            A2.RelateToDS = RelateToDS

            'Copy AUTOSUP_Z()
            A2.AutoSupZ = AutoSupZ

            'ALLIGN()
            A2.Allign = Allign

            'Allignment off set
            A2.Zoff = Zoff

            'Is active by User input
            A2.UserActive = UserActive

            A2.IsBaseSlab = IsBaseSlab
            A2.ConnectionPartial = ConnectionPartial
            A2.ConnectionType = ConnectionType
            A2.SealAfterStage = SealAfterStage
            A2.VerticalConnection = VerticalConnection

            ' Each list goes through its module's CloneList instead of handing this slab's list
            ' references to A2.
            A2.Cuts = TunnelData.LiningSegment.CloneList(Cuts)
            A2.MyAreaLoads = WallAreaLoadModule.WallAreaLoadItem.CloneList(MyAreaLoads)
            A2.ModelAsVolumeElement = ModelAsVolumeElement
            A2.MyLinearLoads = LinearLoadModule.LinearLoad.CloneList(MyLinearLoads)
            A2.MyLoadGroups = Loads.LoadGroup.CloneList(MyLoadGroups)

        End Sub

        ''' <summary>
        ''' Draws the outline in light gray, faded to alpha 45 when the slab is inactive at the
        ''' project's active stage. It then draws each cut that is active at that stage in white
        ''' with a black outline on top. Type 0 draws its own perimeter and type 1 the perimeter of
        ''' its surface.
        ''' </summary>
        Sub DrawPlan(ByRef g As Graphics, ByRef n As List(Of NodeTools.Node), ByRef p As List(Of GeometryHelpers.NodeWithLayers),
                     ByRef Per As List(Of Perimeters2.Perimeter),
                     ByRef Sur As List(Of SurfaceModel.Surface3D),
                     ByRef OffX As Integer,
                     ByRef OffY As Integer, ByRef gs As GraphDrawing2.GraphSettings, ByRef info As ProjectInfoHelper.ProjectInfo2,
                     ByRef t As Double)

            Try
                Dim PP As Color = Color.LightGray
                ' IsActive is indexed directly here without clamping; any exception, including an
                ' index out of range, ends drawing silently through the Catch.
                Dim iStage As Integer = CountryLookup.Project3D.ActiveStage
                If Not IsActive(iStage) Then PP = Color.FromArgb(45, PP)
                Select Case Type
                    Case 0
                        Per(PER_Index).DrawPlan(g, n, p, gs, info, OffX, OffY, t, PP, 0)
                    Case 1
                        Per(Sur(SUR_Index).PerimeterIndex).DrawPlan(g, n, p, gs, info, OffX, OffY, t, PP, 0)
                End Select
                For Each pl1 In Cuts
                    If pl1.Outline.ReturnItemStageCondition(iStage).ReturnIsActiveState(False) Then
                        PlanDrawing.PlanRenderer.DrawPerimeterLined3Dplan(pl1.Outline.Plan, Pens.Black, Brushes.White, g, gs, OffX, OffY)
                    End If
                Next
            Catch ex As Exception
            End Try


        End Sub

        ''' <summary>
        ''' Resolves the outline the same way as DrawPlan; returns Nothing for other types or when
        ''' an index lookup fails.
        ''' </summary>
        Function ReturnDrawPerimeter(ByRef P1 As CountryLookup.ProjectModel) As Perimeters2.Perimeter

            Try
                Select Case Type
                    Case 0
                        Return P1.Perimeters(PER_Index)
                    Case 1
                        Return P1.Perimeters(P1.TopoSurfaces(SUR_Index).PerimeterIndex)
                End Select
            Catch
            End Try

            Return Nothing

        End Function
        ''' <summary>
        ''' Lists each stage index whose flag is True. When A1 is non-zero and the last flag is
        ''' True, stages past the array up to A2 are appended as active: {False, True, True} with A1
        ''' = 1 and A2 = 5 gives 1, 2, 3, 4, 5.
        ''' </summary>
        Function ReturnListOfActiveStages(Optional A1 As Integer = 0, Optional A2 As Integer = 0) As List(Of Integer)
            Dim NS As New List(Of Integer)
            If IsActive Is Nothing Then Return NS
            Dim N = IsActive.GetUpperBound(0)
            For I = 0 To N
                If IsActive(I) Then NS.Add(I)
            Next
            If A1 <> 0 Then
                Dim M As Integer = IsActive.GetUpperBound(0)
                If IsActive(M) And A2 > M Then
                    For I = M + 1 To A2
                        NS.Add(I)
                    Next
                End If
            End If
            Return NS

        End Function

        ''' <summary>
        ''' Parses a slab from delimited text starting at At and leaves At just past what was read,
        ''' so the caller can continue from there. Each field ends at the next D1 and At advances by
        ''' its length plus one; fields are converted by implicit assignment from String.
        ''' </summary>
        Sub StringToSlab3D(ByRef S As String, ByRef At As Integer, ByRef D1 As String, ByRef v As Double)

            'Name
            Dim P As Integer = S.IndexOf(D1, At)
            ' Example with D1 = ";": reading "Slab A;2;..." from At = 0 finds P = 6, sets Name to
            ' "Slab A" and moves At to 7.
            Dim Mtext As String = S.Substring(At, P - At)
            Name = Mtext
            At += Mtext.Length + 1

            'DS_Index()
            P = S.IndexOf(D1, At)
            Mtext = S.Substring(At, P - At)
            DS_Index = Mtext
            At += Mtext.Length + 1

            'SL_Index()
            P = S.IndexOf(D1, At)
            Mtext = S.Substring(At, P - At)
            SL_Index = Mtext
            At += Mtext.Length + 1

            'PER_Index()
            P = S.IndexOf(D1, At)
            Mtext = S.Substring(At, P - At)
            PER_Index = Mtext
            At += Mtext.Length + 1

            'ACT_SUR()
            P = S.IndexOf(D1, At)
            Mtext = S.Substring(At, P - At)
            ACT_SUR = Mtext
            At += Mtext.Length + 1

            'Allignment()
            P = S.IndexOf(D1, At)
            Mtext = S.Substring(At, P - At)
            Allign = Mtext
            At += Mtext.Length + 1

            'Auotsup_Z()
            P = S.IndexOf(D1, At)
            Mtext = S.Substring(At, P - At)
            AutoSupZ = Mtext
            At += Mtext.Length + 1

            'Relate to ds
            P = S.IndexOf(D1, At)
            Mtext = S.Substring(At, P - At)
            RelateToDS = Mtext
            At += Mtext.Length + 1

            'SUR_Index()
            P = S.IndexOf(D1, At)
            Mtext = S.Substring(At, P - At)
            SUR_Index = Mtext
            At += Mtext.Length + 1

            'Type()
            P = S.IndexOf(D1, At)
            Mtext = S.Substring(At, P - At)
            Type = Mtext
            At += Mtext.Length + 1

            'UserZ()
            P = S.IndexOf(D1, At)
            Mtext = S.Substring(At, P - At)
            UserZ = Mtext
            At += Mtext.Length + 1

            'Z()
            P = S.IndexOf(D1, At)
            Mtext = S.Substring(At, P - At)
            Z = Mtext
            At += Mtext.Length + 1

            'Allignment off set
            P = S.IndexOf("¬", At)
            Mtext = S.Substring(At, P - At)
            Zoff = Mtext
            At += Mtext.Length + 3

            ' v is the text's format version. From 3.94 on, the text carries SP_Index and
            ' UserActive; earlier text gets SP_Index 1 and UserActive True.
            If v >= 3.94 Then
                'Isactive Stuff
                'SP_Index()
                P = S.IndexOf(D1, At)
                Mtext = S.Substring(At, P - At)
                SP_Index = Mtext
                At += Mtext.Length + 1

                'UserActive()
                P = S.IndexOf("¬", At)
                Mtext = S.Substring(At, P - At)
                UserActive = Mtext
                At += Mtext.Length + 3
            Else
                SP_Index = 1
                UserActive = True
            End If




            'Number of Items in Is_ACTIVE Array
            P = S.IndexOf("¬", At)
            Mtext = S.Substring(At, P - At)
            ' Number of stage flags that follow, each ended by "¬" plus two characters.
            Dim MajorCount As Integer = Mtext
            At += Mtext.Length + 3

            ' The array is sized MajorCount, giving indices 0 to MajorCount, but only 1 to
            ' MajorCount are read, so index 0 stays False. A count of 3 reads three flags into
            ' IsActive(1) to IsActive(3); a count below 1 gives an empty array.
            If MajorCount < 1 Then
                ReDim IsActive(-1)
            Else
                'LOooP IsActive
                ReDim IsActive(MajorCount)

                For I = 1 To MajorCount
                    P = S.IndexOf("¬", At)
                    Mtext = S.Substring(At, P - At)
                    IsActive(I) = Mtext
                    At += Mtext.Length + 3
                Next
            End If


            ' From version 3.951 the tag is read up to a carriage return; older text gets a new
            ' tag from the project's counter.
            If v >= 3.951 Then

                Tag = UnitConversions.GetTextToCharNew(S, At, ControlChars.Cr)

            Else
                CountryLookup.Project3D.SetNextSlab3DTag(Me, CountryLookup.Project3D.GroupIndex)
            End If

        End Sub

        ''' <summary>
        ''' Returns the top elevation from one of three sources. A DS_Index past the end of DS
        ''' returns Z unchanged. With RelateToDS and an SP_Index of 0 or more, it returns the
        ''' elevation of that design section's support SP_Index, clamped to the last support.
        ''' Otherwise, with UserZ, Z is shifted according to Allign. Any other case returns 0.
        ''' </summary>
        Function GetTopElevation(ByRef Suf As List(Of SurfaceModel.Surface3D), ByRef DS() As SummaryTableBuilder.DesignSection, ByRef P1 As CountryLookup.ProjectModel) As Double

            Dim sx As Double = P1.GeneralInfo.x
            Select Case Type

                Case 0
                    Dim PerIndex As Integer = PER_Index
                Case 1
                    Dim sIndex As Integer = Suf(SUR_Index).PerimeterIndex
            End Select

            ' Slab thickness scaled by GeneralInfo.x; here it is used only by Allign 2 and 3.
            Dim HT As Double = P1.Slabs(SL_Index).Height * sx


            Dim dsn = DS_Index
            Dim spn = SP_Index

            'If DS_side then take from DS
            If dsn > DS.GetUpperBound(0) Then

                Return Z

            ElseIf RelateToDS And SP_Index >= 0 Then

                'Top side of adjacent DS
                If DS(dsn).Supports2 IsNot Nothing Then
                    ' Clamping keeps an SP_Index past the end usable: with three supports,
                    ' SP_Index 5 reads support 2. A Nothing support list falls through to return
                    ' 0.
                    spn = Math.Min(spn, DS(dsn).Supports2.Count - 1)
                    Return DS(dsn).Supports2(spn).Elevation
                End If
            Else
                If UserZ Then
                    Dim Elev As Double = Z
                    ' Example with Z = 10, height 0.3 and x = 1: Allign 0 with Zoff 0.2 gives
                    ' 10.2, Allign 2 gives 10.15, Allign 3 gives 10.3, and Allign 1 gives 10.
                    Select Case Allign
                        Case 0
                            Elev += Zoff
                        Case 2
                            Elev += HT / 2
                        Case 3
                            Elev += HT
                    End Select
                    Return Elev
                End If
            End If

            Return 0.0#

        End Function

        ''' <summary>
        ''' The bottom is the top from GetTopElevation minus the scaled thickness; a top of 10.15
        ''' and a thickness of 0.3 give 9.85.
        ''' </summary>
        Function GetBottomElevation(ByRef S1 As List(Of SurfaceModel.Surface3D), ByRef S3 As SummaryTableBuilder.DesignSection(), ByRef P1 As CountryLookup.ProjectModel) As Double

            Dim Elev As Double = GetTopElevation(S1, S3, P1)
            Dim HT As Double = P1.Slabs(SL_Index).Height * P1.GeneralInfo.x

            Return Elev - HT

        End Function

        ''' <summary>
        ''' Averages top and bottom: a top of 10.15 and a bottom of 9.85 give a center of 10.0. The
        ''' top is computed twice, once here and once inside GetBottomElevation.
        ''' </summary>
        Function GetCenterElevation(ByRef S1 As List(Of SurfaceModel.Surface3D), ByRef P1 As CountryLookup.ProjectModel) As Double

            Dim TOP As Double = GetTopElevation(S1, P1.DesignSections, P1)
            Dim BOT As Double = GetBottomElevation(S1, P1.DesignSections, P1)
            Return 0.5 * (BOT + TOP)

        End Function

        ''' <summary>
        ''' Updates slab references after design section DeletedDS is removed. Slabs on it move to
        ''' its parent when GetMyDSparent returns a different index, and are removed when it returns
        ''' the same index. Slabs on a later section shift down by one: with DS 2 deleted, a slab on
        ''' 4 now points to 3.
        ''' </summary>
        Shared Sub RemoveOrMatchDSitemsForDeletedDS(ByRef DeletedDS As Integer, ByRef Slabs As List(Of Slab), ByRef DS As SummaryTableBuilder.DesignSection())
            Dim oldDS = MOD_DesignSection.GetMyDSparent(DS, DeletedDS)
            ' Walks backwards so RemoveAt does not shift slabs that are still to be visited.
            For iSlab = Slabs.Count - 1 To 0 Step -1
                Dim mySlab = Slabs(iSlab)
                If mySlab.DS_Index = DeletedDS Then
                    If oldDS <> DeletedDS Then 'If deleting a child DS, set to parent DS
                        mySlab.DS_Index = oldDS
                    Else 'If deleting slab previous DS, delete this
                        Slabs.RemoveAt(iSlab)
                    End If
                ElseIf mySlab.DS_Index > DeletedDS Then
                    'DS index
                    mySlab.DS_Index -= 1
                End If

            Next
        End Sub
        ''' <summary>
        ''' Uses the area of the slab's own perimeter only; a negative PER_Index or any failed
        ''' lookup gives 0.
        ''' </summary>
        Function GetArea(ByRef p1 As CountryLookup.ProjectModel) As Double
            Try
                If PER_Index >= 0 Then
                    Return p1.Perimeters(PER_Index).ReturnArea(p1.Nodes, p1.Connectors, 0)
                End If
            Catch ex As Exception
            End Try
            Return 0
        End Function


        ''' <summary>
        ''' Area times scaled thickness. With a negative PER_Index the area stays 0, so the volume
        ''' is 0.
        ''' </summary>
        Function GetVolume(ByRef p1 As CountryLookup.ProjectModel) As Double
            Dim OUT = 0.0#
            Try
                If PER_Index >= 0 Then
                    OUT = p1.Perimeters(PER_Index).ReturnArea(p1.Nodes, p1.Connectors, 0)
                End If
                OUT *= p1.Slabs(SL_Index).Height * p1.GeneralInfo.x
            Catch
            End Try
            Return OUT
        End Function
        ''' <summary>
        ''' Finds slabs of Type 0 that are active at iStage and whose perimeter contains one of two
        ''' probe points, made by offsetting p0 at an angle of pi/2 by z0 minus and plus 0.01. A
        ''' slab qualifies when its bottom is at or below p0.Z and its top is at least p0.Z - hTol:
        ''' with p0.Z = 5 and hTol 0.1, a top of 4.95 qualifies. For each match, the lower of the
        ''' slab's Z and p0.Z goes into zCol.
        ''' </summary>
        Shared Function ReturnListOfAttachedSlabsToWallSegment(ByRef iStage As Integer, ByRef SLeft As List(Of Slab), ByRef p0 As NodeTools.Node, z0 As Double, ByRef hTol As Double, ByRef CheckIsUnique As Boolean, ByRef zCol As List(Of Double), ByRef p1 As CountryLookup.ProjectModel) As List(Of Slab)

            Dim OUT As New List(Of Slab)

            Const offset As Double = 0.01

            'Find segment direction
            Dim theta = Math.PI / 2

            Dim pp1 As New NodeTools.Node(True)
            Dim pp2 As New NodeTools.Node(True)

            pp1 = p0.Clone(True)
            pp2 = p0.Clone(True)

            GeometryHelpers.OffSetNode(pp1, theta, z0 - offset, 0)
            GeometryHelpers.OffSetNode(pp2, theta, z0 + offset, 0)

            For Each mySlab In SLeft
                If mySlab.ReturnActive(iStage) Then
                    Dim top = mySlab.GetTopElevation(p1.TopoSurfaces, p1.DesignSections, p1)
                    'If bottom less than PZ0 (changed from top elev)
                    If mySlab.GetBottomElevation(p1.TopoSurfaces, p1.DesignSections, p1) <= p0.Z And 'Bottom below wall alignment
                top >= p0.Z - hTol Then 'Elevation within tolerance
                        Select Case mySlab.Type
                            Case 0
                                Dim InPER As Boolean = False
                                Dim p2 As Perimeters2.Perimeter = p1.Perimeters(mySlab.PER_Index)
                                If p2.PointIsWithinPerimeter(p1.Nodes, p1.Connectors, pp1.X, pp1.Y) Then
                                    InPER = True
                                ElseIf p2.PointIsWithinPerimeter(p1.Nodes, p1.Connectors, pp2.X, pp2.Y) Then
                                    InPER = True
                                End If
                                If InPER Then
                                    Dim Zt = Math.Min(mySlab.Z, p0.Z)
                                    ' With CheckIsUnique, only distinct heights are added to zCol
                                    ' and no slab is added to OUT, so the caller reads the result
                                    ' from zCol. Otherwise every match adds its height and the
                                    ' slab.
                                    If CheckIsUnique Then
                                        If Not zCol.Contains(Zt) Then
                                            zCol.Add(Zt)
                                        End If
                                    Else
                                        zCol.Add(Zt)
                                        OUT.Add(mySlab)
                                    End If
                                End If

                            ' Type 1 slabs can pass the elevation test but are never collected.
                            Case 1
                        End Select

                    End If
                End If
            Next

            Return OUT

        End Function

        ''' <summary>
        ''' Same clamping as GetActiveState, but without the Nothing check.
        ''' </summary>
        Function ReturnActive(ByRef iStage As Integer) As Boolean
            Dim a4 = Math.Min(iStage, IsActive.GetUpperBound(0))
            Return IsActive(a4)
        End Function

        ''' <summary>
        ''' Linear search returning the first slab whose tag matches exactly, or Nothing.
        ''' </summary>
        Shared Function ReturnFromTag(ByRef Slab3Ds As List(Of Slab), ByRef aTag As String) As Slab
            For Each mySlab In Slab3Ds
                If mySlab.Tag = aTag Then
                    Return mySlab
                End If
            Next
            Return Nothing

        End Function
        ''' <summary>
        ''' Zero-based position of the first slab with the tag, or -1.
        ''' </summary>
        Shared Function ReturnIndexFromTag(ByRef Slab3Ds As List(Of Slab), ByRef aTag As String) As Integer
            Dim index As Integer = -1
            For Each mySlab In Slab3Ds
                index += 1
                If mySlab.Tag = aTag Then
                    Return index
                End If
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Resizes IsActive to TotalStages and copies the previous last flag into each new slot:
        ''' {True, False} with TotalStages 3 becomes {True, False, False, False}. An empty array
        ''' gets only False slots, and a smaller TotalStages truncates the array.
        ''' </summary>
        Sub AddStage(ByRef TotalStages As Integer)
            Dim NN As Integer = IsActive.GetUpperBound(0)
            ReDim Preserve IsActive(TotalStages)
            If NN < 0 Then Exit Sub
            For j = NN + 1 To TotalStages
                IsActive(j) = IsActive(NN)
            Next
        End Sub

        ''' <summary>
        ''' Applies the instance AddStage to every slab; a Nothing list is ignored, as in the shared
        ''' DeleteStage and InsertStage below.
        ''' </summary>
        Shared Sub AddStage(ByRef TotalStages As Integer, ByRef slab3Ds As List(Of Slab))
            If slab3Ds Is Nothing Then Exit Sub
            For Each mySLab In slab3Ds
                mySLab.AddStage(TotalStages)
            Next


        End Sub

        ''' <summary>
        ''' Removes one stage flag through Array_RemoveItem, but leaves a single-flag array alone
        ''' and ignores stages outside the array.
        ''' </summary>
        Sub DeleteStage(ByRef iStage As Integer)
            Dim NN As Integer = IsActive.GetUpperBound(0)
            If NN = 0 Then Exit Sub
            If iStage < 0 Or iStage > NN Then Exit Sub
            GeometryHelpers.Array_RemoveItem(IsActive, iStage)
        End Sub
        Shared Sub DeleteStage(ByRef iStage As Integer, ByRef slab3Ds As List(Of Slab))
            If slab3Ds Is Nothing Then Exit Sub
            For Each mySLab In slab3Ds
                mySLab.DeleteStage(iStage)
            Next


        End Sub
        Shared Sub InsertStage(ByRef iIndex As Integer, ByRef ToStage As Integer, ByRef slab3Ds As List(Of Slab))
            If slab3Ds Is Nothing Then Exit Sub
            For Each mySLab In slab3Ds
                mySLab.InsertStage(iIndex, ToStage)
            Next

        End Sub
        ''' <summary>
        ''' Makes sure the array reaches ToStage through AddStage, then passes the flag at iIndex to
        ''' Array_InsertPoint at position iIndex, so the inserted stage takes that stage's state.
        ''' </summary>
        Sub InsertStage(ByRef iIndex As Integer, ByRef ToStage As Integer)
            Dim NN As Integer = IsActive.GetUpperBound(0)
            Dim MinStages = NN
            ' The first AddStage call already reaches ToStage; later calls in the loop have no new
            ' slots to fill.
            If MinStages < ToStage Then
                For s1 = MinStages + 1 To ToStage
                    AddStage(ToStage)
                Next
            End If
            GeometryHelpers.Array_InsertPoint(IsActive, IsActive(iIndex), iIndex)
        End Sub

        ''' <summary>
        ''' Scales the length fields Z and Zoff by u.L and passes the conversion on to each area
        ''' load and cut.
        ''' </summary>
        Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion, DoRound As Boolean)
            Z *= u.L
            Zoff *= u.L
            If Not MyAreaLoads Is Nothing Then
                For Each AL In MyAreaLoads
                    AL.ModifyUnits(u, DoRound)
                Next
            End If
            If Not Cuts Is Nothing Then
                For Each cut In Cuts
                    cut.ModifyUnits(u, DoRound)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Names the group from the count before adding: with two groups, the new one is "Group 3",
        ''' because + binds tighter than &amp; in VB.
        ''' </summary>
        Sub AddLoadGroup()
            Dim NewGroup As New Loads.LoadGroup
            Dim AddNum As Integer = MyLoadGroups.Count
            NewGroup.Name = "Group " & AddNum + 1
            MyLoadGroups.Add(NewGroup)
        End Sub

        ''' <summary>
        ''' Searches only the stored flags, with no stage limit: {False, False, True} gives 2, and
        ''' an all-False or missing array gives -1.
        ''' </summary>
        Function GetFirstActive() As Integer
            If IsActive Is Nothing Then Return -1
            Dim SA As Integer = IsActive.GetUpperBound(0)
            For A1 As Integer = 0 To SA
                If IsActive(A1) Then
                    Return A1
                End If
            Next
            Return -1
        End Function


    End Class
    ''' <summary>
    ''' Removes the slab at index; an out-of-range index raises inside the Try and is ignored,
    ''' leaving the list unchanged.
    ''' </summary>
    Sub Delete_Slab3D(ByRef slabs As List(Of Slab), ByRef index As Integer)
        Try
            slabs.RemoveAt(index)
        Catch ex As Exception
        End Try
    End Sub

End Module
