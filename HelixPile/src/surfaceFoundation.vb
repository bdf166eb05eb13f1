Imports vb = Microsoft.VisualBasic

''' <summary>
''' Holds a rectangular foundation of plan size Lx by Ly, thickness H and elastic properties. It
''' runs the external batch steps that mesh it, build its finite element model and reduce it, and it
''' keeps the six impedance functions and the reduced model those steps return.
''' FEMgenerationCompleted and ModelReductionCompleted record how far that chain has run. Save
''' writes the reduced model only when the second flag is set.
''' </summary>
Public Class surfaceFoundation
    Public type As String = ""
    Public name As String
    Public id As Integer
    Public H As Double
    Public Lx As Double
    Public Ly As Double

    Public E As Double 'Module of Elasticity of the foundation
    Public v As Double 'Poisson's ratio
    Public rho As Double 'density [kg/ m3]


    Public SoilBoring As New SoilBoring 'this is updated when the foundation is added

    Public mesh As GmshMesh 'This is updated when the foundation is added
    Public FEMModel As New FEMssi3D

    ''' <summary>
    ''' Assigning 0 to a Boolean gives False, so a new foundation starts with neither step done.
    ''' </summary>
    Public FEMgenerationCompleted As Boolean = 0
    Public ModelReductionCompleted As Boolean = 0


    ''' <summary>
    ''' Each list holds six functions, K11 through K66, created in that order by importLPmodels and
    ''' loadIFs. Index j therefore maps to K(j+1)(j+1).
    ''' </summary>
    Public ImpedanceRealFunctions As New List(Of ImpedanceFunction)
    Public ImpedanceMagnitudeFunctions As New List(Of ImpedanceFunction)

    Public LPmodel As New LPmodel6dof

    ''' <summary>
    ''' Leaves every number at zero and name unset; SoilBoring, FEMModel and LPmodel still come from
    ''' their field initializers.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Builds a default 3 by 3 foundation, 0.5 thick, with E 2.8e10, v 0.2 and density 2500 on a
    ''' single soil layer. The untyped name is converted to a String on assignment.
    ''' </summary>
    Public Sub New(name)
        Me.name = name
        Me.H = 0.5
        Me.Lx = 3
        Me.Ly = 3
        Me.E = 2.8 * (10 ^ 10)
        Me.v = 0.2
        Me.rho = 2500

        ' Replaces the boring made by the field initializer, so the added layer is the only one.
        Me.SoilBoring = New SoilBoring
        Me.SoilBoring.addLayer(467, 0, 466, 0.2, 0, 2250)
    End Sub
    ''' <summary>
    ''' The parameters are untyped and are converted on assignment. The boring is stored as the same
    ''' object that was passed in, not as a copy.
    ''' </summary>
    Public Sub New(H, Lx, Ly, boring, E, v, rho)
        Me.H = H
        Me.Lx = Lx
        Me.Ly = Ly
        Me.E = E
        Me.v = v
        Me.rho = rho
        Me.SoilBoring = boring
    End Sub

    ''' <summary>
    ''' Passes straight to LPmodel, whose values are filled by importLPmodels or Load.
    ''' </summary>
    Public Sub TCLoutputModel(xc, yc, zc, baseid, ModalProperties)
        LPmodel.TclRecord(xc, yc, zc, baseid, ModalProperties)
    End Sub

    ''' <summary>
    ''' The steps run in a fixed order: write the .geo file, run the mesh batch, write modelFOU.fou,
    ''' run the model batch, then read the .out files. ReductionUrl is used as a bare prefix, so it
    ''' must end with a path separator.
    ''' </summary>
    Public Sub CreateFEMmodel(ReductionUrl As String)

        'the mesh settings
        Dim BoxDepth As Double = Math.Min(0.85 * Ly, Math.Min(0.85 * Lx, 100))
        ' Both box sizes are 85% of the smaller plan side, capped at 100: with Lx = Ly = 3 each is
        ' 2.55.
        Dim Boxwidth As Double = Math.Min(0.85 * Ly, Math.Min(0.85 * Lx, 100))

        ' The box element size is a fiftieth of the box depth, 2.55 / 50 = 0.051. The foundation
        ' quad below gets min(Lx, Ly) / 60 = 0.05.
        mesh = New GmshMesh(-BoxDepth / 2, -Boxwidth / 2, BoxDepth / 2, Boxwidth / 2, BoxDepth / 50)
        mesh.addQuad(-Lx / 2, -Ly / 2, Lx / 2, -Ly / 2, Lx / 2, Ly / 2, -Lx / 2, Ly / 2, Math.Min(Lx / 60, Ly / 60))
        Using sw As New System.IO.StreamWriter(ReductionUrl & Convert.ToString("&3DouModelLP.geo"))
            mesh.outputmodel(sw)
        End Using

        ' Waits for the mesh batch to finish, so the mesh exists before the model input is
        ' written.
        GMSHgenerateMesh(ReductionUrl)


        ' File number 1 receives a fixed sequence: Lx, Ly, H, Zmax, then four lines per soil
        ' layer.
        FileOpen(1, ReductionUrl & "modelFOU.fou", OpenMode.Output)
        PrintLine(1, Lx)
        PrintLine(1, Ly)
        PrintLine(1, H)

        Dim Zmax As Double
        ' Zmax starts at 0 and becomes the deepest absolute layer bottom Zf.
        For i = 0 To SoilBoring.Layers.Count - 1
            Zmax = Math.Max(Math.Abs(SoilBoring.Layers(i).Zf), Zmax)
        Next

        ' Without a rigid bottom the depth is at least a quarter of the box depth: a 2.55 box
        ' gives 0.6375.
        If SoilBoring.rigidbottom = False Then Zmax = Math.Max(BoxDepth / 4, Zmax)

        PrintLine(1, Zmax)

        ' Each layer writes its modulus, Poisson's ratio, density and Zf, in that order.
        For i = 0 To SoilBoring.Layers.Count - 1
            PrintLine(1, SoilBoring.Layers(i).ElasticModulus)
            PrintLine(1, SoilBoring.Layers(i).PoissonRatio)
            PrintLine(1, SoilBoring.Layers(i).Density)
            PrintLine(1, SoilBoring.Layers(i).Zf)
        Next
        FileClose(1)

        ' Runs only after FileClose, so the batch sees the complete input file.
        GenerateFEMmodel(ReductionUrl)

        'reading the files designing the input and output interface spots...

        Dim path As String
        Dim sr As System.IO.StreamReader
        Dim line As String

        ' Each output file is read line by line to its end, and its reader is disposed before the
        ' next one is opened.
        path = ReductionUrl & "&3DouModelLPOUTR.out"
        sr = New System.IO.StreamReader(path)
        While Not sr.EndOfStream
            line = sr.ReadLine()
            line.Split({" ", ","}, StringSplitOptions.RemoveEmptyEntries)
        End While
        sr.Dispose()


        path = ReductionUrl & "&3DouModelLPOUTM.out"
        sr = New System.IO.StreamReader(path)
        While Not sr.EndOfStream
            line = sr.ReadLine()
            line.Split({" ", ","}, StringSplitOptions.RemoveEmptyEntries)
        End While
        sr.Dispose()

        ' A non-zero batch exit code only shows a message box, so this flag is set whenever no
        ' exception is raised.
        FEMgenerationCompleted = True

    End Sub
    ''' <summary>
    ''' Adds one FEMModel node per line of the .str file and then refreshes the node colours.
    ''' </summary>
    Public Sub ADDmatlabGraphs(ReductionUrl As String)

        'the input and outpt node with their color
        Dim path As String
        path = ReductionUrl & "&3DouModelLPOUTM.str"
        Dim sr = New System.IO.StreamReader(path)
        Dim line As String
        Dim values As String()
        While Not sr.EndOfStream
            line = sr.ReadLine()
            values = line.Split({" ", ","}, StringSplitOptions.RemoveEmptyEntries)

            ' The first four fields become the first four constructor arguments and the other four
            ' are zero. A line with fewer than four fields raises an index error.
            FEMModel.Nodes.Add(New NodeLORNETIA(values(0), values(1), values(2), values(3), 0, 0, 0, 0))
        End While
        sr.Dispose()

        path = ReductionUrl & "&3DouModelLPOUTR.str"
        sr = New System.IO.StreamReader(path)

        While Not sr.EndOfStream
            line = sr.ReadLine()
            values = line.Split({" ", ","}, StringSplitOptions.RemoveEmptyEntries)
        End While
        sr.Dispose()

        FEMModel.InputMOdifiedColors()

        FEMgenerationCompleted = True

    End Sub
    ''' <summary>
    ''' Unlike the other batch runners, this one shows the console window and gives no message on a
    ''' non-zero exit code. It blocks until the batch ends.
    ''' </summary>
    Public Sub GMSHgenerateMesh(ByRef meshDir As String)

        Dim startInfo As New ProcessStartInfo() With {
.FileName = meshDir & "&3DouModelFOU.bat",
.Arguments = "",
.WorkingDirectory = meshDir, 'Set the directory where the .bat file is located
.WindowStyle = ProcessWindowStyle.Normal
}

        Dim proc As Process = Process.Start(startInfo)
        proc.WaitForExit()
        Dim i As Integer = proc.ExitCode
    End Sub

    ''' <summary>
    ''' The calls run in sequence and each batch is waited for, so the files importLPmodels reads
    ''' exist when it runs. The flag is set only after the import returns.
    ''' </summary>
    Public Sub PerformOrderReduction(url)

        RunOpenSeesAnalysis(url)
        FEMreduction(url)
        importLPmodels(url)
        ModelReductionCompleted = True
    End Sub


    ''' <summary>
    ''' The batch runs hidden in url. A non-zero exit code shows a message box and execution
    ''' continues.
    ''' </summary>
    Public Sub RunOpenSeesAnalysis(url)


        Dim startInfo As New ProcessStartInfo() With {
            .FileName = url + "&3DouInput.bat",
            .Arguments = "",
            .WorkingDirectory = url,
            .WindowStyle = ProcessWindowStyle.Hidden
        }

        Dim proc As Process = Process.Start(startInfo)
        proc.WaitForExit()

        Dim exitCode As Integer = proc.ExitCode

        If exitCode <> 0 Then
            MsgBox("error in running the FOU, errorCode: " & exitCode)
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as RunOpenSeesAnalysis, for the batch that builds the model from the written
    ''' input.
    ''' </summary>
    Public Sub GenerateFEMmodel(url)


        Dim startInfo As New ProcessStartInfo() With {
            .FileName = url + "&3DouModelFUN.bat",
            .WorkingDirectory = url,
            .WindowStyle = ProcessWindowStyle.Hidden
        }
        Dim proc As Process = Process.Start(startInfo)
        proc.WaitForExit()


        Dim exitCode As Integer = proc.ExitCode

        If exitCode <> 0 Then
            MsgBox("error in running the FOU, errorCode: " & exitCode)
        End If


    End Sub


    ''' <summary>
    ''' Same pattern again, for the reduction batch that PerformOrderReduction runs before
    ''' importing.
    ''' </summary>
    Public Sub FEMreduction(url)

        Dim startInfo As New ProcessStartInfo() With {
            .FileName = url + "&3DouModelFUR.bat",
            .WorkingDirectory = url,
            .WindowStyle = ProcessWindowStyle.Hidden
        }
        Dim proc As Process = Process.Start(startInfo)
        proc.WaitForExit()


        Dim exitCode As Integer = proc.ExitCode

        If exitCode <> 0 Then
            MsgBox("error in running the FOU, errorCode: " & exitCode)
        End If
    End Sub

    ''' <summary>
    ''' Clears both lists and recreates all six functions, so repeated imports replace points rather
    ''' than append to them.
    ''' </summary>
    Public Sub importLPmodels(url)

        Dim path As String
        Dim sr As System.IO.StreamReader
        Dim line As String
        Dim values As String()


        ImpedanceMagnitudeFunctions.Clear()
        ImpedanceRealFunctions.Clear()
        ImpedanceMagnitudeFunctions.Add(New ImpedanceFunction("K11"))
        ImpedanceMagnitudeFunctions.Add(New ImpedanceFunction("K22"))
        ImpedanceMagnitudeFunctions.Add(New ImpedanceFunction("K33"))
        ImpedanceMagnitudeFunctions.Add(New ImpedanceFunction("K44"))
        ImpedanceMagnitudeFunctions.Add(New ImpedanceFunction("K55"))
        ImpedanceMagnitudeFunctions.Add(New ImpedanceFunction("K66"))
        ImpedanceRealFunctions.Add(New ImpedanceFunction("K11"))
        ImpedanceRealFunctions.Add(New ImpedanceFunction("K22"))
        ImpedanceRealFunctions.Add(New ImpedanceFunction("K33"))
        ImpedanceRealFunctions.Add(New ImpedanceFunction("K44"))
        ImpedanceRealFunctions.Add(New ImpedanceFunction("K55"))
        ImpedanceRealFunctions.Add(New ImpedanceFunction("K66"))


        'the one reading the different IFs...
        path = url + "&3DouModelLPIFsM.str"
        ' Each line holds a frequency followed by six value pairs, one pair per function. K33, for
        ' example, takes fields 5 and 6.
        sr = New System.IO.StreamReader(path)
        While Not sr.EndOfStream
            line = sr.ReadLine()
            values = line.Split({" ", ","}, StringSplitOptions.RemoveEmptyEntries)

            ImpedanceMagnitudeFunctions(0).AddPoint(values(0), values(1), values(2))
            ImpedanceMagnitudeFunctions(1).AddPoint(values(0), values(3), values(4))
            ImpedanceMagnitudeFunctions(2).AddPoint(values(0), values(5), values(6))
            ImpedanceMagnitudeFunctions(3).AddPoint(values(0), values(7), values(8))
            ImpedanceMagnitudeFunctions(4).AddPoint(values(0), values(9), values(10))
            ImpedanceMagnitudeFunctions(5).AddPoint(values(0), values(11), values(12))
        End While


        ' The real-part file has the same 13-field layout as the magnitude file.
        path = url + "&3DouModelLPIFsR.str"
        sr = New System.IO.StreamReader(path)
        While Not sr.EndOfStream
            line = sr.ReadLine()
            values = line.Split({" ", ","}, StringSplitOptions.RemoveEmptyEntries)

            ImpedanceRealFunctions(0).AddPoint(values(0), values(1), values(2))
            ImpedanceRealFunctions(1).AddPoint(values(0), values(3), values(4))
            ImpedanceRealFunctions(2).AddPoint(values(0), values(5), values(6))
            ImpedanceRealFunctions(3).AddPoint(values(0), values(7), values(8))
            ImpedanceRealFunctions(4).AddPoint(values(0), values(9), values(10))
            ImpedanceRealFunctions(5).AddPoint(values(0), values(11), values(12))
        End While

        'the one reading the reduced order model
        path = url + "&3DouModelFORCE.macro"
        ' The .macro file is read as 15 lines in a fixed order, each with at least six values:
        ' Stiffness, Mass, Damping, Mass1–3, Damping1–3, CoupledStiffness1–3, Stiffness1–3. The
        ' text values are converted implicitly when assigned.
        sr = New System.IO.StreamReader(path)

        line = sr.ReadLine()
        values = line.Split({" ", ","}, StringSplitOptions.RemoveEmptyEntries)
        For j = 0 To 5
            LPmodel.Stiffness(j) = values(j)
        Next

        line = sr.ReadLine()
        values = line.Split({" ", ","}, StringSplitOptions.RemoveEmptyEntries)
        For j = 0 To 5
            LPmodel.Mass(j) = values(j)
        Next

        line = sr.ReadLine()
        values = line.Split({" ", ","}, StringSplitOptions.RemoveEmptyEntries)
        For j = 0 To 5
            LPmodel.Damping(j) = values(j)
        Next

        line = sr.ReadLine()
        values = line.Split({" ", ","}, StringSplitOptions.RemoveEmptyEntries)
        For j = 0 To 5
            LPmodel.Mass1(j) = values(j)
        Next

        line = sr.ReadLine()
        values = line.Split({" ", ","}, StringSplitOptions.RemoveEmptyEntries)
        For j = 0 To 5
            LPmodel.Mass2(j) = values(j)
        Next

        line = sr.ReadLine()
        values = line.Split({" ", ","}, StringSplitOptions.RemoveEmptyEntries)
        For j = 0 To 5
            LPmodel.Mass3(j) = values(j)
        Next

        line = sr.ReadLine()
        values = line.Split({" ", ","}, StringSplitOptions.RemoveEmptyEntries)
        For j = 0 To 5
            LPmodel.Damping1(j) = values(j)
        Next

        line = sr.ReadLine()
        values = line.Split({" ", ","}, StringSplitOptions.RemoveEmptyEntries)
        For j = 0 To 5
            LPmodel.Damping2(j) = values(j)
        Next

        line = sr.ReadLine()
        values = line.Split({" ", ","}, StringSplitOptions.RemoveEmptyEntries)
        For j = 0 To 5
            LPmodel.Damping3(j) = values(j)
        Next

        line = sr.ReadLine()
        values = line.Split({" ", ","}, StringSplitOptions.RemoveEmptyEntries)
        For j = 0 To 5
            LPmodel.CoupledStiffness1(j) = values(j)
        Next

        line = sr.ReadLine()
        values = line.Split({" ", ","}, StringSplitOptions.RemoveEmptyEntries)
        For j = 0 To 5
            LPmodel.CoupledStiffness2(j) = values(j)
        Next

        line = sr.ReadLine()
        values = line.Split({" ", ","}, StringSplitOptions.RemoveEmptyEntries)
        For j = 0 To 5
            LPmodel.CoupledStiffness3(j) = values(j)
        Next

        line = sr.ReadLine()
        values = line.Split({" ", ","}, StringSplitOptions.RemoveEmptyEntries)
        For j = 0 To 5
            LPmodel.Stiffness1(j) = values(j)
        Next

        line = sr.ReadLine()
        values = line.Split({" ", ","}, StringSplitOptions.RemoveEmptyEntries)
        For j = 0 To 5
            LPmodel.Stiffness2(j) = values(j)
        Next

        line = sr.ReadLine()
        values = line.Split({" ", ","}, StringSplitOptions.RemoveEmptyEntries)
        For j = 0 To 5
            LPmodel.Stiffness3(j) = values(j)
        Next

    End Sub

    ''' <summary>
    ''' Splits H into 14.5 element thicknesses for 15 divisions: H = 0.5 gives about 0.0345.
    ''' </summary>
    Public Sub Create3Dmodel()

        Dim divis As Double = 15
        Dim ElementThickness As Double = H / (divis - 0.5)
    End Sub

    ''' <summary>
    ''' The header line lists Lx, Ly, H, E, v and rho, separated by commas, in the order Load reads
    ''' as values(1) through values(6).
    ''' </summary>
    Public Sub Save(url)
        FileOpen(1, url, OpenMode.Output)
        PrintLine(1, "foundation," & Lx & "," & Ly & "," & H & "," & E & "," & v & "," & rho)

        ' Called while file number 1 is open, between FileOpen and FileClose.
        Me.SoilBoring.save()

        'in case the reduction has been performed the ROM is saved too
        If ModelReductionCompleted Then
            ' Load switches to loadIFs and then LPmodel.load when it meets this marker, so the
            ' marker, the IFs and the LP model must be written in this order.
            PrintLine(1, "ROMmodel")
            saveIFs()
            LPmodel.save()
        End If


        FileClose(1)

    End Sub

    ''' <summary>
    ''' Each line is dispatched on its first token, and a section reads its own following lines from
    ''' the same reader. Empty lines yield no tokens and are skipped.
    ''' </summary>
    Public Sub Load(url)

        Dim path As String = url
        Dim sr As New System.IO.StreamReader(path)

        While Not sr.EndOfStream
            Dim line As String = sr.ReadLine()
            Dim values As String() = line.Split({" ", ","}, StringSplitOptions.RemoveEmptyEntries)

            If values.Count <> 0 Then
                If values(0) = "foundation" Then
                    ' The text fields are converted implicitly to Double on assignment.
                    Lx = values(1)
                    Ly = values(2)
                    H = values(3)

                    E = values(4)
                    v = values(5)
                    rho = values(6)

                ElseIf values(0) = "soilprofile" Then
                    'read the soil boring and add the layers
                    SoilBoring.load(sr, values)

                ElseIf values(0) = "ROMmodel" Then
                    'read the ROM (the soil boring must be updated before)

                    ModelReductionCompleted = True
                    ' Must run before LPmodel.load, because both consume consecutive lines of the
                    ' same stream.
                    loadIFs(sr)
                    LPmodel.load(sr)


                ElseIf values(0) = "" Then

                End If

            End If
        End While

    End Sub


    ''' <summary>
    ''' Writes an "IFsR" header, then one line per frequency: the frequency, then the real and
    ''' imaginary values of each of the six functions. A "!" ends the block, and the "IFsM" block
    ''' follows in the same layout.
    ''' </summary>
    Public Sub saveIFs()

        PrintLine(1, "IFsR")


        ' The frequencies come from function 0, so all six functions need at least as many points.
        ' Empty lists write only the header and "!".
        For i = 0 To Me.ImpedanceRealFunctions(0).Frequency.Count - 1
            Dim line As String = ImpedanceRealFunctions(0).Frequency(i)


            For j = 0 To 5
                line = line & "," & ImpedanceRealFunctions(j).RealValues(i) & "," & ImpedanceRealFunctions(j).ImaginaryValues(i)
            Next


            PrintLine(1, line)

        Next

        PrintLine(1, "!")

        PrintLine(1, "IFsM")


        For i = 0 To Me.ImpedanceMagnitudeFunctions(0).Frequency.Count - 1
            Dim line As String = ImpedanceMagnitudeFunctions(0).Frequency(i)


            For j = 0 To 5
                line = line & "," & ImpedanceMagnitudeFunctions(j).RealValues(i) & "," & ImpedanceMagnitudeFunctions(j).ImaginaryValues(i)
            Next


            PrintLine(1, line)

        Next

        PrintLine(1, "!")


    End Sub
    ''' <summary>
    ''' Rebuilds the six functions and reads back the two blocks that saveIFs writes, from the
    ''' reader Load passes in.
    ''' </summary>
    Public Sub loadIFs(sr)

        ImpedanceMagnitudeFunctions.Clear()
        ImpedanceRealFunctions.Clear()
        ImpedanceMagnitudeFunctions.Add(New ImpedanceFunction("K11"))
        ImpedanceMagnitudeFunctions.Add(New ImpedanceFunction("K22"))
        ImpedanceMagnitudeFunctions.Add(New ImpedanceFunction("K33"))
        ImpedanceMagnitudeFunctions.Add(New ImpedanceFunction("K44"))
        ImpedanceMagnitudeFunctions.Add(New ImpedanceFunction("K55"))
        ImpedanceMagnitudeFunctions.Add(New ImpedanceFunction("K66"))
        ImpedanceRealFunctions.Add(New ImpedanceFunction("K11"))
        ImpedanceRealFunctions.Add(New ImpedanceFunction("K22"))
        ImpedanceRealFunctions.Add(New ImpedanceFunction("K33"))
        ImpedanceRealFunctions.Add(New ImpedanceFunction("K44"))
        ImpedanceRealFunctions.Add(New ImpedanceFunction("K55"))
        ImpedanceRealFunctions.Add(New ImpedanceFunction("K66"))

        ' Consumes the "IFsR" header. It is not "!", so the loop below is entered; the Exit Do
        ' inside handles the terminator.
        Dim Values As String() = sr.ReadLine.Split({" ", ","}, StringSplitOptions.RemoveEmptyEntries)

        'reading the real impedance functions
        Do Until Values(0) = "!"
            Values = sr.ReadLine.Split({" ", ","}, StringSplitOptions.RemoveEmptyEntries)

            If Values(0) = "!" Then Exit Do

            For j = 0 To 5
                ' Every function gets the same frequency, so the six lists stay the same length.
                ImpedanceRealFunctions(j).Frequency.Add(Values(0))
            Next

            For j = 0 To 5
                ' A row has 13 fields: for j = 2 the real value is field 5 and the imaginary value
                ' is field 6.
                ImpedanceRealFunctions(j).RealValues.Add(Values(1 + j * 2))
                ImpedanceRealFunctions(j).ImaginaryValues.Add(Values(2 + j * 2))

            Next
        Loop

        ' Consumes the "IFsM" header line.
        Values = sr.ReadLine.Split({" ", ","}, StringSplitOptions.RemoveEmptyEntries)

        'reading the magnitude impedance functions
        Do Until Values(0) = "!"
            Values = sr.ReadLine.Split({" ", ","}, StringSplitOptions.RemoveEmptyEntries)

            If Values(0) = "!" Then Exit Do

            For j = 0 To 5
                ImpedanceMagnitudeFunctions(j).Frequency.Add(Values(0))
            Next

            For j = 0 To 5
                ImpedanceMagnitudeFunctions(j).RealValues.Add(Values(1 + j * 2))
                ImpedanceMagnitudeFunctions(j).ImaginaryValues.Add(Values(2 + j * 2))

            Next
        Loop

    End Sub



    ''' <summary>
    ''' Draws a soil layer at the foundation base, zc − H, as a square of side 0.8 times the larger
    ''' plan side: 3 by 3 gives 2.4. It returns whatever drawSoilLayer returns.
    ''' </summary>
    Public Function DrawLayer(xc, yc, zc, idlayer)

        Dim Ly As Double = Me.Ly
        Dim Lx As Double = Me.Lx
        Dim H As Double = Me.H
        Return SoilBoring.drawSoilLayer(xc, yc, zc - H, 0.8 * Math.Max(Ly, Lx), 0.8 * Math.Max(Ly, Lx), idlayer)


    End Function


End Class
