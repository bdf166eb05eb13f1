' Builds two-dimensional string tables of gasket and bolt results for a list of ring checks, and
' writes one check's results to XML. Both table builders first total the gasket results over all
' checks to size the array, fill a header row with localized captions, then write one row per
' gasket result with its ring index and rounded values. Column positions, array sizes and rounding
' digits come from BinaryResources lookups, so any reader of these tables must use the same
' lookups. WriteToXML writes scalar results as child elements and hands result lists to their own
' WriteXMLlist helpers.
Partial Module SegmentalJointTools
    Partial Public Class RingCheckResults

        Public Shared Function GenerateGasketResultsTable(ByRef Info As ProjectInfoHelper.ProjectInfo2, ByRef Checks As List(Of SegmentalJointTools.RingCheckResults)) As String(,)
            ' The row total starts from a resource base and grows by each check's gasket result
            ' count; for example, checks holding 3 and 2 results add 5 rows.
            Dim RowsCount As Integer = BinaryResources.GetInt(1)
            For Each Check As SegmentalJointTools.RingCheckResults In Checks 'Iterate checklist
                RowsCount += Check.GasketResults.Count
            Next
            ' A zero total yields Nothing rather than an empty array, so callers must test for
            ' Nothing.
            If RowsCount = 0 Then Return Nothing
            Dim r(BinaryResources.GetInt(22) - 1, RowsCount + BinaryResources.GetInt(0) - 1) As String 'READ RIGHT TO LEFT FOR COLUMN SIZE; TO LEFT TO RIGHT ROW SIZE
            Dim Row As Integer = BinaryResources.GetInt(1)
            ' ru is the decimal count for lengths (offset, gap, relaxation displacement); forces
            ' instead round to Info.Style plus a resource offset.
            Dim ru As Integer = BinaryResources.GetInt(2)
            Dim PU As String = ""
            ' Length captions get the "(US)" suffix only when UnitSystem matches the resource
            ' value; otherwise PU stays empty.
            If Info.UnitSystem = BinaryResources.GetInt(0) Then PU = "(US)"
            ' Header row: each caption sits at the same column lookup its data uses below, and
            ' force captions carry the unit names from Info.Material and Info.Panel.
            r(BinaryResources.GetInt(1), Row) = My.Resources.Language.RingTemplateName 'Name
            r(BinaryResources.GetInt(0), Row) = My.Resources.Language.Offset & PU
            r(BinaryResources.GetInt(3), Row) = My.Resources.Language.Gap & PU
            r(BinaryResources.GetInt(2), Row) = My.Resources.Language.GasketPressure
            r(BinaryResources.GetInt(15), Row) = My.Resources.Language.GasketNormalForce & " (" & Info.Material & "/" & Info.Panel & ")"
            r(BinaryResources.GetInt(16), Row) = My.Resources.Language.BoltNormalForce & " (" & Info.Material & ")"
            r(BinaryResources.GetInt(17), Row) = My.Resources.Language.BoltShearForce & " (" & Info.Material & ")"
            r(BinaryResources.GetInt(18), Row) = My.Resources.Language.Frelax & " (" & Info.Material & ")"
            r(BinaryResources.GetInt(19), Row) = My.Resources.Language.dxRelax & PU
            r(BinaryResources.GetInt(20), Row) = My.Resources.Language.MinimumTransversalReinforcement & " (" & Info.Material & "/" & Info.Panel & ")"
            r(BinaryResources.GetInt(21), Row) = My.Resources.Language.RAT_vc
            ' Index starts at -1 and advances once per check, before that check's gasket rows, so
            ' every row of one check carries the same ring index in the first column.
            Dim Index As Integer = -1
            For Each S As SegmentalJointTools.RingCheckResults In Checks 'Iterate checklist
                Index += BinaryResources.GetInt(0)
                For Each T As SegmentalJointTools.GasketResult In S.GasketResults
                    ' Row advances before each write, so data begins on the row after the header.
                    Row += BinaryResources.GetInt(0)
                    r(BinaryResources.GetInt(1), Row) = Index
                    r(BinaryResources.GetInt(0), Row) = Math.Round(T.offset, ru)
                    r(BinaryResources.GetInt(3), Row) = Math.Round(T.gap, ru)
                    r(BinaryResources.GetInt(2), Row) = Math.Round(T.MaxPressure, BinaryResources.GetInt(2))
                    r(BinaryResources.GetInt(15), Row) = Math.Round(T.InitialForce, Info.Style + BinaryResources.GetInt(0))
                    r(BinaryResources.GetInt(16), Row) = Math.Round(T.BoltTension, Info.Style + BinaryResources.GetInt(0))
                    r(BinaryResources.GetInt(17), Row) = Math.Round(T.BoltShear, Info.Style + BinaryResources.GetInt(0))
                    r(BinaryResources.GetInt(18), Row) = Math.Round(T.Frelax, Info.Style + BinaryResources.GetInt(0))
                    r(BinaryResources.GetInt(19), Row) = Math.Round(T.dxRelax, ru)
                    ' The reinforcement and ratio cells are preset to empty strings so rows
                    ' without a qualifying burst result show blanks instead of Nothing.
                    r(BinaryResources.GetInt(20), Row) = ""
                    r(BinaryResources.GetInt(21), Row) = ""
                    ' Keeps the lever arm of the burst result with the highest shear ratio; a
                    ' result counts only if its ratio exceeds both the running best and the
                    ' resource threshold, and on a tie the earlier result stays.
                    Dim zB As Double = BinaryResources.GetDouble(8)
                    Dim rt As Double = BinaryResources.GetDouble(3)
                    For Each RB As SegmentalJointTools.BurstResult In T.BurstRes
                        If RB.ShearRatio > rt And RB.ShearRatio > BinaryResources.GetDouble(8) Then
                            zB = RB.LeverArm
                            rt = RB.ShearRatio
                        End If
                    Next
                    ' Only a best ratio at or above the threshold writes its lever arm and ratio;
                    ' otherwise the blanks set above remain.
                    If rt >= BinaryResources.GetDouble(8) Then
                        r(BinaryResources.GetInt(20), Row) = Math.Round(zB, Info.Style + BinaryResources.GetInt(0))
                        r(BinaryResources.GetInt(21), Row) = Math.Round(rt, BinaryResources.GetInt(2))
                    End If
                Next
            Next
            Return r
        End Function
        ''' <summary>
        ''' Uses the same sizing, header and per-check indexing as the gasket table, but writes bolt
        ''' tension, shear, allowable, load factor and stress check for each gasket result.
        ''' </summary>
        Public Shared Function GenerateGasketBoltResultsTable(ByRef Info As ProjectInfoHelper.ProjectInfo2, ByRef Checks As List(Of SegmentalJointTools.RingCheckResults)) As String(,)
            Dim RowsCount As Integer = BinaryResources.GetInt(1)
            For Each Check As SegmentalJointTools.RingCheckResults In Checks 'Iterate checklist
                RowsCount += Check.GasketResults.Count
            Next
            If RowsCount = 0 Then Return Nothing
            ' The column count lookup differs from the gasket table's, so the two arrays do not
            ' share a layout.
            Dim r(BinaryResources.GetInt(17) - 1, RowsCount + BinaryResources.GetInt(0) - 1) As String 'READ RIGHT TO LEFT FOR COLUMN SIZE; TO LEFT TO RIGHT ROW SIZE
            Dim Row As Integer = BinaryResources.GetInt(1)
            r(BinaryResources.GetInt(1), Row) = My.Resources.Language.RingTemplateName 'Name
            r(BinaryResources.GetInt(0), Row) = My.Resources.Language.BoltNormalForce & " (" & Info.Material & ")"
            r(BinaryResources.GetInt(3), Row) = My.Resources.Language.BoltShearForce & " (" & Info.Material & ")"
            r(BinaryResources.GetInt(2), Row) = My.Resources.Language.BoltTallow & " (" & Info.Material & ")"
            r(BinaryResources.GetInt(15), Row) = My.Resources.Language.LFAbrasion
            r(BinaryResources.GetInt(16), Row) = My.Resources.Language.BoltStressCheck
            Dim Index As Integer = -1
            For Each S As SegmentalJointTools.RingCheckResults In Checks 'Iterate checklist
                Index += BinaryResources.GetInt(0)
                For Each T As SegmentalJointTools.GasketResult In S.GasketResults
                    Row += BinaryResources.GetInt(0)
                    r(BinaryResources.GetInt(1), Row) = Index
                    r(BinaryResources.GetInt(0), Row) = Math.Round(T.BoltTension, Info.Style + BinaryResources.GetInt(0))
                    r(BinaryResources.GetInt(3), Row) = Math.Round(T.BoltShear, Info.Style + BinaryResources.GetInt(0))
                    r(BinaryResources.GetInt(2), Row) = Math.Round(T.BoltTallow, Info.Style + BinaryResources.GetInt(0))
                    ' Load factor and stress check are rounded to a fixed resource digit count
                    ' rather than to Info.Style.
                    r(BinaryResources.GetInt(15), Row) = Math.Round(T.LoadFactor, BinaryResources.GetInt(2))
                    r(BinaryResources.GetInt(16), Row) = Math.Round(T.BoltStressCheck, BinaryResources.GetInt(2))
                Next
            Next
            Return r
        End Function
        ''' <summary>
        ''' Writes one element named GENNAME with an ID attribute; each scalar result is written as
        ''' text under its own field name, except MaxTorqueVc, which is written as MTmaxVc.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional ByVal GENNAME As String = "SegmentalJointResultHolder")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)

            w.WriteElementString("RingIndex", RingIndex)
            w.WriteElementString("RingTemplate", RingTemplate)
            w.WriteElementString("ContactResistance", ContactResistance)
            w.WriteElementString("ContactTBMstress", ContactTBMstress)
            w.WriteElementString("RAT_ContactStress", RAT_ContactStress)

            w.WriteElementString("BurstForceVertical", BurstForceVertical)
            w.WriteElementString("BurstForceCircumferencial", BurstForceCircumferencial)
            w.WriteElementString("MinReinfBurstingLong", MinReinfBurstingLong)
            w.WriteElementString("MinReinfBurstingRadial", MinReinfBurstingRadial)
            w.WriteElementString("EdgeShearStressMax", EdgeShearStressMax)
            w.WriteElementString("HoopEdgeConcreteShearStrength", HoopEdgeConcreteShearStrength)
            w.WriteElementString("MTmax", MTmax)
            w.WriteElementString("FSTorsion_Friction", FSTorsion_Friction)
            w.WriteElementString("FSTorsion_ConcreteShear", FSTorsion_ConcreteShear)
            w.WriteElementString("MTmaxVc", MaxTorqueVc)
            ' Lists are written only when their count exceeds the resource value, so readers must
            ' treat these list elements as optional.
            If JointResults.Count > BinaryResources.GetInt(1) Then SegmentalJointTools.JointStress.WriteXMLlist(w, JointResults, "FSvalues", "FSvalues")
            If GasketResults.Count > BinaryResources.GetInt(1) Then SegmentalJointTools.GasketResult.WriteXMLlist(w, GasketResults, "GasketResults", "GasketLoads")
            If ErectionBoltResults.Count > BinaryResources.GetInt(1) Then SegmentalJointTools.ErectionBoltResult.WriteXMLlist(w, ErectionBoltResults, "GasketResults", "GasketDisplacementForces")

            ' The version tag is written last, after the lists, still inside the holder element.
            MyXML.SaveToXML(w, "Version", "2.0")

            ' Closes the GENNAME element; it must follow all child writes or they would land
            ' outside it.
            w.WriteEndElement()
        End Sub

    End Class
End Module
