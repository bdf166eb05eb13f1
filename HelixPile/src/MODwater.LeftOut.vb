''' <summary>
''' Holds the water settings of a construction stage and a ground water record. GroundWaterStageData
''' keeps the stage's water elevations, the pressure mode (hydrostatic or user defined), flags for
''' lining, pore pressure lines, tides and flood loads, and a user surface line. CopyTo copies the
''' levels, and on request the flags through CopyMethods and the surface. WriteToXML stores the
''' fields as child elements of one element tagged with an ID, and ReadFromXML reads those children
''' back by name. GroundWater groups X, Y, g and the left and right path shapes.
''' </summary>
Module MODwater

    Public Class GroundWaterStageData
        Public Z As Double 'ground water elevation (ft/m)
        Public Type As Integer
        Public Zexc As Double 'sea level for flood
        Public Dexc As Double 'water depth during exceptional event
        Public Mode As Integer = 1
        Public Const Mode_Hydrostatic As Integer = 1
        Public Const Mode_User As Integer = 4

        Public UseLining As Boolean
        Public UpdatePressures As Boolean
        ''' <summary>
        ''' Created with the object, so CopyTo, WriteToXML and ReadFromXML all start with a surface
        ''' to work on.
        ''' </summary>
        Public CustomSurface As New SurfaceLine(" ")
        Public UseCustomSurface As Boolean
        Public ConstantHead As Boolean
        Public UsePorePressureLines As Boolean

        Public IsTidal As Boolean
        Public WavesAreFloodLoads As Boolean = False
        Public WaterFlowAreFloodLoads As Boolean = True

        ''' <summary>
        ''' The levels are always copied, but the flags and the surface only when their options are
        ''' True, so passing False twice changes just Z, Zexc and Dexc.
        ''' </summary>
        Sub CopyTo(ByRef W As GroundWaterStageData, Optional OptCopyMethods As Boolean = True, Optional OptCopyCustomSurface As Boolean = True)
            W.Z = Z
            W.Zexc = Zexc
            W.Dexc = Dexc
            If OptCopyMethods Then
                CopyMethods(W)
            End If
            If OptCopyCustomSurface Then
                If CustomSurface IsNot Nothing Then
                    ' W.CustomSurface keeps its own object, which is handed to SurfaceLine.Copy
                    ' with this surface as the source.
                    CustomSurface.Copy(CustomSurface, W.CustomSurface)
                End If
            End If

        End Sub
        Sub CopyMethods(ByRef W As GroundWaterStageData)
            W.Mode = Mode

            W.UseLining = UseLining
            W.UpdatePressures = UpdatePressures
            W.UseCustomSurface = UseCustomSurface
            W.UsePorePressureLines = UsePorePressureLines
            W.IsTidal = IsTidal
            W.WavesAreFloodLoads = WavesAreFloodLoads
            W.WaterFlowAreFloodLoads = WaterFlowAreFloodLoads
        End Sub

        Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef GENNAME As String, ByRef ID As String)
            w.WriteStartElement(GENNAME) : w.WriteAttributeString("ID", ID)

            ' Visual Basic's implicit conversion turns these values into text in the current
            ' culture, and ReadFromXML's conversion reverses it.
            w.WriteElementString("Z", Z)
            w.WriteElementString("Type", Type)
            w.WriteElementString("Zexc", Zexc)
            w.WriteElementString("Dexc", Dexc)
            w.WriteElementString("Mode", Mode)

            w.WriteElementString("UseLining", UseLining)
            w.WriteElementString("UpdatePressures", UpdatePressures)
            If CustomSurface IsNot Nothing Then
                ' Written only when a surface exists; without this element, ReadFromXML leaves the
                ' reader's surface as it was.
                CustomSurface.WriteToXML(w, "user", "CustomSurface")
            End If
            w.WriteElementString("UseCustomSurface", UseCustomSurface)
            w.WriteElementString("ConstantHead", ConstantHead)
            w.WriteElementString("UsePorePressureLines", UsePorePressureLines)
            w.WriteElementString("IsTidal", IsTidal)
            w.WriteElementString("WavesAreFloodLoads", WavesAreFloodLoads)
            w.WriteElementString("WaterFlowAreFloodLoads", WaterFlowAreFloodLoads)

            w.WriteEndElement()

        End Sub
        Sub ReadFromXML(ByRef wl As Xml.XmlNodeList)
            Dim PRP As Xml.XmlNode
            ' Each child is matched by LocalName. Unknown names are skipped, and missing ones keep
            ' their current or default values, such as Mode 1. Text that does not convert to the
            ' field's type throws an exception.
            For Each PRP In wl
                Select Case PRP.LocalName
                    Case "Z" : Z = PRP.InnerText
                    Case "Type" : Type = PRP.InnerText
                    Case "Zexc" : Zexc = PRP.InnerText
                    Case "Dexc" : Dexc = PRP.InnerText
                    Case "Mode" : Mode = PRP.InnerText


                    Case "UseLining" : UseLining = PRP.InnerText
                    Case "UpdatePressures" : UpdatePressures = PRP.InnerText

                    Case "CustomSurface" : CustomSurface.ReadFromXML(PRP)
                    Case "UseCustomSurface" : UseCustomSurface = PRP.InnerText
                    Case "ConstantHead" : ConstantHead = PRP.InnerText
                    Case "UsePorePressureLines" : UsePorePressureLines = PRP.InnerText
                    Case "IsTidal" : IsTidal = PRP.InnerText
                    Case "WavesAreFloodLoads" : WavesAreFloodLoads = PRP.InnerText
                    Case "WaterFlowAreFloodLoads" : WaterFlowAreFloodLoads = PRP.InnerText
                End Select
            Next PRP
        End Sub

        ''' <summary>
        ''' Any Mode other than Mode_User, for example 2, is described as Hydrostatic.
        ''' </summary>
        Function ReturnModeDescription() As String
            If Mode = Mode_User Then
                Return "User defined water pressures"
            End If
            Return "Hydrostatic"

        End Function
    End Class

    Public Structure GroundWater
        Public X As Double
        Public Y As Double
        Public g As Double
        Public Vary As Boolean
        Public DetectPathL As PathDetection.PathShape
        Public DetectPathR As PathDetection.PathShape
        Public OptionDewaterOnBothSides As Boolean
        Public AllowFlowThroughWall As Boolean
    End Structure

End Module
