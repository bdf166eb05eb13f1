''' <summary>
''' Collects running minimum and maximum values for shell finite-element results (displacements,
''' rotations, stresses, moments, transverse forces and two combined magnitudes) and uses them to
''' map a single value to a color and to label a result type. A caller resets the bounds, feeds
''' every result point through the two update methods, and then queries colors, bounds or labels.
''' All query methods share one integer result index: 0–7 pick s11, s22, s12, m11, m22, m12, q1 and
''' q2; 8–13 pick Dx, Dy, Dz, Rx, Ry and Rz; 14 and 15 pick the combined stress and displacement
''' magnitudes. The bounds are public fields, so any code can overwrite them between updates.
''' </summary>
Public Class shellResultsCoordinator
    Public Dmax As Double
    Public Dxmax As Double
    Public Dxmin As Double
    Public Dymax As Double
    Public Dymin As Double
    Public Dzmax As Double
    Public Dzmin As Double
    Public Rxmax As Double
    Public Rxmin As Double
    Public Rymax As Double
    Public Rymin As Double
    Public Rzmax As Double
    Public Rzmin As Double
    Public s11max As Double
    Public s11min As Double
    Public s22max As Double
    Public s22min As Double
    Public s12max As Double
    Public s12min As Double
    Public m11max As Double
    Public m11min As Double
    Public m22max As Double
    Public m22min As Double
    Public m12max As Double
    Public m12min As Double
    Public q1max As Double
    Public q1min As Double
    Public q2max As Double
    Public q2min As Double
    ''' <summary>
    ''' Bounds of sqrt(s11² + s22²), filled by updatestressMinMax and read at result index 14.
    ''' </summary>
    Public s11_22Combmax As Double
    Public s11_22Combmin As Double
    ''' <summary>
    ''' Bounds of sqrt(ux² + uy²), filled by updateDuMinMax and read at result index 15.
    ''' </summary>
    Public ux_ycombmax As Double
    Public ux_ycombmin As Double

    ''' <summary>
    ''' Must run before the first update of a pass, or bounds from an earlier pass keep widening the
    ''' range. Each min starts at 10^29 and each max at 10^-29, so the first value below 10^29
    ''' becomes the minimum and the first value above 10^-29 becomes the maximum.
    ''' </summary>
    Public Sub resetMinMax()
        Dxmax = 10 ^ -29
        Dxmin = 10 ^ 29
        Dymax = 10 ^ -29
        Dymin = 10 ^ 29
        Dzmax = 10 ^ -29
        Dzmin = 10 ^ 29
        Rxmax = 10 ^ -29
        Rxmin = 10 ^ 29
        Rymax = 10 ^ -29
        Rymin = 10 ^ 29
        Rzmax = 10 ^ -29
        Rzmin = 10 ^ 29
        s11max = 10 ^ -29
        s11min = 10 ^ 29
        s22max = 10 ^ -29
        s22min = 10 ^ 29
        s12max = 10 ^ -29
        s12min = 10 ^ 29
        m11max = 10 ^ -29
        m11min = 10 ^ 29
        m22max = 10 ^ -29
        m22min = 10 ^ 29
        m12max = 10 ^ -29
        m12min = 10 ^ 29
        q1max = 10 ^ -29
        q1min = 10 ^ 29
        q2max = 10 ^ -29
        q2min = 10 ^ 29
        s11_22Combmin = 10 ^ 29
        s11_22Combmax = 10 ^ -29
        ux_ycombmin = 10 ^ 29
        ux_ycombmax = 10 ^ -29
    End Sub


    ''' <summary>
    ''' Folds one point's three translations and three rotations into the bounds. It only reads its
    ''' arguments and never writes them back, despite ByRef. Bounds can only widen, so the order in
    ''' which points are fed does not change the result.
    ''' </summary>
    Public Sub updateDuMinMax(ByRef ux As Double, ByRef uy As Double, ByRef uz As Double, ByRef rx As Double, ByRef ry As Double, ByRef rz As Double)

        Dxmin = Math.Min(Dxmin, ux)
        Dymin = Math.Min(Dymin, uy)
        Dzmin = Math.Min(Dzmin, uz)
        Rxmin = Math.Min(Rxmin, rx)
        Rymin = Math.Min(Rymin, ry)
        Rzmin = Math.Min(Rzmin, rz)
        ' Planar magnitude from ux and uy only, ignoring uz: ux = 3 and uy = 4 give 5, and the
        ' same value feeds both the min and the max below.
        ux_ycombmin = Math.Min(ux_ycombmin, Math.Sqrt(ux ^ 2 + uy ^ 2))
        Dxmax = Math.Max(Dxmax, ux)
        Dymax = Math.Max(Dymax, uy)
        Dzmax = Math.Max(Dzmax, uz)
        Rxmax = Math.Max(Rxmax, rx)
        Rymax = Math.Max(Rymax, ry)
        Rzmax = Math.Max(Rzmax, rz)
        ux_ycombmax = Math.Max(ux_ycombmax, Math.Sqrt(ux ^ 2 + uy ^ 2))
    End Sub

    ''' <summary>
    ''' Same folding as updateDuMinMax for one point's eight stress, moment and transverse-force
    ''' components, with the combined magnitude taken only from s11 and s22.
    ''' </summary>
    Public Sub updatestressMinMax(ByRef s11 As Double, ByRef s22 As Double, ByRef s12 As Double, ByRef m11 As Double, ByRef m22 As Double, ByRef m12 As Double, ByRef q1 As Double, ByRef q2 As Double)
        s11min = Math.Min(s11min, s11)
        s22min = Math.Min(s22min, s22)
        s12min = Math.Min(s12min, s12)
        m11min = Math.Min(m11min, m11)
        m22min = Math.Min(m22min, m22)
        m12min = Math.Min(m12min, m12)
        q1min = Math.Min(q1min, q1)
        q2min = Math.Min(q2min, q2)
        ' s11 = 6 and s22 = 8 give 10. The sign of either component is lost, so this bound is
        ' never negative.
        s11_22Combmin = Math.Min(s11_22Combmin, Math.Sqrt(s11 ^ 2 + s22 ^ 2))
        s11max = Math.Max(s11max, s11)
        s22max = Math.Max(s22max, s22)
        s12max = Math.Max(s12max, s12)
        m11max = Math.Max(m11max, m11)
        m22max = Math.Max(m22max, m22)
        m12max = Math.Max(m12max, m12)
        q1max = Math.Max(q1max, q1)
        q2max = Math.Max(q2max, q2)
        s11_22Combmax = Math.Max(s11_22Combmax, Math.Sqrt(s11 ^ 2 + s22 ^ 2))
    End Sub


    ''' <summary>
    ''' Picks the min/max pair for resIndex and hands it with v to ColorMath.getColor, always
    ''' passing False as the last argument. The color scale therefore follows whatever range the
    ''' update calls produced since the last reset.
    ''' </summary>
    Public Function getColor(ByRef v As Double, ByRef resIndex As Integer) As Color


        If resIndex = 0 Then
            Return ColorMath.getColor(v, s11min, s11max, False)
        ElseIf resIndex = 1 Then
            Return ColorMath.getColor(v, s22min, s22max, False)
        ElseIf resIndex = 2 Then
            Return ColorMath.getColor(v, s12min, s12max, False)
        ElseIf resIndex = 3 Then
            Return ColorMath.getColor(v, m11min, m11max, False)
        ElseIf resIndex = 4 Then
            Return ColorMath.getColor(v, m22min, m22max, False)
        ElseIf resIndex = 5 Then
            Return ColorMath.getColor(v, m12min, m12max, False)
        ElseIf resIndex = 6 Then
            Return ColorMath.getColor(v, q1min, q1max, False)
        ElseIf resIndex = 7 Then
            Return ColorMath.getColor(v, q2min, q2max, False)
        ElseIf resIndex = 8 Then
            Return ColorMath.getColor(v, Dxmin, Dxmax, False)
        ElseIf resIndex = 9 Then
            Return ColorMath.getColor(v, Dymin, Dymax, False)
        ElseIf resIndex = 10 Then
            Return ColorMath.getColor(v, Dzmin, Dzmax, False)
        ElseIf resIndex = 11 Then
            Return ColorMath.getColor(v, Rxmin, Rxmax, False)
        ElseIf resIndex = 12 Then
            Return ColorMath.getColor(v, Rymin, Rymax, False)
        ElseIf resIndex = 13 Then
            Return ColorMath.getColor(v, Rzmin, Rzmax, False)
        ElseIf resIndex = 14 Then
            Return ColorMath.getColor(v, s11_22Combmin, s11_22Combmax, False)
        ElseIf resIndex = 15 Then
            Return ColorMath.getColor(v, ux_ycombmin, ux_ycombmax, False)
        Else
            ' For an index outside 0–15 a message box is shown and the function ends without a
            ' Return, so it yields the default Color value.
            MsgBox("Error")
        End If
    End Function

    ''' <summary>
    ''' Builds the label for a result index in the same order as getColor. Indices 0–2, 6, 7 and 14
    ''' append GeneralInfo.b plus a second line naming GeneralInfo.pan. Indices 3–5 append r and
    ''' pan, 8–10 and 15 append d, and 11–13 return fixed text.
    ''' </summary>
    Friend Function getDesctiption(ByRef resIndex As Integer, ByRef model As ProjectModel) As Object

        If resIndex = 0 Then
            Return "Meridionálne napätie (σ11)" & model.GeneralInfo.b & vbCrLf & "v lamele " & model.GeneralInfo.pan & ""
        ElseIf resIndex = 1 Then
            Return "Obvodové napätie (σ22)" & model.GeneralInfo.b & vbCrLf & "v lamele " & model.GeneralInfo.pan & ""
        ElseIf resIndex = 2 Then
            Return "Šmykové napätie (σ12)" & model.GeneralInfo.b & vbCrLf & "v lamele " & model.GeneralInfo.pan & ""
        ElseIf resIndex = 3 Then
            Return "Meridionálny moment (M11)" & model.GeneralInfo.r & vbCrLf & "v lamele " & model.GeneralInfo.pan & ""
        ElseIf resIndex = 4 Then
            Return "Tlakový moment (M22)" & model.GeneralInfo.r & vbCrLf & "v lamele " & model.GeneralInfo.pan & ""
        ElseIf resIndex = 5 Then
            Return "Kroutiaci moment (M12)" & model.GeneralInfo.r & vbCrLf & "v lamele " & model.GeneralInfo.pan & ""
        ElseIf resIndex = 6 Then
            Return "Priečna sila kolmá na zvislú os (Q1)" & model.GeneralInfo.b & vbCrLf & "v lamele " & model.GeneralInfo.pan & ""
        ElseIf resIndex = 7 Then
            Return "Priečna sila vo zvislej osi (Q2)" & model.GeneralInfo.b & vbCrLf & "v lamele " & model.GeneralInfo.pan & ""
        ElseIf resIndex = 8 Then
            Return "Posun lamely v globálnom smere X" & model.GeneralInfo.d & ""
        ElseIf resIndex = 9 Then
            Return "Posun lamely v globálnom smere Y" & model.GeneralInfo.d & ""
        ElseIf resIndex = 10 Then
            Return "Posun lamely v globálnom smere Z" & model.GeneralInfo.d & ""
        ElseIf resIndex = 11 Then
            Return "Rotácia lamely v smere X"
        ElseIf resIndex = 12 Then
            Return "Rotácia lamely v smere Y"
        ElseIf resIndex = 13 Then
            Return "Rotácia lamely v smere Z"
        ElseIf resIndex = 14 Then
            Return "Kombinovaná zložka napätia " & model.GeneralInfo.b & vbCrLf & "v lamele " & model.GeneralInfo.pan & ""
        ElseIf resIndex = 15 Then
            Return "Kombinovaný posun " & model.GeneralInfo.d & ""
        End If
        ' Reached for any index outside 0–15, giving an empty label.
        Return ""
    End Function
    ''' <summary>
    ''' Returns the minimum for the same index mapping as getColor. When adding a result type, keep
    ''' these cases in step with getColor, getmaxValue and getDesctiption.
    ''' </summary>
    Function getminValue(ByRef FEMresults As Integer)

        Select Case FEMresults
            Case 0
                Return s11min
            Case 1
                Return s22min
            Case 2
                Return s12min
            Case 3
                Return m11min
            Case 4
                Return m22min
            Case 5
                Return m12min
            Case 6
                Return q1min
            Case 7
                Return q2min
            Case 8
                Return Dxmin
            Case 9
                Return Dymin
            Case 10
                Return Dzmin
            Case 11
                Return Rxmin
            Case 12
                Return Rymin
            Case 13
                Return Rzmin
            Case 14
                Return s11_22Combmin
            Case 15
                Return ux_ycombmin
            ' Unknown indices give 0 instead of a bound.
            Case Else
                Return 0

        End Select
    End Function


    ''' <summary>
    ''' Mirror of getminValue returning the upper bound. Unknown indices also give 0 here, so an
    ''' unknown index reports a 0 to 0 range.
    ''' </summary>
    Function getmaxValue(ByRef FEMresults As Integer)
        Select Case FEMresults
            Case 0
                Return s11max
            Case 1
                Return s22max
            Case 2
                Return s12max
            Case 3
                Return m11max
            Case 4
                Return m22max
            Case 5
                Return m12max
            Case 6
                Return q1max
            Case 7
                Return q2max
            Case 8
                Return Dxmax
            Case 9
                Return Dymax
            Case 10
                Return Dzmax
            Case 11
                Return Rxmax
            Case 12
                Return Rymax
            Case 13
                Return Rzmax
            Case 14
                Return s11_22Combmax
            Case 15
                Return ux_ycombmax
            Case Else
                Return 0

        End Select
    End Function
End Class
