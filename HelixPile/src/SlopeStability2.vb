' Serializes a SlopeSearchSettings object into one XML element whose children hold the search
' settings. The caller supplies an open XmlWriter, the element name and an identifier. The sub
' opens the element, stamps the identifier on it as an attribute, and writes each setting as a
' child element. Point-valued settings go through XmlStore.WriteDpointToXML instead. It then
' closes the element. The element and attribute names come from TextDecoder.Decode calls, so the
' names in the output are set by those calls and not by the property names.
Imports System.Xml

Partial Module SlopeStability2

#Region "SerializeLEM"

    ''' <summary>
    ''' Writes one self-contained element: everything up to WriteEndElement nests inside ChildName.
    ''' The writer must be in a state that accepts a new element, such as inside an open parent;
    ''' otherwise XmlWriter throws InvalidOperationException. All parameters are ByRef, but none is
    ''' reassigned in this sub.
    ''' </summary>
    Public Sub WriteSlopeSearchToXML(ByRef writer As XmlWriter, ByRef Input As SlopeSearchSettings, ByRef ChildName As String, ByRef Id As String)
        writer.WriteStartElement(ChildName)
        ' The attribute has to come directly after WriteStartElement. XmlWriter rejects attributes
        ' once the element's content has started, so moving this line below any WriteElementString
        ' call would throw.
        writer.WriteAttributeString(TextDecoder.Decode("", 59865), Id)
        ' WriteElementString takes a String, so numeric and Boolean properties rely on Visual
        ' Basic's implicit conversion to text. Doubles are formatted with the current culture, so
        ' 0.5 may be written as 0,5 where the decimal separator is a comma. Booleans are written
        ' as True or False.
        writer.WriteElementString(TextDecoder.Decode("", 59663), Input.Type)
        writer.WriteElementString(TextDecoder.Decode("", 59928), Input.nIter)
        writer.WriteElementString(TextDecoder.Decode("", 58159), Input.Tolerance)
        writer.WriteElementString(TextDecoder.Decode("", 62775), Input.LeftX)
        writer.WriteElementString(TextDecoder.Decode("", 57971), Input.RightX)
        writer.WriteElementString(TextDecoder.Decode("", 62608), Input.XSteps)
        writer.WriteElementString(TextDecoder.Decode("", 61984), Input.TopY)
        writer.WriteElementString(TextDecoder.Decode("", 62031), Input.BottomY)
        writer.WriteElementString(TextDecoder.Decode("", 59477), Input.YSteps)
        writer.WriteElementString(TextDecoder.Decode("", 63224), Input.Rotation)
        writer.WriteElementString(TextDecoder.Decode("", 57633), Input.CenterX)
        writer.WriteElementString(TextDecoder.Decode("", 62433), Input.CenterY)
        writer.WriteElementString(TextDecoder.Decode("", 62182), Input.DeltaX)
        writer.WriteElementString(TextDecoder.Decode("", 58421), Input.DeltaZ)
        writer.WriteElementString(TextDecoder.Decode("", 60270), Input.CenterSearchMethod)
        writer.WriteElementString(TextDecoder.Decode("", 60668), Input.UseUserSurface)
        writer.WriteElementString(TextDecoder.Decode("", 59293), Input.UseExactRadius)

        ' The order of these calls fixes the order of the child elements in the output. Any code
        ' that reads this element by position depends on that order staying as it is.
        writer.WriteElementString(TextDecoder.Decode("", 62457), Input.R_StartType)
        writer.WriteElementString(TextDecoder.Decode("", 57351), Input.Rs_FromBot)
        writer.WriteElementString(TextDecoder.Decode("", 61820), Input.Rs_FromSub)
        writer.WriteElementString(TextDecoder.Decode("", 59478), Input.R_Start)
        writer.WriteElementString(TextDecoder.Decode("", 62532), Input.R_FinType)
        writer.WriteElementString(TextDecoder.Decode("", 57914), Input.Rf_StrP)
        writer.WriteElementString(TextDecoder.Decode("", 63255), Input.FinishRadiusEL)
        writer.WriteElementString(TextDecoder.Decode("", 59982), Input.FinishRadius)
        writer.WriteElementString(TextDecoder.Decode("", 59282), Input.RadiusCount)

        writer.WriteElementString(TextDecoder.Decode("", 62349), Input.UseRadiiPoints)
        ' Point settings are delegated with the same writer. Because ChildName is still open at
        ' this point, whatever WriteDpointToXML writes nests inside it. Both radius points pass
        ' the same second decoded name, so only the first name tells them apart.
        XmlStore.WriteDpointToXML(writer, Input.RPstart, TextDecoder.Decode("", 60456), TextDecoder.Decode("", 62988))
        XmlStore.WriteDpointToXML(writer, Input.RPfinish, TextDecoder.Decode("", 58114), TextDecoder.Decode("", 62988))

        ' Each property is written without any branch. Companion values are therefore serialized
        ' even when their controlling flag is False, and reading code cannot rely on an element
        ' being absent to mean that a feature is off.
        writer.WriteElementString(TextDecoder.Decode("", 62209), Input.IncludeAct)
        writer.WriteElementString(TextDecoder.Decode("", 61599), Input.IncludePas)
        writer.WriteElementString(TextDecoder.Decode("", 61165), Input.A_act)
        writer.WriteElementString(TextDecoder.Decode("", 58871), Input.PassiveArea)
        writer.WriteElementString(TextDecoder.Decode("", 60615), Input.Sweep_Act)
        writer.WriteElementString(TextDecoder.Decode("", 60437), Input.Sweep_Pas)
        writer.WriteElementString(TextDecoder.Decode("", 61467), Input.Sweep_ActUse)
        writer.WriteElementString(TextDecoder.Decode("", 60292), Input.Sweep_PasUse)
        writer.WriteElementString(TextDecoder.Decode("", 60756), Input.Sweep_ActN)
        writer.WriteElementString(TextDecoder.Decode("", 61890), Input.Sweep_PasN)
        writer.WriteElementString(TextDecoder.Decode("", 61750), Input.VER_Type)
        writer.WriteElementString(TextDecoder.Decode("", 61311), Input.VER_Ndiv)
        writer.WriteElementString(TextDecoder.Decode("", 63397), Input.SUP_Type)

        writer.WriteElementString(TextDecoder.Decode("", 59190), Input.UseWallShear)
        writer.WriteElementString(TextDecoder.Decode("", 61258), Input.UseWallVult)
        writer.WriteElementString(TextDecoder.Decode("", 61641), Input.SliceWidth)
        writer.WriteElementString(TextDecoder.Decode("", 62488), Input.nMIN)
        writer.WriteElementString(TextDecoder.Decode("", 63502), Input.L3D_Type)
        writer.WriteElementString(TextDecoder.Decode("", 63284), Input.L3D_Ymin)
        writer.WriteElementString(TextDecoder.Decode("", 59639), Input.L3D_Yplus)

        writer.WriteElementString(TextDecoder.Decode("", 60270), Input.CenterSearchMethod)
        writer.WriteElementString(TextDecoder.Decode("", 60305), Input.UseSingleRadius)
        writer.WriteElementString(TextDecoder.Decode("", 62616), Input.rSingle)

        writer.WriteElementString(TextDecoder.Decode("", 61072), Input.Option_IncreaseBaseShearDueToTiebacks)

        writer.WriteElementString(TextDecoder.Decode("", 58257), Input.MP_mEXP)
        writer.WriteElementString(TextDecoder.Decode("", 63628), Input.MP_vEXP)
        writer.WriteElementString(TextDecoder.Decode("", 63457), Input.MP_FSinitial)
        writer.WriteElementString(TextDecoder.Decode("", 58638), Input.MP_LamdaZero)
        writer.WriteElementString(TextDecoder.Decode("", 59173), Input.MP_ApplyForceCorrectionsForNails)

        writer.WriteElementString(TextDecoder.Decode("", 58495), Input.UseTensionCrack)
        writer.WriteElementString(TextDecoder.Decode("", 61386), Input.Crack_FillWithWater)
        writer.WriteElementString(TextDecoder.Decode("", 61954), Input.Crack_Depth)
        writer.WriteElementString(TextDecoder.Decode("", 62255), Input.Crack_Auto)
        writer.WriteElementString(TextDecoder.Decode("", 59276), Input.UseBlockAnalysis)
        ' Unlike the two radius points above, the block start and end points each pass their own
        ' second decoded name as well as their own first name.
        XmlStore.WriteDpointToXML(writer, Input.BlockPointStart, TextDecoder.Decode("", 63125), TextDecoder.Decode("", 62009))
        XmlStore.WriteDpointToXML(writer, Input.BlockPointEnd, TextDecoder.Decode("", 58285), TextDecoder.Decode("", 62178))

        writer.WriteElementString(TextDecoder.Decode("", 58872), Input.BL_Ndiv)

        writer.WriteElementString(TextDecoder.Decode("", 61395), Input.UseCustomSoilCode)
        writer.WriteElementString(TextDecoder.Decode("", 60672), Input.SoilCode_Index)
        writer.WriteElementString(TextDecoder.Decode("", 61438), Input.SoilCode_Case)
        writer.WriteElementString(TextDecoder.Decode("", 60696), Input.SoilNails_CalculateMobilizationFromIteration)
        writer.WriteElementString(TextDecoder.Decode("", 58011), Input.SoilNails_MobilizationInteractionFactor)
        writer.WriteElementString(TextDecoder.Decode("", 58462), Input.SoilsNails_MinMobilizationFactor)
        ' The automatic search settings are written as one run of elements, interleaved with
        ' nothing else. Their relative order here is the only grouping the output carries, since
        ' no wrapper element is opened around them.
        writer.WriteElementString(TextDecoder.Decode("", 62970), Input.AUTO_Use)
        writer.WriteElementString(TextDecoder.Decode("", 61921), Input.AUTO_DXi)
        writer.WriteElementString(TextDecoder.Decode("", 58031), Input.AUTO_DYi)
        writer.WriteElementString(TextDecoder.Decode("", 62716), Input.AUTO_nP)
        writer.WriteElementString(TextDecoder.Decode("", 63639), Input.AUTO_XLmin)
        writer.WriteElementString(TextDecoder.Decode("", 63052), Input.AUTO_XLmax)
        writer.WriteElementString(TextDecoder.Decode("", 57480), Input.AUTO_XRmin)
        writer.WriteElementString(TextDecoder.Decode("", 58394), Input.AUTO_XRmax)
        writer.WriteElementString(TextDecoder.Decode("", 61878), Input.AUTO_MaxIter)

        writer.WriteElementString(TextDecoder.Decode("", 60224), Input.AUTO_MultiSurface)
        writer.WriteElementString(TextDecoder.Decode("", 62198), Input.AUTO_MultiThread)

        ' Tolerance values go through the same culture-sensitive conversion as every other Double
        ' here. A value is written in whatever precision that default conversion yields, with no
        ' explicit format applied.
        writer.WriteElementString(TextDecoder.Decode("", 59975), Input.ForceTolerance)
        writer.WriteElementString(TextDecoder.Decode("", 63450), Input.ExamineForceTol)

        writer.WriteElementString(TextDecoder.Decode("", 60499), Input.UseFactorForTiebackShear)
        writer.WriteElementString(TextDecoder.Decode("", 58798), Input.FactorTiebackShear)
        writer.WriteElementString(TextDecoder.Decode("", 59220), Input.IgnoreTiebackNormalAtWall)

        writer.WriteElementString(TextDecoder.Decode("", 63534), Input.UseAvailableNailShearMethod)
        writer.WriteElementString(TextDecoder.Decode("", 59796), Input.LimitNegativeAngle)
        writer.WriteElementString(TextDecoder.Decode("", 63000), Input.NegAngLim)
        writer.WriteElementString(TextDecoder.Decode("", 62195), Input.ForceUltimateWallShear)
        writer.WriteElementString(TextDecoder.Decode("", 61475), Input.UseWavePressures)
        writer.WriteElementString(TextDecoder.Decode("", 58775), Input.UseRu)
        writer.WriteElementString(TextDecoder.Decode("", 58369), Input.Ru)

        writer.WriteElementString(TextDecoder.Decode("", 62732), Input.LimitAngleSmall)
        writer.WriteElementString(TextDecoder.Decode("", 58421), Input.PosAngLim)

        writer.WriteElementString(TextDecoder.Decode("", 62182), Input.HoekBrownMode)

        ' The remaining settings continue the flat list of children directly under ChildName,
        ' again with no nesting and no conditional writes.
        writer.WriteElementString(TextDecoder.Decode("", 57621), Input.SOILREINF_TYPE)
        writer.WriteElementString(TextDecoder.Decode("", 61202), Input.AngleConstraintsEnabled)
        writer.WriteElementString(TextDecoder.Decode("", 62094), Input.MinAngle)
        writer.WriteElementString(TextDecoder.Decode("", 62466), Input.MaxAngle)
        writer.WriteElementString(TextDecoder.Decode("", 59169), Input.AutoSearchAlgorithm)
        writer.WriteElementString(TextDecoder.Decode("", 59275), Input.UseSoftLayerExploration)
        writer.WriteElementString(TextDecoder.Decode("", 60155), Input.UseWavePressuresOnSurface)
        writer.WriteElementString(TextDecoder.Decode("", 59453), Input.WaveSurfaceAdjustmentFactor)
        writer.WriteElementString(TextDecoder.Decode("", 61590), Input.DrivingSideMode)
        ' Closes ChildName. Without this call the element would stay open, so later writes by the
        ' caller would nest inside it, or the document would be left unterminated. Afterwards the
        ' writer is positioned to accept a sibling element.
        writer.WriteEndElement()
    End Sub

#End Region

End Module
