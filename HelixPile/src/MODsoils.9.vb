' Reads and writes soil layers and time-history multipliers as XML, and computes at-rest earth
' pressure coefficients and friction angle estimates for intermediate geomaterials. Each writer
' opens an element named by GENNAME, writes a "Number" child holding the last index, then writes
' one child per item. Each reader empties or resets its target and rebuilds it from the "Soil" or
' "TimeHistory" children. The soil readers place each layer by its "ID" attribute, so input must
' follow the layout the writers produce.
Option Explicit On
Imports System.Xml
Imports DeepEx
Imports ClipperLib
Partial Module MODsoils

    Public Sub WriteTimeHistoriesToXML(ByRef x As XmlWriter, ByRef GENNAME As String)
        x.WriteStartElement(GENNAME)
        x.WriteAttributeString("ID", GENNAME)
        Dim I As Integer
        Dim m As Integer = TimeHistoryMultiplierStore.TimeHistoryMultipliers.Count - 1
        ' "Number" is the upper index, not the count: three multipliers write 2, and an empty
        ' store writes -1 and skips the loop.
        x.WriteElementString("Number", m)
        For I = 0 To m
            TimeHistoryMultiplierStore.TimeHistoryMultipliers(I).WriteToXML(x, I)
        Next
        x.WriteEndElement()
    End Sub

    Public Sub ReadTimeHistoriesFromXML(ByRef xL As XmlNode)
        ' Existing multipliers are discarded, and each "TimeHistory" child appends one that is
        ' filled through Last, so file order sets list order.
        TimeHistoryMultiplierStore.TimeHistoryMultipliers.Clear()
        For Each x As XmlNode In xL.ChildNodes
            Select Case x.LocalName
                Case "TimeHistory"
                    TimeHistoryMultiplierStore.TimeHistoryMultipliers.Add(New timeHistoryMultiplier)
                    TimeHistoryMultiplierStore.TimeHistoryMultipliers.Last.ReadFromXML(x)
            End Select
        Next
    End Sub

    Public Sub WriteSoilsToXML(ByRef x As XmlWriter, ByRef s() As EarthPressure.SoilLayer2, ByRef GENNAME As String)
        x.WriteStartElement(GENNAME)
        x.WriteAttributeString("ID", GENNAME)
        Dim I As Integer
        Dim m As Integer = s.GetUpperBound(0)
        x.WriteElementString("Number", m)
        For I = 0 To m
            SoilToXML(x, s(I), I)
        Next
        x.WriteEndElement()
    End Sub

    Public Sub WriteSoilsToXML(ByRef x As XmlWriter, ByRef s As List(Of EarthPressure.SoilLayer2), ByRef GENNAME As String)
        x.WriteStartElement(GENNAME)
        x.WriteAttributeString("ID", GENNAME)
        Dim I As Integer
        Dim m As Integer = s.Count - 1
        x.WriteElementString("Number", m)
        For I = 0 To m
            SoilToXML(x, s(I), I)
        Next
        x.WriteEndElement()
    End Sub

    Public Sub ReadSoilsFromXML(ByRef xL As XmlNode, ByRef S() As EarthPressure.SoilLayer2)

        S = Nothing
        Dim I As Integer
        Dim M As Integer
        For Each x As XmlNode In xL.ChildNodes
            Select Case x.LocalName
                Case "Number"
                    M = x.InnerText
                    ' "Number" must come before any "Soil" child, because the array exists only
                    ' after this ReDim; Number 2 gives slots 0 to 2.
                    ReDim S(M)
                Case "Soil"
                    I = x.Attributes("ID").InnerText
                    ReadSoilFromXML(x, S(I))
            End Select
        Next

    End Sub

    Public Sub ReadSoilsFromXML(ByRef xL As XmlNode, ByRef S As List(Of EarthPressure.SoilLayer2))

        S.Clear()
        Dim I As Integer
        Dim M As Integer
        For Each x As XmlNode In xL.ChildNodes
            Select Case x.LocalName
                Case "Number"
                    M = x.InnerText
                Case "Soil"
                    I = x.Attributes("ID").InnerText
                    ' The new layer is filled at position I, so IDs must run 0, 1, 2 in file order
                    ' for each one to reach the layer just appended.
                    S.Add(New EarthPressure.SoilLayer2)
                    ReadSoilFromXML(x, S(I))
            End Select
        Next

    End Sub

    Public Function Ko_MayneKullhawy_1982_Sands(ByRef OCR As Double, FR As Double, ByRef IsRAD As Boolean) As Double

        ' FR is passed by value, so converting it does not change the caller's angle.
        If Not IsRAD Then FR *= Math.PI / 180
        Dim Kp As Double = Rankine_Kp(FR, True)
        ' For 30° and OCR 4 the formula gives 0.5·4^0.5 = 1.0, which is then capped at the value
        ' from Rankine_Kp.
        Return Math.Min((1 - Math.Sin(FR)) * OCR ^ Math.Sin(FR), Kp)

    End Function
    Public Function Ko_nOCR(ByRef MySL As EarthPressure.SoilLayer2) As Double
        ' the soil at its own overconsolidation ratio
        Return Ko_nOCR(MySL, MySL.OCR)
    End Function

    Public Function Ko_nOCR(ByRef MySL As EarthPressure.SoilLayer2, ByRef MyOCR As Double) As Double
        ' A layer with KoNormallyConsolidated 0.5, OCR 4 and NormalisedOcr 0.5 gives 0.5·2 = 1.0.
        Ko_nOCR = MySL.KoNormallyConsolidated * MyOCR ^ MySL.NormalisedOcr
    End Function

    Public Function Estimate_IGM_FrictionAngle_FHWA_1999(ByRef N60 As Double, ByRef svi As Double,
                                                      ByRef MyI As ProjectInfoHelper.ProjectInfo2, IsDEg As Boolean) As Double

        ' ATMo scales svi and is 2.12 for UnitSystem 1 or below, converted by
        ' DetermineUnitConvertorStress otherwise.
        Dim ATMo As Double = 2.12
        If MyI.UnitSystem > 1 Then
            ATMo *= ModMain.DetermineUnitConvertorStress(1, MyI.UnitSystem)
        End If

        ' The expression gives tan φ: N60 50 with svi equal to ATMo gives (50/32.6)^0.34 ≈ 1.157,
        ' and its arctangent is about 49°.
        Estimate_IGM_FrictionAngle_FHWA_1999 = (N60 / (12.3 + 20.3 * svi / ATMo)) ^ 0.34

        Estimate_IGM_FrictionAngle_FHWA_1999 = Math.Atan(Estimate_IGM_FrictionAngle_FHWA_1999)
        If IsDEg Then Estimate_IGM_FrictionAngle_FHWA_1999 *= 180 / Math.PI

    End Function


    Public Function Estimate_IGM_Koi_FHWA_1999(ByRef N60 As Double, ByRef svi As Double, ByVal phiRAD As Double,
                                                      ByRef MyI As ProjectInfoHelper.ProjectInfo2, IsDEg As Boolean) As Double

        Dim ATMo As Double = 2.12
        If MyI.UnitSystem > 1 Then
            ATMo *= ModMain.DetermineUnitConvertorStress(1, MyI.UnitSystem)
        End If

        ' Without a positive svi, the ratio below cannot be formed, so the unscaled 1 − sin φ is
        ' returned.
        If svi <= 0 Then Return (1 - Math.Sin(phiRAD))

        ' The term 0.2·ATMo·N60/svi serves as the overconsolidation ratio, and phiRAD must be in
        ' radians.
        Return (1 - Math.Sin(phiRAD)) * (0.2 * ATMo * N60 / svi) ^ Math.Sin(phiRAD)

    End Function

    ''' <summary>
    ''' SOIL CLASS DEFINITION
    ''' </summary>
    ''' <remarks>
    '''
    ''' The Soil Class includes all Soil Properties
    '''
    ''' </remarks>

End Module
