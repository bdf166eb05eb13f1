Partial Module SegmentalJointTools
    Partial Public Class PanelSet

        ''' <summary>
        ''' These lists hold the stored sections, joints, ring templates, TBM profiles, load
        ''' combinations and gaskets, and ReadXML, Clone and ModifyUnits each walk some of them.
        ''' </summary>
        Public PANELS As List(Of SegmentalJointTools.Panel2)
        Public JOINTS As List(Of SegmentalJointTools.SegmentalJoint)
        Public RINGTEMPLATES As List(Of SegmentalJointTools.RingTemplate2)
        Public TBMPROFILES As List(Of SegmentalJointTools.TbmProfile)
        Public LOADCOMBS As List(Of SegmentalJointTools.LoadCombination)
        ''' <summary>
        ''' These three scalars are plain factors: Clone copies them, but ModifyUnits leaves them
        ''' unscaled.
        ''' </summary>
        Public ReduceConcreteForTBMinstallCheck As Double
        Public LoadFactorForSegmentalLiningHanging As Double
        Public LoadFactorForGasketSealChecks As Double
        Public GASKETS As List(Of GasketModule.TunnelGasket)
        Public MinSegmentEccentricity As Double

        ''' <summary>
        ''' Each child node is dispatched by its local name. List nodes hand their children to the
        ''' matching type's ReadXMLlist, scalar nodes are parsed with CDbl, which follows the
        ''' current culture's number format, and nodes with unknown names are ignored.
        ''' </summary>
        Public Sub ReadXML(ByRef Nodes As Xml.XmlNodeList)
            For Each N As Xml.XmlNode In Nodes
                Select Case N.LocalName
                    Case "JOINTS"
                        SegmentalJointTools.SegmentalJoint.ReadXMLlist(N.ChildNodes, JOINTS)
                    Case "PANELS"
                        SegmentalJointTools.Panel2.ReadXMLlist(N.ChildNodes, PANELS)
                    Case "RINGTEMPLATES"
                        SegmentalJointTools.RingTemplate2.ReadXMLlist(N.ChildNodes, RINGTEMPLATES)
                    Case "TBMPROFILES"
                        SegmentalJointTools.TbmProfile.ReadXMLlist(N.ChildNodes, TBMPROFILES)
                    Case "LOADCOMBS"
                        SegmentalJointTools.LoadCombination.ReadXMLlist(N.ChildNodes, LOADCOMBS)
                    Case "ReduceConcreteForTBMinstallCheck"
                        ReduceConcreteForTBMinstallCheck = CDbl(N.InnerText)
                    Case "LoadFactorForSegmentalLiningHanging"
                        LoadFactorForSegmentalLiningHanging = CDbl(N.InnerText)
                    Case "LoadFactorForGasketSealChecks"
                        LoadFactorForGasketSealChecks = CDbl(N.InnerText)
                    Case "GASKETS"
                        GasketModule.TunnelGasket.ReadXMLlist(N.ChildNodes, GASKETS)
                    Case "MinSegmentEccentricity"
                        MinSegmentEccentricity = CDbl(N.InnerText)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Each element is cloned into the new set's lists, so the Add calls need those lists to
        ''' exist after New PanelSet. Ring templates use Clone(False, False), load combinations use
        ''' Clone(True), and all other lists use Clone(False).
        ''' </summary>
        Public Function Clone() As PanelSet
            Dim NW As New PanelSet

            For Each i In PANELS
                NW.PANELS.Add(i.Clone(False))
            Next
            For Each i In JOINTS
                NW.JOINTS.Add(i.Clone(False))
            Next
            For Each i In RINGTEMPLATES
                NW.RINGTEMPLATES.Add(i.Clone(False, False))
            Next
            For Each i In LOADCOMBS
                NW.LOADCOMBS.Add(i.Clone(True))
            Next
            For Each i In TBMPROFILES
                NW.TBMPROFILES.Add(i.Clone(False))
            Next
            For Each i In GASKETS
                NW.GASKETS.Add(i.Clone(False))
            Next

            NW.ReduceConcreteForTBMinstallCheck = ReduceConcreteForTBMinstallCheck
            NW.LoadFactorForSegmentalLiningHanging = LoadFactorForSegmentalLiningHanging
            NW.LoadFactorForGasketSealChecks = LoadFactorForGasketSealChecks
            NW.MinSegmentEccentricity = MinSegmentEccentricity
            Return NW
        End Function
        ''' <summary>
        ''' Clears all existing combinations and adds four defaults in a fixed order: SLS, ULS,
        ''' seismic operating and seismic maximum design earthquake.
        ''' </summary>
        Public Sub SetDefaultCombs()
            LOADCOMBS.Clear()
            LOADCOMBS.Add(SegmentalJointTools.LoadCombination.SetSLS())
            LOADCOMBS.Add(SegmentalJointTools.LoadCombination.SetULS())
            LOADCOMBS.Add(SegmentalJointTools.LoadCombination.SetFactorsSeismicOperatingDesignEQ())
            LOADCOMBS.Add(SegmentalJointTools.LoadCombination.SetFactorsSeismicMaxDesignEQ())
        End Sub
        ''' <summary>
        ''' Returns the largest TBMramShoe among combinations flagged both IsEQ and IsSLS, never
        ''' less than 1. Factors 1.2 and 0.9 give 1.2, and no such combination gives 1.
        ''' </summary>
        Public Function LF_Bursting() As Double
            Dim Temp As Double = 1

            For Each A In LOADCOMBS
                If A.IsEQ = True And A.IsSLS = True Then Temp = Math.Max(Temp, A.TBMramShoe)
            Next


            Return Temp
        End Function
        ''' <summary>
        ''' Conversion is handed to each panel, joint, ring template and TBM profile, and only the
        ''' profiles also receive MyUnew; load combinations and gaskets are not converted here.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean, ByVal MyUnew As Integer)


            For Each J In PANELS
                J.ModifyUnits(U, DoRound)
            Next

            For Each J In JOINTS
                J.ModifyUnits(U, DoRound)
            Next
            For Each J In RINGTEMPLATES
                J.ModifyUnits(U, DoRound)
            Next

            For Each J In TBMPROFILES
                J.ModifyUnits(U, DoRound, MyUnew)
            Next


            ' MinSegmentEccentricity is a length, so it is scaled by U.Dx and, when DoRound is
            ' set, rounded to U.h + 2 decimals.
            MinSegmentEccentricity *= U.Dx
            If DoRound Then MinSegmentEccentricity = Math.Round(MinSegmentEccentricity, U.h + 2)
        End Sub
    End Class

#Region "Results"

    Partial Public Class RingCheckResults

        Public RingIndex As Integer
        Public RingTemplate As String

        ''' <summary>
        ''' Starts from singleIni and keeps the maximum of each joint result's RingTransfer.st
        ''' array, so with no joint results it returns singleIni.
        ''' </summary>
        Public Function ReturnMaxJointStress() As Double
            Dim Temp As Double = singleIni
            For Each A In JointResults
                Temp = Math.Max(Temp, GeometryHelpers.Array_FindMax(A.RingTransfer.st, -1))
            Next
            Return Temp
        End Function
        Public ContactResistance As Double
        Public ContactTBMstress As Double
        Public RAT_ContactStress As Double
        Public BurstForceVertical As Double
        Public BurstForceCircumferencial As Double
        Public MinReinfBurstingLong As Double
        Public MinReinfBurstingRadial As Double
        Public EdgeShearStressMax As Double
        Public HoopEdgeConcreteShearStrength As Double
        Public MTmax As Double
        ''' <summary>
        ''' The torsion safety factors start at single3 while the other results start at singleIni,
        ''' both here and in ResetTBMchecks.
        ''' </summary>
        Public FSTorsion_Friction As Double = single3
        Public FSTorsion_ConcreteShear As Double = single3

        Public MaxTorqueVc As Double
        Public GasketResults As New List(Of SegmentalJointTools.GasketResult)
        Public ErectionBoltResults As New List(Of SegmentalJointTools.ErectionBoltResult)
        Public MyXML As New FormulaFormatting.FractionBuilder
        Public JointResults As New List(Of SegmentalJointTools.JointStress)
        ''' <summary>
        ''' These flags are Shared, so a single value serves all result objects instead of one per
        ''' ring.
        ''' </summary>
        Public Shared HasWarnings As Boolean
        Public Shared HasErrors As Boolean
        Public Shared IsGasketCheckEnabled As Boolean
        Public Shared IsTorsionCheckEnabled As Boolean

        ''' <summary>
        ''' Resets the TBM contact, bursting and torsion values and starts a new formula builder.
        ''' EdgeShearStressMax, HoopEdgeConcreteShearStrength and the gasket, bolt and joint result
        ''' lists keep their values.
        ''' </summary>
        Public Sub ResetTBMchecks()
            ContactResistance = singleIni
            ContactTBMstress = singleIni
            RAT_ContactStress = singleIni
            BurstForceVertical = singleIni
            BurstForceCircumferencial = singleIni
            MinReinfBurstingLong = singleIni
            MinReinfBurstingRadial = singleIni
            MTmax = singleIni
            FSTorsion_Friction = single3
            FSTorsion_ConcreteShear = single3
            MaxTorqueVc = singleIni
            MyXML = New FormulaFormatting.FractionBuilder
        End Sub

        Public Overloads Shared Function GenerateResultsTable(ByRef UU As ProjectInfoHelper.ProjectInfo2, ByRef TBM As List(Of SegmentalJointTools.RingCheckResults)) As String(,)
            ' VB array bounds are inclusive, so the table has TBM.Count + 2 rows and 26 columns.
            ' Row 0 holds headings, row 1 holds units, and rings fill rows 2 onward; columns 4 to
            ' 14 are never written and stay Nothing.
            Dim Temp(TBM.Count + 1, 26 - 1) As String

            Temp(0, 0) = ModelResults.Antet(56)
            Temp(1, 0) = ""
            Temp(0, 1) = "Max(" & GeometryHelpers.ConfigTextFour & ")"
            Temp(1, 1) = "(" & UU.Solvent & ")"
            Temp(0, 3) = Mynames(0)
            Temp(1, 3) = "(" & UU.Material & ")"
            Temp(0, 2) = Mynames(1)
            Temp(1, 2) = "(" & UU.Solvent & ")"


            Temp(0, 15) = Mynames(9)
            Temp(1, 15) = Mynames(10)
            Temp(0, 16) = Mynames(54)
            Temp(1, 16) = "(" & UU.Material & ")"
            Temp(0, 17) = Mynames(55)
            Temp(1, 17) = "(" & UU.Material & ")"

            Temp(0, 18) = Mynames(21)
            Temp(1, 18) = "(" & UU.Texture & ")"
            Temp(0, 19) = Mynames(19)
            Temp(1, 19) = "(" & UU.Texture & ")"
            Temp(0, 20) = Mynames(15)
            Temp(1, 20) = "(" & UU.Solvent & ")"
            Temp(0, 21) = Mynames(20) & " (" & GeometryHelpers.ConfigTextTwo & ")"
            Temp(1, 21) = "(" & UU.Solvent & ")"
            Temp(0, 22) = Mynames(22)
            Temp(1, 22) = "(" & UU.Packaging & ")"
            Temp(0, 23) = Mynames(23)
            Temp(1, 23) = ""
            Temp(0, 24) = Mynames(31)
            Temp(1, 24) = "(" & UU.Packaging & ")"
            Temp(0, 25) = Mynames(32)
            Temp(1, 25) = ""
            ' i starts at 1 and is incremented before use, so the first ring lands in row 2 and is
            ' labelled Ring 1; with three rings, rows 2 to 4 read Ring 1 to Ring 3.
            Dim i As Integer = 1
            For Each A In TBM
                i += 1
                Temp(i, 0) = "Ring " & i - 1
                ' Rounded doubles are converted to strings implicitly. Most stresses use UU.Style
                ' + 1 decimals, bursting reinforcement uses UU.Precision, torque uses UU.Style,
                ' and ratio and safety-factor columns use 2.
                Temp(i, 1) = Math.Round(A.ReturnMaxJointStress, UU.Style + 1)
                Temp(i, 3) = Math.Round(A.ContactResistance, UU.Style + 1)
                Temp(i, 2) = Math.Round(A.ContactTBMstress, UU.Style + 1)
                Temp(i, 15) = Math.Round(A.RAT_ContactStress, 2)
                Temp(i, 16) = Math.Round(A.BurstForceVertical, UU.Style + 1)
                Temp(i, 17) = Math.Round(A.BurstForceCircumferencial, UU.Style + 1)
                Temp(i, 18) = Math.Round(A.MinReinfBurstingLong, UU.Precision)
                Temp(i, 19) = Math.Round(A.MinReinfBurstingRadial, UU.Precision)
                Temp(i, 20) = Math.Round(A.EdgeShearStressMax, UU.Style + 1)
                Temp(i, 21) = Math.Round(A.HoopEdgeConcreteShearStrength, UU.Style + 1)
                Temp(i, 22) = Math.Round(A.MTmax, UU.Style)
                Temp(i, 23) = Math.Round(A.FSTorsion_Friction, 2)
                Temp(i, 24) = Math.Round(A.MaxTorqueVc, UU.Style)
                Temp(i, 25) = Math.Round(A.FSTorsion_ConcreteShear, 2)
            Next


            Return Temp
        End Function
    End Class


#End Region
End Module
