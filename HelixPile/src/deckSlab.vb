''' <summary>
''' Empty class with no fields or methods yet.
''' </summary>
Public Class deckSlab

End Class
