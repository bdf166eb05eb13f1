Partial Module AnchorModule
   Partial Public Class ReinforcementParameters

#Region "INTERNAL DATA STRUCTURES"

      ''' <summary>
      ''' Writes one GENNAME element with an ID attribute and one child per field. Several tags are
      ''' short forms (DL, A, C, RF_I, RF_C, RF_D, FS_GEO) that ReadXML must match exactly; renaming
      ''' only one side loses that value on load. Numbers and booleans become text through implicit
      ''' conversion, which follows the current culture.
      ''' </summary>
      Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByVal ID As String, Optional ByVal GENNAME As String = "SoilReinforcementStageParameters")

         w.WriteStartElement(GENNAME)

         w.WriteAttributeString("ID", ID)
         w.WriteElementString("Mode", Me.Mode)

         w.WriteElementString("nDIV", Me.nDIV)
         w.WriteElementString("DL", Me.DesignLoad)
         w.WriteElementString("A", Me.Area)
         w.WriteElementString("IsPermanent", Me.IsPermanent)

         w.WriteElementString("IncludeCohesion", Me.IncludeCohesion)
         w.WriteElementString("AdhesionF", Me.AdhesionF)
         w.WriteElementString("C", Me.Cohesion)
         w.WriteElementString("CustomCap", Me.CustomCap)

         w.WriteElementString("CapLoss", Me.CapLoss)
         w.WriteElementString("RF_I", Me.ReductionFactorI)
         w.WriteElementString("RF_C", Me.ReductionFactorC)
         w.WriteElementString("RF_D", Me.ReductionFactorD)

         w.WriteElementString("UseCapacityLoss", Me.UseCapacityLoss)
         w.WriteElementString("UseCustomCap", Me.UseCustomCap)
         w.WriteElementString("FS_GEO", Me.GeosyntheticFactorOfSafety)
         w.WriteElementString("UseForceFromSimplifiedAnalysis", Me.UseForceFromSimplifiedAnalysis)


         w.WriteElementString("ZincDesignLife", Me.ZincDesignLife)
         w.WriteElementString("UseZincProtection", Me.UseZincProtection)

         w.WriteElementString("STIFFNESS_PRESS_OPTION", Me.STIFFNESS_PRESS_OPTION)

         w.WriteEndElement()


      End Sub
      ''' <summary>
      ''' Expects the child nodes of an element written by WriteToXML; the ID attribute is not read
      ''' here. Each known tag sets its field, unknown tags are ignored, and missing tags leave the
      ''' current value. CDbl, CInt and CBool parse with the current culture and throw
      ''' InvalidCastException on malformed text.
      ''' </summary>
      Public Sub ReadXML(ByRef nodes As Xml.XmlNodeList)
         Dim localname As String
         For Each x As Xml.XmlNode In nodes
            localname = x.LocalName
            Select Case localname
               Case "Mode"
                  Me.Mode = CInt(x.InnerText)
               Case "nDIV"
                  Me.nDIV = CDbl(x.InnerText)
               Case "DL"
                  Me.DesignLoad = CDbl(x.InnerText)
               Case "A"
                  Me.Area = CDbl(x.InnerText)
               Case "IsPermanent"
                  Me.IsPermanent = CBool(x.InnerText)
               Case "IncludeCohesion"
                  Me.IncludeCohesion = CBool(x.InnerText)
               Case "AdhesionF"
                  Me.AdhesionF = CDbl(x.InnerText)
               Case "C"
                  Me.Cohesion = CDbl(x.InnerText)
               Case "CustomCap"
                  Me.CustomCap = CDbl(x.InnerText)
               Case "CapLoss"
                  Me.CapLoss = CDbl(x.InnerText)
               Case "RF_I"
                  Me.ReductionFactorI = CDbl(x.InnerText)
               Case "RF_C"
                  Me.ReductionFactorC = CDbl(x.InnerText)
               Case "RF_D"
                  Me.ReductionFactorD = CDbl(x.InnerText)
               Case "UseCapacityLoss"
                  Me.UseCapacityLoss = CBool(x.InnerText)
               Case "UseCustomCap"
                  Me.UseCustomCap = CBool(x.InnerText)
               Case "FS_GEO"
                  Me.GeosyntheticFactorOfSafety = CDbl(x.InnerText)
               Case "UseForceFromSimplifiedAnalysis"
                  Me.UseForceFromSimplifiedAnalysis = CBool(x.InnerText)
               Case "ZincDesignLife"
                  Me.ZincDesignLife = CDbl(x.InnerText)
               Case "UseZincProtection"
                  Me.UseZincProtection = CBool(x.InnerText)
               Case "STIFFNESS_PRESS_OPTION"
                  Me.STIFFNESS_PRESS_OPTION = CInt(x.InnerText)
            End Select
         Next
      End Sub

#End Region

   End Class

   ''' <summary>
   ''' Per-point arrays for one stage, sized together by Resize, plus scalar results for the stage.
   ''' </summary>
   Public Class StageArrays
      Public Spacing As Double = BinaryResources.GetDouble(3)
      Public Depth() As Double
      Public Forces() As Double
      Public Displacements() As Double
      Public Friction() As Double
      Public Elevations() As Double
      Public YValues() As Double
      Public UndrainedStrength() As Double
      Public Tensions() As Double
      Public FStarValues() As Double
      Public XValues() As Double
      Public Widths() As Double
      Public SigmaV() As Double
      Public Stiffness() As Double
      Public QLimitY() As Double
      Public MaxDepth As Double
      Public ScaleFactor As Double = BinaryResources.GetDouble(451)
      Public Tolerance As Double = BinaryResources.GetDouble(8)
      Public MinimumRatio As Double = BinaryResources.GetDouble(8)
      Public Exponent As Double = BinaryResources.GetDouble(8)
      Public Buffer() As Double
      Public Ratio As Double = BinaryResources.GetDouble(8)
      Public f() As Double         'force along the reinforcement, by slice point
      Public MAPE() As Double      'mobilized pull-out force, by slice point
      Public m As Double           'layer tension (Tmax x spacing)
      Public n As Double           'layer capacity
      Public o As Double           'utilization m / n
      Public l As Double           'active length
      Public p As Double           'support reaction
      Public Rup As Double         'reaction at the max mobilized point
      Public MaxForce As Double    'max force over the stage
      Public Depths As Double      'axial stiffness of the support
      Public PileAngle As Double   'angle of the pile support in the stage, shown with its FEM results (no file sets it: stays 0)
      ''' <summary>
      ''' Each ReDim gives an array count + 1 elements (0 to count) and discards earlier contents;
      ''' only Buffer keeps its values through Preserve. f and MAPE are not sized here and must be
      ''' allocated elsewhere before use.
      ''' </summary>
      Public Sub Resize(ByRef count As Integer)
         ReDim Me.Depth(count)
         ReDim Forces(count)
         ReDim Me.Displacements(count)
         ReDim Me.Friction(count)
         ReDim Me.Elevations(count)
         ReDim Me.YValues(count)
         ReDim UndrainedStrength(count)
         ReDim Me.Tensions(count)
         ReDim Me.FStarValues(count)
         ReDim Me.XValues(count)
         ReDim Me.Widths(count)
         ReDim SigmaV(count)
         ReDim Me.Stiffness(count)
         ReDim QLimitY(count)
         ReDim Preserve Me.Buffer(count)
      End Sub
      ''' <summary>
      ''' Both return 0 when FStarValues has never been allocated, so they are safe to call before
      ''' Resize.
      ''' </summary>
      Public Function ReturnFstarMax() As Double
         If Me.FStarValues Is Nothing Then Return 0.0
         Return GeometryHelpers.Array_FindMax(Me.FStarValues)
      End Function
      Public Function ReturnFstarMin() As Double
         If Me.FStarValues Is Nothing Then Return 0.0
         Return GeometryHelpers.Array_FindMin(Me.FStarValues, BinaryResources.GetInt(3))
      End Function
      ''' <summary>
      ''' Returns the part of YValues(0) on one side of xPosition. With useFullLength, result
      ''' becomes YValues(0) once the loop runs at least once; if it does not run, result stays 0.
      ''' </summary>
      Public Function ReturnIntersectionGeoCap(ByRef stageIndex As Integer, ByRef side As Integer,
                                               ByRef xPosition As Double, ByRef width As Double,
                                               ByRef useFullLength As Boolean, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef searchCode As Double, ByVal useMinimum As Boolean) As Double
         Dim result As Double
         Dim f1 As Double
         If projectInfo.UnitSystem = 1 Then
            Dim DEDEDU As Double = 1.0 / projectInfo.Offset
            f1 = BinaryResources.GetDouble(235)
         Else
            Dim DEDEDU As Double = 1.0 / projectInfo.Offset
            f1 = projectInfo.Offset
            If projectInfo.UnitSystem = BinaryResources.GetInt(16) Then
               f1 *= BinaryResources.GetDouble(236)
            End If
         End If
         Dim ixIntersection As Integer = Me.XValues.GetUpperBound(0)
         If useFullLength Then
            For index As Integer = BinaryResources.GetInt(2) To ixIntersection
               result = Me.YValues(0)
            Next
         Else
            Dim yAtX As Double
            ixIntersection = Me.XValues.GetUpperBound(0)
            ' Find_VALatX supplies yAtX at xPosition; if it fails or searchCode is negative,
            ' result stays 0. For ascending XValues, side <= 0 gets YValues(0) - yAtX and side > 0
            ' gets yAtX, and a descending array (first >= last) swaps them. Example: YValues(0)
            ' 10, yAtX 4, ascending: side 1 gives 4, side 0 gives 6.
            If GeometryHelpers.Find_VALatX(Me.XValues, Me.YValues, xPosition, yAtX, searchCode) AndAlso searchCode >= 0.0 Then
               If Not useMinimum Then
                  If Me.XValues(0) >= Me.XValues(ixIntersection) Then
                     If side <= 0 Then
                        result = yAtX
                     Else
                        result = Me.YValues(0) - yAtX
                     End If
                  Else
                     If side <= 0 Then
                        result = Me.YValues(0) - yAtX
                     Else
                        result = yAtX
                     End If
                  End If
               Else
                  ' With useMinimum, orientation and side make no difference: every branch takes
                  ' the smaller of yAtX and E2 plus the remainder YValues(0) - yAtX.
                  Dim E2 As Double
                  If Me.XValues(0) >= Me.XValues(ixIntersection) Then
                     If side <= 0 Then
                        result = Math.Min(yAtX, E2 + Me.YValues(0) - yAtX)
                     Else
                        result = Math.Min(yAtX, E2 + Me.YValues(0) - yAtX)
                     End If
                  Else
                     result = Math.Min(yAtX, E2 + Me.YValues(0) - yAtX)
                  End If
               End If
            End If
         End If

         Return result
      End Function
   End Class

   Partial Public Class PressureEnvelope

      ''' <summary>
      ''' Envelope over depth: Span scales the upper value at depth 0 and above, LowerPressure
      ''' scales the lower value from BreakDepth down, and ReturnFromDepth blends linearly in
      ''' between.
      ''' </summary>
      Public Span As Double = BinaryResources.GetDouble(101)
      Public BreakDepth As Double = BinaryResources.GetDouble(97)
      Public LowerPressure As Double = BinaryResources.GetDouble(51)

      Public Const ZeroIndex As Integer = 0
      Public Const DefaultStep As Integer = 1

      ''' <summary>
      ''' Tag names differ from field names: ReductionCoeff_XI holds Span, ReductionCoeff_XC holds
      ''' BreakDepth and ReductionCoeff_DF holds LowerPressure. ReadXML maps them back the same way,
      ''' so both sides must change together.
      ''' </summary>
      Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "MSEcoherentMethodPressureEnvelope")

         w.WriteStartElement(GENNAME)

         w.WriteAttributeString("ID", ID)

         w.WriteElementString("ReductionCoeff_XI", Me.Span)
         w.WriteElementString("ReductionCoeff_XC", Me.BreakDepth)
         w.WriteElementString("ReductionCoeff_DF", Me.LowerPressure)

         w.WriteEndElement()


      End Sub

      ''' <summary>
      ''' Tags missing from nodes keep the current field values, and unknown tags are ignored.
      ''' </summary>
      Public Sub ReadXML(ByRef nodes As Xml.XmlNodeList)
         Dim localname As String
         For Each x As Xml.XmlNode In nodes
            localname = x.LocalName
            Select Case localname
               Case "ReductionCoeff_XI"
                  Me.Span = CDbl(x.InnerText)
               Case "ReductionCoeff_XC"
                  Me.BreakDepth = CDbl(x.InnerText)
               Case "ReductionCoeff_DF"
                  Me.LowerPressure = CDbl(x.InnerText)
            End Select
         Next
      End Sub
      ''' <summary>
      ''' a1 falls linearly from 1 at depth 0 to 0 at BreakDepth. The division only runs when 0 &lt;
      ''' depth &lt; BreakDepth, so a zero or negative BreakDepth sends every positive depth to the
      ''' lower branch rather than dividing by zero.
      ''' </summary>
      Public Function ReturnFromDepth(ByRef depth As Double, ByRef upperValue As Double, ByRef lowerValue As Double) As Double
         Dim ssize As Double
         If depth <= 0.0 Then
            ssize = Me.Span * upperValue
         ElseIf depth >= Me.BreakDepth Then
            ssize = Me.LowerPressure * lowerValue
         Else
            ' Example: BreakDepth 6 and depth 3 give a1 = 0.5. With Span × upperValue = 10 and
            ' LowerPressure × lowerValue = 4, the result is 4 + 0.5 × 6 = 7.
            Dim a1 As Double = 1.0 - depth / Me.BreakDepth
            ssize = Me.LowerPressure * lowerValue + a1 * (Me.Span * upperValue - Me.LowerPressure * lowerValue)
         End If
         Return ssize
      End Function

   End Class
End Module
