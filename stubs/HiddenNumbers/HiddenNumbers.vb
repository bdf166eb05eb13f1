' Stand-in for the program's hidden numbers: BinaryResources.GetInt/GetInt2/GetLong/GetDouble/
' GetDouble2/GetFloat/GetSingle(id), and the other names NumberConstants and
' HelixPile.NumericConstants (whose phn, php and phq are the same reads), which reach this class.
' The program reads its numbers by id from data that is not in this project. That data is absent
' on purpose and is not recovered here: every read returns the same value whatever the id, so
' none of the hidden data is carried.
' Integer, Long and Double reads return 1, not 0: the start fails on 0. The main window's start
' sizes arrays as ReDim a(GetInt(n) - 1) and then reads a(0), steps loops by Step GetInt(n)
' (a step of 0 never ends), sets its buttons' Visible and Enabled to GetInt(n) <> 0 (0 hides
' them all) and divides by factors read here (0 gives infinities). 1 is the neutral value for
' all of these: one-element arrays, loops that advance, shown buttons, factors that change nothing.
' Single reads (GetFloat, GetSingle, php) return 8, not 0: the start fails on 0, because the
' module fields UnitConversions.ValueFont and MathReport.NormalFont are built as New Font(name,
' GetFloat(n)), and a font of size 0 throws, so those modules cannot load. 8 is chosen over 1
' because the same reads give the font sizes of text and the AutoScaleDimensions of forms that
' scale by font: with 1, text is too small to read and such forms grow to 7 by 14 times their
' size; with 8 both stay usable. Pens whose width is read here are drawn 8 wide.
' Seen once the program built whole: no single value serves the start. FemPileAnalysis.CalculationInputs
' (built with CountryLookup's default project) sizes an array New Double(GetInt(17) - 1) and sets its
' items GetInt(0), GetInt(2), GetInt(3), GetInt(15) and GetInt(16): with one value v for every id the
' array ends at v - 1 and the first item past it throws. Returning the id instead fails sooner
' (GeometryHelpers builds characters Chr(GetInt(n)) out of range), and id-based values would turn the
' docking and window-state casts invalid. The reads stay 1 until a rule is chosen.
Public Class BinaryResources

    Public Shared Function GetInt(id As Integer) As Integer
        Return 1
    End Function

    Public Shared Function GetInt2(id As Integer) As Integer
        Return 1
    End Function

    Public Shared Function GetLong(id As Integer) As Long
        Return 1
    End Function

    Public Shared Function GetDouble(id As Integer) As Double
        Return 1
    End Function

    Public Shared Function GetDouble2(id As Integer) As Double
        Return 1
    End Function

    Public Shared Function GetFloat(id As Integer) As Single
        Return 8
    End Function

    Public Shared Function GetSingle(id As Integer) As Single
        Return 8
    End Function

    Public Shared Function phn(id As Integer) As Integer
        Return 1
    End Function

    Public Shared Function php(id As Integer) As Single
        Return 8
    End Function

    Public Shared Function phq(id As Integer) As Double
        Return 1
    End Function

End Class

Public Class NumberConstants
    Inherits BinaryResources
End Class

Namespace HelixPile
    Public Class NumericConstants
        Inherits Global.BinaryResources
    End Class
End Namespace

' The hidden numbers that SegmentalJointTools.8 reads under names instead of by id (a start value
' and a factor of its ring checks), and DPVH3/DPVH7, the values WarningChecks.4 reports with two of
' its warnings. They are stored in Doubles as a start value and factors of
' safety, not font sizes: they read 1, the neutral value, as the whole-number and double reads do.
Public Module HiddenNumberNames
    Public ReadOnly Property singleIni As Single = 1
    Public ReadOnly Property single3 As Single = 1
    Public ReadOnly Property DPVH3 As Double = 1
    Public ReadOnly Property DPVH7 As Double = 1
End Module

' Hidden numbers read by id under other names: PW and mm2gf (GeotacImporter's triaxial graph
' settings, Class_TriaxialTest.vb, whose twin in GeotacImporter.6 reads BinaryResources.GetFloat(0)
' and GetDouble(17) in the same places) and ToMétric (the CPT bottom buffer in FRM_Main.5). They
' reach the same stand-in: the double read, whatever the id.
Public Module HiddenNumberLookups
    Public Function PW(id As Integer) As Double
        Return BinaryResources.GetDouble(id)
    End Function
    Public Function mm2gf(id As Integer) As Double
        Return BinaryResources.GetDouble(id)
    End Function
    Public Function ToMétric(id As Integer) As Double
        Return BinaryResources.GetDouble(id)
    End Function
End Module
