' Stand-in for the program's hidden numbers: BinaryResources.GetInt/GetInt2/GetLong/GetDouble/
' GetDouble2/GetFloat/GetSingle(id), and the other names NumberConstants and
' HelixPile.NumericConstants (whose phn, php and phq are the same reads), which reach this class.
' The program reads its numbers by id from data that is not in this project. That data is absent
' on purpose and is not recovered here: every read follows one rule of the id alone, the same for
' every caller, with no table and no value chosen per id.
' The rule: whole-number reads (GetInt, GetInt2, GetLong, phn) and single-precision reads (GetFloat,
' GetSingle, php) return id Mod 256 + 1; double reads (GetDouble, GetDouble2, phq) return 1.
' Why: the value is never 0 (the start sizes arrays as ReDim a(GetInt(n) - 1) and reads a(0), steps
' loops by Step GetInt(n), shows buttons where GetInt(n) <> 0, and builds fonts of size GetFloat(n),
' which throw at 0); it grows with the id, so a size read by a larger id than the indexes read into
' it holds them (FemPileAnalysis.CalculationInputs sizes New Double(GetInt(17) - 1) and sets items
' GetInt(0), GetInt(2), GetInt(3), GetInt(15), GetInt(16)); and it stays under 257, so
' GeometryHelpers' Chr(GetInt(n)) takes a valid code. Doubles stay 1, the neutral factor.
' Seen with this rule: the start passes CountryLookup, the unit tables, the fonts and the licence
' window, then stops in FRM_Main.CreateNewProject at SteelCodes.Set_SteelDesign_Codes, whose
' list.GetUpperBound(GetInt(1)) asks a one-dimensional array for dimension 2 (the code makes 1,434
' such calls, each of which takes only 0). Past it, the same rule would stop at the unit table's
' decimals (UnitConversions sets them to GetInt(15) = 16, and Math.Round takes at most 15 digits).
' Rules of the id alone run in its place (distance from 1; 3 x (id - 1) wrapped at 256 and at 17;
' the one rule that a search over (a x (id Xor k) + b) Mod m found for the needs below) each stopped
' on the start's path too. As seen so far, that path
' needs GetInt(1) = 0, GetInt(0), (1), (2), (3), (15), (16), (17) distinct (EarthPressure.SoilLayer2's
' code dictionary), GetInt(17) above GetInt(0), (2), (3), (15), (16) (the pile inputs), GetInt(18)
' above all of them (the unit table's size) and the rounding ids at most 15. So the rule stays as
' decided, and the start stops there.
Public Class BinaryResources

    Public Shared Function GetInt(id As Integer) As Integer
        Return id Mod 256 + 1
    End Function

    Public Shared Function GetInt2(id As Integer) As Integer
        Return GetInt(id)
    End Function

    Public Shared Function GetLong(id As Integer) As Long
        Return GetInt(id)
    End Function

    Public Shared Function GetDouble(id As Integer) As Double
        Return 1
    End Function

    Public Shared Function GetDouble2(id As Integer) As Double
        Return GetDouble(id)
    End Function

    Public Shared Function GetFloat(id As Integer) As Single
        Return GetInt(id)
    End Function

    Public Shared Function GetSingle(id As Integer) As Single
        Return GetInt(id)
    End Function

    Public Shared Function phn(id As Integer) As Integer
        Return GetInt(id)
    End Function

    Public Shared Function php(id As Integer) As Single
        Return GetInt(id)
    End Function

    Public Shared Function phq(id As Integer) As Double
        Return GetDouble(id)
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
' safety, not font sizes: they have no id, so they read 1, the neutral value, as the double reads do.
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
