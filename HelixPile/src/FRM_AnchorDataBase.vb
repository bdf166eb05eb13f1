' A modal picker for manufacturer anchor bars. The parameterless constructor lists the *.man files
' in the project's Manufacturers folder, selects the first one and shows itself modally. Selecting
' a file loads its four contact lines and its section rows into the text boxes and grid. OK copies
' the current row into the public fields, converting it to the active unit set. The caller then
' hands those fields to a Calculations.Tieback or a SteelBeamSection through PassToTieback or
' PassToBeam, so those calls are only meaningful after OK has run.
Imports System.IO
Public Class FRM_AnchorDataBase
    ' a pipe's wall thickness is half the difference of its outer and inner diameters
    Private Const CPipeT As Double = 2.0
    ' the database's lengths are in centimetres (the grid's metric headings), the unit of the program's
    ' reference unit set (set 1, whose Dx is 1 in ModMain.SetNewUnitConversions): cm to that unit
    Private Const CM1 As Double = 1.0
    ' grout (fixed length) diameter of a hollow bar taken from the database, per unit of the bar's outer
    ' diameter (no file gives it: guess, twice the bar)
    Private Const CInch As Double = 2.0

    ''' <summary>
    ''' The fields from here to Fy are filled only by OK, in grid column order 2, 1, 3 to 7, with
    ''' column 0 going to MyName; they keep earlier or zero values if OK never ran.
    ''' </summary>
    Public Di As Double
    Public Dout As Double
    Public Anet As Double
    Public Tult As Double
    Public Tyield As Double
    Public MyName As String
    Public Fult As Double
    Public Fy As Double
    ''' <summary>
    ''' PassValues is set True by OK and never reset here, so Cancel leaves whatever value it had
    ''' before.
    ''' </summary>
    Public PassValues As Boolean
    Dim SAllFiles() As IO.FileInfo
    ''' <summary>
    ''' This overload only initialises and localises the form and registers it with the XML
    ''' document; it neither loads the file list nor shows the dialog.
    ''' </summary>
    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)

        InitializeComponent()

        InitFormLocale()
        AddControlFormToXml(Me, xDoc, node)

    End Sub
    Public Sub New()

        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()
        UpdateManList()
        UpdateUnits()
        ' Setting index 0 fires LST_SelectedIndexChanged, which loads the first file before the
        ' dialog opens. With no .man files the list is empty, and this assignment raises an
        ' exception out of the constructor.
        FileList.SelectedIndex = 0

        ' The form is shown modally, so the constructor returns only after OK or Cancel hides the
        ' form.
        Me.ShowDialog()

    End Sub
    Private Sub UpdateManList()
        Dim ManDir As String
        ' ProjectFolder is joined without a separator, so it must already end in one.
        ManDir = ProjectFolder & "Manufacturers"
        Dim dirInfo As New IO.DirectoryInfo(ManDir)
        Dim aryFi() As IO.FileInfo = dirInfo.GetFiles("*.man")
        Dim T As String
        SAllFiles = aryFi
        For I = 0 To aryFi.Length - 1
            T = aryFi(I).Name
            ' The four-character ".man" suffix is cut off for display, e.g. "Acme.man" becomes
            ' "Acme".
            T = T.Substring(0, T.Length - 4)
            FileList.Items.Add(T)
        Next
    End Sub

    Private Sub BTNCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        ' Hiding rather than closing keeps the instance alive, so the caller can still read its
        ' fields.
        Me.Hide()
    End Sub

    Private Sub BTNOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        Dim CR As Integer
        ' The row index is read from DataGrid.CurrentRow, so a row must be current when OK is
        ' pressed.
        CR = DataGrid.CurrentRow.Index
        If CR >= 0 Then

            PassValues = True
            MyName = CStr(DataGrid.Item(0, CR).Value)
            Dout = CDbl(DataGrid.Item(1, CR).Value)
            Di = CDbl(DataGrid.Item(2, CR).Value)
            Anet = CDbl(DataGrid.Item(3, CR).Value)
            Tult = CDbl(DataGrid.Item(4, CR).Value)
            Tyield = CDbl(DataGrid.Item(5, CR).Value)
            Fult = CDbl(DataGrid.Item(6, CR).Value)
            Fy = CDbl(DataGrid.Item(7, CR).Value)

            ' For unit set 1 the grid already holds converted values from PopulateFromDatabase.
            ' Other sets of 2 or more show the file's centimetre values, so conversion happens
            ' here from MaterialTable(1) to MaterialTable(UnitSystem - 1). Lengths scale by Dx,
            ' areas by Dx², forces by PoissonRatio and stresses by DensityFactor. For example,
            ' with a Dx of 10, a diameter of 7.3 becomes 73 and an area of 12 becomes 1200.
            If CountryLookup.GeneralInfo.UnitSystem >= 2 Then
                Dim U As UnitConversions.UnitConversion
                U = UnitConversions.DetermineUnitConvertor(MaterialTable(1), MaterialTable(CountryLookup.GeneralInfo.UnitSystem - 1))
                Di *= CM1 * U.Dx
                Dout *= CM1 * U.Dx
                Anet *= CM1 * U.Dx * U.Dx * CM1
                Tult *= U.PoissonRatio
                Tyield *= U.PoissonRatio
                Fult *= U.DensityFactor
                Fy *= U.DensityFactor
                Di = Math.Round(Di, CountryLookup.Project3D.GeneralInfo.L1)
                Dout = Math.Round(Dout, CountryLookup.Project3D.GeneralInfo.L1)
                Anet = Math.Round(Anet, CountryLookup.Project3D.GeneralInfo.L2)
                Tult = Math.Round(Tult, CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                Tyield = Math.Round(Tyield, CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                Fult = Math.Round(Fult, 2)
                Fy = Math.Round(Fy, 2)

            End If

            ' This call runs only after a row has been accepted; Cancel skips it.
            SummaryTableBuilder.ResetALLDesignSections(CountryLookup.DesignSections)

            Me.Hide()

        End If
    End Sub

    Private Sub LST_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileList.SelectedIndexChanged
        ' Any failure in loading is swallowed here and in PopulateFromDatabase, leaving the form
        ' in whatever state the read reached.
        Try
            Dim I As Integer
            I = FileList.SelectedIndex
            If I >= 0 Then
                Dim S As String
                S = SAllFiles(I).FullName
                PopulateFromDatabase(S)
            End If

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Suffixes are appended to the current header text, so a second call would add them twice;
    ''' only the parameterless constructor calls this. Unit set 2 and above shows metric labels, and
    ''' every other set shows inch labels.
    ''' </summary>
    Public Sub UpdateUnits()
        If CountryLookup.GeneralInfo.UnitSystem >= 2 Then
            DataGrid.Columns(1).HeaderText = DataGrid.Columns(1).HeaderText & " (cm)"
            DataGrid.Columns(2).HeaderText = DataGrid.Columns(2).HeaderText & " (cm)"
            DataGrid.Columns(3).HeaderText = DataGrid.Columns(3).HeaderText & " (cm2)"
            DataGrid.Columns(4).HeaderText = DataGrid.Columns(4).HeaderText & " (t/m)"
            DataGrid.Columns(5).HeaderText = DataGrid.Columns(5).HeaderText & " (t/m)"
            DataGrid.Columns(6).HeaderText = DataGrid.Columns(6).HeaderText & " (t/cm2)"
            DataGrid.Columns(7).HeaderText = DataGrid.Columns(7).HeaderText & " (t/cm2)"
        Else
            DataGrid.Columns(1).HeaderText = DataGrid.Columns(1).HeaderText & " (in)"
            DataGrid.Columns(2).HeaderText = DataGrid.Columns(2).HeaderText & " (in)"
            DataGrid.Columns(3).HeaderText = DataGrid.Columns(3).HeaderText & " (in2)"
            DataGrid.Columns(4).HeaderText = DataGrid.Columns(4).HeaderText & " (kips/ft)"
            DataGrid.Columns(5).HeaderText = DataGrid.Columns(5).HeaderText & " (kips/ft)"
            DataGrid.Columns(6).HeaderText = DataGrid.Columns(6).HeaderText & " (ksi)"
            DataGrid.Columns(7).HeaderText = DataGrid.Columns(7).HeaderText & " (ksi)"
        End If

    End Sub
    Sub PopulateFromDatabase(ByRef S1 As String)

        ' Legacy file number 33 is fixed. It is closed first so that the number can be reopened
        ' when a new file is selected.
        Dim f As Integer = 33
        Dim Filestr As String
        Dim N As Integer
        Try
            FileClose(f)
            FileOpen(f, S1, OpenMode.Input)
            UnitConversions.ReadFileLineAndResetN(Filestr, f, N)

            Dim T As String
            ' Each header line is read twice. The text up to the tab is discarded, and the text
            ' that follows, up to "/", is shown.
            T = UnitConversions.GetTextToCharNew(Filestr, N, ControlChars.Tab)
            T = UnitConversions.GetTextToCharNew(Filestr, N, "/"c)
            ManufacturerTextBox.Text = T
            UnitConversions.ReadFileLineAndResetN(Filestr, f, N)
            T = UnitConversions.GetTextToCharNew(Filestr, N, ControlChars.Tab)
            T = UnitConversions.GetTextToCharNew(Filestr, N, "/"c)
            WebTextBox.Text = T

            UnitConversions.ReadFileLineAndResetN(Filestr, f, N)
            T = UnitConversions.GetTextToCharNew(Filestr, N, ControlChars.Tab)
            T = UnitConversions.GetTextToCharNew(Filestr, N, "/"c)
            TelephoneTextBox.Text = T

            UnitConversions.ReadFileLineAndResetN(Filestr, f, N)
            T = UnitConversions.GetTextToCharNew(Filestr, N, ControlChars.Tab)
            T = UnitConversions.GetTextToCharNew(Filestr, N, "/"c)
            CountryTextBox.Text = T

            ' A fifth line is read before the data rows and is not used.
            UnitConversions.ReadFileLineAndResetN(Filestr, f, N)
            Dim FT As Double
            Dim FA As Double
            Dim FI As Double

            Dim Sec() As String
            Dim UC As UnitConversions.UnitConversion
            ' The grid is cleared only after the four header lines are read, so a failure earlier
            ' leaves the previous file's rows showing beside partly updated text boxes.
            DataGrid.Rows.Clear()
            ' These factors convert from MaterialTable(1) to MaterialTable(0), with FT for
            ' lengths, FA for forces and FI for stresses. They are applied only when UnitSystem is
            ' 1.
            UC = UnitConversions.DetermineUnitConvertor(MaterialTable(1), MaterialTable(0))
            FT = CM1 * UC.Dx
            FA = UC.PoissonRatio
            FI = UC.DensityFactor

            ReDim Sec(7)
            Do Until EOF(f)
                UnitConversions.ReadFileLineAndResetN(Filestr, f, N)
                N = 0
                ' Each row holds eight tab-separated fields, and the last one ends at "/".
                Sec(0) = UnitConversions.GetTextToCharNew(Filestr, N, ControlChars.Tab)
                Sec(1) = UnitConversions.GetTextToCharNew(Filestr, N, ControlChars.Tab)
                Sec(2) = UnitConversions.GetTextToCharNew(Filestr, N, ControlChars.Tab)
                Sec(3) = UnitConversions.GetTextToCharNew(Filestr, N, ControlChars.Tab)
                Sec(4) = UnitConversions.GetTextToCharNew(Filestr, N, ControlChars.Tab)
                Sec(5) = UnitConversions.GetTextToCharNew(Filestr, N, ControlChars.Tab)
                Sec(6) = UnitConversions.GetTextToCharNew(Filestr, N, ControlChars.Tab)
                Sec(7) = UnitConversions.GetTextToCharNew(Filestr, N, "/"c)

                Dim D As Double

                If CountryLookup.GeneralInfo.UnitSystem = 1 Then
                    ' CDbl and CStr follow the current culture. A non-numeric field throws, which
                    ' ends the load with the rows added so far kept in the grid.
                    D = CDbl(Sec(1))
                    D *= FT
                    D = Math.Round(D, 2)
                    Sec(1) = CStr(D)

                    D = CDbl(Sec(2))
                    D *= FT
                    D = Math.Round(D, 2)
                    Sec(2) = CStr(D)

                    D = CDbl(Sec(3))
                    ' Area scales by the square of the length factor, e.g. FT 0.5 turns 12 into 3.
                    D *= FT * FT
                    D = Math.Round(D, 2)
                    Sec(3) = CStr(D)

                    D = CDbl(Sec(4))
                    D *= FA
                    D = Math.Round(D, 2)
                    Sec(4) = CStr(D)

                    D = CDbl(Sec(5))
                    D *= FA
                    D = Math.Round(D, 2)
                    Sec(5) = CStr(D)
                    D = CDbl(Sec(6))
                    D *= FI
                    D = Math.Round(D, 2)
                    Sec(6) = CStr(D)
                    D = CDbl(Sec(7))
                    D *= FI
                    D = Math.Round(D, 2)
                    Sec(7) = CStr(D)
                End If
                ' Rows with an empty name, such as blank lines, are skipped.
                If Sec(0) <> "" Then
                    DataGrid.Rows.Add(Sec)
                End If
            Loop
        Catch ex As Exception

        End Try

        ' The file is closed after the Try block, so it is released whether the read succeeded or
        ' failed.
        FileClose(f)


    End Sub

    Public Sub PassToTieback(ByRef TB As Object)
        ' The Object is converted to Calculations.Tieback on the call, so passing any other type
        ' raises an InvalidCastException.
        PassToTB(TB)
    End Sub

    Private Sub PassToTB(ByRef TB As Calculations.Tieback)

        Dim I3 As Integer
        I3 = 0
        ' Unit set 6 rounds the section properties to three more decimals.
        If CountryLookup.GeneralInfo.UnitSystem = 6 Then I3 = 3
        With TB
            .Nstrands = 9
            .Dstrand = Dout
            .Dinternal = Di
            .Type = 0
            .Afree = Anet
            ' The fixed (grout) diameter is CInch times the bar diameter, e.g. 7.3 gives 14.6.
            .Dfix = Math.Round(CInch * .Dstrand, CountryLookup.Project3D.GeneralInfo.L1)
            ' Wall thickness is (Dout - Di) / CPipeT, e.g. 7.3 and 5.1 give 1.1. The third
            ' argument passes the rounding digits.
            .Ixx = Math.Round(PipeI(.Dstrand, (.Dstrand - .Dinternal) / CPipeT, CountryLookup.Project3D.GeneralInfo.L4 + I3), 6 + I3)
            .Sxx = Math.Round(PipeSxx(.Dstrand, (.Dstrand - .Dinternal) / CPipeT, CountryLookup.Project3D.GeneralInfo.L3 + I3), 6 + I3)
            .Zxx = Math.Round(PipeZ(.Dstrand, (.Dstrand - .Dinternal) / CPipeT, CountryLookup.Project3D.GeneralInfo.L3 + I3), 6 + I3)
            .Name = MyName
            .Telephone = TelephoneTextBox.Text
            Dim FySel As Double
            Dim S As String
            S = "Select Ultimate strength ? (else yield strength)" & vbCrLf & vbCr & "Technical data:" & vbCrLf
            S = S & "Ultimate Strength:  " & Math.Round(Tult, 2) & CountryLookup.GeneralInfo.TF & "/m" & vbCrLf
            S = S & "Yield Strength:  " & Math.Round(Tyield, 2) & CountryLookup.GeneralInfo.TF & "/m" & vbCrLf

            ' Yes takes the ultimate force and stress, and No takes the yield values. The
            ' allowable force is Slots(0).AllSTR times Fmax, e.g. 0.6 × 100 = 60.
            If MsgBox(S, vbYesNo, "Select Failure Mode!") = vbYes Then

                .Fmax = Tult
                .Fall = Math.Round(CountryLookup.Project3D.Slots(0).AllSTR * .Fmax, CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                FySel = Fult
            Else
                .Fmax = Tyield
                .Fall = Math.Round(CountryLookup.Project3D.Slots(0).AllSTR * .Fmax, CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                FySel = Fy
            End If
            ' The manufacturer fields are assigned before the material search, because a match
            ' leaves the method through Exit Sub.
            .ManCountry = CountryTextBox.Text
            .Manufacturer = ManufacturerTextBox.Text
            .ManWeb = WebTextBox.Text

            Dim UB As Integer
            Dim I As Integer
            ' The first steel whose first stress equals the chosen stress to 2 decimals is reused,
            ' and its index and modulus are assigned.
            For I = 0 To CountryLookup.Project3D.RebarSteel.GetUpperBound(0)
                If Math.Round(CountryLookup.Project3D.RebarSteel(I).Stresses(0), 2) = Math.Round(FySel, 2) Then
                    .RebarMatIndex = I
                    .Efree = CountryLookup.Project3D.RebarSteel(I).ElasticModulus
                    Exit Sub
                End If
            Next I

            ' When nothing matches, one material is appended. It takes the chosen stress and the
            ' elastic modulus of element 0, so the list must already hold at least one entry.
            UB = CountryLookup.Project3D.RebarSteel.GetUpperBound(0)
            UB += 1
            ReDim Preserve CountryLookup.Project3D.RebarSteel(UB)
            ResetMat(CountryLookup.RebarSteel(UB))

            CountryLookup.Project3D.RebarSteel(UB).Name = MyName & " Input"
            CountryLookup.Project3D.RebarSteel(UB).BaseStrength = Math.Round(FySel, 2)
            CountryLookup.Project3D.RebarSteel(UB).Stresses(0) = Math.Round(FySel, 2)
            CountryLookup.Project3D.RebarSteel(UB).ElasticModulus = CountryLookup.Project3D.RebarSteel(0).ElasticModulus
            .Efree = CountryLookup.Project3D.RebarSteel(UB).ElasticModulus
            .RebarMatIndex = UB


        End With
    End Sub

    Public Sub PassToBeam(ByRef TB As Object)
        PassToBM(TB)
    End Sub

    ''' <summary>
    ''' The bar is stored as a round hollow section, so every y-axis property copies the x-axis
    ''' value.
    ''' </summary>
    Private Sub PassToBM(ByRef BM As SteelBeamSection)

        Dim I3 As Integer
        I3 = 0
        If CountryLookup.GeneralInfo.UnitSystem = 6 Then I3 = 3
        With BM
            .D = Dout
            ' Half the diameter difference gives the wall thickness, the same value as the
            ' tieback's division by CPipeT.
            .tP = 0.5 * (.D - Di)
            .Type = 0
            .A = Anet
            .Ixx = Math.Round(PipeI(.D, .tP, CountryLookup.Project3D.GeneralInfo.L4 + I3), 6 + I3)
            .Sxx = Math.Round(PipeSxx(.D, .tP, CountryLookup.Project3D.GeneralInfo.L3 + I3), 6 + I3)
            .Zxx = Math.Round(PipeZ(.D, .tP, CountryLookup.Project3D.GeneralInfo.L3 + I3), 6 + I3)
            .Iyy = .Ixx
            .Syy = .Sxx
            .Zyy = .Zxx
            .tw = .tP
            .tf = .tP
            .bf = .D
            ' The radius of gyration is √(Ixx / A), e.g. Ixx 100 and A 4 give 5; a zero Anet gives
            ' an infinite or NaN result rather than an exception.
            .rX = Math.Sqrt(.Ixx / .A)
            .rY = .rX
            .rT = .rX
            .J = Math.Round(PipeJ(.D, .tP, CountryLookup.Project3D.GeneralInfo.L3 + I3), 6 + I3)
            .Name = MyName
            .DES = MyName
            .Section = MyName
            ' This second assignment replaces the earlier Type = 0, so the stored type is 1.
            .Type = 1
            Dim FySel As Double
            Dim S As String
            S = ""
            S = S & "" & Math.Round(Tult, 2) & CountryLookup.GeneralInfo.TF & ""
            S = S & "" & Math.Round(Tyield, 2) & CountryLookup.GeneralInfo.TF & ""

            ' As in PassToTB, Yes selects the ultimate values and anything else selects the yield
            ' values.
            If MsgBox(S, vbYesNo, "") = vbYes Then
                .Fmax = Tult
                .Fall = Math.Round(CountryLookup.Project3D.Slots(0).AllSTR * .Fmax, CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                FySel = Fult
            Else
                .Fmax = Tyield
                .Fall = Math.Round(CountryLookup.Project3D.Slots(0).AllSTR * .Fmax, CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                FySel = Fy
            End If
            .Fy = FySel
            ' The modulus comes from CountryLookup.RebarSteel(1), not from the project's steel
            ' list used by PassToTB.
            .E = CountryLookup.RebarSteel(1).ElasticModulus
        End With
    End Sub

    Private Sub InitFormLocale()
        FormLocalizer.InitFormLocale(Me)
    End Sub
End Class
