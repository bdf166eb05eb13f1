' Floor and Column save their fields as XML through an XmlWriter, and Floor can also load its
' fields back from the child nodes of such an element. Each WriteToXML opens one element named by
' the caller, tags it with an ID attribute, writes one child element per field and then closes it.
' Single values go straight to WriteElementString and rely on VB's implicit conversion to String.
' Arrays are handed to XmlStore helpers, and Column's material and section are handed to
' MaterialRoutines and Building. Floor's ReadXML finds values by the same short tag names that
' WriteToXML emits, so the two methods must change together.
Partial Module BuildingModel

    Partial Public Class Floor

        ''' <summary>
        ''' The child tags written here are exactly the keys matched in ReadXML. Renaming a tag on
        ''' one side only makes that field silently stay unchanged when the floor is loaded.
        ''' </summary>
        Public Sub WriteToXML(ByRef wn As Xml.XmlWriter, ByRef GENNAME As String, ByRef ID As String)
            wn.WriteStartElement(GENNAME)
            wn.WriteAttributeString("ID", ID)
            wn.WriteElementString("name", name)
            wn.WriteElementString("Level_N", Level_N)
            wn.WriteElementString("n", PointCount)
            wn.WriteElementString("Z", Elevation)
            wn.WriteElementString("T", Height)
            ' The Boolean2 and Integer2 helpers serve the two-dimensional arrays, and the other
            ' helpers serve one-dimensional arrays. Each field must go through the helper of its
            ' own rank, and ReadXML must use the matching reader.
            XmlStore.WriteBoolean2ArrayToXML(wn, "HasBeam", HasBeam)
            XmlStore.WriteBoolean2ArrayToXML(wn, "HasWall", HasWall)
            XmlStore.WriteIntegerArrayToXML(wn, "BeamIndex", BeamIndex)
            XmlStore.WriteIntegerArrayToXML(wn, "WallIndex", WallIndex)
            XmlStore.WriteBoolean2ArrayToXML(wn, "IsSupportedOnWall", IsSupportedOnWall)
            XmlStore.WriteInteger2ArrayToXML(wn, "Sup_WallIndex", Sup_WallIndex)
            XmlStore.WriteBoolean2ArrayToXML(wn, "IsSupportedOnCol", IsSupportedOnCol)
            XmlStore.WriteIntegerArrayToXML(wn, "Sup_ColIndexI", Sup_ColIndexI)
            XmlStore.WriteIntegerArrayToXML(wn, "Sup_ColIndexJ", Sup_ColIndexJ)
            XmlStore.WriteIntegerArrayToXML(wn, "Sup_ColIndexK", Sup_ColIndexK)
            XmlStore.WriteBooleanArrayToXM(wn, "IsSupportedOnFooting", IsSupportedOnFooting)
            XmlStore.WriteDoubleArrayToXM(wn, "LL", LiveLoads)
            XmlStore.WriteDoubleArrayToXM(wn, "DL", DeadLoads)
            XmlStore.WriteDoubleArrayToXM(wn, "W", Weight)
            XmlStore.WriteDoubleArrayToXM(wn, "WLL", WeightLiveLoads)
            XmlStore.WriteDoubleArrayToXM(wn, "WDL", WeightDeadLoads)
            wn.WriteElementString("Type", Type)
            XmlStore.WriteBooleanArrayToXM(wn, "IsActive", IsActive)
            XmlStore.WriteDoubleArrayToXM(wn, "X", XCoords)
            XmlStore.WriteDoubleArrayToXM(wn, "Y", YCoords)
            wn.WriteEndElement()
        End Sub

        ''' <summary>
        ''' The argument is the list of child nodes of a floor element, not the element itself.
        ''' Matching is by LocalName, so child order does not matter, unknown tags are skipped, and
        ''' a missing tag leaves that field as it was. Scalar fields take InnerText through implicit
        ''' conversion, so non-numeric text in a numeric field such as "Z" raises
        ''' InvalidCastException.
        ''' </summary>
        Public Sub ReadXML(ByRef a As System.Xml.XmlNodeList)
            For Each nd As System.Xml.XmlNode In a
                Select Case nd.LocalName
                    Case "name" : name = nd.InnerText
                    Case "Level_N" : Level_N = nd.InnerText
                    Case "n" : PointCount = nd.InnerText
                    Case "Z" : Elevation = nd.InnerText
                    Case "T" : Height = nd.InnerText
                    ' The two-dimensional readers receive nd.ChildNodes while the one-dimensional
                    ' readers receive nd itself. A new field has to follow the same convention as
                    ' its rank.
                    Case "HasBeam" : XmlStore.ReadBoolean2ArrayXML(nd.ChildNodes, HasBeam)
                    Case "HasWall" : XmlStore.ReadBoolean2ArrayXML(nd.ChildNodes, HasWall)
                    Case "BeamIndex" : XmlStore.ReadIntegerArrayFromXML(nd, BeamIndex)
                    Case "WallIndex" : XmlStore.ReadIntegerArrayFromXML(nd, WallIndex)
                    Case "IsSupportedOnWall" : XmlStore.ReadBoolean2ArrayXML(nd.ChildNodes, IsSupportedOnWall)
                    Case "Sup_WallIndex" : XmlStore.ReadInteger2ArrayXML(nd.ChildNodes, Sup_WallIndex)
                    Case "IsSupportedOnCol" : XmlStore.ReadBoolean2ArrayXML(nd.ChildNodes, IsSupportedOnCol)
                    Case "Sup_ColIndexI" : XmlStore.ReadIntegerArrayFromXML(nd, Sup_ColIndexI)
                    Case "Sup_ColIndexJ" : XmlStore.ReadIntegerArrayFromXML(nd, Sup_ColIndexJ)
                    Case "Sup_ColIndexK" : XmlStore.ReadIntegerArrayFromXML(nd, Sup_ColIndexK)
                    Case "IsSupportedOnFooting" : XmlStore.ReadBooleanArrayFromXML(nd, IsSupportedOnFooting)
                    Case "LL" : XmlStore.ReadDoubleArrayFromXML(nd, LiveLoads)
                    Case "DL" : XmlStore.ReadDoubleArrayFromXML(nd, DeadLoads)
                    Case "W" : XmlStore.ReadDoubleArrayFromXML(nd, Weight)
                    Case "WLL" : XmlStore.ReadDoubleArrayFromXML(nd, WeightLiveLoads)
                    Case "WDL" : XmlStore.ReadDoubleArrayFromXML(nd, WeightDeadLoads)
                    Case "Type" : Type = nd.InnerText
                    Case "IsActive" : XmlStore.ReadBooleanArrayFromXML(nd, IsActive)
                    Case "X" : XmlStore.ReadDoubleArrayFromXML(nd, XCoords)
                    Case "Y" : XmlStore.ReadDoubleArrayFromXML(nd, YCoords)
                End Select
            Next
        End Sub


    End Class
    Partial Public Class Column
        Public Name As String
        ''' <summary>
        ''' These hold the coordinates of the column's two ends and are written as Xt, Yt, Zt and
        ''' Xb, Yb, Zb.
        ''' </summary>
        Public TopX, TopY, TopZ, BottomX, BottomY, BottomZ As Double
        Public Material As MaterialRoutines.Material
        Public TopPoints() As Double
        Public BottomPoints() As Double
        Public SEC As Section
        Public Weight As Double
        Public IsActive() As Boolean
        Public MyColor As Drawing.Color
        Public IsSupportedOnCol(), IsSupportingCol() As Boolean
        Public Bot_ColIndexI As Integer
        Public Top_ColIndexI As Integer
        Public Bot_ColIndexK As Integer
        Public Bot_ColIndexJ As Integer
        Public Top_ColIndexJ As Integer
        Public Top_ColIndexK As Integer
        Public IsSupportedOnFooting() As Boolean
        Sub New()

        End Sub
        Sub New(ByRef X As Integer)
        End Sub
        ''' <summary>
        ''' Unlike Floor, this writer passes an extra empty string to every array helper. Its tags
        ''' also differ in case from Floor's, for example "Name" here against "name" there, so any
        ''' reader must match these exact names. Material and section are written by their own
        ''' helpers under child names "MAT" and "SEC".
        ''' </summary>
        Public Sub WriteToXML(ByRef wn As Xml.XmlWriter, ByRef GENNAME As String, ByRef ID As String)
            wn.WriteStartElement(GENNAME)
            wn.WriteAttributeString("ID", ID)
            wn.WriteElementString("Name", Name)
            wn.WriteElementString("Xt", TopX)
            wn.WriteElementString("Yt", TopY)
            wn.WriteElementString("Zt", TopZ)
            wn.WriteElementString("Xb", BottomX)
            wn.WriteElementString("Yb", BottomY)
            wn.WriteElementString("Zb", BottomZ)
            MaterialRoutines.WriteStructuralMaterialToXML(Material, wn, "MAT", "MAT")
            XmlStore.WriteDoubleArrayToXM(wn, "Pt", TopPoints, "")
            XmlStore.WriteDoubleArrayToXM(wn, "Pb", BottomPoints, "")
            Building.WriteSectionToXML(wn, "SEC", SEC, "SEC")
            wn.WriteElementString("W", Weight)
            XmlStore.WriteBooleanArrayToXM(wn, "IsActive", IsActive, "")
            ' The colour is stored as the single Integer from ToArgb, which packs alpha, red,
            ' green and blue. For example, opaque red is &HFFFF0000 and is written as -65536, so
            ' restoring it takes Color.FromArgb on the parsed integer.
            wn.WriteElementString("MyColor", MyColor.ToArgb)
            XmlStore.WriteBooleanArrayToXM(wn, "IsSupportedOnCol", IsSupportedOnCol, "")
            XmlStore.WriteBooleanArrayToXM(wn, "IsSupportingCol", IsSupportingCol, "")
            ' The index fields are written in the order Bot I, Top I, Bot K, Bot J, Top J, Top K.
            ' A reader that matches by tag name, as Floor's does, does not depend on this order.
            wn.WriteElementString("Bot_ColIndexI", Bot_ColIndexI)
            wn.WriteElementString("Top_ColIndexI", Top_ColIndexI)
            wn.WriteElementString("Bot_ColIndexK", Bot_ColIndexK)
            wn.WriteElementString("Bot_ColIndexJ", Bot_ColIndexJ)
            wn.WriteElementString("Top_ColIndexJ", Top_ColIndexJ)
            wn.WriteElementString("Top_ColIndexK", Top_ColIndexK)
            XmlStore.WriteBooleanArrayToXM(wn, "IsSupportedOnFooting", IsSupportedOnFooting, "")
            wn.WriteEndElement()
        End Sub

    End Class


End Module
