''' <summary>
''' Holds the downdrag options for a pile analysis: the analysis mode, whether the neutral zone is
''' given by elevation or by depth, the settlement source, and a list of settlement data points.
''' Clone gives an independent copy, including new point objects. WriteToXML and ReadFromXML store
''' the settings as one element per field. ModifyUnits rescales lengths and the point coordinates in
''' place when the unit system changes.
''' </summary>
Module MOD_DownDrag
    Class DownDragAnalysisSettings
        Public ANALYSIS_TYPE As Integer
        Public Const ANALYSIS_INGORED As Integer = 0
        Public Const ANALYSIS_ASSUMED_NEUTRAL_ZONE As Integer = 1
        Public Const ANALYSIS_UNIFIED_METHOD_FELLENIUS As Integer = 2

        Public NeutralZoneDefinition As Integer ' 0 for Elevation, 1=Depth
        Public Const NeutralZone_Elevation As Integer = 0
        Public Const NeutralZone_Depth As Integer = 1
        Public EL As Double
        Public Depth As Double

        Public SettlementApproach As Integer
        Public Const SettlementApproach_UserDefined As Integer = 0
        Public Const SettlementApproach_DesignSectionCalculated As Integer = 1
        Public DP As New List(Of GraphDrawing2.DataPoint)

        Public InitialDepth As Double
        Public TOL As Double = 5
        Function Clone() As DownDragAnalysisSettings
            Dim DD As New DownDragAnalysisSettings
            DD.ANALYSIS_TYPE = Me.ANALYSIS_TYPE
            DD.NeutralZoneDefinition = Me.NeutralZoneDefinition
            DD.EL = Me.EL
            DD.Depth = Me.Depth
            DD.SettlementApproach = Me.SettlementApproach 
            DD.InitialDepth = Me.InitialDepth
            DD.TOL = Me.TOL 
            ' New DataPoint objects are created because ModifyUnits changes points in place.
            ' Sharing them would rescale the original's curve together with the clone's.
            For Each p1 In Me.DP
                DD.DP.Add(New GraphDrawing2.DataPoint With {.X = p1.X, .Y = p1.Y})
            Next

            Return DD
        End Function
        Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String)
            w.WriteStartElement("DownDragAnalysisSettings")
            w.WriteAttributeString("ID", ID)
            ' Numbers are turned into text implicitly, which uses the current culture. ReadFromXML
            ' parses them back the same way.
            w.WriteElementString("ANALYSIS_TYPE", ANALYSIS_TYPE)
            w.WriteElementString("NeutralZoneDefinition", NeutralZoneDefinition)
            w.WriteElementString("EL", EL)
            w.WriteElementString("Depth", Depth)
            MOD_HelicalPileAnalysisSettings.WriteDpointListToXML(w, DP,"DP","list")
            w.WriteElementString("InitialDepth", InitialDepth)
            w.WriteElementString("TOL", TOL)
            w.WriteEndElement()
        End Sub
        Sub ReadFromXML(ByRef xl As XmlNodeList)

            ' Matches child elements by name, so their order does not matter. Unknown tags are
            ' skipped, and fields with no matching element keep their current values. Text that
            ' cannot be converted throws.
            For Each xn1 As XmlNode In xl
                Dim ctag As String = xn1.LocalName
                Select Case ctag
                    Case "ANALYSIS_TYPE"
                        ANALYSIS_TYPE = xn1.InnerText

                    Case "NeutralZoneDefinition"
                        NeutralZoneDefinition = xn1.InnerText

                    Case "EL"
                        EL = xn1.InnerText
                    Case "Depth"
                        Depth = xn1.InnerText
                    Case "DP"
                        MOD_HelicalPileAnalysisSettings.ReadDpointListFromXML(xn1, DP)
                    Case "InitialDepth"
                        InitialDepth = xn1.InnerText
                    Case "TOL"
                        TOL = xn1.InnerText

                End Select

            Next
        End Sub

        Public Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            Depth *= u.L
            EL *= u.L
            InitialDepth *= u.L
            If DoRound Then
                Depth = Math.Round(Depth, u.h)
                InitialDepth = Math.Round(InitialDepth, u.h)
                EL = Math.Round(EL, u.h)
            End If


            ' Point X values are scaled by the length factor and Y values by u.D. When rounding, X
            ' is rounded to u.h decimals and Y to u.i + 1 decimals.
            For Each p1 As GraphDrawing2.DataPoint In DP
                p1.X *= u.L
                p1.Y *= u.D
            Next
            If DoRound Then
                For Each p1 As GraphDrawing2.DataPoint In DP
                    p1.X = Math.Round(p1.X, u.h)
                    p1.Y = Math.Round(p1.Y, u.i + 1)
                Next
            End If

        End Sub
    End Class
End Module
