' The text names that files read from GeometryHelpers (report table titles, row labels and their
' unit brackets) and that no file held. They are the program's hidden strings under other names;
' their text is absent on purpose and nothing is decoded: under the hidden-strings stand-in
' (stubs/HiddenStrings) each reads as its own name (GeometryHelpers.avtv reads "avtv",
' GeometryHelpers.DumText.y reads "y"). PrefixText and SuffixText are the values that ShearDesign
' sets on SlabReinforcement under the same names. gal and it stand in the nested class Texts
' (GeometryHelpers.Texts.gal), because a module member would capture the loops of the same name in
' other files; p is not held.
Partial Module GeometryHelpers

    Public ReadOnly Property PlateNumberCol As String = "PlateNumberCol"
    Public ReadOnly Property ahub As String = "ahub"
    Public ReadOnly Property ahud As String = "ahud"
    Public ReadOnly Property ahvs As String = "ahvs"
    Public ReadOnly Property avtv As String = "avtv"
    Public ReadOnly Property awux As String = "awux"
    Public ReadOnly Property awyu As String = "awyu"
    Public ReadOnly Property bhk As String = "bhk"
    Public ReadOnly Property blah As String = "blah"
    Public ReadOnly Property enrks As String = "enrks"
    Public ReadOnly Property hqu As String = "hqu"
    Public ReadOnly Property iuhx As String = "iuhx"
    Public ReadOnly Property joh As String = "joh"
    Public ReadOnly Property kiaf As String = "kiaf"
    Public ReadOnly Property kiuye As String = "kiuye"
    Public ReadOnly Property kobj As String = "kobj"
    Public ReadOnly Property kpoi As String = "kpoi"
    Public ReadOnly Property kuaa As String = "kuaa"
    Public ReadOnly Property kuaaT As String = "kuaaT"
    Public ReadOnly Property kubh As String = "kubh"
    Public ReadOnly Property kubhi As String = "kubhi"
    Public ReadOnly Property lbeo As String = "lbeo"
    Public ReadOnly Property mvu As String = "mvu"
    Public ReadOnly Property ongeo As String = "ongeo"
    Public ReadOnly Property opkni As String = "opkni"
    Public ReadOnly Property oubsq As String = "oubsq"
    Public ReadOnly Property oubsqo As String = "oubsqo"
    Public ReadOnly Property ougce As String = "ougce"
    Public ReadOnly Property ougjx As String = "ougjx"
    Public ReadOnly Property ougkx As String = "ougkx"
    Public ReadOnly Property ougky As String = "ougky"
    Public ReadOnly Property ougla As String = "ougla"
    Public ReadOnly Property ougld As String = "ougld"
    Public ReadOnly Property ougle As String = "ougle"
    Public ReadOnly Property oulb As String = "oulb"
    Public ReadOnly Property paho As String = "paho"
    Public ReadOnly Property pge As String = "pge"
    Public ReadOnly Property pgg As String = "pgg"
    Public ReadOnly Property pqa As String = "pqa"
    Public ReadOnly Property sbem As String = "sbem"
    Public ReadOnly Property sbii As String = "sbii"
    Public ReadOnly Property tac As String = "tac"
    Public ReadOnly Property unit_tujs As String = "unit_tujs"
    Public ReadOnly Property wsdf As String = "wsdf"
    Public ReadOnly Property xrq As String = "xrq"
    Public ReadOnly Property xry As String = "xry"
    Public ReadOnly Property yfu As String = "yfu"

    Public ReadOnly Property PrefixText As String
        Get
            Return SlabReinforcement.PrefixText
        End Get
    End Property

    Public ReadOnly Property SuffixText As String
        Get
            Return SlabReinforcement.SuffixText
        End Get
    End Property

    Public NotInheritable Class Texts
        Public Shared ReadOnly Property gal As String = "gal"
        Public Shared ReadOnly Property it As String = "it"
    End Class

    Public Class DumText
        Public Shared ReadOnly Property y As String = "y"
    End Class

    Public Class ValueTxt
        Public Shared ReadOnly Property x As String = "x"
        Public Shared ReadOnly Property p As String = "p"
    End Class

End Module
