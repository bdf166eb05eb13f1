''' <summary>
''' Holds one soil sample record of a design section: its SPT blow count, its cohesive and saturated
''' flags, its density and its soil type, plus the soil-equation options that the section applies to
''' its SPT data. CopyTo builds a fresh object for the caller's variable. ToString and FromString
''' write and read the same fields in the same order, and each gates Density and SoilType on the
''' record's version number.
''' </summary>
Module SoilModule

    ' Stage.UndrainedAnalysis codes of a clay layer: 1 the undrained analysis with the layer's Su (the alpha, total
    ' stress method), as the FE soil setup reads code 1; 3 is the beta method on FRM_Main's buttons
    Public Enum UndrainedCluFlag As Integer
        Alpha_Method = 1
    End Enum

    Public Class SoilSample
        Public SptCount As Integer
        Public Const Code0 As Integer = 0
        Public Const Code1 As Integer = 1
        Public Const Code2 As Integer = 2
        Public Const Code3 As Integer = 3
        Public Const Code4 As Integer = 4
        Public Const Code5 As Integer = 5
        Public Const Code6 As Integer = 6
        Public Const Code7 As Integer = 7
        Public Const Code8 As Integer = 8
        Public Const Code9 As Integer = 9
        Public Const Alt0 As Integer = 0
        Public Const Alt1 As Integer = 1
        Public IsSaturated As Boolean
        Public IsCohesive As Boolean
        Public IsActive As Boolean
        ''' <summary>
        ''' The default density comes from the shared resource table, so every new sample starts
        ''' from that value until FromString or CopyTo overwrites it.
        ''' </summary>
        Public Density As Double = BinaryResources.GetDouble(97)
        Public SoilType As Integer = 0
        ' Soil equations a design section applies to its SPT data (copied from the stage's HelicalSettings).
        Public SoilFrictionSPT_Equation As Integer
        Public EstimateE_FromSPT As Boolean
        Public EstimateSu_FromSPT As Boolean
        Public EstimateKoOCR_FromSPT As Boolean
        Public CPT_AnalysisMode As Integer

        ''' <summary>
        ''' Returns the raw blow count unchanged; this method applies no equation from
        ''' SoilFrictionSPT_Equation.
        ''' </summary>
        Public Function SoilFrictionFromSPT() As Integer
            Return SptCount
        End Function

        ''' <summary>
        ''' Because S is ByRef, the caller's variable is replaced by a new instance and the object
        ''' it held before is left untouched. Fields not assigned below, such as IsActive, keep the
        ''' defaults of a new SoilSample.
        ''' </summary>
        Public Sub CopyTo(ByRef S As SoilSample)
            S = New SoilSample
            S.SptCount = SptCount
            S.IsCohesive = Me.IsCohesive
            S.IsSaturated = Me.IsSaturated
            S.Density = Me.Density
            S.SoilType = Me.SoilType
            S.SoilFrictionSPT_Equation = Me.SoilFrictionSPT_Equation
            S.EstimateE_FromSPT = Me.EstimateE_FromSPT
            S.EstimateSu_FromSPT = Me.EstimateSu_FromSPT
            S.EstimateKoOCR_FromSPT = Me.EstimateKoOCR_FromSPT
            S.CPT_AnalysisMode = Me.CPT_AnalysisMode
        End Sub

        ''' <summary>
        ''' The first three fields are joined by aSeparator and closed by the decoded terminator.
        ''' Each later field is appended with its own terminator only when aVersion reaches its
        ''' threshold. A version below both thresholds therefore yields just the count and the two
        ''' flags. The order must stay in step with FromString.
        ''' </summary>
        Public Overloads Function ToString(ByRef aSeparator As String, ByRef aVersion As Double) As String
            Dim Result As String = SptCount & aSeparator & IsCohesive & aSeparator & IsSaturated & TextDecoder.Decode("", 63629)
            If aVersion >= BinaryResources.GetDouble(921) Then
                Result = Result & Density & TextDecoder.Decode("", 63629)
            End If
            If aVersion >= BinaryResources.GetDouble(922) Then
                Result = Result & SoilType & TextDecoder.Decode("", 63629)
            End If
            Return Result
        End Function

        ''' <summary>
        ''' aPosition is ByRef and advances past each field read, so the caller can go on to read
        ''' the next record from the same text. Each piece of text is converted implicitly to the
        ''' field's Integer, Boolean or Double type.
        ''' </summary>
        Public Sub FromString(ByRef aText As String, ByRef aSeparator As String, ByRef aPosition As Integer, ByRef aVersion As Double)
            SptCount = UnitConversions.GetTextToCharNew(aText, aPosition, aSeparator)
            IsCohesive = UnitConversions.GetTextToCharNew(aText, aPosition, aSeparator)
            IsSaturated = UnitConversions.GetTextToCharNew(aText, aPosition, ChrW(BinaryResources.GetInt(24)))
            ' These version gates mirror the ones in ToString, so a record written without Density
            ' or SoilType is not read past its end.
            If aVersion >= BinaryResources.GetDouble(921) Then
                Density = UnitConversions.GetTextToCharNew(aText, aPosition, ChrW(BinaryResources.GetInt(24)))
            End If
            If aVersion >= BinaryResources.GetDouble(922) Then
                SoilType = UnitConversions.GetTextToCharNew(aText, aPosition, ChrW(BinaryResources.GetInt(24)))
            End If
        End Sub
    End Class

End Module
