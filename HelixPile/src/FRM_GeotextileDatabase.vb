' Shows a modal dialog that lists the geotextile .dat files in the project's database folder. It
' loads the selected file's header fields and its tab-separated product rows into a grid, and on
' OK copies the chosen row into public fields, converting the units when the project's unit system
' is above 2. The parameterless constructor fills the file list, labels the columns, selects the
' first file (which loads it through the selection handler) and then blocks in ShowDialog. Callers
' then read PassValues and the public fields, or call PassToGeotextile.
Imports System.IO
Public Class FRM_GeotextileDatabase

    Public SampleLength As Double
    Public SampleWidth As Double
    Public UnitWeight As Double
    Public MyName As String
    Public Polymer As String
    Public Strain As Double
    Public Creep As Double
    Public LongTermStrength As Double
    Public TensileStrength As Double

    ''' <summary>
    ''' Set to True only by the OK handler once a row is taken; Cancel leaves it as it was.
    ''' </summary>
    Public PassValues As Boolean
    ''' <summary>
    ''' The index of each entry matches the FileList item index because both are filled in the same
    ''' loop, and the selection handler relies on this.
    ''' </summary>
    Dim MyFiles As FileInfo()

    ''' <summary>
    ''' Only localises the form and registers its controls in the XML document; it does not fill the
    ''' lists or show the form.
    ''' </summary>
    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)
        InitializeComponent()
        Call InitFormLocale()
        Call FormLocalizer.AddControlFormToXml(Me, xDoc, node)
    End Sub

    Public Sub New()

        InitializeComponent()
        Call InitFormLocale()
        Call UpdateManList()
        Call UpdateUnits()
        FileList.SelectedIndex = 0

        ' Blocks until OK or Cancel hides the form, so the constructor returns only after the user
        ' has chosen.
        Me.ShowDialog()
    End Sub

    Private Sub UpdateManList()
        Dim FilesPath As String = UnitConversions.ProjectFolder & "database"

        Dim di As DirectoryInfo = New System.IO.DirectoryInfo(FilesPath)

        MyFiles = di.GetFiles("*.dat")
        Dim MyFilename As String

        For i = 0 To MyFiles.Length - 1
            MyFilename = MyFiles(i).Name

            ' Drops the four-character ".dat" extension, so "abc.dat" is listed as "abc".
            MyFilename = MyFilename.Substring(0, MyFilename.Length - 4)

            FileList.Items.Add(MyFilename)
        Next

    End Sub


    Private Sub BTNCancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.Hide()
    End Sub

    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles OkButton.Click

        If ResultsGrid.CurrentRow Is Nothing Then Exit Sub
        Dim seln As Integer = ResultsGrid.CurrentRow.Index


        If seln >= 0 Then
            PassValues = True


            ' The grid columns are, in order: name, length, width, unit weight, polymer, strain,
            ' creep, long-term strength and tensile strength. Each cell value is converted
            ' implicitly to the field's type.
            MyName = ResultsGrid.Item(0, seln).Value

            SampleLength = ResultsGrid.Item(1, seln).Value
            SampleWidth = ResultsGrid.Item(2, seln).Value
            UnitWeight = ResultsGrid.Item(3, seln).Value

            Polymer = ResultsGrid.Item(4, seln).Value
            Strain = ResultsGrid.Item(5, seln).Value
            Creep = ResultsGrid.Item(6, seln).Value
            LongTermStrength = ResultsGrid.Item(7, seln).Value
            TensileStrength = ResultsGrid.Item(8, seln).Value

            'Now do conversion if necessary

            If CountryLookup.Project3D.GeneralInfo.UnitSystem > 2 Then
                ' Builds a converter from MaterialTable(1) to the table for the project's unit
                ' system; for unit system 3 the target is MaterialTable(2). Strain and polymer are
                ' left unconverted.
                Dim c As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(1), UnitConversions.MaterialTable(CountryLookup.Project3D.GeneralInfo.UnitSystem - 1))
                SampleLength *= c.L
                SampleWidth *= c.L
                UnitWeight *= c.SectionModulus

                Creep *= (c.PoissonRatio / c.L)
                LongTermStrength *= (c.PoissonRatio / c.L)
                TensileStrength *= (c.PoissonRatio / c.L)

                ' Rounds to three decimals, so 1.23456 becomes 1.235.
                SampleLength = Math.Round(SampleLength, 3)
                SampleWidth = Math.Round(SampleWidth, 3)
                UnitWeight = Math.Round(UnitWeight, 3)
                Creep = Math.Round(Creep, 3)
                LongTermStrength = Math.Round(LongTermStrength, 3)
                TensileStrength = Math.Round(TensileStrength, 3)

            End If

            Me.Hide()
        End If


    End Sub

    ''' <summary>
    ''' Any load error is swallowed, which leaves the grid partly filled or unchanged.
    ''' </summary>
    Private Sub LST_SelectedIndexChanged(sender As Object, e As EventArgs) Handles FileList.SelectedIndexChanged
        Try
            Dim seln As Integer = FileList.SelectedIndex
            If seln >= 0 Then

                Dim MyFile As String = MyFiles(seln).FullName
                PopulateFromDatabase(MyFile)
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Appends to the existing header text, so each call adds another suffix. Unit system 2 and
    ''' above get metric labels. Unit system 1 gets imperial labels to match the values that
    ''' PopulateFromDatabase converts.
    ''' </summary>
    Public Sub UpdateUnits()


        If CountryLookup.Project3D.GeneralInfo.UnitSystem >= 2 Then
            ResultsGrid.Columns.Item(1).HeaderText = ResultsGrid.Columns.Item(1).HeaderText & " (m)"
            ResultsGrid.Columns.Item(2).HeaderText = ResultsGrid.Columns.Item(2).HeaderText & " (m)"
            ResultsGrid.Columns.Item(3).HeaderText = ResultsGrid.Columns.Item(3).HeaderText & " (Kn/m2)"
            ResultsGrid.Columns.Item(5).HeaderText = ResultsGrid.Columns.Item(5).HeaderText & " (%)"
            ResultsGrid.Columns.Item(6).HeaderText = ResultsGrid.Columns.Item(6).HeaderText & " (m/m)"
            ResultsGrid.Columns.Item(7).HeaderText = ResultsGrid.Columns.Item(7).HeaderText & " (m/m)"
            ResultsGrid.Columns.Item(8).HeaderText = ResultsGrid.Columns.Item(8).HeaderText & " (m/m)"


        Else

            ResultsGrid.Columns.Item(1).HeaderText = ResultsGrid.Columns.Item(1).HeaderText & " (ft)"
            ResultsGrid.Columns.Item(2).HeaderText = ResultsGrid.Columns.Item(2).HeaderText & " (ft)"
            ResultsGrid.Columns.Item(3).HeaderText = ResultsGrid.Columns.Item(3).HeaderText & " (kips/ft2)"
            ResultsGrid.Columns.Item(5).HeaderText = ResultsGrid.Columns.Item(5).HeaderText & " (%)"
            ResultsGrid.Columns.Item(6).HeaderText = ResultsGrid.Columns.Item(6).HeaderText & " (in/in)"
            ResultsGrid.Columns.Item(7).HeaderText = ResultsGrid.Columns.Item(7).HeaderText & " (in/in)"
            ResultsGrid.Columns.Item(8).HeaderText = ResultsGrid.Columns.Item(8).HeaderText & " (in/in)"


        End If


    End Sub
    Public Sub PopulateFromDatabase(ByRef S1 As String)
        ' Uses file number 33. Closing it first releases a handle that an earlier failed read may
        ' have left open.
        Dim RD As Integer = 33

        Try
            FileClose({RD})

            FileOpen(RD, S1, OpenMode.Input)

            Dim s As String, Field As String, L1 As Integer


            ' Each of the first four lines holds a label, a tab and a value. The first read skips
            ' the label up to the tab, and the second takes the value up to the carriage return.
            Call UnitConversions.ReadFileLineAndResetN(s, RD, L1)
            Field = UnitConversions.GetTextToCharNew(s, L1, vbTab)
            Field = UnitConversions.GetTextToCharNew(s, L1, vbCr)

            SampleIdBox.Text = Field

            Call UnitConversions.ReadFileLineAndResetN(s, RD, L1)
            Field = UnitConversions.GetTextToCharNew(s, L1, vbTab)
            Field = UnitConversions.GetTextToCharNew(s, L1, vbCr)

            ManufacturerBox.Text = Field

            Call UnitConversions.ReadFileLineAndResetN(s, RD, L1)
            Field = UnitConversions.GetTextToCharNew(s, L1, vbTab)
            Field = UnitConversions.GetTextToCharNew(s, L1, vbCr)

            DateBox.Text = Field

            Call UnitConversions.ReadFileLineAndResetN(s, RD, L1)
            Field = UnitConversions.GetTextToCharNew(s, L1, vbTab)
            Field = UnitConversions.GetTextToCharNew(s, L1, vbCr)

            CommentBox.Text = Field


            ' Reads the fifth line, which holds the column titles, and discards it.
            Call UnitConversions.ReadFileLineAndResetN(s, RD, L1)

            'This is the title line

            ResultsGrid.Rows.Clear()

            ' The converter runs from MaterialTable(1) to MaterialTable(0) and is built once
            ' outside the loop. Creep and both strengths share the factor PoissonRatio / L.
            Dim c As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(1), UnitConversions.MaterialTable(0))

            Dim Creepconv, lconv, Sconv As Double
            Creepconv = (c.PoissonRatio / c.L)
            lconv = c.L
            Sconv = c.SectionModulus

            Dim VT(8) As String, Val As Double
            Do Until EOF(RD)

                Call UnitConversions.ReadFileLineAndResetN(s, RD, L1)

                ' Starts each row at position 0 and splits it into nine fields: eight end at a tab
                ' and the last ends at the carriage return.
                L1 = 0

                VT(0) = UnitConversions.GetTextToCharNew(s, L1, vbTab)
                VT(1) = UnitConversions.GetTextToCharNew(s, L1, vbTab)
                VT(2) = UnitConversions.GetTextToCharNew(s, L1, vbTab)
                VT(3) = UnitConversions.GetTextToCharNew(s, L1, vbTab)
                VT(4) = UnitConversions.GetTextToCharNew(s, L1, vbTab)

                VT(5) = UnitConversions.GetTextToCharNew(s, L1, vbTab)
                VT(6) = UnitConversions.GetTextToCharNew(s, L1, vbTab)
                VT(7) = UnitConversions.GetTextToCharNew(s, L1, vbTab)
                VT(8) = UnitConversions.GetTextToCharNew(s, L1, vbCr)


                ' Only unit system 1 converts the file values while loading. The
                ' string-to-double-and-back assignments rely on implicit conversion, and columns 4
                ' and 5 are copied unchanged.
                If CountryLookup.Project3D.GeneralInfo.UnitSystem = 1 Then

                    Val = VT(1)
                    Val *= lconv
                    Val = Math.Round(Val, 3)
                    VT(1) = Val

                    Val = VT(2)
                    Val *= lconv
                    Val = Math.Round(Val, 3)
                    VT(2) = Val

                    Val = VT(3)
                    Val *= Sconv
                    Val = Math.Round(Val, 3)
                    VT(3) = Val
                    Val = VT(6)
                    Val *= Creepconv
                    Val = Math.Round(Val, 3)
                    VT(6) = Val

                    Val = VT(7)
                    Val *= Creepconv
                    Val = Math.Round(Val, 3)
                    VT(7) = Val

                    Val = VT(8)
                    Val *= Creepconv
                    Val = Math.Round(Val, 3)
                    VT(8) = Val
                End If


                ' Rows with an empty name, such as blank trailing lines, are not added.
                If VT(0) <> "" Then ResultsGrid.Rows.Add((VT))

            Loop

        Catch ex As Exception

        End Try
        ' Runs on both the success and the failure path, because the Catch swallows errors.
        FileClose({RD})

    End Sub


    ''' <summary>
    ''' The argument is cast to GeoTextile and filled. Writing it back through ByRef returns the
    ''' filled value to the caller even if the cast produced a copy.
    ''' </summary>
    Public Sub PassToGeotextile(ByRef GT As Object)
        Dim gtt As ReinforcementLists.GeoTextile = GT
        Call PassToGT(gtt)
        GT = gtt
    End Sub

    ''' <summary>
    ''' Copies the selected values onto the target's fields under their short names: LL length, LW
    ''' width, LTS long-term strength and TTS tensile strength.
    ''' </summary>
    Private Sub PassToGT(ByRef Target As ReinforcementLists.GeoTextile)
        Target.LL = SampleLength
        Target.LW = SampleWidth
        Target.Uweight = UnitWeight
        Target.Polymer = Polymer
        Target.Strain = Strain
        Target.Creep = Creep
        Target.Name = MyName
        Target.LTS = LongTermStrength
        Target.TTS = TensileStrength
    End Sub

    Private Sub InitFormLocale()
        Call FormLocalizer.InitFormLocale(Me)

    End Sub

    Private Sub FRM_GeotextileDatabase_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub


End Class
