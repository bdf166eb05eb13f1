' Keeps one module-wide list of section records, each with concrete and steel beam section fields,
' an IsConcrete flag and a GenRotation value.
Imports HelixPile.MOD_ConcreteSections
Imports HelixPile.MOD_ConcreteDetailSection
Imports HelixPile.MOD_SteelBeams

Module MOD_NonHelicalSectionsold

	''' <summary>
	''' Module members are global, so every caller shares this one list, which starts empty.
	''' </summary>
	Public NonHelicalSecs As New List(Of NonHelicalSec)

	Public Class NonHelicalSec
		Public IsConcrete As Boolean
		Public CSEC As ConcreteSection
		Public MyDET As SectionAnalysis.SectionState
		Public MyBM As SteelBeamXml.SteelBeamSection
		Public GenRotation As Double
	End Class

End Module
