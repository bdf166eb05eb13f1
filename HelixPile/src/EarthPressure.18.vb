Option Explicit On

Partial Module EarthPressure

    Partial Public Class SoilLayer2

        ''' <summary>
        ''' Creates a copy of this object.
        ''' </summary>
        ''' <param name="CopyDatabaseIDs">If TRUE, the DatabaseID and ProjectID of this object are Copied to the clone.  Otherwise, the clone is assigned a new, empty DatabaseID and ProjectID.</param>
        ''' <param name="CopyTAG">If TRUE, the TAG of this class is copied to the clone.  Otherwise, the TAG is left blank.</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Clone(Optional ByVal CopyDatabaseIDs As Boolean = False, Optional ByVal CopyTAG As Boolean = False) As SoilLayer2

            'create a new class
            Clone = New SoilLayer2(False)

            'Copy the Database ID and Project ID if necessary
            If (CopyDatabaseIDs = True) Then
                Clone.DatabaseID = Me.DatabaseID
                Clone.ProjectID = Me.ProjectID
            End If

            'Copy the Tag if necessary
            If (CopyTAG = True) Then
                Clone.TAG = Me.TAG
            End If

            'Copy the rest of the Variables Manually
            Clone.Name = Me.Name
            Clone.Description = Me.Description
            Clone.SoilType = Me.SoilType
            Clone.PYmodel = Me.PYmodel
            Clone.FrictionAngle = Me.FrictionAngle
            Clone.yAngle = Me.yAngle
            Clone.Cohesion = Me.Cohesion
            Clone.UndrainedShearStrength = Me.UndrainedShearStrength
            Clone.UnitWeightTotal = Me.UnitWeightTotal
            Clone.UnitWeightDry = Me.UnitWeightDry
            Clone.UseInVariation = Me.UseInVariation
            Clone.Color = Me.Color
            Clone.ShearStiffnessX = Me.ShearStiffnessX
            Clone.ShearStiffnessZ = Me.ShearStiffnessZ
            Clone.RockQu = Me.RockQu
            Clone.RockQt = Me.RockQt
            Clone.RockDoNotUseQu = Me.RockDoNotUseQu
            Clone.RQD = Me.RQD
            Clone.Krm = Me.Krm
            Clone.Rock_JointsOpen = Me.Rock_JointsOpen
            Clone.Model = Me.Model
            Clone.SpringType = Me.SpringType
            Clone.IsDrained = Me.IsDrained
            Clone.IsUndrained = Me.IsUndrained
            Clone.ElasticModulus = Me.ElasticModulus
            Clone.Eu = Me.Eu
            Clone.ModulusExponent = Me.ModulusExponent
            Clone.PoissonRatio = Me.PoissonRatio
            Clone.PoissonRatioUnload = Me.PoissonRatioUnload
            Clone.Pref = Me.Pref
            Clone.Eoed = Me.Eoed
            Clone.Cv = Me.Cv
            Clone.Ch = Me.Ch
            Clone.Cc = Me.Cc
            Clone.Cr = Me.Cr
            Clone.InitialVoidRatio = Me.InitialVoidRatio
            Clone.kReese = Me.kReese
            Clone.e50 = Me.e50
            Clone.InterfaceFriction = Me.InterfaceFriction
            Clone.SpringType = Me.SpringType
            Clone.NormalisedOcr = Me.NormalisedOcr
            Clone.KoNormallyConsolidated = Me.KoNormallyConsolidated
            Clone.ActiveCoefficientCv = Me.ActiveCoefficientCv
            Clone.PassiveCoefficientCv = Me.PassiveCoefficientCv
            Clone.RankineActiveCoefficient = Me.RankineActiveCoefficient
            Clone.RankinePassiveCoefficient = Me.RankinePassiveCoefficient
            Clone.Kwu = Me.Kwu
            Clone.EurRatio = Me.EurRatio
            Clone.SimpleClayType = Me.SimpleClayType
            Clone.Coefv = Me.Coefv
            Clone.Coefh = Me.Coefh
            Clone.Pa = Me.Pa
            Clone.Bond = Me.Bond
            Clone.UseParatieResistance = Me.UseParatieResistance
            Clone.N60 = Me.N60
            Clone.nSPT = Me.nSPT
            Clone.nSPTmin = Me.nSPTmin
            Clone.nSPTmax = Me.nSPTmax
            Clone.D50 = Me.D50
            Clone.DR = Me.DR
            Clone.SVeff = Me.SVeff
            Clone.SVtot = Me.SVtot
            Clone.PIindex = Me.PIindex
            Clone.ConstantVolumeFrictionAngle = Me.ConstantVolumeFrictionAngle
            Clone.FRpeak = Me.FRpeak
            Clone.OCR = Me.OCR
            Clone.nHammer = Me.nHammer
            Clone.PL = Me.PL
            Clone.Ks_Nails = Me.Ks_Nails
            Clone.BondNails = Me.BondNails
            Clone.D10 = Me.D10
            Clone.D30 = Me.D30
            Clone.D60 = Me.D60
            Clone.Cu = Me.Cu
            Clone.Ccc = Me.Ccc
            Clone.eVoid = Me.eVoid
            Clone.gSolids = Me.gSolids
            Clone.LLlimit = Me.LLlimit
            Clone.PLlimit = Me.PLlimit
            Clone.rF = Me.rF
            Clone.eRF = Me.eRF
            Clone.qBearingULT = Me.qBearingULT
            Clone.UseClaySVEslope = Me.UseClaySVEslope
            Clone.SuStart = Me.SuStart
            Clone.fClaySVEslope = Me.fClaySVEslope
            Clone.PercentFines = Me.PercentFines
            Clone.WellGradedPercent = Me.WellGradedPercent
            Clone.RatioErock_Side = Me.RatioErock_Side
            Clone.UseStrainSoftening = Me.UseStrainSoftening
            Clone.RatioResidualReduce = Me.RatioResidualReduce
            Clone.ePeak = Me.ePeak
            Clone.eResidual = Me.eResidual
            Clone.RockQuality = Me.RockQuality
            Clone.RockType = Me.RockType
            Clone.RockJoint_Thickness = Me.RockJoint_Thickness
            Clone.RockJoint_Spacing = Me.RockJoint_Spacing
            Clone.RockExactType = Me.RockExactType
            Clone.PercentGravel = Me.PercentGravel
            Clone.MC = Me.MC
            Clone.REC = Me.REC
            Clone.RockStrengthModel = Me.RockStrengthModel
            Clone.FRu = Me.FRu
            Clone.GeologicalStrengthIndex = Me.GeologicalStrengthIndex
            Clone.HoekBrownDisturbance = Me.HoekBrownDisturbance
            Clone.IntactStrength = Me.IntactStrength
            Clone.HoekBrownMi = Me.HoekBrownMi
            Clone.DilationAngle = Me.DilationAngle
            Clone.FactorJ = Me.FactorJ
            Clone.userDefinedFEMmodel = Me.userDefinedFEMmodel
            Clone.FEMmodel = Me.FEMmodel
            Clone.FemModelIndex = Me.FemModelIndex
            Clone.BondConcreteWalls = Me.BondConcreteWalls
            Clone.pPRES_DRY = Me.pPRES_DRY
            Clone.pPRES_WET = Me.pPRES_WET
            Clone.RelativeFactorHS = Me.RelativeFactorHS
            Clone.ShearModulusG0 = Me.ShearModulusG0
            Clone.Gamma70 = Me.Gamma70
            Clone.SandCharacter = Me.SandCharacter
            Clone.KnownSoilType = Me.KnownSoilType
            Clone.SoilDescriptionFHWADFLT2 = Me.SoilDescriptionFHWADFLT2
            Clone.SoilPlasticityDescribe = Me.SoilPlasticityDescribe
            Clone.SoilDescriptionFHWADFLT2_FULL = Me.SoilDescriptionFHWADFLT2_FULL
            Clone.SoilDescriptionFHWADFLT2_Secondary = Me.SoilDescriptionFHWADFLT2_Secondary
            Clone.USCS_Code = Me.USCS_Code
            Clone.ColorCode = Me.ColorCode
            Clone.qC = Me.qC
            Clone.qS = Me.qS

            'return the result
            Return Clone

        End Function

        ''' <summary>
        ''' Copies the this instance of this class to another Soil class.
        ''' </summary>
        ''' <param name="sl2">The Soil to which this instance of the of the class is copied to.  Only the physical soil parameters are copied.</param>
        ''' <remarks></remarks>
        Public Sub Copy(ByRef sl2 As SoilLayer2, Optional ByVal CopyDatabaseIDS As Boolean = False)
            'Copies all these variables to another Soil class.
            'Copy the Database ID and Project ID if necessary
            If (CopyDatabaseIDS = True) Then
                sl2.DatabaseID = Me.DatabaseID
                sl2.ProjectID = Me.ProjectID
            End If

            'Does Not Change the TAG of the Soil Class

            'Copy the physical soil parameters
            sl2.Name = Me.Name
            sl2.Description = Me.Description
            sl2.SoilType = Me.SoilType
            sl2.PYmodel = Me.PYmodel
            sl2.FrictionAngle = Me.FrictionAngle
            sl2.yAngle = Me.yAngle
            sl2.Cohesion = Me.Cohesion
            sl2.UndrainedShearStrength = Me.UndrainedShearStrength
            sl2.UnitWeightTotal = Me.UnitWeightTotal
            sl2.UnitWeightDry = Me.UnitWeightDry
            sl2.UseInVariation = Me.UseInVariation
            sl2.Color = Me.Color
            sl2.ShearStiffnessX = Me.ShearStiffnessX
            sl2.ShearStiffnessZ = Me.ShearStiffnessZ
            sl2.RockQu = Me.RockQu
            sl2.RockQt = Me.RockQt
            sl2.RockDoNotUseQu = Me.RockDoNotUseQu
            sl2.RQD = Me.RQD
            sl2.Krm = Me.Krm
            sl2.Rock_JointsOpen = Me.Rock_JointsOpen
            sl2.Model = Me.Model
            sl2.SpringType = Me.SpringType
            sl2.IsDrained = Me.IsDrained
            sl2.IsUndrained = Me.IsUndrained
            sl2.ElasticModulus = Me.ElasticModulus
            sl2.Eu = Me.Eu
            sl2.ModulusExponent = Me.ModulusExponent
            sl2.PoissonRatio = Me.PoissonRatio
            sl2.PoissonRatioUnload = Me.PoissonRatioUnload
            sl2.Pref = Me.Pref
            sl2.Eoed = Me.Eoed
            sl2.Cv = Me.Cv
            sl2.Ch = Me.Ch
            sl2.Cc = Me.Cc
            sl2.Cr = Me.Cr
            sl2.InitialVoidRatio = Me.InitialVoidRatio
            sl2.kReese = Me.kReese
            sl2.e50 = Me.e50
            sl2.InterfaceFriction = Me.InterfaceFriction
            sl2.SpringType = Me.SpringType
            sl2.NormalisedOcr = Me.NormalisedOcr
            sl2.KoNormallyConsolidated = Me.KoNormallyConsolidated
            sl2.ActiveCoefficientCv = Me.ActiveCoefficientCv
            sl2.PassiveCoefficientCv = Me.PassiveCoefficientCv
            sl2.RankineActiveCoefficient = Me.RankineActiveCoefficient
            sl2.RankinePassiveCoefficient = Me.RankinePassiveCoefficient
            sl2.Kwu = Me.Kwu
            sl2.EurRatio = Me.EurRatio
            sl2.SimpleClayType = Me.SimpleClayType
            sl2.Coefv = Me.Coefv
            sl2.Coefh = Me.Coefh
            sl2.Pa = Me.Pa
            sl2.Bond = Me.Bond
            sl2.UseParatieResistance = Me.UseParatieResistance
            sl2.N60 = Me.N60
            sl2.nSPT = Me.nSPT
            sl2.qC = Me.qC
            sl2.qS = Me.qS
            sl2.D50 = Me.D50
            sl2.DR = Me.DR
            sl2.SVeff = Me.SVeff
            sl2.SVtot = Me.SVtot
            sl2.PIindex = Me.PIindex
            sl2.ConstantVolumeFrictionAngle = Me.ConstantVolumeFrictionAngle
            sl2.FRpeak = Me.FRpeak
            sl2.OCR = Me.OCR
            sl2.nHammer = Me.nHammer
            sl2.PL = Me.PL
            sl2.Ks_Nails = Me.Ks_Nails
            sl2.BondNails = Me.BondNails
            sl2.D10 = Me.D10
            sl2.D30 = Me.D30
            sl2.D60 = Me.D60
            sl2.Cu = Me.Cu
            sl2.Ccc = Me.Ccc
            sl2.eVoid = Me.eVoid
            sl2.gSolids = Me.gSolids
            sl2.LLlimit = Me.LLlimit
            sl2.PLlimit = Me.PLlimit
            sl2.rF = Me.rF
            sl2.eRF = Me.eRF
            sl2.qBearingULT = Me.qBearingULT
            sl2.UseClaySVEslope = Me.UseClaySVEslope
            sl2.SuStart = Me.SuStart
            sl2.fClaySVEslope = Me.fClaySVEslope
            sl2.PercentFines = Me.PercentFines
            sl2.WellGradedPercent = Me.WellGradedPercent
            sl2.RatioErock_Side = Me.RatioErock_Side
            sl2.UseStrainSoftening = Me.UseStrainSoftening
            sl2.RatioResidualReduce = Me.RatioResidualReduce
            sl2.ePeak = Me.ePeak
            sl2.eResidual = Me.eResidual
            sl2.RockQuality = Me.RockQuality
            sl2.RockType = Me.RockType
            sl2.RockJoint_Thickness = Me.RockJoint_Thickness
            sl2.RockJoint_Spacing = Me.RockJoint_Spacing
            sl2.RockExactType = Me.RockExactType
            sl2.PercentGravel = Me.PercentGravel
            sl2.MC = Me.MC
            sl2.REC = Me.REC
            sl2.RockStrengthModel = Me.RockStrengthModel
            sl2.FRu = Me.FRu
            sl2.GeologicalStrengthIndex = Me.GeologicalStrengthIndex
            sl2.HoekBrownDisturbance = Me.HoekBrownDisturbance
            sl2.IntactStrength = Me.IntactStrength
            sl2.HoekBrownMi = Me.HoekBrownMi
            sl2.DilationAngle = Me.DilationAngle
            sl2.FactorJ = Me.FactorJ
            sl2.userDefinedFEMmodel = Me.userDefinedFEMmodel
            sl2.FEMmodel = Me.FEMmodel
            sl2.FemModelIndex = Me.FemModelIndex
            sl2.BondConcreteWalls = Me.BondConcreteWalls
            sl2.pPRES_DRY = Me.pPRES_DRY
            sl2.pPRES_WET = Me.pPRES_WET
            sl2.RelativeFactorHS = Me.RelativeFactorHS
            sl2.ShearModulusG0 = Me.ShearModulusG0
            sl2.Gamma70 = Me.Gamma70
            sl2.SandCharacter = Me.SandCharacter
            sl2.KnownSoilType = Me.KnownSoilType
            sl2.SoilDescriptionFHWADFLT2 = Me.SoilDescriptionFHWADFLT2
            sl2.SoilPlasticityDescribe = Me.SoilPlasticityDescribe
            sl2.SoilDescriptionFHWADFLT2_FULL = Me.SoilDescriptionFHWADFLT2_FULL
            sl2.SoilDescriptionFHWADFLT2_Secondary = Me.SoilDescriptionFHWADFLT2_Secondary
            sl2.USCS_Code = Me.USCS_Code
            sl2.ColorCode = Me.ColorCode

        End Sub

        ''' <summary>
        ''' If this class already has a negative DatabaseID, then resets the DatabaseID of this object to the smallest negative integer less than the current values used by other classes.
        ''' </summary>
        ''' <remarks>These negative DatabaseID's are used by the Program Environment when a class is created by the user but not yet added to the database.  The DatabaseID's are typically set to positive integers when a class is added to the database.</remarks>
        Public Sub SetNextDBIDNegative()
            'This subroutine resets this class' Database ID if the ID was 
            'yet been defined (negative-it would be -1).

            If (Me.DatabaseID = -1) Then

                'set the static next DBID negative
                InstanceCount = InstanceCount - 1

                'set the current DBID
                Me.DatabaseID = InstanceCount

            End If

        End Sub

        ''' <summary>
        ''' Redimensions a List<Soil> array, preserving the existing values in the array.
        ''' </summary>
        ''' <param name="lst">The List object to be redimensioned.</param>
        ''' <param name="NewMaxIndex">The new dimension of the array.</param>
        ''' <remarks>If the array is decreased in size, elements may be lost.</remarks>
        Public Shared Sub RedimPreserve(ByRef lst As System.Collections.Generic.List(Of SoilLayer2), ByRef NewMaxIndex As Integer)

            Dim sngCur As Integer = lst.Count - 1

            'check the bounds of the old and new arrays
            If sngCur > NewMaxIndex Then 'old array is larger than new 

                'decrease its size to be NewMaxIndex+1 by
                'deleting the other values in the array.
                For i As Integer = sngCur To (NewMaxIndex + 1) Step -1

                    'remove each element until the array is the same size
                    lst.RemoveAt(i)

                Next

            ElseIf sngCur < NewMaxIndex Then 'old array is smaller than new

                'add space by adding elements
                For i As Integer = (sngCur + 1) To NewMaxIndex

                    lst.Add(New SoilLayer2(False))

                Next

            End If

        End Sub

        ''' <summary>
        ''' Copies this class to another _Soil.
        ''' </summary>
        ''' <param name="S">The array to that the current class is copied to.</param>
        ''' <param name="CopyDatabaseIDS">(Optional) If TRUE, the new Soil's DatabaseID and ProjectID (if any) are set to the same as the ID's of this class.</param>
        ''' <param name="CopyTags">(Optional) If TRUE, the new Soil's TAG are set to the same as the TAGs of this class.</param>
        ''' <remarks>If S is Null, the array is initialized.</remarks>
        Public Sub CopyTo(ByRef S As SoilLayer2, Optional ByVal CopyDatabaseIDS As Boolean = False, Optional ByVal CopyTags As Boolean = False)

            'make sure the target array is not nothing
            If (S Is Nothing) Then S = New SoilLayer2(False)

            S = Clone(CopyDatabaseIDS, CopyTags)

        End Sub

        ''' <summary>
        ''' Copies from one List(Of Soil) type array to another.
        ''' </summary>
        ''' <param name="Source">The array to be copied from.</param>
        ''' <param name="Target">The array to which the Source array is copied to.</param>
        ''' <param name="CopyDatabaseIDs">If TRUE, the soils being copied are given the same Database ID and Project ID's as their source controls.</param>
        ''' <param name="CopyTags">If TRUE, the soils being copied are given the same TAG's as their source controls.</param>
        Public Shared Sub CopyArray(ByRef Source As System.Collections.Generic.List(Of SoilLayer2), ByRef Target As System.Collections.Generic.List(Of SoilLayer2), Optional ByVal CopyDatabaseIDs As Boolean = True, Optional ByVal CopyTags As Boolean = True)

            'this method makes a copy of the Source array

            Dim i As Integer, iMax As Integer = Source.Count - 1

            If Target Is Nothing Then
                Target = New List(Of SoilLayer2)
            End If

            'empty
            Target.Clear()

            'copy

            For i = 0 To iMax

                Target.Add(Source(i).Clone(CopyDatabaseIDs, CopyTags))

            Next

        End Sub

        ''' <summary>
        ''' Returns the current maximum Tag Counter used in a soil.TAG LIst_OFTags array.
        ''' </summary>
        ''' <param name="SoilArray">The soil array in question.</param>
        ''' <returns>The maximum last digit value used in a soil.TAG value </returns>
        Public Shared Function GetMaxTagCounter(ByRef SoilArray As System.Collections.Generic.List(Of SoilLayer2)) As Integer

            Dim TagSplitter() As String, x As Integer, TagCounter As Integer = 0

            'find the maximum tag number
            For Each s As SoilLayer2 In SoilArray

                TagSplitter = s.TAG.Split(New Char() {ChrW(BinaryResources.GetInt(1087))})

                If TagSplitter IsNot Nothing Then
                    If TagSplitter.GetUpperBound(0) = 1 Then
                        If Integer.TryParse(TagSplitter(1), x) = True Then
                            TagCounter = Math.Max(TagCounter, x)
                        End If
                    End If
                End If

            Next

            Return TagCounter

        End Function

        ''' <summary>
        ''' Determines if the current Soil is considered to be the same soil as the element Soil passed to this module.  This function is similar to IsEqual() except that comparisons of the
        ''' tag (e.g. soil number in the soils database or layer number in a hole) are ignored.
        ''' </summary>
        ''' <param name="SoilCopy">The soil against which this soil is compared.</param>
        ''' <param name="CheckName">(Optional) If TRUE, the soil's Name and Description strings are compared and must be identical in order to conclude a successful match.</param>
        ''' <returns>TRUE: If the current soil matches within the same soil as SoilCopy.  Else FALSE.</returns>
        ''' <remarks></remarks>
        Public Function MatchesSoil(ByRef SoilCopy As SoilLayer2, Optional ByVal CheckName As Boolean = True) As Boolean

            If (SoilCopy Is Nothing) Then SoilCopy = New SoilLayer2(False)

            'check conditions
            If CheckName = True Then

                If SoilCopy.Name <> Me.Name Then Return False
                If SoilCopy.Description <> Me.Description Then Return False

            End If

            If SoilCopy.SoilType <> Me.SoilType Then Return False

            If (SoilCopy.FrictionAngle <> Me.FrictionAngle Or SoilCopy.FRu <> Me.FRu Or SoilCopy.yAngle <> Me.yAngle Or SoilCopy.Cohesion <> Me.Cohesion _
             Or SoilCopy.UndrainedShearStrength <> Me.UndrainedShearStrength Or SoilCopy.UnitWeightTotal <> Me.UnitWeightTotal Or SoilCopy.UnitWeightDry <> Me.UnitWeightDry) Then Return False

            If (SoilCopy.UseInVariation <> Me.UseInVariation Or SoilCopy.Color <> Me.Color) Then Return False

            If (SoilCopy.ShearStiffnessX <> Me.ShearStiffnessX Or SoilCopy.ShearStiffnessZ <> Me.ShearStiffnessZ) Then Return False

            If (SoilCopy.Model <> Me.Model Or SoilCopy.userDefinedFEMmodel <> Me.userDefinedFEMmodel Or SoilCopy.FEMmodel <> Me.FEMmodel) Then Return False
            If (SoilCopy.IsDrained <> Me.IsDrained Or SoilCopy.IsUndrained <> Me.IsUndrained) Then Return False
            If (SoilCopy.FemModelIndex <> Me.FemModelIndex) Then Return False

            If (SoilCopy.ElasticModulus <> Me.ElasticModulus Or SoilCopy.Eu <> Me.Eu Or SoilCopy.ModulusExponent <> Me.ModulusExponent Or SoilCopy.PoissonRatio <> Me.PoissonRatio Or SoilCopy.PoissonRatioUnload <> Me.PoissonRatioUnload Or SoilCopy.Pref <> Me.Pref) Then Return False
            If (SoilCopy.Eoed <> Me.Eoed) Then Return False

            If (SoilCopy.Cv <> Me.Cv Or SoilCopy.Ch <> Me.Ch Or SoilCopy.Cc <> Me.Cc Or SoilCopy.Cr <> Me.Cr Or SoilCopy.InitialVoidRatio <> Me.InitialVoidRatio) Then Return False
            If (SoilCopy.RelativeFactorHS <> Me.RelativeFactorHS) Then Return False

            If (SoilCopy.GeologicalStrengthIndex <> Me.GeologicalStrengthIndex Or SoilCopy.HoekBrownDisturbance <> Me.HoekBrownDisturbance Or SoilCopy.IntactStrength <> Me.IntactStrength Or SoilCopy.HoekBrownMi <> Me.HoekBrownMi) Then Return False

            If (SoilCopy.kReese <> Me.kReese Or SoilCopy.e50 <> Me.e50 Or SoilCopy.InterfaceFriction <> Me.InterfaceFriction) Then Return False
            If SoilCopy.SpringType <> Me.SpringType Then Return False

            If (SoilCopy.NormalisedOcr <> Me.NormalisedOcr Or SoilCopy.KoNormallyConsolidated <> Me.KoNormallyConsolidated Or SoilCopy.ActiveCoefficientCv <> Me.ActiveCoefficientCv Or SoilCopy.PassiveCoefficientCv <> Me.PassiveCoefficientCv Or SoilCopy.RankineActiveCoefficient <> Me.RankineActiveCoefficient Or SoilCopy.RankinePassiveCoefficient <> Me.RankinePassiveCoefficient) Then Return False
            If (SoilCopy.Kwu <> Me.Kwu Or SoilCopy.EurRatio <> Me.EurRatio) Then Return False

            If (SoilCopy.SimpleClayType <> Me.SimpleClayType Or SoilCopy.Coefv <> Me.Coefv Or SoilCopy.Coefh <> Me.Coefh Or SoilCopy.Pa <> Me.Pa Or SoilCopy.rkur <> Me.rkur) Then Return False
            If (SoilCopy.nSPT <> Me.nSPT Or SoilCopy.nSPTmin <> Me.nSPTmin Or SoilCopy.nSPTmax <> Me.nSPTmax Or SoilCopy.qC <> Me.qC Or SoilCopy.qS <> Me.qS Or SoilCopy.qNK <> Me.qNK Or SoilCopy.MinSh <> Me.MinSh Or SoilCopy.MinK <> Me.MinK) Then Return False

            If (SoilCopy.STD_Fr <> Me.STD_Fr Or SoilCopy.STD_c <> Me.STD_c Or SoilCopy.STD_Su <> Me.STD_Su Or SoilCopy.STD_E <> Me.STD_E Or SoilCopy.STD_mE <> Me.STD_mE Or
                SoilCopy.STD_K <> Me.STD_K Or SoilCopy.STD_Rur <> Me.STD_Rur Or
                SoilCopy.LIMmD_Fr <> Me.LIMmD_Fr Or SoilCopy.LIMmU_Fr <> Me.LIMmU_Fr Or
                SoilCopy.LIMmD_c <> Me.LIMmD_c Or SoilCopy.LIMmU_c <> Me.LIMmU_c Or
                SoilCopy.LIMmD_Su <> Me.LIMmD_Su Or SoilCopy.LIMmU_Su <> Me.LIMmU_Su Or
                SoilCopy.LIMmD_E <> Me.LIMmD_E Or SoilCopy.LIMmU_E <> Me.LIMmU_E Or
                SoilCopy.LIMmD_K <> Me.LIMmD_K Or SoilCopy.LIMmU_K <> Me.LIMmU_K Or
                SoilCopy.LIMmD_mE <> Me.LIMmD_mE Or SoilCopy.LIMmU_mE <> Me.LIMmU_mE Or
                SoilCopy.LIMmL_Rur <> Me.LIMmL_Rur Or SoilCopy.LIMmD_Rur <> Me.LIMmD_Rur Or
                SoilCopy.LIMmU_Rur <> Me.LIMmU_Rur Or
                SoilCopy.VAR_FR <> Me.VAR_FR Or SoilCopy.VAR_C <> Me.VAR_C Or
                SoilCopy.VAR_Su <> Me.VAR_Su Or SoilCopy.VAR_E <> Me.VAR_E Or
                SoilCopy.VAR_K <> Me.VAR_K Or SoilCopy.VAR_mE <> Me.VAR_mE Or
                SoilCopy.VAR_Rur <> Me.VAR_Rur Or
                SoilCopy.Use_Percentages <> Me.Use_Percentages) Then Return False

            If SoilCopy.Bond <> Me.Bond Then Return False
            If SoilCopy.UseParatieResistance <> Me.UseParatieResistance Then Return False
            If SoilCopy.N60 <> Me.N60 Then Return False
            If SoilCopy.D50 <> Me.D50 Then Return False
            If SoilCopy.DR <> Me.DR Then Return False
            If SoilCopy.SVeff <> Me.SVeff Then Return False
            If SoilCopy.SVtot <> Me.SVtot Then Return False
            If SoilCopy.PIindex <> Me.PIindex Then Return False
            If SoilCopy.ConstantVolumeFrictionAngle <> Me.ConstantVolumeFrictionAngle Then Return False
            If SoilCopy.FRpeak <> Me.FRpeak Then Return False
            If SoilCopy.OCR <> Me.OCR Then Return False
            If SoilCopy.nHammer <> Me.nHammer Then Return False
            If SoilCopy.PL <> Me.PL Then Return False
            If SoilCopy.Ks_Nails <> Me.Ks_Nails Then Return False
            If SoilCopy.BondNails <> Me.BondNails Then Return False
            If SoilCopy.D10 <> Me.D10 Then Return False
            If SoilCopy.D30 <> Me.D30 Then Return False
            If SoilCopy.D60 <> Me.D60 Then Return False
            If SoilCopy.Cu <> Me.Cu Then Return False
            If SoilCopy.Ccc <> Me.Ccc Then Return False
            If SoilCopy.eVoid <> Me.eVoid Then Return False
            If SoilCopy.gSolids <> Me.gSolids Then Return False
            If SoilCopy.LLlimit <> Me.LLlimit Then Return False
            If SoilCopy.PLlimit <> Me.PLlimit Then Return False

            If SoilCopy.BondConcreteWalls <> Me.BondConcreteWalls Then Return False
            If SoilCopy.pPRES_DRY <> Me.pPRES_DRY Then Return False
            If SoilCopy.pPRES_WET <> Me.pPRES_WET Then Return False

            If SoilCopy.UseClaySVEslope <> Me.UseClaySVEslope Then Return False
            If SoilCopy.SuStart <> Me.SuStart Then Return False
            If SoilCopy.fClaySVEslope <> Me.fClaySVEslope Then Return False
            If SoilCopy.ShearModulusG0 <> Me.ShearModulusG0 Then Return False
            If SoilCopy.Gamma70 <> Me.Gamma70 Then Return False

            If SoilCopy.PYmodel <> Me.PYmodel Then Return False
            If SoilCopy.PercentFines <> Me.PercentFines Then Return False
            If SoilCopy.WellGradedPercent <> Me.WellGradedPercent Then Return False
            If SoilCopy.RatioErock_Side <> Me.RatioErock_Side Then Return False

            If SoilCopy.RockQu <> Me.RockQu Then Return False
            If SoilCopy.RockQt <> Me.RockQt Then Return False
            If SoilCopy.RQD <> Me.RQD Then Return False
            If SoilCopy.Rock_JointsOpen <> Me.Rock_JointsOpen Then Return False
            If SoilCopy.UseStrainSoftening <> Me.UseStrainSoftening Then Return False
            If SoilCopy.RatioResidualReduce <> Me.RatioResidualReduce Then Return False
            If SoilCopy.ePeak <> Me.ePeak Then Return False
            If SoilCopy.eResidual <> Me.eResidual Then Return False
            If SoilCopy.qBearingULT <> Me.qBearingULT Then Return False
            If SoilCopy.eRF <> Me.eRF Then Return False
            If SoilCopy.rF <> Me.rF Then Return False
            If SoilCopy.Krm <> Me.Krm Then Return False
            If SoilCopy.SandCharacter <> Me.SandCharacter Then Return False
            If SoilCopy.KnownSoilType <> Me.KnownSoilType Then Return False
            If SoilCopy.RockStrengthModel <> Me.RockStrengthModel Then Return False


            If SoilCopy.DilationAngle <> Me.DilationAngle Then Return False
            If SoilCopy.FactorJ <> Me.FactorJ Then Return False

            'everything matches
            Return True

        End Function

        ''' <summary>
        ''' Sets this object to a default relief soil.
        ''' </summary>
        Public Sub SetDefaultReliefSoil(ByRef Settings As ProjectInfoHelper.ProjectInfo2)

            Me.SoilType = BinaryResources.GetInt(2)
            Me.Name = "Relief Soil"
            Me.Description = "A relief soil."
            Me.Cohesion = BinaryResources.GetDouble(8) '[psf, kPa]
            Me.FrictionAngle = BinaryResources.GetDouble(359)   '[degrees]
            Me.yAngle = BinaryResources.GetDouble(8)  '[degrees]
            Me.UnitWeightTotal = BinaryResources.GetDouble(99) '[lb/ft^3, kN/m^3]
            Me.UnitWeightDry = BinaryResources.GetDouble(99) '[lb/ft^3, kN/m^3]
            Me.UseInVariation = False
            Me.Color = System.Drawing.Color.LightSalmon
            Me.ShearStiffnessX = BinaryResources.GetDouble(16)
            Me.ShearStiffnessZ = BinaryResources.GetDouble(16)
            Me.Model = 0
            Me.IsDrained = True
            Me.IsUndrained = False
            Me.ElasticModulus = BinaryResources.GetDouble(2011)  '[lb/ft^2, kPa] Elastic modulus of soil 
            Me.ModulusExponent = BinaryResources.GetDouble(22)
            Me.PoissonRatio = BinaryResources.GetDouble(103)    '[ratio] Poisson's ratio
            Me.PoissonRatioUnload = BinaryResources.GetDouble(82)    '[ratio] Unload-Reload Poisson's ratio
            Me.Pref = BinaryResources.GetDouble(11)
            Me.Eoed = BinaryResources.GetDouble(443)
            Me.Cv = BinaryResources.GetDouble(88) 'Vertical coefficient of Consolidation of Soil
            Me.Ch = BinaryResources.GetDouble(443) 'Horizontal coefficient of Consolidation of Soil
            Me.Cc = BinaryResources.GetDouble(17) '[RATIO] Compression Index
            Me.Cr = BinaryResources.GetDouble(69) '[RATIO] Recompression index
            Me.InitialVoidRatio = BinaryResources.GetDouble(17) '[RATIO] Void Ratio
            Me.kReese = BinaryResources.GetDouble(195)
            Me.e50 = BinaryResources.GetDouble(8)
            Me.InterfaceFriction = BinaryResources.GetDouble(97)
            Me.Bond = BinaryResources.GetDouble(97)
            Me.OCR = BinaryResources.GetDouble(9) '[Ratio]
            Me.RankineActiveCoefficient = Rankine_Ka(Me.FrictionAngle)
            Me.RankinePassiveCoefficient = Rankine_Kp(Me.FrictionAngle)
            Me.ActiveCoefficientCv = Rankine_Ka(Me.FrictionAngle - Me.yAngle)
            Me.PassiveCoefficientCv = Rankine_Kp(Me.FrictionAngle - Me.yAngle)
            Me.Coefh = BinaryResources.GetDouble(17)
            Me.Coefv = BinaryResources.GetDouble(17)
            Me.Kwu = Me.InterfaceFriction
            Me.NormalisedOcr = BinaryResources.GetDouble(17)
            Me.KoNormallyConsolidated = BinaryResources.GetDouble(9) - Math.Sin(Me.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))  'at-rest earth pressure coefficient
            Me.UseInVariation = True
            Me.qNK = BinaryResources.GetDouble(96)
            Me.nSPT = BinaryResources.GetDouble(8)
            Me.qS = BinaryResources.GetDouble(3)
            Me.qC = BinaryResources.GetDouble(3)
            Me.MinK = BinaryResources.GetDouble(8)
            Me.MinSh = BinaryResources.GetDouble(8)
            Me.UseParatieResistance = False
            Me.ConstantVolumeFrictionAngle = Me.FrictionAngle '[degrees]
            Me.FRpeak = Me.FrictionAngle
            Me.SVeff = BinaryResources.GetDouble(3)
            Me.SVtot = BinaryResources.GetDouble(3)
            Me.PIindex = BinaryResources.GetDouble(3) '[percent]
            Me.N60 = BinaryResources.GetDouble(3) 'Blowcount normalized to 60% energy efficiency.
            Me.nHammer = BinaryResources.GetDouble(317) 'hammer energy efficiency.
            Me.PL = BinaryResources.GetDouble(3)
            Me.Ks_Nails = Me.InterfaceFriction
            Me.SimpleClayType = 0
            Me.BondNails = Me.Bond / BinaryResources.GetDouble(83)
            Me.D10 = BinaryResources.GetDouble(3)
            Me.D30 = BinaryResources.GetDouble(3)
            Me.D60 = BinaryResources.GetDouble(3)
            Me.Cu = BinaryResources.GetDouble(15)
            Me.Ccc = BinaryResources.GetDouble(3) 'coefficient of gradation.
            Me.eVoid = BinaryResources.GetDouble(3) 'void ratio
            Me.gSolids = BinaryResources.GetDouble(2869) 'solids density
            Me.LLlimit = BinaryResources.GetDouble(3)
            Me.PLlimit = BinaryResources.GetDouble(3)
            Me.pPRES_DRY = BinaryResources.GetDouble(3991)
            Me.pPRES_WET = BinaryResources.GetDouble(1848)
            Me.EurRatio = BinaryResources.GetDouble(SoilLayer2.EurCode)
            Me.rkur = BinaryResources.GetDouble(SoilLayer2.EurCode)
            Me.UseClaySVEslope = False
            Me.fClaySVEslope = BinaryResources.GetDouble(8)
            Me.SuStart = BinaryResources.GetDouble(8)
            Me.ShearModulusG0 = BinaryResources.GetDouble(15) * Me.ElasticModulus / (BinaryResources.GetDouble(11) * (BinaryResources.GetDouble(9) + Me.PoissonRatio)) 'Initial Tangent Shear Modulus at very small shear strains
            Me.Gamma70 = BinaryResources.GetDouble(454)

            'convert the units of the default relief soil based on the project's unit settings.
            If (Settings.UnitSystem > 1) Then

                'reset the default unit weights.
                Me.UnitWeightTotal = BinaryResources.GetDouble(3992)
                Me.UnitWeightDry = BinaryResources.GetDouble(3993)

                Dim d As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(0), UnitConversions.MaterialTable(Settings.UnitSystem - 1))
                ModifyUnits_Soil(Me, d, True)

                'redefine to the new properties based on the project's units
                Me.UnitWeightTotal = BinaryResources.GetDouble(318) * UnitConversions.MaterialTable(1).Gravity / UnitConversions.MaterialTable(Settings.UnitSystem - 1).Gravity
                Me.UnitWeightDry = BinaryResources.GetDouble(3994) * UnitConversions.MaterialTable(1).Gravity / UnitConversions.MaterialTable(Settings.UnitSystem - 1).Gravity
            End If

        End Sub

    End Class
End Module
