Imports System.Windows.Forms.DataVisualization.Charting
Imports DeepEx
Imports UIWorkOne
Imports DeepEx.Combinatorial

Partial Module CodeTables


    Partial Public Class PileModel
        Public Name As String
        Public Type As Integer
        Public Index As Integer

        Public CoordZ, CoordX, CoordY As Double
        Public GeneralType As Integer
        Public Const DefaultSectionCode As Integer = 1
        Public Sections As List(Of HelixPile.Lsection)
        Public IncludeShaftFriction As Boolean
        Public ShaftIsGrouted As Boolean
        Public ShaftGroutDiameter As Double
        Public UseProtection As Boolean
        Public ProtectionType As Integer
        Public Tgalvanize As Double
        Public AllowTension As Boolean
        Public IsPile As Boolean
        Public IsPermanent As Boolean
        Public IsActive() As Boolean
        Public IsPrestressed() As Boolean
        Public Prestress() As Double
        Public Angle As Double
        Public AnglePlan As Double
        Public FlexuralRigidity As Double
        Public AxialRigidity As Double
        Public Spacing As Double
        Public Lfree As Double
        Public Lfix As Double
        Public Rfix As Double
        Public Lexternal As Double
        Public LrcONLY As Double
        Public UltimateHorizontalLoad As Double
        Public UltimateVerticalLoad As Double
        Public UseCustomUnbraced As Boolean
        Public kUnbraced As Double
        Public UnbracedMainShaftDoNotUse As Boolean
        Public ShaftGroutLimitLength As Boolean
        Public ShaftGrout_Offset As Double
        Public PileInstallMethod As Integer
        Public PrecastTypeDriven As Integer
        Public PileDriveConditions As Integer
        Public PileTipPlugCondition As Integer
        Public UseBelledCaisson As Boolean
        Public BelledDiam As Double
        Public BelledTbase As Double
        Public BelledHeight As Double
        Public IsNotRedundant As Boolean
        Public MyFins As List(Of PileFinModule.PileFinArrangement)
        Public BottomCleanOutMethod As Integer
        Public ConcretePlacementMethod As Integer
        Public ConstructionCodeMethod As Integer
        Public DeepFoundationTypeCode As Integer
        Public DisplacementLocation As Integer
        Public DriveSequenceCode As Integer
        Public DriveSequence2Code As Integer
        Public PileTipTreatment As Integer
        Public DrillingFluid As Integer
        Public Const DefaultLoadCode As Integer = 1
        Public Const HPilePointLabel As String = "H-Pile Point"

        ''' <summary>
        ''' Writes one HELICALPILE element in a fixed order: scalar fields, the SECTIONS and FINS
        ''' groups, then the remaining fields. Arguments that are not strings, such as Boolean,
        ''' Integer and Double, are turned into text by Visual Basic's implicit conversion. Booleans
        ''' become "True" or "False", and Doubles use the current culture's number format. Nothing
        ''' here catches a failure outside the per-section Try, so a Nothing Sections list or short
        ''' fin arrays stop the write partway through the element.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)


            ' This element stays open until the final WriteEndElement. Every start written in
            ' between is closed before that point, which lets the caller keep writing sibling
            ' elements after this call returns.
            w.WriteStartElement("HELICALPILE")
            w.WriteAttributeString("ID", ID)

            w.WriteElementString("NAME", Name)
            w.WriteElementString("SHAFT_SKIN_FRICTION_ACTIVATED", IncludeShaftFriction)
            w.WriteElementString("IS_SHAFT_GROUTED", ShaftIsGrouted)
            w.WriteElementString("SHAFT_GROUT_DIAMETER", ShaftGroutDiameter)
            w.WriteElementString("GENERAL_TYPE", GeneralType)
            w.WriteElementString("TYPE", Type)
            w.WriteElementString("INDEX", Index)
            w.WriteElementString("Z", CoordZ)
            w.WriteElementString("X", CoordX)
            w.WriteElementString("Y", CoordY)

            w.WriteElementString("ALLOW_NEGATIVE_REACTION", AllowTension)
            w.WriteElementString("IS_PILE", IsPile)
            w.WriteElementString("IS_PERMANENT", IsPermanent)
            w.WriteElementString("Pile_Install_Method", PileInstallMethod)
            w.WriteElementString("Precast_Type_Driven", PrecastTypeDriven)
            w.WriteElementString("Pile_Drive_Conditions", PileDriveConditions)
            w.WriteElementString("Pile_Tip_Plug_Condition", PileTipPlugCondition)

            w.WriteElementString("GENERAL_TYPE", GeneralType)

            w.WriteElementString("IsHelicalPile", IsHelical)
            w.WriteElementString("Pile_Type_DD", PileTypeDD)

            ' The count excludes entry 0 because the loop below starts at 1. For example, 4
            ' sections give nS = 3, and SECTION elements 1 to 3 are written. An empty list gives
            ' nS = -1, which writes no SECTION and an ID of "-1".
            Dim nS As Integer = Sections.Count - 1


            w.WriteStartElement("SECTIONS")
            w.WriteAttributeString("ID", nS)

            Dim i As Integer
            For i = 1 To nS
                w.WriteStartElement("SECTION")
                w.WriteAttributeString("ID", i)

                ' If reading any property of a section throws, the rest of that section's fields
                ' are skipped. The exception is swallowed.
                Try


                    w.WriteElementString("Non_Helical_Index", Sections(i).NonHelicalIndex)
                    w.WriteElementString("IS_TAMPERED", Sections(i).IsTampered)
                    w.WriteElementString("Previous_Section", Sections(i).PreviousSection)
                    w.WriteElementString("dL", Sections(i).Increment)
                    w.WriteElementString("Lf", Sections(i).UpperBound)
                    w.WriteElementString("Li", Sections(i).LowerBound)
                Catch ex As Exception

                End Try
                ' This sits outside the Try, so each SECTION is closed even when its fields failed
                ' part way and the XML stays properly nested.
                w.WriteEndElement()
            Next
            w.WriteEndElement()

            ' The fin count comes from IsActive alone. IsPrestressed and Prestress must have at
            ' least the same upper bound, or the indexing below throws, and no Try guards it. Slot
            ' 0 is not written. An IsActive upper bound of 3 writes FIN 1, 2 and 3.
            Dim nFins As Integer = IsActive.GetUpperBound(0)
            w.WriteElementString("nFins", nFins)


            ' The same count appears twice: as the nFins element just written and as this group's
            ' ID attribute.
            w.WriteStartElement("FINS")
            w.WriteAttributeString("ID", nFins)

            Dim k As Integer

            ' Each FIN carries the three values that share index k across the parallel arrays.
            For k = 1 To nFins
                w.WriteStartElement("FIN")
                w.WriteAttributeString("ID", k)
                w.WriteElementString("IsActive", IsActive(k))
                w.WriteElementString("IsPrestressed", IsPrestressed(k))
                w.WriteElementString("Prestress", Prestress(k))
                w.WriteEndElement()
            Next

            w.WriteEndElement()


            w.WriteElementString("UseProtection", UseProtection)
            w.WriteElementString("Tgalvanize", Tgalvanize)
            w.WriteElementString("ProtectionType", ProtectionType)


            w.WriteElementString("Angle", Angle)
            w.WriteElementString("AnglePlan", AnglePlan)
            w.WriteElementString("EI", FlexuralRigidity)
            w.WriteElementString("EA", AxialRigidity)
            w.WriteElementString("S", Spacing)
            w.WriteElementString("Lfree", Lfree)
            w.WriteElementString("Lext", Lexternal)
            w.WriteElementString("LrcONLY", LrcONLY)
            w.WriteElementString("Lfix", Lfix)
            w.WriteElementString("Rfix", Rfix)


            w.WriteElementString("LuH", UltimateHorizontalLoad)
            w.WriteElementString("LuV", UltimateVerticalLoad)

            w.WriteElementString("UseCustomUnbraced", UseCustomUnbraced)
            w.WriteElementString("UnbracedMainShaftDoNotUse", UnbracedMainShaftDoNotUse)

            w.WriteElementString("kUnbraced", kUnbraced)

            w.WriteElementString("ShaftGroutLimitLength", ShaftGroutLimitLength)
            w.WriteElementString("ShaftGrout_Offset", ShaftGrout_Offset)


            w.WriteElementString("UseBelledCaisson", UseBelledCaisson)
            w.WriteElementString("BelledDiam", BelledDiam)
            w.WriteElementString("BelledTbase", BelledTbase)
            w.WriteElementString("BelledHeight", BelledHeight)
            w.WriteElementString("IsNotRedundant", IsNotRedundant)
            ' The nested fin arrangements are serialized by PileFinArrangement.WriteListXML under
            ' the element name "NestedFins". The last argument is a string built at run time by
            ' TextDecoder.Decode.
            PileFinModule.PileFinArrangement.WriteListXML(w, MyFins, "NestedFins", TextDecoder.Decode("", 57601))

            ' These integer codes are written with explicit ToString. That gives the same digits
            ' as the implicit conversion used for the other integers.
            w.WriteElementString("BottomCleanOutMethod", BottomCleanOutMethod.ToString)
            w.WriteElementString("ConcretePlacementMethod", ConcretePlacementMethod.ToString)

            w.WriteElementString("ConstructionCodeMethod", ConstructionCodeMethod.ToString)

            w.WriteElementString("DeepFoundationTypeCode", DeepFoundationTypeCode.ToString)
            w.WriteElementString("DisplacementLocation", DisplacementLocation.ToString)
            w.WriteElementString("DriveSequenceCode", DriveSequenceCode.ToString)
            w.WriteElementString("DriveSequence2Code", DriveSequence2Code.ToString)
            w.WriteElementString("PileTipTreatment", PileTipTreatment.ToString)

            w.WriteElementString("DrillingFluid", DrillingFluid)

            ' Closes HELICALPILE. The start elements for SECTIONS, each SECTION and FIN, and FINS
            ' have all been matched by this point.
            w.WriteEndElement()
        End Sub
    End Class

#Region "Serialization"

#End Region

End Module
