' Measures and fits report controls: calcHeight finds a control's vertical extent by recursing
' into panels and subreport headers, and adjustWidths trims controls to a width limit, recursing
' into subreports. advance moves the shared _currentTop cursor only when _autoAdvance is set.
Imports DevExpress.XtraReports.UI

Partial Module ReportModule

    Partial Public Class ReportBuilder2
        Private _report As XtraReport
        Private _currentTop As Integer
        Private _autoAdvance As Boolean
        Private Shared DefaultFont As System.Drawing.Font

        ''' <summary>
        ''' Containers measure as their lowest child bottom (Top plus measured height), floored at
        ''' GetInt(1); children at Top 10 height 20 and Top 40 height 5 give 45.
        ''' </summary>
        Private Shared Function calcHeight(ByRef control As XRControl) As Integer
            If control Is Nothing Then Return BinaryResources.GetInt(1)
            If TypeOf control Is XRSubreport Then
                Dim header As ReportHeaderBand = DirectCast(DirectCast(control, XRSubreport).ReportSource.Bands.GetBandByType(GetType(ReportHeaderBand)), ReportHeaderBand)
                Dim maxHeight As Integer = BinaryResources.GetInt(1)
                For Each child As XRControl In header.Controls
                    maxHeight = Math.Max(maxHeight, child.Top + calcHeight(child))
                Next
                Return maxHeight
            ElseIf TypeOf control Is XRPanel Then
                Dim maxHeight As Integer = BinaryResources.GetInt(1)
                For Each child As XRControl In control.Controls
                    maxHeight = Math.Max(maxHeight, child.Top + calcHeight(child))
                Next
                Return maxHeight
            End If
            Return control.Height
        End Function

        Private Sub advance(ByVal amount As Integer)
            ' With auto-advance off, the amount is ignored.
            If Not Me._autoAdvance Then Return
            Me._currentTop += amount
        End Sub

        Private Sub adjustWidths(ByRef report As XtraReport, ByVal maxWidth As Integer)
            For Each reportBand As Band In report.Bands
                For Each child As XRControl In reportBand.Controls
                    ' Left 30, Width 100 under limit 120 becomes Width 90.
                    If child.Width + child.Left > maxWidth Then
                        child.Width = maxWidth - child.Left
                    End If
                    If TypeOf child Is XRSubreport Then
                        With CType(child, XRSubreport)
                            If Not .ReportSource Is Nothing Then
                                ' Nested contents get the limit minus the subreport's Left.
                                adjustWidths(.ReportSource, maxWidth - child.Left)
                            End If
                        End With
                    End If
                Next
            Next
        End Sub

    End Class

End Module
