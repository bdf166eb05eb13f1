Imports SAP2000v1

Module LoadImportData
    ''' <summary>
    ''' Holds one import source: TYPE picks the reader, FilePath is the file that reader opens, and
    ''' Items collects one LoadConnection per joint. LoadImportService.ImportLoads fills Items and
    ''' can then transfer them into design sections. The instance is saved to and restored from XML
    ''' with WriteToXML and ReadFromXML.
    ''' </summary>
    Public Class LoadImporter
        ''' <summary>
        ''' ImportLoads dispatches on this value against the constants declared below. A value
        ''' outside them makes ImportLoads read nothing, but it still goes on to the dialog and
        ''' transfer steps.
        ''' </summary>
        Public TYPE As Integer '0==TABFILE else Different format
        Public NAME As String = GetStrVal(1112)
        Public Const TabFileType As Integer = 0, Sap2000Type As Integer = 1, Sap2000TabFileType As Integer = 2, EtabsType As Integer = 3, EtabsTabFileType As Integer = 4, RobotType As Integer = 5
        ''' <summary>
        ''' When True, ImportLoadsToDesignSections puts every item into one design section and sizes
        ''' a single footing from the extents of all item points. It turns this flag back to False
        ''' once that footing exists. It is persisted under the element name APPLYTOALLSTAGES.
        ''' </summary>
        Public UseBoundingBox As Boolean = False
        Public FilePath As String ' the filename on the user drive
        ''' <summary>
        ''' Re-imports match entries by JointName and update them in place, so an entry keeps its
        ''' TAG and with it the link to load copies already placed on piles or footings.
        ''' </summary>
        Public Items As List(Of LoadConnection)
        ''' <summary>
        ''' A new importer always starts with an empty, non-Nothing Items list, because the import
        ''' routines call Add and ReturnIndexFromJointName on it directly.
        ''' </summary>
        Public Sub New()

            Items = New List(Of LoadConnection)
        End Sub
        Public Function Clone() As LoadImporter
            ' Items is deep-copied through CloneList, which keeps each TAG. The clone's
            ' connections therefore still match loads already tagged on piles and footings.
            Return New LoadImporter With {.TYPE = TYPE, .FilePath = FilePath, .NAME = NAME, .Items = LoadConnection.CloneList(Items), .UseBoundingBox = UseBoundingBox}
        End Function
        ''' <summary>
        ''' Writes a wrapper element carrying the ID attribute, then one child per importer, using
        ''' its zero-based position as that child's ID. LL is ByRef, so a Nothing list is replaced
        ''' in the caller by an empty one and an empty wrapper element is written.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef w As Xml.XmlWriter, ByRef ID As String, ByRef LL As List(Of LoadImporter), Optional ByVal GENNAME As String = "ExternalLoadImporterList")
            Dim cnt As Integer
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)
            ' Starting at -1 and incrementing before each write gives the first importer ID 0, the
            ' second ID 1, and so on. The Integer is turned into text for the ByRef String
            ' parameter.
            cnt = -1
            If LL Is Nothing Then LL = New List(Of LoadImporter)
            For Each b As LoadImporter In LL
                cnt = cnt + 1
                b.WriteToXML(w, cnt)
            Next
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Always replaces L with a new list, so earlier contents are discarded. Only children
        ''' named ExternalLoadImporter are read, and their ID attributes are not read back.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef wn As Xml.XmlNodeList, ByRef L As List(Of LoadImporter))
            Dim bnds As Xml.XmlNodeList
            L = New List(Of LoadImporter)
            For Each n As Xml.XmlNode In wn
                Select Case n.LocalName
                    Case "ExternalLoadImporter"
                        ' The new importer starts with its field defaults and an empty Items list.
                        ' ReadFromXML then overrides only the elements actually present.
                        Dim b As New LoadImporter
                        bnds = n.ChildNodes
                        b.ReadFromXML(bnds)
                        L.Add(b)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Writes TYPE, NAME, ExternalFILE, APPLYTOALLSTAGES and then the connection list.
        ''' ReadFromXML matches by element name, so the reader does not depend on this order.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional ByVal GENNAME As String = "ExternalLoadImporter")

            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)
            ' The Integer TYPE and the Boolean UseBoundingBox are converted to text implicitly,
            ' for example "1" and "True". The CType calls in ReadFromXML parse those forms back.
            w.WriteElementString("TYPE", TYPE)
            w.WriteElementString("NAME", NAME)
            w.WriteElementString("ExternalFILE", FilePath)
            w.WriteElementString("APPLYTOALLSTAGES", UseBoundingBox)
            ' The nested connection list is written with an empty ID. Its children carry their own
            ' zero-based IDs.
            LoadConnection.WriteXMLlist(w, "", Items, "ExternalLoadConnectionList")
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Fields whose elements are missing keep their current values, and unknown elements are
        ''' ignored. CType throws if TYPE or APPLYTOALLSTAGES holds text it cannot convert.
        ''' </summary>
        Public Sub ReadFromXML(ByRef wn As Xml.XmlNodeList)
            Dim bnds As Xml.XmlNodeList
            For Each n As Xml.XmlNode In wn
                Select Case n.LocalName
                    Case "TYPE"
                        TYPE = CType(n.InnerText, Integer)
                    Case "NAME"
                        NAME = n.InnerText
                    Case "ExternalFILE"
                        FilePath = n.InnerText
                    Case "ExternalLoadConnectionList"
                        bnds = n.ChildNodes
                        ' LoadConnection.ReadXMLlist replaces Items with a fresh list, so the
                        ' connections read here replace the existing ones rather than being
                        ' appended.
                        LoadConnection.ReadXMLlist(bnds, Items)
                    Case "APPLYTOALLSTAGES"
                        UseBoundingBox = CType(n.InnerText, Boolean)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Builds a new point whose X and Y are the separate minimums over all item points. The
        ''' result need not be one of the points: points (2,5) and (4,1) give (2,1). It returns
        ''' Nothing for a Nothing or empty list. Because the point is new, a caller can shift it
        ''' without moving any item. Z is left at its default.
        ''' </summary>
        Public Function ReturnMinXY() As SlabReinforcement.SlabPoint
            If Items Is Nothing Then
                Return Nothing
            ElseIf Items.Count = 0 Then
                Return Nothing
            End If
            ReturnMinXY = New SlabReinforcement.SlabPoint
            ' Seeding from item 0 lets the loop start at index 1. The count test below always
            ' passes, because the empty case has already returned.
            ReturnMinXY.X = Items(0).Point.X
            ReturnMinXY.Y = Items(0).Point.Y
            If Items.Count > 0 Then
                For i = 1 To Items.Count - 1
                    ReturnMinXY.X = Math.Min(ReturnMinXY.X, Items(i).Point.X)
                    ReturnMinXY.Y = Math.Min(ReturnMinXY.Y, Items(i).Point.Y)
                Next
            End If
        End Function
        ''' <summary>
        ''' Mirror of ReturnMinXY using Math.Max. Points (2,5) and (4,1) give (4,5). The result is a
        ''' new point, with Nothing returned for a missing or empty list.
        ''' </summary>
        Public Function ReturnMaxXY() As SlabReinforcement.SlabPoint
            If Items Is Nothing Then
                Return Nothing
            ElseIf Items.Count = 0 Then
                Return Nothing
            End If
            ReturnMaxXY = New SlabReinforcement.SlabPoint
            ReturnMaxXY.X = Items(0).Point.X
            ReturnMaxXY.Y = Items(0).Point.Y
            If Items.Count > 0 Then
                For i = 1 To Items.Count - 1
                    ReturnMaxXY.X = Math.Max(ReturnMaxXY.X, Items(i).Point.X)
                    ReturnMaxXY.Y = Math.Max(ReturnMaxXY.Y, Items(i).Point.Y)
                Next
            End If
        End Function
    End Class
    ''' <summary>
    ''' One imported joint: its name, its location, and its staged loads in Load.VAL, one
    ''' StagePointLoad per output case or step. DSindex picks the design section, DeepFNDTYPE picks
    ''' the target kind (0 for a pile in Anchors3, 1 for a footing in Footings), and ItemIndex picks
    ''' which pile or footing receives the load.
    ''' </summary>
    Public Class LoadConnection
        ''' <summary>
        ''' Built as "L" plus the shared counter. The pile path stamps it into
        ''' ExternalLoadConnectionTag on the copy it adds. Both transfer paths search for this tag
        ''' to overwrite earlier copies instead of adding more.
        ''' </summary>
        Public TAG As String
        Public JointName As String
        Public Point As New SlabReinforcement.SlabPoint
        ''' <summary>
        ''' With any value other than 0 or 1, the transfer code creates or reuses a design section
        ''' but places no load. The section's loads are still recalculated.
        ''' </summary>
        Public DeepFNDTYPE As Integer = 0
        ''' <summary>
        ''' -1 means no design section has been assigned yet. ImportLoadsToDesignSections then
        ''' creates or reuses one and stores its index here.
        ''' </summary>
        Public DSindex As Integer = -1 ' Design Section index
        Public ItemIndex As Integer = 0
        Public Load As New Loads.BasicLoad
        ''' <summary>
        ''' DX and DY are added to the load's OffsetX and OffsetY when a new load group is created
        ''' on a footing. In bounding-box mode they are set to the negated centre of the item
        ''' extents.
        ''' </summary>
        Public DX As Double = 0
        Public DY As Double = 0

        ''' <summary>
        ''' Shared by every LoadConnection in the process and starts at -1, so the first tag issued
        ''' is "L0". ReadFromXML assigns TAG directly and does not change this counter.
        ''' </summary>
        Public Shared TagCounter As Integer = -1
        ''' <summary>
        ''' GETTAG defaults to False, so New LoadConnection leaves TAG as Nothing. The import
        ''' routines call GetNextTag only when they add a connection as new.
        ''' </summary>
        Sub New(Optional ByVal GETTAG As Boolean = False)
            If GETTAG Then GetNextTag()
        End Sub
        ''' <summary>
        ''' Increments first and then formats the tag. If the counter stands at 4, the tag becomes
        ''' "L5" and the counter is left at 5.
        ''' </summary>
        Public Sub GetNextTag()
            TagCounter = TagCounter + 1
            TAG = "L" & TagCounter
        End Sub
        ''' <summary>
        ''' Returns Nothing for a Nothing list rather than an empty one. Every element is cloned
        ''' with its TAG kept, so the copies still refer to the same tagged loads.
        ''' </summary>
        Public Shared Function CloneList(ByRef L As List(Of LoadConnection)) As List(Of LoadConnection)
            If L Is Nothing Then Return Nothing
            CloneList = New List(Of LoadConnection)
            For Each b In L
                CloneList.Add(b.Clone(True))
            Next
        End Function
        ''' <summary>
        ''' With CopyTag False the copy draws a fresh tag and is treated as a separate connection.
        ''' Point and Load are duplicated through their own Clone methods, and DX and DY are copied
        ''' as values.
        ''' </summary>
        Public Function Clone(ByVal CopyTag As Boolean) As LoadConnection
            Clone = New LoadConnection(False)
            If CopyTag Then
                Clone.TAG = TAG
            Else
                Clone.GetNextTag()
            End If
            Clone.JointName = JointName
            Clone.Point = Point.Clone
            Clone.DeepFNDTYPE = DeepFNDTYPE
            Clone.DSindex = DSindex
            Clone.ItemIndex = ItemIndex
            Clone.Load = Load.Clone()
            Clone.DX = DX
            Clone.DY = DY
        End Function
        ''' <summary>
        ''' Overwrites an existing connection's data, but never touches DX or DY, and changes TAG
        ''' only when CopyTag is True. The importers call it with False, which keeps the target's
        ''' tag. Because DeepFNDTYPE, DSindex and ItemIndex are copied, a freshly parsed source
        ''' resets them to 0, -1 and 0.
        ''' </summary>
        Public Sub CopyTo(ByVal CopyTag As Boolean, ByRef v As LoadConnection)
            If CopyTag Then
                v.TAG = TAG
            End If
            v.JointName = JointName
            v.Point = Point.Clone
            v.DeepFNDTYPE = DeepFNDTYPE
            v.DSindex = DSindex
            v.ItemIndex = ItemIndex
            v.Load = Load.Clone()
        End Sub
        ''' <summary>
        ''' Same layout as LoadImporter.WriteXMLlist. A Nothing list is replaced in the caller by an
        ''' empty one, and each connection gets its zero-based position as its ID.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef w As Xml.XmlWriter, ByRef ID As String, ByRef LL As List(Of LoadConnection), Optional ByVal GENNAME As String = "ExternalLoadConnectionList")
            Dim cnt As Integer
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)
            cnt = -1
            If LL Is Nothing Then LL = New List(Of LoadConnection)
            For Each b In LL
                cnt = cnt + 1
                b.WriteToXML(w, cnt)
            Next
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Always starts a new list. Connections are built with New LoadConnection(False), so
        ''' reading consumes no counter value, and TAG comes from the XML.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef wn As Xml.XmlNodeList, ByRef L As List(Of LoadConnection))
            Dim bnds As Xml.XmlNodeList
            L = New List(Of LoadConnection)
            For Each n As Xml.XmlNode In wn
                Select Case n.LocalName
                    Case "ExternalLoadConnection"
                        Dim b As New LoadConnection(False)
                        bnds = n.ChildNodes
                        b.ReadFromXML(bnds)
                        L.Add(b)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Point and Load are written only when they are not Nothing. When they are missing,
        ''' ReadFromXML leaves the default objects created by the field initializers.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional ByVal GENNAME As String = "ExternalLoadConnection")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("TAG", TAG)
            w.WriteElementString("JointName", JointName)
            If Point IsNot Nothing Then Point.WriteXML(w, "PT")
            ' The CInt and CDbl values become text through implicit conversion, which uses the
            ' current culture. The CType parsing in ReadFromXML uses that same culture.
            w.WriteElementString("DeepFNDTYPE", CInt(DeepFNDTYPE))
            w.WriteElementString("DSindex", CInt(DSindex))
            w.WriteElementString("ItemIndex", CInt(ItemIndex))
            w.WriteElementString("DX", CDbl(DX))
            w.WriteElementString("DY", CDbl(DY))
            If Load IsNot Nothing Then Load.WriteToXML(w, "LoadForces")


            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' PT and LoadForces pass the node itself, not its children, to the readers of the Point
        ''' and Load objects that the field initializers already created. Every other field is a
        ''' plain text conversion.
        ''' </summary>
        Public Sub ReadFromXML(ByRef wn As Xml.XmlNodeList)

            For Each n As Xml.XmlNode In wn
                Select Case n.LocalName
                    Case "TAG"
                        TAG = n.InnerText
                    Case "JointName"
                        JointName = n.InnerText
                    Case "PT"
                        Point.ReadFromXML(n)
                    Case "DeepFNDTYPE"
                        DeepFNDTYPE = CType(n.InnerText, Integer)
                    Case "DSindex"
                        DSindex = CType(n.InnerText, Integer)
                    Case "ItemIndex"
                        ItemIndex = CType(n.InnerText, Integer)
                    Case "DX"
                        DX = CType(n.InnerText, Double)
                    Case "DY"
                        DY = CType(n.InnerText, Double)
                    Case "LoadForces"
                        Load.ReadFromXML(n)

                End Select
            Next
        End Sub
        ''' <summary>
        ''' Linear search that returns the first index whose JointName equals the given name. With
        ''' duplicate names, later entries are never found. It returns -1 for a Nothing list, an
        ''' empty list, or no match.
        ''' </summary>
        Public Shared Function ReturnIndexFromJointName(ByRef L As List(Of LoadConnection), ByRef jointname As String) As Integer

            If L Is Nothing Then Return -1
            If L.Count = 0 Then Return -1
            For i = 0 To L.Count - 1
                If L(i).JointName = jointname Then
                    Return i
                End If
            Next
            Return -1
        End Function

    End Class
    ''' <summary>
    ''' Readers for each source type. Every reader merges into LoadImporter.Items by the same rule:
    ''' a joint already present is updated through CopyTo(False), keeping its tag, and any other
    ''' joint gets a new tag and is appended. The class also transfers the merged items into project
    ''' design sections.
    ''' </summary>
    Public Class LoadImportService
        ''' <summary>
        ''' These start from GetStrVal values. ReadEXElocation may replace the SAP and ETABS paths.
        ''' Each Get...BaseReactionsNew method returns Nothing when its path does not name an
        ''' existing file.
        ''' </summary>
        Public Shared SapExecutablePath As String = GetStrVal(1)
        Public Shared EtabsExecutablePath As String = GetStrVal(2630)
        Public Shared RobotExecutablePath As String = GetStrVal(57865)

        ''' <summary>
        ''' Writes only SapExecutablePath, as one record, to data\EXELocation.txt under
        ''' UnitConversions.MaterialName. It returns True or False boxed as Object, with False for
        ''' any exception. The ETABS path is not written here.
        ''' </summary>
        Public Shared Function WriteExeLocation() As Object
            Try
                Dim eFile As String = UnitConversions.MaterialName & "data\EXELocation.txt"
                ' ReadEXElocation uses the same fixed file number. Closing it first frees the
                ' number if it was left open, and the error from closing an unopened number is
                ' swallowed.
                Dim fnum As Integer = 322
                Try
                    FileClose(fnum)
                Catch ex As Exception

                End Try

                ' OpenMode.Output truncates any existing file, so the file only ever holds the
                ' latest path.
                FileOpen(fnum, eFile, OpenMode.Output)
                WriteLine(fnum, SapExecutablePath)
                FileClose(fnum)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Loads the SAP path from the first line of data\EXELocation.txt and the ETABS path from
        ''' the first line of data\DOCLocation.txt. A missing file leaves the current value
        ''' unchanged. A path read from a file that does not exist on disk becomes "". The Robot
        ''' path is not touched.
        ''' </summary>
        Public Shared Sub ReadEXElocation()
            Dim eFile As String = UnitConversions.MaterialName & "data\EXELocation.txt"
            If My.Computer.FileSystem.FileExists(eFile) Then
                Dim fnum As Integer = 322
                Try
                    FileClose(fnum)
                Catch ex As Exception

                End Try

                FileOpen(fnum, eFile, OpenMode.Input)
                ' LineInput reads only the first line, and anything after it is ignored.
                SapExecutablePath = LineInput(fnum)
                FileClose(fnum)
                If Not My.Computer.FileSystem.FileExists(SapExecutablePath) Then
                    SapExecutablePath = ""
                End If
            End If

            ' eFile is reused for the second settings file, with the same close-then-open pattern
            ' on file number 322.
            eFile = UnitConversions.MaterialName & "data\DOCLocation.txt"
            If My.Computer.FileSystem.FileExists(eFile) Then
                Dim fnum As Integer = 322
                Try
                    FileClose(fnum)
                Catch ex As Exception

                End Try

                FileOpen(fnum, eFile, OpenMode.Input)
                EtabsExecutablePath = LineInput(fnum)
                FileClose(fnum)
                If Not My.Computer.FileSystem.FileExists(EtabsExecutablePath) Then
                    EtabsExecutablePath = ""
                End If
            End If
        End Sub
        ''' <summary>
        ''' Returns False without touching XLL when the source file does not exist. Otherwise the
        ''' matching reader merges results into XLL.Items. With SHOWDIALOG, a cancelled dialog
        ''' returns False before anything is transferred. Loads go into design sections only when
        ''' PASSD is True or the user answers Yes. It returns True even when the reader found
        ''' nothing.
        ''' </summary>
        Public Shared Function ImportLoads(ByRef f As CountryLookup.ProjectModel, ByRef XLL As LoadImporter, ByVal ConvertToFORCE_ENVELOPE As Boolean, ByVal SHOWDIALOG As Boolean, ByVal PASSD As Boolean) As Boolean
            If Not My.Computer.FileSystem.FileExists(XLL.FilePath) Then Return False
            ImportLoads = True
            ' Each reader leaves XLL.Items alone when it gets Nothing or an empty list back, so an
            ' unreadable source leaves earlier items in place.
            Select Case XLL.TYPE
                Case LoadImporter.TabFileType
                    ImportFrom_TABFILE(XLL.FilePath, XLL)
                Case LoadImporter.Sap2000Type
                    ImportFromSAP2000(f, XLL.FilePath, XLL)
                Case LoadImporter.Sap2000TabFileType
                    ImportFromSAP2000_TABFILE(XLL.FilePath, XLL)
                Case LoadImporter.EtabsType
                    ImportFromETABS(f, XLL.FilePath, XLL)

                Case LoadImporter.EtabsTabFileType

                    ImportFromETABS_TABFILE(XLL.FilePath, XLL)
                Case LoadImporter.RobotType
                    ImportFromRobot(f, XLL.FilePath, XLL)
            End Select
            ' The dialog receives the same importer instance, so any change made there is seen by
            ' the transfer below.
            If SHOWDIALOG Then
                Dim ff As New HelixPile.FRM_ExternalLoadImporter(XLL)
                If Not ff.GetVals Then Return False
                ImportLoads = True
                ' PASSD is ByVal, so setting it here affects only this call.
                If Not PASSD Then
                    If MsgBox("TRANSFER LOADS TO SELECTED FOOTINGS or PILE CAPS?", MsgBoxStyle.YesNo, UnitConversions.AppTitle & "\TEMP\bu_exe_script.ini") = MsgBoxResult.Yes Then
                        PASSD = True
                    End If
                End If

            End If
            If PASSD Then ImportLoadsToDesignSections(f, XLL, ConvertToFORCE_ENVELOPE)
            Return ImportLoads
        End Function
        ''' <summary>
        ''' For each item still holding DSindex -1, this picks or creates a design section, names
        ''' it, sets it up for piles or footings, and stores the index. Items that already have a
        ''' section skip that setup. Every item then has its load pushed into its section. In
        ''' bounding-box mode, the first item assigns its section to all items, so the later ones
        ''' only push loads.
        ''' </summary>
        Public Shared Sub ImportLoadsToDesignSections(ByRef f As CountryLookup.ProjectModel, ByRef XLL As LoadImporter, ByVal ConvertToFORCE_ENVELOPE As Boolean)
            Dim CNT As Integer = -1
            Dim df As SlabReinforcement.SlabPoint = Nothing
            Dim mf As SlabReinforcement.SlabPoint = Nothing
            Dim DXYZ As New SlabReinforcement.SlabPoint
            Dim DX, DY As Double
            ' The extents are widened by 2.1 on each side. Example: points spanning X 0 to 10 and
            ' Y 0 to 4 give centre (5,2), corners (-2.1,-2.1) and (12.1,6.1), so DX is 14.2 and DY
            ' is 8.2.
            If XLL.UseBoundingBox Then
                df = XLL.ReturnMinXY()

                mf = XLL.ReturnMaxXY()
                If df IsNot Nothing Then
                    Dim scale As Double = 2.1
                    DXYZ.X = 0.5 * (mf.X + df.X)
                    DXYZ.Y = 0.5 * (mf.Y + df.Y)

                    ' df and mf are new points returned by ReturnMinXY and ReturnMaxXY, so
                    ' shifting them does not move any item's Point.
                    df.X = df.X + (-scale)
                    df.Y = df.Y + (-scale)
                    mf.X = mf.X + scale
                    mf.Y = mf.Y + scale

                    ' DX and DY stay 0 outside bounding-box mode. The footing-size override
                    ' further down then does not apply, because it needs both values to be
                    ' positive.
                    DX = mf.X - df.X
                    DY = mf.Y - df.Y
                End If
            End If
            For Each i In XLL.Items
                CNT = CNT + 1
                Dim dso As Integer = -1
                ' Only for the first item, in bounding-box mode, when the first section's
                ' DeepFNDanalysisMode is 0: DSindex is forced to -1, so a section is assigned
                ' again even if one was stored earlier.
                If CNT = 0 Then
                    If XLL.UseBoundingBox Then
                        If f.DesignSections(0).DeepFNDanalysisMode = 0 Then
                            i.DSindex = -1
                        End If
                    End If
                End If
                If i.DSindex = -1 Then
                    ' GetUpperBound(0) = 0 means the array holds exactly one section. It is reused
                    ' only for the first item and only when SelectedLoadCase is 0. In every other
                    ' case a section is added.
                    If f.DesignSections.GetUpperBound(0) = 0 And UnitConversions.SelectedLoadCase = 0 And CNT = 0 Then
                        If i.DeepFNDTYPE = 0 Then
                            ' Only pile-type items (DeepFNDTYPE 0) rename the section, to a
                            ' GetStrVal prefix followed by the joint name.
                            f.DesignSections(0).Name = GetStrVal(63464) & i.JointName
                        End If
                    Else
                        Dim iA As Integer = f.DesignSections.GetUpperBound(0)
                        ' After this call the code treats the last element of DesignSections as
                        ' the section for this item. It reads that index back from GetUpperBound
                        ' instead of using iA.
                        SummaryTableBuilder.ADD_DesignSection(f.DesignSections, iA, True)
                        If i.DeepFNDTYPE = 0 Then
                            f.DesignSections(f.DesignSections.GetUpperBound(0)).Name = GetStrVal(63464) & i.JointName
                        End If
                    End If
                    ' In the reuse case this is 0. Otherwise it is the index of the section just
                    ' added.
                    dso = f.DesignSections.GetUpperBound(0)
                    i.DSindex = dso
                    Dim DDS As SummaryTableBuilder.DesignSection = f.DesignSections(dso)
                    For Each dss In DDS.Stages
                        ' Every stage of the chosen section gets -1 in both moment-direction
                        ' settings before any loads are placed.
                        dss.GeneralInfo.LateralAssume.MomentDirectionXX = -1
                        dss.GeneralInfo.LateralAssume.MomentDirectionYY = -1
                    Next
                    ' All items share dso, so on later iterations their DSindex is no longer -1
                    ' and they skip this setup. Their DX and DY become the negated centre. With
                    ' centre (5,2), each item gets DX -5 and DY -2, which later shifts new load
                    ' groups relative to the footing centre.
                    If XLL.UseBoundingBox Then
                        For Each ii In XLL.Items
                            ii.DSindex = dso
                        Next
                        If df IsNot Nothing Then

                            For Each ii In XLL.Items
                                ii.DX = -DXYZ.X
                                ii.DY = -DXYZ.Y
                            Next
                        End If
                    End If
                    Select Case i.DeepFNDTYPE

                        Case 0
                            ' Pile path: the load list of the first pile is cleared before loads
                            ' are transferred. The transfer then adds to the pile chosen by
                            ' ItemIndex.
                            DDS.DeepFNDanalysisMode = 0
                            DDS.Anchors3(0).MyLoads.MyLoads.Clear()
                        Case 1
                            DDS.DeepFNDanalysisMode = 1

                            ' With ConvertToFORCE_ENVELOPE and no bounding box, the wizard opens
                            ' even when footings already exist. In the other branch it opens only
                            ' when the section has none. In bounding-box mode the wizard also
                            ' receives the extents and centre.
                            If ConvertToFORCE_ENVELOPE Then
                                If Not XLL.UseBoundingBox Then
                                    Dim wiz As New HelixPile.FRM_PileCapWiz(DDS, True, Nothing)
                                Else
                                    If DDS.Footings.Count = 0 Then
                                        ' If the wizard reports success, every ItemIndex is set to
                                        ' 0 so all loads go to the first footing. UseBoundingBox
                                        ' is switched off on the importer, and that change
                                        ' persists on XLL.
                                        If New HelixPile.FRM_PileCapWiz(DDS, True, Nothing, DX, DY, DXYZ.X, DXYZ.Y).GetVals Then
                                            If df IsNot Nothing Then
                                                For Each ii In XLL.Items
                                                    ii.ItemIndex = 0
                                                Next
                                            End If
                                            XLL.UseBoundingBox = False

                                        End If
                                    End If
                                End If

                            Else
                                If Not XLL.UseBoundingBox Then
                                    If DDS.Footings.Count = 0 Then
                                        Dim wiz As New HelixPile.FRM_PileCapWiz(DDS, True, Nothing)
                                    End If
                                Else
                                    If DDS.Footings.Count = 0 Then
                                        If New HelixPile.FRM_PileCapWiz(DDS, True, Nothing, DX, DY, DXYZ.X, DXYZ.Y).GetVals Then
                                            If df IsNot Nothing Then
                                                For Each ii In XLL.Items
                                                    ii.ItemIndex = 0
                                                Next
                                            End If
                                            XLL.UseBoundingBox = False

                                        End If
                                    End If
                                End If

                            End If

                            ' MNM is True when the section still has no footing after the wizard,
                            ' whether Footings is Nothing or empty. A default footing is then
                            ' built here.
                            Dim MNM As Boolean = False
                            If DDS.Footings Is Nothing Then
                                MNM = True
                            ElseIf DDS.Footings.Count = 0 Then
                                MNM = True
                            End If
                            If MNM Then
                                Dim F0 = New FootingModule.Footing(True)
                                F0.Name = GetStrVal(2668)
                                ' mxs is the highest stage index the loads need. GetNumberOfStages
                                ' is used as the current highest index. Example: 4 VAL entries
                                ' give mxs 3, and with nsdx 1, stages 2 and 3 are added.
                                Dim mxs As Integer = i.Load.VAL.Count - 1
                                Dim nsdx As Integer = DDS.GetNumberOfStages
                                If mxs > nsdx Then
                                    For j As Integer = nsdx + 1 To mxs
                                        DDS.AddStage(DDS.Stages, j)
                                    Next
                                End If
                                ' After the stages are extended, mxs is the larger of the two
                                ' values and is passed to SetDefault for the new footing.
                                mxs = Math.Max(mxs, nsdx)
                                Dim point As New SlabReinforcement.SlabPoint
                                ' The footing is placed at this item's own coordinates, passing
                                ' point.X and point.Z to SetDefault.
                                point = i.Point.Clone()
                                If XLL.UseBoundingBox Then
                                    If df Is Nothing Then
                                        point = DXYZ.Clone
                                    End If

                                End If
                                F0.SetDefault(point.X, point.Z, 0, 0, DDS.Walls(0), DDS.ProjectInfo.UnitSystem, mxs)
                                ' The bounding-box extents override the default base widths only
                                ' when both are positive. Outside bounding-box mode the SetDefault
                                ' sizes stay.
                                If DX > 0 And DY > 0 Then
                                    F0.BaseWidthX = DX
                                    F0.BaseWidthY = DY

                                End If

                                F0.LoadType = 1

                                ' The footing list is replaced by a new list that holds only F0.
                                DDS.Footings = New List(Of FootingModule.Footing)
                                DDS.Footings.Add(F0)
                                ' Once the bounding-box footing exists, every item is pointed at
                                ' footing 0 and the flag is cleared, so a later transfer does not
                                ' repeat this setup.
                                If XLL.UseBoundingBox Then
                                    If df IsNot Nothing Then
                                        For Each ii In XLL.Items
                                            ii.ItemIndex = 0
                                        Next
                                    End If

                                    XLL.UseBoundingBox = False

                                End If
                            Else
                                ' When footings already exist, only missing stages are added,
                                ' using the same highest-index arithmetic as above.
                                Dim mxs As Integer = i.Load.VAL.Count - 1
                                Dim nsdx As Integer = DDS.GetNumberOfStages
                                If mxs > nsdx Then
                                    For j As Integer = nsdx + 1 To mxs
                                        DDS.AddStage(DDS.Stages, j)
                                    Next
                                End If
                            End If
                        ' Other DeepFNDTYPE values get no section setup. The transfer call below
                        ' matches no case and only recalculates loads.
                        Case Else

                    End Select

                Else
                    dso = i.DSindex
                End If
                ' Skips only negative indices. dso is always set on the new-section path, and on
                ' the other path it holds the stored DSindex.
                If dso >= 0 Then
                    i.DSindex = dso
                    ImportExternalLoadConnectionToDesignSections(f.DesignSections(dso), i)
                End If
            Next
        End Sub
        ''' <summary>
        ''' Routes one connection's load into a pile (type 0) or a footing (type 1) of the given
        ''' section. Earlier copies are found by TAG, and if any are found they are overwritten
        ''' instead of new ones being added. It always finishes by recalculating the loads of every
        ''' stage in the section.
        ''' </summary>
        Public Shared Sub ImportExternalLoadConnectionToDesignSections(ByRef ds As SummaryTableBuilder.DesignSection, ByRef elc As LoadConnection)
            Select Case elc.DeepFNDTYPE
                Case 0

                    ' ItemIndex selects the pile. The index must exist in Anchors3.
                    Dim ss As MOD_PileClass.Pile = ds.Anchors3(elc.ItemIndex)
                    ' gtl lists the positions, within that pile's loads, of every load whose
                    ' ExternalLoadConnectionTag equals this connection's TAG.
                    Dim gtl As List(Of Integer) = Loads.BasicLoad.ReturnListMatchingExternalConnectionTagIndex(elc.TAG, ss.MyLoads.MyLoads)
                    ' An unnamed load takes the joint name. This changes elc.Load itself, so the
                    ' name persists on the connection.
                    If elc.Load.Name = "" Then elc.Load.Name = elc.JointName
                    Dim NDA As Integer = ds.GetNumberOfStages
                    Dim MXL = elc.Load.VAL.Count - 1
                    ' Example: 5 VAL entries give MXL 4. If NDA is 2, stages 3 and 4 are added, so
                    ' every staged value has a stage.
                    If NDA < MXL Then
                        For j As Integer = NDA + 1 To MXL
                            ds.AddStage(ds.Stages, j)
                        Next
                    End If
                    ' First transfer: the tag is stamped on elc.Load before cloning, so the added
                    ' copy carries it and the next import finds it. Later transfers overwrite each
                    ' matching copy in place, so no duplicates build up.
                    If gtl.Count = 0 Then
                        elc.Load.ExternalLoadConnectionTag = elc.TAG
                        ss.MyLoads.MyLoads.Add(elc.Load.Clone)
                    Else
                        For Each i In gtl
                            elc.Load.ExternalLoadConnectionTag = elc.TAG
                            elc.Load.CopyTo(ss.MyLoads.MyLoads(i))
                        Next
                    End If
                    NDA = ds.GetNumberOfStages
                    ' Stage j takes the output case name of VAL(j), plus a space and the step type
                    ' when one exists. For example, output case "COMB1" with step type "Max" gives
                    ' "COMB1 Max". Stages beyond VAL, or entries with an empty output case, keep
                    ' their names.
                    For j As Integer = 0 To NDA
                        If j <= elc.Load.VAL.Count - 1 Then

                            If elc.Load.VAL(j).OutputCase <> "" Then
                                ds.Stages(j).Name = elc.Load.VAL(j).OutputCase
                                If elc.Load.VAL(j).StepType <> "" Then
                                    ds.Stages(j).Name = elc.Load.VAL(j).OutputCase & " " & elc.Load.VAL(j).StepType
                                End If
                            End If
                        End If

                    Next
                ' Footing path: the wizard is opened if the section has no footing. The analysis
                ' mode is raised to at least 1, and a higher existing mode is kept.
                Case 1
                    If ds.Footings.Count = 0 Then
                        Dim wiz As New HelixPile.FRM_PileCapWiz(ds, True, Nothing)
                    End If

                    ds.DeepFNDanalysisMode = Math.Max(ds.DeepFNDanalysisMode, 1)

                    Dim F0 As FootingModule.Footing
                    ' ItemIndex selects the footing, and its LoadType is set to 1.
                    F0 = ds.Footings(elc.ItemIndex)
                    F0.LoadType = 1
                    Dim MADE_NEW As Boolean = False

                    ' Every load group of the footing is searched for loads tagged with this
                    ' connection's TAG, and each match is overwritten. MADE_NEW becomes True as
                    ' soon as any existing copy is updated.
                    For j As Integer = 0 To F0.MyLoads.Count - 1
                        Dim gtl As List(Of Integer) = Loads.BasicLoad.ReturnListMatchingExternalConnectionTagIndex(elc.TAG, F0.MyLoads(j).MyLoads)
                        If elc.Load.Name = "" Then elc.Load.Name = elc.JointName
                        If gtl.Count <> 0 Then
                            For Each i In gtl
                                MADE_NEW = True
                                elc.Load.CopyTo(F0.MyLoads(j).MyLoads(i))
                            Next
                        End If
                    Next
                    ' No tagged copy was found, so stages are extended and a new load group
                    ' holding one clone of the load is added.
                    If Not MADE_NEW Then
                        Dim NDA As Integer = ds.GetNumberOfStages
                        Dim MXL1 = elc.Load.VAL.Count - 1
                        If NDA < MXL1 Then
                            For j = NDA + 1 To MXL1

                                ds.AddStage(ds.Stages, j)
                            Next

                        End If
                        Dim gs As New Loads.LoadGroup
                        gs.Name = GetStrVal(1816) & elc.JointName
                        gs.MyLoads = New List(Of Loads.BasicLoad)

                        gs.MyLoads.Add(elc.Load.Clone())
                        ' The list holds only one load, so the group position is that load's
                        ' offset plus the connection's offset. Example: OffsetX 0 with DX -5 gives
                        ' X -5.
                        For Each i In gs.MyLoads
                            gs.X = i.OffsetX + elc.DX
                            gs.Y = i.OffsetY + elc.DY
                        Next
                        F0.MyLoads.Add(gs)
                    End If
            End Select
            ' Runs for every DeepFNDTYPE, including values that matched neither case.
            ds.CalculateLoadsAllStages()
        End Sub
        ''' <summary>
        ''' Turns each joint result into a LoadConnection with one StagePointLoad per kept reaction,
        ''' in case order, then merges it into XLL.Items by joint name. Returns without change when
        ''' the reader returns Nothing.
        ''' </summary>
        Public Shared Sub ImportFromSAP2000(ByRef m As CountryLookup.ProjectModel, ByRef ExternalFILE As String, ByRef XLL As LoadImporter)
            Dim RES = SAPGetBaseReactionsNew(ExternalFILE)
            If RES IsNot Nothing Then
                For Each J In RES
                    Dim D1 As New LoadConnection(False)

                    D1.JointName = J.Name
                    D1.Point.X = J.X
                    D1.Point.Y = J.Y
                    D1.Point.Z = J.Z
                    D1.Point.Name = J.Name
                    ' IsSameAllStages False marks VAL as holding a separate value for each stage.
                    D1.Load.IsSameAllStages = False

                    For Each RR In J.RES
                        Dim ss = New Loads.StagePointLoad
                        ss.IsActive = RR.IsActive
                        ss.FX = RR.FX
                        ss.FY = RR.FY
                        ss.FZ = RR.FZ
                        ss.Mxx = RR.MX
                        ss.Myy = RR.MY
                        ss.Mzz = RR.Mzz
                        ss.OutputCase = RR.CaseName
                        ' CaseType is always "LinStatic", whatever kind of case produced the
                        ' reaction.
                        ss.CaseType = "LinStatic"
                        D1.Load.VAL.Add(ss)
                    Next
                    ' An existing joint is updated with CopyTo(False), which keeps its TAG, DX and
                    ' DY. It also resets DeepFNDTYPE, DSindex and ItemIndex to the defaults of D1
                    ' (0, -1, 0), so the next transfer assigns a section again.
                    Dim idx = LoadConnection.ReturnIndexFromJointName(XLL.Items, J.Name)
                    If idx >= 0 Then
                        D1.CopyTo(False, XLL.Items(idx))
                    Else
                        D1.GetNextTag()
                        XLL.Items.Add(D1)
                    End If

                Next
            End If

        End Sub

        ''' <summary>
        ''' Starts the SAP2000 application through the SAP2000v1 helper, opens the file and runs the
        ''' analysis. It then reads every point's coordinates and, one load case at a time, the
        ''' first joint-reaction row of each point. Forces and moments are scaled to project units.
        ''' Joints without any non-zero reaction are dropped. It returns Nothing if the executable
        ''' path is missing or the helper or application object cannot be created.
        ''' </summary>
        Public Shared Function SAPGetBaseReactionsNew(ByRef ExternalFILE As String) As List(Of JointReactionSet)
            Dim NL As New List(Of JointReactionSet)
            ' Both flags are False, so the CreateObjectProgID branch is the one taken.
            Dim USE_GetObject As Boolean = False
            Dim USE_CreateObject As Boolean = False
            Dim INExELocation As String = SapExecutablePath
            If Not My.Computer.FileSystem.FileExists(INExELocation) Then
                Return Nothing
            End If

            Dim filename As String = ExternalFILE

            'Here dimension the sap2000 application object
            Dim SapObject As SAP2000v1.cOAPI
            SapObject = Nothing

            Dim myHelper As SAP2000v1.cHelper
            Try
                myHelper = New SAP2000v1.Helper
            Catch ex As Exception
                Return Nothing
            End Try

            If USE_GetObject Then
                Try
                    ' get the active sapobject
                    SapObject = myHelper.GetObject(GetStrVal(803))
                Catch ex As Exception
                    Return Nothing
                End Try
            ElseIf USE_CreateObject Then
                'use CreateObject() to start sap2000 from the executable
                Try

                    SapObject = myHelper.CreateObject(INExELocation)

                Catch ex As Exception
                    Return Nothing
                End Try


            Else
                Try
                    'create an instance of the sap2000 object from the latest version of sap2000 installed on the computer
                    SapObject = myHelper.CreateObjectProgID(GetStrVal(803))

                Catch ex As Exception
                    Return Nothing
                End Try
            End If
            Dim NumberNames As Integer = 0
            Dim myLoadCaseNames As String() = Nothing
            ' start SAP2000 application
            SapObject.ApplicationStart(SAP2000v1.eUnits.kip_in_F, True, "")

            ' get a reference of cSapModel to access all API functions
            Dim SapModel As SAP2000v1.cSapModel
            SapModel = SapObject.SapModel

            'initialize model
            SapModel.InitializeNewModel(SAP2000v1.eUnits.kip_in_F)

            ' open the model
            SapModel.File.OpenFile(filename)

            'run model (this will also run the analysis)
            SapModel.Analyze.RunAnalysis()

            ' get load case names
            SapModel.LoadCases.GetNameList(NumberNames, myLoadCaseNames)

            ' The conversion factors are derived from the present units.
            Dim CurUnits As SAP2000v1.eUnits = SapModel.GetPresentUnits()
            Dim DatabaseUnits As SAP2000v1.eUnits = SapModel.GetDatabaseUnits()

            Dim F_C As Double = 1.0#
            Dim F_Cb As Double = 1.0#
            Dim F_CR As Double = 1.0#
            ' F_C is the length factor, F_Cb the force factor, and F_CR = F_C × F_Cb the moment
            ' factor.
            SetConversions(F_C, F_Cb, F_CR, CurUnits, CountryLookup.Project3D.GeneralInfo)

            Dim NumberPoints As Integer = 0
            Dim myPointNames As String() = Nothing
            ' get joint names
            SapModel.PointObj.GetNameList(NumberPoints, myPointNames)

            SapModel.Results.Setup.DeselectAllCasesAndCombosForOutput()

            ' Every point object gets an entry, supported or not. Those that collect no reactions
            ' are removed at the end.
            For Each str0 As String In myPointNames
                Dim dDi = New JointReactionSet

                SapModel.PointObj.GetCoordCartesian(str0, dDi.X, dDi.Y, dDi.Z)

                dDi.Name = str0
                dDi.X *= F_C
                dDi.Y *= F_C
                dDi.Z *= F_C

                NL.Add(dDi)

            Next
            For Each str0 As String In myLoadCaseNames
                ' Exactly one case is selected for output at a time, so each JointReact call
                ' returns results for that case only.
                SapModel.Results.Setup.DeselectAllCasesAndCombosForOutput()
                SapModel.Results.Setup.SetCaseSelectedForOutput(str0, True)
                For Each rNode In NL
                    Dim NumberResults As Long
                    Dim objNames As String()
                    Dim elmNames As String()
                    Dim caseNames As String()
                    Dim stepTypes As String()
                    Dim stepNums As Double()
                    Dim f1 As Double()
                    Dim f2 As Double()
                    Dim f3 As Double()
                    Dim m1 As Double()
                    Dim m2 As Double()
                    Dim m3 As Double()
                    ' When the point has no reaction results, the arrays stay Nothing and the
                    ' point is skipped for this case. The return code is not checked.
                    Dim ret As Long = SapModel.Results.JointReact(rNode.Name, SAP2000v1.eItemTypeElm.ObjectElm, NumberResults, objNames, elmNames, caseNames, stepTypes, stepNums, f1, f2, f3, m1, m2, m3)

                    If Not f1 Is Nothing Then
                        Dim reaction As New ReactionRecord
                        reaction.CaseName = str0

                        reaction.IsActive = True
                        ' Only result row 0 is used, so a case that returns several steps for a
                        ' point contributes just its first row.
                        reaction.FX = f1(0) * F_Cb
                        reaction.FY = f2(0) * F_Cb
                        reaction.FZ = f3(0) * F_Cb
                        reaction.MX = m1(0) * F_CR
                        reaction.MY = m2(0) * F_CR
                        reaction.Mzz = m3(0) * F_CR
                        reaction.StepNumber = CStr(stepNums(0))
                        reaction.StepType = stepTypes(0)

                        ' Reactions whose components are all exactly zero are not stored.
                        If Not reaction.IsZERO Then rNode.RES.Add(reaction)
                    End If
                Next

            Next

            ' close Sap2000
            SapObject.ApplicationExit(False)

            ' clean up variables
            SapModel = Nothing
            SapObject = Nothing
            ' Removing in reverse order keeps the indices of entries not yet visited valid.
            For mSTG = NL.Count - 1 To 0 Step -1
                If NL(mSTG).RES.Count = 0 Then NL.RemoveAt(mSTG)
            Next


            Return NL


        End Function
        ''' <summary>
        ''' Merges parsed connections by joint name. A new joint's parsed object is tagged and added
        ''' itself, not a copy. A known joint is updated with CopyTo(False), which keeps its tag and
        ''' offsets.
        ''' </summary>
        Public Shared Sub ImportFromSAP2000_TABFILE(ByRef ExternalFILE As String, ByRef XLL As LoadImporter)
            Dim RES = ImportFromSAP2000_TABFILE_RAW(ExternalFILE)
            If RES IsNot Nothing Then
                If RES.Count = 0 Then Exit Sub

                For Each J In RES
                    Dim idx = LoadConnection.ReturnIndexFromJointName(XLL.Items, J.JointName)
                    If idx < 0 Then
                        J.GetNextTag()
                        XLL.Items.Add(J)
                    Else

                        J.CopyTo(False, XLL.Items(idx))

                    End If
                Next
            End If

        End Sub
        Public Shared Function ImportFromSAP2000_TABFILE_RAW(ByRef ExternalFILE As String) As List(Of LoadConnection)
            Dim fnum As Integer = 352
            FileOpen(fnum, ExternalFILE, OpenMode.Input)
            Dim DX = LineInput(fnum)


            Dim ss_ = LineInput(fnum)
            'Joint	Type	F1	F2	F3	M1	M2	M3	LoadedPt	Output Case	Case Type	Step Type	Step Number

            Dim SS() As String = ss_.Split(ChrW(9))

            Dim xidx As Integer = Array.IndexOf(SS, GetStrVal(404))
            Dim yidx As Integer = Array.IndexOf(SS, GetStrVal(405))
            Dim zidx As Integer = Array.IndexOf(SS, GetStrVal(406))
            Dim f1idx As Integer = Array.IndexOf(SS, GetStrVal(401))
            Dim f2idx As Integer = Array.IndexOf(SS, GetStrVal(402))
            Dim f3idx As Integer = Array.IndexOf(SS, GetStrVal(403))
            Dim OUTPUTCASEidx As Integer = Array.IndexOf(SS, GetStrVal(410))
            Dim CaseTypeidx As Integer = Array.IndexOf(SS, GetStrVal(411))
            Dim StepTypeidx = Array.IndexOf(SS, GetStrVal(412))
            Dim DY2 = LineInput(fnum)

            Dim NameOnThisLine As String = ""
            ImportFromSAP2000_TABFILE_RAW = New List(Of LoadConnection)
            Do While Not EOF(fnum)
                DY2 = LineInput(fnum)


                SS = DY2.Split(ChrW(9))
                If SS IsNot Nothing Then
                    ' A row needs at least four fields. A blank line splits into one field and is
                    ' skipped.
                    If SS.GetUpperBound(0) > 2 Then
                        ' Grouping looks only at the previous row. Rows for joints 1, 1, 2 give
                        ' two connections with 2 and 1 loads, and joints 1, 2, 1 give three
                        ' connections.
                        If SS(0) <> NameOnThisLine Then
                            Dim ns As New LoadConnection
                            ns.JointName = SS(0)
                            ImportFromSAP2000_TABFILE_RAW.Add(ns)
                            NameOnThisLine = SS(0)
                        End If
                        Dim ns1 As LoadConnection = ImportFromSAP2000_TABFILE_RAW.Item(ImportFromSAP2000_TABFILE_RAW.Count - 1)
                        ns1.Load.IsSameAllStages = False
                        Dim ss1 As New Loads.StagePointLoad
                        ss1.IsActive = True
                        If xidx >= 0 Then
                            ' CType uses the current culture and throws on text that is not
                            ' numeric, which stops the read before FileClose.
                            ss1.FX = CType(SS(xidx), Double)
                        End If
                        If yidx >= 0 Then
                            ss1.FY = CType(SS(yidx), Double)
                        End If
                        If zidx >= 0 Then
                            ss1.FZ = CType(SS(zidx), Double)
                        End If
                        If f1idx >= 0 Then
                            ss1.Mxx = CType(SS(f1idx), Double)
                        End If
                        If f2idx >= 0 Then
                            ss1.Myy = CType(SS(f2idx), Double)
                        End If
                        If f3idx >= 0 Then
                            ss1.Mzz = CType(SS(f3idx), Double)
                        End If
                        If OUTPUTCASEidx >= 0 Then
                            ss1.OutputCase = SS(OUTPUTCASEidx)
                        End If
                        If CaseTypeidx >= 0 Then
                            ss1.CaseType = SS(CaseTypeidx)
                        End If
                        If StepTypeidx >= 0 Then
                            ss1.StepType = SS(StepTypeidx)
                        End If

                        ns1.Load.VAL.Add(ss1)
                    End If
                End If

            Loop

            FileClose(fnum)
        End Function

        ''' <summary>
        ''' Splits the enum name, for example "kip_in_F" into "kip", "in" and "F". The first part
        ''' sets a code and scale for DetermineUnitConvertorForce, giving F_Cb. The second part sets
        ''' them for DetermineUnitConvertor(...).L, giving F_C. F_CR is F_C × F_Cb. Example: force
        ''' scale 0.001 and length scale 1/12, with converters returning 1, give F_Cb 0.001, F_C ≈
        ''' 0.0833 and F_CR ≈ 0.0000833.
        ''' </summary>
        Public Shared Sub SetConversions(ByRef F_C As Double, ByRef F_Cb As Double, ByRef F_CR As Double, ByRef Units As SAP2000v1.eUnits, ByRef General_INFO As ProjectInfoHelper.ProjectInfo2)
            Dim tline As String = Units.ToString ' e.g. "kip_in_F"
            Dim list() As String = tline.Split("_"c)


            Dim f1 As Integer = 1
            Dim f2 As Double = 1.0

            Select Case list(0).ToUpper
                Case GetStrVal(62839)
                    f2 = 0.001
                Case GetStrVal(403)
                    f1 = 2
                    f2 = 0.001
                Case GetStrVal(897)
                    f1 = 2
                    f2 = 1.0
                Case GetStrVal(1373)
                    f1 = 1
                    f2 = 1.0
            End Select
            Dim F_Cx = UnitConversions.DetermineUnitConvertorForce(f1, General_INFO.UnitSystem)
            F_Cx = F_Cx * f2
            F_Cb = F_Cx

            ' f1 and f2 are not reset, so a length part that matches no case reuses the code and
            ' scale left by the force part.
            Select Case list(1).ToUpper
                Case GetStrVal(381)
                    f1 = 1
                    f2 = 1.0 / 12.0
                Case GetStrVal(164)
                    f1 = 2
                    f2 = 1.0
                Case GetStrVal(851)
                    f1 = 2
                    f2 = 0.01
                Case GetStrVal(850)
                    f1 = 2
                    f2 = 0.001
                Case GetStrVal(1600), GetStrVal(1601)
                    f1 = 1
                    f2 = 1.0
            End Select

            Dim PU_Aunit = UnitConversions.DetermineUnitConvertor(f1, General_INFO.UnitSystem) ' Fraction to convert PU to master unit
            F_C = PU_Aunit.L * f2

            F_CR = F_C * F_Cb


        End Sub
        ''' <summary>
        ''' Same conversion and merge as ImportFromSAP2000, except the joint data is a
        ''' JointResults.Joint, whose Label supplies the output case and whose MZ supplies Mzz.
        ''' </summary>
        Public Shared Sub ImportFromETABS(ByRef m As CountryLookup.ProjectModel, ByRef ExternalFILE As String, ByRef XLL As LoadImporter)
            Dim RES = ETABSGetBaseReactionsNew(ExternalFILE)
            If RES IsNot Nothing Then
                For Each J In RES
                    Dim D1 As New LoadConnection(False)
                    D1.JointName = J.Name
                    D1.Point.X = J.X
                    D1.Point.Y = J.Y
                    D1.Point.Z = J.Z
                    D1.Point.Name = J.Name
                    D1.Load.IsSameAllStages = False

                    For Each RR In J.RES
                        Dim ss = New Loads.StagePointLoad
                        ss.IsActive = RR.IsActive
                        ss.FX = RR.FX
                        ss.FY = RR.FY
                        ss.FZ = RR.FZ
                        ss.Mxx = RR.MX
                        ss.Myy = RR.MY
                        ss.Mzz = RR.MZ
                        ss.OutputCase = RR.Label
                        ss.CaseType = "LinStatic"
                        D1.Load.VAL.Add(ss)
                    Next
                    Dim idx = LoadConnection.ReturnIndexFromJointName(XLL.Items, J.Name)
                    If idx >= 0 Then
                        D1.CopyTo(False, XLL.Items(idx))
                    Else
                        D1.GetNextTag()
                        XLL.Items.Add(D1)
                    End If

                Next
            End If

        End Sub
        ''' <summary>
        ''' Starts the application through the ETABSv1 helper, opens the file, saves it and runs the
        ''' analysis. It selects all combinations and all load cases except one name, then reads one
        ''' database table as a flat string array. Reactions are grouped by joint label and scaled,
        ''' coordinates are added, and joints with no non-zero reaction are dropped. Diagnostic text
        ''' goes to the console.
        ''' </summary>
        Public Shared Function ETABSGetBaseReactionsNew(ByRef ExternalFILE As String) As List(Of JointResults.Joint)
            Dim NL As New List(Of JointResults.Joint)
            Dim USE_GetObject As Boolean = False
            Dim USE_CreateObject As Boolean = False
            Dim INExELocation As String = EtabsExecutablePath
            If Not My.Computer.FileSystem.FileExists(INExELocation) Then
                Return Nothing
            End If

            'Here dimension the ETABS application object
            Dim SapObject As ETABSv1.cOAPI

            SapObject = Nothing

            Dim myHelper As ETABSv1.cHelper
            Try
                myHelper = New ETABSv1.Helper
            Catch ex As Exception
                Return Nothing
            End Try

            If USE_GetObject Then
                Try
                    ' get the active object
                    SapObject = myHelper.GetObject(GetStrVal(1191))
                Catch ex As Exception
                    Return Nothing
                End Try
            ElseIf USE_CreateObject Then
                'use CreateObject() to start ETABS from the executable
                Try

                    SapObject = myHelper.CreateObject(INExELocation)

                Catch ex As Exception
                    Return Nothing
                End Try


            Else
                Try
                    'create an instance of the latest installed version
                    SapObject = myHelper.CreateObjectProgID(GetStrVal(1191))

                Catch ex As Exception
                    Return Nothing
                End Try
            End If
            SapObject.ApplicationStart()

            ' get a reference of cSapModel to access all API functions
            Dim SapModel As ETABSv1.cSapModel
            SapModel = SapObject.SapModel

            Dim filename As String = ExternalFILE

            ' open model
            SapModel.File.OpenFile(filename)

            ' save model
            SapModel.File.Save(filename)

            ' run analysis
            SapModel.Analyze.RunAnalysis()

            ' deselect all cases and combos for output
            SapModel.Results.Setup.DeselectAllCasesAndCombosForOutput()


            'select all combos for output
            Dim NumberNamesR As Integer = 0
            Dim MyLoadCaseNamesR As String() = New String() {}

            ' A return value of 0 means the call succeeded. On failure, no combinations are
            ' selected.
            If SapModel.RespCombo.GetNameList(NumberNamesR, MyLoadCaseNamesR) = 0 Then

                If NumberNamesR > 0 Then
                    For Each ij In MyLoadCaseNamesR
                        Dim ret As Long = SapModel.Results.Setup.SetComboSelectedForOutput(ij, True)
                    Next
                End If

            End If

            Dim NumberNames As Integer = 0
            Dim MyLoadCaseNames As String() = New String() {}

            If SapModel.LoadCases.GetNameList(NumberNames, MyLoadCaseNames) = 0 Then

                If NumberNames > 0 Then
                    For Each i In MyLoadCaseNames
                        ' One load case, named by GetStrVal(666), is excluded from output.
                        If i <> GetStrVal(666) Then
                            Dim ret As Long = SapModel.Results.Setup.SetCaseSelectedForOutput(i, True)
                        End If
                    Next
                End If

            End If

            Dim unit1 As ETABSv1.eUnits = SapModel.GetPresentUnits
            Dim unit2 As ETABSv1.eUnits = SapModel.GetDatabaseUnits
            Console.WriteLine(GetStrVal(1853) & unit2.ToString)


            Dim F_C As Double = 1.0#
            Dim F_Cb As Double = 1.0#
            Dim F_CR As Double = 1.0#

            ' Unlike the SAP2000 path, the factors here come from the database units, through the
            ' enum overload.
            SetConversionsETABS(F_C, F_Cb, F_CR, unit2, CountryLookup.Project3D.GeneralInfo)


            Dim tableKey As String = GetStrVal(221)
            Dim fieldKeyList As String() = New String() {}
            Dim GroupName As String = ""
            Dim TableVersion As Integer = 0
            Dim FieldsKeysIncluded As String() = New String() {}
            Dim NumberRecords As Integer = 0
            Dim TableData As String() = New String() {}
            ' TableData is row-major. Field c of record r sits at r × fields + c.
            If SapModel.DatabaseTables.GetTableForDisplayArray(tableKey, fieldKeyList, GroupName, TableVersion, FieldsKeysIncluded, NumberRecords, TableData) = 0 Then
                If NumberRecords > 0 Then
                    If FieldsKeysIncluded.Length > 0 Then

                        Dim fields = FieldsKeysIncluded.Length
                        Dim records = NumberRecords
                        Dim lst = New List(Of String())
                        lst.Add(FieldsKeysIncluded)

                        ' Example: 3 fields and 2 records give i = 0 and 3, so the rows are
                        ' TableData[0..2] and [3..5]. lst(0) holds the field keys, so data rows
                        ' start at lst(1).
                        For i = 0 To records * fields - 1 Step fields

                            ' Nothing entries become "", so later indexing and parsing never see
                            ' Nothing.
                            lst.Add(TableData.Skip(i).Take(fields).Select(Function(x) If(x IsNot Nothing, x.ToString(Globalization.CultureInfo.InvariantCulture), "")).ToArray)

                        Next

                        ' Each column is the first key containing the given text, or -1 if none
                        ' does. The connection column accepts either of two texts.
                        Dim ConnIdx As Integer = Array.FindIndex(FieldsKeysIncluded, Function(x) x.Contains(GetStrVal(1406)) Or x.Contains(GetStrVal(1816)))
                        Dim CaseIdx As Integer = Array.FindIndex(FieldsKeysIncluded, Function(x) x.Contains(GetStrVal(234)))
                        Dim StepTypeIdx As Integer = Array.FindIndex(FieldsKeysIncluded, Function(x) x.Contains(GetStrVal(235)))
                        Dim StepNumIdx As Integer = Array.FindIndex(FieldsKeysIncluded, Function(x) x.Contains(GetStrVal(60837)))
                        Dim F1idx As Integer = Array.FindIndex(FieldsKeysIncluded, Function(x) x.Contains(GetStrVal(236)))
                        Dim F2idx As Integer = Array.FindIndex(FieldsKeysIncluded, Function(x) x.Contains(GetStrVal(237)))
                        Dim F3idx As Integer = Array.FindIndex(FieldsKeysIncluded, Function(x) x.Contains(GetStrVal(238)))
                        Dim M1idx As Integer = Array.FindIndex(FieldsKeysIncluded, Function(x) x.Contains(GetStrVal(239)))
                        Dim M2idx As Integer = Array.FindIndex(FieldsKeysIncluded, Function(x) x.Contains(GetStrVal(240)))
                        Dim M3idx As Integer = Array.FindIndex(FieldsKeysIncluded, Function(x) x.Contains(GetStrVal(241)))

                        ' Prints the header and up to 42 data rows for diagnostics.
                        For i = 0 To Math.Min(42, lst.Count - 1)
                            Dim h As String = String.Join(GetStrVal(278), lst(i))
                            Console.WriteLine(String.Format(GetStrVal(1464), i, h))
                        Next
                        For i = 1 To lst.Count - 1

                            Dim JointLabel As String
                            Dim t = lst(i)
                            ' A row shorter than the largest of these column indices is skipped
                            ' and reported.
                            If t.Length <= Math.Max(ConnIdx, Math.Max(CaseIdx, Math.Max(F1idx, Math.Max(M1idx, M3idx)))) Then
                                Console.WriteLine(String.Format(GetStrVal(1465), i))
                                Continue For
                            End If
                            JointLabel = t(ConnIdx)

                            ' Rows are grouped by label wherever they appear, not only when
                            ' consecutive as in the tab-file readers. The first row for a label
                            ' creates the joint.
                            Dim gf As JointResults.Joint = NL.FirstOrDefault(Function(jt) jt.Name = JointLabel)
                            If gf Is Nothing Then
                                gf = New JointResults.Joint With {.Name = JointLabel}
                                NL.Add(gf)
                            End If
                            Dim jk As New JointResults.JointResult

                            jk.Label = If(CaseIdx >= 0, t(CaseIdx), "")
                            jk.Notes = If(StepTypeIdx >= 0, t(StepTypeIdx), "")
                            jk.Category = If(StepNumIdx >= 0, t(StepNumIdx), "")
                            If F1idx >= 0 Then
                                ' Parsing uses the invariant culture after a text replacement. A
                                ' value that does not parse leaves the component at 0.
                                Double.TryParse(t(F1idx).Replace(GetStrVal(60347), GetStrVal(62181)), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, jk.FX)
                            End If
                            If F2idx >= 0 Then
                                Double.TryParse(t(F2idx).Replace(GetStrVal(60347), GetStrVal(62181)), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, jk.FY)
                            End If
                            If F3idx >= 0 Then
                                Double.TryParse(t(F3idx).Replace(GetStrVal(60347), GetStrVal(62181)), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, jk.FZ)
                            End If
                            If M1idx >= 0 Then
                                Double.TryParse(t(M1idx).Replace(GetStrVal(60347), GetStrVal(62181)), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, jk.MX)
                            End If
                            If M2idx >= 0 Then
                                Double.TryParse(t(M2idx).Replace(GetStrVal(60347), GetStrVal(62181)), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, jk.MY)
                            End If
                            If M3idx >= 0 Then
                                Double.TryParse(t(M3idx).Replace(GetStrVal(60347), GetStrVal(62181)), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, jk.MZ)
                            End If
                            ' Forces are scaled by F_Cb and moments by F_CR. This happens after
                            ' parsing, so a failed parse still gives 0.
                            jk.FX *= F_Cb
                            jk.FY *= F_Cb
                            jk.FZ *= F_Cb
                            jk.MX *= F_CR
                            jk.MY *= F_CR
                            jk.MZ *= F_CR

                            Console.WriteLine(String.Format(GetStrVal(1388), i, JointLabel, jk.FX, jk.FY, jk.FZ, jk.MX, jk.MY, jk.MZ))
                            If Not jk.IsZERO Then
                                gf.RES.Add(jk)
                            End If
                        Next

                        Dim bfs = New HashSet(Of String)
                        ' Coordinates are looked up by a separate joint-name column. The HashSet
                        ' keeps each name once, and records is the number of data rows in lst.
                        Dim jnameidx = Array.FindIndex(FieldsKeysIncluded, Function(x) x.Contains(GetStrVal(728)) Or x.Contains(GetStrVal(1605)))
                        If jnameidx <> -1 Then
                            For i = 1 To records
                                bfs.Add(lst(i)(jnameidx))
                            Next
                        End If

                        For Each i In bfs
                            Dim ff = New SlabReinforcement.SlabPoint
                            ' Only labels whose point coordinates are found are scaled by F_C and
                            ' copied onto the matching joint in NL.
                            If SapModel.PointObj.GetCoordCartesian(i, ff.X, ff.Y, ff.Z) = 0 Then
                                ff.Name = i

                                ff.X *= F_C
                                ff.Y *= F_C
                                ff.Z *= F_C
                                Dim resf As JointResults.Joint = JointResults.Joint.ReturnFromNameMatch(NL, i)
                                If resf IsNot Nothing Then
                                    resf.X = ff.X
                                    resf.Y = ff.Y
                                    resf.Z = ff.Z
                                End If

                                Console.WriteLine(String.Format(GetStrVal(63644), resf.Name, resf.X, resf.Y, resf.Z))
                            Else
                                Console.WriteLine(String.Format(GetStrVal(1756), i))
                            End If

                        Next
                        Console.WriteLine()
                        Console.WriteLine(GetStrVal(1730))
                        For Each j In NL
                            Console.WriteLine(String.Format(GetStrVal(1828), j.Name, j.X, j.Y, j.Z))
                            For Each k In j.RES
                                Console.WriteLine(String.Format(GetStrVal(1412), k.Label, k.Notes, k.Category))
                                Console.WriteLine(String.Format(GetStrVal(1145), k.FX, k.FY, k.FZ))
                                Console.WriteLine(String.Format(GetStrVal(1388), k.MX, k.MY, k.MZ))
                            Next
                            Console.WriteLine(GetStrVal(1137))
                        Next

                    End If
                End If


            End If

            ' The application is closed before NL is pruned of joints with no stored reactions.
            SapObject.ApplicationExit(False)

            For i2 = NL.Count - 1 To 0 Step -1
                If NL(i2).RES.Count = 0 Then
                    NL.RemoveAt(i2)
                End If
            Next
            Return NL

        End Function
        ''' <summary>
        ''' Same merge rule as the other tab-file importers.
        ''' </summary>
        Public Shared Sub ImportFromETABS_TABFILE(ByRef ExternalFILE As String, ByRef XLL As LoadImporter)
            Dim RES = ImportFromETABS_TABFILE_RAW(ExternalFILE)
            If RES IsNot Nothing Then
                If RES.Count = 0 Then Exit Sub

                For Each J In RES
                    Dim idx = LoadConnection.ReturnIndexFromJointName(XLL.Items, J.JointName)
                    If idx < 0 Then
                        J.GetNextTag()
                        XLL.Items.Add(J)
                    Else

                        J.CopyTo(False, XLL.Items(idx))

                    End If
                Next
            End If

        End Sub

        Public Shared Function ImportFromETABS_TABFILE_RAW(ByRef ExternalFILE As String) As List(Of LoadConnection)
            Dim fnum As Integer = 352
            FileOpen(fnum, ExternalFILE, OpenMode.Input)
            Dim DX = LineInput(fnum)
            Dim ss_ = LineInput(fnum)
            'Joint	Type	F1	F2	F3	M1	M2	M3	LoadedPt	Output Case	Case Type	Step Type	Step Number

            Dim SS() As String = ss_.Split(ChrW(9))
            Dim unitidx_ As String = ""
            Dim PU_ As String = ""
            Dim F1idx As Integer = Array.IndexOf(SS, GetStrVal(1009))
            Dim F2idx As Integer = Array.IndexOf(SS, GetStrVal(544))
            Dim F3idx As Integer = Array.IndexOf(SS, GetStrVal(332))
            Dim M1idx As Integer = Array.IndexOf(SS, GetStrVal(1687))
            Dim M2idx As Integer = Array.IndexOf(SS, GetStrVal(538))
            Dim M3idx As Integer = Array.IndexOf(SS, GetStrVal(1239))
            Dim OUTPUTCASEidx As Integer = Array.IndexOf(SS, GetStrVal(30))
            Dim CaseTypeidx As Integer = Array.IndexOf(SS, GetStrVal(76))
            Dim StepTypeidx As Integer = Array.IndexOf(SS, GetStrVal(860))
            Dim DY2 = LineInput(fnum)
            SS = DY2.Split(ChrW(9))
            ' the units line gives the force unit under F1 and the moment unit under M1
            If F1idx >= 0 Then
                unitidx_ = SS(F1idx)
            End If
            If M1idx >= 0 Then
                PU_ = SS(M1idx)
            End If

            Dim F_C As Double = 1.0#
            Dim F_Cb As Double = 1.0#
            Dim F_CR As Double = 1.0#
            SetConversionsETABS(F_C, F_Cb, F_CR, unitidx_, PU_, CountryLookup.Project3D.GeneralInfo)

            Dim NameOnThisLine As String = ""
            ImportFromETABS_TABFILE_RAW = New List(Of LoadConnection)
            Dim CNT As Integer = -1
            Do While Not EOF(fnum)
                CNT = CNT + 1
                DY2 = LineInput(fnum)


                SS = DY2.Split(ChrW(9))
                If SS IsNot Nothing Then
                    If SS.GetUpperBound(0) > 2 Then
                        ' Consecutive rows with the same column-1 value share one connection. A
                        ' joint that appears again later starts a new connection.
                        If SS(1) <> NameOnThisLine Then
                            Dim ns As New LoadConnection
                            ns.JointName = SS(1)
                            ImportFromETABS_TABFILE_RAW.Add(ns)
                            NameOnThisLine = SS(1)
                        End If
                        Dim ns1 As LoadConnection = ImportFromETABS_TABFILE_RAW.Item(ImportFromETABS_TABFILE_RAW.Count - 1)
                        ns1.Load.IsSameAllStages = False
                        Dim ss1 As New Loads.StagePointLoad
                        ss1.IsActive = True
                        If F1idx >= 0 Then
                            ' CType uses the current culture and throws on text that is not
                            ' numeric.
                            ss1.FX = CType(SS(F1idx), Double) * F_Cb
                        End If
                        If F2idx >= 0 Then
                            ss1.FY = CType(SS(F2idx), Double) * F_Cb
                        End If
                        If F3idx >= 0 Then
                            ss1.FZ = CType(SS(F3idx), Double) * F_Cb
                        End If
                        If M1idx >= 0 Then
                            ss1.Mxx = CType(SS(M1idx), Double) * F_CR
                        End If
                        If M2idx >= 0 Then
                            ss1.Myy = CType(SS(M2idx), Double) * F_CR
                        End If
                        If M3idx >= 0 Then
                            ss1.Mzz = CType(SS(M3idx), Double) * F_CR
                        End If
                        If OUTPUTCASEidx >= 0 Then
                            ss1.OutputCase = SS(OUTPUTCASEidx)
                        End If
                        If CaseTypeidx >= 0 Then
                            ss1.CaseType = SS(CaseTypeidx)
                        End If
                        If StepTypeidx >= 0 Then
                            ss1.StepType = SS(StepTypeidx)
                        End If

                        ns1.Load.VAL.Add(ss1)
                    End If
                End If

            Loop

            FileClose(fnum)
        End Function
        ''' <summary>
        ''' Same procedure as SetConversions, for ETABSv1.eUnits, with its own set of lookup
        ''' strings. Unmatched parts keep the earlier code and scale.
        ''' </summary>
        Public Shared Sub SetConversionsETABS(ByRef F_C As Double, ByRef F_Cb As Double, ByRef F_CR As Double, ByRef Units As ETABSv1.eUnits, ByRef General_INFO As ProjectInfoHelper.ProjectInfo2)
            Dim tline As String = Units.ToString ' e.g. "kip_in_F"
            Dim list() As String = tline.Split("_"c)


            Dim f1 As Integer = 1
            Dim f2 As Double = 1.0

            Select Case list(0).ToUpper
                Case GetStrVal(62809)
                    f2 = 0.001
                Case GetStrVal(1613)
                    f1 = 2
                    f2 = 0.001
                Case GetStrVal(163)
                    f1 = 2
                    f2 = 1.0
                Case GetStrVal(1450)
                    f1 = 1
                    f2 = 1.0
            End Select
            Dim F_Cx = UnitConversions.DetermineUnitConvertorForce(f1, General_INFO.UnitSystem)
            F_Cx = F_Cx * f2
            F_Cb = F_Cx

            Select Case list(1).ToUpper
                Case GetStrVal(800)
                    f1 = 1
                    f2 = 1.0 / 12.0
                Case GetStrVal(165)
                    f1 = 2
                    f2 = 1.0
                Case GetStrVal(1452)
                    f1 = 2
                    f2 = 0.01
                Case GetStrVal(1451)
                    f1 = 2
                    f2 = 0.001
                Case GetStrVal(1087), GetStrVal(220)
                    f1 = 1
                    f2 = 1.0
            End Select

            Dim PU_Aunit = UnitConversions.DetermineUnitConvertor(f1, General_INFO.UnitSystem) ' Fraction to convert PU to master unit
            F_C = PU_Aunit.L * f2

            F_CR = F_C * F_Cb


        End Sub
        ''' <summary>
        ''' The force unit text must match one of four strings exactly after upper-casing. The
        ''' moment unit text is tested with Contains in a fixed order, and the first hit wins, so a
        ''' text containing two keys takes the earlier branch. With no hit, the force part's code
        ''' and scale are reused.
        ''' </summary>
        Public Shared Sub SetConversionsETABS(ByRef F_C As Double, ByRef F_Cb As Double, ByRef F_CR As Double, ByRef Units1 As String, ByRef Units2 As String, ByRef General_INFO As ProjectInfoHelper.ProjectInfo2)
            Dim f1 As Integer = 1
            Dim f2 As Double = 1.0

            Select Case Units1.ToUpper
                Case GetStrVal(61369)
                    f2 = 0.001
                Case GetStrVal(948)
                    f1 = 2
                    f2 = 0.001
                Case GetStrVal(774)
                    f1 = 2
                    f2 = 1.0
                Case GetStrVal(60)
                    f1 = 1
                    f2 = 1.0
            End Select
            Dim F_Cx = UnitConversions.DetermineUnitConvertorForce(f1, General_INFO.UnitSystem)
            F_Cx = F_Cx * f2
            F_Cb = F_Cx
            Dim Csplit As String = Units2.ToUpper

            If Csplit.Contains(GetStrVal(958)) Then
                f1 = 1
                f2 = 1.0 / 12.0
            ElseIf Csplit.Contains(GetStrVal(160)) Or Csplit.Contains(GetStrVal(1560)) Then
                f1 = 1
                f2 = 1.0
            ElseIf Csplit.Contains(GetStrVal(289)) Then
                f1 = 2
                f2 = 0.001
            ElseIf Csplit.Contains(GetStrVal(288)) Then
                f1 = 2
                f2 = 0.01
            ElseIf Csplit.Contains(GetStrVal(1440)) Or Csplit.Contains(GetStrVal(275)) Then
                f1 = 2
                f2 = 1.0
            End If

            Dim PU_Aunit = UnitConversions.DetermineUnitConvertor(f1, General_INFO.UnitSystem) ' Fraction to convert PU to master unit
            F_C = PU_Aunit.L * f2

            F_CR = F_C * F_Cb


        End Sub
        ''' <summary>
        ''' Merges the generic tab-file result into XLL.Items with the same tag-keeping rule as the
        ''' other importers.
        ''' </summary>
        Public Shared Sub ImportFrom_TABFILE(ByRef ExternalFILE As String, ByRef XLL As LoadImporter)
            Dim RES = ImportFromTABFILE_RAW(ExternalFILE)
            If RES IsNot Nothing Then
                If RES.Count = 0 Then Exit Sub

                For Each J In RES
                    Dim idx = LoadConnection.ReturnIndexFromJointName(XLL.Items, J.JointName)
                    If idx < 0 Then
                        J.GetNextTag()
                        XLL.Items.Add(J)
                    Else

                        J.CopyTo(False, XLL.Items(idx))
                    End If
                Next
            End If

        End Sub

        Public Shared Function ImportFromTABFILE_RAW(ByRef ExternalFILE As String) As List(Of LoadConnection)
            Dim fnum As Integer = 352
            FileOpen(fnum, ExternalFILE, OpenMode.Input)
            Dim ss_ = LineInput(fnum)

            Dim SS() As String = ss_.Split(ChrW(9))
            Dim F1idx As Integer
            Dim F2idx As Integer
            Dim F3idx As Integer
            Dim M1idx As Integer
            Dim M2idx As Integer
            Dim M3idx As Integer
            Dim X1idx As Integer = -1
            Dim y1idx As Integer = -1
            Dim z1idx As Integer = -1
            Dim unitidx_ As String = ""
            Dim PU_ As String = ""
            X1idx = Array.IndexOf(SS, GetStrVal(1275))
            y1idx = Array.IndexOf(SS, GetStrVal(1177))
            z1idx = Array.IndexOf(SS, GetStrVal(1665))


            F1idx = Array.IndexOf(SS, GetStrVal(1889))
            F2idx = Array.IndexOf(SS, GetStrVal(1190))
            F3idx = Array.IndexOf(SS, GetStrVal(1014))
            M1idx = Array.IndexOf(SS, GetStrVal(1081))
            M2idx = Array.IndexOf(SS, GetStrVal(1079))
            M3idx = Array.IndexOf(SS, GetStrVal(1163))
            Dim OUTPUTCASEidx As Integer = Array.IndexOf(SS, GetStrVal(1733))
            Dim CaseTypeidx As Integer = Array.IndexOf(SS, GetStrVal(650))
            Dim StepTypeidx As Integer = Array.IndexOf(SS, GetStrVal(1553))
            Dim DY2 = LineInput(fnum)
            SS = DY2.Split(ChrW(9))
            ' the units line gives the force unit under F1 and the moment unit under M1
            If F1idx >= 0 Then
                unitidx_ = SS(F1idx)
            End If
            If M1idx >= 0 Then
                PU_ = SS(M1idx)
            End If

            Dim F_C As Double = 1.0#
            Dim F_Cb As Double = 1.0#
            Dim F_CR As Double = 1.0#
            SetConversionsETABS(F_C, F_Cb, F_CR, unitidx_, PU_, CountryLookup.Project3D.GeneralInfo)

            Dim NameOnThisLine As String = ""
            ImportFromTABFILE_RAW = New List(Of LoadConnection)
            Dim CNT As Integer = -1
            Do While Not EOF(fnum)
                CNT = CNT + 1
                DY2 = LineInput(fnum)


                SS = DY2.Split(ChrW(9))
                If SS IsNot Nothing Then
                    If SS.GetUpperBound(0) > 2 Then
                        If SS(1) <> NameOnThisLine Then
                            Dim ns As LoadConnection = New LoadConnection
                            ns.JointName = SS(1)
                            ImportFromTABFILE_RAW.Add(ns)
                            NameOnThisLine = SS(1)
                        End If
                        Dim ns1 As LoadConnection = ImportFromTABFILE_RAW.Item(ImportFromTABFILE_RAW.Count - 1)
                        ns1.Load.IsSameAllStages = False
                        Dim ss1 As New Loads.StagePointLoad
                        ss1.IsActive = True
                        If X1idx >= 0 Then
                            ' TryParse uses the current culture and stores 0 on failure. Every row
                            ' of a group writes Point, so the last row decides the coordinates.
                            Double.TryParse(SS(X1idx), ns1.Point.X)
                        End If
                        If y1idx >= 0 Then
                            Double.TryParse(SS(y1idx), ns1.Point.Y)
                        End If
                        If z1idx >= 0 Then
                            Double.TryParse(SS(z1idx), ns1.Point.Z)
                        End If
                        If F1idx >= 0 Then
                            ss1.FX = CType(SS(F1idx), Double) * F_Cb
                        End If
                        If F2idx >= 0 Then
                            ss1.FY = CType(SS(F2idx), Double) * F_Cb
                        End If
                        If F3idx >= 0 Then
                            ss1.FZ = CType(SS(F3idx), Double) * F_Cb
                        End If
                        If M1idx >= 0 Then
                            ss1.Mxx = CType(SS(M1idx), Double) * F_CR
                        End If
                        If M2idx >= 0 Then
                            ss1.Myy = CType(SS(M2idx), Double) * F_CR
                        End If
                        If M3idx >= 0 Then
                            ss1.Mzz = CType(SS(M3idx), Double) * F_CR
                        End If
                        If OUTPUTCASEidx >= 0 Then
                            ss1.OutputCase = SS(OUTPUTCASEidx)
                        End If
                        If CaseTypeidx >= 0 Then
                            ss1.CaseType = SS(CaseTypeidx)
                        End If
                        If StepTypeidx >= 0 Then
                            ss1.StepType = SS(StepTypeidx)
                        End If

                        ns1.Load.VAL.Add(ss1)
                    End If
                End If

            Loop

            FileClose(fnum)
        End Function
        ''' <summary>
        ''' Same conversion and merge as the SAP2000 path, with FX, FY, MX and MY negated while FZ
        ''' and Mzz keep their sign. CaseType is a fixed GetStrVal text.
        ''' </summary>
        Public Shared Sub ImportFromRobot(ByRef m As CountryLookup.ProjectModel, ByRef ExternalFILE As String, ByRef XLL As LoadImporter)
            Dim RES = RobotGetBaseReactionsNew(ExternalFILE)
            If RES IsNot Nothing Then
                For Each J In RES
                    Dim D1 As New LoadConnection(False)

                    D1.JointName = J.Name
                    D1.Point.X = J.X
                    D1.Point.Y = J.Y
                    D1.Point.Z = J.Z
                    D1.Point.Name = J.Name
                    D1.Load.IsSameAllStages = False

                    For Each RR In J.RES
                        Dim ss = New Loads.StagePointLoad
                        ss.IsActive = RR.IsActive
                        ss.FX = -RR.FX
                        ss.FY = -RR.FY
                        ss.FZ = RR.FZ
                        ss.Mxx = -RR.MX
                        ss.Myy = -RR.MY
                        ss.Mzz = RR.Mzz
                        ss.OutputCase = RR.CaseName
                        ss.CaseType = GetStrVal(215)
                        D1.Load.VAL.Add(ss)
                    Next
                    Dim idx = LoadConnection.ReturnIndexFromJointName(XLL.Items, J.Name)
                    If idx >= 0 Then
                        D1.CopyTo(False, XLL.Items(idx))
                    Else
                        D1.GetNextTag()
                        XLL.Items.Add(D1)
                    End If

                Next
            End If

        End Sub

        ''' <summary>
        ''' Creates a hidden, non-interactive RobotOM.RobotApplication, opens the file, generates
        ''' the model and calculates. It collects supported nodes, reads one reaction per node for
        ''' each case in collection order, and scales the results. Any failure in that block closes
        ''' the project and returns Nothing. Failures for a single node or reaction are swallowed.
        ''' </summary>
        Public Shared Function RobotGetBaseReactionsNew(ByRef ExternalFILE As String) As List(Of JointReactionSet)
            Dim NL As New List(Of JointReactionSet)
            ' Both flags are False, so the application is created with New
            ' RobotOM.RobotApplication.
            Dim USE_GetObject As Boolean = False
            Dim USE_CreateObject As Boolean = False
            Dim INExELocation As String = RobotExecutablePath
            If Not My.Computer.FileSystem.FileExists(INExELocation) Then
                Return Nothing
            End If

            Dim filename As String = ExternalFILE
            Dim MyRobot As RobotOM.RobotApplication = Nothing

            Try
                If USE_GetObject Then

                    Try
                        MyRobot = CreateObject(GetStrVal(316), "")
                    Catch ex As Exception
                        Return Nothing
                    End Try
                ElseIf USE_CreateObject Then
                    Try
                        MyRobot = CreateObject(GetStrVal(316), "")
                    Catch ex As Exception
                        Return Nothing
                    End Try


                Else
                    Try
                        MyRobot = New RobotOM.RobotApplication
                    Catch ex As Exception
                        Return Nothing
                    End Try
                End If
                ' run Robot without user interaction and hidden
                MyRobot.Interactive = 0
                MyRobot.Visible = 0
                'Get project structure
                Dim MyRobotStructure As RobotOM.IRobotStructure
                MyRobotStructure = MyRobot.Project.Structure

                MyRobot.Project.Open(filename)

                'Update
                MyRobot.Project.CalcEngine.GenerationParams.GenerateNodes_BarsAndFiniteElems = True
                MyRobot.Project.CalcEngine.AutoGenerateModel = True
                MyRobot.Project.CalcEngine.GenerateModel()

                'Mesh
                MyRobot.Project.CalcEngine.UseStatusWindow = True
                MyRobot.Project.CalcEngine.Calculate()

                'get interface to the preferences
                Dim MyRobotPreferences As RobotOM.RobotProjectPreferences = MyRobot.Project.Preferences
                Dim ForceUnits As RobotOM.IRobotUnitData = MyRobotPreferences.Units.Get(CType(7, RobotOM.IRobotUnitType))
                Dim LentghUnits1 As RobotOM.IRobotUnitData = MyRobotPreferences.Units.Get(CType(1, RobotOM.IRobotUnitType))
                Dim LengthUnits As RobotOM.IRobotUnitData = MyRobotPreferences.Units.Get(CType(8, RobotOM.IRobotUnitType))
                Dim F_C As Double = 1.0#
                Dim F_Cb As Double = 1.0#
                Dim F_CR As Double = 1.0#
                ' For unit system 1, F_Cb and F_CR become 0.001 only when the lower-cased unit
                ' names equal "kn". For any other system both are 0.001, and above 2 they are
                ' further multiplied by the converter's PoissonRatio and Moment fields. F_C stays
                ' 1, so node coordinates are not scaled.
                Select Case CountryLookup.Project3D.GeneralInfo.UnitSystem
                    Case 1
                        If ForceUnits.Name.ToString.ToLower = "kn" Then
                            F_Cb = 0.001
                        End If
                        If LengthUnits.Name.ToString.ToLower = "kn" Then
                            F_CR = 0.001
                        End If
                    Case Else
                        F_Cb = 0.001
                        F_CR = 0.001
                        If CountryLookup.Project3D.GeneralInfo.UnitSystem > 2 Then
                            Dim PU_Aunit = UnitConversions.DetermineUnitConvertor(2, CountryLookup.Project3D.GeneralInfo.UnitSystem) ' Fraction to convert PU to master unit
                            F_Cb = F_Cb * PU_Aunit.PoissonRatio
                            F_CR = F_CR * PU_Aunit.Moment
                        End If
                End Select

                Dim Nodes = MyRobotStructure.Nodes.GetAll
                Dim TCases = MyRobotStructure.Cases.GetAll()

                Dim tCasesList As New List(Of String)
                ' The case and node collections are indexed from 1.
                For j = 1 To TCases.Count
                    Dim tCase As RobotOM.IRobotCase = TCases.Get(j)
                    tCasesList.Add(tCase.Name)
                Next

                Dim CaseOrder As Integer = 0

                NL = New List(Of JointReactionSet)
                For mPnts = 1 To Nodes.Count
                    Dim oNode As RobotOM.IRobotNode = Nodes.Get(mPnts)
                    ' Only non-calculation nodes whose calculated support has a non-zero RZ are
                    ' kept. A node whose support query throws is skipped.
                    If Not oNode.IsCalc Then
                        Try
                            Dim ss = oNode.GetCalcSupport
                            If ss IsNot Nothing Then
                                If ss.RZ <> 0 Then
                                    Dim TJP As New JointReactionSet

                                    ' The node number is stored as text and parsed back to Int32
                                    ' when its reactions are read.
                                    TJP.Name = oNode.Number.ToString


                                    TJP.X = oNode.X * F_C
                                    TJP.Y = oNode.Y * F_C
                                    TJP.Z = oNode.Z * F_C

                                    NL.Add(TJP)

                                End If
                            End If
                        Catch ex As Exception
                            mPnts = mPnts
                        End Try
                    End If
                Next

                CaseOrder = 0
                For Each scase In tCasesList
                    ' CaseOrder is the 1-based position of the case in the collection, and that
                    ' position is passed to ValueEx as the case argument.
                    CaseOrder = CaseOrder + 1
                    For Each rNode In NL
                        Try
                            Dim astr As Integer = Convert.ToInt32(rNode.Name)
                            Dim RxnData As RobotOM.RobotReactionData = CType(MyRobotStructure.Results.Nodes.Reactions, RobotOM.IRobotReactionServer).ValueEx(astr, CaseOrder, 1)
                            If RxnData IsNot Nothing Then

                                Dim reaction As New ReactionRecord
                                reaction.CaseName = scase

                                reaction.IsActive = True
                                reaction.FX = RxnData.FX * F_Cb
                                reaction.FY = RxnData.FY * F_Cb
                                reaction.FZ = RxnData.FZ * F_Cb
                                reaction.MX = RxnData.MX * F_CR
                                reaction.MY = RxnData.MY * F_CR
                                reaction.Mzz = RxnData.MZ * F_CR
                                ' StepNumber and StepType are fixed texts, because Robot reactions
                                ' are read one per case.
                                reaction.StepNumber = GetStrVal(179)
                                reaction.StepType = GetStrVal(1180)

                                ' Reactions whose components are all exactly zero are not stored,
                                ' and nodes left with none are removed before returning.
                                If Not reaction.IsZERO Then rNode.RES.Add(reaction)
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                Next
                MyRobot.Project.Close()
                MyRobot = Nothing
            Catch ex As Exception
                If MyRobot IsNot Nothing Then
                    Try
                        MyRobot.Project.Close()
                        MyRobot = Nothing
                    Catch
                    End Try
                End If
                Return Nothing
            End Try

            For mSTG = NL.Count - 1 To 0 Step -1
                If NL(mSTG).RES.Count = 0 Then NL.RemoveAt(mSTG)
            Next


            Return NL


        End Function
        ''' <summary>
        ''' Sets all three factors to 1 and does not read its other arguments.
        ''' </summary>
        Public Shared Sub SetConversionsRobot(ByRef F_C As Double, ByRef F_Cb As Double, ByRef F_CR As Double, ByRef Units As RobotOM.IRobotProjectPreferences, ByRef General_INFO As ProjectInfoHelper.ProjectInfo2)
            F_C = 1.0#
            F_Cb = 1.0#
            F_CR = 1.0#
        End Sub

    End Class
    ''' <summary>
    ''' One joint's name and coordinates, already scaled by the length factor, with one
    ''' ReactionRecord per case that gave a non-zero reaction.
    ''' </summary>
    Public Class JointReactionSet
        Public Name As String
        Public X As Double
        Public Y As Double
        Public Z As Double
        Public RES As New List(Of ReactionRecord)
    End Class
    ''' <summary>
    ''' One case's reaction at a joint, in project units. FX to FZ use the force factor and MX, MY
    ''' and Mzz use the moment factor.
    ''' </summary>
    Public Class ReactionRecord
        Public CaseName As String
        Public IsActive As Boolean = True
        Public FX As Double
        Public FY As Double
        Public FZ As Double
        Public MX As Double
        Public MY As Double
        Public Mzz As Double
        Public StepNumber As String
        Public StepType As String
        ''' <summary>
        ''' True only when the sum of absolute components is exactly 0. A value as small as 1e-12
        ''' counts as non-zero, so such a record is kept.
        ''' </summary>
        Public Function IsZERO() As Boolean
            If Math.Abs(FX) + Math.Abs(FY) + Math.Abs(FZ) + Math.Abs(MX) + Math.Abs(MY) + Math.Abs(Mzz) = 0 Then
                Return True
            Else
                Return False
            End If
        End Function
    End Class
End Module
