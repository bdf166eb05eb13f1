' Holds the soil code constants and the routines that build, print, reset and pair soil layers of
' type EarthPressure.SoilLayer2. ResetMySoils clears a caller's list and rebuilds it with eight
' default layers. It then derives Rankine and at-rest coefficients from each friction angle, and
' last converts every layer from the units of UnitConvert(0) to the project's unit system, so all
' the hard-coded numbers are in that first system. PrintSoils draws the layers as a 16-column
' table on a print page, taking unit labels and colour swatches from MOD_3D_Project rather than
' from its arguments. ResetSoilTestParameters works on one layer, while SOIL_AllSoilsStatistical
' pairs two layer arrays by index.
Imports HelixPile.MODstratigraphy
Imports System.Drawing.Drawing2D
Imports HelixPile.MODsoils

Partial Module MODsoils
    '-----------Variables with global scope---------
    Public Nsoils As Integer 'use it for number layers or number of spritual layers
    ''' <summary>
    ''' These codes are stored in SoilLayer2.SoilType by ResetMySoils and tested by PrintSoils,
    ''' which fills the Su column only for SOIL_TYPE_CLAY. They carry the same values as
    ''' SoilTypeSAND to SoilTypeROCK at the end of the module, while the SoilType enum gives code 3
    ''' a different name.
    ''' </summary>
    Public Const SOIL_TYPE_SAND As Integer = 0
    Public Const SOIL_TYPE_CLAY As Integer = 1
    Public Const SOIL_TYPE_SILT As Integer = 2
    Public Const SOIL_TYPE_GRAVEL As Integer = 3
    Public Const SOIL_TYPE_IGM As Integer = 4 'IGM
    Public Const SOIL_TYPE_ROCK As Integer = 5

    Public Const SOIL_CHARACTER_FINE_SANDS As Integer = 0
    Public Const SOIL_CHARACTER_MEDIUM_SANDS As Integer = 1
    Public Const SOIL_CHARACTER_COARSE_SAND As Integer = 2

    'Soil models
    Public Const PYmodel_Sand_API As Integer = 0
    Public Const PYmodel_Sand_Reese As Integer = 1
    Public Const PYmodel_Silt_Reese As Integer = 2
    Public Const PYmodel_StiffClayNW As Integer = 3
    Public Const PYmodel_StiffClayW As Integer = 4
    Public Const PYmodel_WeakRockReese As Integer = 5
    Public Const PYmodel_SoftClay As Integer = 6

    'Rock Classification
    Public Const ROCK_TYPE_NOTDEFINED As Integer = 0
    Public Const ROCK_TYPE_Limestone As Integer = 1
    Public Const ROCK_TYPE_Marble As Integer = 2
    Public Const ROCK_TYPE_Mudstone As Integer = 3
    Public Const ROCK_TYPE_Siltstone As Integer = 4
    Public Const ROCK_TYPE_Shale As Integer = 5
    Public Const ROCK_TYPE_Slate As Integer = 6
    Public Const ROCK_TYPE_Sandstone As Integer = 7
    Public Const ROCK_TYPE_Quartzite As Integer = 8
    Public Const ROCK_TYPE_Andesite As Integer = 9
    Public Const ROCK_TYPE_Dolerite As Integer = 10
    Public Const ROCK_TYPE_Diabase As Integer = 11
    Public Const ROCK_TYPE_Rhyolite As Integer = 12
    Public Const ROCK_TYPE_amphibole As Integer = 13
    Public Const ROCK_TYPE_gabbro As Integer = 14
    Public Const ROCK_TYPE_gneiss As Integer = 15
    ''' <summary>
    ''' ROCK_TYPE_granite equals 16, and PrintSoils also uses it as its column count and as the
    ''' index of the colour column, so changing this value changes the printed table's layout.
    ''' </summary>
    Public Const ROCK_TYPE_granite As Integer = 16
    Public Const ROCK_TYPE_Rorite As Integer = 17
    Public Const ROCK_TYPE_QuartzDiorite As Integer = 18
    Public Const ROCK_TYPE_WoodbineShale As Integer = 19
    ''' <summary>
    ''' ROCK_TYPE_Conglomerate equals 20, and PrintSoils also uses it as the height of each data
    ''' row, both when it places rows and when it computes its return value.
    ''' </summary>
    Public Const ROCK_TYPE_Conglomerate As Integer = 20
    Public Const ROCK_TYPE_Breccia As Integer = 21
    Public Const ROCK_TYPE_Dolomite As Integer = 22
    Public Const ROCK_TYPE_Chalk As Integer = 23
    Public Const ROCK_TYPE_Schist As Integer = 24
    Public Const ROCK_TYPE_Phyllite As Integer = 25
    Public Const ROCK_TYPE_Migmatite As Integer = 26
    Public Const ROCK_TYPE_Basalt As Integer = 27
    Public Const ROCK_TYPE_Dacite As Integer = 28

    Public Const ROCK_TYPE_Tuff As Integer = 29
    Public Const ROCK_TYPE_Obsidian As Integer = 30
    Public Const ROCK_TYPE_Pumice As Integer = 31
    Public Const ROCK_TYPE_Peridotite As Integer = 32
    Public Const ROCK_TYPE_Syenite As Integer = 33
    Public Const ROCK_TYPE_Diorite As Integer = 34
    Public Const ROCK_TYPE_Amphibolite As Integer = 35
    Public Const ROCK_Type_Gypsum As Integer = 36


    ''' <summary>
    ''' Rock strength classes run from 0 for very weak to 5 for extremely strong, a scale separate
    ''' from the ROCK_TYPE codes above.
    ''' </summary>
    Public Const Item_Rock_VeryWeak As Integer = 0
    Public Const Item_Rock_Weak As Integer = 1
    Public Const Item_Rock_MediumStrong As Integer = 2
    Public Const Item_Rock_Strong As Integer = 3
    Public Const Item_Rock_VeryStrong As Integer = 4
    Public Const Item_Rock_ExtremelyStrong As Integer = 5

    ''' <summary>
    ''' Discards whatever MySoils held and rebuilds it with exactly eight default layers at indices
    ''' 0 to 7, so references a caller kept to earlier layers no longer point into the list. Stored
    ''' values are written first, a shared loop then derives coefficients from them, and unit
    ''' conversion runs last. MyI is read only for its UnitSystem.
    ''' </summary>
    Public Sub ResetMySoils(ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MySoils As List(Of EarthPressure.SoilLayer2))
        ' Nsoils is set to 7, the highest index, while the list receives 8 layers, 0 to 7.
        Nsoils = 7
        MySoils.Clear()
        Dim K As Integer
        Dim I As Integer
        For I = 0 To 7
            MySoils.Add(New EarthPressure.SoilLayer2)
        Next

        '-----------------------------1st Default Sand----------------------
        MySoils(1).SoilType = 0
        MySoils(1).Name = "F"
        MySoils(1).Description = "Miscellaneous fill"
        MySoils(1).Cohesion = 0
        MySoils(1).FrictionAngle = 30
        MySoils(1).yAngle = 0
        MySoils(1).UnitWeightTotal = 120
        MySoils(1).UnitWeightDry = 120
        MySoils(1).UseInVariation = False

        MySoils(1).Color = Color.Khaki
        MySoils(1).ShearStiffnessX = 0.1
        MySoils(1).ShearStiffnessZ = 0.1

        MySoils(1).Model = 0
        MySoils(1).IsDrained = True
        MySoils(1).IsUndrained = False
        MySoils(1).ElasticModulus = 300
        MySoils(1).EurRatio = 3
        MySoils(1).ModulusExponent = 0.5
        MySoils(1).PoissonRatio = 0.35
        MySoils(1).PoissonRatioUnload = 0.2
        MySoils(1).Pref = 2.0F
        MySoils(1).Eoed = 300.0F
        MySoils(1).Cv = 100.0F
        MySoils(1).Ch = 300.0F
        MySoils(1).Cc = 0.5F
        MySoils(1).Cr = 0.05
        MySoils(1).InitialVoidRatio = 0.5
        MySoils(1).kReese = 30
        MySoils(1).e50 = 0  '@@-This was 0.005
        MySoils(1).InterfaceFriction = 20
        MySoils(1).Bond = 20

        '----------------------------2nd Default Sand----------------------
        MySoils(0).SoilType = 1
        MySoils(0).Name = "F"
        MySoils(0).Description = "Miscellaneous fill"
        MySoils(0).Cohesion = 0
        MySoils(0).FrictionAngle = 30
        MySoils(0).yAngle = 0
        MySoils(0).UnitWeightTotal = 120
        MySoils(0).UnitWeightDry = 120
        MySoils(0).UseInVariation = False

        MySoils(0).Color = Color.Coral
        MySoils(0).ShearStiffnessX = 0.01
        MySoils(0).ShearStiffnessZ = 0.01
        MySoils(0).Bond = 20

        MySoils(0).Model = 0
        MySoils(0).IsDrained = True
        MySoils(0).IsUndrained = False
        MySoils(0).ElasticModulus = 200
        MySoils(0).EurRatio = 3
        MySoils(0).ModulusExponent = 0.5
        MySoils(0).PoissonRatio = 0.35
        MySoils(0).PoissonRatioUnload = 0.2
        MySoils(0).Pref = 2.0F
        MySoils(0).Eoed = 300.0F
        MySoils(0).Cv = 100.0F
        MySoils(0).Ch = 300.0F
        MySoils(0).Cc = 0.5F
        MySoils(0).Cr = 0.05
        MySoils(0).InitialVoidRatio = 0.5
        MySoils(0).kReese = 30
        MySoils(0).e50 = 0.01  '@@-This was 0.005
        MySoils(0).InterfaceFriction = 20


        '----------------------------3rd Default Organic clay----------------------
        MySoils(2).SoilType = 1
        MySoils(2).Name = "O1"
        MySoils(2).Description = "Soft organic clay/peat"
        MySoils(2).Cohesion = 400
        MySoils(2).FrictionAngle = 0
        MySoils(2).yAngle = 0
        MySoils(2).UnitWeightTotal = 105
        MySoils(2).UnitWeightDry = 90
        MySoils(2).UseInVariation = False

        MySoils(2).Color = Color.LightGreen
        MySoils(2).ShearStiffnessX = 0.01
        MySoils(2).ShearStiffnessZ = 0.01

        MySoils(2).Model = 0
        MySoils(2).IsDrained = True
        MySoils(2).IsUndrained = True
        MySoils(2).ElasticModulus = 60
        MySoils(2).EurRatio = 3
        MySoils(2).ModulusExponent = 0.5
        MySoils(2).PoissonRatio = 0.45
        MySoils(2).PoissonRatioUnload = 0.2
        MySoils(2).Pref = 2.0F
        MySoils(2).Eoed = 60.0F
        MySoils(2).Cv = 100.0F
        MySoils(2).Ch = 300.0F
        MySoils(2).Cc = 0.5F
        MySoils(2).Cr = 0.05
        MySoils(2).InitialVoidRatio = 1.5
        MySoils(2).kReese = 0
        MySoils(2).e50 = 0.02  '@@-This was 0.005
        MySoils(2).InterfaceFriction = 20
        MySoils(2).Bond = 5

        '-------------4th Default silt------------------------------------
        K = 3
        MySoils(K).SoilType = 2
        MySoils(K).Name = "O2"
        MySoils(K).Description = "Organic Silt"
        MySoils(K).Cohesion = 0
        MySoils(K).FrictionAngle = 28
        MySoils(K).yAngle = 0
        MySoils(K).UnitWeightTotal = 110
        MySoils(K).UnitWeightDry = 100
        MySoils(K).UseInVariation = False

        MySoils(K).Color = Color.Yellow
        MySoils(K).ShearStiffnessX = 0.05
        MySoils(K).ShearStiffnessZ = 0.05

        MySoils(K).Model = 0
        MySoils(K).IsDrained = False
        MySoils(K).IsUndrained = True
        MySoils(K).ElasticModulus = 150
        MySoils(K).EurRatio = 3
        MySoils(K).ModulusExponent = 0.5
        MySoils(K).PoissonRatio = 0.35
        MySoils(K).PoissonRatioUnload = 0.2
        MySoils(K).Pref = 2.0F
        MySoils(K).Eoed = 150.0F
        MySoils(K).Cv = 100.0F
        MySoils(K).Ch = 300.0F
        MySoils(K).Cc = 0.5F
        MySoils(K).Cr = 0.05
        MySoils(K).InitialVoidRatio = 1.0
        MySoils(K).kReese = 30
        MySoils(K).e50 = 0  '@@-this was 0.005
        MySoils(K).InterfaceFriction = 20
        MySoils(K).Bond = 20

        '-------------5th Default Medium dense sand------------------------------------
        K = 4
        MySoils(K).SoilType = 0
        MySoils(K).Name = "S1"
        MySoils(K).Description = "Medium dense sand"
        MySoils(K).Cohesion = 0
        MySoils(K).FrictionAngle = 34
        MySoils(K).yAngle = 0
        MySoils(K).UnitWeightTotal = 125
        MySoils(K).UnitWeightDry = 105
        MySoils(K).UseInVariation = False

        MySoils(K).Color = Color.SandyBrown
        MySoils(K).ShearStiffnessX = 0.01
        MySoils(K).ShearStiffnessZ = 0.01

        MySoils(K).Model = 0
        MySoils(K).IsDrained = True
        MySoils(K).IsUndrained = False
        MySoils(K).ElasticModulus = 400
        MySoils(K).EurRatio = 3
        MySoils(K).ModulusExponent = 0.5
        MySoils(K).PoissonRatio = 0.35
        MySoils(K).PoissonRatioUnload = 0.2
        MySoils(K).Pref = 2.0F
        MySoils(K).Eoed = 400.0F
        MySoils(K).Cv = 100.0F
        MySoils(K).Ch = 300.0F
        MySoils(K).Cc = 0.5F
        MySoils(K).Cr = 0.05
        MySoils(K).InitialVoidRatio = 0.6
        MySoils(K).kReese = 50
        MySoils(K).e50 = 0  '@@-This was - 0.005
        MySoils(K).InterfaceFriction = 30
        MySoils(K).Bond = 30

        '-------------6th Default varved clay----------------------------------
        K = 5
        MySoils(K).SoilType = 1
        MySoils(K).Name = "V"
        MySoils(K).Description = "Varved clay (glacial)"
        MySoils(K).Cohesion = 300 '---used---
        ' Only this layer sets UndrainedShearStrength; the others keep whatever SoilLayer2's
        ' constructor leaves in it.
        MySoils(K).UndrainedShearStrength = 1500
        MySoils(K).FrictionAngle = 28
        MySoils(K).yAngle = 0
        MySoils(K).UnitWeightTotal = 125
        MySoils(K).UnitWeightDry = 105
        MySoils(K).UseInVariation = False

        MySoils(K).Color = Color.Tan
        MySoils(K).ShearStiffnessX = 0.001
        MySoils(K).ShearStiffnessZ = 0.001

        MySoils(K).Model = 0
        MySoils(K).IsDrained = False
        MySoils(K).IsUndrained = True
        MySoils(K).ElasticModulus = 300
        MySoils(K).EurRatio = 3
        MySoils(K).ModulusExponent = 0.5
        MySoils(K).PoissonRatio = 0.45
        MySoils(K).PoissonRatioUnload = 0.2
        MySoils(K).Pref = 2.0F
        MySoils(K).Eoed = 300.0F
        MySoils(K).Cv = 100.0F
        MySoils(K).Ch = 300.0F
        MySoils(K).Cc = 0.5F
        MySoils(K).Cr = 0.05
        MySoils(K).InitialVoidRatio = 0.6
        MySoils(K).kReese = 0
        MySoils(K).e50 = 0.005
        MySoils(K).InterfaceFriction = 30
        MySoils(K).Bond = 30

        '-------------7th Default Glacial till----------------------------------
        K = 6
        ' SoilType 4 is SOIL_TYPE_IGM.
        MySoils(K).SoilType = 4
        MySoils(K).Name = "GT" 'IGM
        MySoils(K).Description = "Dense glacial till" 'IGM
        MySoils(K).Cohesion = 200
        MySoils(K).FrictionAngle = 36
        MySoils(K).yAngle = 0
        MySoils(K).UnitWeightTotal = 130
        MySoils(K).UnitWeightDry = 110
        MySoils(K).UseInVariation = False

        MySoils(K).Color = Color.Teal
        MySoils(K).ShearStiffnessX = 0.01
        MySoils(K).ShearStiffnessZ = 0.01

        MySoils(K).Model = 0
        MySoils(K).IsDrained = True
        MySoils(K).IsUndrained = False
        MySoils(K).ElasticModulus = 300
        MySoils(K).EurRatio = 3
        MySoils(K).ModulusExponent = 0.5
        MySoils(K).PoissonRatio = 0.45
        MySoils(K).PoissonRatioUnload = 0.2
        MySoils(K).Pref = 2.0F
        MySoils(K).Eoed = 300.0F
        MySoils(K).Cv = 100.0F
        MySoils(K).Ch = 300.0F
        MySoils(K).Cc = 0.5F
        MySoils(K).Cr = 0.05
        MySoils(K).InitialVoidRatio = 0.6
        MySoils(K).kReese = 100
        MySoils(K).e50 = 0.005  '@@-This was 0.005
        MySoils(K).InterfaceFriction = 70
        MySoils(K).Bond = 40

        '-------------8th bedrock----------------------------------
        K = 7
        ' SoilType 5 is SOIL_TYPE_ROCK.
        MySoils(K).SoilType = 5
        MySoils(K).Name = "R"
        MySoils(K).Description = "Bedrock (good condition)"
        MySoils(K).Cohesion = 2000
        MySoils(K).FrictionAngle = 30
        MySoils(K).yAngle = 0
        MySoils(K).UnitWeightTotal = 170
        MySoils(K).UnitWeightDry = 160
        MySoils(K).UseInVariation = False

        MySoils(K).Color = Color.LightGray
        MySoils(K).ShearStiffnessX = 0.01
        MySoils(K).ShearStiffnessZ = 0.01

        MySoils(K).Model = 0
        MySoils(K).IsDrained = True
        MySoils(K).IsUndrained = False
        MySoils(K).ElasticModulus = 10000
        MySoils(K).EurRatio = 3
        MySoils(K).ModulusExponent = 0.5
        MySoils(K).PoissonRatio = 0.45
        MySoils(K).PoissonRatioUnload = 0.2
        MySoils(K).Pref = 2.0F
        MySoils(K).Eoed = 10000.0F
        MySoils(K).Cv = 100.0F
        MySoils(K).Ch = 300.0F
        MySoils(K).Cc = 0.5F
        MySoils(K).Cr = 0.05
        MySoils(K).InitialVoidRatio = 0.2
        MySoils(K).kReese = 300
        MySoils(K).e50 = 0.001  '@@-This was 0.005
        MySoils(K).InterfaceFriction = 200
        MySoils(K).Bond = 100

        ' This loop runs after every block, so each derived value reads the friction angle,
        ' dilation angle, interface friction and bond set above. Because yAngle is 0 on all eight
        ' defaults, the Cv coefficients equal the peak Rankine ones. Ko = 1 - sin(phi) gives 1 -
        ' 0.5 = 0.5 for phi 30 and about 0.441 for phi 34.
        For I = 0 To 7
            MySoils(I).OCR = 1.0
            MySoils(I).RankineActiveCoefficient = Rankine_Ka(MySoils(I).FrictionAngle)
            MySoils(I).RankinePassiveCoefficient = Rankine_Kp(MySoils(I).FrictionAngle)
            MySoils(I).ActiveCoefficientCv = Rankine_Ka(MySoils(I).FrictionAngle - MySoils(I).yAngle)
            MySoils(I).PassiveCoefficientCv = Rankine_Kp(MySoils(I).FrictionAngle - MySoils(I).yAngle)
            MySoils(I).Coefh = 0.5
            MySoils(I).Coefv = 0.5
            MySoils(I).Kwu = MySoils(I).InterfaceFriction
            MySoils(I).NormalisedOcr = 0.5
            MySoils(I).KoNormallyConsolidated = 1 - System.Math.Sin(MySoils(I).FrictionAngle * Math.PI / 180)
            ' Sets UseInVariation to True for every layer, overriding the False written in each
            ' block above.
            MySoils(I).UseInVariation = True
            MySoils(i).qNK = 15
            MySoils(i).nSPT = 0
            ' The same -1 values are written to these test fields by ResetSoilTestParameters. DR
            ' and D50 are reset only there, and OCR is set to 1 in both places.
            MySoils(i).qS = -1
            MySoils(i).qC = -1
            MySoils(i).MinK = 0.0R
            MySoils(i).MinSh = 0.0R
            MySoils(i).UseParatieResistance = False
            MySoils(i).ConstantVolumeFrictionAngle = MySoils(i).FrictionAngle
            MySoils(i).FRpeak = MySoils(i).FrictionAngle
            MySoils(i).SVeff = -1
            MySoils(i).SVtot = -1
            MySoils(i).PIindex = -1
            MySoils(i).N60 = -1
            MySoils(i).nHammer = 65
            MySoils(i).PL = -1.0R
            ' Ks_Nails and Kwu copy InterfaceFriction, and BondNails is Bond / 1.5, so a bond of
            ' 30 gives 20 and a bond of 100 gives about 66.7.
            MySoils(i).Ks_Nails = MySoils(i).InterfaceFriction
            MySoils(i).SimpleClayType = 0
            MySoils(i).BondNails = MySoils(i).Bond / 1.5
            MySoils(i).D10 = -1
            MySoils(i).D30 = -1
            MySoils(i).D60 = -1
            MySoils(i).Cu = 4
            MySoils(i).Ccc = -1
            MySoils(i).eVoid = -1
            MySoils(i).gSolids = 2.7
            MySoils(i).LLlimit = -1
            MySoils(i).PLlimit = -1
            MySoils(i).rF = 0.8
            MySoils(i).eRF = 4.0
            MySoils(i).RatioErock_Side = 0.25  ' Rock mass to intact rock ratio, usually in the range [1/5, 1/7] , So we will use 1/4 as the default
            MySoils(i).RatioResidualReduce = 20.0 ' Reduce the shear strength by 20% 
            MySoils(i).UseStrainSoftening = False ' by default do not use strain softening...
            MySoils(i).ePeak = 1.5  ' corresponding to 0.75% shear strain
            MySoils(i).eResidual = 4.0  ' corresponding to full mobilization of strength
        Next

        ' UnitConvert(MyI.UnitSystem - 1) treats UnitSystem as 1-based, so UnitSystem must be at
        ' least 1. When it is 1, source and target are both UnitConvert(0). All hard-coded
        ' defaults above are therefore expressed in the units of UnitConvert(0).
        Dim UC As UnitConversions.UnitConversion = ModMain.DetermineUnitConvertor(ModMain.UnitConvert(0), ModMain.UnitConvert(MyI.UnitSystem - 1))
        For I = 0 To MySoils.Count - 1
            ' Each layer is converted exactly once per call. The list was cleared and rebuilt at
            ' the start, so a repeated call never converts already converted values.
            ModifyUnits_Soil(MySoils(I), UC, True)
        Next

        I = I
    End Sub


    ''' <summary>
    ''' Returns True exactly when MyS1.Equals(MyS2) does, so what counts as equal is decided wholly
    ''' by SoilLayer2's Equals.
    ''' </summary>
    Public Function CompareSoils(MyS1 As EarthPressure.SoilLayer2, MyS2 As EarthPressure.SoilLayer2) As Boolean
        '----------checks if two soils ore equal-----------------

        If MyS1.Equals(MyS2) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Draws a grid of 16 columns, with one row per layer from MySL(1) to the last element, onto
    ''' ev.Graphics at (MyXo, MyYo), then four lines of notes. It returns the vertical extent used,
    ''' measured from MyYo. MySL(0) is not printed. Values appear as stored, rounded to two places,
    ''' and only the unit labels depend on MOD_3D_Project.GeneralInfo.UnitSystem.
    ''' </summary>
    Public Function PrintSoils(MySL As EarthPressure.SoilLayer2(), MyXo As Integer, MyYo As Integer, ByRef ev As System.Drawing.Printing.PrintPageEventArgs) As Integer
        ' mL is the element count of MySL. With eight layers mL = 8, and data rows are drawn for
        ' layers 1 to 7.
        Dim mL As Integer = MySL.GetUpperBound(0) + 1
        Dim I As Integer
        Dim MyFS As Integer = 14
        Dim tY As Double
        tY = MyYo
        Dim tX As Double
        tX = MyXo


        ' This bold Arial font is disposed in the first column pass before anything is drawn with
        ' it. Every visible string uses the 8-point Times New Roman fonts created in the column
        ' loop.
        Dim f As New Font("Arial", MyFS, FontStyle.Bold)
        Dim blackPen As New Pen(Color.Black)
        Dim tx1 As Single
        Dim ty1 As Single
        Dim w As Single
        Dim h As Single
        Dim h1 As Single
        Dim MyXt As Integer
        Dim MyM As String
        Dim aBrush As New SolidBrush(Color.Black)
        Dim MyStr(16, mL) As String
        Dim MyX As Integer
        Dim MyW(16) As Integer
        MyStr(1, 0) = "Name"
        MyStr(2, 0) = "g tot"
        MyStr(3, 0) = "g dry"
        MyStr(4, 0) = "Frict"
        MyStr(5, 0) = "c'"
        MyStr(6, 0) = "Su"
        MyStr(7, 0) = "Dilat."
        MyStr(8, 0) = "Eload"
        MyStr(9, 0) = "rEur"
        MyStr(10, 0) = "kAp"
        MyStr(11, 0) = "kPp"
        MyStr(12, 0) = "kAcv"
        MyStr(13, 0) = "kPcv"
        MyStr(14, 0) = "Vary"
        MyStr(15, 0) = "Spring"
        MyStr(16, 0) = "Color"


        ' Row 1 must be filled for the drawing loop, which reads MyStr(I, 1).Length, so UnitSystem
        ' is expected to be 1 or more. For 1 the labels are fixed imperial units. From 2 upward
        ' they come from the project's unit strings, and the rEur label is left blank.
        Select Case MOD_3D_Project.GeneralInfo.UnitSystem
            Case 1
                MyStr(1, 1) = "  " '"Name"
                MyStr(2, 1) = "(pcf)" ' @@ "g tot"
                MyStr(3, 1) = "(pcf)" '"g dry"
                MyStr(4, 1) = "(deg)" '"Frict"
                MyStr(5, 1) = "(psf)" '"c'"
                MyStr(6, 1) = "(psf)" '"Su"
                MyStr(7, 1) = "(deg)" '"Dilat."
                MyStr(8, 1) = "(ksf)" '"Eload"
                MyStr(9, 1) = "(ksf)" '"rEur"
                MyStr(10, 1) = "Springs" '"kAp"
                MyStr(11, 1) = "Springs" '"kPp"
                MyStr(12, 1) = "Springs" '"kAcv"
                MyStr(13, 1) = "Springs" '"kPcv"
                MyStr(14, 1) = "(True/False)" '"Vary"
                MyStr(15, 1) = "Model" '"Spring"
                MyStr(16, 1) = " " '"Color"
            Case Is >= 2
                MyStr(1, 1) = "  " '"Name"
                MyStr(2, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitDS & ")" '"g tot"
                MyStr(3, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitDS & ")" '"g dry"
                MyStr(4, 1) = "(deg)" '"Frict"
                MyStr(5, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitC & ")" '"c'"
                MyStr(6, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitC & ")" '"Su"
                MyStr(7, 1) = "(deg)" '"Dilat."
                MyStr(8, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitE & ")" '"Eload"
                MyStr(9, 1) = " " '"rEur"
                MyStr(10, 1) = "Springs" '"kAp"
                MyStr(11, 1) = "Springs" '"kPp"
                MyStr(12, 1) = "Springs" '"kAcv"
                MyStr(13, 1) = "Springs" '"kPcv"
                MyStr(14, 1) = "c,Fr,Su" '"Vary"
                MyStr(15, 1) = "Model" '"Spring"
                MyStr(16, 1) = " " '"Color"
        End Select

        ' The Double results of Math.Round and the Boolean UseInVariation are assigned into a
        ' String array and become text through implicit conversion, so column 14 reads True or
        ' False.
        For I = 2 To mL
            MyStr(1, I) = MySL(I - 1).Name
            MyStr(2, I) = Math.Round(MySL(I - 1).UnitWeightTotal, 2)
            MyStr(3, I) = Math.Round(MySL(I - 1).UnitWeightDry, 2)
            MyStr(4, I) = Math.Round(MySL(I - 1).FrictionAngle, 2)
            MyStr(5, I) = Math.Round(MySL(I - 1).Cohesion, 2)
            ' Su is filled only for SOIL_TYPE_CLAY; every other type prints N/A.
            If MySL(I - 1).SoilType = SOIL_TYPE_CLAY Then
                MyStr(6, I) = Math.Round(MySL(I - 1).UndrainedShearStrength, 2)
            Else
                MyStr(6, I) = "N/A"
            End If

            MyStr(7, I) = Math.Round(MySL(I - 1).yAngle, 2)
            MyStr(8, I) = Math.Round(MySL(I - 1).ElasticModulus, 2)
            MyStr(9, I) = Math.Round(MySL(I - 1).EurRatio, 2)
            MyStr(10, I) = Math.Round(MySL(I - 1).RankineActiveCoefficient, 2)
            MyStr(11, I) = Math.Round(MySL(I - 1).RankinePassiveCoefficient, 2)
            MyStr(12, I) = Math.Round(MySL(I - 1).ActiveCoefficientCv, 2)
            MyStr(13, I) = Math.Round(MySL(I - 1).PassiveCoefficientCv, 2)
            MyStr(14, I) = MySL(I - 1).UseInVariation
            MyM = "N/A"
            ' Model codes 0 to 3 map to the four short labels the notes explain; any other code
            ' keeps N/A.
            Select Case MySL(I - 1).Model
                Case 0
                    MyM = "Linear"
                Case 1
                    MyM = "EXP"
                Case 2
                    MyM = "SUB"
                Case 3
                    MyM = "SIMC"
            End Select
            MyStr(15, I) = MyM
            MyStr(16, I) = " "
        Next

        ' Widths are 60 for column 1, 50 for columns 2 and 3, and 40 for columns 4 to 16. The loop
        ' first sets columns 2 to 16 to 40, and the next two lines then widen 2 and 3.
        MyW(1) = 60
        For I = 2 To ROCK_TYPE_granite
            MyW(I) = 40
        Next
        MyW(2) = 50
        MyW(3) = 50


        tx1 = tX
        ' Each column's left edge is the running sum of the widths before it, starting from MyW(0)
        ' = 0. Column 1 starts at tX, column 2 at tX + 60, column 3 at tX + 110 and column 4 at tX
        ' + 160.
        MyXt = tX
        MyW(0) = 0
        For I = 1 To ROCK_TYPE_granite
            aBrush.Color = Color.Black
            w = MyW(I)
            h = 40
            MyXt = MyXt + MyW(I - 1)
            tx1 = MyXt
            ty1 = tY
            ev.Graphics.DrawRectangle(blackPen, tx1, ty1, w, h)
            ' A fresh font is created, and the previous one disposed, before the header pass and
            ' again before the unit and data passes. After the loop, f is the regular 8-point font
            ' the notes are drawn with.
            f.Dispose()
            f = New Font("Times New Roman", 8, FontStyle.Italic)
            ' Text is centred by estimating 2.5 units per character for headers and 3 for data.
            ' For example, "Name" in the 60-wide column starts 30 - 10 = 20 in from the left edge.
            MyX = tx1 + w / 2 - (MyStr(I, 0).Length * 2.5)
            ev.Graphics.DrawString(MyStr(I, 0), f, aBrush, MyX, tY + 10)
            f.Dispose()
            f = New Font("Times New Roman", 8, FontStyle.Regular)
            MyX = tx1 + w / 2 - (MyStr(I, 1).Length * 2.5)
            ev.Graphics.DrawString(MyStr(I, 1), f, aBrush, MyX, tY + 25)
            For K As Integer = 2 To mL
                ' The header box is 40 high, and each data row is 20 high starting right below it,
                ' so row K's top is tY + 40 + 20 * (K - 2). With mL = 8 the last row starts at tY
                ' + 160.
                h1 = ty1 + h + ROCK_TYPE_Conglomerate * (K - 2)
                ev.Graphics.DrawRectangle(blackPen, tx1, h1, w, 20)
                MyX = tx1 + w / 2 - (MyStr(I, K).Length * 3)
                ev.Graphics.DrawString(MyStr(I, K), f, aBrush, MyX, h1 + 5)
                ' The colour swatch is taken from MOD_3D_Project.Project3D.Sleeves(K - 1), not from
                ' MySL. The two lists must therefore line up index for index and hold at least mL
                ' entries.
                If I = ROCK_TYPE_granite Then
                    aBrush.Color = MOD_3D_Project.Project3D.Sleeves(K - 1).Color
                    ev.Graphics.FillRectangle(aBrush, tx1 + 2, h1 + 5, w - 5, 15)
                End If
            Next
        Next
        MyM = "Notes: Su = Undrained Shear Strength used for clays only when undrained modelling is used." & vbCrLf
        MyM = MyM & "Dilatancy & other parameters are used in spring analysis only, some spring parameters are not printed." & vbCrLf
        MyM = MyM & "Spring models: LIN= Linear-Elastic-Perfectly Plastic, EXP: Exponential, SUB: Modulus of Subgrade Reaction " & vbCrLf
        MyM = MyM & "SIMC= Simplified Clay model (not recommended), Suggestion: EXP model provides more realistic modelling."
        aBrush.Color = Color.Black
        ' h1 keeps the top of the last data row from the final column, so the notes begin 40 below
        ' it, 20 below the table's bottom. If mL is below 2, the inner loop never runs, h1 stays 0
        ' and the notes land at page Y 40.
        ev.Graphics.DrawString(MyM, f, aBrush, tX, h1 + 40)
        f.Dispose()
        blackPen.Dispose()
        aBrush.Dispose()

        ' The value is an extent from MyYo, not a page coordinate: 40 + 20 * (mL - 2) + 60, which
        ' gives 220 for mL = 8.
        Return (h + ROCK_TYPE_Conglomerate * (mL - 2) + 60) ' in case it is needed
    End Function
    ''' <summary>
    ''' Puts the in-situ test fields of one layer back to the values ResetMySoils assigns: -1 for
    ''' qS, qC, SVeff, SVtot, PIindex and N60, 15 for qNK, 0 for nSPT, 65 for nHammer and 1 for OCR.
    ''' It also resets DR and D50, which ResetMySoils leaves alone. Every other property of S is
    ''' left unchanged.
    ''' </summary>
    Public Sub ResetSoilTestParameters(ByRef S As EarthPressure.SoilLayer2)
        S.qNK = 15
        S.nSPT = 0
        S.qS = -1
        S.qC = -1
        S.SVeff = -1
        S.SVtot = -1
        S.PIindex = -1
        S.N60 = -1
        S.DR = -1
        S.D50 = -1
        S.OCR = 1
        S.nHammer = 65

    End Sub
    Public Sub SOIL_AllSoilsStatistical(ByRef SL1() As EarthPressure.SoilLayer2, ByRef SL2() As EarthPressure.SoilLayer2, ByVal iStart As Integer)
        For I As Integer = iStart To SL1.GetUpperBound(0)
            SOIL_Statistical(SL1(I), SL2(I))
        Next
    End Sub

    ''' <summary>
    ''' Soil.SoilType codes as the settlement and design routines name them (0 sand, 1 clay,
    ''' 2 sand-silt, 4 weak rock, 5 rock, as the soil description routines set them).
    ''' </summary>
    Public Enum SoilType As Integer
        SAND = 0
        CLAY = 1
        SANDSILT = 2
        ''' <summary>
        ''' SANDSILT and Silt are both 2, so converting 2 back to a name may yield either one. Code
        ''' 3 is UNDEFINED here, while SOIL_TYPE_GRAVEL and SoilTypeGRAVEL use 3 for gravel.
        ''' </summary>
        Silt = 2
        UNDEFINED = 3
        ROCK1 = 4
        ROCK2 = 5
        VOID = 6
    End Enum
    ''' <summary>
    ''' Soil.SoilType codes as the CPT profiler (Soil_Type) and the FHWA import set them: 0 sand,
    ''' 1 clay, 2 silt, 3 gravel, 4 intermediate geomaterial, 5 rock.
    ''' </summary>
    Public Const SoilTypeSAND As Integer = 0
    Public Const SoilTypeCLAY As Integer = 1
    Public Const SoilTypeSILT As Integer = 2
    Public Const SoilTypeGRAVEL As Integer = 3
    Public Const SoilTypeINTERMEDIATEGEO As Integer = 4
    Public Const SoilTypeROCK As Integer = 5
    ''' <summary>
    ''' Soil.Model codes as the settlement and earth pressure routines read them: 0 linear
    ''' elastic, 1 and above stress-dependent stiffness E*(sv/Pref)^m (SetSoilColE).
    ''' </summary>
    Public Enum SoilModels As Integer
        Elastic = 0
        ''' <summary>
        ''' Elastic and ElasticIsotropic are both 0. PrintSoils labels codes 0 to 3 through its own
        ''' Select Case, not through these names.
        ''' </summary>
        ElasticIsotropic = 0
        Hyperbolic = 1
        RambergOsgood = 2
    End Enum
    ''' <summary>Model code of the default soils (the list builder above sets the same soils to 0).</summary>
    Public Enum DistributionShape As Integer
        ConstantK = 0
    End Enum
End Module
