Public Class Beam2DRiRj
End Class

Public Class Beam2DRj
End Class

''' <summary>
''' 分布荷载类
''' </summary>
Public Class FemDistributedLoad

    Public w1, w2 As Single

    ''' <summary>
    ''' 分布荷载起始位置到起点节点的距离
    ''' </summary>
    Public x1, x2 As Single

End Class

''' <summary>
''' 集中荷载类
''' </summary>
Public Class FemPointLoad
    ''' <summary>
    ''' 集中力数值
    ''' </summary>
    Public P As Single
    ''' <summary>
    ''' 集中力施加位置到起始节点的距离
    ''' </summary>
    Public X As Single
End Class

Public Class springRelease2D
    Public ni, nj As Integer
    Public Krot As Double = 0
    Public nonlinearMomentRelease As Boolean = False

    Public Sub inputProperties(ByRef nodes As Object, ni As Object, nj As Object, krot As Object, Inelasticrelease As Object)
        Me.ni = ni - 1 'zero based index in this moment releasing library
        Me.nj = nj - 1 'zero based index in this moment releasing library
        Me.Krot = krot
        Me.nonlinearMomentRelease = Inelasticrelease
    End Sub

    Public Sub record(ByRef outputfile As Object)
        If Me.nonlinearMomentRelease = True Then
            outputfile.writeline("spring(2D)" + " " + CStr(ni + 1) + vbTab +
                                  CStr(nj + 1) + vbTab +
                                  CStr(Krot) + vbTab + "Inelasticrelease")
        End If
    End Sub

    Public Sub recordstage(outputfile As Object)
        outputfile.writeline("!spring(2D)" + " " + CStr(ni + 1) + vbTab +
                             CStr(nj + 1) + vbTab + "Inelasticrelease")
    End Sub

End Class
