' Loads one triaxial test record from a list of XML nodes. It matches each node's local name to a
' field and converts the node's text to that field's type. The readings list is emptied first and
' then refilled with one instrument reading per "Reading" node; each reading parses that node's
' children itself. Names that match no case are skipped. If a scalar name appears twice, the later
' value wins, and readings are appended in document order.
Partial Module GeotacImporter

    Partial Public Class TriaxialTest

        ''' <summary>
        ''' Expects the child nodes of a single test element. The list is only enumerated and never
        ''' reassigned, so passing it ByRef has no effect on the caller.
        ''' </summary>
        Public Sub ReadFromXML(ByRef xl As Xml.XmlNodeList)
            ' Only the readings are reset. Scalar fields whose elements are absent keep whatever
            ' value they held before the call, so calling this twice on the same object does not
            ' duplicate readings but can mix values from two sources.
            Readings.Clear()
            For Each Node As Xml.XmlNode In xl
                ' LocalName drops any namespace prefix, so a prefixed element still matches its
                ' plain name.
                Select Case Node.LocalName
                    Case "Name"
                        Name = Node.InnerText

                    Case "Specimen"
                        Specimen = Node.InnerText
                    Case "SpecimenInitialStress"
                        ' CType from String goes through the current culture's number format.
                        ' Empty or non-numeric text throws InvalidCastException and aborts the
                        ' loop, leaving the fields assigned up to that point already changed.
                        SpecimenInitialStress = CType(Node.InnerText, Double)
                    Case "Diameter"
                        Diameter = CType(Node.InnerText, Double)

                    Case "Piston_Correction"
                        Piston_Correction = CType(Node.InnerText, Double)

                    Case "StartTime"

                        ' The date text is also parsed with the current culture, so the same file
                        ' can read differently on machines with different regional settings.
                        StartTime = CType(Node.InnerText, Date)
                    Case "SampleNo"
                        SampleNo = Node.InnerText


                    Case "Depth"
                        Depth = CType(Node.InnerText, Double)
                    Case "Height"
                        Height = CType(Node.InnerText, Double)

                    Case "Comments"
                        Comments = Node.InnerText

                    Case "UnitSystem"
                        ' A String-to-Integer CType parses the text as a number and rounds half to
                        ' even, so "2.5" gives 2 and "3.5" gives 4.
                        UnitSystem = CType(Node.InnerText, Integer)

                    Case "Include_InGraphs"
                        ' Boolean conversion accepts "True" or "False" and also numeric text,
                        ' where "0" gives False and any other number, such as "1", gives True.
                        Include_InGraphs = CType(Node.InnerText, Boolean)
                    Case "Include_InStats"
                        Include_InStats = CType(Node.InnerText, Boolean)
                    Case "Include_InReports"
                        Include_InReports = CType(Node.InnerText, Boolean)
                    Case "Include_InAll"
                        Include_InAll = CType(Node.InnerText, Boolean)

                    Case "ID_LoadCell"
                        ID_LoadCell = Node.InnerText
                    Case "ID_DCDT"
                        ID_DCDT = Node.InnerText
                    Case "ID_PorePress"
                        ID_PorePress = Node.InnerText
                    Case "ID_CellPress"
                        ID_CellPress = Node.InnerText
                    Case "ID_LoadFrameEncoder"
                        ID_LoadFrameEncoder = Node.InnerText


                    Case "CAL_LoadCell"
                        CAL_LoadCell = CType(Node.InnerText, Double)
                    Case "CAL_DCDT"
                        CAL_DCDT = CType(Node.InnerText, Double)
                    Case "CAL_PorePress"
                        CAL_PorePress = CType(Node.InnerText, Double)
                    Case "CAL_CellPress"
                        CAL_CellPress = CType(Node.InnerText, Double)
                    Case "CAL_LoadFrameEncoder"
                        CAL_LoadFrameEncoder = CType(Node.InnerText, Double)

                    Case "EX_LoadCell"
                        EX_LoadCell = CType(Node.InnerText, Double)
                    Case "EX_DCDT"
                        EX_DCDT = CType(Node.InnerText, Double)
                    Case "EX_PorePress"
                        EX_PorePress = CType(Node.InnerText, Double)
                    Case "EX_CellPress"
                        EX_CellPress = CType(Node.InnerText, Double)

                    Case "Zero_LoadCell"
                        Zero_LoadCell = CType(Node.InnerText, Double)
                    Case "Zero_DCDT"
                        Zero_DCDT = CType(Node.InnerText, Double)
                    Case "Zero_PorePress"
                        Zero_PorePress = CType(Node.InnerText, Double)
                    Case "Zero_CellPress"
                        Zero_CellPress = CType(Node.InnerText, Double)



                    Case "MIN_LoadCell"
                        MIN_LoadCell = CType(Node.InnerText, Double)
                    Case "MIN_DCDT"
                        MIN_DCDT = CType(Node.InnerText, Double)
                    Case "MIN_PorePress"
                        MIN_PorePress = CType(Node.InnerText, Double)
                    Case "MIN_CellPress"
                        MIN_CellPress = CType(Node.InnerText, Double)
                    Case "MIN_LoadFrame"
                        MIN_LoadFrame = CType(Node.InnerText, Double)


                    Case "MAX_LoadCell"
                        MAX_LoadCell = CType(Node.InnerText, Double)
                    Case "MAX_DCDT"
                        MAX_DCDT = CType(Node.InnerText, Double)
                    Case "MAX_PorePress"
                        MAX_PorePress = CType(Node.InnerText, Double)
                    Case "MAX_CellPress"
                        MAX_CellPress = CType(Node.InnerText, Double)
                    Case "MAX_LoadFrame"
                        MAX_LoadFrame = CType(Node.InnerText, Double)

                    ' From here on, short tag names feed differently named fields: "nF" sets
                    ' FailureIndex, "qf" sets DeviatorStress, "pf" sets Constants, and the "s…f",
                    ' "u…f" and "e1f" tags set the at-failure stress, pore-pressure and strain
                    ' values.
                    Case "nF"
                        FailureIndex = CType(Node.InnerText, Double)
                    Case "qf"
                        DeviatorStress = CType(Node.InnerText, Double)
                    Case "pf"
                        Me.Constants = CType(Node.InnerText, Double)

                    Case "s1ef"
                        EffectiveStress1AtFailure = CType(Node.InnerText, Double)
                    Case "s3ef"
                        EffectiveStress3AtFailure = CType(Node.InnerText, Double)

                    Case "uf"
                        PoreAtFailure = CType(Node.InnerText, Double)
                    Case "uEf"
                        ExcessPoreAtFailure = CType(Node.InnerText, Double)

                    Case "s1tf"
                        MajorTotalStressAtFailure = CType(Node.InnerText, Double)
                    Case "s3tf"
                        MinorTotalStressAtFailure = CType(Node.InnerText, Double)


                    Case "e1f"
                        AxialStrain = CType(Node.InnerText, Double)

                    Case "Wet_Density"
                        Wet_Density = CType(Node.InnerText, Double)
                    Case "Dry_Density"
                        Dry_Density = CType(Node.InnerText, Double)
                    Case "Water_Content"
                        Water_Content = CType(Node.InnerText, Double)

                    Case "Wt_Spec_tare"
                        Wt_Spec_tare = CType(Node.InnerText, Double)
                    Case "Wt_Tare"
                        Wt_Tare = CType(Node.InnerText, Double)

                    Case "WC_Wt_Wet"
                        ' These three weights take the raw text with no explicit conversion. Any
                        ' conversion is implicit and depends on how the fields are declared.
                        WC_Wt_Wet = Node.InnerText
                    Case "WC_Wt_Dry"
                        WC_Wt_Dry = Node.InnerText
                    Case "Wc_Wt_Tare"
                        Wc_Wt_Tare = Node.InnerText

                    Case "SaturationInitial"
                        SaturationInitial = CType(Node.InnerText, Double)

                    Case "Gs"
                        Gs = CType(Node.InnerText, Double)

                    Case "eo"
                        ' Like the weights above, "eo" assigns raw text, so VoidRatio gets
                        ' whatever implicit conversion its declared type allows.
                        Me.VoidRatio = Node.InnerText


                    Case "AutoEstimate"
                        AutoEstimate = CType(Node.InnerText, Boolean)

                    Case "nStep"
                        ' nStep and nDIVmax use the same rounding Integer conversion as
                        ' UnitSystem.
                        nStep = CType(Node.InnerText, Integer)

                    Case "nDIVmax"
                        nDIVmax = CType(Node.InnerText, Integer)

                    Case "LIM_Slope"
                        LIM_Slope = CType(Node.InnerText, Double)

                    Case "UseGreatestValue"
                        UseGreatestValue = CType(Node.InnerText, Boolean)


                    Case "Reading"
                        ' A new instance is created for every "Reading" node, so list entries
                        ' never share state. It parses only that node's children, and its position
                        ' in Readings follows the order of the nodes in the XML.
                        Dim Value As New TriaxialInstrumentReading
                        Value.ReadFromXML(Node.ChildNodes)
                        Readings.Add(Value)

                End Select
            Next

        End Sub

    End Class

End Module
