''' <summary>
''' Models a hollow rectangular reinforced-concrete box section as an inelastic fiber section. It
''' derives confined-core, cover and steel material models from the shared AppState material tables,
''' lays out eight lines of longitudinal bars, and writes materials, concrete patches and bar layers
''' for an OpenSees analysis through GenerateSection. Both constructors, reloadProperties and load
''' recompute the materials and rebuild longSteel, so bar positions are available to the damage,
''' charting and drawing code without generating the section first. GenerateSection also fixes the
''' three strain sampling points in gauss6, and the recorder export, getPlane and everything built
''' on it read those same points, so GenerateSection has to run before them. The remaining members
''' build 3D graphics buffers for a 12-vertex outline and search mesh densities by rerunning
''' OpenSees through SECOPTgetAccuracy.
''' </summary>
Public Class ConcreteRecHollowLORNETIA
    Inherits InelasticSectionLORNETIA
    Public type As String = ""
    Public Name As String
    ''' <summary>
    ''' Drawing helper shared by Draw2DSectionNoStrains and Draw2DSection; each of them re-defines
    ''' it against the target PictureBox before drawing.
    ''' </summary>
    Private disp3d As New graphics2dLORNETIA
    'geometric properties
    Public Width, Height, FlangeThicknessX, FlangeThicknessY, CoverX, CoverY, nbarsXout, nbarsYout, nbarsXin, nbarsYin, DLong, Dtrans, NumTransXWeb, NumTransYWeb, NumTransXFlange, NumTransYFlange As Double
    ''' <summary>
    ''' Default used by the name-only constructor; the other initializers overwrite it. It divides
    ''' As2 in every core computation, so a value of zero makes the confinement terms non-finite.
    ''' </summary>
    Public StirrupSpacing As Double = 16 'spacing
    ''' <summary>
    ''' Elastic modulus of the concrete. Every initializer refreshes it, and GenerateSection uses it
    ''' for the stiffness term it adds to Scale.
    ''' </summary>
    Private Ec As Double
    ''' <summary>
    ''' Zero-based indexes into AppState.ConcreteMaterials.concretes and
    ''' AppState.SteelMaterials.steels. save writes them one-based, and load subtracts one again.
    ''' </summary>
    Public concMat, steelMat As Integer

    'mataerial factories
    Private core As New concPopovicLORNETIA 'core concrete with whole transverse reinforcement
    Private cover As New concPopovicLORNETIA 'cover concrete
    Private steely As New steel01LORNETIA 'longitudinal steel model
    ''' <summary>
    ''' Bar positions along eight straight lines. Every initializer and GenerateSection rebuild it,
    ''' and the damage checks, charts and drawings read it through rebarlist.
    ''' </summary>
    Private longSteel As New LongitudinalSteelBatch
    ''' <summary>
    ''' Concrete patch batch; only GenerateSection clears and refills it.
    ''' </summary>
    Private qConc As New ConcreteBatch
    ''' <summary>
    ''' Three strain sampling points. All start at the origin and receive real coordinates only in
    ''' GenerateSection; after that, getPlane fits a strain plane through them and
    ''' exportPerformanceRecorders writes their coordinates.
    ''' </summary>
    Private gauss6() As fiber = {New fiber(0, 0, 0), New fiber(0, 0, 0), New fiber(0, 0, 0)}

    ''' <summary>
    ''' Buffer sizes matching the graphics methods below: 36 vertex floats (12 points times x, y,
    ''' z), 16 face indices (4 quads), 32 side indices (8 quads to the previous section), and 16
    ''' wire and 16 wire-side indices (8 segments each).
    ''' </summary>
    Public numVertex As Integer = 36
    Public numIndices As Integer = 16
    Public numSideNdices As Integer = 32
    Public numWireIndices As Integer = 16
    Public numWireSideIndices As Integer = 16

    'constructor #1

    Sub New(ByVal name As Object)
        ' Builds a section from a fixed geometry and the first entries of the material tables;
        ' only the name comes from the caller.
        Me.Name = name
        'get geometric properties
        Height = 643
        Width = 8.01 * 111
        FlangeThicknessX = 17
        FlangeThicknessY = 17
        nbarsXout = 4.36 * 45 ' equal steel in X direction (as "concentrated load") in cm2
        nbarsYout = 3.43 * 25.35 ' equal steel in Y direction (as "distributed load") in cm2
        nbarsXin = 1 * 97 ' equal steel in X direction for upper and bottom flanges in cm2
        nbarsYin = 1 * 359 ' equal steel in Y direction for left and right web in cm2
        DLong = (44 - 34.72) ' diameter of longitudinal bar in mm
        Dtrans = (60 - 7.26 - 34.72) ' diameter of transverse
        CoverX = 2.54 / 10 * (32 - 23.75) / 2 'cover thickness for longitudinal reinforcement in mm
        CoverY = 2.54 / 10 * (32 - 23.75) / 2 'cover thickness for longitudinal reinforcement in mm

        ' Both materials point at the first table entries, so AppState must hold at least one
        ' concrete and one steel before this constructor runs.
        concMat = 0
        steelMat = 0

        ' get contrete properties
        Dim FcMean As Double = AppState.ConcreteMaterials.concretes(concMat).FcMean ' in MPa
        Dim ecPeak As Double = AppState.ConcreteMaterials.concretes(concMat).PeakStrain
        Dim FyMean As Double = AppState.SteelMaterials.steels(steelMat).FyMean
        Dim rho As Double = AppState.ConcreteMaterials.concretes(concMat).Density


        ' Equal to about 15,672 times the square root of FcMean; for FcMean = 30 MPa it gives
        ' 145,340 * 0.5906, roughly 85,840 MPa.
        Ec = 1690 * Math.Sqrt(FcMean / 86) * 86 ' in MPa Kent in 1971 found a relatio between modulus of elasticity and compressive strength based on tests for normal weight concrete as Ec=1820*Sqrt(FcMean)
        'Full confined properties

        cover = New concPopovicLORNETIA(FcMean, ecPeak, 96 * ecPeak, Ec, rho)

        ' To calculate contrete core (due to whole reinformcemnt- equation with limits of Nc and sc as concrete model is in compression only) 
        Dim Nc = 1 * Width
        ' This constructor derives the core differently from the others. It uses Width for Nc and
        ' both X bar counts against FlangeThicknessX * Width, scales fc by 0.85 and doubles Es2.
        ' reloadProperties, load and the full constructor instead use 2 * FlangeThicknessX and
        ' four times nbarsYout, so the same geometry yields a different core model after
        ' reloadProperties.
        Dim sc = (nbarsXout + nbarsXin) * (DLong) ^ 2 * Math.PI / 4 / (FlangeThicknessX * Width)
        ' The 3.1416 factors cancel, leaving As2 = 4 * (transverse bar area) / (StirrupSpacing *
        ' Nc). For Dtrans = 10, StirrupSpacing = 100 and Nc = 200 this is 4 * 78.54 / 20,000 =
        ' 0.0157.
        Dim As2 = (Dtrans) ^ 2 * Math.PI / 4 * 3.1416 * Nc / (3.1416 * StirrupSpacing * (Nc) ^ 2 / 4)
        ' Effective confining stress: FyMean * As2 / 2 is reduced by the spacing term
        ' StirrupSpacing / (2 * Nc * (1 - sc)). If sc reaches 1, that divisor becomes zero.
        Dim se As Double = (1 - StirrupSpacing / 2 / Nc / (1 - sc)) * FyMean * As2 / 2
        ' Confined core strength. With se / FcMean = 0.1 the bracket is -1.254 + 2.254 * 1.339 -
        ' 0.2, about 1.565, so the core reaches 1.565 FcMean before the 0.85 factor.
        Dim fc = 0.85 * FcMean * (-1.254 + 2.254 * Math.Sqrt(1 + 7.94 * se / FcMean) - 2 * se / FcMean)
        ' Peak strain grows with the strength gain: fc / FcMean = 1.565 gives ec0 = ecPeak * (1 +
        ' 5 * 0.565), about 3.83 ecPeak.
        Dim ec0 = ecPeak * (1 + 5 * ((fc / FcMean) - 1))
        ' Third core argument. For As2 = 0.0157, FyMean = 400 and fc = 40 the inner term is
        ' 0.00195 + 0.003 * 0.314, about 0.00289; this constructor doubles it to about 0.00579.
        Dim Es2 = 2 * (0.00195 + 0.003 * (2 * As2 * FyMean / fc))

        ' The confined core replaces the default instance. GenerateSection writes it as
        ' materialId, and the damage and drawing code read its ec and ecu limits.
        core = New concPopovicLORNETIA(fc, ec0, Es2, Ec, rho)
        ' Steel parameters Menegotto and Pinto (1973)
        steely = New steel01LORNETIA(FyMean, 200000, 0.002)


        ' The bar list is rebuilt from scratch here, as in every initializer, so damage checks and
        ' drawings can use the bars before GenerateSection runs.
        longSteel.clear()
        ' Area of one longitudinal bar, pi * DLong^2 / 4; DLong = 20 gives 314.16. All eight lines
        ' share this value.
        Dim A As Double = (DLong) ^ 2 * Math.PI / 4

        ' All coordinates are centred on the section, so x runs from -Width/2 to Width/2 and y
        ' from -Height/2 to Height/2. The outer top and bottom rows span the width between side
        ' covers at y = ±(Height/2 - CoverY), with nbarsXout bars each.
        longSteel.addLine(-(Width / 2 - CoverX), Height / 2 - CoverY, Width / 2 - CoverX, Height / 2 - CoverY, nbarsXout, A)
        longSteel.addLine(-(Width / 2 - CoverX), -Height / 2 + CoverY, Width / 2 - CoverX, -Height / 2 + CoverY, nbarsXout, A)
        ' Inner flange rows sit one cover inside each flange, measured from its inner face, at y =
        ' ±(Height/2 - FlangeThicknessY + CoverY). They span only between the inner faces of the
        ' side walls.
        longSteel.addLine(-Width / 2 + FlangeThicknessX, Height / 2 - FlangeThicknessY + CoverY, Width / 2 - FlangeThicknessX, Height / 2 - FlangeThicknessY + CoverY, nbarsXin, A)
        longSteel.addLine(-Width / 2 + FlangeThicknessX, -Height / 2 + FlangeThicknessY - CoverY, Width / 2 - FlangeThicknessX, -Height / 2 + FlangeThicknessY - CoverY, nbarsXin, A)
        ' Outer columns at x = ±(Width/2 - CoverX) run the height between covers with nbarsYout
        ' bars each; their ends reach the same corner points as the outer rows.
        longSteel.addLine(Width / 2 - CoverX, -(Height / 2 - CoverY), Width / 2 - CoverX, Height / 2 - CoverY, nbarsYout, A)
        longSteel.addLine(-Width / 2 + CoverX, -(Height / 2 - CoverY), -Width / 2 + CoverX, Height / 2 - CoverY, nbarsYout, A)
        ' Inner wall columns lie one cover inside each wall, measured from its inner face, at x =
        ' ±(Width/2 - FlangeThicknessX + CoverX). They span only between the flanges' inner faces.
        longSteel.addLine(Width / 2 - FlangeThicknessX + CoverX, -Height / 2 + FlangeThicknessY, Width / 2 - FlangeThicknessX + CoverX, Height / 2 - FlangeThicknessY, nbarsYin, A)
        longSteel.addLine(-Width / 2 + FlangeThicknessX - CoverX, -Height / 2 + FlangeThicknessY, -Width / 2 + FlangeThicknessX - CoverX, Height / 2 - FlangeThicknessY, nbarsYin, A)


    End Sub

    ''' <summary>
    ''' Recomputes materials and bar lines from the current fields and material indexes. Call it
    ''' after editing geometry, bar counts or the AppState material entries. It leaves gauss6 and
    ''' the concrete patches untouched.
    ''' </summary>
    Public Sub reloadProperties()
        ' get contrete properties
        Dim FcMean As Double = AppState.ConcreteMaterials.concretes(concMat).FcMean ' in MPa
        Dim ecPeak As Double = AppState.ConcreteMaterials.concretes(concMat).PeakStrain
        Dim FyMean As Double = AppState.SteelMaterials.steels(steelMat).FyMean
        Dim rho As Double = AppState.ConcreteMaterials.concretes(concMat).Density


        Ec = 1690 * Math.Sqrt(FcMean / 86) * 86 ' in MPa Kent in 1971 found a relatio between modulus of elasticity and compressive strength based on tests for normal weight concrete as Ec=1820*Sqrt(FcMean)
        'Full confined properties

        cover = New concPopovicLORNETIA(FcMean, ecPeak, 96 * ecPeak, Ec, rho)

        ' To calculate contrete core (due to whole reinformcemnt- equation with limits of Nc and sc as concrete model is in compression only) 
        Dim Nc = 2 * FlangeThicknessX 'we consider top and bottom flang in the first condition and left and right web in the second one
        ' Bar area ratio against a circle of diameter 2 * FlangeThicknessX. With nbarsYout = 5,
        ' DLong = 20 and FlangeThicknessX = 200 it is 20 * 314.16 / 125,664 = 0.05.
        Dim sc = (nbarsYout + nbarsYout + nbarsYout + nbarsYout) * (DLong) ^ 2 * Math.PI / 4 / (3.1416 * (2 * FlangeThicknessX) ^ 2 / 4)
        Dim As2 = (Dtrans) ^ 2 * Math.PI / 4 * 3.1416 * Nc / (3.1416 * StirrupSpacing * (Nc) ^ 2 / 4)
        ' se falls to zero when StirrupSpacing equals 2 * Nc * (1 - sc), and turns negative for
        ' wider spacing, which pushes fc below FcMean.
        Dim se As Double = (1 - StirrupSpacing / 2 / Nc / (1 - sc)) * FyMean * As2 / 2
        ' With se = 0 the bracket is -1.254 + 2.254 = 1, so unconfined concrete keeps fc = FcMean;
        ' no 0.85 factor is applied here.
        Dim fc = FcMean * (-1.254 + 2.254 * Math.Sqrt(1 + 7.94 * se / FcMean) - 2 * se / FcMean)
        Dim ec0 = ecPeak * (1 + 5 * ((fc / FcMean) - 1))
        ' Es2 is used without doubling here; for As2 = 0.0157, FyMean = 400 and fc = 40 it is
        ' about 0.00289.
        Dim Es2 = 0.00195 + 0.003 * (2 * As2 * FyMean / fc)

        ' Replacing core also changes the ec and ecu limits used by getDamage, Draw2DSection,
        ' limistate and the charts.
        core = New concPopovicLORNETIA(fc, ec0, Es2, Ec, rho)
        ' Steel parameters Menegotto and Pinto (1973)
        steely = New steel01LORNETIA(FyMean, 200000, 0.002)

        ' These are the same eight bar lines as in the constructors and load. Any change to the
        ' layout has to be repeated in every initializer and in GenerateSection.
        longSteel.clear()
        Dim A As Double = (DLong) ^ 2 * Math.PI / 4

        longSteel.addLine(-(Width / 2 - CoverX), Height / 2 - CoverY, Width / 2 - CoverX, Height / 2 - CoverY, nbarsXout, A)
        longSteel.addLine(-(Width / 2 - CoverX), -Height / 2 + CoverY, Width / 2 - CoverX, -Height / 2 + CoverY, nbarsXout, A)
        longSteel.addLine(-Width / 2 + FlangeThicknessX, Height / 2 - FlangeThicknessY + CoverY, Width / 2 - FlangeThicknessX, Height / 2 - FlangeThicknessY + CoverY, nbarsXin, A)
        longSteel.addLine(-Width / 2 + FlangeThicknessX, -Height / 2 + FlangeThicknessY - CoverY, Width / 2 - FlangeThicknessX, -Height / 2 + FlangeThicknessY - CoverY, nbarsXin, A)
        longSteel.addLine(Width / 2 - CoverX, -(Height / 2 - CoverY), Width / 2 - CoverX, Height / 2 - CoverY, nbarsYout, A)
        longSteel.addLine(-Width / 2 + CoverX, -(Height / 2 - CoverY), -Width / 2 + CoverX, Height / 2 - CoverY, nbarsYout, A)
        longSteel.addLine(Width / 2 - FlangeThicknessX + CoverX, -Height / 2 + FlangeThicknessY, Width / 2 - FlangeThicknessX + CoverX, Height / 2 - FlangeThicknessY, nbarsYin, A)
        longSteel.addLine(-Width / 2 + FlangeThicknessX - CoverX, -Height / 2 + FlangeThicknessY, -Width / 2 + FlangeThicknessX - CoverX, Height / 2 - FlangeThicknessY, nbarsYin, A)

    End Sub

    ''' <summary>
    ''' Parameter order is width, height, outer X, outer Y, inner X, inner Y bar counts, wall
    ''' thicknesses, covers, bar diameters, spacing, then zero-based material indexes. This order
    ''' differs from the field order used by save and load, and CopyMe relies on it.
    ''' </summary>
    Sub New(ByVal bx As Object, ByVal by As Object, ByVal nbarsxout As Object, ByVal nbarsyout As Object, ByVal nbarsxin As Object, ByVal nbarsyin As Object,
                ByVal tx As Object, ByVal ty As Object, ByVal hcx As Object, ByVal hcy As Object, ByVal DLong As Object, ByVal Dtrans As Object,
                ByVal S As Object, ByVal concMat As Object, ByVal steelMat As Object)
        Me.Width = bx
        Me.Height = by
        Me.nbarsXout = nbarsxout
        Me.nbarsXin = nbarsxin
        Me.nbarsYout = nbarsyout
        Me.nbarsYin = nbarsyin
        Me.DLong = DLong
        Me.Dtrans = Dtrans
        Me.StirrupSpacing = S
        Me.FlangeThicknessX = tx
        Me.FlangeThicknessY = ty
        Me.CoverX = hcx
        Me.CoverY = hcy
        Me.concMat = concMat
        Me.steelMat = steelMat


        ' get contrete properties
        Dim FcMean As Double = AppState.ConcreteMaterials.concretes(concMat).FcMean ' in MPa
        Dim ecPeak As Double = AppState.ConcreteMaterials.concretes(concMat).PeakStrain
        Dim FyMean As Double = AppState.SteelMaterials.steels(steelMat).FyMean
        Dim rho As Double = AppState.ConcreteMaterials.concretes(concMat).Density


        Ec = 1690 * Math.Sqrt(FcMean / 86) * 86 ' in MPa 
        'Full confined properties

        cover = New concPopovicLORNETIA(FcMean, ecPeak, 96 * ecPeak, Ec, rho)


        ' To calculate contrete core (due to whole reinformcemnt- equation with limits of Nc and sc as concrete model is in compression only) 
        Dim Nc As Double = 2 * tx 'we consider top and bottom flang in the first condition and left and right web in the second one
        Dim sc As Double = (nbarsyout + nbarsyout + nbarsyout + nbarsyout) * (DLong) ^ 2 * Math.PI / 4 / (3.1416 * (2 * tx) ^ 2 / 4)
        Dim As2 As Double = (Dtrans) ^ 2 * Math.PI / 4 * 3.1416 * Nc / (3.1416 * S * (Nc) ^ 2 / 4)
        Dim se As Double = (1 - S / 2 / Nc / (1 - sc)) * FyMean * As2 / 2
        Dim fc = FcMean * (-1.254 + 2.254 * Math.Sqrt(1 + 7.94 * se / FcMean) - 2 * se / FcMean)
        Dim ec0 = ecPeak * (1 + 5 * ((fc / FcMean) - 1))
        Dim Es2 = 0.00195 + 0.003 * (2 * As2 * FyMean / fc)

        core = New concPopovicLORNETIA(fc, ec0, Es2, Ec, rho)
        ' Steel parameters Menegotto and Pinto (1973)
        steely = New steel01LORNETIA(FyMean, 200000, 0.002)

        longSteel.clear()
        ' G holds the bar area as an Object; its value is the same pi * DLong^2 / 4 used by the
        ' other initializers.
        Dim G As Object = (DLong) ^ 2 * Math.PI / 4

        ' Same eight bar lines as the other initializers, written with the raw arguments bx, by,
        ' tx, ty, hcx and hcy instead of the fields they were just copied into.
        longSteel.addLine(-(bx / 2 - hcx), by / 2 - hcy, bx / 2 - hcx, by / 2 - hcy, nbarsxout, G)
        longSteel.addLine(-(bx / 2 - hcx), -by / 2 + hcy, bx / 2 - hcx, -by / 2 + hcy, nbarsxout, G)
        longSteel.addLine(-bx / 2 + tx, by / 2 - ty + hcy, bx / 2 - tx, by / 2 - ty + hcy, nbarsxin, G)
        longSteel.addLine(-bx / 2 + tx, -by / 2 + ty - hcy, bx / 2 - tx, -by / 2 + ty - hcy, nbarsxin, G)
        longSteel.addLine(bx / 2 - hcx, -(by / 2 - hcy), bx / 2 - hcx, by / 2 - hcy, nbarsyout, G)
        longSteel.addLine(-bx / 2 + hcx, -(by / 2 - hcy), -bx / 2 + hcx, by / 2 - hcy, nbarsyout, G)
        longSteel.addLine(bx / 2 - tx + hcx, -by / 2 + ty, bx / 2 - tx + hcx, by / 2 - ty, nbarsyin, G)
        longSteel.addLine(-bx / 2 + tx - hcx, -by / 2 + ty, -bx / 2 + tx - hcx, by / 2 - ty, nbarsyin, G)
    End Sub

    ''' <summary>
    ''' The copy goes through the full constructor, so its materials are recomputed from the current
    ''' AppState tables rather than copied, and Name is carried over separately. The copy starts
    ''' with its own gauss6 and qConc, so GenerateSection has to run on it too.
    ''' </summary>
    Public Function CopyMe()
        Dim output As New ConcreteRecHollowLORNETIA(Width, Height, nbarsXout, nbarsYout, nbarsXin, nbarsYin, FlangeThicknessX, FlangeThicknessY, CoverX, CoverY, DLong, Dtrans, StirrupSpacing, concMat, steelMat) With {.Name = Name}
        Return output
    End Function

    ''' <summary>
    ''' Reads a record already split into words. words(0) is skipped, since save writes the record
    ''' after a "Sec" tag; words 1 to 16 follow the same order as save. Fields are assigned before
    ''' the materials are recomputed, because the computation reads them.
    ''' </summary>
    Public Sub load(ByVal words() As Object)
        Name = words(1)
        Width = words(2)
        Height = words(3)
        nbarsXout = words(4)
        nbarsXin = words(5)
        nbarsYout = words(6)
        nbarsYin = words(7)
        DLong = words(8)
        Dtrans = words(9)
        StirrupSpacing = words(10)
        FlangeThicknessX = words(11)
        FlangeThicknessY = words(12)
        CoverX = words(13)
        CoverY = words(14)
        ' The file stores one-based material numbers; subtracting one turns them back into table
        ' indexes, matching the +1 in save.
        concMat = words(15) - 1
        steelMat = words(16) - 1
        ' get contrete properties
        Dim FcMean As Double = AppState.ConcreteMaterials.concretes(concMat).FcMean ' in MPa
        Dim ecPeak As Double = AppState.ConcreteMaterials.concretes(concMat).PeakStrain
        Dim FyMean As Double = AppState.SteelMaterials.steels(steelMat).FyMean
        Dim rho As Double = AppState.ConcreteMaterials.concretes(concMat).Density


        Ec = 1690 * Math.Sqrt(FcMean / 86) * 86 ' in MPa Kent in 1971 found a relatio between modulus of elasticity and compressive strength based on tests for normal weight concrete as Ec=1820*Sqrt(FcMean)
        'Full confined properties

        cover = New concPopovicLORNETIA(FcMean, ecPeak, 96 * ecPeak, Ec, rho)


        ' To calculate contrete core (due to whole reinformcemnt- equation with limits of Nc and sc as concrete model is in compression only) 
        Dim Nc = 2 * FlangeThicknessX 'we consider top and bottom flang in the first condition and left and right web in the second one
        Dim sc = (nbarsYout + nbarsYout + nbarsYout + nbarsYout) * (DLong) ^ 2 * Math.PI / 4 / (3.1416 * (2 * FlangeThicknessX) ^ 2 / 4)
        Dim As2 = (Dtrans) ^ 2 * Math.PI / 4 * 3.1416 * Nc / (3.1416 * StirrupSpacing * (Nc) ^ 2 / 4)
        Dim se As Double = (1 - StirrupSpacing / 2 / Nc / (1 - sc)) * FyMean * As2 / 2
        Dim fc = FcMean * (-1.254 + 2.254 * Math.Sqrt(1 + 7.94 * se / FcMean) - 2 * se / FcMean)
        Dim ec0 = ecPeak * (1 + 5 * ((fc / FcMean) - 1))
        Dim Es2 = 0.00195 + 0.003 * (2 * As2 * FyMean / fc)

        core = New concPopovicLORNETIA(fc, ec0, Es2, Ec, rho)
        ' Steel parameters Menegotto and Pinto (1973)
        steely = New steel01LORNETIA(FyMean, 200000, 0.002)

        longSteel.clear()
        Dim A As Double = (DLong) ^ 2 * Math.PI / 4

        longSteel.addLine(-(Width / 2 - CoverX), Height / 2 - CoverY, Width / 2 - CoverX, Height / 2 - CoverY, nbarsXout, A)
        longSteel.addLine(-(Width / 2 - CoverX), -Height / 2 + CoverY, Width / 2 - CoverX, -Height / 2 + CoverY, nbarsXout, A)
        longSteel.addLine(-Width / 2 + FlangeThicknessX, Height / 2 - FlangeThicknessY + CoverY, Width / 2 - FlangeThicknessX, Height / 2 - FlangeThicknessY + CoverY, nbarsXin, A)
        longSteel.addLine(-Width / 2 + FlangeThicknessX, -Height / 2 + FlangeThicknessY - CoverY, Width / 2 - FlangeThicknessX, -Height / 2 + FlangeThicknessY - CoverY, nbarsXin, A)
        longSteel.addLine(Width / 2 - CoverX, -(Height / 2 - CoverY), Width / 2 - CoverX, Height / 2 - CoverY, nbarsYout, A)
        longSteel.addLine(-Width / 2 + CoverX, -(Height / 2 - CoverY), -Width / 2 + CoverX, Height / 2 - CoverY, nbarsYout, A)
        longSteel.addLine(Width / 2 - FlangeThicknessX + CoverX, -Height / 2 + FlangeThicknessY, Width / 2 - FlangeThicknessX + CoverX, Height / 2 - FlangeThicknessY, nbarsYin, A)
        longSteel.addLine(-Width / 2 + FlangeThicknessX - CoverX, -Height / 2 + FlangeThicknessY, -Width / 2 + FlangeThicknessX - CoverX, Height / 2 - FlangeThicknessY, nbarsYin, A)

    End Sub

    ''' <summary>
    ''' Writes one tab-separated record to file number 1, which the caller must already have open.
    ''' Fields appear in the order load reads them, after the "Sec" tag.
    ''' </summary>
    Public Sub save()
        Dim [structure] As String = ""
        [structure] = Name & vbTab & Width & vbTab & Height & vbTab & nbarsXout & vbTab & nbarsXin & vbTab & nbarsYout
        [structure] = [structure] & vbTab & nbarsYin & vbTab & DLong & vbTab & Dtrans & vbTab & StirrupSpacing & vbTab & FlangeThicknessX & vbTab & FlangeThicknessY & vbTab & CoverX & vbTab & CoverY & vbTab & concMat + 1 & vbTab & steelMat + 1
        PrintLine(1, vbTab & "Sec " & [structure])
    End Sub

    ''' <summary>
    ''' Writes the section to the open analysis file: three materials, four concrete patches, eight
    ''' bar layers and the section itself. sectionId and materialId are ByRef and advance by 1 and
    ''' 3, so consecutive sections do not reuse ids. meshS and meshB go to the wall patches and also
    ''' place the gauss6 points.
    ''' </summary>
    Sub GenerateSection(ByRef sectionId As Integer, ByRef materialId As Integer, Optional ByRef meshS As Integer = 4, Optional ByRef meshB As Integer = 10)

        ' Patches and bars are cleared before refilling, so repeated calls do not accumulate them.
        clearSection()
        qConc.clear()
        longSteel.clear()
        Dim A As Double = (DLong) ^ 2 * Math.PI / 4

        longSteel.addLine(-(Width / 2 - CoverX), Height / 2 - CoverY, Width / 2 - CoverX, Height / 2 - CoverY, nbarsXout, A)
        longSteel.addLine(-(Width / 2 - CoverX), -Height / 2 + CoverY, Width / 2 - CoverX, -Height / 2 + CoverY, nbarsXout, A)
        longSteel.addLine(-Width / 2 + FlangeThicknessX, Height / 2 - FlangeThicknessY + CoverY, Width / 2 - FlangeThicknessX, Height / 2 - FlangeThicknessY + CoverY, nbarsXin, A)
        longSteel.addLine(-Width / 2 + FlangeThicknessX, -Height / 2 + FlangeThicknessY - CoverY, Width / 2 - FlangeThicknessX, -Height / 2 + FlangeThicknessY - CoverY, nbarsXin, A)
        longSteel.addLine(Width / 2 - CoverX, -(Height / 2 - CoverY), Width / 2 - CoverX, Height / 2 - CoverY, nbarsYout, A)
        longSteel.addLine(-Width / 2 + CoverX, -(Height / 2 - CoverY), -Width / 2 + CoverX, Height / 2 - CoverY, nbarsYout, A)
        longSteel.addLine(Width / 2 - FlangeThicknessX + CoverX, -Height / 2 + FlangeThicknessY, Width / 2 - FlangeThicknessX + CoverX, Height / 2 - FlangeThicknessY, nbarsYin, A)
        longSteel.addLine(-Width / 2 + FlangeThicknessX - CoverX, -Height / 2 + FlangeThicknessY, -Width / 2 + FlangeThicknessX - CoverX, Height / 2 - FlangeThicknessY, nbarsYin, A)

        ' The bottom and top flanges span the full width, and the two side walls fill only the
        ' height between them, so the four rectangles cover the ring once without overlap. The 10
        ' and 4 counts here are fixed and independent of meshS and meshB.
        qConc.addRec(-Width / 2, -Height / 2, Width / 2, -Height / 2 + FlangeThicknessY, 10, 4)
        qConc.addRec(-Width / 2, Height / 2 - FlangeThicknessY, Width / 2, Height / 2, 10, 4)
        qConc.addRec(-Width / 2, -Height / 2 + FlangeThicknessY, -Width / 2 + FlangeThicknessX, Height / 2 - FlangeThicknessY, 4, 10)
        qConc.addRec(Width / 2 - FlangeThicknessX, -Height / 2 + FlangeThicknessY, Width / 2, Height / 2 - FlangeThicknessY, 4, 10)

        ' Each sampling point sits half a fiber in from an outer corner. FlangeThicknessX = 17
        ' with meshS = 4 gives an x offset of 2.125, and FlangeThicknessY = 17 with meshB = 10
        ' gives a y offset of 0.85. The points are bottom-left, bottom-right and top-right, and
        ' they stay non-collinear while Width and Height exceed twice these offsets, which
        ' getPlane needs.
        gauss6(0).x = -Width / 2 + FlangeThicknessX / meshS / 2
        gauss6(0).y = -Height / 2 + FlangeThicknessY / meshB / 2
        gauss6(1).x = Width / 2 - FlangeThicknessX / meshS / 2
        gauss6(1).y = -Height / 2 + FlangeThicknessY / meshB / 2
        gauss6(2).x = Width / 2 - FlangeThicknessX / meshS / 2
        gauss6(2).y = Height / 2 - FlangeThicknessY / meshB / 2

        ' Material ids: materialId is the confined core, materialId + 1 the cover and materialId +
        ' 2 the steel. The patches below reference materialId, and the bar layers reference
        ' materialId + 2.
        core.printmaterial(materialId)
        cover.printmaterial(materialId + 1)
        steely.printmaterial(materialId + 2)

        ' Flange patches receive (meshB, meshS) and wall patches (meshS, meshB), so the two counts
        ' are passed in swapped order between flanges and walls.
        InputSqPatch(materialId, meshB, meshS, -Width / 2, -Height / 2, Width / 2, -Height / 2 + FlangeThicknessY)
        InputSqPatch(materialId, meshB, meshS, -Width / 2, Height / 2 - FlangeThicknessY, Width / 2, Height / 2)
        InputSqPatch(materialId, meshS, meshB, -Width / 2, -Height / 2 + FlangeThicknessY, -Width / 2 + FlangeThicknessX, Height / 2 - FlangeThicknessY)
        InputSqPatch(materialId, meshS, meshB, Width / 2 - FlangeThicknessX, -Height / 2 + FlangeThicknessY, Width / 2, Height / 2 - FlangeThicknessY)

        ' The bar layers repeat the longSteel lines one by one with material materialId + 2, so a
        ' change to the bar layout has to be made in both places.
        InputstraightLayer(materialId + 2, nbarsXout, A, -(Width / 2 - CoverX), Height / 2 - CoverY, Width / 2 - CoverX, Height / 2 - CoverY)
        InputstraightLayer(materialId + 2, nbarsXout, A, -(Width / 2 - CoverX), -Height / 2 + CoverY, Width / 2 - CoverX, -Height / 2 + CoverY)
        InputstraightLayer(materialId + 2, nbarsXin, A, -Width / 2 + FlangeThicknessX, Height / 2 - FlangeThicknessY + CoverY, Width / 2 - FlangeThicknessX, Height / 2 - FlangeThicknessY + CoverY)
        InputstraightLayer(materialId + 2, nbarsXin, A, -Width / 2 + FlangeThicknessX, -Height / 2 + FlangeThicknessY - CoverY, Width / 2 - FlangeThicknessX, -Height / 2 + FlangeThicknessY - CoverY)
        InputstraightLayer(materialId + 2, nbarsYout, A, Width / 2 - CoverX, -(Height / 2 - CoverY), Width / 2 - CoverX, Height / 2 - CoverY)
        InputstraightLayer(materialId + 2, nbarsYout, A, -Width / 2 + CoverX, -(Height / 2 - CoverY), -Width / 2 + CoverX, Height / 2 - CoverY)
        InputstraightLayer(materialId + 2, nbarsYin, A, Width / 2 - FlangeThicknessX + CoverX, -Height / 2 + FlangeThicknessY, Width / 2 - FlangeThicknessX + CoverX, Height / 2 - FlangeThicknessY)
        InputstraightLayer(materialId + 2, nbarsYin, A, -Width / 2 + FlangeThicknessX - CoverX, -Height / 2 + FlangeThicknessY, -Width / 2 + FlangeThicknessX - CoverX, Height / 2 - FlangeThicknessY)

        ' Closed-box expression in the wall dimensions. Width = 100, Height = 50 and both
        ' thicknesses 10 give 2 * 90^2 * 40^2 / (1000 + 500 - 100 - 100), about 19,938.
        Dim Ix = 2 * (Width - FlangeThicknessY) ^ 2 * (Height - FlangeThicknessX) ^ 2 / (Width * FlangeThicknessY + Height * FlangeThicknessX - FlangeThicknessX ^ 2 - FlangeThicknessY ^ 2)
        ' Ec / 2.4 equals Ec / (2 * (1 + 0.2)). Scale is added to rather than reset, so each call
        ' increases it before PrintSection writes it.
        Scale += Ec / 2.4 * Ix
        PrintSection(sectionId, Scale)
        ' Advancing the ByRef ids lets the caller generate the next section directly;
        ' SECOPTgetAccuracy passes locals and discards the advanced values.
        sectionId += 1
        materialId += 3
    End Sub

    ''' <summary>
    ''' Ring area times core density: two full-width flanges plus two walls between them. Width =
    ''' 100, Height = 50 and thicknesses 10 give 2 * (1000 + 300) = 2600, which equals 5000 - 80 *
    ''' 30.
    ''' </summary>
    Public Function getMass()
        Return 2 * (Width * FlangeThicknessY + (Height - 2 * FlangeThicknessY) * FlangeThicknessX) * core.rho
    End Function

    ''' <summary>
    ''' Writes the header line for one element's record to file number 1, which must already be
    ''' open. The file name built here is the one ImportPerformanceRecorders and ImportFragility
    ''' later open under url.
    ''' </summary>
    Public Sub exportPerformanceFileOpen(analysisID, intPoint, pierid, eleId)
        Dim direc As Object = ("forcePanel" & analysisID & "loc" & pierid & "ele" & eleId & ".txt")
        PrintLine(1, "ELEMENT: " & analysisID & "loc" & pierid & "ele" & eleId & ", direction: " & direc)
    End Sub

    Public Sub exportPerformanceRecorders(analysisID, intPoint, pierid, eleId)
        ' The coordinates come from gauss6, so GenerateSection must have placed the points first.
        ' The three strains recorded here are later paired with the same points in getPlane.
        Dim coord As String = gauss6(0).x & "," & gauss6(0).y
        Dim output As String = "Ele: " & eleId & " Int Pt: " & intPoint & " LOC: " & coord & " "
        coord = gauss6(1).x & "," & gauss6(1).y
        output = output & " Int Pt: " & eleId & " Int Pt: " & intPoint & " LOC: " & coord & " "
        coord = gauss6(2).x & "," & gauss6(2).y
        output = output & " Int Pt: " & eleId & " Int Pt: " & intPoint & " LOC: " & coord & " " & Chr(34)
        PrintLine(1, "forcePanel" & analysisID & "loc" & pierid & "ele" & eleId & "," & output)
    End Sub

    Public Sub exportPerformanceFileClose(analysisID, intPoint, pierid, eleId)
        ' Closing line for the block begun by exportPerformanceFileOpen. The three export calls go
        ' to the same open file in open, recorders, close order.
        PrintLine(1, "}//force forcePanel" & analysisID & "loc" & pierid & "ele" & eleId)
    End Sub

    ''' <summary>
    ''' Reads the strain triplet recorded at one time step into strainDistribution. The first line
    ''' is read and dropped, and data lines are counted from 1, so timestep 1 is the line after it.
    ''' If the file has fewer lines than timestep, strainDistribution keeps its previous contents.
    ''' </summary>
    Public Sub ImportPerformanceRecorders(url, analysisID, pierid, eleId, timestep, ByRef strainDistribution)
        Dim outputaddress As String = url + "forcePanel" & analysisID & "loc" & pierid & "ele" & eleId & ".txt"
        Dim text As New IO.StreamReader(outputaddress)
        Dim actual() As String = text.ReadLine().Split({" ", vbTab}, StringSplitOptions.RemoveEmptyEntries)
        Dim i As Integer = 0

        'Investigate all time steps
        Do Until text.EndOfStream
            actual = text.ReadLine().Split({" ", vbTab}, StringSplitOptions.RemoveEmptyEntries)
            i += 1
            If i = timestep Then
                ' Only the first three tokens are used; getPlane pairs them with gauss6(0),
                ' gauss6(1) and gauss6(2) in this order.
                strainDistribution(0) = actual(0)
                strainDistribution(1) = actual(1)
                strainDistribution(2) = actual(2)
                Exit Do
            End If
        Loop
        text.Close()
    End Sub

    ''' <summary>
    ''' Fragility export reuses the performance recorder calls unchanged, so both write the same
    ''' lines and file names.
    ''' </summary>
    Public Sub exportFragilityFilesOpen(analysisID, intPoint, pierid, eleId)
        exportPerformanceFileOpen(analysisID, intPoint, pierid, eleId)
    End Sub

    Public Sub exportFragility(analysisID, intPoint, pierid, eleId)
        exportPerformanceRecorders(analysisID, intPoint, pierid, eleId)
    End Sub

    Public Sub exportFragilityFiles(analysisID, intPoint, pierid, eleId)
        exportPerformanceFileClose(analysisID, intPoint, pierid, eleId)
    End Sub

    ''' <summary>
    ''' Scans every recorded step and returns {maxCurvature, maxDamage}. maxCurvature is the
    ''' smallest getMinStrain value, starting from 86; maxDamage is the largest bar strain, starting
    ''' from 0.75. Because of these starting values, results never exceed 86 or fall below 0.75.
    ''' </summary>
    Public Function ImportFragility(url, analysisID, pierid, eleId) As Object
        Dim maxDamage As Double = 0.75 'm
        Dim maxCurvature As Double = 86 '1/m
        Dim inputaddress As String = url + "forcePanel" & analysisID & "loc" & pierid & "ele" & eleId & ".txt"
        Dim text As New IO.StreamReader(inputaddress)
        ' The first line is read and discarded, as in ImportPerformanceRecorders.
        Dim readed() As String = text.ReadLine().Split({" ", vbTab}, StringSplitOptions.RemoveEmptyEntries)
        Do Until text.EndOfStream
            readed = text.ReadLine().Split({" ", vbTab}, StringSplitOptions.RemoveEmptyEntries)
            Dim strainPatch() As String = {readed(0), readed(1), readed(2)}
            ' Each step refits the strain plane through the three sampling points, so gauss6 must
            ' match the points used when the file was written.
            Dim recPlane As Object = getPlane(strainPatch)
            maxCurvature = Math.Min(maxCurvature, getMinStrain(recPlane))
            For i = 0 To longSteel.rebarlist.Count() - 1
                maxDamage = Math.Max(maxDamage, getStrain(recPlane, longSteel.rebarlist(i).x, longSteel.rebarlist(i).y))
            Next
        Loop
        text.Close()
        Return {maxCurvature, maxDamage}
    End Function

    ''' <summary>
    ''' Classifies a strain triplet as 0 to 3, checking the most severe state first. It returns 3
    ''' when the corner value from getMinStrain is at or below -core.ecu, 2 when at or below
    ''' -core.ec, 1 when any bar reaches the yield strain Fy / Es, and 0 otherwise.
    ''' </summary>
    Function getDamage(tripletStrain)
        'recover strain planes
        Dim ultCurvature As Double = 1
        Dim recPlane As Object = getPlane(tripletStrain)
        Dim minStrain As Double = getMinStrain(recPlane)
        ' Starting far below any realistic strain lets the first bar replace the value. With no
        ' bars it stays at -250000, and state 1 is never reached.
        Dim maxStrain As Double = -250000
        For i = 0 To longSteel.rebarlist.Count() - 1
            maxStrain = Math.Max(maxStrain, getStrain(recPlane, longSteel.rebarlist(i).x, longSteel.rebarlist(i).y))
        Next

        'verify damage states
        Dim damage As Object
        ' ultCurvature = 1 leaves both concrete limits as they are. For example, core.ec = 0.002,
        ' core.ecu = 0.01 and minStrain = -0.005 fail the first test and pass the second, giving
        ' 2.
        If minStrain <= -ultCurvature * core.ecu Then ' in compression
            damage = 3 'crushing
        ElseIf minStrain <= -ultCurvature * core.ec Then
            damage = 2 'spalling
        ElseIf maxStrain >= steely.Fy / steely.Es Then
            damage = 1 'yielding
        Else
            damage = 0 'cracking
        End If

        'return damage states
        Return damage
    End Function

    ''' <summary>
    ''' Solves the plane A*x + B*y + C*z + d = 0 for z at (x, y). The plane {-4, -4, 4, -8} from the
    ''' getPlane example returns 2 at (0, 0). C = 0, which occurs with collinear sampling points,
    ''' makes the division non-finite.
    ''' </summary>
    Function getStrain(plane, x, y)
        Return -(plane(0) * x + plane(1) * y + plane(3)) / plane(2)
    End Function

    ''' <summary>
    ''' The normal (A, B, C) is the cross product of B - A and C - A, with the strains as z, and d
    ''' puts point A on the plane. Points (-1,-1,0), (1,-1,2) and (1,1,4) give {-4, -4, 4, -8}, that
    ''' is, z = x + y + 2. Strains read from files may be strings; the subtractions convert them to
    ''' numbers.
    ''' </summary>
    Function getPlane(tripletstrain)
        Dim Ax As Double = gauss6(0).x
        Dim Ay As Double = gauss6(0).y
        Dim Az = tripletstrain(0)
        Dim Bx As Double = gauss6(1).x
        Dim By As Double = gauss6(1).y
        Dim Bz = tripletstrain(1)
        Dim Cx As Double = gauss6(2).x
        Dim Cy As Double = gauss6(2).y
        Dim Cz = tripletstrain(2)
        Dim A = (By - Ay) * (Cz - Az) - (Cy - Ay) * (Bz - Az)
        Dim B = (Bz - Az) * (Cx - Ax) - (Cz - Az) * (Bx - Ax)
        Dim C = (Bx - Ax) * (Cy - Ay) - (Cx - Ax) * (By - Ay)
        Dim d = -(A * Ax + B * Ay + C * Az)
        Return {A, B, C, d}
    End Function

    ''' <summary>
    ''' Evaluates the plane at the four outer corners and returns the largest value; a plane's
    ''' extremes over a rectangle always lie at its corners. For example, z = x + y + 2 with Width =
    ''' Height = 2 gives corners 4, 2, 2 and 0, and returns 4.
    ''' </summary>
    Function getMinStrain(Plane)
        Dim y1 = -(Plane(0) * Width / 2 + Plane(1) * Height / 2 + Plane(3)) / Plane(2)
        Dim y2 = -(Plane(0) * Width / 2 + Plane(1) * (-Height) / 2 + Plane(3)) / Plane(2)
        Dim x1 = -(Plane(0) * (-Width) / 2 + Plane(1) * Height / 2 + Plane(3)) / Plane(2)
        Dim x2 = -(Plane(0) * (-Width) / 2 + Plane(1) * (-Height) / 2 + Plane(3)) / Plane(2)
        Return Math.Max(Math.Max(x1, x2), Math.Max(y1, y2))
    End Function

    ''' <summary>
    ''' Converts the plane into slopes kx = -A/C and ky = -B/C, then scales (-kx, -ky) by a factor
    ''' taken from the width or the height, depending on the test. With kx = 2, ky = 1 and Width =
    ''' Height = 10, the test value 2.5 is not above 5, so factor = 1 / 2.5 = 0.4 and the point is
    ''' (-0.8, -0.4).
    ''' </summary>
    Function getMinStrainPoint(Plane)
        Dim curvectureX As Double = (-Plane(0)) / Plane(2)
        Dim curvectureY As Double = (-Plane(1)) / Plane(2)

        Dim factor As Double
        If Math.Abs(curvectureY * (1 / curvectureX * Width / 2)) > Height / 2 Then
            factor = 1 / Math.Abs(1 / curvectureY * Height / 2)
        Else
            factor = 1 / Math.Abs(1 / curvectureX * Width / 2)
        End If
        Dim point() As Double = {-curvectureX * factor, -curvectureY * factor}
        Return New point2d(point(0), point(1))
    End Function

    ''' <summary>
    ''' For each recorded step, plots the largest corner strain as series 0 and the largest bar
    ''' strain as series 1 against time. It then adds horizontal reference series for Fy / Es (2),
    ''' -core.ec (3) and -core.ecu (4). The series indexes follow the order of the ChartDefine
    ''' calls, so that order must be kept.
    ''' </summary>
    Public Sub chartTHperformance(ByVal Chart2, PerformanceLocation, url, analysisid, pierid, eleid, dt)
        Chart2.Series.Clear()
        ChartHelpers.ChartDefine(Chart2, "♠←Ep²ßz←", False, Color.Red, True)
        ChartHelpers.ChartDefine(Chart2, "♠←ßeµ²<", False, Color.Blue, True)

        'chart building definition
        Dim timestep As Double = 0 ' dt, timestep that is not told as argument of this function

        'cell location of the studied imformation
        Dim inputaddress As String = url + "♥←Ep Ưứµ²<" & analysisid & "♣Ròſµ" & pierid & "ЧЦăỰ" & eleid & ".foł"
        Dim text As New IO.StreamReader(inputaddress)
        ' The first line is discarded. Tokens are split on " : " and tab here, unlike the
        ' space-and-tab split used by the import methods.
        Dim actual() As String = text.ReadLine().Split({" : ", vbTab}, StringSplitOptions.RemoveEmptyEntries)
        Do Until text.EndOfStream
            actual = text.ReadLine().Split({" : ", vbTab}, StringSplitOptions.RemoveEmptyEntries)
            Dim strainPatch() As String = {actual(0), actual(1), actual(2)}
            Dim recPlane As Object = getPlane(strainPatch)  'get the strain plane in terms of average compression / strain used for shear
            Dim maxCompresion As Double = getMinStrain(recPlane)
            Dim maxTension As Double = -250000
            For i = 0 To longSteel.rebarlist.Count() - 1
                maxTension = Math.Max(maxTension, getStrain(recPlane, longSteel.rebarlist(i).x, longSteel.rebarlist(i).y))
            Next
            ' Time starts at 0 and grows by dt before each point is added, so the first data line
            ' is plotted at dt.
            timestep += dt
            ChartHelpers.ChartaddLine(Chart2, 0, timestep, maxCompresion)
            ChartHelpers.ChartaddLine(Chart2, 1, timestep, maxTension)
        Loop
        text.Close()
        ChartHelpers.ChartDefine(Chart2, "♠←ŧęąŐø", True, Color.Blue, True)
        ' Each reference line uses two points, at time 0 and at the final timestep, so it spans
        ' the whole plotted history; with no data lines both points sit at 0.
        ChartHelpers.ChartaddLine(Chart2, 2, 0, steely.Fy / steely.Es)
        ChartHelpers.ChartaddLine(Chart2, 2, timestep, steely.Fy / steely.Es)
        ChartHelpers.ChartDefine(Chart2, "♠←ŔȩµȩŐȩßşå", True, Color.Red, True)
        ChartHelpers.ChartaddLine(Chart2, 3, 0, -core.ec)
        ChartHelpers.ChartaddLine(Chart2, 3, timestep, -core.ec)
        ChartHelpers.ChartDefine(Chart2, "♠←ŔȩµĵĈ³ȩßşå", True, Color.DarkRed, True)
        ChartHelpers.ChartaddLine(Chart2, 4, 0, -core.ecu)
        ChartHelpers.ChartaddLine(Chart2, 4, timestep, -core.ecu)
    End Sub

    ''' <summary>
    ''' Performs the same scan as chartTHperformance but returns values instead of plotting. It
    ''' appends three names to namelist and three new lists to vlist, then fills vlist(0) with
    ''' times, vlist(1) with the largest corner strain and vlist(2) with the largest bar strain.
    ''' Indexes 0 to 2 address the new lists only when vlist starts empty.
    ''' </summary>
    Public Sub getChartSeries(ByVal Chart2, PerformanceLocation, url, analysisid, pierid, eleid, dt, ByRef vlist, ByRef namelist)
        namelist.add("∆τ(μs)")
        namelist.add("tensionStrain")
        namelist.add("compressiveStrain")
        vlist.add(New List(Of Double))
        vlist.add(New List(Of Double))
        vlist.add(New List(Of Double))

        'chart building definition
        Dim timestep As Double = 0 ' dt, timestep that is not told as argument of this function

        'cell location of the studied imformation
        Dim inputaddress As String = url + "♥←ŔȩµŐø§ωί$Üħåßęłơľ¿ŧ<" & analysisid & "♣Ròſµ£¶$Cåćĥę<" & pierid & "ЧЦăỰ" & eleid & ".foł"
        Dim text As New IO.StreamReader(inputaddress)
        Dim actual() As String = text.ReadLine().Split({" : ", vbTab}, StringSplitOptions.RemoveEmptyEntries)
        Do Until text.EndOfStream
            actual = text.ReadLine().Split({" : ", vbTab}, StringSplitOptions.RemoveEmptyEntries)
            Dim strainPatch() As String = {actual(0), actual(1), actual(2)}
            Dim recPlane As Object = getPlane(strainPatch)  'get the strain plane in terms of average compression / strain used for shear
            Dim maxCompresion As Double = getMinStrain(recPlane)
            Dim maxTension As Double = -250000
            For i = 0 To longSteel.rebarlist.Count() - 1
                maxTension = Math.Max(maxTension, getStrain(recPlane, longSteel.rebarlist(i).x, longSteel.rebarlist(i).y))
            Next
            timestep += dt
            vlist(0).add(timestep)
            vlist(1).add(maxCompresion)
            vlist(2).add(maxTension)
        Loop
        text.Close()
    End Sub

    ''' <summary>
    ''' Draws the unstrained section fitted to the PictureBox: walls filled light gray, the outer
    ''' and inner outlines, then one circle of diameter DLong for each bar in longSteel.
    ''' </summary>
    Sub Draw2DSectionNoStrains(ByRef illustration As PictureBox, ByRef graphics As Drawing.Graphics)
        disp3d.define(illustration, illustration.BackColor, False, 0)
        disp3d.clearBackGround()
        Dim Bold As New Pen(Brushes.Black, 2)
        Dim thin As New Pen(Brushes.DimGray, 0.01)
        ' The scale fits the whole section with a 1% margin: a 400 x 300 canvas and an 800 x 600
        ' section give 0.99 * min(0.5, 0.5) = 0.495.
        Dim drawScale As Single = 0.99 * Math.Min(disp3d.width / Width, disp3d.height / Height)

        'create concrete plot
        disp3d.drawFillRectangularNB(Bold, Brushes.LightGray, FlangeThicknessX, Height, drawScale, drawScale, -Width / 2 + FlangeThicknessX / 2, 0)  ' left web
        disp3d.drawFillRectangularNB(Bold, Brushes.LightGray, FlangeThicknessX, Height, drawScale, drawScale, Width / 2 - FlangeThicknessX / 2, 0)   ' right web
        disp3d.drawFillRectangularNB(Bold, Brushes.LightGray, Width, FlangeThicknessY, drawScale, drawScale, 0, -Height / 2 + FlangeThicknessY / 2)  ' upper flange
        disp3d.drawFillRectangularNB(Bold, Brushes.LightGray, Width, FlangeThicknessY, drawScale, drawScale, 0, Height / 2 - FlangeThicknessY / 2)   ' bottom flange
        disp3d.drawRectangular(Bold, Brushes.White, Width, Height, drawScale, drawScale, 0, 0)  ' extrarior concrete 
        disp3d.drawRectangular(Bold, illustration.BackColor, Width - 2 * FlangeThicknessX, Height - 2 * FlangeThicknessY, drawScale, drawScale, 0, 0)  ' interior concrete
        ' create Steel
        For i = 0 To longSteel.rebarlist.Count() - 1

            disp3d.drawFillCircle(Bold, Brushes.DarkGray, DLong, drawScale, longSteel.rebarlist(i).x, longSteel.rebarlist(i).y, False)
        Next

        disp3d.RenderInPicture(graphics)

    End Sub


    ''' <summary>
    ''' Fits the strain plane through gauss6 for strain(), one strain per sampling point, so
    ''' GenerateSection must have run. It draws crushed wall zones and yielded bars, then returns a
    ''' DamageTextCapsule: yielded bars raise the level to 1 and the crushing branch to 2.
    ''' </summary>
    Function Draw2DSection(ByRef illustration As PictureBox, ByRef graphics As Drawing.Graphics, ByRef strain() As Double) As Object
        Dim stance As New DamageTextCapsule
        Dim conditionDamage As Integer = 0
        stance.maintext = "CRACKING"
        'create canvas and background
        disp3d.define(illustration, illustration.BackColor, False, 0)
        disp3d.clearBackGround()

        'recover strain plane
        Dim recPlane As Object = getPlane(strain)

        'define colors and scale
        Dim Bold As New Pen(Brushes.Black, 2)
        Dim thin As New Pen(Brushes.DimGray, 0.01)
        Dim drawScale As Single = 0.99 * Math.Min(disp3d.width / Width, disp3d.height / Height)

        'create concrete plot
        disp3d.drawFillRectangularNB(Bold, Brushes.LightGray, FlangeThicknessX, Height, drawScale, drawScale, -Width / 2 + FlangeThicknessX / 2, 0)  ' left web
        disp3d.drawFillRectangularNB(Bold, Brushes.LightGray, FlangeThicknessX, Height, drawScale, drawScale, Width / 2 - FlangeThicknessX / 2, 0)   ' right web
        disp3d.drawFillRectangularNB(Bold, Brushes.LightGray, Width, FlangeThicknessY, drawScale, drawScale, 0, -Height / 2 + FlangeThicknessY / 2)  ' upper flange
        disp3d.drawFillRectangularNB(Bold, Brushes.LightGray, Width, FlangeThicknessY, drawScale, drawScale, 0, Height / 2 - FlangeThicknessY / 2)   ' bottom flange

        'see compression and draws error points
        Dim minComp As Double = getMinStrain(recPlane)
        Dim crushing As Double = 1
        ' getMinStrain returns the largest of the four corner values, so this branch runs only
        ' when that value, and therefore every corner, is below -core.ec.
        If minComp < -crushing * core.ec Then 'compression over core
            'compute values in four corners
            Dim Ax As Object = getStrain(recPlane, -Width / 2, -Height / 2)
            ' Strains at the outer corners: A bottom-left, B bottom-right, C top-right, D
            ' top-left. Each wall below is shaded between the two corners at its ends.
            Dim Bx As Object = getStrain(recPlane, Width / 2, -Height / 2)
            Dim Cx As Object = getStrain(recPlane, Width / 2, Height / 2)
            Dim Dx As Object = getStrain(recPlane, -Width / 2, Height / 2)

            'compute intermediate both X left and right
            Dim Ax0 As Double = -Width / 2
            Dim Bx1 As Double = Width / 2
            Dim Cx1 As Double = Width / 2
            Dim Dx0 As Double = -Width / 2
            Dim Ay0 As Double = -Height / 2
            Dim By0 As Double = -Height / 2
            Dim Cy1 As Double = Height / 2
            Dim Dy1 As Double = Height / 2

            'search limit layer     
            conditionDamage = Math.Max(conditionDamage, 2)
            Dim ultStrain As point2d = getMinStrainPoint(recPlane)

            Dim ultCompressionStrain As Double = getStrain(recPlane, -ultStrain.x, -ultStrain.y)
            'draw concrete crushing x

            If Ax <= -crushing * core.ec And Dx <= -crushing * core.ec Then
                Dim left(3) As pointLornetia
                left(0) = New pointLornetia(-Width / 2, -Height / 2, 0, 0)
                left(1) = New pointLornetia(-Width / 2 + FlangeThicknessX, -Height / 2, 0, 0)
                left(2) = New pointLornetia(-Width / 2 + FlangeThicknessX, Height / 2, 0, 0)
                left(3) = New pointLornetia(-Width / 2, Height / 2, 0, 0)
                disp3d.drawFillPolygon(Pens.IndianRed, Brushes.IndianRed, left, drawScale, 0, 0)
            ElseIf Ax <= -crushing * core.ec Then
                ' Interpolation along the left edge: cutHeight = Ay0 + (-ec - Ax) / slope, with
                ' slope = (Dx - Ax) / Height. Height = 10, Ax = -0.004, Dx = 0 and ec = 0.002 give
                ' slope 0.0004 and cutHeight = -5 + 0.002 / 0.0004 = 0.
                Dim cutHeight As Object = ((-crushing * core.ec - Ax) + (Dx - Ax) / (Dy1 - Ay0) * Ay0) / ((Dx - Ax) / (Dy1 - Ay0))
                Dim left(3) As pointLornetia
                left(0) = New pointLornetia(-Width / 2, Ay0, 0, 0)
                left(1) = New pointLornetia(-Width / 2 + FlangeThicknessX, Ay0, 0, 0)
                left(2) = New pointLornetia(-Width / 2 + FlangeThicknessX, cutHeight, 0, 0)
                left(3) = New pointLornetia(-Width / 2, cutHeight, 0, 0)
                disp3d.drawFillPolygon(Pens.IndianRed, Brushes.IndianRed, left, drawScale, 0, 0)
            ElseIf Dx <= -crushing * core.ec Then
                Dim cutHeight As Object = ((-crushing * core.ec - Ax) + (Dx - Ax) / (Dy1 - Ay0) * Ay0) / ((Dx - Ax) / (Dy1 - Ay0))
                Dim left(3) As pointLornetia
                left(0) = New pointLornetia(-Width / 2, Dy1, 0, 0)
                left(1) = New pointLornetia(-Width / 2 + FlangeThicknessX, Dy1, 0, 0)
                left(2) = New pointLornetia(-Width / 2 + FlangeThicknessX, cutHeight, 0, 0)
                left(3) = New pointLornetia(-Width / 2, cutHeight, 0, 0)
                disp3d.drawFillPolygon(Pens.IndianRed, Brushes.IndianRed, left, drawScale, 0, 0)
            End If
            'draw concrete crushing y

            If Bx <= -crushing * core.ec And Cx <= -crushing * core.ec Then
                Dim left(3) As pointLornetia
                left(0) = New pointLornetia(Width / 2, -Height / 2, 0, 0)
                left(1) = New pointLornetia(Width / 2 - FlangeThicknessX, -Height / 2, 0, 0)
                left(2) = New pointLornetia(Width / 2 - FlangeThicknessX, Height / 2, 0, 0)
                left(3) = New pointLornetia(Width / 2, Height / 2, 0, 0)
                disp3d.drawFillPolygon(Pens.IndianRed, Brushes.IndianRed, left, drawScale, 0, 0)
            ElseIf Bx <= -crushing * core.ec Then
                Dim cutHeight As Object = ((-crushing * core.ec - Bx) + (Cx - Bx) / (Cy1 - By0) * By0) / ((Cx - Bx) / (Cy1 - By0))
                Dim left(3) As pointLornetia
                left(0) = New pointLornetia(Width / 2, By0, 0, 0)
                left(1) = New pointLornetia(Width / 2 - FlangeThicknessX, By0, 0, 0)
                left(2) = New pointLornetia(Width / 2 - FlangeThicknessX, cutHeight, 0, 0)
                left(3) = New pointLornetia(Width / 2, cutHeight, 0, 0)
                disp3d.drawFillPolygon(Pens.IndianRed, Brushes.IndianRed, left, drawScale, 0, 0)
            ElseIf Cx <= -crushing * core.ec Then
                Dim cutHeight As Object = ((-crushing * core.ec - Bx) + (Cx - Bx) / (Cy1 - By0) * By0) / ((Cx - Bx) / (Cy1 - By0))
                Dim left(3) As pointLornetia
                left(0) = New pointLornetia(Width / 2, Cy1, 0, 0)
                left(1) = New pointLornetia(Width / 2 - FlangeThicknessX, Cy1, 0, 0)
                left(2) = New pointLornetia(Width / 2 - FlangeThicknessX, cutHeight, 0, 0)
                left(3) = New pointLornetia(Width / 2, cutHeight, 0, 0)
                disp3d.drawFillPolygon(Pens.IndianRed, Brushes.IndianRed, left, drawScale, 0, 0)
            End If

            ' Bottom flange between corners A and B; the same interpolation runs along x.
            If Ax <= -crushing * core.ec And Bx <= -crushing * core.ec Then
                Dim left(3) As pointLornetia
                left(0) = New pointLornetia(Ax0, Ay0, 0, 0)
                left(1) = New pointLornetia(Ax0, Ay0 + FlangeThicknessY, 0, 0)
                left(2) = New pointLornetia(Bx1, By0 + FlangeThicknessY, 0, 0)
                left(3) = New pointLornetia(Bx1, By0, 0, 0)
                disp3d.drawFillPolygon(Pens.IndianRed, Brushes.IndianRed, left, drawScale, 0, 0)
            ElseIf Ax <= -crushing * core.ec Then
                ' Here cutHeight holds an x position between Ax0 and Bx1.
                Dim cutHeight As Object = ((-crushing * core.ec - Ax) + (Bx - Ax) / (Bx1 - Ax0) * Ax0) / ((Bx - Ax) / (Bx1 - Ax0))
                Dim left(3) As pointLornetia
                left(0) = New pointLornetia(Ax0, Ay0, 0, 0)
                left(1) = New pointLornetia(Ax0, Ay0 + FlangeThicknessY, 0, 0)
                left(2) = New pointLornetia(cutHeight, By0 + FlangeThicknessY, 0, 0)
                left(3) = New pointLornetia(cutHeight, By0, 0, 0)
                disp3d.drawFillPolygon(Pens.IndianRed, Brushes.IndianRed, left, drawScale, 0, 0)
            ElseIf Bx <= -crushing * core.ec Then
                Dim cutHeight As Object = ((-crushing * core.ec - Ax) + (Bx - Ax) / (Bx1 - Ax0) * Ax0) / ((Bx - Ax) / (Bx1 - Ax0))
                Dim left(3) As pointLornetia
                left(0) = New pointLornetia(cutHeight, Ay0, 0, 0)
                left(1) = New pointLornetia(cutHeight, Ay0 + FlangeThicknessY, 0, 0)
                left(2) = New pointLornetia(Bx1, By0 + FlangeThicknessY, 0, 0)
                left(3) = New pointLornetia(Bx1, By0, 0, 0)
                disp3d.drawFillPolygon(Pens.IndianRed, Brushes.IndianRed, left, drawScale, 0, 0)
            End If

            ' Top flange between corners C and D, interpolated from C towards D along x.
            If Cx <= -crushing * core.ec And Dx <= -crushing * core.ec Then
                Dim left(3) As pointLornetia
                left(0) = New pointLornetia(Cx1, Cy1, 0, 0)
                left(1) = New pointLornetia(Cx1, Cy1 - FlangeThicknessY, 0, 0)
                left(2) = New pointLornetia(Dx0, Dy1 - FlangeThicknessY, 0, 0)
                left(3) = New pointLornetia(Dx0, Dy1, 0, 0)
                disp3d.drawFillPolygon(Pens.IndianRed, Brushes.IndianRed, left, drawScale, 0, 0)
            ElseIf Cx <= -crushing * core.ec Then
                Dim cutHeight As Object = ((-crushing * core.ec - Cx) + (Dx - Cx) / (Dx0 - Cx1) * Cx1) / ((Dx - Cx) / (Dx0 - Cx1))
                Dim left(3) As pointLornetia
                left(0) = New pointLornetia(Cx1, Cy1, 0, 0)
                left(1) = New pointLornetia(Cx1, Cy1 - FlangeThicknessY, 0, 0)
                left(2) = New pointLornetia(cutHeight, Dy1 - FlangeThicknessY, 0, 0)
                left(3) = New pointLornetia(cutHeight, Dy1, 0, 0)
                disp3d.drawFillPolygon(Pens.IndianRed, Brushes.IndianRed, left, drawScale, 0, 0)
            ElseIf Dx <= -crushing * core.ec Then
                Dim cutHeight As Object = ((-crushing * core.ec - Cx) + (Dx - Cx) / (Dx0 - Cx1) * Cx1) / ((Dx - Cx) / (Dx0 - Cx1))
                Dim left(3) As pointLornetia
                left(0) = New pointLornetia(cutHeight, Cy1, 0, 0)
                left(1) = New pointLornetia(cutHeight, Cy1 - FlangeThicknessY, 0, 0)
                left(2) = New pointLornetia(Dx0, Dy1 - FlangeThicknessY, 0, 0)
                left(3) = New pointLornetia(Dx0, Dy1, 0, 0)
                disp3d.drawFillPolygon(Pens.IndianRed, Brushes.IndianRed, left, drawScale, 0, 0)
            End If

        End If

        'draw indicator lines

        disp3d.drawRectangular(Bold, Brushes.LightGray, Width, Height, drawScale, drawScale, 0, 0)    ' extrarior concrete
        ' Inner outline of the hollow, inset by the wall thickness on each side.
        disp3d.drawRectangular(Bold, Brushes.LightGray, Width - 2 * FlangeThicknessX, Height - 2 * FlangeThicknessY, drawScale, drawScale, 0, 0) ' interior concrete

        ' create Steel

        For i = 0 To longSteel.rebarlist.Count() - 1
            ' A bar counts as yielded once its strain on the plane reaches Fy / Es; only positive
            ' strains can pass this test.
            If getStrain(recPlane, longSteel.rebarlist(i).x, longSteel.rebarlist(i).y) >= steely.Fy / steely.Es Then
                disp3d.drawFillCircle(Bold, Brushes.Red, DLong, drawScale, longSteel.rebarlist(i).x, longSteel.rebarlist(i).y, True)
                conditionDamage = Math.Max(conditionDamage, 1)
            Else
                disp3d.drawFillCircle(Bold, Brushes.DarkGray, DLong, drawScale, longSteel.rebarlist(i).x, longSteel.rebarlist(i).y, True)
            End If
        Next
        disp3d.RenderInPicture(graphics)

        ' conditionDamage only ever becomes 0, 1 or 2 here, so the initial "CRACKING" text is
        ' always overwritten by one of these labels.
        If conditionDamage = 0 Then
            stance.maintext = "NONE"
        ElseIf conditionDamage = 1 Then
            stance.maintext = "CRACKING"
        ElseIf conditionDamage = 2 Then
            stance.maintext = "SPALLING"
        End If

        Return stance
    End Function

    ''' <summary>
    ''' Packs one cross-section into a SectionGraphicsStorageLORNETIA for 3D display: vertices
    ''' placed and rotated at (xc, yc, zc), plus face and wire indices offset by vertexId. When
    ''' connectWithPrevious is set, it adds side quads and wires joining this section to the one
    ''' whose 12 vertices come just before vertexId.
    ''' </summary>
    Public Function DrawSection(xc, yc, zc, vertexId, connectWithPrevious, thetax, thetay, thetaz, Optional color = 0)
        Dim section As New SectionGraphicsStorageLORNETIA
        section.Sectionvertices = SectionVertices(xc, yc, zc, thetax, thetay, thetaz)
        section.Sectionindices = SectionIndices(vertexId)
        section.Sectioncolors = SectionColors(color)
        section.Wireindices = WireIndices(vertexId)
        section.Wirecolors = WireColors()
        If connectWithPrevious Then
            section.SideIndices = SideIndices(vertexId)
            section.WireSideIndices = WireSideIndices(vertexId)
        End If
        section.renderingstyle = 0
        Return section
    End Function

    ''' <summary>
    ''' Twelve outline points at height zc. Points 0 and 1 are the outer left corners, 2 to 5 the
    ''' left wall's inner line from bottom to top, 6 to 9 the right wall's inner line, and 10 and 11
    ''' the outer right corners. Points 3, 4, 7 and 8 are the corners of the hollow.
    ''' </summary>
    Public Function SectionVertices(xc, yc, zc, Optional thetax = 0, Optional thetay = 0, Optional thetaz = 0)
        Dim output(35) As Single
        output(0) = xc - Width / 2
        output(1) = yc - Height / 2
        output(2) = zc
        output(3) = xc - Width / 2
        output(4) = yc + Height / 2
        output(5) = zc
        output(6) = xc - Width / 2 + FlangeThicknessX
        output(7) = yc - Height / 2
        output(8) = zc
        output(9) = xc - Width / 2 + FlangeThicknessX
        output(10) = yc - Height / 2 + FlangeThicknessY
        output(11) = zc
        output(12) = xc - Width / 2 + FlangeThicknessX
        output(13) = yc + Height / 2 - FlangeThicknessY
        output(14) = zc
        output(15) = xc - Width / 2 + FlangeThicknessX
        output(16) = yc + Height / 2
        output(17) = zc
        output(18) = xc + Width / 2 - FlangeThicknessX
        output(19) = yc - Height / 2
        output(20) = zc
        output(21) = xc + Width / 2 - FlangeThicknessX
        output(22) = yc - Height / 2 + FlangeThicknessY
        output(23) = zc
        output(24) = xc + Width / 2 - FlangeThicknessX
        output(25) = yc + Height / 2 - FlangeThicknessY
        output(26) = zc
        output(27) = xc + Width / 2 - FlangeThicknessX
        output(28) = yc + Height / 2
        output(29) = zc
        output(30) = xc + Width / 2
        output(31) = yc - Height / 2
        output(32) = zc
        output(33) = xc + Width / 2
        output(34) = yc + Height / 2
        output(35) = zc

        ' Each of the 12 points (output.Count() / 3) is passed to rotatePointLORNETIA with the
        ' section centre and the three angles.
        For i = 1 To output.Count() / 3
            PointTransform.rotatePointLORNETIA(output(3 * (i - 1)), output(3 * (i - 1) + 1), output(3 * (i - 1) + 2), xc, yc, zc, thetax, thetay, thetaz)
        Next

        Return output
    End Function

    ''' <summary>
    ''' Four quads of four indices each: the full-height left wall (0, 1, 5, 2), the full-height
    ''' right wall (6, 9, 11, 10), the bottom flange between the walls (2, 3, 7, 6) and the top
    ''' flange between them (4, 5, 9, 8). The results are Short, so vertexId + 11 must fit that
    ''' range.
    ''' </summary>
    Public Function SectionIndices(vertexId)   'this will change with the shape

        Dim output(15) As Short
        output(0) = vertexId + 0
        output(1) = vertexId + 1
        output(2) = vertexId + 5
        output(3) = vertexId + 2
        output(4) = vertexId + 6
        output(5) = vertexId + 9
        output(6) = vertexId + 11
        output(7) = vertexId + 10
        output(8) = vertexId + 2
        output(9) = vertexId + 3
        output(10) = vertexId + 7
        output(11) = vertexId + 6
        output(12) = vertexId + 4
        output(13) = vertexId + 5
        output(14) = vertexId + 9
        output(15) = vertexId + 8

        Return output
    End Function

    ''' <summary>
    ''' One RGB triple per vertex. With color = 0 the gray level is 0.99 - i * 5 / 24, about 0.78
    ''' for the first vertex and 0.16 for the fourth. Any other color gives red channels of about
    ''' 0.95 to 0.97, with green and blue at 0.08.
    ''' </summary>
    Public Function SectionColors(color)
        Dim output(35) As Single
        If color = 0 Then
            For i = 1 To 12
                output(3 * i - 3) = 0.99 - i / 24 * 5
                output(3 * i - 2) = 0.99 - i / 24 * 5
                output(3 * i - 1) = 0.99 - i / 24 * 5
            Next
        Else
            For i = 1 To 12
                output(3 * i - 3) = 2 - Math.Cos(i * 2 * 3.1416 / 450) * 1.04775
                output(3 * i - 2) = 0.08
                output(3 * i - 1) = 0.08
            Next
        End If
        Return output
    End Function

    ''' <summary>
    ''' Eight quads joining this section to the previous one, whose matching vertex is m = 12 lower:
    ''' four outer faces (0-1, 0-10, 1-11, 10-11) and four hollow faces (3-4, 7-8, 3-7, 4-8).
    ''' vertexId must be at least 12 for the previous indices to exist.
    ''' </summary>
    Public Function SideIndices(vertexId)
        Dim m As Integer = 12
        Dim output(31) As Short
        output(0) = vertexId
        output(1) = vertexId + 1
        output(2) = vertexId + 1 - m
        output(3) = vertexId - m
        output(4) = vertexId
        output(5) = vertexId + 10
        output(6) = vertexId + 10 - m
        output(7) = vertexId - m
        output(8) = vertexId + 1
        output(9) = vertexId + 11
        output(10) = vertexId + 11 - m
        output(11) = vertexId + 1 - m
        output(12) = vertexId + 10
        output(13) = vertexId + 11
        output(14) = vertexId + 11 - m
        output(15) = vertexId + 10 - m
        output(16) = vertexId + 3
        output(17) = vertexId + 4
        output(18) = vertexId + 4 - m
        output(19) = vertexId + 3 - m
        output(20) = vertexId + 7
        output(21) = vertexId + 8
        output(22) = vertexId + 8 - m
        output(23) = vertexId + 7 - m
        output(24) = vertexId + 3
        output(25) = vertexId + 7
        output(26) = vertexId + 7 - m
        output(27) = vertexId + 3 - m
        output(28) = vertexId + 4
        output(29) = vertexId + 8
        output(30) = vertexId + 8 - m
        output(31) = vertexId + 4 - m

        Return output
    End Function

    ''' <summary>
    ''' Eight line segments: the outer rectangle through vertices 0, 1, 11 and 10, and the hollow
    ''' rectangle through 3, 4, 8 and 7.
    ''' </summary>
    Public Function WireIndices(vertexId)
        Dim output(15) As Short
        output(0) = vertexId + 0
        output(1) = vertexId + 1
        output(2) = vertexId + 0
        output(3) = vertexId + 10
        output(4) = vertexId + 1
        output(5) = vertexId + 11
        output(6) = vertexId + 10
        output(7) = vertexId + 11
        output(8) = vertexId + 3
        output(9) = vertexId + 4
        output(10) = vertexId + 3
        output(11) = vertexId + 7
        output(12) = vertexId + 4
        output(13) = vertexId + 8
        output(14) = vertexId + 7
        output(15) = vertexId + 8

        Return output
    End Function


    ''' <summary>
    ''' All 12 vertices share one dark gray, 0.08 in each channel.
    ''' </summary>
    Public Function WireColors()
        Dim output(35) As Single
        For i = 1 To 12
            output(3 * i - 3) = 0.08
            output(3 * i - 2) = 0.08
            output(3 * i - 1) = 0.08
        Next

        Return output
    End Function

    ''' <summary>
    ''' Eight segments, each joining an outer or hollow corner (0, 1, 10, 11, 3, 4, 7, 8) to the
    ''' same corner of the previous section, 12 vertices earlier.
    ''' </summary>
    Public Function WireSideIndices(vertexId)
        Dim m As Integer = 12
        Dim output(15) As Short
        output(0) = vertexId
        output(1) = vertexId - m
        output(2) = vertexId + 1
        output(3) = vertexId + 1 - m
        output(4) = vertexId + 10
        output(5) = vertexId + 10 - m
        output(6) = vertexId + 11
        output(7) = vertexId + 11 - m
        output(8) = vertexId + 3
        output(9) = vertexId + 3 - m
        output(10) = vertexId + 4
        output(11) = vertexId + 4 - m
        output(12) = vertexId + 7
        output(13) = vertexId + 7 - m
        output(14) = vertexId + 8
        output(15) = vertexId + 8 - m

        Return output
    End Function

    ''' <summary>
    ''' Returns the strain limit for a state id as a positive value: 0 gives Fy / Es, 1 gives
    ''' core.ec and 2 gives core.ecu, each times maxstrain = 1. Any other id returns Nothing.
    ''' getDamage and the charts use the same thresholds, negated for the concrete.
    ''' </summary>
    Public Function limistate(limitId)
        Dim output
        Dim maxstrain As Integer = 1
        If limitId = 0 Then
            output = steely.Fy / steely.Es
        ElseIf limitId = 1 Then
            output = maxstrain * core.ec
        ElseIf limitId = 2 Then
            output = maxstrain * core.ecu
        End If
        Return output
    End Function

    ''' <summary>
    ''' Runs SECOPTgetAccuracy for every pair of mesh counts from 2 to 20, which is 19 x 19 = 361
    ''' OpenSees runs, writing "Nh,Nt,a,b,c" lines to gridvalues.gyp under url. It uses file number
    ''' 2 because each SECOPTgetAccuracy call opens and closes file number 1. The returned list is
    ''' empty; the results exist only in the file.
    ''' </summary>
    Public Function getGridValues(url)
        FileOpen(2, url & "gridvalues.gyp", OpenMode.Output)
        Dim varlist As New List(Of Object)
        Dim accuracy As Object
        For Nh = 2 To 20 Step 1
            For Nt = 2 To 20 Step 1

                accuracy = SECOPTgetAccuracy(url, Nh, Nt)

                PrintLine(2, Nh & "," & Nt & "," & accuracy(0) & "," & accuracy(1) & "," & accuracy(2))
            Next
        Next

        FileClose(2)
        Return varlist
    End Function
    '2 variable optimization by A star search algorithm
    Public Function AstarSearch(url)
        ' Searches mesh counts until ObjectiveFunction returns at most 150 (15000 / 100). The Do
        ' loop exits only through one of the two Returns, each giving {first count, second count,
        ' nodes evaluated}. The target values come from a fine run with counts 30 and 20.
        Dim Nt As Integer = 2
        Dim Nh As Integer = 2
        Dim minObjective As Double = 15000 / 100
        Dim tarVal = SECOPTgetAccuracy(url, 30, 20)
        Dim priorityQueue As New List(Of Object)  'set of nodes to be evaluated but temp variable
        ' Two-entry nodes are {score, next count}. Three-entry nodes added later are {score, first
        ' count, second count}, and GetUpperBound tells the two kinds apart.
        priorityQueue.Add({Nt * Nh, Nt})
        Dim indexNode As Integer = 1
        Dim minIndexNode As Integer
        Dim minobj As Double
        Do
            'obtain the lowest F score from the list of evaluate nodes
            Dim fscore As Double = 123456
            For i = 0 To priorityQueue.Count() - 1
                If priorityQueue(i)(0) < fscore Then
                    minIndexNode = i
                    fscore = priorityQueue(i)(0)
                End If
            Next

            ' Two-entry node: evaluated with its score as the first mesh count and Nh, fixed at 2,
            ' as the second. On failure it spawns a three-entry node scored score * Nh +
            ' objective, and this node's score is multiplied by Nh. For example, score 4 and
            ' objective 200 add {208, 4, 2} and turn this node into {8, 5}.
            If priorityQueue(minIndexNode).GetUpperBound(0) = 1 Then
                'evaluate node #1
                minobj = ObjectiveFunction(url, priorityQueue(minIndexNode)(0), Nh, tarVal)
                If minobj <= minObjective Then
                    Return {priorityQueue(minIndexNode)(0), Nh, indexNode}
                End If
                priorityQueue.Add({priorityQueue(minIndexNode)(0) * Nh + minobj, priorityQueue(minIndexNode)(0), Nh})
                priorityQueue(minIndexNode)(1) = priorityQueue(minIndexNode)(0) + 1
                priorityQueue(minIndexNode)(0) = priorityQueue(minIndexNode)(0) * Nh
            Else
                'evaluate node #2
                minobj = ObjectiveFunction(url, priorityQueue(minIndexNode)(0), priorityQueue(minIndexNode)(2) + 1, tarVal)
                If minobj <= minObjective Then
                    Return {priorityQueue(minIndexNode)(0), priorityQueue(minIndexNode)(2) + 1, indexNode}
                End If
                ' Three-entry node: evaluated with node(0) and the next second count, node(2) + 1.
                ' On failure it stores that count and rescores as count times old score plus
                ' objective, so {208, 4, 2} with objective 180 becomes {3 * 208 + 180 = 804, 4,
                ' 3}.
                priorityQueue(minIndexNode)(2) = priorityQueue(minIndexNode)(2) + 1
                priorityQueue(minIndexNode)(0) = priorityQueue(minIndexNode)(2) * priorityQueue(minIndexNode)(0) + minobj 'get objetive 
            End If
            indexNode += 1
        Loop
    End Function

    'objective function for the 2D optimization of transverse bars.........................
    Public Function ObjectiveFunction(url, Nh, Nt, tarVal)
        ' Sum of the three relative errors against the target: target {10, 20, 40} and result {9,
        ' 22, 40} give 0.1 + 0.1 + 0 = 0.2. The values may be strings from SECOPTgetvalue and are
        ' converted during the arithmetic; a zero target component makes its term non-finite.
        Dim acuracy = SECOPTgetAccuracy(url, Nh, Nt)
        Return Math.Abs((tarVal(0) - acuracy(0)) / tarVal(0)) + Math.Abs((tarVal(1) - acuracy(1)) / tarVal(1)) + Math.Abs((tarVal(2) - acuracy(2)) / tarVal(2))
    End Function


    ''' <summary>
    ''' Builds a fresh Analyze.tcl under url as file number 1, so that file number must not already
    ''' be open. It writes the section with the given mesh counts, runs OpenSees on the script and
    ''' returns the three values from its output file. Each call is a full analysis run.
    ''' </summary>
    Public Function SECOPTgetAccuracy(url, Nh, Nt)
        FileOpen(1, url & "Analyze.tcl", OpenMode.Output)
        PrintLine(1, "source optimizeSectionProperties.tcl")
        Dim accuracyId As Integer = 1
        Dim tempIO As Integer = 1
        Dim section3dmodeller As Integer = CInt(Nt)
        Dim section3dmodeller2 As Integer = CInt(Nh)
        ' GenerateSection takes its mesh counts ByRef, so local copies are passed: meshS receives
        ' Nt and meshB receives Nh. The section and material ids start at 1 on every run.
        GenerateSection(accuracyId, tempIO, section3dmodeller, section3dmodeller2) 'here the main GenerateSection change into a one for optimazation
        Nh = section3dmodeller2
        Nt = section3dmodeller
        SECOPTcreateTcl(Nt, Nh)
        FileClose(1)
        OpenSeesRunner.RunOpenSees(url, "Analyze.tcl")
        Return SECOPTgetvalue(url)
    End Function


    ''' <summary>
    ''' Writes the optimisation part of the script with fixed material ids 3260 and 1381.
    ''' </summary>
    Sub SECOPTcreateTcl(Nt, Nh) 'here the main variables
        Dim SteelMatId As Integer = 3260
        Dim L_ConcreteMatId As Integer = 1381
        Dim T_ConcreteMatId As Integer = 1381
        WriteOptimizeTCL(SteelMatId, L_ConcreteMatId, T_ConcreteMatId) 'here the main write Optimize Tcl
    End Sub

    ''' <summary>
    ''' Reads only the first line of OptimizeSectionOutput.txt, splits it on ": " and tab, and
    ''' returns tokens 1 to 3 as strings, skipping token 0. A line with fewer than four tokens
    ''' raises an index error.
    ''' </summary>
    Public Function SECOPTgetvalue(url)
        Dim path As String = url + "OptimizeSectionOutput.txt"
        Dim text As New IO.StreamReader(path)
        Dim str() As String = text.ReadLine.Split({": ", vbTab}, StringSplitOptions.RemoveEmptyEntries)
        text.Close()
        Return {str(1), str(2), str(3)}
    End Function
End Class
