Partial Module SlopeStability


    ''' <summary>
    ''' ->PARAMETRIC_GE_nL_[Phase]
    ''' </summary>
    ''' <param name="rakerSect">Raker section, ex: "r30x30"</param>
    ''' <param name="rakerGroupName">Raker group name</param>
    ''' <param name="PhaseIt">Current combination name number (in group names)</param>
    ''' <param name="GroupEnumListIndex">Index to check the rakers enum combination list</param>
    ''' <param name="IsActive">Check if the raker is active for the active combination</param>
    ''' <param name="IsCreated">Check if the raker is created</param>
    ''' <remarks>This method should add the elemts for the parametric ELPL templates that follows the actual CODE verification</remarks>
    Public Function PAR_GEN_ELPL_FromRakerTimber(colSect As String, rakerSect As String, ByRef rakerGroup As SoilReinforcement.Support, ByRef rakerMat As TimberSectionLibrary.TimberSection, ByRef rakerGroupName As String,
                                            PhaseIt As Integer, GroupEnumListIndex As Integer, ByRef rakerMaterial As ProjectInfoHelper.ProjectInfo2,
                                            ByRef Elpl_Frames As String, ByRef Elpl_Template_Shell As String, ByRef designSect As SummaryTableBuilder.DesignSection,
                         ByRef IsActive As Boolean, ByRef IsCreated As Boolean, ByRef rakerSupport As CountryLookup.ProjectModel) As String


        Dim Str_ELPL_FromRaker As String = ""

        'wood design factor
        Dim WoodDesignFactor As Double = BinaryResources.GetDouble(305)

        ' The capacity per unit run with its sign flipped, rounded to a resource-given number of
        ' places. It is only echoed in the capacity text line, because Puls is replaced by a
        ' resource value before the record is built.
        Dim Puls As Double = Math.Round(-rakerGroup.Pult(PhaseIt) / rakerGroup.Spacing, BinaryResources.GetInt(16))   'kN/m

        'nomr generalized prestress generalized
        Dim Pres As Double = BinaryResources.GetDouble(8)


        ' The per-run prestress is later multiplied by the angle factor for active rakers.
        ' Prestress keeps the raw stored value for the text block.
        Dim Norm_Prestress As Double = Math.Round(rakerGroup.Prestress(PhaseIt) / rakerGroup.Spacing, BinaryResources.GetInt(15)) 'kN/m
        Dim Prestress As Double = rakerGroup.Prestress(PhaseIt)
        ' When the raker is not prestressed in this phase, both the per-run prestress and the raw
        ' prestress take the same resource value.
        If rakerGroup.IsPrestressed(PhaseIt) = False Then
            Norm_Prestress = BinaryResources.GetDouble(8)
            Prestress = BinaryResources.GetDouble(8)
        End If

        ' The stiffness adjust factor is the stored percentage over a resource divisor, or a fixed
        ' resource value when adjustment is off. It is applied last, after the angle correction.
        Dim StIn As Double = rakerGroup.StiffAdjustPercent / BinaryResources.GetDouble(88)

        If rakerGroup.AdjustStiffness = False Then
            StIn = BinaryResources.GetDouble(9)
        End If

        Dim RakerStiffness As Double

        'wood design factor
        If GroupEnumListIndex = BinaryResources.GetInt(3) Then
            WoodDesignFactor = BinaryResources.GetDouble(236)
        End If
        ' This check runs after the one above, so every enum index at or above the resource
        ' threshold ends with a design factor derived from the span raised to a resource power.
        If GroupEnumListIndex >= BinaryResources.GetInt(3) Then
            WoodDesignFactor = BinaryResources.GetDouble(9) / rakerMaterial.Span ^ BinaryResources.GetDouble(11)
        End If

        ' The base stiffness is the section area over the design factor, then scaled per spacing
        ' and per free length. Rounding happens here, before the angle and StIn factors, so the
        ' final stiffness written out is not rounded.
        RakerStiffness = rakerMat.Area / WoodDesignFactor

        'Raker stiffness
        RakerStiffness *= BinaryResources.GetDouble(9) / rakerGroup.Spacing
        RakerStiffness *= BinaryResources.GetDouble(9) / rakerGroup.Lfree
        RakerStiffness = Math.Round(RakerStiffness, BinaryResources.GetInt(21))

        Dim RakerStiffString As String
        Dim RakerActiveString As String
        ' The angle factor keeps a resource default for inactive rakers. For active rakers it
        ' becomes the cosine of AnglePlane times a resource ratio, and it multiplies both the
        ' stiffness and the per-run prestress.
        Dim aW_R As Double = BinaryResources.GetDouble(9)
        If IsActive = True Then

            'Gen Prestress
            aW_R = Math.Cos(rakerGroup.AnglePlane * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))

            'adjust stiffness A/L
            RakerStiffness *= aW_R

            ' The caption strings are assigned only for active rakers. For inactive ones they stay
            ' Nothing, which VB string concatenation treats as empty text.
            RakerStiffString = TextDecoder.Decode("", 63585) & GeometryHelpers.CaptionText & TextDecoder.Decode("", 59284) & Math.Round(rakerGroup.AnglePlane, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 61877)
            RakerActiveString = TextDecoder.Decode("", 57501) & GeometryHelpers.CaptionText & TextDecoder.Decode("", 61877)
            Norm_Prestress *= aW_R
        End If
        'adjust stiffness % StIn
        RakerStiffness *= StIn

        ' Elpl_Frames is overwritten, not appended, so it returns only this raker's explanatory
        ' block, with every line starting with Elpl_Template_Shell.
        Elpl_Frames = Elpl_Template_Shell & TextDecoder.Decode("", 59817) & rakerGroup.Elevation & TextDecoder.Decode("", 62779) & rakerSect & TextDecoder.Decode("", 61831)
        Elpl_Frames &= Elpl_Template_Shell & TextDecoder.Decode("", 63315)
        ' Echoes the stiffness inputs: rounded StIn, the captions, area, design factor, spacing,
        ' free length, and the final RakerStiffness after all factors.
        Elpl_Frames &= (Elpl_Template_Shell & TextDecoder.Decode("", 61609) & Math.Round(StIn, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60099) & RakerActiveString & TextDecoder.Decode("", 61238) & RakerStiffString & Math.Round(rakerMat.Area, BinaryResources.GetInt(15)) & rakerMaterial.Hardener & TextDecoder.Decode("", 61991) & WoodDesignFactor & rakerMaterial.Hardener & TextDecoder.Decode("", 59288) & rakerMaterial.Panel & TextDecoder.Decode("", 60944) & rakerGroup.Spacing & TextDecoder.Decode("", 60497) & rakerMaterial.Panel & TextDecoder.Decode("", 60099) & rakerGroup.Lfree & TextDecoder.Decode("", 60497) & rakerMaterial.Panel & TextDecoder.Decode("", 60183) & RakerStiffness & TextDecoder.Decode("", 61443))


        Elpl_Frames &= (Elpl_Template_Shell & TextDecoder.Decode("", 60708) & Math.Round(rakerGroup.Pult(PhaseIt), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60042) & rakerGroup.Spacing & TextDecoder.Decode("", 59476) & Math.Round(Puls, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60497) & rakerMaterial.Material & TextDecoder.Decode("", 61991) & rakerMaterial.Panel & TextDecoder.Decode("", 61443))

        Elpl_Frames &= (Elpl_Template_Shell & TextDecoder.Decode("", 60184) & RakerActiveString & TextDecoder.Decode("", 58849) & RakerStiffString & Math.Round(Prestress, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60497) & rakerMaterial.Material & TextDecoder.Decode("", 60042) & Math.Round(rakerGroup.Spacing, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60497) & rakerMaterial.Panel & TextDecoder.Decode("", 59476) & Norm_Prestress & TextDecoder.Decode("", 60497) & rakerMaterial.Material & TextDecoder.Decode("", 61991) & rakerMaterial.Panel & TextDecoder.Decode("", 61443))

        ' This is the default for the tension field unless tension is allowed below.
        Pres = BinaryResources.GetDouble(16)

        Elpl_Frames &= (Elpl_Template_Shell & TextDecoder.Decode("", 58061))

        ' Puls is reset to a fixed resource value for the record. With AllowTension, the tension
        ' field becomes its negative, so the two capacity fields mirror each other.
        Puls = BinaryResources.GetDouble(797)
        If rakerGroup.AllowTension = True Then Elpl_Frames &= (Elpl_Template_Shell & TextDecoder.Decode("", 60774)) : Pres = -Puls


        'SPO DEFINITION: /////////////////////////////////////////////////////////////
        'First spo: ELC
        Dim SupString As String = ""
        'ELC GROUP IS ALWAYS CREATED  - refers the slave functions
        '*****************
        If rakerGroup.IsSlave = True Then SupString = TextDecoder.Decode("", 62922)

        ' This only holds a value for heel-block rakers. Each heel-block branch replaces it before
        ' it is written.
        Dim ForceOfRakerForELPL As Double = BinaryResources.GetDouble(8)


        'OPEN PHASE - OPEN PHASE
        '*****************
        If IsCreated = True Then

            ' Created rakers use one record header and put Angle before the two capacity fields.
            ' The slave token, if any, follows the last field directly.
            If rakerGroup.IsConnectedToHeelBlock = True Then
                ' Heel-block rakers write, in place of the stiffness, the ratio returned by
                ' RakersAdjustAbyL_ForHeelblocks. That function treats RakerStiffness (after the
                ' angle and StIn factors) and the passive soil stiffness as springs in series, and
                ' shares the soil part among the connected spring supports. It also appends its
                ' working lines to Elpl_Frames. HeelBlockConnectionIndex must be a valid index
                ' into FootingList.
                ForceOfRakerForELPL = RakersAdjustAbyL_ForHeelblocks(rakerGroup, designSect.FootingList(rakerGroup.HeelBlockConnectionIndex), RakerStiffness, designSect, Elpl_Frames, Elpl_Template_Shell, rakerSupport)
                Str_ELPL_FromRaker = (Elpl_Template_Shell & TextDecoder.Decode("", 62312) & colSect & TextDecoder.Decode("", 60497) & rakerSect & TextDecoder.Decode("", 60497) & rakerGroup.Elevation & TextDecoder.Decode("", 60497) & rakerGroupName & TextDecoder.Decode("", 60497) & ForceOfRakerForELPL & TextDecoder.Decode("", 60497) & Norm_Prestress & TextDecoder.Decode("", 60497) & rakerGroup.Angle & TextDecoder.Decode("", 60497) & Puls & TextDecoder.Decode("", 60497) & Pres & SupString & TextDecoder.Decode("", 57387))
            Else
                ' Rakers without a heel block write RakerStiffness itself in the same field
                ' position.
                Str_ELPL_FromRaker = (Elpl_Template_Shell & TextDecoder.Decode("", 62312) & colSect & TextDecoder.Decode("", 60497) & rakerSect & TextDecoder.Decode("", 60497) & rakerGroup.Elevation & TextDecoder.Decode("", 60497) & rakerGroupName & TextDecoder.Decode("", 60497) & RakerStiffness & TextDecoder.Decode("", 60497) & Norm_Prestress & TextDecoder.Decode("", 60497) & rakerGroup.Angle & TextDecoder.Decode("", 60497) & Puls & TextDecoder.Decode("", 60497) & Pres & SupString & TextDecoder.Decode("", 57387))
            End If
        Else

            ' Rakers that are not created use a different header and place Angle after Puls and
            ' Pres, so the field order depends on IsCreated.
            If rakerGroup.IsConnectedToHeelBlock = True Then
                ForceOfRakerForELPL = RakersAdjustAbyL_ForHeelblocks(rakerGroup, designSect.FootingList(rakerGroup.HeelBlockConnectionIndex), RakerStiffness, designSect, Elpl_Frames, Elpl_Template_Shell, rakerSupport)
                Str_ELPL_FromRaker = (Elpl_Template_Shell & TextDecoder.Decode("", 62000) & colSect & TextDecoder.Decode("", 60497) & rakerSect & TextDecoder.Decode("", 60497) & rakerGroup.Elevation & TextDecoder.Decode("", 60497) & rakerGroupName & TextDecoder.Decode("", 60497) & ForceOfRakerForELPL & TextDecoder.Decode("", 60497) & Norm_Prestress & TextDecoder.Decode("", 60497) & Puls & TextDecoder.Decode("", 60497) & Pres & TextDecoder.Decode("", 60497) & rakerGroup.Angle & SupString & TextDecoder.Decode("", 57387))
            Else
                Str_ELPL_FromRaker = (Elpl_Template_Shell & TextDecoder.Decode("", 62000) & colSect & TextDecoder.Decode("", 60497) & rakerSect & TextDecoder.Decode("", 60497) & rakerGroup.Elevation & TextDecoder.Decode("", 60497) & rakerGroupName & TextDecoder.Decode("", 60497) & RakerStiffness & TextDecoder.Decode("", 60497) & Norm_Prestress & TextDecoder.Decode("", 60497) & Puls & TextDecoder.Decode("", 60497) & Pres & TextDecoder.Decode("", 60497) & rakerGroup.Angle & SupString & TextDecoder.Decode("", 57387))
            End If

        End If


        ' Exactly one of the four branches above always assigns this string.
        Return Str_ELPL_FromRaker

    End Function

End Module
