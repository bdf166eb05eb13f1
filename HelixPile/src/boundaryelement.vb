' Stores a four-node boundary element's node ids and material data. It derives shear and P-wave
' speeds from E, G and rho, and turns them into a dashpot coefficient per direction. It can echo
' its data as a Tcl comment line to file number 1.
Imports Microsoft.VisualBasic.FileIO
Imports System.IO

Public Class boundaryelement
    Public id As Integer
    Public n1 As Integer
    Public n2 As Integer
    Public n3 As Integer
    Public n4 As Integer
    Public E As Double
    Public G As Double
    Public rho As Double
    Public R As Double
    Public aN As Double
    Public aT As Double
    Public Area As Double

    Public vc As Double
    Public vp As Double
    Public C12 As Double
    Public C3 As Double
    Public SurDir As Double
    Public Sub New(id, n1, n2, n3, n4, E, G, rho, R, dir,
                   Optional aN = 1.33, Optional aT = 0.67, Optional Damping = True)
        Me.id = id
        Me.n1 = n1
        Me.n2 = n2
        Me.n3 = n3
        Me.n4 = n4
        Me.E = E
        Me.G = G
        Me.rho = rho
        Me.R = R
        Me.aN = aN
        Me.aT = aT
        Dim PR As Double
        ' Poisson's ratio comes from E = 2G(1 + PR); for example, E = 2.6 and G = 1 give PR = 0.3.
        PR = ((E / (2 * G)) - 1)
        If Damping Then
            vc = Math.Sqrt(G / rho)
            ' The P-wave speed is scaled from the shear speed. PR = 0.3 gives vp = vc·√3.5 ≈
            ' 1.87·vc. E = 3G makes PR 0.5 and the divisor zero.
            vp = vc * Math.Sqrt(2 * (1 - PR)) / Math.Sqrt(1 - 2 * PR)
        Else
            vc = 0
            vp = 0
        End If
        SurDir = dir
    End Sub
    ''' <summary>
    ''' Area is not set in the constructor, so this returns 0 until a caller assigns it. The shear
    ''' speed applies when dir equals SurDir and the P-wave speed applies otherwise. Both speeds are
    ''' 0 when damping is off.
    ''' </summary>
    Public Function getC(dir As Double)
        If SurDir = dir Then Return Area * rho * vc
        Return Area * rho * vp
    End Function

    Public Sub record()
        Dim file = 1
        ' The leading # makes this line a Tcl comment, so it records the data without changing the
        ' model.
        Dim Row = New Object() {"#LORNETIA element ID" & id & " " & n1 & " " & n2 & " " & n3 & " " & n4 & " " & E & " " & G & " " & rho & " " & R & " " & aN & " " & aT}
        PrintLine(file, Row)
    End Sub

End Class
