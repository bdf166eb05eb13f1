Imports System.Xml

Partial Friend Module WalerAnalysis

    Partial Public Class Waler


        ''' <summary>
        ''' Writes this waler as a single element named GENNAME with an ID attribute. Every write up
        ''' to the WriteEndElement call becomes a child of it, in this fixed order, so any
        ''' reordering or renaming changes the stored layout.
        ''' </summary>
        Public Sub WriteToXML(ByRef wn As XmlWriter, ByRef GENNAME As String, ByRef ID As String)
            wn.WriteStartElement(GENNAME)
            wn.WriteAttributeString("ID", ID)
            wn.WriteElementString("Name", Name) 'text
            ' Numeric and Boolean members are turned into element text by Visual Basic's implicit
            ' string conversion, so Booleans appear as True or False.
            wn.WriteElementString("Waler_Profile_Index", WP_Index)
            wn.WriteElementString("Waler_Strut_Position_Index", SP_Index)
            wn.WriteElementString("Waler_Section_Index", WS_Index)
            wn.WriteElementString("Waler_Length_Index", WL_Index)
            wn.WriteElementString("WalerSectionType", WalerSectionType) 'integer
            wn.WriteElementString("IsCapBeam", IsCapBeam)
            ' o is a running index handed to each connection's writer. It starts at -1 and
            ' advances by BinaryResources.GetInt(0) before each item is written.
            Dim o As Integer = -1
            ' An empty Connections list writes no "b.c" elements at all, and o is left at -1.
            For Each j As HydWaleInsertArgs In Connections
                o = o + BinaryResources.GetInt(0)
                WriteHYDwaleLocationDataToXML(wn, "b.c", o, j)
            Next
            ' o is reset before the segment list, so segment indices count from the same base as
            ' the connection indices rather than continuing on from them.
            o = -1
            For Each j As HydSegment In Me.Segments
                o = o + BinaryResources.GetInt(0)
                WriteHYDsegToXML(wn, "b.d", o, j)
            Next
            ' The component list goes through HydComponent's own list writer, which is given "b.e"
            ' for both of its name arguments.
            HydComponent.WriteXMLlist(wn, "b.e", "b.e", HYDcomponents)
            wn.WriteElementString("UseWallSegment", UseWallSegment) 'bool
            wn.WriteElementString("Bottom_Elevation", Elevation) 'double
            wn.WriteElementString("AutoZBottom", AutoZ) 'bool
            ' The start and end points write their own nested elements through their WriteToXML
            ' methods, with the same text used as element name and ID.
            StartPT.WriteToXML(wn, "StartPT", "StartPT")
            EndPT.WriteToXML(wn, "EndPT", "EndPT")
            ' The three start restraint fields are followed by the three end restraint fields.
            ' Each end keeps a fixed element name, and these names must stay paired with these
            ' members for the layout to hold.
            wn.WriteElementString("Restraint_Moment_Type_1", StartRestraintMode)
            wn.WriteElementString("Restraint_Shear_Type_1", StartRestraintValue)
            wn.WriteElementString("Restraint_Spring_Type_1", StartRestraintPosition)
            wn.WriteElementString("Restraint_Moment_Type_2", EndRestraintMode)
            wn.WriteElementString("Restraint_Shear_Type_2", EndRestraintValue)
            wn.WriteElementString("Restraint_Spring_Type_2", RP2)
            wn.WriteElementString("UserActive", UserActive)
            ' The IsActive array is written by the XmlStore helper as a nested element rather than
            ' as a single text value.
            XmlStore.WriteBooleanArrayToXM(wn, "IsActive", IsActive, "IsActive")
            wn.WriteElementString("nNodes", nNodes)
            wn.WriteElementString("StartWalerIndex", StartWalerIndex)
            wn.WriteElementString("EndWalerIndex", EndWalerIndex)
            wn.WriteElementString("StartWalerTag", StartWalerTag)
            wn.WriteElementString("EndWalerTag", EndWalerTag)
            wn.WriteElementString("UseLoadingPatters", UseLoadingPatters)
            ' Loading patterns are written under a "LoadingPatterns" element whatever the value of
            ' UseLoadingPatters, which is stored separately just before them.
            WriteWaleLoadingPatternsToXML(wn, "LoadingPatterns", "b.e", LoadingPatterns)
            wn.WriteElementString("VerticalSpacingOption", VerticalSpacingOption)
            wn.WriteElementString("VerticalSpacingUser", VerticalSpacingUser)
            wn.WriteElementString("LpinOffsetStart", LpinOffsetStart)
            wn.WriteElementString("LpinOffsetEnd", LpinOffsetEnd)
            ' LocationList is written as a list of doubles under "MC_L", with "b.e" passed for its
            ' items.
            XmlStore.WriteDoubleListToXML(wn, "MC_L", LocationList, "b.e")
            wn.WriteElementString("EndJointUseMainType", EndJointUseMainType)
            wn.WriteElementString("FrictionReductionMode", FrictionReductionMode)
            wn.WriteElementString("deltaInterface", deltaInterface)
            wn.WriteElementString("LoadAnalysisMode", LoadAnalysisMode)
            wn.WriteElementString("ConnectToBracingLine", ConnectToBracingLine)
            wn.WriteElementString("ConnectedBracingLineTag", ConnectedBracingLineTag)
            ' Both plan nodes are written by XmlStore.WriteNode3ToXML as nested elements.
            XmlStore.WriteNode3ToXML(wn, X_START, "X_START", "X_START")
            XmlStore.WriteNode3ToXML(wn, X_END, "X_END", "X_START")
            wn.WriteElementString("TAG", Tag)
            wn.WriteElementString("UseCustomAngle", UseCustomAngle)
            wn.WriteElementString("CustomAngle", CustomAngle)
            wn.WriteElementString("ConnectionTypeToStartWaler", ConnectionTypeToStartWaler)
            wn.WriteElementString("ConnectionTypeToEndWaler", ConnectionTypeToEndWaler)
            wn.WriteElementString("StartFixPointType", StartFixPointType)
            wn.WriteElementString("EndFixPointType", EndFixPointType)
            wn.WriteElementString("EndConnectionIsLoadedFromPreviousWaler", EndConnectionIsLoadedFromPreviousWaler)
            wn.WriteElementString("StartConnectionIsLoadedFromPreviousWaler", StartConnectionIsLoadedFromPreviousWaler)
            wn.WriteElementString("ExtendEndToWalerTag", ExtendEndToWalerTag)
            wn.WriteElementString("ExtendStartToWalerTag", ExtendStartToWalerTag)
            wn.WriteElementString("ExtendWalerEndType", ExtendWalerEndType)
            wn.WriteElementString("ExtendWalerStartType", ExtendWalerStartType)
            wn.WriteElementString("StrutPositionAnalysis", StrutPositionAnalysis)
            wn.WriteElementString("ConnectionStartIsFixed", ConnectionStartIsFixed)
            wn.WriteElementString("ConnectionEndIsFixed", ConnectionEndIsFixed)
            wn.WriteElementString("OffsetFromWallType", OffsetFromWallType)
            wn.WriteElementString("OffsetFromWall", OffsetFromWall)
            ' Closes the GENNAME element opened at the start of the method. The nested writers
            ' called above must each close their own elements before this point, or this call
            ' would close the wrong one.
            wn.WriteEndElement()
        End Sub

    End Class

End Module
