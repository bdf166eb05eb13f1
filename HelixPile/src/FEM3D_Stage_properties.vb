''' <summary>
''' Holds the settings of one analysis stage of a 3D finite-element model: general solver controls,
''' static analysis type and iteration limits, undrained and water options, flow boundaries,
''' consolidation time and dynamic earthquake input. Most fields take their starting values from
''' BinaryResources as each instance is built, while Name and the two consolidation values start as
''' Nothing or zero. copyme, WriteToXML and ReadXML each name the carried fields one by one, so a
''' new field must be added to all three or it is lost on copy or save. WriteToXML emits one child
''' element per field inside a single wrapper element. ReadXML walks a node list and sets the field
''' whose decoded name matches each node's local name.
''' </summary>
Public Class FEM3D_Stage_properties

    Public Name As String
    'Is is user defined & there is no default value set.

#Region "General Analysis"

    'general
    'General analysis
    Public UseArcLengthControl As Boolean = CBool(BinaryResources.GetInt(0))
    Public FE_InitialSubStepIncrement As Double = BinaryResources.GetDouble(82)
    Public FE_SubStepRelativeTolerance As Double = BinaryResources.GetDouble(134)
    Public FE_resetdisps As Boolean = CBool(BinaryResources.GetInt(1))
#End Region
#Region "Static"
    'static

    Public AnalysisType As Integer = CInt(BinaryResources.GetInt(1))

    ''' <summary>
    ''' These four codes take 0 to 3, so any code added here must stay clear of 4, the value
    ''' Disconnected in FEanalysisTypeEnumn already uses.
    ''' </summary>
    Public Const Analysistype_plastic = 0
    Public Const Analysistype_Consolidation = 1
    Public Const Analysistype_strenghtReduction = 2
    Public Const Analysistype_Dynamic = 3

#Region "Plastic"

    Public Algorithm As Integer = CInt(BinaryResources.GetInt(3))

    ''' <summary>
    ''' Unlike the Const codes around them, these three and the three substepMethod_ fields below
    ''' are instance fields loaded from BinaryResources, and copyme, WriteToXML and ReadXML all
    ''' leave them out, so a copy holds freshly loaded values for them and a saved file never
    ''' carries them.
    ''' </summary>
    Public algorithm_linesearch As Integer = CInt(BinaryResources.GetInt(1))
    Public algorithm_modified As Integer = CInt(BinaryResources.GetInt(0))
    Public algorithm_krylov As Integer = CInt(BinaryResources.GetInt(3))

    Public combineAlgos As Boolean = CBool(BinaryResources.GetInt(1))


    'Substep method
    Public substepMethod As Integer = CInt(BinaryResources.GetInt(1))

    Public substepMethod_onlyDecrease As Integer = CInt(BinaryResources.GetInt(1))
    Public substepMethod_AdaptiveNonIt As Integer = CInt(BinaryResources.GetInt(0))
    Public substepMethod_AdaptiveIt As Integer = CInt(BinaryResources.GetInt(3))

    Public desired_max_it As Integer = CInt(BinaryResources.GetInt(76))
    Public desired_min_it As Integer = CInt(BinaryResources.GetInt(16))
    Public max_iterations As Integer = CInt(BinaryResources.GetInt(44))
    Public over_relaxation As Double = BinaryResources.GetDouble(9)

    'undrained and water
    Public UndrainedAnalysis As Integer = CInt(BinaryResources.GetInt(3))

    ''' <summary>
    ''' This group and the WaterAnalysis group both run from -1 to 2, with -1 named DesignSection in
    ''' each.
    ''' </summary>
    Public Const UndrainedAnalysis_DesignSection = -1
    Public Const UndrainedAnalysis_Drained = 0
    Public Const UndrainedAnalysis_Undrained = 1
    Public Const UndrainedAnalysis_Default = 2


    'water
    Public WaterAnalysis As Integer = CInt(BinaryResources.GetInt(1))

    Public Const WaterAnalysis_DesignSection = -1
    Public Const WaterAnalysis_Hydrostatic = 0
    Public Const WaterAnalysis_SteadyState = 1
    Public Const WaterAnalysis_Transient = 2

    ''' <summary>
    ''' Beside the FlowBoundary_open (0) and FlowBoundary_closed (1) codes there are only five faces
    ''' here, with no Zmax field.
    ''' </summary>
    Public FlowBoundary_Xmin As Integer = CInt(BinaryResources.GetInt(1))
    Public FlowBoundary_Xmax As Integer = CInt(BinaryResources.GetInt(1))
    Public FlowBoundary_Ymin As Integer = CInt(BinaryResources.GetInt(1))
    Public FlowBoundary_Ymax As Integer = CInt(BinaryResources.GetInt(1))
    Public FlowBoundary_Zmin As Integer = CInt(BinaryResources.GetInt(0))

    Public Const FlowBoundary_open = 0
    Public Const FlowBoundary_closed = 1
#End Region

#Region "Consolidation"

    ''' <summary>
    ''' No initializer, so both start at 0.0 until assigned or read, and copyme and WriteToXML carry
    ''' those zeros as they are.
    ''' </summary>
    Public Cons_Duration As Double
    Public Cons_timestep As Double
#End Region

#End Region
#Region "Dynamic"

    Public dynaDt As Double = BinaryResources.GetDouble(241)
    Public dynaN As Integer = CInt(BinaryResources.GetInt(45))

    ''' <summary>
    ''' It starts at -1, but copyme, WriteToXML and ReadXML all carry it like a setting, so a copy
    ''' or a reloaded stage holds the stored index rather than -1.
    ''' </summary>
    Public currentDtIndex As Integer = -1 ' this is used to store output results. In case that dt needs to be halfed.

    Public DynImport As Boolean = CBool(BinaryResources.GetInt(1))

    Public EQanalysisType As Integer = CInt(BinaryResources.GetInt(1))
    Public Const EQ_analysis_Pseuodostatic = 0
    Public Const EQ_analysis_TimeHistory = 1

    Public UseEQx As Boolean = CBool(BinaryResources.GetInt(1))
    Public UseEQz As Boolean = CBool(BinaryResources.GetInt(1))

    Public multiplyEQx As Boolean = CBool(BinaryResources.GetInt(1))
    Public multiplyEQz As Boolean = CBool(BinaryResources.GetInt(1))

    Public EQzTimeHistoryId As Integer = CInt(BinaryResources.GetInt(1))
    Public EQxTimeHistoryId As Integer = CInt(BinaryResources.GetInt(1))

#End Region
#Region "Copy Me"
    ''' <summary>
    ''' New runs every field initializer first, and the object initializer then overwrites each
    ''' listed field. The listed fields are value types or String, so the copy shares no changeable
    ''' state with the source. Fields left out of the list, such as algorithm_krylov, keep the new
    ''' instance's own loaded values.
    ''' </summary>
    Public Function copyme() As FEM3D_Stage_properties
        Return New FEM3D_Stage_properties With {
            .Name = Name,
            .UseArcLengthControl = UseArcLengthControl,
            .FE_InitialSubStepIncrement = FE_InitialSubStepIncrement,
            .FE_SubStepRelativeTolerance = FE_SubStepRelativeTolerance,
            .FE_resetdisps = FE_resetdisps,
            .AnalysisType = AnalysisType,
            .Algorithm = Algorithm,
            .combineAlgos = combineAlgos,
            .substepMethod = substepMethod,
            .desired_max_it = desired_max_it,
            .desired_min_it = desired_min_it,
            .max_iterations = max_iterations,
            .over_relaxation = over_relaxation,
            .UndrainedAnalysis = UndrainedAnalysis,
            .WaterAnalysis = WaterAnalysis,
            .FlowBoundary_Xmin = FlowBoundary_Xmin,
            .FlowBoundary_Xmax = FlowBoundary_Xmax,
            .FlowBoundary_Ymin = FlowBoundary_Ymin,
            .FlowBoundary_Ymax = FlowBoundary_Ymax,
            .FlowBoundary_Zmin = FlowBoundary_Zmin,
            .Cons_Duration = Cons_Duration,
            .Cons_timestep = Cons_timestep,
            .dynaDt = dynaDt,
            .dynaN = dynaN,
            .currentDtIndex = currentDtIndex,
            .DynImport = DynImport,
            .EQanalysisType = EQanalysisType,
            .UseEQx = UseEQx,
            .UseEQz = UseEQz,
            .multiplyEQx = multiplyEQx,
            .multiplyEQz = multiplyEQz,
            .EQzTimeHistoryId = EQzTimeHistoryId,
            .EQxTimeHistoryId = EQxTimeHistoryId}
    End Function
#End Region
#Region "Write to Xml"
    ''' <summary>
    ''' Opens one element named GENNAME carrying ID as an attribute, writes every carried field as a
    ''' child element and closes it, so the writer must already sit where an element may start. The
    ''' ByRef parameters are only read, never reassigned.
    ''' </summary>
    Public Sub WriteToXML(ByRef wn As Xml.XmlWriter, ByRef GENNAME As String, ByRef ID As String)
        wn.WriteStartElement(GENNAME)
        wn.WriteAttributeString(TextDecoder.Decode("", 59074), ID)
        wn.WriteElementString(TextDecoder.Decode("", 62697), Name)

        ' CStr of a Boolean gives True or False, which CBool in ReadXML turns back into the same
        ' value.
        wn.WriteElementString(TextDecoder.Decode("", 58024), CStr(UseArcLengthControl))
        ' CStr of a Double follows the current culture, as CDbl does when reading, so a value such
        ' as 0.5 reads back the same only under a culture with the same decimal separator.
        wn.WriteElementString(TextDecoder.Decode("", 63265), CStr(FE_InitialSubStepIncrement))
        wn.WriteElementString(TextDecoder.Decode("", 63277), CStr(FE_SubStepRelativeTolerance))
        wn.WriteElementString(TextDecoder.Decode("", 62057), CStr(FE_resetdisps))
        wn.WriteElementString(TextDecoder.Decode("", 59477), CStr(AnalysisType))
        wn.WriteElementString(TextDecoder.Decode("", 59704), CStr(Algorithm))
        wn.WriteElementString(TextDecoder.Decode("", 57374), CStr(combineAlgos))
        wn.WriteElementString(TextDecoder.Decode("", 59029), CStr(substepMethod))
        wn.WriteElementString(TextDecoder.Decode("", 61739), CStr(desired_max_it))
        wn.WriteElementString(TextDecoder.Decode("", 63523), CStr(desired_min_it))
        wn.WriteElementString(TextDecoder.Decode("", 62529), CStr(max_iterations))
        wn.WriteElementString(TextDecoder.Decode("", 60872), CStr(over_relaxation))
        wn.WriteElementString(TextDecoder.Decode("", 57592), CStr(UndrainedAnalysis))
        wn.WriteElementString(TextDecoder.Decode("", 57386), CStr(WaterAnalysis))
        wn.WriteElementString(TextDecoder.Decode("", 62280), CStr(FlowBoundary_Xmin))
        wn.WriteElementString(TextDecoder.Decode("", 57896), CStr(FlowBoundary_Xmax))
        wn.WriteElementString(TextDecoder.Decode("", 57504), CStr(FlowBoundary_Ymin))
        wn.WriteElementString(TextDecoder.Decode("", 62479), CStr(FlowBoundary_Ymax))
        wn.WriteElementString(TextDecoder.Decode("", 59280), CStr(FlowBoundary_Zmin))
        wn.WriteElementString(TextDecoder.Decode("", 58533), CStr(Cons_Duration))
        wn.WriteElementString(TextDecoder.Decode("", 59824), CStr(Cons_timestep))
        wn.WriteElementString(TextDecoder.Decode("", 63167), CStr(dynaDt))
        wn.WriteElementString(TextDecoder.Decode("", 58633), CStr(dynaN))
        ' Written even while it is still -1, so a reload restores the -1 as well.
        wn.WriteElementString(TextDecoder.Decode("", 57356), CStr(currentDtIndex))
        wn.WriteElementString(TextDecoder.Decode("", 57840), CStr(DynImport))

        wn.WriteElementString(TextDecoder.Decode("", 57655), CStr(EQanalysisType))
        wn.WriteElementString(TextDecoder.Decode("", 59695), CStr(UseEQx))

        wn.WriteElementString(TextDecoder.Decode("", 58100), CStr(UseEQz))
        wn.WriteElementString(TextDecoder.Decode("", 62613), CStr(multiplyEQx))
        wn.WriteElementString(TextDecoder.Decode("", 57978), CStr(multiplyEQz))

        wn.WriteElementString(TextDecoder.Decode("", 61019), CStr(EQzTimeHistoryId))
        wn.WriteElementString(TextDecoder.Decode("", 58235), CStr(EQxTimeHistoryId))

        wn.WriteEndElement()
    End Sub
#End Region
#Region "Read from XML"
    ''' <summary>
    ''' Nodes whose name matches no Case are skipped, fields with no matching node keep their
    ''' present values, and a repeated name leaves the last node's value. Text that fails to convert
    ''' makes CInt, CDbl or CBool throw, leaving the fields set by earlier nodes already changed.
    ''' </summary>
    Public Sub ReadXML(ByRef wn1 As Xml.XmlNodeList)
        For Each suxnode1 As Xml.XmlNode In wn1

            ' LocalName drops any namespace prefix, so prefixed and unprefixed elements match the
            ' same Case.
            Dim localnm As String = suxnode1.LocalName


            ' Select Case compares against each Case value in order and stops at the first equal
            ' one, so nodes matching late cases decode every earlier key first.
            Select Case localnm

                Case TextDecoder.Decode("", 60873)
                    ' InnerText takes all text under the node, giving an empty string for an empty
                    ' element.
                    Name = suxnode1.InnerText

                Case TextDecoder.Decode("", 57437)
                    UseArcLengthControl = CBool(suxnode1.InnerText)

                Case TextDecoder.Decode("", 59058)
                    FE_InitialSubStepIncrement = CDbl(suxnode1.InnerText)

                Case TextDecoder.Decode("", 60994)
                    FE_SubStepRelativeTolerance = CDbl(suxnode1.InnerText)

                Case TextDecoder.Decode("", 60323)
                    FE_resetdisps = CBool(suxnode1.InnerText)

                Case TextDecoder.Decode("", 58204)
                    AnalysisType = CInt(suxnode1.InnerText)

                Case TextDecoder.Decode("", 61767)
                    Algorithm = CInt(suxnode1.InnerText)

                Case TextDecoder.Decode("", 59080)
                    combineAlgos = CBool(suxnode1.InnerText)

                Case TextDecoder.Decode("", 58207)
                    substepMethod = CInt(suxnode1.InnerText)

                Case TextDecoder.Decode("", 60242)
                    ' CInt rounds fractional text to the nearest even integer, so 2.5 becomes 2
                    ' and 3.5 becomes 4, rather than failing.
                    desired_max_it = CInt(suxnode1.InnerText)

                Case TextDecoder.Decode("", 58763)
                    desired_min_it = CInt(suxnode1.InnerText)

                Case TextDecoder.Decode("", 61329)
                    max_iterations = CInt(suxnode1.InnerText)

                Case TextDecoder.Decode("", 62693)
                    over_relaxation = CDbl(suxnode1.InnerText)

                Case TextDecoder.Decode("", 60435)
                    UndrainedAnalysis = CInt(suxnode1.InnerText)

                Case TextDecoder.Decode("", 61979)
                    WaterAnalysis = CInt(suxnode1.InnerText)

                Case TextDecoder.Decode("", 59509)
                    FlowBoundary_Xmin = CInt(suxnode1.InnerText)

                Case TextDecoder.Decode("", 60001)
                    FlowBoundary_Xmax = CInt(suxnode1.InnerText)

                Case TextDecoder.Decode("", 60519)
                    FlowBoundary_Ymin = CInt(suxnode1.InnerText)
                Case TextDecoder.Decode("", 59098)
                    FlowBoundary_Ymax = CInt(suxnode1.InnerText)

                Case TextDecoder.Decode("", 60691)
                    FlowBoundary_Zmin = CInt(suxnode1.InnerText)

                Case TextDecoder.Decode("", 60124)
                    Cons_Duration = CDbl(suxnode1.InnerText)

                Case TextDecoder.Decode("", 61454)
                    Cons_timestep = CDbl(suxnode1.InnerText)

                Case TextDecoder.Decode("", 62930)
                    ' dynaDt is read with CDbl under the current culture, matching how WriteToXML
                    ' wrote it with CStr.
                    dynaDt = CDbl(suxnode1.InnerText)

                Case TextDecoder.Decode("", 59236)
                    dynaN = CInt(suxnode1.InnerText)

                Case TextDecoder.Decode("", 60724)
                    ' This restores the index as saved, including -1, so a reloaded stage does not
                    ' start over from the field's initial value.
                    currentDtIndex = CInt(suxnode1.InnerText)

                Case TextDecoder.Decode("", 58135)
                    DynImport = CBool(suxnode1.InnerText)

                Case TextDecoder.Decode("", 58388)
                    EQanalysisType = CInt(suxnode1.InnerText)

                Case TextDecoder.Decode("", 58567)
                    UseEQx = CBool(suxnode1.InnerText)

                Case TextDecoder.Decode("", 58463)
                    UseEQz = CBool(suxnode1.InnerText)

                Case TextDecoder.Decode("", 62481)
                    multiplyEQx = CBool(suxnode1.InnerText)

                Case TextDecoder.Decode("", 63450)
                    multiplyEQz = CBool(suxnode1.InnerText)

                Case TextDecoder.Decode("", 63563)
                    EQzTimeHistoryId = CInt(suxnode1.InnerText)

                Case TextDecoder.Decode("", 61247)
                    EQxTimeHistoryId = CInt(suxnode1.InnerText)
            End Select


        Next


    End Sub
#End Region

End Class

' FEM3D_Stage_properties.AnalysisType of a stage that starts a new hydrological regime; the four
' declared analysis types take 0 to 3, so it takes the next number.
Public Enum FEanalysisTypeEnumn
    Disconnected = 4
End Enum
