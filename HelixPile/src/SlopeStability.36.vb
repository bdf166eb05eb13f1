Imports System.Math

Partial Module SlopeStability

    ''' <summary>
    ''' Acts only when the design section has Su profile tags and the project has Su profiles;
    ''' otherwise the boring is left unchanged. For each layer whose soil entry has the selected
    ''' soil type, it picks an evaluation elevation, looks up an Su profile point there, and
    ''' overwrites that layer's OCR and Ko. Layers for which the lookup returns Nothing keep their
    ''' previous OCR and Ko.
    ''' </summary>
    Public Sub PAR_AdjustBoringKoOCRforSuProfiles(ByRef ThisBase As BoringHelpers.Boring, ByRef UI As SummaryTableBuilder.DesignSection, ByRef UFE As CountryLookup.ProjectModel, ByRef SoilProps As List(Of EarthPressure.SoilLayer2))
        If UI.SuProfileTags.Count <> 0 Then
            If UFE.SuProfiles.Count <> 0 Then
                ' nLrs is used as the inclusive upper index of the loop, so it is the layer count
                ' reduced by a resource integer.
                Dim nLrs As Integer = ThisBase.Layers.Count - BinaryResources.GetInt(0)
                Dim z, cutgrd As Double
                ' cutgrd is the offset subtracted from the bottom layer's EL. Unit systems at or
                ' above the resource threshold use a different offset.
                cutgrd = BinaryResources.GetDouble(9)
                If UI.ProjectInfo.UnitSystem >= BinaryResources.GetInt(0) Then
                    cutgrd = BinaryResources.GetDouble(60)
                End If
                For i = BinaryResources.GetInt(0) To nLrs Step BinaryResources.GetInt(0)
                    If SoilProps(ThisBase.Layers(i).SoilTypeIndex).SoilType = BinaryResources.GetInt(0) Then
                        ' The last layer has no layer below it to pair with, so its own EL shifted
                        ' by cutgrd is used. Otherwise the elevation is a scaled sum of this
                        ' layer's EL and the next layer's EL. `Or` evaluates both sides, which is
                        ' harmless here because both are plain comparisons.
                        If i = nLrs Or nLrs = BinaryResources.GetInt(0) Then
                            z = ThisBase.Layers(i).EL - cutgrd
                        Else
                            z = BinaryResources.GetDouble(17) * (ThisBase.Layers(i).EL + ThisBase.Layers(i + BinaryResources.GetInt(0)).EL)
                        End If
                        ' The lookup gets the soil entry, its index, the boring, the design
                        ' section, the chosen elevation and the project's Su profiles.
                        Dim suPoint As ProfileStore.ProfilePoint = UnitConversions.ReturnSuProfilePointAtEL(SoilProps(ThisBase.Layers(i).SoilTypeIndex), ThisBase.Layers(i).SoilTypeIndex, ThisBase, UI, z, UFE.SuProfiles)
                        If suPoint IsNot Nothing Then
                            ThisBase.Layers(i).OCR = suPoint.OCR
                            ' Ko is computed from the OCR just taken from the profile point, so
                            ' the two stay consistent for the layer.
                            ThisBase.Layers(i).Ko = EarthPressure.Ko_nOCR(SoilProps(ThisBase.Layers(i).SoilTypeIndex), suPoint.OCR)
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Looks for layers of the selected soil type whose constant-volume friction angle is at or
    ''' below the peak angle. If any exist, it warns once. When messages are suppressed or the user
    ''' gives the accepted answer, it rewrites each such soil entry's FRpeak from its
    ''' constant-volume angle and recomputes the Rankine Ka and Kp from the new peak.
    ''' </summary>
    Public Sub PARATIE_CLAY_FcvFpeakLimit(ByRef ThisBase As BoringHelpers.Boring, ByRef SoilProps As List(Of EarthPressure.SoilLayer2))
        Dim LastLayer As Integer
        Dim msg As String = ""
        Dim Streanmed As Boolean
        ' Any exception during the scan is discarded. Streanmed keeps whatever the scan reached,
        ' and that alone decides whether the prompt and the rewrite happen.
        Try
            ' Nlayers() is used as the inclusive upper bound of both loops.
            LastLayer = ThisBase.Nlayers()
            For i = BinaryResources.GetInt(0) To LastLayer Step BinaryResources.GetInt(0)
                If SoilProps(ThisBase.Layers(i).SoilTypeIndex).SoilType = BinaryResources.GetInt(0) Then
                    If SoilProps(ThisBase.Layers(i).SoilTypeIndex).ConstantVolumeFrictionAngle <= SoilProps(ThisBase.Layers(i).SoilTypeIndex).FRpeak Then
                        Streanmed = True
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
        If Streanmed = True Then
            msg = TextDecoder.Decode("", 57369)
            msg = msg & TextDecoder.Decode("", 61650)
            msg = msg & TextDecoder.Decode("", 62947)
            msg = msg & TextDecoder.Decode("", 58548)
            ' OrElse short-circuits, so with SuppressMessages set no dialog appears and the
            ' rewrite runs. Otherwise the dialog result must equal the resource integer.
            If WallDesign.SuppressMessages OrElse MsgBox(msg, CType(BinaryResources.GetInt(15), MsgBoxStyle), TextDecoder.Decode("", 63559)) = BinaryResources.GetInt(17) Then
                For i = BinaryResources.GetInt(0) To LastLayer Step BinaryResources.GetInt(0)
                    If SoilProps(ThisBase.Layers(i).SoilTypeIndex).SoilType = BinaryResources.GetInt(0) Then
                        ' Soil entries are indexed by SoilTypeIndex, so layers sharing a type
                        ' share one entry. The condition is re-read for each layer, so a later
                        ' layer on the same entry sees the FRpeak already changed.
                        If SoilProps(ThisBase.Layers(i).SoilTypeIndex).ConstantVolumeFrictionAngle <= SoilProps(ThisBase.Layers(i).SoilTypeIndex).FRpeak Then
                            ' The tangent of the scaled constant-volume angle is divided by a
                            ' resource constant. The Atan result is scaled back by the inverse
                            ' ratio and rounded to a resource number of decimals.
                            SoilProps(ThisBase.Layers(i).SoilTypeIndex).FRpeak = Round(Math.Atan(Tan(SoilProps(ThisBase.Layers(i).SoilTypeIndex).ConstantVolumeFrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(83)) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(2))
                            ' Ka and Kp are refreshed from the new FRpeak so the coefficients
                            ' never lag behind the peak angle.
                            SoilProps(ThisBase.Layers(i).SoilTypeIndex).RankineActiveCoefficient = EarthPressure.Rankine_Ka(SoilProps(ThisBase.Layers(i).SoilTypeIndex).FRpeak, BinaryResources.GetInt(1) <> 0)
                            SoilProps(ThisBase.Layers(i).SoilTypeIndex).RankinePassiveCoefficient = EarthPressure.Rankine_Kp(SoilProps(ThisBase.Layers(i).SoilTypeIndex).FRpeak, BinaryResources.GetInt(1) <> 0)
                        End If
                    End If
                Next
            End If
        End If
    End Sub


    ''' <summary>
    ''' As a Structure this is a value type: a copy taken from a list or array is independent, so
    ''' edits to it do not reach the stored element. Dim fields in a Structure are Public.
    ''' </summary>
    Public Structure LoadedArea
        Dim ename As String
        Dim Material As String
        Dim area As Double
        Dim Pressure As Double
        Dim load As Double
        Dim StartIndex As Integer
        Dim EndIndex As Integer
        Dim Depth As Double
    End Structure

    ''' <summary>
    ''' Value-type record; the copy-on-assignment rule noted for LoadedArea applies here as well.
    ''' </summary>
    Public Structure BoundaryCondition
        Dim ename As String
        Dim Depth As Double
        Dim Stress As Double
        Dim Side2 As String
        Dim IsFixed As Boolean
        Dim Offset As Double
        Dim Material As String
        Dim StartIndex As Integer
        Dim EndIndex As Integer
    End Structure


    ''' <summary>
    ''' Value-type record holding string keys, numeric section values and a StartIndex/EndIndex
    ''' pair. Copies are independent.
    ''' </summary>
    Public Structure SectionProperties
        Dim ename As String
        Dim Shape As String
        Dim Material As String
        Dim Width As Double
        Dim Height As Double
        Dim alpha As Double
        Dim Modulus As Double
        Dim Area As Double
        Dim StartIndex As Integer
        Dim EndIndex As Integer
        Dim Order As Integer
        Dim Length As Double
        Dim Windex As Integer
    End Structure

    Public Structure IndexedValue
        Dim Index As Integer
        Dim Text As String
        Dim Value As Double
        Dim Start As Integer
        ''' <summary>
        ''' End is a reserved word in Visual Basic, so the field name must be bracketed.
        ''' </summary>
        Dim [End] As Integer
    End Structure

    ''' <summary>
    ''' Value-type record; like the others, assigning it copies every field.
    ''' </summary>
    Public Structure YieldParameters
        Dim Label As String
        Dim StartIndex As Integer
        Dim EndIndex As Integer
        Dim Dy As Double
        Dim Breadth As Double
        Dim FailureDepth As Double
        Dim Depth As Double
        Dim Beta As Double
        Dim Order As Integer
        Dim Count As Integer
        Dim Windex As Integer
    End Structure

    Public Structure WallLayer
        Dim ename As String
        Dim WallName As String
        Dim Depth As Double
        Dim Thickness As Double
        Dim Cohesion As Double
        Dim Friction As Double
        Dim UnitWeight As Double
        Dim FirstNode As Integer
        Dim LastNode As Integer
        Dim mat As String
        Dim Windex As Integer
    End Structure

    ''' <summary>
    ''' Value-type record with a StartNode/EndNode pair. Copies taken from collections do not write
    ''' back.
    ''' </summary>
    Public Structure ShellElement
        Dim ename As String
        Dim NodeName As String
        Dim Height As Double
        Dim mat As String
        Dim Width As Double
        Dim ElementThickness As Double
        Dim ElementDepth As Double
        Dim Stiffness As Double
        Dim alpha As Double
        Dim StartNode As Integer
        Dim EndNode As Integer
        Dim Radius As Double
        Dim Inertia As Double
        Dim Windex As Integer
    End Structure

    Public Structure NamedDepth
        Dim Label As String
        Dim Unit As String
        Dim Depth As Double
    End Structure


    Public Structure MaterialModulus
        Dim Name As String
        Dim ElasticModulus As Double
    End Structure

    Public Structure ShearRecord
        Dim Stress As Double
        Dim Strain As Double
        Dim ShearStrength As Double
        Dim Ratio As Double
        Dim StartIndex As Integer
        Dim EndIndex As Integer
        Dim Windex As Integer
    End Structure


    ''' <summary>
    ''' Value-type record pairing a top and a bottom depth/value with their indices.
    ''' </summary>
    Public Structure DualZoneRecord
        Dim type As String
        Dim Label As String
        Dim TopDepth As Double
        Dim TopValue As Double
        Dim BottomDepth As Double
        Dim BottomValue As Double
        Dim TopIndex As Integer
        Dim BottomIndex As Integer
        Dim Windex As Integer
    End Structure

    ''' <summary>
    ''' Value-type record; [End] is bracketed for the same reserved-word reason as in IndexedValue.
    ''' </summary>
    Public Structure TypedRecord
        Dim type As String
        Dim Label As String
        Dim Magnitude As Double
        Dim Code As Integer
        Dim value As Double
        Dim Start As Integer
        Dim [End] As Integer
        Dim Windex As Integer
    End Structure
    Public Structure TypedValue
        Dim Label As String
        Dim Magnitude As Double
        Dim Code As Integer
        Dim value As Double
        Dim Type As String
        Dim Order As Integer
        Dim Count As Integer

    End Structure


    Public Structure LabelledPoint
        Dim X As Double
        Dim Y As Double
        Dim Z3 As Double
        Dim Name As String
        Dim Unit As String
    End Structure

    Public Structure SideRecord
        ''' <summary>
        ''' In a multi-name Dim with one As clause, every listed name gets that type, so Label and
        ''' Side are both String and Depth and Offset are both Double.
        ''' </summary>
        Dim Label, Side As String
        Dim Depth, Offset As Double
    End Structure

    Public Structure NamedTextRecord
        Dim ename As String
        Dim Kind As String
        Dim Group As String
        Dim Code As String
        Dim Title As String
        Dim Note As String
        Dim Source As String
        Dim Remark As String
        Dim Tag As String
    End Structure


    Public Structure ResultRecord
        ''' <summary>
        ''' All six names on this line are Double.
        ''' </summary>
        Dim Sigma, Tau, Phi, Cohesion, Gamma, Delta As Double
        Dim Order As Integer
        Dim RuptureRatio As Double
        Dim Status As String
    End Structure

    Public Structure TopLevelRecord
        Dim Depth As Double
        Dim Thickness As Double
        Dim Width As Double

        Dim Ztop As Double
    End Structure

    ''' <summary>
    ''' Unlike the structures above, this is a Class, so instances are shared by reference. Mode is
    ''' initialised from a resource integer at construction; every other field starts at zero.
    ''' </summary>
    Public Class AnalysisOptions
        Public FirstIndex As Integer
        Public LastIndex As Integer
        Public Mode As Integer = BinaryResources.GetInt(1)
        Public Iterations As Integer
        Public Flags As Integer
        Public Tolerance As Double
        Public Factor As Double
        Public Kz As Double
    End Class

End Module
