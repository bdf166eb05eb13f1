''' <summary>
''' Holds one text piece and a placement code that picks its font from MathReport: 1 and 3 select
''' SmallFont, 15 selects LargeFont, and other codes leave the NormalFont set at construction.
''' measure returns the text's size in that font, measured on MathReport.BlankImage.
''' </summary>
Public Class MathElement
    Public meat As String
    Public _placement As Integer
    Public origin As Point
    Public _font As Font
    Public _width As Integer
    Public _height As Integer
    Sub New()
        _font = MathReport.NormalFont
        meat = ""
        _placement = 0
    End Sub
    Public Sub setPlc(_plc As Integer)
        _placement = _plc
        If (_placement = 1) Or (_placement = 3) Then
            _font = MathReport.SmallFont
        ElseIf _placement = 15 Then
            _font = MathReport.LargeFont
        End If
    End Sub
    Sub New(_meat As String, _plc As Integer)
        _font = MathReport.NormalFont
        meat = _meat
        _placement = _plc
        setPlc(_placement)
    End Sub
    Public Function measure() As Size
        Return Graphics.FromImage(MathReport.BlankImage).MeasureString(meat, _font).ToSize

    End Function
End Class
