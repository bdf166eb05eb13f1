' Names that FRM_SoilCodeSummary.4.vb reads from PublicVariables (a module of another version of the
' program) and that no file held. A class, not a module, so that its names are seen only through the
' PublicVariables. qualifier that the callers write.
Public Class PublicVariables
    ' The user soil file's record end: the reader joins the lines it reads with it and steps over it
    ' by one character.
    Public Const vbNewLine As String = vbLf
    ' The field separator of a user soil record: the reader steps over it by BinaryResources.GetInt(0)
    ' characters (one under the hidden-numbers stand-in).
    Public Const UserSoil_Separator As String = vbTab
    ' The user soil file under the program's folder: its value is its own name.
    Public Const xmlNameSoilsDatabaseFile As String = "\xmlNameSoilsDatabaseFile.xml"
    ' Text (the hidden-string role under other names, stubs/HiddenStrings): each reads as its own name.
    Public Const buildstr_HelixPile As String = "buildstr_HelixPile"
    Public Const str_SoilsTipCurve3PointAxial As String = "str_SoilsTipCurve3PointAxial"
End Class
