' Imports external joint loads (support reactions) into the project and keeps them as named
' connections. The loads come from tab-delimited exports or from driving SAP2000, ETABS or Robot
' through their APIs. ImportLoads picks a reader from the importer's TYPE. The reader builds one
' ExternalLoadConnection per joint, holding one StagePointLoad per load case. Each connection is
' merged into ExternalLoadImporter.Items by joint name, and only new connections take a tag from a
' shared counter. ImportLoadsToDesignSections then gives each connection a design section, pile or
' pile cap. ImportExternalLoadConnectionToDesignSections finds loads written earlier by their
' connection tag, so a re-import updates them instead of adding copies.
Imports System.IO
Imports System.Xml
Imports System.Windows.Forms
Imports SAP2000v1
Imports ETABSv1
Imports RobotOM
''' <summary>
''' Holds the importer, connection, generator and result classes; as module members they can be used
''' elsewhere in the project without the module prefix.
''' </summary>
Module MOD_ExternalLoadImporter

    ''' <summary>
    ''' Describes one import source and the joint connections read from it: TYPE chooses the reader
    ''' in ImportLoads, FileName is the model or table file, and Items collects the merged results
    ''' across repeated imports.
    ''' </summary>
    Public Class ExternalLoadImporter
        ''' <summary>
        ''' Holds one of the TYPE_ constants below; ImportLoads has no case for other values, so an
        ''' unknown TYPE reads nothing, though the form and design-section steps still run.
        ''' </summary>
        Public TYPE As Integer 'TYPE : TYPE_FILE, TYPE_SAP2000, TYPE_SAP2000_TABFILE, TYPE_ETABS, TYPE_ETABS_TABFILE, TYPE_ROBOT_API
        Public Const TYPE_FILE As Integer = 0
        Public Const TYPE_SAP2000 As Integer = 1
        Public Const TYPE_SAP2000_TABFILE As Integer = 2
        Public Const TYPE_ETABS As Integer = 3
        Public Const TYPE_ETABS_TABFILE As Integer = 4
        Public Const TYPE_ROBOT_API As Integer = 5
        Public NAME As String = "Load importer"
        ''' <summary>
        ''' When True, ImportLoadsToDesignSections puts every connection into one design section and
        ''' one pile cap sized from their bounding box; it sets this back to False once that cap
        ''' exists, so the change is kept on the importer.
        ''' </summary>
        Public ImportToSingleMat As Boolean = False
        Public FileName As String
        ''' <summary>
        ''' One entry per joint name: every reader looks up JointName with ReturnIndexFromJointName
        ''' and overwrites a match instead of appending a second entry.
        ''' </summary>
        Public Items As New List(Of ExternalLoadConnection)
        ''' <summary>
        ''' Fields keep their declared defaults, so a new importer has TYPE 0 (TYPE_FILE), no
        ''' FileName and an empty Items list.
        ''' </summary>
        Public Sub New()

        End Sub
        ''' <summary>
        ''' Deep-copies Items through CloneList, which keeps each TAG, so loads already placed in
        ''' design sections still match the cloned connections by tag.
        ''' </summary>
        Public Function Clone() As ExternalLoadImporter
            Return New ExternalLoadImporter With {
        .TYPE = TYPE,
        .FileName = FileName,
        .NAME = NAME,
        .Items = ExternalLoadConnection.CloneList(Items),
        .ImportToSingleMat = ImportToSingleMat
    }
        End Function
#Region "IO"
        ''' <summary>
        ''' Writes a wrapper element carrying ID, then each importer as a child element whose ID is
        ''' its zero-based position (0, 1, 2...).
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef w As XmlWriter, ByRef ID As String, ByRef L As List(Of ExternalLoadImporter), Optional ByVal GENNAME As String = "ExternalLoadImporterList")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)
            Dim cnt As Integer = -1
            ' L is ByRef, so a caller passing Nothing gets back an empty list and the XML gets an
            ' empty wrapper element.
            If L Is Nothing Then L = New List(Of ExternalLoadImporter)
            For Each ITEM In L
                cnt += 1
                ITEM.WriteToXML(w, cnt, "ExternalLoadImporter")
            Next
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Always replaces L with a fresh list; children not named ExternalLoadImporter are
        ''' ignored, and the wrapper's own ID attribute is not read back.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef wn As XmlNodeList, ByRef L As List(Of ExternalLoadImporter))
            L = New List(Of ExternalLoadImporter)
            For Each xNode As XmlNode In wn
                Select Case xNode.LocalName
                    Case "ExternalLoadImporter"
                        Dim j As New ExternalLoadImporter
                        j.ReadFromXML(xNode.ChildNodes)
                        L.Add(j)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Child element names here must match the Case labels in ReadFromXML; Items is nested
        ''' under an element named Items, which ReadFromXML hands to
        ''' ExternalLoadConnection.ReadXMLlist.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String, Optional ByVal GENNAME As String = "ExternalLoadImporter")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)
            ' TYPE and ImportToSingleMat are written through implicit string conversion (for
            ' example "2" and "True"), which ReadFromXML converts back.
            w.WriteElementString("TYPE", TYPE)
            w.WriteElementString("NAME", NAME)
            w.WriteElementString("FileName", FileName)
            w.WriteElementString("ImportToSingleMat", ImportToSingleMat)

            ExternalLoadConnection.WriteXMLlist(w, "List", Items, "Items")
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Sets fields by child element name; elements that are missing leave the current values,
        ''' and InnerText is converted implicitly to Integer or Boolean, which throws if the text
        ''' does not convert.
        ''' </summary>
        Public Sub ReadFromXML(ByRef wn As XmlNodeList)
            For Each xNode As XmlNode In wn
                Select Case xNode.LocalName
                    Case "TYPE" : TYPE = xNode.InnerText
                    Case "NAME" : NAME = xNode.InnerText
                    Case "FileName" : FileName = xNode.InnerText
                    ' ReadXMLlist replaces Items completely, so connections created before loading
                    ' are dropped.
                    Case "Items" : ExternalLoadConnection.ReadXMLlist(xNode.ChildNodes, Items)
                    Case "ImportToSingleMat" : ImportToSingleMat = xNode.InnerText
                End Select
            Next
        End Sub
#End Region
        ''' <summary>
        ''' Returns the lower-left corner of the bounding box of all connection points, taking the
        ''' minimum X and minimum Y separately: points (1,5) and (3,2) give (1,2). Z is not set.
        ''' Returns Nothing when there are no items.
        ''' </summary>
        Public Function ReturnMinXY() As SlabReinforcement.SlabPoint
            If Items Is Nothing Then Return Nothing
            If Items.Count = 0 Then Return Nothing
            Dim outV As New SlabReinforcement.SlabPoint
            outV.X = Items(0).PT.X
            outV.Y = Items(0).PT.Y
            ' After the two checks above Count is at least 1; with one item the loop body is
            ' skipped and that item's X and Y are returned.
            If Items.Count > 0 Then
                For i = 1 To Items.Count - 1
                    outV.X = Math.Min(outV.X, Items(i).PT.X)
                    outV.Y = Math.Min(outV.Y, Items(i).PT.Y)
                Next
            End If
            Return outV
        End Function
        ''' <summary>
        ''' Mirror of ReturnMinXY that returns the upper-right corner: points (1,5) and (3,2) give
        ''' (3,5); Nothing when there are no items.
        ''' </summary>
        Public Function ReturnMaxXY() As SlabReinforcement.SlabPoint
            If Items Is Nothing Then Return Nothing
            If Items.Count = 0 Then Return Nothing
            Dim outV As New SlabReinforcement.SlabPoint
            outV.X = Items(0).PT.X
            outV.Y = Items(0).PT.Y
            If Items.Count > 0 Then
                For i = 1 To Items.Count - 1
                    outV.X = Math.Max(outV.X, Items(i).PT.X)
                    outV.Y = Math.Max(outV.Y, Items(i).PT.Y)
                Next
            End If
            Return outV
        End Function

    End Class
    ''' <summary>
    ''' One imported joint: its name, location and load, which holds one stage value per load case.
    ''' DSindex, DeepFNDTYPE and ItemIndex say where the load lands in the project. TAG links the
    ''' connection to the BasicLoad copies it created in design sections.
    ''' </summary>
    Public Class ExternalLoadConnection
        ''' <summary>
        ''' Set by GetNextTag as "ELC_" plus the shared counter;
        ''' ImportExternalLoadConnectionToDesignSections matches existing pile loads on this text to
        ''' overwrite them.
        ''' </summary>
        Public TAG As String
        Public JointName As String
        Public PT As New SlabReinforcement.SlabPoint
        Public DeepFNDTYPE As Integer = 0 'Intended type of the foundation: 0 = single support, 1 = footing (pile cap)
        ''' <summary>
        ''' -1 means no design section yet; ImportLoadsToDesignSections then creates or reuses one
        ''' and stores its index here, and any value other than -1 is taken as an existing section.
        ''' </summary>
        Public DSindex As Integer = -1 'if this is the 2nd optional parameter (IndexDesignSection is <> -1) then use the design section selected.
        ''' <summary>
        ''' Index into DS.Anchors3 when DeepFNDTYPE is 0, or into DS.Footings when it is 1; both
        ''' lookups fail if the index is past the end of that list.
        ''' </summary>
        Public ItemIndex As Integer = 0 'Support index , Footing index  , Mat index if needed.
        ''' <summary>
        ''' VAL holds one StagePointLoad per imported load case in file order, so VAL.Count - 1 is
        ''' the highest stage index the load needs.
        ''' </summary>
        Public MyLoad As New BasicLoad
        Public DX As Double = 0.0 'option used to shift the parent by a fixed value
        Public DY As Double = 0.0 'option used to shift the parent by a fixed value

        ''' <summary>
        ''' Shared by all connections, so tags within one run are unique; it starts at -1 so the
        ''' first tag is "ELC_0", and it is not written to XML.
        ''' </summary>
        Shared CounterNextItem As Integer = -1
        ''' <summary>
        ''' SetTag defaults to False, leaving TAG Nothing; the readers build connections untagged
        ''' and tag only those appended as new items, so merging into an existing item uses no
        ''' counter value.
        ''' </summary>
        Public Sub New(Optional ByVal SetTag As Boolean = False)
            If SetTag = True Then
                GetNextTag()
            End If
        End Sub
        ''' <summary>
        ''' Increments first, then formats: two calls in a fresh run give "ELC_0" and then "ELC_1".
        ''' </summary>
        Public Sub GetNextTag()
            CounterNextItem += 1
            TAG = "ELC_" & CounterNextItem
        End Sub
        ''' <summary>
        ''' Every copy keeps its TAG (Clone(True)); a Nothing list returns Nothing, and an empty
        ''' list returns an empty one.
        ''' </summary>
        Public Shared Function CloneList(ByRef L As List(Of ExternalLoadConnection)) As List(Of ExternalLoadConnection)
            If L Is Nothing Then Return Nothing
            Dim NewL As New List(Of ExternalLoadConnection)
            For Each ELC In L
                NewL.Add(ELC.Clone(True))
            Next
            Return NewL
        End Function
        ''' <summary>
        ''' With CopyTag False the copy draws a new tag, so in design sections it counts as a
        ''' separate connection; with True it updates the same loads as the original.
        ''' </summary>
        Public Function Clone(ByVal CopyTag As Boolean) As ExternalLoadConnection
            Dim outB As New ExternalLoadConnection(False)
            If CopyTag = True Then
                outB.TAG = TAG
            Else
                outB.GetNextTag()
            End If
            outB.JointName = JointName
            ' PT and MyLoad are cloned so the copy's point and load can be edited without touching
            ' the source.
            outB.PT = PT.Clone
            outB.DeepFNDTYPE = DeepFNDTYPE
            outB.DSindex = DSindex
            outB.ItemIndex = ItemIndex

            outB.MyLoad = MyLoad.Clone
            outB.DX = DX
            outB.DY = DY
            Return outB
        End Function

        ''' <summary>
        ''' Overwrites the target's data but leaves its DX and DY, and also its TAG unless CopyTag
        ''' is True. The readers pass freshly built connections with CopyTag False, so a re-import
        ''' keeps the target's tag but resets its DSindex to -1, DeepFNDTYPE to 0 and ItemIndex to
        ''' 0.
        ''' </summary>
        Public Sub CopyTo(ByVal CopyTag As Boolean, ByRef v As ExternalLoadConnection)
            If CopyTag = True Then
                v.TAG = TAG
            End If
            v.JointName = JointName
            v.PT = PT.Clone
            v.DeepFNDTYPE = DeepFNDTYPE
            v.DSindex = DSindex
            v.ItemIndex = ItemIndex

            v.MyLoad = MyLoad.Clone()
        End Sub


#Region "IO"
        ''' <summary>
        ''' Same layout as ExternalLoadImporter.WriteXMLlist: a wrapper with ID, and children whose
        ''' ID is their zero-based position; a Nothing list is replaced by an empty one through
        ''' ByRef.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef w As XmlWriter, ByRef ID As String, ByRef L As List(Of ExternalLoadConnection), Optional ByVal GENNAME As String = "ExternalLoadConnectionList")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)
            Dim cnt As Integer = -1
            If L Is Nothing Then L = New List(Of ExternalLoadConnection)
            For Each ITEM In L
                cnt += 1
                ITEM.WriteToXML(w, cnt, "ExternalLoadConnection")
            Next
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Builds connections with SetTag False so reading uses no counter values; each TAG comes
        ''' from the XML, and children with other names are skipped.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef wn As XmlNodeList, ByRef L As List(Of ExternalLoadConnection))
            L = New List(Of ExternalLoadConnection)
            For Each xNode As XmlNode In wn
                Select Case xNode.LocalName
                    Case "ExternalLoadConnection"
                        Dim j As New ExternalLoadConnection(False)
                        j.ReadFromXML(xNode.ChildNodes)
                        L.Add(j)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' PT and MyLoad are written through their own writers and are left out when Nothing; the
        ''' numeric fields go through implicit string conversion.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String, Optional ByVal GENNAME As String = "ExternalLoadConnection")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("TAG", TAG)
            w.WriteElementString("JointName", JointName)
            If PT IsNot Nothing Then
                PT.WriteXML(w, "PT", "Node3D")
            End If
            w.WriteElementString("DeepFNDTYPE", DeepFNDTYPE)
            w.WriteElementString("DSindex", DSindex)
            w.WriteElementString("ItemIndex", ItemIndex)

            w.WriteElementString("DX", DX)
            w.WriteElementString("DY", DY)

            If MyLoad IsNot Nothing Then
                MyLoad.WriteToXML(w, "MyLoad")
            End If

            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Missing elements keep their defaults; the load is filled only from a child element named
        ''' BasicLoad, and numeric text is converted implicitly, which throws on text that is not a
        ''' number.
        ''' </summary>
        Public Sub ReadFromXML(ByRef wn As XmlNodeList)
            For Each xNode As XmlNode In wn
                Select Case xNode.LocalName
                    Case "TAG" : TAG = xNode.InnerText
                    Case "JointName" : JointName = xNode.InnerText
                    ' PT and MyLoad receive the node itself rather than its children, unlike the
                    ' list readers.
                    Case "PT" : PT.ReadFromXML(xNode)
                    Case "DeepFNDTYPE" : DeepFNDTYPE = xNode.InnerText
                    Case "DSindex" : DSindex = xNode.InnerText
                    Case "ItemIndex" : ItemIndex = xNode.InnerText
                    Case "DX" : DX = xNode.InnerText
                    Case "DY" : DY = xNode.InnerText
                    Case "BasicLoad" : MyLoad.ReadFromXML(xNode)
                End Select
            Next
        End Sub
#End Region
        ''' <summary>
        ''' Linear search that returns the index of the first connection with this JointName, so
        ''' with duplicate names only the first is ever updated; returns -1 for a Nothing list, an
        ''' empty list or no match.
        ''' </summary>
        Public Shared Function ReturnIndexFromJointName(ByRef L As List(Of ExternalLoadConnection), ByRef NAME_TO_MATCH As String) As Integer
            If L Is Nothing Then Return -1
            If L.Count = 0 Then Return -1
            For i = 0 To L.Count - 1
                If L(i).JointName = NAME_TO_MATCH Then Return i
            Next
            Return -1
        End Function
    End Class

    ''' <summary>
    ''' Shared routines that start an import, read each source format, convert units into the
    ''' project's system and write the loads into design sections.
    ''' </summary>
    Public Class ExternalConnectionLoadGenerator
        ''' <summary>
        ''' Default executable paths checked before an API session starts; ReadEXElocation may
        ''' replace the SAP2000 and ETABS paths, or blank them, and a blank path makes the matching
        ''' API reader return Nothing.
        ''' </summary>
        Public Shared SAP2000_EXE_LOCATION As String = "C:\Program Files\Computers and Structures\SAP2000 26\SAP2000.exe"
        Public Shared ETABS_EXE_LOCATION As String = "C:\Program Files\Computers and Structures\ETABS 22\ETABS.exe"
        Public Shared ROBOT_EXE_LOCATION As String = "C:\Program Files\Autodesk\Robot Structural Analysis Professional 2026\Exe\robot.exe"
        ''' <summary>
        ''' Writes only the SAP2000 path to SapLocation.TXT in the temporary directory; it returns
        ''' True on success and False on any exception, boxed as Object because no return type is
        ''' declared.
        ''' </summary>
        Public Shared Function WriteExeLocation()
            Try
                Dim fname As String = ModMain.FullTemporaryFilesDirectory & "SapLocation.TXT"
                Dim FID As Integer = 139
                ' File number 139 is closed first in case an earlier call left it open; the error
                ' raised when it is not open is ignored.
                Try : FileClose(FID) : Catch ex As Exception : End Try
                FileOpen(FID, fname, OpenMode.Output)
                WriteLine(FID, SAP2000_EXE_LOCATION)
                FileClose(FID)
                Return True
            Catch ex As Exception
                Return False
            End Try

        End Function
        ''' <summary>
        ''' Reads the first line of each location file when that file exists; if the path read does
        ''' not exist on disk it is blanked, and a missing location file keeps the default.
        ''' </summary>
        Public Shared Sub ReadEXElocation()
            'Read the installation of sap if exist
            Dim fname As String = ModMain.FullTemporaryFilesDirectory & "SapLocation.TXT"
            If My.Computer.FileSystem.FileExists(fname) Then
                Dim FID As Integer = 139
                Try : FileClose(FID) : Catch ex As Exception : End Try
                FileOpen(FID, fname, OpenMode.Input)
                SAP2000_EXE_LOCATION = LineInput(FID)
                FileClose(FID)
                If Not My.Computer.FileSystem.FileExists(SAP2000_EXE_LOCATION) Then SAP2000_EXE_LOCATION = ""
            End If

            'Read the installation of etabs if exist
            fname = ModMain.FullTemporaryFilesDirectory & "EtabsLocation.TXT"
            If My.Computer.FileSystem.FileExists(fname) Then
                Dim FID As Integer = 139
                Try : FileClose(FID) : Catch ex As Exception : End Try
                FileOpen(FID, fname, OpenMode.Input)
                ETABS_EXE_LOCATION = LineInput(FID)
                FileClose(FID)
                If Not My.Computer.FileSystem.FileExists(ETABS_EXE_LOCATION) Then ETABS_EXE_LOCATION = ""
            End If
        End Sub

        ''' <summary>
        ''' Returns False before reading anything when FileName does not exist, for every TYPE,
        ''' since the API readers also open that file. The chosen reader merges its results into
        ''' o.Items. If the form runs and is cancelled, False is returned and design sections are
        ''' left alone.
        ''' </summary>
        Public Shared Function ImportLoads(ByRef P3 As CountryLookup.ProjectModel, ByRef o As ExternalLoadImporter, ByVal OptAskFooting As Boolean, ByVal OptLaunchForm As Boolean, ByVal OptImportToDesignSections As Boolean) As Boolean
            If Not My.Computer.FileSystem.FileExists(o.FileName) Then Return False
            Dim RetVal As Boolean = True
            Select Case o.TYPE
                Case ExternalLoadImporter.TYPE_FILE : ImportFrom_TABFILE(o.FileName, o)
                Case ExternalLoadImporter.TYPE_SAP2000 : ImportFromSAP2000(P3, o.FileName, o)
                Case ExternalLoadImporter.TYPE_SAP2000_TABFILE : ImportFromSAP2000_TABFILE(o.FileName, o)
                Case ExternalLoadImporter.TYPE_ETABS : ImportFromETABS(P3, o.FileName, o)
                Case ExternalLoadImporter.TYPE_ETABS_TABFILE : ImportFromETABS_TABFILE(o.FileName, o)
                Case ExternalLoadImporter.TYPE_ROBOT_API : ImportFromRobot(P3, o.FileName, o)
            End Select
            ' Without the form RetVal stays True even if the reader found no joints.
            If OptLaunchForm = True Then
                Dim FEL As New FRM_ExternalLoadImporter(o)
                RetVal = FEL.GetVals
                If RetVal = False Then Return False
                ' The question is asked only when the caller did not already request the
                ' design-section step; Yes turns it on for this call only.
                If OptImportToDesignSections = False Then
                    Dim Resp As MsgBoxResult = MsgBox("Would you like to import the loads now and generate any new design sections (if specified)?", MsgBoxStyle.YesNo, ModMain.MyProgName & ": Import loads to design sections?")
                    If Resp = MsgBoxResult.Yes Then OptImportToDesignSections = True
                End If
            End If
            ' Runs after the form so the design-section step sees any edits made there to
            ' connection types, indexes or offsets.
            If OptImportToDesignSections = True Then ImportLoadsToDesignSections(P3, o, OptAskFooting)
            Return RetVal
        End Function
        ''' <summary>
        ''' Goes through the connections in order; cnt is the zero-based position. A connection with
        ''' DSindex -1 gets a design section: section 0 is reused when the conditions below allow,
        ''' otherwise a new one is appended. Its foundation mode is set, a pile cap is made if
        ''' needed, and the load is pushed by ImportExternalLoadConnectionToDesignSections.
        ''' </summary>
        Public Shared Sub ImportLoadsToDesignSections(ByRef P3 As CountryLookup.ProjectModel, ByRef o As ExternalLoadImporter, ByVal OptAskFooting As Boolean)
            Dim cnt As Integer = -1
            Dim DSindex As Integer
            Dim MinXY As SlabReinforcement.SlabPoint = Nothing
            Dim MaxXY As SlabReinforcement.SlabPoint = Nothing
            Dim MinMaxDifference As New SlabReinforcement.SlabPoint
            Dim pcAreaX As Double, pcAreaY As Double
            ' For a single mat, the bounding box of all points is padded by cushi on every side.
            ' Points spanning X 0..6 and Y 0..4 give a center of (3,2), a padded box of -2..8 by
            ' -2..6, and pcAreaX 10, pcAreaY 8.
            If o.ImportToSingleMat = True Then
                MinXY = o.ReturnMinXY 'Bottom left corner of any connection points
                MaxXY = o.ReturnMaxXY 'Top right corner of any connection points
                If MinXY IsNot Nothing Then
                    Dim cushi As Double = 2.0 'm
                    ' MinMaxDifference holds the box center, not a difference; it is taken before
                    ' padding, so the 2 m margin does not move it.
                    MinMaxDifference.X = 0.5 * (MaxXY.X + MinXY.X) 'center of the pile cap (if any)
                    MinMaxDifference.Y = 0.5 * (MaxXY.Y + MinXY.Y) 'center of the pile cap (if any)
                    MinXY.X -= cushi 'lower left
                    MinXY.Y -= cushi 'lower left
                    MaxXY.X += cushi 'upper right
                    MaxXY.Y += cushi 'upper right
                    pcAreaX = MaxXY.X - MinXY.X 'delta
                    pcAreaY = MaxXY.Y - MinXY.Y 'delta
                End If
            End If
            For Each e In o.Items
                cnt += 1
                DSindex = -1
                ' For the first connection of a single mat, a stored DSindex is dropped when
                ' section 0 is in mode 0, forcing a section to be set up; in any other mode the
                ' stored index is kept and the loads go there.
                If cnt = 0 AndAlso o.ImportToSingleMat = True Then
                    If P3.DesignSections(0).DeepFNDanalysisMode = 0 Then
                        e.DSindex = -1
                    End If
                End If
                ' This branch sets up a section for the connection; otherwise the Else at the end
                ' reuses e.DSindex.
                If e.DSindex = -1 Then
                    ' Section 0 is reused only when it is the sole section, this is the first
                    ' connection and the nDesignSection check is 0; otherwise a section is
                    ' appended at the end. In both branches only single-support connections (type
                    ' 0) are renamed to "Joint <name>".
                    If P3.DesignSections.GetUpperBound(0) = 0 And nDesignSection = 0 And cnt = 0 Then
                        If e.DeepFNDTYPE = 0 Then
                            P3.DesignSections(0).Name = "Joint " & e.JointName
                        End If
                    Else
                        Dim nindex As Integer = P3.DesignSections.GetUpperBound(0)
                        MOD_DesignSection.ADD_DesignSection(P3.DesignSections, nindex, True)
                        If e.DeepFNDTYPE = 0 Then
                            P3.DesignSections(P3.DesignSections.GetUpperBound(0)).Name = "Joint " & e.JointName
                        End If
                    End If
                    ' In both branches the section to use is now the last one in the array (index
                    ' 0 in the reuse case).
                    DSindex = P3.DesignSections.GetUpperBound(0)
                    e.DSindex = DSindex
                    Dim DS As SummaryTableBuilder.DesignSection = P3.DesignSections(DSindex)
                    For Each sg In DS.Stages
                        sg.GeneralInfo.LateralAssume.MomentDirectionXX = -1
                        sg.GeneralInfo.LateralAssume.MomentDirectionYY = -1
                    Next
                    ' In single-mat mode every connection gets this DSindex, so later iterations
                    ' skip setup and go straight to the Else branch. With center (3,2) every
                    ' connection gets DX -3 and DY -2, which are added to the footing load-group
                    ' offsets.
                    If o.ImportToSingleMat = True Then
                        For Each e_A In o.Items
                            e_A.DSindex = DSindex
                        Next
                        If MinXY IsNot Nothing Then 'Shift to the origin for 3D fea analysis
                            For Each e_A In o.Items
                                e_A.DX = -MinMaxDifference.X
                                e_A.DY = -MinMaxDifference.Y
                            Next
                        End If
                    End If
                    ' Type 0 (single support) sets mode 0 and clears the loads of anchor 0, so it
                    ' then holds only what this import adds; type 1 (pile cap) sets mode 1 and
                    ' makes sure a footing exists.
                    Select Case e.DeepFNDTYPE
                        Case 0
                            DS.DeepFNDanalysisMode = 0
                            DS.Anchors3(0).MyLoads.MyLoads.Clear()
                        Case 1
                            DS.DeepFNDanalysisMode = 1
                            ' With OptAskFooting and separate connections, the wizard is built
                            ' even when the section already has footings; without it, only when
                            ' there are none. In single-mat mode the wizard gets the padded size
                            ' and center, and accepting it points every connection at footing 0
                            ' and ends single-mat mode.
                            If OptAskFooting = True Then
                                If Not o.ImportToSingleMat = True Then
                                    Dim FRM As New FRM_PileCapWiz(DS, True, 0)
                                Else
                                    If DS.Footings.Count = 0 Then
                                        Dim FRM As New FRM_PileCapWiz(DS, True, 0, pcAreaX, pcAreaY, MinMaxDifference.X, MinMaxDifference.Y)
                                        If FRM.GetVals = True Then
                                            If MinXY IsNot Nothing Then
                                                For Each e_A In o.Items
                                                    e_A.ItemIndex = 0 'Pile cap number 0
                                                Next
                                            End If
                                            o.ImportToSingleMat = False
                                        End If
                                    End If
                                End If

                            Else
                                If Not o.ImportToSingleMat = True Then
                                    If DS.Footings.Count = 0 Then
                                        Dim FRM As New FRM_PileCapWiz(DS, True, 0)
                                    End If
                                Else
                                    If DS.Footings.Count = 0 Then
                                        Dim FRM As New FRM_PileCapWiz(DS, True, 0, pcAreaX, pcAreaY, MinMaxDifference.X, MinMaxDifference.Y)
                                        If FRM.GetVals = True Then
                                            If MinXY IsNot Nothing Then
                                                For Each e_A In o.Items
                                                    e_A.ItemIndex = 0 'Pile cap number 0
                                                Next
                                            End If
                                            o.ImportToSingleMat = False
                                        End If
                                    End If

                                End If

                            End If
                            ' If no footing exists yet (wizard skipped, cancelled or it added
                            ' none), a default cap named "Pile cap" is created here so that
                            ' Footings(ItemIndex) can be found later.
                            Dim DoCreatePileCap As Boolean = False
                            If DS.Footings Is Nothing Then
                                DoCreatePileCap = True
                            Else
                                If DS.Footings.Count = 0 Then DoCreatePileCap = True
                            End If

                            If DoCreatePileCap = True Then
                                Dim PileCap As New FootingModule.Footing(True)
                                PileCap.Name = "Pile cap"

                                ' NumStage is the highest stage index the load needs: 4 load cases
                                ' give 3. If the section's highest index is 1, stages 2 and 3 are
                                ' added, and the larger value is passed to SetDefault.
                                Dim NumStage As Integer = e.MyLoad.VAL.Count - 1
                                Dim currentStages As Integer = DS.GetNumberOfStages()
                                ' Add additional stages if needed
                                If NumStage > currentStages Then
                                    For stageIndex As Integer = currentStages + 1 To NumStage
                                        DS.AddStage(DS.Stages, stageIndex)
                                    Next
                                End If
                                ' Set max stages to be the higher of currentStages or NumStage
                                NumStage = Math.Max(NumStage, currentStages)

                                Dim nd As New SlabReinforcement.SlabPoint
                                ' The default cap is placed at the connection's point; in
                                ' single-mat mode with no bounding box the box center is used
                                ' instead.
                                nd = e.PT.Clone
                                If o.ImportToSingleMat = True AndAlso MinXY Is Nothing Then
                                    nd = MinMaxDifference.Clone
                                End If
                                PileCap.SetDefault(nd.X, nd.Z, 0, 0, DS.Walls(0), DS.ProjectInfo.UnitSystem, NumStage)
                                ' Only single-mat mode gives positive box sizes, so a cap for one
                                ' connection keeps the size SetDefault chose.
                                If pcAreaX > 0.0 And pcAreaY > 0.0 Then
                                    PileCap.BaseWidthX = pcAreaX
                                    PileCap.BaseWidthY = pcAreaY
                                End If
                                PileCap.LoadType = 1
                                ' Footings is replaced by a one-item list, so the new cap is
                                ' footing 0, which matches the ItemIndex 0 given to single-mat
                                ' connections.
                                DS.Footings = New List(Of FootingModule.Footing)
                                DS.Footings.Add(PileCap)
                                ' Clearing the flag on the importer stops another cap from being
                                ' built, and also changes the saved setting for later calls.
                                If o.ImportToSingleMat = True Then
                                    If MinXY IsNot Nothing Then
                                        For Each e_A In o.Items
                                            e_A.ItemIndex = 0 'Pile cap number 0
                                        Next
                                    End If
                                    o.ImportToSingleMat = False
                                End If
                            Else
                                'Check whether to add more stages
                                Dim NumStage As Integer = e.MyLoad.VAL.Count - 1
                                Dim currentStages As Integer = DS.GetNumberOfStages()
                                If NumStage > currentStages Then
                                    For stageIndex As Integer = currentStages + 1 To NumStage
                                        DS.AddStage(DS.Stages, stageIndex)
                                    Next
                                End If
                            End If
                    End Select
                Else
                    ' The connection already has a section, stored from an earlier import, from
                    ' XML or by the single-mat loop above.
                    DSindex = e.DSindex
                End If
                ' Skips any negative DSindex other than -1 (possible from XML), because such a
                ' value is neither set up nor a valid index.
                If DSindex >= 0 Then
                    e.DSindex = DSindex
                    ImportExternalLoadConnectionToDesignSections(P3.DesignSections(DSindex), e)
                End If
            Next
        End Sub
        ''' <summary>
        ''' Writes one connection's load into a design section. Type 0 goes to pile
        ''' Anchors3(ItemIndex): earlier loads with the same tag are overwritten, or a tagged clone
        ''' is added, and stages are renamed after the load cases. Type 1 goes to footing
        ''' Footings(ItemIndex): matches are searched across its load groups, or a new group is
        ''' added. Any other type writes nothing, but loads are still recalculated at the end.
        ''' </summary>
        Public Shared Sub ImportExternalLoadConnectionToDesignSections(ByRef DS As SummaryTableBuilder.DesignSection, ByRef o As ExternalLoadConnection)
            Select Case o.DeepFNDTYPE
                Case 0
                    Dim ps As MOD_PileClass.Pile = DS.Anchors3(o.ItemIndex)
                    Dim indexMyLoadExisting As List(Of Integer) = BasicLoad.ReturnListMatchingExternalConnectionTagIndex(o.TAG, ps.MyLoads.MyLoads)
                    Dim myexistingIndex As Integer
                    ' The empty-name default is written onto the connection's own load, so the
                    ' name also appears in later exports of the importer.
                    If o.MyLoad.Name = "" Then o.MyLoad.Name = o.JointName

                    'Count and add stages loads
                    Dim NumStage0 As Integer = DS.GetNumberOfStages()
                    Dim NumStageM As Integer = o.MyLoad.VAL.Count - 1
                    ' Stages are numbered by highest index: a section with index 0 and a load with
                    ' 3 cases (NumStageM 2) gets stages 1 and 2 added.
                    If NumStage0 < NumStageM Then 'Add stages loading
                        For i = NumStage0 + 1 To NumStageM
                            DS.AddStage(DS.Stages, i)
                        Next
                    End If
                    ' The tag is stamped on the connection's load before it is cloned, so the
                    ' stored copy carries it and the next import finds it and overwrites it in
                    ' place, keeping its position in the list.
                    If indexMyLoadExisting.Count = 0 Then
                        o.MyLoad.ExternalLoadConnectionTag = o.TAG
                        ps.MyLoads.MyLoads.Add(o.MyLoad.Clone)
                    Else
                        For Each myexistingIndex In indexMyLoadExisting
                            o.MyLoad.ExternalLoadConnectionTag = o.TAG
                            o.MyLoad.CopyTo(ps.MyLoads.MyLoads(myexistingIndex))
                        Next
                    End If
                    NumStage0 = DS.GetNumberOfStages()
                    ' Each stage covered by the load is named after its case, with the step type
                    ' appended when present, for example "DEAD-Max"; stages past the load's cases,
                    ' or whose case is empty, keep their names.
                    For k = 0 To NumStage0
                        If k <= NumStageM Then
                            If Not o.MyLoad.VAL(k).OutputCase = "" Then
                                DS.Stages(k).Name = o.MyLoad.VAL(k).OutputCase
                                If Not o.MyLoad.VAL(k).StepType = "" Then
                                    DS.Stages(k).Name = o.MyLoad.VAL(k).OutputCase & "-" & o.MyLoad.VAL(k).StepType
                                End If
                            End If
                        End If
                    Next
                ' The pile-cap wizard is built when the section has no footings; the mode is
                ' raised to at least 1 but never lowered, and Footings(ItemIndex) must exist after
                ' this.
                Case 1
                    If DS.Footings.Count = 0 Then
                        Dim FRM As New FRM_PileCapWiz(DS, True, 0)
                    End If
                    DS.DeepFNDanalysisMode = Math.Max(DS.DeepFNDanalysisMode, 1)
                    Dim ft As FootingModule.Footing = DS.Footings(o.ItemIndex)
                    ft.LoadType = 1
                    Dim bEstablished As Boolean = False
                    ' Every load group of the footing is searched, and every BasicLoad carrying
                    ' this tag is overwritten; bEstablished records whether any match was found.
                    For i = 0 To ft.MyLoads.Count - 1
                        Dim indexMyLoadExisting As List(Of Integer) = BasicLoad.ReturnListMatchingExternalConnectionTagIndex(o.TAG, ft.MyLoads(i).MyLoads)
                        Dim myexistingIndex As Integer
                        If o.MyLoad.Name = "" Then o.MyLoad.Name = o.JointName
                        If indexMyLoadExisting.Count = 0 Then 'Stays in false
                        Else
                            For Each myexistingIndex In indexMyLoadExisting
                                bEstablished = True
                                o.MyLoad.CopyTo(ft.MyLoads(i).MyLoads(myexistingIndex))
                            Next
                        End If
                    Next
                    ' With no match anywhere, a new group named "Imported <joint>" holding one
                    ' clone of the load is added to the footing, after the section's stages are
                    ' grown to cover its cases.
                    If bEstablished = False Then 'creates a new load group at the footing level.
                        'Count and add stages loads
                        Dim NumStage0 As Integer = DS.GetNumberOfStages()
                        Dim NumStageM As Integer = o.MyLoad.VAL.Count - 1
                        If NumStage0 < NumStageM Then 'Add stages loading
                            For i = NumStage0 + 1 To NumStageM
                                DS.AddStage(DS.Stages, i)
                            Next
                        End If
                        Dim FLcase As New LoadGroup
                        FLcase.Name = "Imported " & o.JointName
                        FLcase.MyLoads = New List(Of BasicLoad)
                        FLcase.MyLoads.Add(o.MyLoad.Clone)
                        'Shift all loads by DX and DY values
                        For Each ml In FLcase.MyLoads
                            FLcase.X = ml.OffsetX + o.DX
                            FLcase.Y = ml.OffsetY + o.DY
                        Next
                        ft.MyLoads.Add(FLcase)
                    End If
            End Select
            ' Runs for both foundation types so section totals reflect the new or updated loads.
            DS.CalculateLoadsAllStages()
        End Sub
        'SAP
        Public Shared Sub ImportFromSAP2000(ByRef P3 As CountryLookup.ProjectModel, ByRef fname As String, ByRef o As ExternalLoadImporter)
            ' Turns each reaction joint into a connection: one active StagePointLoad per stored
            ' result with signs unchanged and CaseType "-". A connection whose name already exists
            ' overwrites the existing item, which keeps its tag and DX and DY; a new one is tagged
            ' and appended. When the reader returns Nothing, Items is unchanged.
            Dim JRD As List(Of JointReactionDataSAP) = SAPGetBaseReactionsNew(fname)
            Dim myexistingConnection As Integer
            If Not JRD Is Nothing Then
                For Each reac In JRD
                    Dim elc As New ExternalLoadConnection(False)
                    elc.JointName = reac.Name
                    elc.PT.X = reac.X
                    elc.PT.Y = reac.Y
                    elc.PT.Z = reac.Z
                    elc.PT.Name = reac.Name
                    elc.MyLoad.IsSameAllStages = False
                    Dim stp As StagePointLoad
                    For Each rc In reac.RES
                        'THIS IS THE PLACE WHERE LOADS ARE SPECIFIED IN FORCE AND MOMENT
                        stp = New StagePointLoad
                        stp.IsActive = rc.IsActive
                        stp.FX = rc.FX
                        stp.FY = rc.FY
                        stp.FZ = rc.FZ
                        stp.Mxx = rc.MX
                        stp.Myy = rc.MY
                        stp.Mzz = rc.MZ
                        stp.OutputCase = rc.LoadCase
                        stp.CaseType = "-"
                        elc.MyLoad.VAL.Add(stp)
                    Next
                    'Find if a joint with this name exist
                    myexistingConnection = ExternalLoadConnection.ReturnIndexFromJointName(o.Items, reac.Name)
                    If myexistingConnection >= 0 Then
                        elc.CopyTo(False, o.Items(myexistingConnection))
                    Else
                        elc.GetNextTag()
                        o.Items.Add(elc)
                    End If

                Next
            End If
        End Sub
        ''' <summary>
        ''' Starts a new SAP2000 instance, opens the model, runs the analysis and reads every
        ''' point's coordinates. For each load case it selects only that case and reads each point's
        ''' reactions, keeping the first row. Values are converted to project units, the application
        ''' is closed, and joints with no non-zero result are removed. Returns Nothing when the
        ''' executable or API object cannot be obtained.
        ''' </summary>
        Public Shared Function SAPGetBaseReactionsNew(ByRef fname As String) As List(Of JointReactionDataSAP)
            Dim JRD As New List(Of JointReactionDataSAP)
            ' Both flags are fixed to False here, so only the CreateObjectProgID branch below
            ' runs.
            Dim ATTACH2OPENSAP As Boolean = False
            Dim CREATEIFNOTEXIST As Boolean = False
            Dim NumberResults As Long
            Dim Obj() As String
            Dim Elm() As String
            Dim LoadCase() As String
            Dim StepType() As String
            Dim StepNum() As Double
            Dim F1() As Double
            Dim f2() As Double
            Dim f3() As Double
            Dim M1() As Double
            Dim M3() As Double
            Dim m2() As Double

            Dim NumberItems As Integer 'Dummy variable
            'Read the installation of sap
            Dim fapp As String = SAP2000_EXE_LOCATION
            ' A path blanked by ReadEXElocation fails this check, so the import yields Nothing
            ' rather than starting the API.
            If Not My.Computer.FileSystem.FileExists(fapp) Then Return Nothing
            ' full path to the model
            Dim MyFile As String = fname

            Dim SapObject As SAP2000v1.cOAPI = Nothing

            ' use the OAPI helper functions to start SAP2000
            Dim helper As SAP2000v1.cHelper
            Try
                helper = New SAP2000v1.Helper
            Catch ex As Exception
                Return Nothing
            End Try

            If ATTACH2OPENSAP = True Then
                'get the active SapObject
                Try
                    SapObject = helper.GetObject("CSI.SAP2000.API.SapObject")
                Catch ex As Exception
                    Return Nothing
                    'cannot start a new instance
                End Try
            ElseIf CREATEIFNOTEXIST = True Then
                Try
                    SapObject = helper.CreateObject(fapp)
                Catch ex As Exception
                    Return Nothing
                    'cannot start a new instance
                End Try
            Else
                Try
                    SapObject = helper.CreateObjectProgID("CSI.SAP2000.API.SapObject")
                Catch ex As Exception
                    Return Nothing
                    'cannot start a new instance
                End Try
            End If

            Dim NumberNames As Integer = 0
            Dim MyName() As String = Nothing

            Dim Ret As Integer

            ' The start and initialize calls use kip-in-F, but the conversion below uses the units
            ' reported after the file is opened and analysed.
            SapObject.ApplicationStart(SAP2000v1.eUnits.kip_in_F)

            ' get a reference to cService
            Dim Model As SAP2000v1.cSapModel = SapObject.SapModel

            'initialize model
            Ret = Model.InitializeNewModel(SAP2000v1.eUnits.kip_in_F)

            ' Open file
            Model.File.OpenFile(MyFile)

            ' Analysis must run before results exist; the results queries below depend on it.
            Model.Analyze.RunAnalysis()

            ' Each load case name becomes one stage of every joint's load, in the order returned
            ' here.
            Model.LoadCases.GetNameList(NumberNames, MyName)

            Dim sapunit As SAP2000v1.eUnits = Model.GetPresentUnits()
            Dim sDummy As SAP2000v1.eUnits = Model.GetDatabaseUnits()
            Dim convF As Double = 1.0
            Dim convM As Double = 1.0
            Dim convL As Double = 1.0
            ' Fills length, force and moment factors from the unit enum name and the project's
            ' unit system; coordinates use convL, forces convF and moments convM.
            SetConversions(convL, convF, convM, sapunit, MOD_3D_Project.Project3D.GeneralInfo)

            'get all joints data
            NumberItems = 0
            Dim joints() As String = Nothing
            Ret = Model.PointObj.GetNameList(NumberItems, joints)
            Ret = Model.Results.Setup.DeselectAllCasesAndCombosForOutput()
            ' Every point object is collected, not only supports; points that end up with no
            ' non-zero reaction are removed at the end.
            For Each joint In joints
                Dim JRvar As New JointReactionDataSAP
                Ret = Model.PointObj.GetCoordCartesian(joint, JRvar.X, JRvar.Y, JRvar.Z)
                JRvar.Name = joint

                JRvar.X *= convL
                JRvar.Y *= convL
                JRvar.Z *= convL

                JRD.Add(JRvar)
            Next

            ' The loop variable holds a load case name: all output is deselected and only this
            ' case is selected, so JointReact returns rows for that case alone.
            For Each joint In MyName
                Ret = Model.Results.Setup.DeselectAllCasesAndCombosForOutput()
                Ret = Model.Results.Setup.SetCaseSelectedForOutput(joint, True)
                For Each JRvar In JRD
                    ' Only element 0 of each returned array is used, so for a case with several
                    ' steps only the first row is stored; when F1 comes back Nothing the point
                    ' gets nothing for this case.
                    Ret = Model.Results.JointReact(JRvar.Name, SAP2000v1.eItemTypeElm.ObjectElm, NumberResults, Obj, Elm, LoadCase, StepType, StepNum, F1, f2, f3, M1, m2, M3)
                    'Make sure something valid is returned
                    If F1 Is Nothing Then
                    Else
                        Dim JRes As New JointResultsSap
                        JRes.LoadCase = joint
                        JRes.IsActive = True
                        JRes.FX = F1(0) * convF
                        JRes.FY = f2(0) * convF
                        JRes.FZ = f3(0) * convF
                        JRes.MX = M1(0) * convM
                        JRes.MY = m2(0) * convM
                        JRes.MZ = M3(0) * convM
                        JRes.StepNum = StepNum(0)
                        JRes.StepTyp = StepType(0)
                        ' Results whose six components are all exactly zero are not stored, so
                        ' every case kept for a joint has at least one non-zero component.
                        If JRes.IsZERO = False Then
                            JRvar.RES.Add(JRes)
                        End If
                    End If
                Next
            Next
            SapObject.ApplicationExit(True)

            Model = Nothing

            SapObject = Nothing

            ' Walks backwards so RemoveAt does not shift the items still to be checked.
            For i = JRD.Count - 1 To 0 Step -1
                If JRD(i).RES.Count = 0 Then
                    JRD.RemoveAt(i)
                End If
            Next
            Return JRD
        End Function
        '//////// SAP2000 TABFILE
        Public Shared Sub ImportFromSAP2000_TABFILE(ByRef fname As String, ByRef e As ExternalLoadImporter)
            ' Merges the table rows into the importer by joint name: new joints are tagged and
            ' appended, existing ones are overwritten and keep their tag and offsets. No unit
            ' conversion is applied, and no coordinates are read, so PT stays at its default.
            Dim LoadLst = ImportFromSAP2000_TABFILE_RAW(fname)
            If LoadLst IsNot Nothing Then
                'Find if a member with this name exist
                If LoadLst.Count = 0 Then Exit Sub
                For Each elc In LoadLst
                    Dim myexistingConnection As Integer = ExternalLoadConnection.ReturnIndexFromJointName(e.Items, elc.JointName)
                    If myexistingConnection < 0 Then
                        elc.GetNextTag()
                        e.Items.Add(elc)
                    Else
                        elc.CopyTo(False, e.Items(myexistingConnection))
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Expects a title line, a tab-separated header line naming F1..M3, OutputCase, CaseType
        ''' and StepType, and a units line, then data rows whose first column is the joint. Each row
        ''' becomes one stage; missing columns leave that field unset. Values go through implicit
        ''' string-to-Double conversion with no unit factor.
        ''' </summary>
        Public Shared Function ImportFromSAP2000_TABFILE_RAW(ByRef fname As String) As List(Of ExternalLoadConnection)
            Dim FID As Integer = 159
            FileOpen(FID, fname, OpenMode.Input)
            LineInput(FID)
            Dim values() As String = LineInput(FID).Split(vbTab)
            Dim IndexFX As Integer = Array.IndexOf(values, "F1")
            Dim IndexFY As Integer = Array.IndexOf(values, "F2")
            Dim IndexFZ As Integer = Array.IndexOf(values, "F3")
            Dim IndexMX As Integer = Array.IndexOf(values, "M1")
            Dim IndexMY As Integer = Array.IndexOf(values, "M2")
            Dim IndexMZ As Integer = Array.IndexOf(values, "M3")
            Dim IndexOutputCase As Integer = Array.IndexOf(values, "OutputCase")
            Dim IndexCaseType As Integer = Array.IndexOf(values, "CaseType")
            Dim IndexStepType As Integer = Array.IndexOf(values, "StepType")
            LineInput(FID)

            Dim CurrentC As String = ""
            Dim OutLst As New List(Of ExternalLoadConnection)
            While EOF(FID) = False
                values = LineInput(FID).Split(vbTab)
                If values Is Nothing Then
                Else
                    ' A row with three or fewer fields (upper bound 2 or less), including a blank
                    ' line, is skipped.
                    If values.GetUpperBound(0) <= 2 Then
                    Else
                        ' Consecutive rows with the same joint build one connection: rows for
                        ' joints 5, 5, 6 give two connections with 2 and 1 stages. A joint whose
                        ' rows are not adjacent gets several connections, which the merge step
                        ' folds into one item, the last one overwriting.
                        If Not values(0) = CurrentC Then
                            Dim elc As New ExternalLoadConnection(False)
                            elc.JointName = values(0)
                            OutLst.Add(elc)
                            CurrentC = values(0)
                        End If
                        Dim cElc As ExternalLoadConnection = OutLst(OutLst.Count - 1)
                        cElc.MyLoad.IsSameAllStages = False

                        'create the joint loading
                        Dim Sttg As New StagePointLoad
                        Sttg.IsActive = True
                        If IndexFX >= 0 Then Sttg.FX = values(IndexFX)
                        If IndexFY >= 0 Then Sttg.FY = values(IndexFY)
                        If IndexFZ >= 0 Then Sttg.FZ = values(IndexFZ)
                        If IndexMX >= 0 Then Sttg.Mxx = values(IndexMX)
                        If IndexMY >= 0 Then Sttg.Myy = values(IndexMY)
                        If IndexMZ >= 0 Then Sttg.Mzz = values(IndexMZ)
                        If IndexOutputCase >= 0 Then Sttg.OutputCase = values(IndexOutputCase)
                        If IndexCaseType >= 0 Then Sttg.CaseType = values(IndexCaseType)
                        If IndexStepType >= 0 Then Sttg.StepType = values(IndexStepType)
                        cElc.MyLoad.VAL.Add(Sttg)
                    End If
                End If
            End While
            FileClose(FID)
            Return OutLst
        End Function
        ''' <summary>
        ''' Splits the unit enum name on underscores: "kip_in_F" gives "KIP", "IN" and "F". The
        ''' force part sets the unit system and a scale; "KIP" matches no case and keeps system 1
        ''' with scale 1. The length part "IN" gives system 1 and 1/12, so convL is the converter's
        ''' L divided by 12. convM is convL times convF.
        ''' </summary>
        Public Shared Sub SetConversions(ByRef convL As Double, ByRef convF As Double, ByRef convM As Double, ByRef u As SAP2000v1.eUnits, ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            Dim s() As String = u.ToString.Split("_")

            Dim Lsap As Integer = 1 'unit system of the Sap values
            Dim mult As Double = 1.0
            Dim DimF As Double

            Select Case s(0).ToUpper
                Case "LB" : mult = 0.001
                Case "N" : Lsap = 2 : mult = 0.001
                Case "KN" : Lsap = 2 : mult = 1
                Case "K" : Lsap = 1 : mult = 1
            End Select
            DimF = ModMain.DetermineUnitConvertorForce(Lsap, MyI.UnitSystem)
            DimF *= mult
            convF = DimF

            'Units to be used
            Select Case s(1).ToUpper
                Case "IN" : Lsap = 1 : mult = 1 / 12
                Case "M" : Lsap = 2 : mult = 1
                Case "CM" : Lsap = 2 : mult = 0.01
                Case "MM" : Lsap = 2 : mult = 0.001
                Case "FT", "FEET" : Lsap = 1 : mult = 1
            End Select
            Dim uconv As UnitConversions.UnitConversion = ModMain.DetermineUnitConvertor(Lsap, MyI.UnitSystem)
            convL = uconv.L * mult
            convM = convL * convF

        End Sub

        'ETABS
        Public Shared Sub ImportFromETABS(ByRef P3 As CountryLookup.ProjectModel, ByRef fname As String, ByRef o As ExternalLoadImporter)
            ' Same flow as ImportFromSAP2000, with ETABS reaction data: one stage per stored
            ' result, signs unchanged, then the merge by joint name into o.Items.
            Dim JRD As List(Of JointReactionDataETABS) = ETABSGetBaseReactionsNew(fname)
            Dim myexistingConnection As Integer
            If Not JRD Is Nothing Then
                For Each reac In JRD
                    Dim elc As New ExternalLoadConnection(False)
                    elc.JointName = reac.Name
                    elc.PT.X = reac.X
                    elc.PT.Y = reac.Y
                    elc.PT.Z = reac.Z
                    elc.PT.Name = reac.Name
                    elc.MyLoad.IsSameAllStages = False
                    Dim stp As StagePointLoad
                    For Each rc In reac.RES
                        'THIS IS THE PLACE WHERE LOADS ARE SPECIFIED IN FORCE AND MOMENT
                        stp = New StagePointLoad
                        stp.IsActive = rc.IsActive
                        stp.FX = rc.FX
                        stp.FY = rc.FY
                        stp.FZ = rc.FZ
                        stp.Mxx = rc.MX
                        stp.Myy = rc.MY
                        stp.Mzz = rc.MZ
                        stp.OutputCase = rc.LoadCase
                        stp.CaseType = "-"
                        elc.MyLoad.VAL.Add(stp)
                    Next
                    'Find if a joint with this name exist
                    myexistingConnection = ExternalLoadConnection.ReturnIndexFromJointName(o.Items, reac.Name)
                    If myexistingConnection >= 0 Then
                        elc.CopyTo(False, o.Items(myexistingConnection))
                    Else
                        elc.GetNextTag()
                        o.Items.Add(elc)
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Starts a new ETABS instance, opens and saves the model, runs the analysis and selects
        ''' every combination and every load case except Modal. It reads the Joint Reactions table,
        ''' parses each row into the joint of the same name, then fetches each joint's coordinates.
        ''' Values are converted to project units, and joints with no non-zero result are removed.
        ''' Returns Nothing when the executable or API object cannot be obtained.
        ''' </summary>
        Public Shared Function ETABSGetBaseReactionsNew(ByRef fname As String) As List(Of JointReactionDataETABS)
            Dim JRD As New List(Of JointReactionDataETABS)
            ' Both flags are fixed to False, so only the CreateObjectProgID branch runs.
            Dim ATTACH2OPENSAP As Boolean = False
            Dim CREATEIFNOTEXIST As Boolean = False

            Dim fapp As String = ETABS_EXE_LOCATION
            If Not My.Computer.FileSystem.FileExists(fapp) Then Return Nothing

            Dim ETABSObject As ETABSv1.cOAPI = Nothing

            Dim helper As ETABSv1.cHelper

            Try
                helper = New ETABSv1.Helper
            Catch ex As Exception
                Return Nothing
            End Try

            If ATTACH2OPENSAP = True Then
                'get the active ETABSObject
                Try
                    ETABSObject = helper.GetObject("CSI.ETABS.API.ETABSObject")
                Catch ex As Exception
                    Return Nothing
                    'cannot start a new instance
                End Try
            ElseIf CREATEIFNOTEXIST = True Then
                'create an instance of the ETABSObject from the specified path
                Try
                    ETABSObject = helper.CreateObject(fapp)

                Catch ex As Exception
                    Return Nothing
                    'cannot start a new instance
                End Try
            Else
                'create an instance of the ETABSObject from the latest installed version
                Try
                    ETABSObject = helper.CreateObjectProgID("CSI.ETABS.API.ETABSObject")
                Catch ex As Exception
                    Return Nothing
                    'cannot start a new instance
                End Try
            End If

            ETABSObject.ApplicationStart()

            Dim ModelPath As String
            Dim SapModel As ETABSv1.cSapModel
            SapModel = ETABSObject.SapModel

            'opens a model
            ModelPath = fname
            SapModel.File.OpenFile(ModelPath)

            ' The model is saved back to fname before analysis, so the file on disk is rewritten
            ' by the import.
            SapModel.File.Save(ModelPath)
            Dim ret As Integer
            Dim MyName As String

            'run model (this will create the analysis model)
            ret = SapModel.Analyze.RunAnalysis

            SapModel.Results.Setup.DeselectAllCasesAndCombosForOutput()

            '///// Select the output cases

            Dim NumberNames As Integer = 0
            Dim MyNames() As String = New String() {}
            ' Combinations and load cases are both selected, so the table holds rows for each and
            ' every one becomes a separate stage.
            If SapModel.RespCombo.GetNameList(NumberNames, MyNames) = 0 AndAlso NumberNames > 0 Then
                For Each myName In MyNames
                    ret = SapModel.Results.Setup.SetComboSelectedForOutput(myName)
                Next myName
            End If

            NumberNames = 0
            MyNames = New String() {}

            If SapModel.LoadCases.GetNameList(NumberNames, MyNames) = 0 AndAlso NumberNames > 0 Then
                For Each MyName In MyNames
                    ' Only a case named exactly "Modal" is left out; other modal-type cases with
                    ' other names stay selected.
                    If MyName = "Modal" Then
                    Else
                        ret = SapModel.Results.Setup.SetCaseSelectedForOutput(MyName)

                    End If
                Next MyName
            End If

            SapModel.GetPresentUnits()

            ' Conversion factors come from the database units, which are also printed to the
            ' console.
            Dim sUnits As ETABSv1.eUnits = SapModel.GetDatabaseUnits
            System.Console.WriteLine("ETABS Database Units: " & sUnits.ToString)

            Dim NlbsF As Double = 1.0
            Dim NlbsM As Double = 1.0
            Dim NlbsL As Double = 1.0
            SetConversionsETABS(NlbsL, NlbsF, NlbsM, sUnits, MOD_3D_Project.Project3D.GeneralInfo)


            Dim TableKey As String = "Joint Reactions"
            Dim FieldKeyList() As String = {} ' Empty for all fields
            Dim GroupName As String = ""
            Dim TableVersion As Integer = 0
            Dim FieldsKeysIncluded() As String = {}
            Dim NumberRecords As Integer = 0
            Dim TableData() As String = {}

            ' The table comes back as one flat array in row order: with 3 fields, record r starts
            ' at index 3*r. Data is processed only when the call returns 0 and there are records
            ' and field names.
            If SapModel.DatabaseTables.GetTableForDisplayArray(
            TableKey, FieldKeyList, GroupName, TableVersion,
            FieldsKeysIncluded, NumberRecords, TableData
    ) = 0 AndAlso NumberRecords > 0 AndAlso FieldsKeysIncluded.Length > 0 Then
                Dim NumFields As Integer = FieldsKeysIncluded.Length
                Dim NumRecords As Integer = NumberRecords

                ' Group data rows together, header row first
                Dim groupedRecords As New List(Of String())()
                groupedRecords.Add(FieldsKeysIncluded)

                ' i steps 0, NumFields, 2*NumFields..., so each Take gets one record; index 0 of
                ' groupedRecords is the header row.
                For i As Integer = 0 To NumRecords * NumFields - 1 Step NumFields
                    ' Null cells become empty strings, which the TryParse calls below turn into 0.
                    Dim row As String() = TableData.Skip(i).Take(NumFields).Select(Function(x) If(x IsNot Nothing, x.ToString(System.Globalization.CultureInfo.InvariantCulture), "")).ToArray()
                    groupedRecords.Add(row)
                Next

                Dim jointData As New List(Of JointReactionDataETABS)()

                ' Find column indexes
                Dim joitIDindex As Integer = Array.FindIndex(FieldsKeysIncluded, Function(x) x.Contains("Point") Or x.Contains("UniqueName"))
                Dim OutCase As Integer = Array.FindIndex(FieldsKeysIncluded, Function(x) x.Contains("OutputCase"))
                Dim stepTypeIndex As Integer = Array.FindIndex(FieldsKeysIncluded, Function(x) x.Contains("StepType"))
                Dim stepNumIndex As Integer = Array.FindIndex(FieldsKeysIncluded, Function(x) x.Contains("StepNum"))
                Dim fxIndex As Integer = Array.FindIndex(FieldsKeysIncluded, Function(x) x.Contains("FX"))
                Dim fyIndex As Integer = Array.FindIndex(FieldsKeysIncluded, Function(x) x.Contains("FY"))
                Dim fzIndex As Integer = Array.FindIndex(FieldsKeysIncluded, Function(x) x.Contains("FZ"))
                Dim mxIndex As Integer = Array.FindIndex(FieldsKeysIncluded, Function(x) x.Contains("MX"))
                Dim myIndex As Integer = Array.FindIndex(FieldsKeysIncluded, Function(x) x.Contains("MY"))
                Dim mzIndex As Integer = Array.FindIndex(FieldsKeysIncluded, Function(x) x.Contains("MZ"))


                ' Dictionary: UniqueName → JointReactionDataETABS
                Dim jointDict As New Dictionary(Of String, JointReactionDataETABS)

                ' Loop through data
                For rowIndex As Integer = 0 To Math.Min(20, groupedRecords.Count - 1)
                    Dim line As String = String.Join(" | ", groupedRecords(rowIndex))
                    Console.WriteLine($"Row {rowIndex}: {line}")
                Next
                For i As Integer = 1 To groupedRecords.Count - 1
                    Dim row = groupedRecords(i)
                    ' Rows too short to hold the joint, case, FX, MX or MZ columns are skipped
                    ' instead of throwing.
                    If row.Length <= Math.Max(joitIDindex, Math.Max(OutCase, Math.Max(fxIndex, Math.Max(mxIndex, mzIndex)))) Then

                        Console.WriteLine($"⚠️ Row {i} skipped — insufficient columns.")
                        Continue For
                    End If

                    Dim jointName As String = row(joitIDindex)
                    ' All rows for a joint gather into one entry, found by name in JRD; joints
                    ' keep the order in which they first appear.
                    Dim reactionData As JointReactionDataETABS = JRD.FirstOrDefault(Function(j) j.Name = jointName)

                    ' If joint doesn't exist, create new JointReactionDataETABS
                    If reactionData Is Nothing Then
                        reactionData = New JointReactionDataETABS With {.Name = jointName}
                        JRD.Add(reactionData)
                    End If

                    ' Create JointResultsETABS object for reaction forces
                    Dim resultData As New JointResultsETABS()
                    resultData.LoadCase = If(OutCase >= 0, row(OutCase), "")
                    resultData.StepTyp = If(stepTypeIndex >= 0, row(stepTypeIndex), "")
                    resultData.StepNum = If(stepNumIndex >= 0, row(stepNumIndex), "")

                    ' Commas become dots before an invariant parse, so "12,5" reads as 12.5; text
                    ' that still fails, such as "1,234.5" which becomes "1.234.5", leaves the
                    ' field at 0.
                    If fxIndex >= 0 Then Double.TryParse(row(fxIndex).Replace(",", "."), System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, resultData.FX)
                    If fyIndex >= 0 Then Double.TryParse(row(fyIndex).Replace(",", "."), System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, resultData.FY)
                    If fzIndex >= 0 Then Double.TryParse(row(fzIndex).Replace(",", "."), System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, resultData.FZ)
                    If mxIndex >= 0 Then Double.TryParse(row(mxIndex).Replace(",", "."), System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, resultData.MX)
                    If myIndex >= 0 Then Double.TryParse(row(myIndex).Replace(",", "."), System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, resultData.MY)
                    If mzIndex >= 0 Then Double.TryParse(row(mzIndex).Replace(",", "."), System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, resultData.MZ)
                    'Convert to the project 
                    resultData.FX *= NlbsF
                    resultData.FY *= NlbsF
                    resultData.FZ *= NlbsF

                    resultData.MX *= NlbsM
                    resultData.MY *= NlbsM
                    resultData.MZ *= NlbsM
                    Console.WriteLine($"✅ Parsed Row {i} → Joint: {jointName}, FX: {resultData.FX}, FY: {resultData.FY}, FZ: {resultData.FZ}, MX: {resultData.MX}, MY: {resultData.MY}, MZ: {resultData.MZ}")


                    ' Append to existing joint data
                    If Not resultData.IsZERO Then reactionData.RES.Add(resultData)


                Next

                ' Final output: Populate the list
                Dim uniqueJointNames As List(Of JointReactionDataETABS) = jointDict.Values.ToList()

                ' Collects each distinct joint name so coordinates are requested once per joint.
                Dim jointNames As New HashSet(Of String)

                ' Get the index of the column that holds the node ID
                Dim pointIndex As Integer = Array.FindIndex(FieldsKeysIncluded, Function(x) x.Contains("Point") Or x.Contains("Unique"))
                If pointIndex <> -1 Then
                    ' Loop through all records and extract node names
                    For i As Integer = 1 To NumRecords
                        jointNames.Add(groupedRecords(i)(pointIndex))
                    Next i
                End If


                ' Prepare table to save in AllModelTables
                Dim jointTable As New List(Of String())()
                jointTable.Add({"Joint", "X", "Y", "Z", "CoordSystem"}) ' Column headers

                ' Loop through unique joint names
                Dim PointObject As ETABSv1.cPointObj = SapModel.PointObj
                ' Coordinates are scaled by the length factor and copied onto the entry of the
                ' same name; if the call does not return 0, that joint keeps coordinates 0, 0, 0.
                For Each jointName In jointNames
                    ' Create a structure to hold the joint coordinates
                    Dim joint As New SlabReinforcement.SlabPoint

                    ' Retrieve coordinates from ETABS
                    Dim ret0 As Integer = SapModel.PointObj.GetCoordCartesian(jointName, joint.X, joint.Y, joint.Z)

                    If ret0 = 0 Then ' Success
                        joint.Name = jointName
                        joint.X *= NlbsL 'Converts the joints
                        joint.Y *= NlbsL
                        joint.Z *= NlbsL

                        ' Find the corresponding JointReactionDataETABS entry
                        Dim newJoint As JointReactionDataETABS = JointReactionDataETABS.ReturnFromNameMatch(JRD, jointName)


                        If Not newJoint Is Nothing Then
                            newJoint.X = joint.X
                            newJoint.Y = joint.Y
                            newJoint.Z = joint.Z
                        End If

                        ' Console output for verification
                        Console.WriteLine($"📍 Joint: {newJoint.Name} | X: {newJoint.X}, Y: {newJoint.Y}, Z: {newJoint.Z}")
                    Else
                        ' Handle error case if required
                        Console.WriteLine($"⚠️ Failed to retrieve coordinates for joint: {jointName}")
                    End If
                Next
                ' Prints every joint and its stored results to the console.
                Console.WriteLine()
                Console.WriteLine("========= FINAL RESULTS =========")
                For Each joint In JRD
                    Console.WriteLine($"🔹 Joint: {joint.Name} | X: {joint.X}, Y: {joint.Y}, Z: {joint.Z}")

                    ' Show each reaction force entry
                    For Each result In joint.RES
                        Console.WriteLine($"    → LoadCase: {result.LoadCase}, StepType: {result.StepTyp}, StepNum: {result.StepNum}")
                        Console.WriteLine($"      FX: {result.FX}, FY: {result.FY}, FZ: {result.FZ}")
                        Console.WriteLine($"      MX: {result.MX}, MY: {result.MY}, MZ: {result.MZ}")
                    Next

                    Console.WriteLine("--------------------------------------------------")
                Next

            End If

            ' The application is closed without saving; the file was already saved before
            ' analysis.
            ETABSObject.ApplicationExit(False)
            ' Walks backwards so RemoveAt does not shift the items still to be checked.
            For i = JRD.Count - 1 To 0 Step -1
                If JRD(i).RES.Count = 0 Then
                    JRD.RemoveAt(i)
                End If
            Next
            Return JRD
        End Function

        Public Shared Sub ImportFromETABS_TABFILE(ByRef fname As String, ByRef e As ExternalLoadImporter)
            ' Same merge as the other table imports: new joint names are tagged and appended,
            ' existing ones are overwritten and keep their tag and offsets.
            Dim LoadLst = ImportFromETABS_TABFILE_RAW(fname)
            If LoadLst IsNot Nothing Then
                'Find if a member with this name exist
                If LoadLst.Count = 0 Then Exit Sub
                For Each elc In LoadLst
                    Dim myexistingConnection As Integer = ExternalLoadConnection.ReturnIndexFromJointName(e.Items, elc.JointName)
                    If myexistingConnection < 0 Then
                        elc.GetNextTag()
                        e.Items.Add(elc)
                    Else
                        elc.CopyTo(False, e.Items(myexistingConnection))
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Expects a title line, a header line using spaced names ("Output Case", "Case Type",
        ''' "Step Type"), and a units line whose FX and MX cells set the conversion. The joint is in
        ''' column 1, not column 0. Values are converted with CDbl and multiplied by the force or
        ''' moment factor.
        ''' </summary>
        Public Shared Function ImportFromETABS_TABFILE_RAW(ByRef fname As String) As List(Of ExternalLoadConnection)
            Dim FID As Integer = 159
            FileOpen(FID, fname, OpenMode.Input)
            LineInput(FID)
            Dim values() As String = LineInput(FID).Split(vbTab)
            Dim IndexFX As Integer = Array.IndexOf(values, "FX")
            Dim IndexFY As Integer = Array.IndexOf(values, "FY")
            Dim IndexFZ As Integer = Array.IndexOf(values, "FZ")
            Dim IndexMX As Integer = Array.IndexOf(values, "MX")
            Dim IndexMY As Integer = Array.IndexOf(values, "MY")
            Dim IndexMZ As Integer = Array.IndexOf(values, "MZ")
            Dim IndexOutputCase As Integer = Array.IndexOf(values, "Output Case")
            Dim IndexCaseType As Integer = Array.IndexOf(values, "Case Type")
            Dim IndexStepType As Integer = Array.IndexOf(values, "Step Type")
            ' The third line holds units: with "kN" under FX and "kN-m" under MX, force maps to
            ' system 2 with scale 1, and length to system 2 with scale 1.
            values = LineInput(FID).Split(vbTab)
            Dim StrUnitF As String = ""
            Dim StrUnitM As String = ""
            If IndexFX >= 0 Then StrUnitF = values(IndexFX)
            If IndexMX >= 0 Then StrUnitM = values(IndexMX)

            Dim convF As Double = 1.0
            Dim convM As Double = 1.0
            Dim convL As Double = 1.0
            SetConversionsETABS(convL, convF, convM, StrUnitF, StrUnitM, MOD_3D_Project.Project3D.GeneralInfo)

            Dim CurrentC As String = ""
            Dim OutLst As New List(Of ExternalLoadConnection)
            Dim LineCounter As Integer = -1
            While EOF(FID) = False
                LineCounter += 1

                values = LineInput(FID).Split(vbTab)
                If values Is Nothing Then
                Else
                    If values.GetUpperBound(0) <= 2 Then
                    Else
                        ' Consecutive rows with the same value in column 1 build one connection,
                        ' each row adding one stage.
                        If Not values(1) = CurrentC Then
                            Dim elc As New ExternalLoadConnection(False)
                            elc.JointName = values(1)
                            OutLst.Add(elc)
                            CurrentC = values(1)
                        End If
                        Dim cElc As ExternalLoadConnection = OutLst(OutLst.Count - 1)
                        cElc.MyLoad.IsSameAllStages = False

                        'create the joint loading
                        Dim Sttg As New StagePointLoad
                        Sttg.IsActive = True
                        If IndexFX >= 0 Then Sttg.FX = CDbl(values(IndexFX)) * convF
                        If IndexFY >= 0 Then Sttg.FY = CDbl(values(IndexFY)) * convF
                        If IndexFZ >= 0 Then Sttg.FZ = CDbl(values(IndexFZ)) * convF
                        If IndexMX >= 0 Then Sttg.Mxx = CDbl(values(IndexMX)) * convM
                        If IndexMY >= 0 Then Sttg.Myy = CDbl(values(IndexMY)) * convM
                        If IndexMZ >= 0 Then Sttg.Mzz = CDbl(values(IndexMZ)) * convM
                        If IndexOutputCase >= 0 Then Sttg.OutputCase = values(IndexOutputCase)
                        If IndexCaseType >= 0 Then Sttg.CaseType = values(IndexCaseType)
                        If IndexStepType >= 0 Then Sttg.StepType = values(IndexStepType)
                        cElc.MyLoad.VAL.Add(Sttg)
                    End If
                End If
            End While
            FileClose(FID)
            Return OutLst
        End Function
        ''' <summary>
        ''' Same mapping as SetConversions, applied to the ETABS unit enum name.
        ''' </summary>
        Public Shared Sub SetConversionsETABS(ByRef convL As Double, ByRef convF As Double, ByRef convM As Double, ByRef u As ETABSv1.eUnits, ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            Dim s() As String = u.ToString.Split("_")

            Dim Lsap As Integer = 1 'unit system of the ETABS values
            Dim mult As Double = 1.0
            Dim DimF As Double

            Select Case s(0).ToUpper
                Case "LB" : mult = 0.001
                Case "N" : Lsap = 2 : mult = 0.001
                Case "KN" : Lsap = 2 : mult = 1
                Case "K" : Lsap = 1 : mult = 1
            End Select
            DimF = ModMain.DetermineUnitConvertorForce(Lsap, MyI.UnitSystem)
            DimF *= mult
            convF = DimF

            'Units to be used
            Select Case s(1).ToUpper
                Case "IN" : Lsap = 1 : mult = 1 / 12
                Case "M" : Lsap = 2 : mult = 1
                Case "CM" : Lsap = 2 : mult = 0.01
                Case "MM" : Lsap = 2 : mult = 0.001
                Case "FT", "FEET" : Lsap = 1 : mult = 1
            End Select

            Dim uconv As UnitConversions.UnitConversion = ModMain.DetermineUnitConvertor(Lsap, MyI.UnitSystem)
            convL = uconv.L * mult
            convM = convL * convF

        End Sub
        ''' <summary>
        ''' Force units must match exactly; length is found by substring in order IN, FT or FEET,
        ''' MM, CM, then M or NETER, so "N-MM" is read as millimetres before the plain M test. For
        ''' "kN" and "kN-m", convF is the system 2 force factor and convM is convL times convF.
        ''' </summary>
        Public Shared Sub SetConversionsETABS(ByRef convL As Double, ByRef convF As Double, ByRef convM As Double, ByRef UnitsF As String, ByRef UnitsM As String, ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            Dim Lsap As Integer = 1 'unit system of the ETABS values
            Dim mult As Double = 1.0
            Dim DimF As Double

            Select Case UnitsF.ToUpper
                Case "LB" : mult = 0.001
                Case "N" : Lsap = 2 : mult = 0.001
                Case "KN" : Lsap = 2 : mult = 1
                Case "K" : Lsap = 1 : mult = 1
            End Select
            DimF = ModMain.DetermineUnitConvertorForce(Lsap, MyI.UnitSystem)
            DimF *= mult
            convF = DimF
            'Units to be used
            Dim u As String = UnitsM.ToUpper
            If u.Contains("IN") Then
                Lsap = 1 : mult = 1 / 12
            ElseIf u.Contains("FT") Or u.Contains("FEET") Then
                Lsap = 1 : mult = 1
            ElseIf u.Contains("MM") Then
                Lsap = 2 : mult = 0.001
            ElseIf u.Contains("CM") Then
                Lsap = 2 : mult = 0.01
            ElseIf u.Contains("M") Or u.Contains("NETER") Then
                Lsap = 2 : mult = 1
            End If
            Dim uconv As UnitConversions.UnitConversion = ModMain.DetermineUnitConvertor(Lsap, MyI.UnitSystem)
            convL = uconv.L * mult
            convM = convL * convF

        End Sub
        ''' <summary>
        ''' Same merge into e.Items as the other table imports; an empty or Nothing result leaves
        ''' Items unchanged.
        ''' </summary>
        Public Shared Sub ImportFrom_TABFILE(ByRef fname As String, ByRef e As ExternalLoadImporter)
            'Returns the given file
            Dim LoadLst = ImportFromTABFILE_RAW(fname)
            If LoadLst IsNot Nothing Then
                'Find if a member with this name exist
                If LoadLst.Count = 0 Then Exit Sub
                For Each elc In LoadLst
                    Dim myexistingConnection As Integer = ExternalLoadConnection.ReturnIndexFromJointName(e.Items, elc.JointName)
                    If myexistingConnection < 0 Then
                        elc.GetNextTag()
                        e.Items.Add(elc)
                    Else
                        elc.CopyTo(False, e.Items(myexistingConnection))
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Generic table: the first line is the header, which may name X, Y and Z as well as FX..MZ
        ''' and the spaced case columns, and the second line gives units for the FX and MX columns.
        ''' The joint is in column 1, and each row adds one stage to the current joint.
        ''' </summary>
        Public Shared Function ImportFromTABFILE_RAW(ByRef fname As String) As List(Of ExternalLoadConnection)
            Dim FID As Integer = 159
            FileOpen(FID, fname, OpenMode.Input)
            Dim values() As String = LineInput(FID).Split(vbTab)
            Dim IndexX As Integer = -1
            Dim IndexY As Integer = -1
            Dim IndexZ As Integer = -1

            Dim IndexFX As Integer
            Dim IndexFY As Integer
            Dim IndexFZ As Integer
            Dim IndexMX As Integer
            Dim IndexMY As Integer
            Dim IndexMZ As Integer

            IndexX = Array.IndexOf(values, "X")
            IndexY = Array.IndexOf(values, "Y")
            IndexZ = Array.IndexOf(values, "Z")

            IndexFX = Array.IndexOf(values, "FX")
            IndexFY = Array.IndexOf(values, "FY")
            IndexFZ = Array.IndexOf(values, "FZ")
            IndexMX = Array.IndexOf(values, "MX")
            IndexMY = Array.IndexOf(values, "MY")
            IndexMZ = Array.IndexOf(values, "MZ")
            Dim IndexOutputCase As Integer = Array.IndexOf(values, "Output Case")
            Dim IndexCaseType As Integer = Array.IndexOf(values, "Case Type")
            Dim IndexStepType As Integer = Array.IndexOf(values, "Step Type")
            values = LineInput(FID).Split(vbTab)
            Dim StrUnitF As String = ""
            Dim StrUnitM As String = ""
            If IndexFX >= 0 Then StrUnitF = values(IndexFX)
            If IndexMX >= 0 Then StrUnitM = values(IndexMX)
            Dim convF As Double = 1.0
            Dim convM As Double = 1.0
            Dim convL As Double = 1.0

            SetConversionsETABS(convL, convF, convM, StrUnitF, StrUnitM, MOD_3D_Project.Project3D.GeneralInfo)

            Dim CurrentC As String = ""
            Dim OutLst As New List(Of ExternalLoadConnection)
            Dim LineCounter As Integer = -1
            While EOF(FID) = False
                LineCounter += 1

                values = LineInput(FID).Split(vbTab)
                If values Is Nothing Then
                Else
                    If values.GetUpperBound(0) <= 2 Then
                    Else
                        If Not values(1) = CurrentC Then
                            Dim elc As New ExternalLoadConnection(False)
                            elc.JointName = values(1)
                            OutLst.Add(elc)
                            CurrentC = values(1)
                        End If
                        Dim cElc As ExternalLoadConnection = OutLst(OutLst.Count - 1)
                        cElc.MyLoad.IsSameAllStages = False

                        'create the joint loading
                        Dim Sttg As New StagePointLoad
                        Sttg.IsActive = True

                        ' Every row overwrites the point, so the last row of a joint sets its
                        ' coordinates; text that does not parse gives 0, and no length factor is
                        ' applied.
                        If IndexX >= 0 Then Double.TryParse(values(IndexX), cElc.PT.X)
                        If IndexY >= 0 Then Double.TryParse(values(IndexY), cElc.PT.Y)
                        If IndexZ >= 0 Then Double.TryParse(values(IndexZ), cElc.PT.Z)

                        If IndexFX >= 0 Then Sttg.FX = CDbl(values(IndexFX)) * convF
                        If IndexFY >= 0 Then Sttg.FY = CDbl(values(IndexFY)) * convF
                        If IndexFZ >= 0 Then Sttg.FZ = CDbl(values(IndexFZ)) * convF
                        If IndexMX >= 0 Then Sttg.Mxx = CDbl(values(IndexMX)) * convM
                        If IndexMY >= 0 Then Sttg.Myy = CDbl(values(IndexMY)) * convM
                        If IndexMZ >= 0 Then Sttg.Mzz = CDbl(values(IndexMZ)) * convM
                        If IndexOutputCase >= 0 Then Sttg.OutputCase = values(IndexOutputCase)
                        If IndexCaseType >= 0 Then Sttg.CaseType = values(IndexCaseType)
                        If IndexStepType >= 0 Then Sttg.StepType = values(IndexStepType)
                        cElc.MyLoad.VAL.Add(Sttg)
                    End If
                End If

            End While
            FileClose(FID)
            Return OutLst
        End Function

        'Robot
        Public Shared Sub ImportFromRobot(ByRef P3 As CountryLookup.ProjectModel, ByRef fname As String, ByRef o As ExternalLoadImporter)
            ' Same merge as the SAP2000 import, but FX, FY, Mxx and Myy are negated while FZ and
            ' Mzz keep their sign: a reaction FX of 10 becomes a load FX of -10.
            Dim JRD As List(Of JointReactionDataSAP) = RobotGetBaseReactionsNew(fname)
            Dim myexistingConnection As Integer
            If Not JRD Is Nothing Then
                For Each reac In JRD
                    Dim elc As New ExternalLoadConnection(False)
                    elc.JointName = reac.Name
                    elc.PT.X = reac.X
                    elc.PT.Y = reac.Y
                    elc.PT.Z = reac.Z
                    elc.PT.Name = reac.Name
                    elc.MyLoad.IsSameAllStages = False
                    Dim stp As StagePointLoad
                    For Each rc In reac.RES
                        'THIS IS THE PLACE WHERE LOADS ARE SPECIFIED IN FORCE AND MOMENT
                        stp = New StagePointLoad
                        stp.IsActive = rc.IsActive
                        stp.FX = -rc.FX
                        stp.FY = -rc.FY
                        stp.FZ = +rc.FZ
                        stp.Mxx = -rc.MX
                        stp.Myy = -rc.MY
                        stp.Mzz = rc.MZ
                        stp.OutputCase = rc.LoadCase
                        stp.CaseType = "-"
                        elc.MyLoad.VAL.Add(stp)
                    Next
                    'Find if a joint with this name exist
                    myexistingConnection = ExternalLoadConnection.ReturnIndexFromJointName(o.Items, reac.Name)
                    If myexistingConnection >= 0 Then
                        elc.CopyTo(False, o.Items(myexistingConnection))
                    Else
                        elc.GetNextTag()
                        o.Items.Add(elc)
                    End If

                Next
            End If
        End Sub
        ''' <summary>
        ''' Creates a hidden Robot instance, opens the project, generates and calculates the model,
        ''' and picks force and moment factors. It collects non-calculated nodes that have a
        ''' calculated support with non-zero RZ, then reads each node's reaction in every load case.
        ''' Any exception in the main block closes the project and returns Nothing, dropping partial
        ''' results.
        ''' </summary>
        Public Shared Function RobotGetBaseReactionsNew(ByRef fname As String) As List(Of JointReactionDataSAP)
            Dim JRD As New List(Of JointReactionDataSAP)
            ' Both flags are fixed to False, so a new RobotApplication is always created.
            Dim ATTACH2OPENSAP As Boolean = False
            Dim CREATEIFNOTEXIST As Boolean = False


            Dim fapp As String = ROBOT_EXE_LOCATION
            If Not My.Computer.FileSystem.FileExists(fapp) Then Return Nothing
            ' full path to the model
            Dim MyFile As String = fname

            Dim SapObject As RobotApplication = Nothing

            Try
                If ATTACH2OPENSAP = True Then
                    ' get instance of opened Robot
                    Try
                        SapObject = CreateObject("Robot.Application")
                    Catch ex As Exception
                        Return Nothing
                    End Try
                ElseIf CREATEIFNOTEXIST = True Then
                    ' get instance of opened Robot
                    Try
                        SapObject = CreateObject("Robot.Application")
                    Catch ex As Exception
                        Return Nothing
                    End Try
                Else
                    ' create a new instance of Robot
                    Try
                        SapObject = New RobotApplication()
                    Catch ex As Exception
                        Return Nothing
                    End Try
                End If
                ' Run hidden
                SapObject.Interactive = 0
                SapObject.Visible = 0

                ' Open Robot Project
                Dim [structure] As IRobotStructure = SapObject.Project.Structure
                SapObject.Project.Open(MyFile)
                'Calculating model
                SapObject.Project.CalcEngine.GenerationParams.GenerateNodes_BarsAndFiniteElems = True
                SapObject.Project.CalcEngine.AutoGenerateModel = True
                SapObject.Project.CalcEngine.GenerateModel()
                SapObject.Project.CalcEngine.UseStatusWindow = True
                SapObject.Project.CalcEngine.Calculate()

                ' Get project preferences
                Dim preferences As RobotProjectPreferences = SapObject.Project.Preferences

                ' Get unit system from preferences
                Dim unitData As IRobotUnitData = preferences.Units.Get(IRobotUnitType.I_UT_FORCE)
                Dim unitData_L As IRobotUnitData = preferences.Units.Get(IRobotUnitType.I_UT_STRUCTURE_DIMENSION)
                Dim unitData_M As IRobotUnitData = preferences.Units.Get(IRobotUnitType.I_UT_MOMENT)

                ' Define conversion factors
                Dim lengthConversion As Double = 1.0
                Dim forceConversion As Double = 1.0 'N
                Dim momentConversion As Double = 1.0 'Nm

                ' For project unit system 1, each factor changes only when Robot reports the unit
                ' name "kip", and otherwise stays 1. Every other system scales by 0.001, and
                ' systems above 2 apply a further factor from the unit converter.
                If MOD_3D_Project.Project3D.GeneralInfo.UnitSystem = 1 Then
                    ' Convert when Robot reports kip units
                    If unitData.Name.ToString.ToLower = "kip" Then forceConversion = 0.00022480894387096 'N to kip
                    If unitData_M.Name.ToString.ToLower = "kip" Then momentConversion = 0.0007375621518076115 'Nm to kip-ft

                Else
                    forceConversion = 0.001 'N to kN
                    momentConversion = 0.001 'Nm to kNm
                    If MOD_3D_Project.Project3D.GeneralInfo.UnitSystem > 2 Then
                        Dim ucon As UnitConversions.UnitConversion = ModMain.DetermineUnitConvertor(2, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
                        forceConversion *= ucon.PoissonRatio
                        momentConversion *= ucon.Moment
                    End If
                End If

                ' Get all nodes
                Dim nodes As IRobotCollection = [structure].Nodes.GetAll()

                ' Get all load cases
                Dim cases As IRobotCaseCollection = [structure].Cases.GetAll()
                Dim casenames As New List(Of String)
                ' Robot collections are 1-based, so case names are listed from index 1.
                For i = 1 To cases.Count
                    Dim lcase As IRobotCase = cases.Get(i)
                    casenames.Add(lcase.Name)
                Next

                Dim k As Integer = 0
                JRD = New List(Of JointReactionDataSAP)
                For i = 1 To nodes.Count
                    Dim node As IRobotNode = nodes.Get(i)
                    Dim JRvar As JointReactionDataSAP
                    ' Only non-calculated nodes whose calculated support data exists and has
                    ' non-zero RZ are kept; a node whose support query throws is skipped.
                    If node.IsCalc = False Then
                        Try
                            Dim suppCalc As RobotNodeSupportData = node.GetCalcSupport()
                            If Not suppCalc Is Nothing AndAlso Not suppCalc.RZ = 0 Then
                                JRvar = New JointReactionDataSAP
                                ' The node number is stored as text and parsed back with
                                ' Convert.ToInt32 when reactions are read.
                                JRvar.Name = node.Number.ToString
                                JRvar.X = node.X * lengthConversion
                                JRvar.Y = node.Y * lengthConversion
                                JRvar.Z = node.Z * lengthConversion
                                JRD.Add(JRvar)
                            End If
                        Catch aaa As Exception
                            i = i
                        End Try
                    End If
                Next
                k = 0
                For Each lcase As String In casenames
                    k += 1
                    For Each JRvar In JRD
                        Try
                            Dim nodeLabel As Integer = Convert.ToInt32(JRvar.Name) ' Or the appropriate node label
                            ' k is the case's 1-based position in the GetAll collection and is
                            ' passed as the case argument; an exception for one node and case is
                            ' swallowed, and that pair gets no result.
                            Dim reaction As RobotReactionData = CType([structure].Results.Nodes.Reactions, RobotOM.IRobotReactionServer).ValueEx(nodeLabel, k, 1)
                            If Not reaction Is Nothing Then

                                Dim JRes As New JointResultsSap
                                JRes.LoadCase = lcase
                                JRes.IsActive = True

                                JRes.FX = reaction.FX * forceConversion
                                JRes.FY = reaction.FY * forceConversion
                                JRes.FZ = reaction.FZ * forceConversion
                                JRes.MX = reaction.MX * momentConversion
                                JRes.MY = reaction.MY * momentConversion
                                JRes.MZ = reaction.MZ * momentConversion

                                ' Robot results carry a fixed step number "0" and step type "Max".
                                JRes.StepNum = "0"
                                JRes.StepTyp = "Max"

                                If JRes.IsZERO = False Then
                                    JRvar.RES.Add(JRes)
                                End If

                            End If
                        Catch ex As Exception

                        End Try

                    Next
                Next
                ' On success the project is closed before the empty joints are filtered out.
                SapObject.Project.Close()
                SapObject = Nothing

            Catch ex As Exception
                ' After a failure the project is closed when possible, and errors from closing are
                ' ignored.
                If Not SapObject Is Nothing Then
                    Try
                        SapObject.Project.Close()

                        SapObject = Nothing
                    Catch

                    End Try
                End If
                Return Nothing
            End Try
            ' Walks backwards so RemoveAt does not shift the items still to be checked.
            For i = JRD.Count - 1 To 0 Step -1
                If JRD(i).RES.Count = 0 Then
                    JRD.RemoveAt(i)
                End If
            Next
            Return JRD
        End Function
        Public Shared Sub SetConversionsRobot(ByRef convL As Double, ByRef convF As Double, ByRef convM As Double, ByRef robotPrefs As IRobotProjectPreferences, ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            convL = 1.0
            convF = 1.0 'N
            convM = 1.0 'Nm
        End Sub

    End Class
    ''' <summary>
    ''' Coordinates of one joint, already in project length units, plus one result per load case;
    ''' the Robot reader uses it too.
    ''' </summary>
    Public Class JointReactionDataSAP
        Public Name As String
        Public X As Double
        Public Y As Double
        Public Z As Double 'geometry
        Public RES As New List(Of JointResultsSap)
    End Class
    ''' <summary>
    ''' Reactions of one joint in one load case, already converted to project units by the reader
    ''' that fills it.
    ''' </summary>
    Public Class JointResultsSap
        Public LoadCase As String 'Joint results for a certain load case
        Public IsActive As Boolean = True
        Public FX As Double
        Public FY As Double
        Public FZ As Double
        Public MX As Double
        Public MY As Double
        Public MZ As Double
        Public StepNum As String
        Public StepTyp As String
        ''' <summary>
        ''' True only when the sum of the six absolute values is exactly 0.0, so a result holding
        ''' just 1E-12 counts as non-zero and is kept.
        ''' </summary>
        Public Function IsZERO() As Boolean
            If System.Math.Abs(Me.FX) + System.Math.Abs(Me.FY) + System.Math.Abs(Me.FZ) + System.Math.Abs(Me.MX) + System.Math.Abs(Me.MY) + System.Math.Abs(Me.MZ) = 0.0 Then Return True
            Return False
        End Function
    End Class
End Module
