' Keeps running minimum and maximum values for six translation/rotation quantities and six force
' quantities, and answers queries about them by an integer result index. A caller first calls
' resetMinMax, then feeds every value through updateDuMinMax and updatestressMinMax, and only then
' asks for colours, extremes or labels. getColor, getMaxAbsValue, getminValue, getmaxValue and
' getDesctiption all use the same index scheme: 0 N, 1 Q2, 4 Q1, 3 T, 16 M1, 17 M2, 18 to 20 Dx to
' Dz, and 21 to 23 Rx to Rz.
Imports System.Drawing
Imports System.Windows.Forms
Public Class EulerBeamResults3D
    ''' <summary>
    ''' Each min/max pair holds the extremes seen since the last resetMinMax. Until the first
    ''' update, each max stays at its sentinel below its min.
    ''' </summary>
    Public Dxmax, Dxmin, Dymax, Dymin, Dzmax, Dzmin As Double
    Public Rxmax, Rxmin, Rymax, Rymin, Rzmax, Rzmin As Double
    Public Nmax, Nmin, Q1max, Q1min, Q2max, Q2min As Double
    Public Tmax, Tmin, M1max, M1min, M2max, M2min As Double
    Sub New()
    End Sub
    ''' <summary>
    ''' Sets every max to -1E+308 and every min to 1E+308, so the first value fed in replaces both.
    ''' For example, after a reset, updateDuMinMax with ux = 0.2 leaves Dxmin and Dxmax both at 0.2.
    ''' </summary>
    Public Sub resetMinMax()
        Dxmax = -1E+308
        Dxmin = 1.0E+308
        Dymax = -1E+308
        Dymin = 1.0E+308
        Dzmax = -1E+308
        Dzmin = 1.0E+308
        Rxmax = -1E+308
        Rxmin = 1.0E+308
        Rymax = -1E+308
        Rymin = 1.0E+308
        Rzmax = -1E+308
        Rzmin = 1.0E+308

        Nmax = -1E+308
        Nmin = 1.0E+308
        Q1max = -1E+308
        Q1min = 1.0E+308
        Q2max = -1E+308
        Q2min = 1.0E+308
        Tmax = -1E+308
        Tmin = 1.0E+308
        M1max = -1E+308
        M1min = 1.0E+308
        M2max = -1E+308
        M2min = 1.0E+308
    End Sub
    ''' <summary>
    ''' Folds one set of three translations and three rotations into the running extremes. The ByRef
    ''' arguments are only read, and the order of calls does not change the result.
    ''' </summary>
    Public Sub updateDuMinMax(ByRef ux As Double, ByRef uy As Double, ByRef uz As Double, ByRef rx As Double, ByRef ry As Double, ByRef rz As Double)
        Dxmin = Math.Min(Dxmin, ux)
        Dymin = Math.Min(Dymin, uy)
        Dzmin = Math.Min(Dzmin, uz)
        Rxmin = Math.Min(Rxmin, rx)
        Rymin = Math.Min(Rymin, ry)
        Rzmin = Math.Min(Rzmin, rz)

        Dxmax = Math.Max(Dxmax, ux)
        Dymax = Math.Max(Dymax, uy)
        Dzmax = Math.Max(Dzmax, uz)
        Rxmax = Math.Max(Rxmax, rx)
        Rymax = Math.Max(Rymax, ry)
        Rzmax = Math.Max(Rzmax, rz)


    End Sub
    ''' <summary>
    ''' Reads only entries 0 and 1 of each array and folds both into the extremes. Entries past
    ''' index 1 are ignored, and an array with fewer than two entries throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public Sub updatestressMinMax(ByRef N() As Double, ByRef Q1() As Double, ByRef Q2() As Double, ByRef T() As Double, ByRef M1() As Double, ByRef M2() As Double)
        Nmin = Math.Min(Math.Min(Nmin, N(0)), N(1))
        Q1min = Math.Min(Math.Min(Q1min, Q1(0)), Q1(1))
        Q2min = Math.Min(Math.Min(Q2min, Q2(0)), Q2(1))
        Tmin = Math.Min(Math.Min(Tmin, T(0)), T(1))
        M1min = Math.Min(Math.Min(M1min, M1(0)), M1(1))
        M2min = Math.Min(Math.Min(M2min, M2(0)), M2(1))

        Nmax = Math.Max(Math.Max(Nmax, N(0)), N(1))
        Q1max = Math.Max(Math.Max(Q1max, Q1(0)), Q1(1))
        Q2max = Math.Max(Math.Max(Q2max, Q2(0)), Q2(1))
        Tmax = Math.Max(Math.Max(Tmax, T(0)), T(1))
        M1max = Math.Max(Math.Max(M1max, M1(0)), M1(1))
        M2max = Math.Max(Math.Max(M2max, M2(0)), M2(1))

    End Sub
    ''' <summary>
    ''' Picks the min/max pair that matches resIndex and passes it with v to ColorMath.getColor. The
    ''' colour range is therefore the one gathered since the last reset. Index 1 selects Q2 and
    ''' index 4 selects Q1.
    ''' </summary>
    Public Function getColor(ByRef v As Double, ByRef resIndex As Integer) As Color
        If resIndex = 0 Then
            Return ColorMath.getColor(v, Nmin, Nmax, False)
        ElseIf resIndex = 1 Then
            Return ColorMath.getColor(v, Q2min, Q2max, False)
        ElseIf resIndex = 4 Then
            Return ColorMath.getColor(v, Q1min, Q1max, False)
        ElseIf resIndex = 3 Then
            Return ColorMath.getColor(v, Tmin, Tmax, False)
        ElseIf resIndex = 16 Then
            Return ColorMath.getColor(v, M1min, M1max, False)
        ElseIf resIndex = 17 Then
            Return ColorMath.getColor(v, M2min, M2max, False)
        ElseIf resIndex = 18 Then
            Return ColorMath.getColor(v, Dxmin, Dxmax, False)
        ElseIf resIndex = 19 Then
            Return ColorMath.getColor(v, Dymin, Dymax, False)
        ElseIf resIndex = 20 Then
            Return ColorMath.getColor(v, Dzmin, Dzmax, False)
        ElseIf resIndex = 21 Then
            Return ColorMath.getColor(v, Rxmin, Rxmax, False)
        ElseIf resIndex = 22 Then
            Return ColorMath.getColor(v, Rymin, Rymax, False)
        ElseIf resIndex = 23 Then
            Return ColorMath.getColor(v, Rzmin, Rzmax, False)
        Else
            ' Any index outside the listed set shows a message box instead of choosing a range.
            MsgBox("constitutive results id not recognized")
        End If
    End Function
    ''' <summary>
    ''' Returns the larger magnitude of the selected min and max. For example, Nmin = -5 and Nmax =
    ''' 3 give 5.
    ''' </summary>
    Public Function getMaxAbsValue(ByRef resIndex As Integer) As Double
        If resIndex = 0 Then
            Return Math.Max(Math.Abs(Nmin), Math.Abs(Nmax))
        ElseIf resIndex = 1 Then
            Return Math.Max(Math.Abs(Q2min), Math.Abs(Q2max))
        ElseIf resIndex = 4 Then
            Return Math.Max(Math.Abs(Q1min), Math.Abs(Q1max))
        ElseIf resIndex = 3 Then
            Return Math.Max(Math.Abs(Tmin), Math.Abs(Tmax))
        ElseIf resIndex = 16 Then
            Return Math.Max(Math.Abs(M1min), Math.Abs(M1max))
        ElseIf resIndex = 17 Then
            Return Math.Max(Math.Abs(M2min), Math.Abs(M2max))

        ElseIf resIndex = 18 Then
            Return Math.Max(Math.Abs(Dxmin), Math.Abs(Dxmax))
        ElseIf resIndex = 19 Then
            Return Math.Max(Math.Abs(Dymin), Math.Abs(Dymax))
        ElseIf resIndex = 20 Then
            Return Math.Max(Math.Abs(Dzmin), Math.Abs(Dzmax))

        ElseIf resIndex = 21 Then
            Return Math.Max(Math.Abs(Rxmin), Math.Abs(Rxmax))
        ElseIf resIndex = 22 Then
            Return Math.Max(Math.Abs(Rymin), Math.Abs(Rymax))
        ElseIf resIndex = 23 Then
            Return Math.Max(Math.Abs(Rzmin), Math.Abs(Rzmax))
        End If
    End Function

    ''' <summary>
    ''' Builds a label by appending a GeneralInfo string from the project model: Coating for 0, 1
    ''' and 4, Material for 3, 16 and 17, and Finish for 18 to 20. Indices 21 to 23 get fixed text,
    ''' and any other index gets an empty string.
    ''' </summary>
    Friend Function getDesctiption(ByRef a As Integer, ByRef b As CountryLookup.ProjectModel) As Object
        If a = 0 Then
            Return "Axial force N " + b.GeneralInfo.Coating + ""
        ElseIf a = 1 Then
            Return "Q_2 " + b.GeneralInfo.Coating + ""
        ElseIf a = 4 Then
            Return "Q_1 " + b.GeneralInfo.Coating + ""
        ElseIf a = 3 Then
            Return "Torsion " + b.GeneralInfo.Material + ""
        ElseIf a = 16 Then
            Return "M_1 " + b.GeneralInfo.Material + ""
        ElseIf a = 17 Then
            Return "M_2 " + b.GeneralInfo.Material + ""
        ElseIf a = 18 Then
            Return "Ux " + b.GeneralInfo.Finish + ""
        ElseIf a = 19 Then
            Return "Uy " + b.GeneralInfo.Finish + ""
        ElseIf a = 20 Then
            Return "Uz " + b.GeneralInfo.Finish + ""
        ElseIf a = 21 Then
            Return "rotx"
        ElseIf a = 22 Then
            Return "roty"
        ElseIf a = 23 Then
            Return "rotz"
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Returns the stored minimum for the index, or 0 for any unlisted index. With no declared
    ''' return type, the Double comes back typed as Object.
    ''' </summary>
    Function getminValue(ByRef FEMresults As Integer)
        If FEMresults = 0 Then
            Return Nmin
        ElseIf FEMresults = 1 Then
            Return Q2min
        ElseIf FEMresults = 4 Then
            Return Q1min
        ElseIf FEMresults = 3 Then
            Return Tmin
        ElseIf FEMresults = 16 Then
            Return M1min
        ElseIf FEMresults = 17 Then
            Return M2min
        ElseIf FEMresults = 18 Then
            Return Dxmin
        ElseIf FEMresults = 19 Then
            Return Dymin
        ElseIf FEMresults = 20 Then
            Return Dzmin
        ElseIf FEMresults = 21 Then
            Return Rxmin
        ElseIf FEMresults = 22 Then
            Return Rymin
        ElseIf FEMresults = 23 Then
            Return Rzmin
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Mirrors getminValue but returns the stored maximum. It uses the same index mapping and also
    ''' returns 0 for unlisted indices.
    ''' </summary>
    Function getmaxValue(ByRef FEMresults As Integer)
        If FEMresults = 0 Then
            Return Nmax
        ElseIf FEMresults = 1 Then
            Return Q2max
        ElseIf FEMresults = 4 Then
            Return Q1max
        ElseIf FEMresults = 3 Then
            Return Tmax
        ElseIf FEMresults = 16 Then
            Return M1max
        ElseIf FEMresults = 17 Then
            Return M2max
        ElseIf FEMresults = 18 Then
            Return Dxmax
        ElseIf FEMresults = 19 Then
            Return Dymax
        ElseIf FEMresults = 20 Then
            Return Dzmax
        ElseIf FEMresults = 21 Then
            Return Rxmax
        ElseIf FEMresults = 22 Then
            Return Rymax
        ElseIf FEMresults = 23 Then
            Return Rzmax
        Else
            Return 0
        End If
    End Function
End Class
