Imports System.Xml

Partial Friend Module SteelBeamXml

    Public Const Two As Integer = 2
    Public Const Three As Integer = 3
    Public Const Four As Integer = 4
    Public Const Five As Integer = 5
    Public Const Six As Integer = 6
    Public Const Seven As Integer = 7
    Public Const Eight As Integer = 8
    Public Const Nine As Integer = 9
    Public Const Ten As Integer = 10
    Public Const One_Constant As Double = 1
    Public Const Zero_Point_Thirteen_Constant As Double = 0.13
    ' Below this a slenderness limit counts as none (the tolerance sLineEquation uses).
    Public Const ZERO_TOLERANCE As Double = 0.0000001

    ''' <summary>
    ''' Shared by the two array readers, which both read on file number 1. Each waits while it is
    ''' True, sets it after its open succeeds and clears it after closing.
    ''' UpdateBeamListFromDataBase does not use it.
    ''' </summary>
    Public IsFileBusy As Boolean
    ' The steel beam database files (in ProjectFolder) that UpdateBeamListFromDataBase reads: the
    ' standard one, and for standard 1 in transient (seismic) mode the seismic one, as the array
    ' reader above picks them.
    Public Const DernierAxcelFichrierCréé As String = "NonSeismicSteelBeamDatabase.STDX"
    Public Const DernierAxcelFichrierCréé_TRANSIENT As String = "SeismicSteelBeamDatabase.STDX"

    ''' <summary>
    ''' Builds the same five parallel arrays as UpdateBeamListFromDataBase_ARRAY and adds a KL/r
    ''' filter: when MaxKL_R is above ZERO_TOLERANCE, a row is dropped if the scaled slenderness
    ''' about either axis exceeds it. ExcludeCompact does two jobs: it chooses the factor in that
    ''' scaling, and it is the 1-based unit index that kept rows are converted to. The arrays start
    ''' as Nothing and stay so when no row is kept.
    ''' </summary>
    Sub UpdateBeamListFromDataBase_ARRAY_WithBeamCheckAndKLR(ByRef BeamDES() As String, ByRef dblBeamD() As Double, ByRef dblBeamW() As Double, ByRef dblBeamSxx() As Double,
                                            ByRef BeamStandard() As Integer, ByRef TargetStandard As Integer,
                                            ByRef UserDefinedOptions As Boolean, ByRef AngSource As Integer,
                                            ByRef ExcludeCompact As Integer, ByVal IsSeismic As Boolean, ByRef Input_Object As BeamCheckData, ByRef MaxKL_R As Double,
                                            Optional ByVal lstUnifiedSteel As List(Of Double) = Nothing)
        'This subroutine updates the list of beam sections based on the steel section database

        Dim FileLine, BeamPath As String
        Dim aa() As String

        Dim MyBeam As SteelBeamSection
        Dim FileNumBeam As Boolean
        Dim tmpStandard As Integer
        Dim nCount As Integer = -1
        Dim errRead As Boolean = False
        Dim System_Number As Integer
        Dim MyPath_Length As String

        ' The same two files as the DernierAxcelFichrierCréé constants, with the seismic one used
        ' only for TargetStandard 1 with IsSeismic.
        BeamPath = ProjectFolder & "NonSeismicSteelBeamDatabase.STDX"
        If TargetStandard = 1 And IsSeismic Then BeamPath = ProjectFolder & "SeismicSteelBeamDatabase.STDX"
        Dim BeamIndex1 As Integer = -1
        MyBeam = New SteelBeamSection

        ' UserDefinedOptions with ExcludeCompact 1 gives Fy4070_comp, no UserDefinedOptions with
        ' ExcludeCompact other than 1 gives Fy50, and the two remaining combinations keep Fy4070.
        Dim allowableWebSlenderness As Double = Fy4070

        If UserDefinedOptions Then
            If ExcludeCompact = 1 Then
                allowableWebSlenderness = Fy4070_comp
            End If
        Else
            If ExcludeCompact <> 1 Then
                allowableWebSlenderness = Fy50
            End If
        End If

        BeamDES = Nothing : dblBeamD = Nothing : dblBeamW = Nothing : dblBeamSxx = Nothing : BeamStandard = Nothing
        Try
            System_Number = 1

            ' The same busy wait, close and unlimited open retry as in
            ' UpdateBeamListFromDataBase_ARRAY, on the same file number 1.
            While IsFileBusy = True
                UnitConversions.Wait(25)
            End While
            Try
                FileClose(System_Number)
            Catch ex As Exception

            End Try
            Do
                Try
                    FileOpen(System_Number, BeamPath, OpenMode.Input) 'Open as Input and defined as system_number
                    Exit Do
                Catch ex As Exception
                    UnitConversions.Wait(25)
                End Try
            Loop


            IsFileBusy = True

            Do Until EOF(System_Number)
                BeamIndex1 = BeamIndex1 + 1 'Sets a counter for each row in the file
                FileLine = LineInput(System_Number) 'Reads each line in the text file
                ' BeamIndex1 is 0 for the first line, so the first three lines are skipped as
                ' headers.
                If BeamIndex1 < 3 Then Continue Do 'Skip header lines
                '========================
                MyPath_Length = ""
                UnitConversions.Smart_DecimalStringReplace(FileLine, MyPath_Length)
                ' aa holds the columns split on ChrW(20). Only rows with more than 16 columns are
                ' read, but columns up to index 66 are used, so a row with 17 to 66 columns throws
                ' and the outer Catch ends the read with the entries kept so far.
                aa = FileLine.Split(ChrW(20))

                If aa.GetUpperBound(0) > 15 Then
                    MyBeam.DES = aa(0)
                    MyBeam.Section = aa(0)
                    ' Text cells go straight into numeric fields through VB's implicit conversion;
                    ' a cell that will not parse throws and ends the read the same way.
                    MyBeam.W = aa(1)

                    MyBeam.Standard = aa(3)
                    ' tmpStandard is column 2, the row's unit index, which decides the conversion
                    ' below.
                    tmpStandard = CInt(aa(2))

                    MyBeam.Type = 0

                    ' Only "=0" or "=1" in column 15 gives Type 2; any other value stays Type 0.
                    If aa(15) = "=0" Then
                        MyBeam.Type = 2
                    End If
                    If aa(15) = "=1" Then
                        MyBeam.Type = 2
                    End If
                    MyBeam.A = aa(16)
                    MyBeam.D = aa(17)
                    MyBeam.bf = aa(18)
                    MyBeam.tw = aa(19)
                    MyBeam.tf = aa(20)
                    MyBeam.k = aa(21)
                    MyBeam.T = MyBeam.D - 2 * MyBeam.k
                    MyBeam.Ixx = aa(22)
                    MyBeam.Zxx = aa(23)
                    MyBeam.Sxx = aa(24)
                    MyBeam.rX = aa(25)
                    MyBeam.Iyy = aa(26)
                    MyBeam.Zyy = aa(27)
                    MyBeam.Syy = aa(28)
                    MyBeam.rY = aa(14)

                    Dim xpr As Double = MyBeam.Iyy
                    Dim twt As Double = MyBeam.tw
                    Dim hC As Double = MyBeam.D
                    Dim kl As Double = MyBeam.k
                    Dim AA_ As Double = MyBeam.A
                    ' hL is D - 2k, the same clear depth stored in T above.
                    Dim hL As Double = hC - 2 * kl
                    MyBeam.rT = Math.Round(StrutFunctions.rT_Beam(xpr, AA_, twt, hL, hC, kl), 3)
                    MyBeam.J = aa(66)
                    MyBeam.Cw = aa(42)

                    FileNumBeam = False
                    'test shape 
                    If AngSource = 1 AndAlso MyBeam.Type = 0 Then FileNumBeam = True
                    If AngSource = -1 AndAlso MyBeam.Type = 2 Then FileNumBeam = True


                    If TargetStandard <> 0 Then
                        If MyBeam.Standard <> TargetStandard Then
                            FileNumBeam = False
                        End If
                    End If
                    ' The filter runs only when MaxKL_R is above ZERO_TOLERANCE. Cb is 0.13, or 1
                    ' with UserDefinedOptions. With Cb 0.13, Lx × Kx = 200 and rX = 4, lrb1 is 6.5
                    ' times allowableWebSlenderness, and the row is dropped when that or the
                    ' matching y-axis value exceeds MaxKL_R. An rX or rY of 0 with a positive
                    ' numerator gives an infinite ratio, which also drops the row.
                    If MaxKL_R > ZERO_TOLERANCE Then

                        Dim Cb = Zero_Point_Thirteen_Constant
                        If UserDefinedOptions Then
                            Cb = One_Constant
                        End If
                        Dim lrb1 As Double = allowableWebSlenderness * Input_Object.Lx * Input_Object.Kx * Cb / MyBeam.rX
                        Dim lrb2 As Double = allowableWebSlenderness * Input_Object.Ly * Input_Object.Ky * Cb / MyBeam.rY

                        If lrb1 > MaxKL_R Then FileNumBeam = False
                        If lrb2 > MaxKL_R Then FileNumBeam = False

                    End If

                    If FileNumBeam = True Then
                        ' Converts only when the row's unit index differs from ExcludeCompact,
                        ' from MaterialTable(tmpStandard - 1) to MaterialTable(ExcludeCompact -
                        ' 1).
                        If ExcludeCompact <> tmpStandard Then
                            Call ModifyUnits_SteelBeam(MyBeam, UnitConversions.DetermineUnitConvertor(MaterialTable(tmpStandard - 1), MaterialTable(ExcludeCompact - 1)), False)
                        End If
                        ' The same size rule as the other reader: sqrt(D² + bf²) must be below
                        ' some entry of lstUnifiedSteel, and an empty list keeps nothing.
                        Dim IsInColumn As Boolean = False

                        'Obey Unified Steel Table
                        If IsNothing(lstUnifiedSteel) Then
                            IsInColumn = True
                        Else
                            Dim beamOD As Double = Math.Sqrt(MyBeam.D ^ 2 + MyBeam.bf ^ 2)
                            For x = 0 To lstUnifiedSteel.Count - 1
                                If beamOD < lstUnifiedSteel(x) Then
                                    IsInColumn = True
                                    Exit For
                                End If
                            Next
                        End If
                        If IsInColumn Then
                            nCount = nCount + 1
                            ' One ReDim Preserve grows all five arrays, so entry nCount of each
                            ' belongs to this section.
                            ReDim Preserve BeamDES(nCount), dblBeamD(nCount), dblBeamW(nCount), dblBeamSxx(nCount), BeamStandard(nCount)
                            BeamDES(nCount) = MyBeam.DES
                            dblBeamD(nCount) = MyBeam.D
                            dblBeamW(nCount) = MyBeam.W
                            dblBeamSxx(nCount) = MyBeam.Sxx
                            BeamStandard(nCount) = MyBeam.Standard
                        End If
                    End If
                End If
            Loop

        Catch ex As Exception


        End Try
        ' The close and the flag reset sit after the Try, so both run whether or not the read
        ' threw.
        Try
            FileClose(System_Number)
        Catch ex As Exception
        End Try

        IsFileBusy = False

    End Sub

    ''' <summary>
    ''' Adds one label per line of pipedb.txt in ProjectFolder to the late-bound Mydata.Items. No
    ''' header lines are skipped, the separator is the first character of Sep, and column 1 is a
    ''' unit index filtered against System_units.
    ''' </summary>
    Sub UpdatePipeListFromDB(ByRef Sep As String, ByRef Mydata As Object, ByRef System_units As Integer)

        Dim delimiter As Integer
        Dim aa(), FileLine As String
        Dim System_Number As Integer
        Dim FL As String
        Dim errRead As Integer
        Dim PipePath As String = ProjectFolder & "pipedb.txt"

        Try
            System_Number = 1
            PipePath = ProjectFolder
            PipePath += "pipedb.txt"
            Try
                ' If the first open fails, number 1 is closed and the open is tried once more; a
                ' second failure goes to the outer Catch.
                FileOpen(System_Number, PipePath, OpenMode.Input) 'Open input file
            Catch ex As Exception
                FileClose(System_Number)
                FileOpen(System_Number, PipePath, OpenMode.Input)
            End Try
            Do Until EOF(System_Number)
                FileLine = LineInput(System_Number)
                UnitConversions.Smart_DecimalStringReplace(FileLine, "")
                aa = FileLine.Split(CChar(Sep))
                FL = aa(0)
                delimiter = CInt(aa(1))
                ' The label is column 0, then column 3, "x" and column 2: P, 4 and 0.25 in columns
                ' 0, 3 and 2 give "P4x0.25". Only a line with exactly 16 columns and a non-empty
                ' column 15 gets "-XS" and that column appended.
                FL = FL + aa(3)
                FL = FL & "x" & aa(2)
                If aa.GetUpperBound(0) = 15 Then
                    If aa(15) <> "" Then
                        FL = FL & "-XS" & aa(15) & ""
                    End If
                End If
                ' System_units 0 lists every line. Otherwise a line is listed when its column 1
                ' equals System_units, and lines with 3 in column 1 are also listed under
                ' System_units 2.
                If System_units = 0 Or System_units = delimiter Then
                    Mydata.Items.Add(FL)
                End If
                If delimiter = 3 And System_units = 2 Then
                    Mydata.Items.Add(FL)
                End If
            Loop

        Catch ex As Exception
            If errRead = 0 Then
                ' Any exception, whether from the open or from a short or non-numeric line, stops
                ' the read with the items already added and shows this message with the path.
                MsgBox("Error Reading data from the database file: " & PipePath, vbOKOnly)
            End If
        Finally
            FileClose(System_Number)
        End Try

    End Sub

    ''' <summary>
    ''' Writes one element named ParentNodeName ("SteelBeamSection" by default), with a Name
    ''' attribute set to nodeName and one child element per field, then closes it, so the writer's
    ''' nesting is back where it was. Several element names differ from the field names (DES as
    ''' DESCRIPTION, Name as Align_Name, Section as Shape_Name, k as K), and any reader has to use
    ''' them. Numbers and booleans go through CStr, which formats with the current culture.
    ''' </summary>
    Sub SteelBeamToXML(ByRef myWriter As XmlWriter, ByRef nodeName As String, ByRef myBeam As SteelBeamSection, Optional ByRef ParentNodeName As String = "SteelBeamSection")
        myWriter.WriteStartElement(ParentNodeName)
        myWriter.WriteAttributeString("Name", nodeName)
        myWriter.WriteElementString("DESCRIPTION", myBeam.DES)
        myWriter.WriteElementString("Align_Name", myBeam.Name)
        myWriter.WriteElementString("Shape_Name", myBeam.Section)
        myWriter.WriteElementString("Type", CStr(myBeam.Type))
        myWriter.WriteElementString("IsCustom", CStr(myBeam.IsCustom))
        myWriter.WriteElementString("IsComposite", CStr(myBeam.IsComposite))
        myWriter.WriteElementString("WebIsCompact", CStr(myBeam.WebIsCompact))
        myWriter.WriteElementString("WebIsCompactB", CStr(myBeam.WebIsCompactB))
        myWriter.WriteElementString("FlangeIsCompact", CStr(myBeam.FlangeIsCompact))
        myWriter.WriteElementString("FlangeIsCompactB", CStr(myBeam.FlangeIsCompactB))
        ' ToArgb packs alpha, red, green and blue into one signed integer, written in decimal;
        ' opaque red, for instance, is -65536.
        myWriter.WriteElementString("MyColor", myBeam.MyColor.ToArgb.ToString)
        myWriter.WriteElementString("Rotation", CStr(myBeam.Rotation))
        myWriter.WriteElementString("IsFlat", CStr(myBeam.IsFlat))
        myWriter.WriteElementString("E", CStr(myBeam.E))
        myWriter.WriteElementString("Ixx", CStr(myBeam.Ixx))
        myWriter.WriteElementString("Iyy", CStr(myBeam.Iyy))
        myWriter.WriteElementString("Sxx", CStr(myBeam.Sxx))
        myWriter.WriteElementString("Syy", CStr(myBeam.Syy))
        myWriter.WriteElementString("A", CStr(myBeam.A))
        myWriter.WriteElementString("D", CStr(myBeam.D))
        myWriter.WriteElementString("tP", CStr(myBeam.tP))
        myWriter.WriteElementString("bf", CStr(myBeam.bf))
        myWriter.WriteElementString("tf", CStr(myBeam.tf))
        myWriter.WriteElementString("tw", CStr(myBeam.tw))
        myWriter.WriteElementString("T", CStr(myBeam.T))
        myWriter.WriteElementString("K", CStr(myBeam.k))
        myWriter.WriteElementString("Fy", CStr(myBeam.Fy))
        myWriter.WriteElementString("Fall", CStr(myBeam.Fall))
        myWriter.WriteElementString("Fmax", CStr(myBeam.Fmax))
        myWriter.WriteElementString("rX", CStr(myBeam.rX))
        myWriter.WriteElementString("rY", CStr(myBeam.rY))
        myWriter.WriteElementString("rT", CStr(myBeam.rT))
        myWriter.WriteElementString("J", CStr(myBeam.J))
        myWriter.WriteElementString("W", CStr(myBeam.W))
        myWriter.WriteElementString("Cw", CStr(myBeam.Cw))
        myWriter.WriteElementString("Zxx", CStr(myBeam.Zxx))
        myWriter.WriteElementString("Zyy", CStr(myBeam.Zyy))
        myWriter.WriteElementString("Standard", CStr(myBeam.Standard))
        myWriter.WriteElementString("IsWelded", CStr(myBeam.IsWelded))
        myWriter.WriteElementString("IsColdFormed", CStr(myBeam.IsColdFormed))
        myWriter.WriteEndElement()

    End Sub

End Module
