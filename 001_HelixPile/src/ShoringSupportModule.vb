Partial Module ShoringSupportModule
    Partial Public Class WalerSupportCalculations

        ''' <summary>
        ''' Positions along a bracing line (the station X that walers and anchors hold on it) where the
        ''' line is braced: the ends of the walers connected to the line and the heads of the anchors
        ''' connected to it.
        ''' </summary>
        Partial Public Class BracedLinePositioning

            Private Shared Function BracedPositionsOnLine(ByRef BracingLineTag As String, ByRef Walers As List(Of WalerAnalysis.Waler), ByRef Anchors As List(Of AnchorModule2.Anchor)) As List(Of Double)
                Dim positions As New List(Of Double)
                If Walers IsNot Nothing Then
                    For Each w As WalerAnalysis.Waler In Walers
                        If w.ConnectToBracingLine AndAlso w.ConnectedBracingLineTag = BracingLineTag Then
                            positions.Add(w.X_START.X)
                            positions.Add(w.X_END.X)
                        End If
                    Next
                End If
                If Anchors IsNot Nothing Then
                    For Each a As AnchorModule2.Anchor In Anchors
                        If a.ConnectToBracingLineStart AndAlso a.ConnectBracingLineTagStart = BracingLineTag Then positions.Add(a.X_START.X)
                    Next
                End If
                Return positions
            End Function

            ''' <summary>
            ''' The nearest braced position before X on the line (not before LineStartX); X itself when
            ''' none lies there. Strict leaves out a position equal to X.
            ''' </summary>
            Public Shared Sub BraceLineFindPreviousBracedPositionOnLine(ByRef iSection As Integer, ByRef BracingLineTag As String, ByVal X As Double, ByRef Walers As List(Of WalerAnalysis.Waler), ByRef Anchors As List(Of AnchorModule2.Anchor), ByRef Struts As List(Of StrutHelpers.Strut), ByRef PreviousPosition As Double, ByVal LineStartX As Double, ByVal Strict As Boolean)
                PreviousPosition = X
                Dim found As Boolean = False
                For Each p As Double In BracedPositionsOnLine(BracingLineTag, Walers, Anchors)
                    If p < LineStartX Then Continue For
                    If p > X OrElse (Strict AndAlso p = X) Then Continue For
                    If Not found OrElse p > PreviousPosition Then PreviousPosition = p : found = True
                Next
                If Not found Then PreviousPosition = X
            End Sub

            ''' <summary>
            ''' The nearest braced position after X on the line (not past LineEndX); X itself when none
            ''' lies there. Strict leaves out a position equal to X.
            ''' </summary>
            Public Shared Sub BraceLineFindNextBracedPositionOnLine(ByRef iSection As Integer, ByRef BracingLineTag As String, ByVal LineEndX As Double, ByVal X As Double, ByRef Walers As List(Of WalerAnalysis.Waler), ByRef Anchors As List(Of AnchorModule2.Anchor), ByRef Struts As List(Of StrutHelpers.Strut), ByRef NextPosition As Double, ByVal Strict As Boolean)
                NextPosition = X
                Dim found As Boolean = False
                For Each p As Double In BracedPositionsOnLine(BracingLineTag, Walers, Anchors)
                    If p > LineEndX Then Continue For
                    If p < X OrElse (Strict AndAlso p = X) Then Continue For
                    If Not found OrElse p < NextPosition Then NextPosition = p : found = True
                Next
                If Not found Then NextPosition = X
            End Sub

            ''' <summary>
            ''' The anchors connected to the line take the line's elevation at their station (as a
            ''' waler does in SetElevationFromBracingLine); one outside the line keeps its own.
            ''' </summary>
            Public Shared Sub BraceLineAdjustSupportElevationOnLine(ByRef BracingLine As BracingModel.BracingLine, ByRef Anchors As List(Of AnchorModule2.Anchor), ByRef Struts As List(Of StrutHelpers.Strut))
                If BracingLine Is Nothing OrElse BracingLine.Nodes.Count = 0 OrElse Anchors Is Nothing Then Exit Sub
                For Each a As AnchorModule2.Anchor In Anchors
                    If Not (a.ConnectToBracingLineStart AndAlso a.ConnectBracingLineTagStart = BracingLine.Tag) Then Continue For
                    Dim isWithin As Boolean
                    Dim z As Double = BracingLine.GetElevationAtL(a.X_START.X, False, isWithin)
                    If isWithin Then a.X_START.Z = z
                Next
            End Sub
        End Class
    End Class
End Module
