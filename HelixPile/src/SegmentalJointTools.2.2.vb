
' Keeps a tunnel lining's lists of panels, joints, ring templates, TBM profiles, load combinations
' and gaskets, plus several numeric check settings, and writes them all inside one XML element.
Partial Module SegmentalJointTools
    Partial Public Class PanelSet

        Public Sub New()
            PANELS = New List(Of Panel2)
            JOINTS = New List(Of SegmentalJoint)
            RINGTEMPLATES = New List(Of RingTemplate2)
            TBMPROFILES = New List(Of TbmProfile)
            LOADCOMBS = New List(Of LoadCombination)
            ReduceConcreteForTBMinstallCheck = BinaryResources.GetDouble(155)
            LoadFactorForSegmentalLiningHanging = BinaryResources.GetDouble(52)
            LoadFactorForGasketSealChecks = BinaryResources.GetDouble(52)
            GASKETS = New List(Of GasketModule.TunnelGasket)
            MinSegmentEccentricity = BinaryResources.GetDouble(8)
        End Sub


        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "TunnelSegmentSectionHolder")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)
            'Now everything else
            SegmentalJoint.WriteXMLlist(w, Me.JOINTS, "Joints-list", "Joint")
            Panel2.WriteXMLlist(w, Me.PANELS, "Joints-list", "Segment-Section")
            RingTemplate2.WriteXMLlist(w, Me.RINGTEMPLATES, "Joints-list", "Ring-template")
            TbmProfile.WriteXMLlist(w, Me.TBMPROFILES, "Joints-list", "Tbm-profile")
            LoadCombination.WriteXMLlist(w, Me.LOADCOMBS, "Joints-list", "Combination")
            ' The Double is implicitly converted to String, which uses the current culture's
            ' number format.
            w.WriteElementString("ReduceConcreteForTBMinstallCheck", ReduceConcreteForTBMinstallCheck)
            GasketModule.TunnelGasket.WriteXMLlist(w, Me.GASKETS, "Joints-list", "Gasket")
            w.WriteElementString("LoadFactorForSegmentalLiningHanging", LoadFactorForSegmentalLiningHanging)
            w.WriteElementString("LoadFactorForGasketSealChecks", LoadFactorForGasketSealChecks)
            w.WriteElementString("MinSegmentEccentricity", MinSegmentEccentricity)

            w.WriteEndElement()
        End Sub



    End Class
End Module
