Imports System.Reflection
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Partial Module SlopeStability
    Public Function PAR_GEN_TRUS(ByRef aaa As String, ByRef BB As SoilReinforcement.Support, ByRef cc As StrutFunctions.StrutSection, ByRef AsA As String, ByVal InputByBM As Boolean, ByVal Combo As Integer, ByVal iEnd As Integer, ByRef prMat As ProjectInfoHelper.ProjectInfo2, ByRef tB As String, ByRef tB2 As String, ByRef AssumeConcCrackForElDesign As Boolean) As String
        ' Return : return PAR_GEN text

        Dim uUnitForce As String
        Dim dMultForce As Double

        Dim dStress_result As Double

        Dim dSig As Double
        Dim dPrestress As Double

        ' The factor is picked by iEnd: 2 and values above 2 each have their own case, every other
        ' value keeps this first constant, and only values above 2 depend on prMat.Span.
        dMultForce = BinaryResources.GetDouble(305)
        If iEnd = 2 Then dMultForce = BinaryResources.GetDouble(236)
        If iEnd > 2 Then dMultForce = BinaryResources.GetDouble(9) / Math.Pow(prMat.Span, BinaryResources.GetDouble(11))

        '按轴力计算
        dStress_result = cc.BeamData.A / dMultForce / BB.Spacing

        ' The report branch for double members multiplies the printed area by the same constant,
        ' so the text matches this value.
        If cc.IsDoubleMember = True Then dStress_result *= BinaryResources.GetDouble(11)

        ' When Combo is not prestressed, dPrestress keeps its default of 0 and is printed as such
        ' in the report line.
        If BB.IsPrestressed(Combo) = True Then
            dPrestress = BB.Prestress(Combo)
            dSig = BB.Prestress(Combo) / BB.Spacing
        Else
            dSig = BinaryResources.GetDouble(8)
        End If


        If InputByBM Then
            uUnitForce = "STR_DL_TONF"
        Else
            uUnitForce = "STR_DL_KN"
        End If

        ' An inelastic section always gets the kN tag, whatever InputByBM says.
        If cc.ModelAsElastic = False Then uUnitForce = "STR_DL_KN"

        Dim tUnitTheta As String
        Dim tUnitThetaShort As String
        Dim dTheta As Double
        ' dTheta is also applied to dPult below, so it must be set before the ultimate loop runs.
        dTheta = BinaryResources.GetDouble(9)


        If AssumeConcCrackForElDesign = True Then
            ' The same cosine scales both the axial value and dSig, keeping the define line and
            ' the report consistent.
            dTheta = Math.Cos(BB.AnglePlane * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            dStress_result *= dTheta
            tUnitTheta = STR_DL_DEGREE & GeometryHelpers.CaptionText & "" & Math.Round(BB.AnglePlane, 2) & STR_DL_FOLDER
            tUnitThetaShort = STR_DL_DEGREE & GeometryHelpers.CaptionText & STR_DL_FOLDER
            dSig *= dTheta
        End If


        ' The adjustment is applied after the angle scaling; when AdjustStiffness is False a
        ' constant replaces the percent-based value.
        Dim dRotationAdd As Double = BB.StiffAdjustPercent / BinaryResources.GetDouble(88)

        If BB.AdjustStiffness = False Then dRotationAdd = BinaryResources.GetDouble(9)
        dStress_result *= dRotationAdd


        If FootingLoadFactors.IsEnabled = False Then

            ' Assignment, not append: whatever the caller had in tB is replaced before the report
            ' lines are added.
            tB = tB2 & "" & BB.Elevation & SAP_SPACE & prMat.Panel & "" & cc.name & ""

            If cc.IsDoubleMember = False Then
                tB = tB & tB2 & STR_DL_STEEL_W_Plane
                tB = tB & tB2 & "" & Math.Round(dRotationAdd, 3) & "" & tUnitThetaShort & "" & tUnitTheta _
                    & Math.Round(cc.BeamData.A, 4) & prMat.Texture & "" & dMultForce & prMat.Texture _
                    & "" & prMat.Panel & "" & BB.Spacing & SAP_SPACE & prMat.Panel _
                    & "" & dStress_result & prMat.Panel & ""
            Else
                tB = tB & tB2 & STR_DL_DUALCHECK_W_Plane
                tB = tB & tB2 & "" & Math.Round(dRotationAdd, 3) & "" & tUnitThetaShort & "" & tUnitTheta _
                    & Math.Round(BinaryResources.GetDouble(11) * cc.BeamData.A, 4) & prMat.Texture & "" & dMultForce & prMat.Texture _
                    & "" & prMat.Panel & "" & BB.Spacing & SAP_SPACE & prMat.Panel _
                    & "" & dStress_result & prMat.Panel & ""
            End If

            tB = tB & tB2 & "" & tUnitThetaShort & "" & tUnitTheta _
                & Math.Round(dPrestress, 3) & SAP_SPACE & prMat.Material _
                & STR_DL_EQUALTOSP & Math.Round(BB.Spacing, 3) & SAP_SPACE & prMat.Panel _
                & "" & dSig & SAP_SPACE & prMat.Material & "" & prMat.Panel & ""

        End If


        Dim dPult As Double

        Dim icMoveForward As Integer
        Dim tString As String

        If cc.ModelAsElastic = False Then
            ' Only the first active stage counts; for example Pult = -300 and spacing 2 give 150,
            ' then multiplied by dTheta.
            For icMoveForward = 0 To BB.IsActive.GetUpperBound(0)
                If BB.IsActive(icMoveForward) = True Then
                    dPult = Math.Round(-BB.Pult(icMoveForward) / BB.Spacing, 4) * dTheta
                    Exit For
                End If
            Next icMoveForward

            If FootingLoadFactors.IsEnabled = False Then
                ' The loop index still holds the first active stage, so the unscaled Pult of that
                ' same stage is printed here.
                tB = tB & tB2 & STR_DL_AXITA_plane & tUnitTheta & Math.Round(-BB.Pult(icMoveForward), 3) & SAP_SPACE & prMat.Material _
                    & STR_DL_EQUALTOSP & Math.Round(BB.Spacing, 3) & SAP_SPACE & prMat.Panel _
                    & "" & dPult & SAP_SPACE & prMat.Material & "" & prMat.Panel & ""
            End If

        Else
            If FootingLoadFactors.IsEnabled = False Then
                tB = tB & tB2 & "********** There is no axial force. It's likely Euler buckling behavior.**********"
            End If

            dPult = BinaryResources.GetDouble(8)
        End If


        tString = ""
        If BB.IsSlave = True Then tString = "///Slave Node Added"

        ' The axial value is rounded to 6 places here but appears unrounded in the report text.
        PAR_GEN_TRUS = tB2 & "# define spu" & aaa _
            & SAP_SPACE & BB.Elevation _
            & SAP_SPACE & AsA _
            & SAP_SPACE & Math.Round(dStress_result, 6) _
            & SAP_SPACE & uUnitForce _
            & SAP_SPACE & dSig _
            & SAP_SPACE & dPult _
            & "" & tString & ""

    End Function


End Module
