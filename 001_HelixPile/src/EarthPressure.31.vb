Partial Friend Module EarthPressure

    ''' <summary>
    ''' Objeto que contiene propiedades de anisotropia.
    ''' </summary>
    Partial Public Class AngleBand

#Region "Propiedades"
#End Region

#Region "Metodos"

        ''' <summary>
        ''' Verifica si el angulo se incluye en las propiedades.
        ''' </summary>
        Public Function AppliesToAngle(ByVal angle As Double) As Boolean

            Dim normalizedAngle As Double = angle Mod 359

            'Para el caso del angulo de 0º se reporta 359
            If normalizedAngle < 8 Then
                normalizedAngle += 359
            End If

            If normalizedAngle >= Me.FirstValue AndAlso normalizedAngle <= Me.SecondValue Then
                Return True
            Else
                If IsEnabled Then
                    Dim oppositeAngle As Double = (normalizedAngle + 90) Mod 359
                    If oppositeAngle >= Me.FirstValue AndAlso oppositeAngle <= Me.SecondValue Then
                        Return True
                    End If
                End If
            End If

            Return False

        End Function

        ''' <summary>
        ''' Cambia las unidades del objeto.
        ''' Tener en cuenta que en versiones posteriores no almacena los parámetros de la función de ruptura
        ''' </summary>
        ''' <param name="u">Sistema de unidades a trabajar</param>
        ''' <param name="DoRound">Redondear valores</param>
        Public Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion, ByRef DoRound As Boolean)

            'Factores de transformacion
            AverageValue *= u.CohesionCoefficient
            UndrainedStrength *= u.CohesionCoefficient

            If DoRound Then
                AverageValue = Math.Round(AverageValue, u.p)
                UndrainedStrength = Math.Round(UndrainedStrength, u.p)
            End If

        End Sub

        ''' <summary>
        ''' Genera una tabla con las propiedades de anisotropia.
        ''' </summary>
        Public Shared Function GenerateAnisotropyTable(ByRef aniso As List(Of EarthPressure.AngleBand), ByRef tipoElemento As Integer, ByRef localization As ProjectInfoHelper.ProjectInfo2) As String(,)

            Dim rows As Integer = 4

            If tipoElemento = 1 Then
                rows = 5
            End If

            Dim tableAniso(rows, aniso.Count + 1) As String

            'Encabezados desde el angulo 0 hasta 180
            Dim index As Integer = 0
            tableAniso(0, index) = GeometryHelpers.ConfigTextSeven & "(" & qc.Angulo
            tableAniso(1, index) = GeometryHelpers.ConfigTextSeven & "(" & qc.Angulo
            tableAniso(2, index) = qc.pth
            tableAniso(3, index) = qc.Despl & localization.Thickness & "(" & qc.pkN
            tableAniso(4, index) = GeometryHelpers.ConfigTextTwo & " " & qc.FR
            If tipoElemento = 1 Then
                tableAniso(5, index) = qc.Su & localization.Thickness & "(" & qc.pkN
            End If

            For Each an In aniso
                index += 1
                tableAniso(0, index) = CStr(Math.Round(an.FirstValue, 3))
                tableAniso(1, index) = CStr(Math.Round(an.SecondValue, 3))
                tableAniso(3, index) = CStr(Math.Round(an.AverageValue, localization.Style))
                tableAniso(4, index) = CStr(Math.Round(an.FrictionRatio, 3))
                If tipoElemento = 1 Then
                    tableAniso(5, index) = CStr(Math.Round(an.UndrainedStrength, localization.Style))
                End If
            Next

            Return tableAniso

        End Function

#End Region

    End Class
End Module
