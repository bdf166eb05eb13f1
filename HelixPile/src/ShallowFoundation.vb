''' <summary>
''' Holds input data for a pile group and for a shallow foundation slab, and turns a slab on layered
''' soil into two sets of six impedance functions. A caller builds a ShallowFoundation and then
''' calls PerformOrderReduction with a working folder. That writes a model there and runs three
''' external programs in fixed order, each waiting for the previous one. It then reads two output
''' files from the same folder into ImpedancesM and ImpedancesR. The pile group class only stores
''' geometry and a soil boring, and its mesh routine is empty.
''' </summary>
Public Class PilegroupLORNETIA
    Public id As Integer
    Public NumX As Integer
    Public NumY As Integer
    Public SpacingX As Double
    Public SpacingY As Double
    Public PileDiameter As Double
    Public pileLength As Double
    Public SlabH As Double
    Public SlabLx As Double
    Public SlabLy As Double
    ''' <summary>
    ''' Parameters are untyped, so each argument arrives as Object and is converted when assigned to
    ''' the typed field.
    ''' </summary>
    Public Sub New(NumX, numY, sx, sy, pilediameter, pilelength, H, Lx, Ly, soilboring)
        Me.NumX = NumX
        Me.NumY = numY
        Me.SpacingX = sx
        Me.SpacingY = sy
        Me.PileDiameter = pilediameter
        Me.pileLength = pilelength
        Me.SlabH = H
        Me.SlabLx = Lx
        Me.SlabLy = Ly
    End Sub
    Public Sub New()
    End Sub
    Public SoilBoring As SoilBoring
    Public Sub DefineMesh()
    End Sub
End Class

''' <summary>
''' Stores slab size, elastic properties and a soil boring for one foundation, plus the impedance
''' results filled in after order reduction.
''' </summary>
Public Class ShallowFoundation
    Public type As String = ""
    Public id As Integer

    Public SlabH As Double
    Public SlabB As Double
    Public SlabL As Double

    Public ElasticModulus As Double
    Public PoissonRatio As Double
    Public Density As Double
    Public boring As New SoilBoring
    Public rigidbottom As Boolean
    ''' <summary>
    ''' Becomes True only after all four reduction steps have returned.
    ''' </summary>
    Public ModelReductionCompleted As Boolean = False
    ''' <summary>
    ''' Both lists hold six entries in the order X, Y, Z, XX, YY, ZZ. GenerateLPmodels relies on
    ''' that index order when it maps file columns to functions.
    ''' </summary>
    Public ImpedancesR As New List(Of ImpedanceFunction)
    Public ImpedancesM As New List(Of ImpedanceFunction)
    ''' <summary>
    ''' Assigned by CreateOpenSeesModelTcl from the returned model graphics, so it stays Nothing
    ''' until that runs.
    ''' </summary>
    Public Graphics As GraphicsObjectIntLORNETIA

    Public Sub New(id, slabH, slabL, slabB, E, v, rho, geolayers, rigidbottom)
        Me.id = id
        Me.SlabH = slabH
        Me.SlabB = slabB
        Me.SlabL = slabL
        Me.ElasticModulus = E
        Me.PoissonRatio = v
        Me.Density = rho
        ' The boring's layers and bottom flag are overwritten with the constructor arguments,
        ' replacing those of the freshly created boring.
        Me.boring.Layers = geolayers
        Me.boring.rigidbottom = rigidbottom
        ImpedancesR.Clear()
        ImpedancesR.Add(New ImpedanceFunction("X"))
        ImpedancesR.Add(New ImpedanceFunction("Y"))
        ImpedancesR.Add(New ImpedanceFunction("Z"))
        ImpedancesR.Add(New ImpedanceFunction("XX"))
        ImpedancesR.Add(New ImpedanceFunction("YY"))
        ImpedancesR.Add(New ImpedanceFunction("ZZ"))
        ImpedancesM.Clear()
        ImpedancesM.Add(New ImpedanceFunction("X"))
        ImpedancesM.Add(New ImpedanceFunction("Y"))
        ImpedancesM.Add(New ImpedanceFunction("Z"))
        ImpedancesM.Add(New ImpedanceFunction("XX"))
        ImpedancesM.Add(New ImpedanceFunction("YY"))
        ImpedancesM.Add(New ImpedanceFunction("ZZ"))
    End Sub
    ''' <summary>
    ''' The steps must run in this order because each external program reads files the previous step
    ''' left in url. url is joined directly to file names, so it must end with a path separator; for
    ''' example, "run\" gives "run\OpenSeesMP.exe".
    ''' </summary>
    Public Sub PerformOrderReduction(url)
        CreateOpenSeesModelTcl(url)
        RunOpenSeesAnalysis(url)
        GenerateIFs(url)
        GenerateLPmodels(url)
        ' A non-zero exit code in any step only shows a message box and does not stop the
        ' sequence, so the flag is set regardless.
        ModelReductionCompleted = True
    End Sub
    Public Sub CreateOpenSeesModelTcl(url)
        Graphics = FoundationModels.ShallowFoundationModel(Me.SlabB, Me.SlabL, Me.SlabH, Me.ElasticModulus, Me.PoissonRatio, Me.Density, Me.boring.Layers, Me.boring.rigidbottom, url)
    End Sub
    Public Sub RunOpenSeesAnalysis(url)
        ' Create a ProcessStartInfo instance
        Dim processInfo As New System.Diagnostics.ProcessStartInfo()

        ' Set the FileName to the executable you want to run
        processInfo.FileName = url + "OpenSeesMP.exe"
        ' Model.tcl is a relative name, so it resolves against WorkingDirectory, which is the
        ' folder where CreateOpenSeesModelTcl wrote the model.
        processInfo.Arguments = "Model.tcl"
        ' Set the WorkingDirectory to the folder containing the executable
        processInfo.WorkingDirectory = url

        ' Set the WindowStyle
        processInfo.WindowStyle = ProcessWindowStyle.Hidden

        ' Create and start the process
        Dim proc As Process = Process.Start(processInfo)

        ' Wait for the process to exit
        proc.WaitForExit()

        ' Check the exit code
        Dim exitCode As Integer = proc.ExitCode
        ' A failure is reported but not thrown, so the caller continues to the next step.
        If exitCode <> 0 Then
            MsgBox("Error executing subprocess, Exit Code: " & exitCode)
        End If


    End Sub
    Public Sub GenerateIFs(url)
        ' Create a ProcessStartInfo instance
        Dim processInfo As New System.Diagnostics.ProcessStartInfo()

        ' Set the FileName to the executable you want to run
        processInfo.FileName = url + "IFs.exe"

        ' Set the WorkingDirectory to the folder containing the executable
        processInfo.WorkingDirectory = url

        ' Set the WindowStyle
        processInfo.WindowStyle = ProcessWindowStyle.Hidden

        ' Create and start the process
        Dim proc As Process = Process.Start(processInfo)

        ' Wait for the process to exit
        proc.WaitForExit()

        ' Check the exit code
        Dim exitCode As Integer = proc.ExitCode
        If exitCode <> 0 Then
            MsgBox("Error executing subprocess, Exit Code: " & exitCode)
        End If
    End Sub
    Public Sub GenerateLPmodels(url)
        ' Create a ProcessStartInfo instance
        Dim processInfo As New System.Diagnostics.ProcessStartInfo()

        ' Set the FileName to the executable you want to run
        processInfo.FileName = url + "LPintModelsGen.exe"

        ' Set the WorkingDirectory to the folder containing the executable
        processInfo.WorkingDirectory = url

        ' Set the WindowStyle
        processInfo.WindowStyle = ProcessWindowStyle.Hidden

        ' Create and start the process
        Dim proc As Process = Process.Start(processInfo)

        ' Wait for the process to exit
        proc.WaitForExit()

        ' Check the exit code
        Dim exitCode As Integer = proc.ExitCode
        If exitCode <> 0 Then
            MsgBox("Error executing subprocess, Exit Code: " & exitCode)
        End If

        ' Each line is split on spaces with empty entries dropped, so runs of spaces count as one.
        ' Column 0 is shared by all six functions, and columns (1,2), (3,4) through (11,12) go to
        ' functions 0 to 5. A line with fewer than 13 tokens throws an index error. Points are
        ' appended, so a second call adds duplicates.
        Dim strFile As String = url + "M_P_ADDsub.OUT"
        Dim sr As New IO.StreamReader(strFile)
        Do While sr.EndOfStream = False
            Dim dataarray As String() = sr.ReadLine.Split(New String() {" ", vbCrLf}, System.StringSplitOptions.RemoveEmptyEntries)
            ImpedancesM(0).AddPoint(dataarray(0), dataarray(1), dataarray(2))
            ImpedancesM(1).AddPoint(dataarray(0), dataarray(3), dataarray(4))
            ImpedancesM(2).AddPoint(dataarray(0), dataarray(5), dataarray(6))
            ImpedancesM(3).AddPoint(dataarray(0), dataarray(7), dataarray(8))
            ImpedancesM(4).AddPoint(dataarray(0), dataarray(9), dataarray(10))
            ImpedancesM(5).AddPoint(dataarray(0), dataarray(11), dataarray(12))
        Loop
        ' The reader is closed before sr is reused for the second file.
        sr.Close()

        ' This file has the same 13-column layout and fills ImpedancesR in the same index order.
        strFile = url + "P_P_ADDsub.OUT"
        sr = New IO.StreamReader(strFile)
        Do While sr.EndOfStream = False
            Dim dataarray As String() = sr.ReadLine.Split(New String() {" ", vbCrLf}, System.StringSplitOptions.RemoveEmptyEntries)
            ImpedancesR(0).AddPoint(dataarray(0), dataarray(1), dataarray(2))
            ImpedancesR(1).AddPoint(dataarray(0), dataarray(3), dataarray(4))
            ImpedancesR(2).AddPoint(dataarray(0), dataarray(5), dataarray(6))
            ImpedancesR(3).AddPoint(dataarray(0), dataarray(7), dataarray(8))
            ImpedancesR(4).AddPoint(dataarray(0), dataarray(9), dataarray(10))
            ImpedancesR(5).AddPoint(dataarray(0), dataarray(11), dataarray(12))
        Loop
        sr.Close()
    End Sub

    ''' <summary>
    ''' Draws a soil layer placed one slab thickness below zc, over a square 12 times the larger
    ''' slab side. For example, SlabB 2 and SlabL 3 give a square of 36 by 36.
    ''' </summary>
    Public Function DrawLayer(xc, yc, zc, idlayer)

        Return boring.drawSoilLayer(xc, yc, zc - SlabH, Math.Max(SlabB, SlabL) * 12, Math.Max(SlabB, SlabL) * 12, idlayer)

    End Function

End Class
