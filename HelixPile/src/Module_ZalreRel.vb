' Saves and loads design sections, helical anchors and string lists as XML, prepares the per-user
' working folders, fills grids from 2D string arrays and applies country-dependent code defaults.
' The XML readers walk the child nodes of a parent element: a "Number" element gives the array's
' upper bound and must come before the ID-keyed items that fill its slots. The writers emit that
' same shape. ExamineTemporaryFileDirectory fills module-level paths such as GMSHdirectory and
' FullTemporaryFilesDirectory, so it has to run before CopyDefaultSettingsToDocFolder or any code
' that uses those paths. GetFirstCountrySettings turns one country index into unit, soil-code and
' steel-size choices and pushes them into every design section of the project.
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Text.RegularExpressions
Imports HelixPile.SharedClass_OBJECTS.SharedClass_Main
Imports HelixPile.MOD_2Dinterface
Imports HelixPile.MOD_2Dinterface.DeepFND
Imports Microsoft.Office.Interop

Partial Module MOD_DesignSection
''' <summary>
''' Set by ExamineTemporaryFileDirectory to the GMSH folder under the common temporary path; unlike
''' most of the other published folders it has no trailing backslash.
''' </summary>
Public GMSHdirectory As String        '   /TemporaryFiles/ScratchFiles


''' <summary>
''' Rebuilds H from the children of xL. "Number" is an upper bound, so Number=4 gives five slots, 0
''' to 4. Each "HelicalSection" goes into the slot named by its ID attribute, and slots with no
''' matching ID stay Nothing. The Number element must precede every HelicalSection in document
''' order, because until then H is Nothing.
''' </summary>
Sub ReadHelicalSectionsFromXML(ByRef xL As Xml.XmlNode, ByRef H() As MOD_Helical.Helical_Anchor)

    Dim i As Integer
    Dim j As Integer
    Dim k As Integer
    Dim sh As String

    ' Clearing H first means a node with no "Number" child hands back Nothing rather than the
    ' caller's old array.
    H = Nothing

    For Each dumID As Xml.XmlNode In xL.ChildNodes
        sh = dumID.LocalName
        Select Case sh
            Case Is = "Number"
                j = CInt(dumID.InnerText)
                ReDim H(j)
            Case Is = "HelicalSection"
                i = CInt(dumID.Attributes("ID").InnerText)
                H(i) = New MOD_Helical.Helical_Anchor()
                H(i).ReadFromXML(dumID, k)
        End Select
    Next

End Sub

''' <summary>
''' Writes the upper bound, not the count, as "Number", which is the value
''' ReadAllDesignSectionsFromXML passes to ReDim. A three-section array writes Number=2 and reads
''' back as three slots. Each section writes itself with its index as its ID. D must not be Nothing;
''' an empty array writes -1 and reads back empty.
''' </summary>
Sub WriteAllDesignSectionsToXML(ByRef x As Xml.XmlWriter, ByRef D() As SummaryTableBuilder.DesignSection, ByRef GENNAME As String)
    Dim i As Integer
    Dim j As Integer
    x.WriteStartElement(GENNAME)
    x.WriteAttributeString("ID", "ALL")

    j = D.GetUpperBound(0)
    x.WriteElementString("Number", CStr(j))
    For i = 0 To j
        D(i).WriteToXml(x, i)
    Next


    x.WriteEndElement()
End Sub


''' <summary>Kinds of pile a design section's support pile has (its GeneralType)</summary>
Private Enum Pile_Types
    ''' <summary>
    ''' Written into a pile's GeneralType by ReadAllDesignSectionsFromXML: helical anchors get this
    ''' value when helicals are not enabled, and non-helical anchors get Reinforced_Concrete
    ''' otherwise.
    ''' </summary>
    Drilled_Pile = 0
    Reinforced_Concrete = 1
End Enum
''' <summary>
''' Uses the same Number-then-ID layout as the helical reader. After all sections are loaded, it
''' rewrites pile types according to the VersionNonHelical and VersionEnableHelicals flags. The node
''' must contain a Number element, or D stays Nothing and the loops below cannot run.
''' </summary>
Sub ReadAllDesignSectionsFromXML(ByRef xL As Xml.XmlNode, ByRef D() As SummaryTableBuilder.DesignSection)

    Dim i As Integer
    Dim j As Integer
    Dim sh As String
    D = Nothing
    For Each dumID As Xml.XmlNode In xL.ChildNodes
        sh = dumID.LocalName
        Select Case sh
            Case Is = "Number"
                j = CInt(dumID.InnerText)
                ReDim D(j)
            Case Is = "DesignSection"
                i = CInt(dumID.Attributes("ID").InnerText)
                D(i) = New SummaryTableBuilder.DesignSection()
                D(i).ReadFromXML(dumID)
                ' A failed load calculation is swallowed, so one section that cannot compute its
                ' loads does not stop the others from loading; that section keeps whatever
                ' ReadFromXML set.
                Try
                    D(i).CalculateAllLoads()
                Catch ex As Exception

                End Try

        End Select
    Next

    ' If VersionNonHelical is set and VersionEnableHelicals is too, nothing is changed. If only
    ' VersionNonHelical is set, helical anchors become Drilled_Pile and the non-helical branch
    ' below is skipped.
    If VersionNonHelical = True Then 'version non helical
        If VersionEnableHelicals = True Then Exit Sub

        For i = 0 To D.GetUpperBound(0)
            For j = 0 To D(i).Anchors3.Count - 1
                If D(i).Anchors3(j).IsHelical Then
                    D(i).Anchors3(j).MyPile.GeneralType = Pile_Types.Drilled_Pile
                End If
            Next
        Next
        Exit Sub
    End If


    ' Otherwise every non-helical anchor's pile is reset to Reinforced_Concrete with index 0 and
    ' its plate positions are regenerated, which replaces whatever was read from XML for those
    ' fields.
    For i = 0 To D.GetUpperBound(0)
        For j = 0 To D(i).Anchors3.Count - 1
            If Not D(i).Anchors3(j).IsHelical Then
                D(i).Anchors3(j).MyPile.GeneralType = Pile_Types.Reinforced_Concrete
                D(i).Anchors3(j).MyPile.Index = 0
                D(i).Anchors3(j).MyPile.GeneratePlatePositions(True)
            End If
        Next
    Next

End Sub
''' <summary>
''' Any existing file is deleted first, ignoring failures such as the file not being there. A
''' standalone UTF-8 document is then written, with WriteProjectToXML supplying all the content
''' between the document start and end.
''' </summary>
Sub SaveXMLFileProject(ByVal myFile1 As String)
    Try
        My.Computer.FileSystem.DeleteFile(myFile1)
    Catch ex As Exception

    End Try

    Dim xWriter As Xml.XmlTextWriter = New Xml.XmlTextWriter(myFile1, System.Text.UTF8Encoding.UTF8)
    xWriter.WriteStartDocument(True)
    MOD_DesignSection.WriteProjectToXML(xWriter)
    With xWriter
        .WriteEndDocument()
        .Close()
    End With

End Sub

''' <summary>
''' Loads the whole file on every call and evaluates Path as XPath from the document root; if
''' nothing matches, an empty node list comes back.
''' </summary>
Public Function ReturnXmlNodeList(ByVal Xdoc As String, ByVal Path As String) As Xml.XmlNodeList 'this function accepts an input XML file and a path (xpath), finds the node of the path, and returns the value
    Dim xl2 As Xml.XmlNodeList
    Dim xDocx As Xml.XmlDocument = New Xml.XmlDocument()
    xDocx.Load(Xdoc)
    xl2 = xDocx.SelectNodes(Path)

    Return xl2
End Function
''' <summary>
''' Returns the same node list as the simpler overload. It also sets AttributeVal to the named
''' attribute of the first match, or to "" when nothing matches or the first match lacks that
''' attribute.
''' </summary>
Public Function ReturnXmlNodeList(ByVal Xdoc As String, ByVal Path As String, ByVal ReturnAttribute As String, ByRef AttributeVal As String) As Xml.XmlNodeList 'this function accepts an input XML file and a path (xpath), finds the node of the path, and returns the value of the associated attribute
    Dim DOC_Temp As New Xml.XmlDocument
    Dim DOC_Y As New Xml.XmlDocument
    DOC_Y.Load(Xdoc)
    Dim xl3 As Xml.XmlNodeList = DOC_Y.SelectNodes(Path)
    Dim xNTT As Xml.XmlNode

    DOC_Temp.Load(Xdoc)
    xNTT = DOC_Y.SelectSingleNode(Path)
    If xNTT IsNot Nothing Then
        If xNTT.Attributes(ReturnAttribute) IsNot Nothing Then
            AttributeVal = xNTT.Attributes(ReturnAttribute).Value
        Else
            AttributeVal = ""
        End If
    Else
        AttributeVal = ""
    End If

    Return xl3
End Function
''' <summary>
''' Reads the file line by line through legacy file number nFile and appends vbNewLine after each
''' line, so a file holding "a" and "b" gives "a" &amp; vbNewLine &amp; "b" &amp; vbNewLine. A
''' missing or empty file leaves the return value unset, so the caller gets Nothing.
''' </summary>
Function FileToString(ByRef MyFileToOpen As String, ByRef nFile As Integer) As String 'this function opens an external file and returns its content as string
    Dim myStrFile As String
    Dim sLine As String
    If My.Computer.FileSystem.FileExists(MyFileToOpen) = True Then
        Try
            ' If the open fails, nFile is closed and opened once more, which covers a handle still
            ' left open under that number.
            FileOpen(nFile, MyFileToOpen, OpenMode.Input)
        Catch ex As Exception
            FileClose(nFile)
            FileOpen(nFile, MyFileToOpen, OpenMode.Input)
        End Try

        Do Until EOF(nFile)

            sLine = LineInput(nFile)
            myStrFile = myStrFile & sLine & vbNewLine

        Loop

        Try
            FileClose(nFile)
        Catch ex As Exception

        End Try


    End If
    If myStrFile <> "" Then
        FileToString = myStrFile
    End If

End Function


''' <summary>
''' Projects whose version value v1 is above the threshold are returned unchanged. For older ones,
''' every stage of every design section has its SoilCode_Index remapped. The two tests cannot chain:
''' 36 becomes 39, and the second test does not fire because 39 is not 37.
''' </summary>
Public Sub CheckASloadCombOldVersion(ByRef v1 As Double)
    'This function checks under load combinations ASD for soilcode index of 36 and 37 to convert this to 39 and 40
    If v1 > 24000208 Then Exit Sub 'there was no suitable converted index prior this version

    Dim D As SummaryTableBuilder.DesignSection() = MOD_3D_Project.Project3D.DesignSections
    Dim LOA As StageListHelpers.StageSettings()


    Dim i As Integer
    Dim j As Integer

    For i = 0 To D.Length - 1
        LOA = D(i).Stages.ToArray()
        For j = 0 To LOA.Length - 1
            With LOA(j)
                If .SoilCode_Index = 36 Then
                    .SoilCode_Index = 39
                End If
                If .SoilCode_Index = 37 Then
                    .SoilCode_Index = 40
                End If
            End With
        Next
    Next

End Sub
''' <summary>
''' S is indexed (column, row). Row 0 holds column headings and column 0 holds row labels, so an
''' S(3,2) array gives three data columns from S(1..3,0) and two rows labelled S(0,1) and S(0,2).
''' When UpdateHeader is False, the grid must already have at least nColumn columns.
''' </summary>
Sub GenerateGridFromString(ByRef D As DataGridView, ByRef S As String(,), ByRef UpdateHeader As Boolean)
    Dim nColumn As Integer = S.GetUpperBound(0)
    Dim nRow As Integer = S.GetUpperBound(1)
    Dim i As Integer

    Dim j As Integer
    Dim sRowIndex As Integer
    D.Rows.Clear()

    If UpdateHeader Then
        D.Columns.Clear()

        For i = 0 To nColumn - 1 'first column is the y column
            D.Columns.Add("col" & CStr(i), S(i + 1, 0)) 'first cell is the column heading for the second column
            D.Columns.Item(i).Width = 60
            D.Columns(i).ReadOnly = True
            D.Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
        Next

    End If

    ' Rows.Add with a count throws when the count is below 1, so S needs at least one data row
    ' beyond the heading row.
    D.Rows.Add(nRow)
    D.AllowUserToAddRows = False
    D.AllowUserToDeleteRows = False

    For i = 1 To nRow
        sRowIndex = i - 1
        D.Rows(sRowIndex).HeaderCell.Value = S(0, i)
        For j = 1 To nColumn
            D.Item(j - 1, sRowIndex).Value = S(j, i)
        Next
    Next

End Sub

''' <summary>
''' Unlike the first overload, column 0 of S is shown as data, so S(3,2) gives four columns headed
''' S(0..3,0). Row headers are the sequence numbers 1, 2, … instead of S(0,i).
''' </summary>
Sub GenerateGridFromString(ByRef D As DataGridView, ByRef S As String(,), ByRef UpdateHeader As Boolean, ByVal OptNumberHeaderRow As Boolean)
    Dim nColumn As Integer = S.GetUpperBound(0)
    Dim nRow As Integer = S.GetUpperBound(1)
    Dim i As Integer

    Dim j As Integer
    Dim sRowIndex As Integer
    D.Rows.Clear()

    If UpdateHeader Then
        D.Columns.Clear()

        For i = 0 To nColumn 'first column is the y column
            D.Columns.Add("col" & CStr(i), S(i, 0)) 'first cell is the column heading for the second column
            D.Columns.Item(i).Width = 60
            D.Columns(i).ReadOnly = True
            D.Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
        Next

    End If

    D.Rows.Add(nRow)
    D.AllowUserToAddRows = False
    D.AllowUserToDeleteRows = False

    For i = 1 To nRow
        sRowIndex = i - 1
        D.Rows(sRowIndex).HeaderCell.Value = i
        For j = 0 To nColumn
            D.Item(j, sRowIndex).Value = S(j, i)
        Next
    Next

    D.RowHeadersWidth = 100
End Sub

''' <summary>
''' Builds every working folder under the user's documents folder joined with
''' TemporaryFilesDirectory, creates whichever ones are missing, and then publishes the paths to
''' module-level variables. An exception at any step shows a message box and skips every assignment
''' after it, including the published paths at the end.
''' </summary>
Sub ExamineTemporaryFileDirectory()
    Dim SavePath As String
    Dim FullpathCommon As String
    Dim B_dir As String = "Backup\" 'backup directory
    Dim S_dir As String = "ScratchFiles\" 'scratch directory
    Dim R_dir As String = "calcReport\" 'report directory
    ' This is the same literal as R_dir, so XML reports and routine reports share one folder.
    Dim RX_dir As String = "calcReport\" 'xml report directory
    Dim SE_dir As String = "Settings\" 'settings
    Dim DE_dir As String = "Default\" 'Default setting Directory
    ' GMSH and Cloud have no trailing backslash. Cloud gets one added when it is published to
    ' DXremoteCheck, but GMSHdirectory does not.
    Dim GMSH_dir As String = "GMSH" 'GMSH directory
    Dim Pysi4e_dir As String = "pyanalysis\" 'pySi4e directory
    Dim Lib_dir As String = "lib\"
    Dim CLO_dir As String = "Cloud"

    Try
        SavePath = FileUtilities.GetDeepEXDocumentsFolder() & "\" 'finds documents path ending with backslash \ (for win7)
        FullpathCommon = SavePath & TemporaryFilesDirectory 'This is the main directory with files which do not contain version
        FullTemporaryFilesDirectory = FullpathCommon 'Save variable
        B_dir = FullpathCommon & B_dir 'full backup directory
        R_dir = FullpathCommon & R_dir 'full report directory
        S_dir = FullpathCommon & S_dir ' full scratch directory
        RX_dir = FullpathCommon & RX_dir 'full xml report directory
        SE_dir = FullpathCommon & SE_dir 'full settings directory
        DE_dir = FullpathCommon & DE_dir
        GMSH_dir = FullpathCommon & GMSH_dir
        Pysi4e_dir = FullpathCommon & Pysi4e_dir 'pySi4e
        Lib_dir = FullpathCommon & Lib_dir
        CLO_dir = FullpathCommon & CLO_dir

        'first main directory

        If Not My.Computer.FileSystem.DirectoryExists(FullpathCommon) Then
            My.Computer.FileSystem.CreateDirectory(FullpathCommon)
            SavePath = SavePath
        End If

        'backup
        If Not My.Computer.FileSystem.DirectoryExists(B_dir) Then
            My.Computer.FileSystem.CreateDirectory(B_dir)
            SavePath = SavePath
        End If

        'create report directory (used for routine reports)
        If Not My.Computer.FileSystem.DirectoryExists(R_dir) Then
            My.Computer.FileSystem.CreateDirectory(R_dir)
            SavePath = SavePath
        End If

        'create Settings Directory
        If Not My.Computer.FileSystem.DirectoryExists(SE_dir) Then
            My.Computer.FileSystem.CreateDirectory(SE_dir)
            SavePath = SavePath
        End If
        'create Settings Directory
        If Not My.Computer.FileSystem.DirectoryExists(DE_dir) Then
            My.Computer.FileSystem.CreateDirectory(DE_dir)
            SavePath = SavePath
        End If

        'create GMSH directory
        If Not My.Computer.FileSystem.DirectoryExists(GMSH_dir) Then
            My.Computer.FileSystem.CreateDirectory(GMSH_dir)
        End If

        'create PySi4e main directory
        If Not My.Computer.FileSystem.DirectoryExists(Pysi4e_dir) Then
            My.Computer.FileSystem.CreateDirectory(Pysi4e_dir)
        End If

        'create scratch file directory
        If Not My.Computer.FileSystem.DirectoryExists(S_dir) Then
            My.Computer.FileSystem.CreateDirectory(S_dir)
            ' The log base path is set in both branches, so logging goes to the scratch folder
            ' whether or not the folder was just created.
            FileUtilities.DefaultLog.BasePath = S_dir
            SavePath = SavePath
        Else
            FileUtilities.DefaultLog.BasePath = S_dir
        End If

        'create Lib Directory
        If Not My.Computer.FileSystem.DirectoryExists(Lib_dir) Then
            ' The tcl8.6 subfolder and the init.tcl copy from the install folder are made only
            ' when lib itself is missing; an existing lib folder is left as it is. A failed copy
            ' jumps to the catch and skips the path assignments below.
            My.Computer.FileSystem.CreateDirectory(Lib_dir)
            Lib_dir += "tcl8.6\"
            My.Computer.FileSystem.CreateDirectory(Lib_dir)
            Dim InitFileparentFolder As String = ParentDirectory & "lib\tcl8.6\init.tcl"
            Dim InitfileDest As String = Lib_dir & "init.tcl"

            My.Computer.FileSystem.CopyFile(InitFileparentFolder, InitfileDest)

        End If

        If Not My.Computer.FileSystem.DirectoryExists(CLO_dir) Then
            My.Computer.FileSystem.CreateDirectory(CLO_dir)
        End If

        ' These assignments run only after every folder step above has succeeded.
        BackUp_Directory = B_dir
        XMLcalcDirectory = RX_dir
        GMSHdirectory = GMSH_dir
        OpenSeesDIR = Pysi4e_dir
        graphics3dDIR = FullpathCommon
        DXremoteCheck.GeneralDirectory = CLO_dir & "\"


    Catch ex As Exception
        MsgBox("Error with temporary directory" & vbNewLine & ex.ToString, MsgBoxStyle.OkOnly, MyProgName & ": Error")
    End Try
    '/TemporaryFiles/ScratchFiles
End Sub

''' <summary>
''' Copies TXTdata\Default.xml from the install folder into the Settings folder only when no copy is
''' there yet, so an existing file is left untouched. Copy errors are ignored. It relies on
''' FullTemporaryFilesDirectory having been set by ExamineTemporaryFileDirectory.
''' </summary>
Sub CopyDefaultSettingsToDocFolder()
    Dim sCadm As String
    Dim sPath As String
    Dim settingsPath As String

    sPath = FullTemporaryFilesDirectory & "Settings\Default.xml"

    'path of XML files
    settingsPath = ParentDirectory & "TXTdata\Default.xml"

    If Not My.Computer.FileSystem.FileExists(sPath) Then
        Try
            sCadm = ParentDirectory & "TXTdata\Default.xml"
            My.Computer.FileSystem.CopyFile(sCadm, sPath)
            settingsPath = sPath
        Catch ex As Exception

        End Try
    Else
        settingsPath = sPath
    End If

End Sub
''' <summary>
''' Maps CountryCase to a unit case, a soil-code case and a steel-size case. It first resets the
''' Canadian steel database flag, so only case 1 leaves that flag True. An unlisted CountryCase
''' keeps the defaults: UnitCase 2, SoilCase 0, SteelCase -1. For example, CountryCase 1 gives
''' SoilCase 10 and SteelCase 1, and UnitCase stays 2.
''' </summary>
Sub GetFirstCountrySettings(ByVal CountryCase As Integer, ByRef OptModifyUnits As Boolean)
    Dim UnitCase As Integer = 2     'Units Case (1) Metric; (2) USA
    Dim SoilCase As Integer = 0     'soil code: (-1) Any other ; (0= USA AISC;  1= Canada; 2= ArmeAuguste; 3= Germany; 4=France; 5=Spain; 
    '6=Taiwan; 7=FHWA USA Code; 8= Italy CNR (Consiglio Nazionale delle Ricerche); 9= Canada OFFSHORE; 10 JTG3362; 11= TRB)
    Dim SteelCase As Integer = -1   'steel design case: (0) USA AISC LRFD, (1) USA AISCASD, (2) Canada, (3)Italy, (4) Eurocode (not completed)
    Dim PC As Boolean = True
    'Take the following actions based on code type:

    UnitConversions.ReadCanadianSteelMemberDatabase = False

    'carry modifications
    Select Case CountryCase
        ' Case -1 sets every case to -1, so units, soil settings and steel sizes are all left
        ' unchanged.
        Case Is = -1
            'this is any other countru
            SoilCase = -1
            UnitCase = -1
        Case Is = 0
            UnitCase = 1
            SoilCase = 10
            SteelCase = 1

        Case Is = 1
            'Canada
            SoilCase = 10
            SteelCase = 1
            UnitConversions.ReadCanadianSteelMemberDatabase = True

        Case Is = 2
            SoilCase = 0
            SteelCase = 2
            PC = True
            '=============================================================
        Case Is = 3
            SoilCase = 6
            SteelCase = 2
            PC = True

        Case Is = 4
            SoilCase = 7
            SteelCase = 2
            PC = True
        Case Is = 5
            SoilCase = 3
            SteelCase = 2
            PC = True

        Case Is = 6
            SoilCase = 9
            SteelCase = 2
            PC = True

        Case Is = 7
            SoilCase = 5
            SteelCase = 2
        Case Is = 8
            SoilCase = 8
            SteelCase = 2
        Case Is = 9
            SoilCase = 5
            SteelCase = 3
        Case Is = 10
            SoilCase = 5
            SteelCase = 4
        Case Is = 11 ' TRB
            SoilCase = 11 'TRB
            SteelCase = 5
        Case Is = 12
            SoilCase = 12
            SteelCase = 3
        Case Is = 13
            SoilCase = 13
            SteelCase = 2
    End Select

    If OptModifyUnits = True Then
        If UnitCase > 0 Then
            ' Units are converted only when the project's system differs from the target, and both
            ' are passed zero-based. A project in UnitSystem 2 with CountryCase 0 converts from
            ' index 1 to index 0.
            If MOD_3D_Project.GeneralInfo().UnitSystem <> UnitCase Then
                ModMain.ModifyUnitsNew(MOD_3D_Project.GeneralInfo().UnitSystem - 1, UnitCase - 1, UnitConvert, True, MOD_3D_Project.DesignSections, True)
            End If

        End If
    End If

    If SoilCase >= 0 Then
        ' SoilCase indexes CodeModes directly, so CodeModes needs an entry for every SoilCase used
        ' here, up to 13.
        Dim D1 As SoilCodeDefaults.GeneralCodeMode = SoilCodeDefaults.CodeModes(SoilCase)
        D1.PassCodeSettings(MOD_3D_Project.DesignSections, PC, SoilCodeDefaults.CodeModes(SoilCase))
    End If

    If SteelCase >= 0 Then
        ' Every design section gets the same SizeStandard.
        For i As Integer = 0 To MOD_3D_Project.DesignSections.GetUpperBound(0)
            MOD_3D_Project.DesignSections(i).SizeStandard = SteelCase
        Next
    End If

    ' Both rebar tables are rebuilt for the current unit system, which already reflects any
    ' conversion done above.
    MOD_Concrete.SetUpUSrebars(MOD_Concrete.Rebars, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
    MOD_Concrete.SetUpMETRICrebars(MOD_Concrete.Rebars, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)

End Sub
''' <summary>
''' Writes the upper bound as "Points", so an empty list writes -1 and an item-free element. A list
''' of "a" and "b" writes Points=1, then Point elements with IDs 0 and 1 holding the values.
''' </summary>
Sub WriteStringListToXML(ByRef x As Xml.XmlWriter, ByRef GenName As String, ByRef B As List(Of String), ByRef ID As String)
    x.WriteStartElement(GenName)
    x.WriteAttributeString("ID", ID)

    Dim sz As Integer = B.Count - 1

    x.WriteElementString("Points", CStr(sz))
    If sz < 0 Then
        x.WriteEndElement() 'Element
        Exit Sub
    End If

    For i As Integer = 0 To sz
        x.WriteStartElement("Point")
        x.WriteAttributeString("ID", CStr(i))
        x.WriteElementString("Value", B(i))
        x.WriteEndElement() 'Point
    Next

    x.WriteEndElement() 'Element

End Sub
''' <summary>
''' Clears B, then appends each Point's Value text in document order; the Points count and the ID
''' attributes do not decide where values go. B must already exist, and an ID that is not an integer
''' makes CInt throw.
''' </summary>
Sub ReadStringListFromXML(ByRef xL As Xml.XmlNode, ByRef B As List(Of String))
    B.Clear()
    For Each dumID As Xml.XmlNode In xL.ChildNodes
        Dim sh As String = dumID.LocalName
        Select Case sh
            Case Is = "Points"
                Dim nPoints As Integer = CInt(dumID.InnerText)
            Case Is = "Point"
                Dim ID As Integer = CInt(dumID.Attributes("ID").InnerText)
                For Each dumCh2 As Xml.XmlNode In dumID.ChildNodes
                    If dumCh2.LocalName = "Value" Then
                        Dim myString As String = dumCh2.InnerText
                        B.Add(myString)
                    End If
                Next
        End Select
    Next

End Sub

End Module
