Module TunnelStages
''' <summary>
'''parameters and outcome of the TBM load simulation
''' </summary>
''' <remarks></remarks>
Public Class ConstructionStage
    ''' <summary>
    ''' Name of the TBM configuration
    ''' </summary>
    ''' <remarks></remarks>
    Public Name As String
    ''' <summary>
    ''' the unique identifier of this TBM configurations
    ''' </summary>
    ''' <remarks></remarks>
    Public TAG As String
    ''' <summary>
    ''' Dimensions of the segment lining
    ''' </summary>
    ''' <remarks></remarks>
    Public Geometry As New TunnelData.TunnelModel
    ''' <summary>
    ''' Specification of each individual/seperate tunnel installation phases at different stages
    ''' </summary>
    ''' <remarks></remarks>
    Public Segments As New List(Of SupportElements.SupportElement)
    ''' <summary>
    ''' The number of main TBM installation stages that are part of this shield type
    ''' </summary>
    ''' <remarks></remarks>
    Public Nstages As Integer = 1
    ''' <summary>
    ''' the mechanicdal settings for the installation of the TBM
    ''' </summary>
    ''' <remarks></remarks>
    Public Settings As New TbmSettings
    ''' <summary>
    ''' the counter will increment with 1, for different tags
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared TagCounter As Integer = -1

    Public Sub New()

    End Sub


    Public Sub New(Assignnewtag As Boolean)

        If Assignnewtag Then
            TAG = GetNextTag()
        End If
    End Sub
    ''' <summary>
    ''' get the next unique tag
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetNextTag() As String
        TagCounter += 1
        Return "TBM" & TagCounter
    End Function

    ''' <summary>
    '''get the right TBM form the list, based on the unique TAG
    ''' </summary>
    ''' <param name="TAG"></param>
    ''' <param name="list"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ReturnBasedOnTag(ByRef TAG As String, ByRef list As List(Of ConstructionStage)) As ConstructionStage
        For Each ss In list
            If ss.TAG = TAG Then
                Return ss
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' get the index of the right TBM form the list, based on the unique TAG
    ''' </summary>
    ''' <param name="TAG"></param>
    ''' <param name="list"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ReturnIndexBasedOnTag(ByRef TAG As String, ByRef list As List(Of ConstructionStage)) As Integer
        Dim cnt As Integer = -1
        For Each ss In list
            cnt += 1
            If ss.TAG = TAG Then
                Return cnt
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' write to xml  file
    ''' </summary>
    ''' <param name="w"></param>
    ''' <param name="ID"></param>
    ''' <remarks></remarks>
    Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)
        w.WriteStartElement("TBMLoad")
        w.WriteAttributeString("listno ", ID)
        w.WriteElementString("Name", Me.Name)
        w.WriteElementString("TAG", Me.TAG)
        w.WriteElementString("Nstages", Me.Nstages)
        If Me.Geometry IsNot Nothing Then
            Me.Geometry.WriteToXML(w, "TBM_Cylindrical_BasisFEM_Shield")
        End If

        If Me.Segments IsNot Nothing Then
            SupportElements.SupportElement.WriteElementsToXML(w, Me.Segments, "Installationphases")
        End If
        Me.Settings.WriteToXML(w, "TBM3DFEMsettings", "TBM3DFEMsettings")

        w.WriteEndElement()
    End Sub

    ''' <summary>
    ''' read from xml  file
    ''' </summary>
    ''' <param name="Nodes"></param>
    ''' <remarks></remarks>
    Public Sub ReadXML(ByRef Nodes As Xml.XmlNodeList)
        For Each nd As Xml.XmlNode In Nodes
            Select Case nd.LocalName
                Case "Name"
                    Me.Name = nd.InnerText
                Case "TAG"
                    Me.TAG = nd.InnerText
                Case "Nstages"
                    Me.Nstages = nd.InnerText
                Case "Installationphases"


                    Call SupportElements.SupportElement.ReadXMLlist(nd.ChildNodes, Me.Segments)

                Case "TBM_Cylindrical_BasisFEM_Shield"
                    Me.Geometry = New TunnelData.TunnelModel
                    Me.Geometry.ReadXML(nd.ChildNodes)
                Case "TBM3DFEMsettings"
                    Me.Settings.Readxml(nd.ChildNodes)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' write a list of constructionstages to an XML file
    ''' </summary>
    ''' <param name="w"></param>
    ''' <param name="list">the list of stages that will be written</param>
    ''' <param name="Id">The attribute name</param>
    ''' <remarks></remarks>
    Public Shared Sub WriteListToXML(ByRef w As Xml.XmlWriter, ByRef list As List(Of ConstructionStage), Optional ByRef Id As String = "TunnelInstallTemplates")
        w.WriteStartElement(Id)

        w.WriteAttributeString("Number of TBMLoads ", list.Count)

        Dim cnt As Integer = -1

        w.WriteElementString("Tagcounter", ConstructionStage.TagCounter)
        For Each l As ConstructionStage In list
            cnt += 1
            l.WriteToXML(w, cnt)
        Next

        w.WriteEndElement()
    End Sub
    ''' <summary>
    ''' read of a list of construction stages from an XML file
    ''' </summary>
    ''' <param name="Nodes"></param>
    ''' <param name="list">the inputlist</param>
    ''' <remarks></remarks>
    Public Shared Sub ReadListFromXML(ByRef Nodes As Xml.XmlNodeList, ByRef list As List(Of ConstructionStage))
        list.Clear()
        For Each Nd As Xml.XmlNode In Nodes

            Select Case Nd.LocalName
                Case "Tagcounter"
                    TagCounter = Nd.InnerText
                Case "TBMLoad"
                    Dim S As New ConstructionStage()
                    S.ReadXML(Nd.ChildNodes)

                    list.Add(S)

            End Select
        Next
    End Sub
    ''' <summary>
    ''' make a copy from everthing (objects will be copied)
    ''' </summary>
    ''' <param name="copyTAG"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Clone(ByVal copyTAG As Boolean) As ConstructionStage
        Dim cc As New ConstructionStage()
        cc.Name = Me.Name
        If copyTAG Then
            cc.TAG = Me.TAG
        End If


        cc.Geometry = Me.Geometry.Clone(False)

        For Each cs As SupportElements.SupportElement In Segments
            Dim d As New SupportElements.SupportElement
            cs.CopyTo(d, False)
            cc.Segments.Add(d)
        Next

        cc.Nstages = Me.Nstages
        cc.Settings = Me.Settings.Clone

        Return cc
    End Function


    ''' <summary>
    ''' Modify all units
    ''' </summary>
    ''' <param name="u"></param>
    ''' <param name="DoRound"></param>
    ''' <remarks></remarks>
    Public Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion, ByVal DoRound As Boolean)
        If Geometry IsNot Nothing Then
            Geometry.ModifyUnits(u, DoRound)
        End If
        For Each Ph As SupportElements.SupportElement In Segments
            Ph.ModifyUnits(u, DoRound, False, False)
        Next

        If Settings IsNot Nothing Then
            Settings.ModifyUnits(u, DoRound)
        End If

    End Sub


End Class
''' <summary>
'''mechanical settings of the TBM 3D FE model
''' </summary>
''' <remarks></remarks>
Public Class TbmSettings

#Region "Soil Loss."

    ''' <summary>
    '''switch for different methods to calculate soil loss (see next constants)
    ''' </summary>
    ''' <remarks></remarks>
    Public SoilLossMode As Integer = 0
    ''' <summary>
    ''' Beta-coefficients after Selig and Wong (2000) or constant
    ''' </summary>
    ''' <remarks></remarks>
    Public Const SoilLossModeFirst As Integer = 0
    ''' <summary>
    '''use (user input) lin increase of grooundloss with depth as prescribed in SoilLossBetaTop And SoilLossBoaBottom
    ''' </summary>
    ''' <remarks></remarks>
    Public Const SoilLossModeSecond As Integer = 1
    ''' <summary>
    ''' constant soil loss
    ''' </summary>
    ''' <remarks></remarks>
    Public Const SoilLossModeThird As Integer = 2
    ''' <summary>
    ''' use Beta-coefficients after Chehade and Shahrour (2008)
    ''' </summary>
    ''' <remarks></remarks>
    Public Const SoilLossModeFourth As Integer = 3

    ''' <summary>
    '''Soilloss expressed as percentage of DeltaSigma (cus for TBM)
    ''' </summary>
    ''' <remarks></remarks>
    Public SoilLossPercentTop As Double = 0.09
    ''' <summary>
    ''' Soilloss expressed as percentage of DeltaSigma (cus for TBM)
    ''' </summary>
    ''' <remarks></remarks>
    Public SoilLossPercentBottom As Double = 0.09

#End Region

    ''' <summary>
    '''Facepressure mode for TBM
    ''' </summary>
    ''' <remarks></remarks>
    Public FacePressureMode As Integer = 0
    ''' <summary>
    '''No Facepressure specified
    ''' </summary>
    ''' <remarks></remarks>
    Public Const FacePressureModeFirst As Integer = 0
    ''' <summary>
    '''Facepressure as absolute values defined at top and increasing with tunnel diepth
    ''' </summary>
    ''' <remarks></remarks>
    Public Const FacePressureModeSecond As Integer = 1
    ''' <summary>
    '''Facepressure defined in terms or ratio with effective vertical stress
    ''' </summary>
    ''' <remarks></remarks>
    Public Const FacePressureModeThird As Integer = 2

    ''' <summary>
    ''' The top value for the facepressure (i.e. absolute force per meter2)
    ''' </summary>
    ''' <remarks></remarks>
    Public FacePressureTop As Double = 0.8
    ''' <summary>
    ''' The linear increase of face pressure
    ''' </summary>
    ''' <remarks></remarks>
    Public FacePressureIncrease As Double = 0.8
    ''' <summary>
    ''' The nubmer of rectengular segments or rectengular baremhead element (shell element) that are used to simulate the effect of a TBM shield
    ''' </summary>
    ''' <remarks></remarks>
    Public NumberOfSegmentsForTMBshield As Integer = 2

    ''' <summary>
    ''' mode for the calculation of the wall pressure.
    ''' </summary>
    ''' <remarks></remarks>
    Public WallpressureMode As Integer = -1
    ''' <summary>
    ''' The top value for the wall pressure
    ''' </summary>
    ''' <remarks></remarks>
    Public WallPressureTop As Double = 0.8
    ''' <summary>
    ''' The increase of wall preesure per meter depth
    ''' </summary>
    ''' <remarks></remarks>
    Public WallPressureIncrease As Double = 0.8

    ''' <summary>
    ''' make a copy from everthing (objects will be copied)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Clone() As TbmSettings
        Return New TbmSettings With {
            .SoilLossMode = Me.SoilLossMode,
            .FacePressureMode = Me.FacePressureMode,
            .FacePressureTop = Me.FacePressureTop,
            .FacePressureIncrease = Me.FacePressureIncrease,
            .WallpressureMode = Me.WallpressureMode,
            .WallPressureTop = Me.WallPressureTop,
            .WallPressureIncrease = Me.WallPressureIncrease,
            .SoilLossPercentBottom = Me.SoilLossPercentBottom,
            .SoilLossPercentTop = Me.SoilLossPercentTop,
            .NumberOfSegmentsForTMBshield = Me.NumberOfSegmentsForTMBshield
            }
    End Function

    ''' <summary>
    ''' write to xml
    ''' </summary>
    ''' <param name="w"></param>
    ''' <param name="ID"></param>
    ''' <param name="GENNAME"></param>
    ''' <remarks></remarks>
    Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "TBM3DFEMsettings")
        w.WriteStartElement(GENNAME)
        w.WriteAttributeString("listno ", ID)

        w.WriteElementString("SoilLossMode", Me.SoilLossMode)
        w.WriteElementString("SoilLossPercentBottom", Me.SoilLossPercentBottom)
        w.WriteElementString("SoilLossPercentTop", Me.SoilLossPercentTop)

        w.WriteElementString("FacePressureMode", Me.FacePressureMode)
        w.WriteElementString("FacePressureTop", Me.FacePressureTop)
        w.WriteElementString("FacePressureIncrease", Me.FacePressureIncrease)

        w.WriteElementString("WallpressureMode", Me.WallpressureMode)
        w.WriteElementString("WallPressureTop", Me.WallPressureTop)
        w.WriteElementString("WallPressureIncrease", Me.WallPressureIncrease)

        w.WriteElementString("NumberOfSegmentsForTMBshield", Me.NumberOfSegmentsForTMBshield)

        w.WriteEndElement()
    End Sub
    ''' <summary>
    ''' read from xml
    ''' </summary>
    ''' <param name="Nodes"></param>
    ''' <remarks></remarks>
    Public Sub Readxml(ByRef Nodes As Xml.XmlNodeList)
        For Each nd As Xml.XmlNode In Nodes
            Select Case nd.LocalName

                Case "SoilLossMode"
                    Me.SoilLossMode = nd.InnerText

                Case "SoilLossPercentBottom"
                    Me.SoilLossPercentBottom = nd.InnerText
                Case "SoilLossPercentTop"
                    Me.SoilLossPercentTop = nd.InnerText
                Case "FacePressureMode"
                    Me.FacePressureMode = nd.InnerText
                Case "FacePressureTop"
                    Me.FacePressureTop = nd.InnerText
                Case "FacePressureIncrease"
                    Me.FacePressureIncrease = nd.InnerText
                Case "WallpressureMode"
                    Me.WallpressureMode = nd.InnerText
                Case "WallPressureTop"
                    Me.WallPressureTop = nd.InnerText
                Case "WallPressureIncrease"
                    Me.WallPressureIncrease = nd.InnerText
                Case "NumberOfSegmentsForTMBshield"
                    Me.NumberOfSegmentsForTMBshield = nd.InnerText
            End Select
        Next
    End Sub
    ''' <summary>
    ''' modify the units
    ''' </summary>
    ''' <param name="u"></param>
    ''' <param name="DoRound"></param>
    ''' <remarks></remarks>
    Public Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion, ByVal DoRound As Boolean)
        Me.FacePressureTop *= u.SectionModulus
        Me.WallPressureTop *= u.SectionModulus
        ' L per m2, so different scale than DeltaSigma
        Me.FacePressureIncrease *= (u.SectionModulus / u.L)
        Me.WallPressureIncrease *= (u.SectionModulus / u.L)

        If DoRound Then
            Me.FacePressureTop = Math.Round(Me.FacePressureTop, u.o)
            Me.WallPressureTop = Math.Round(Me.WallPressureTop, u.o)
            Me.FacePressureIncrease = Math.Round(Me.FacePressureIncrease, u.o)
            Me.WallPressureIncrease = Math.Round(Me.WallPressureIncrease, u.o)
        End If
    End Sub

End Class
End Module
