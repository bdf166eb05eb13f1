''' <summary>
''' Holds the inputs for an unsaturated-zone option in a slope stability calculation, plus a small
''' numbered point-list record. UnsatAnalysisSettings keeps integer mode codes, saturation, depth,
''' suction-cutoff and climate values, and a user-drawn point line, all as public fields that
''' callers change directly. New and SetDefaults fill in starting values scaled by a unit code,
''' ModifyUnits rescales them later, and Clone gives an independent copy. WriteToXML and ReadFromXML
''' must use the same element names to round-trip, and reading always ends by calling
''' ValidateSettings, which rebuilds IsValid and ValidationErrors. StageRecord pairs a stage number
''' with a point list and offers a linear lookup by number.
''' </summary>
Module UnsatAnalysisModule

    ''' <summary>
    ''' Settings class for Unsaturated Zone Analysis
    ''' This stores all the properties needed for live unsaturated zone analysis in the slope stability calculations
    ''' </summary>
    Public Class UnsatAnalysisSettings

        ' Analysis Mode Constants

        Public Const SeepageModeNone As Integer = 0
        ''' <summary>
        ''' The seepage codes are stored in AnalysisMode, and the Select Case blocks below compare
        ''' against them. Any new code needs a branch in ReturnDecriptionLine,
        ''' GetAnalysisModeDescription and ValidateSettings.
        ''' </summary>
        Public Const SeepageModeOne As Integer = 1
        Public Const SeepageModeTwo As Integer = 2

        ' Surface Infiltration Mode Constants

        Public Const InfiltrationModeZero As Integer = 0
        ''' <summary>
        ''' These codes are stored in SurfaceInfiltrationMode. Code 3 has a label in
        ''' GetSurfaceInfiltrationDescription but none in ReturnDecriptionLine.
        ''' </summary>
        Public Const InfiltrationModeOne As Integer = 1
        Public Const InfiltrationModeTwo As Integer = 2
        Public Const InfiltrationModeThree As Integer = 3

        ' Main Analysis Properties
        Public AnalysisMode As Integer

        ''' <summary>
        ''' Holds one of the InfiltrationMode constants. The field is an Integer, so any value can
        ''' be stored, and unknown values fall to the Case Else text.
        ''' </summary>
        Public SurfaceInfiltrationMode As Integer

        Public SurfaceSaturation As Double ' Theta of the USL
        Public InfiltrationDepth As Double

        ' User-defined unsaturated line (for advanced mode)
        Public UserDefinedUnsatLine As List(Of PointF)

        ' Common Properties
        Public MaxSuctionCutoff As Double

        ' Seasonal Variation Properties
        Public UseSeasonalVariation As Boolean
        Public SeasonalAmplitude As Double ' Relative shift 0 to 1
        Public SeasonalPhase As Double

        ' Climate Parameters
        Public AnnualPrecipitation As Double

        Public EvapotranspirationRate As Double

        ' Advanced Mode Seasonal Data
        Public DrySeason_SurfaceSat As Double

        Public WetSeason_SurfaceSat As Double

        ' Analysis Metadata
        Public AnalysisDescription As String
        Public DataSource As String
        Public LastModified As Date

        ' Validation
        Public IsValid As Boolean
        Public ValidationErrors As List(Of String)

        ''' <summary>
        ''' Assigns every field first, then hands the optional code to SetDefaults, whose values
        ''' replace most of the ones set here. For example, the final MaxSuctionCutoff is 1500 (or
        ''' its converted value), not 15, and SurfaceInfiltrationMode ends as InfiltrationModeZero.
        ''' </summary>
        Public Sub New(Optional ByVal a As Integer = 2)
            ' Initialize default values
            AnalysisMode = SeepageModeNone
            SurfaceInfiltrationMode = InfiltrationModeOne
            SurfaceSaturation = 0.22
            InfiltrationDepth = 1.0
            ' Both lists must exist before SetDefaults runs, because it calls Clear on them.
            UserDefinedUnsatLine = New List(Of PointF)
            MaxSuctionCutoff = 15.0 ' kPa
            UseSeasonalVariation = False
            SeasonalAmplitude = 0
            SeasonalPhase = 0
            AnnualPrecipitation = 0.0
            EvapotranspirationRate = 0.0
            DrySeason_SurfaceSat = 0.15
            WetSeason_SurfaceSat = 0.3
            AnalysisDescription = ""
            DataSource = ""
            LastModified = Date.Now
            IsValid = True
            ValidationErrors = New List(Of String)
            SetDefaults(a)
        End Sub


        ''' <summary>
        ''' Builds a short status suffix from the two mode codes. For example, mode 1 with
        ''' infiltration mode 2 gives ": Simple, Surface Precip/Evap".
        ''' </summary>
        Public Function ReturnDecriptionLine() As String
            Dim sAns As String = ""
            Select Case AnalysisMode
                Case SeepageModeNone
                    ' With seepage disabled, the surface part is skipped entirely by leaving
                    ' early.
                    ReturnDecriptionLine = ": Disabled"
                    Exit Function
                Case SeepageModeOne
                    sAns = ": Simple"
                Case SeepageModeTwo
                    sAns = ": Advanced"
            End Select
            ' An AnalysisMode outside 0 to 2 leaves sAns empty, so the result starts with ",
            ' Surface ". An infiltration code with no branch, such as 3, ends the text at "Surface
            ' ".
            sAns += ", Surface "
            Select Case SurfaceInfiltrationMode
                Case InfiltrationModeZero
                    sAns += "Dry"
                Case InfiltrationModeOne
                    sAns += "Saturated"
                Case InfiltrationModeTwo
                    sAns += "Precip/Evap"
            End Select
            ReturnDecriptionLine = sAns
        End Function




        ''' <summary>
        ''' Set default values based on unit system
        ''' </summary>
        ''' <param name="a">Unit system</param>
        Public Sub SetDefaults(ByRef a As Integer)
            ' Resets every scalar field, so calling this on an existing object discards the user's
            ' values. The unit-specific adjustments come afterwards.
            AnalysisMode = SeepageModeNone
            SurfaceInfiltrationMode = InfiltrationModeZero
            SurfaceSaturation = 0.22
            InfiltrationDepth = 1.0
            MaxSuctionCutoff = 1500 ' kPa
            UseSeasonalVariation = False
            SeasonalAmplitude = 0
            SeasonalPhase = 0

            AnnualPrecipitation = 1500
            EvapotranspirationRate = 1500

            DrySeason_SurfaceSat = 0.15
            WetSeason_SurfaceSat = 0.3
            AnalysisDescription = "Default unsaturated zone analysis"
            DataSource = ""
            LastModified = Date.Now
            IsValid = True
            ' Empties the lists rather than replacing them, so any outside reference to these
            ' lists sees them cleared.
            UserDefinedUnsatLine.Clear()
            ValidationErrors.Clear()

            ' When a is 1, the suction cutoff and both climate rates become 1. When a is 2 or less
            ' than 1, the 1500 values stay. When a is greater than 2, only the suction cutoff is
            ' scaled, while precipitation and evapotranspiration keep 1500.
            Select Case a
                Case 1
                    MaxSuctionCutoff = 1
                    AnnualPrecipitation = 1
                    EvapotranspirationRate = 1
                Case Is > 2
                    ' Gets a multiplier from code 2 to code a, so a default of 1500 becomes 1500 ×
                    ' conv.
                    Dim conv As Double = UnitConversions.DetermineUnitConvertorStress(2, a)
                    MaxSuctionCutoff *= conv
            End Select
        End Sub

        ''' <summary>
        ''' Modify this setting's units. Primarily to adjust InfiltrationDepth, MaxSuctionCutoff and climate parameters for user-changed units.
        ''' </summary>
        ''' <param name="u">Unit conversion factors</param>
        ''' <param name="DoRound">Whether to round converted values</param>
        Public Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            ' Convert length and stress units
            InfiltrationDepth *= u.L
            ' Each field is multiplied in place, so calling this twice applies the factors twice.
            ' SurfaceSaturation, the seasonal values and the user line are left unchanged.
            MaxSuctionCutoff *= u.SectionModulus

            ' Convert flux values
            AnnualPrecipitation *= u.Dx
            EvapotranspirationRate *= u.Dx

            ' Round unitized values
            If DoRound Then
                ' Depth always rounds to 2 decimals. The other fields use the digit counts carried
                ' in u.o and u.j, which Math.Round needs to be in the range 0 to 15.
                InfiltrationDepth = Math.Round(InfiltrationDepth, 2)
                MaxSuctionCutoff = Math.Round(MaxSuctionCutoff, u.o)
                AnnualPrecipitation = Math.Round(AnnualPrecipitation, u.j)
                EvapotranspirationRate = Math.Round(EvapotranspirationRate, u.j)
            End If

        End Sub


        ''' <summary>
        ''' Create a deep copy of the settings
        ''' </summary>
        Public Function Clone() As UnsatAnalysisSettings
            ' The constructor runs SetDefaults, and every scalar field is then overwritten with
            ' this object's value. Only the two lists need separate handling.
            Dim newSettings As New UnsatAnalysisSettings(2)

            newSettings.AnalysisMode = AnalysisMode
            newSettings.SurfaceInfiltrationMode = SurfaceInfiltrationMode
            newSettings.SurfaceSaturation = SurfaceSaturation
            newSettings.InfiltrationDepth = InfiltrationDepth
            newSettings.MaxSuctionCutoff = MaxSuctionCutoff
            newSettings.UseSeasonalVariation = UseSeasonalVariation
            newSettings.SeasonalAmplitude = SeasonalAmplitude
            newSettings.SeasonalPhase = SeasonalPhase
            newSettings.AnnualPrecipitation = AnnualPrecipitation
            newSettings.EvapotranspirationRate = EvapotranspirationRate
            newSettings.DrySeason_SurfaceSat = DrySeason_SurfaceSat
            newSettings.WetSeason_SurfaceSat = WetSeason_SurfaceSat
            newSettings.AnalysisDescription = AnalysisDescription
            newSettings.DataSource = DataSource
            newSettings.LastModified = LastModified
            newSettings.IsValid = IsValid

            ' Deep copy user-defined unsaturated line
            newSettings.UserDefinedUnsatLine.Clear()
            ' Adds the points to the new object's own list, so editing the copy's line never
            ' changes this one.
            For Each pt As PointF In UserDefinedUnsatLine
                newSettings.UserDefinedUnsatLine.Add(New PointF(pt.X, pt.Y))
            Next

            ' Deep copy validation errors
            newSettings.ValidationErrors.Clear()
            For Each errorMsg As String In ValidationErrors
                newSettings.ValidationErrors.Add(errorMsg)
            Next

            Return newSettings
        End Function

        ''' <summary>
        ''' Validate the current settings and populate ValidationErrors list
        ''' </summary>
        ''' <returns>True if valid, False if invalid</returns>
        Public Function ValidateSettings() As Boolean
            ' Every run starts from a clean slate. All failing checks are gathered rather than
            ' stopping at the first one. For example, SurfaceSaturation 1.2 with InfiltrationDepth
            ' 0 gives two messages and False.
            ValidationErrors.Clear()
            IsValid = True

            ' Validate surface saturation
            If SurfaceSaturation < 0 Or SurfaceSaturation > 1 Then
                ValidationErrors.Add("Surface saturation must be between 0.0 and 1.0")
                IsValid = False
            End If

            ' Validate infiltration depth
            If InfiltrationDepth <= 0 Then
                ValidationErrors.Add("Infiltration depth must be greater than 0")
                IsValid = False
            End If

            ' Validate max suction cutoff
            If MaxSuctionCutoff <= 0 Then
                ValidationErrors.Add("Maximum suction cutoff must be greater than 0")
                IsValid = False
            End If


            ' Validate seasonal variation settings
            If UseSeasonalVariation Then
                ' The seasonal checks run only when the seasonal flag is on, so out-of-range
                ' values are accepted while it is off. The numeric bound is 0.7 and the phase
                ' bound is 11.99.
                If SeasonalAmplitude < 0 Or SeasonalAmplitude > 0.7 Then
                    ValidationErrors.Add("Seasonal amplitude must be between 0 and 1")
                    IsValid = False
                End If

                If SeasonalPhase < 0 Or SeasonalPhase > 11.99 Then
                    ValidationErrors.Add("Seasonal phase must be between 0 and 11.99 month")
                    IsValid = False
                End If
            End If

            ' Validate user-defined unsaturated line for advanced mode
            If AnalysisMode = SeepageModeTwo Then
                ' This check applies only in mode 2. A line with fewer than 2 points adds a
                ' message.
                If UserDefinedUnsatLine.Count < 2 Then
                    ValidationErrors.Add("User Defined Infiltration has at least 3 points")
                    IsValid = False
                End If

                ' Validate each point's suction value
                For Each pt As PointF In UserDefinedUnsatLine
                    ' Only the Y coordinate of each point is range-checked, and the X values are
                    ' never checked. One message is added per offending point, so several bad
                    ' points produce several entries.
                    If pt.Y < 0 Or pt.Y > 1 Then
                        ValidationErrors.Add($"Suction value {pt.Y} must be between 0 and 1")
                        IsValid = False
                    End If
                Next
            End If

            ' The same result is also left in IsValid, so callers can read either.
            Return IsValid
        End Function

        ''' <summary>
        ''' Get description of analysis mode
        ''' </summary>
        ''' <returns>String description of the analysis mode</returns>
        Public Function GetAnalysisModeDescription() As String
            ' Longer labels than ReturnDecriptionLine gives. Mode 1 is worded here as "Engineered
            ' Soils", not "Simple".
            Select Case AnalysisMode
                Case SeepageModeNone
                    Return "Disabled (no unsaturated zone effects)"
                Case SeepageModeOne
                    Return "Engineered Soils"
                Case SeepageModeTwo
                    Return "Advanced (user-defined unsaturated line)"
                Case Else
                    Return "Unknown mode"
            End Select
        End Function

        ''' <summary>
        ''' Get description of surface infiltration method
        ''' </summary>
        ''' <returns>String description of the surface infiltration method</returns>
        Public Function GetSurfaceInfiltrationDescription() As String
            ' Unlike ReturnDecriptionLine, this covers code 3.
            Select Case SurfaceInfiltrationMode
                Case InfiltrationModeZero
                    Return "Dry conditions"
                Case InfiltrationModeOne
                    Return "Saturated after rainfall"
                Case InfiltrationModeTwo
                    Return "Precipitation/Evapotranspiration based"
                Case InfiltrationModeThree
                    Return "User defined seasonal variation"
                Case Else
                    Return "Unknown method"
            End Select
        End Function

        ''' <summary>
        ''' Write settings to XML
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByVal id As String, Optional ByRef GENNAME As String = "UnsaturatedAnalysisSettings")
            ' Writes one element named by GENNAME, with the id attribute and one child per field.
            ' ReadFromXML matches on these child names, so renaming one here breaks reading it
            ' back. Numbers and the date use ToString with the current culture.
            w.WriteStartElement(GENNAME)

            w.WriteAttributeString("id", id)

            w.WriteElementString("AnalysisMode", AnalysisMode.ToString)
            w.WriteElementString("SurfaceInfiltrationMode", SurfaceInfiltrationMode.ToString)
            w.WriteElementString("SurfaceSaturation", SurfaceSaturation.ToString)
            w.WriteElementString("InfiltrationDepth", InfiltrationDepth.ToString)
            w.WriteElementString("MaxSuctionCutoff", MaxSuctionCutoff.ToString)
            w.WriteElementString("UseSeasonalVariation", UseSeasonalVariation.ToString)
            w.WriteElementString("SeasonalAmplitude", SeasonalAmplitude.ToString)
            w.WriteElementString("SeasonalPhase", SeasonalPhase.ToString)

            w.WriteElementString("AnnualPrecipitation", AnnualPrecipitation.ToString)
            w.WriteElementString("EvapotranspirationRate", EvapotranspirationRate.ToString)

            w.WriteElementString("DrySeason_SurfaceSat", DrySeason_SurfaceSat.ToString)
            w.WriteElementString("WetSeason_SurfaceSat", WetSeason_SurfaceSat.ToString)

            w.WriteElementString("AnalysisDescription", AnalysisDescription)
            w.WriteElementString("DataSource", DataSource)
            w.WriteElementString("LastModified", LastModified.ToString)
            w.WriteElementString("IsValid", IsValid.ToString)

            ' Write user-defined unsaturated line
            w.WriteStartElement("UserDefinedUnsatLine")
            ' The Count attribute is written for information only. ReadFromXML rebuilds the list
            ' from the child elements, not from this number.
            w.WriteAttributeString("Count", UserDefinedUnsatLine.Count.ToString)
            For i As Integer = 0 To UserDefinedUnsatLine.Count - 1
                w.WriteStartElement("UnsatLineComps")
                w.WriteAttributeString("n", i.ToString)
                ' X is stored under Suction and Y under VolWaterContent, and ReadFromXML maps them
                ' back the same way.
                w.WriteElementString("Suction", UserDefinedUnsatLine(i).X.ToString)
                w.WriteElementString("VolWaterContent", UserDefinedUnsatLine(i).Y.ToString)
                w.WriteEndElement() ' UnsatLineComps
            Next
            w.WriteEndElement() ' UserDefinedUnsatLine

            ' Write validation errors
            w.WriteStartElement("ValidationErrors")
            w.WriteAttributeString("Count", ValidationErrors.Count.ToString)
            ' Stored errors are written too, but on reading they are replaced by whatever
            ' ValidateSettings finds.
            For i As Integer = 0 To ValidationErrors.Count - 1
                w.WriteStartElement("ValidationError")
                w.WriteAttributeString("n", i.ToString)
                w.WriteString(ValidationErrors(i))
                w.WriteEndElement()
            Next
            w.WriteEndElement() ' ValidationErrors

            w.WriteEndElement() ' GENNAME
        End Sub

        ''' <summary>
        ''' Read settings from XML
        ''' </summary>
        Public Sub ReadFromXML(ByRef wn As Xml.XmlNodeList)
            ' Expects the child nodes of the element WriteToXML made. Unknown names are ignored,
            ' and a missing element leaves the field at its current value. A value that CInt,
            ' CDbl, CBool or CDate cannot convert raises an exception, and fields read before that
            ' point stay changed.
            For Each wnj As Xml.XmlNode In wn
                Select Case wnj.LocalName
                    Case "AnalysisMode"
                        AnalysisMode = CInt(wnj.InnerText)
                    Case "SurfaceInfiltrationMode"
                        SurfaceInfiltrationMode = CInt(wnj.InnerText)
                    Case "SurfaceSaturation"
                        SurfaceSaturation = CDbl(wnj.InnerText)
                    Case "InfiltrationDepth"
                        InfiltrationDepth = CDbl(wnj.InnerText)
                    Case "MaxSuctionCutoff"
                        MaxSuctionCutoff = CDbl(wnj.InnerText)
                    Case "UseSeasonalVariation"
                        UseSeasonalVariation = CBool(wnj.InnerText)
                    Case "SeasonalAmplitude"
                        SeasonalAmplitude = CDbl(wnj.InnerText)
                    Case "SeasonalPhase"
                        SeasonalPhase = CDbl(wnj.InnerText)
                    Case "AnnualPrecipitation"
                        AnnualPrecipitation = CDbl(wnj.InnerText)
                    Case "EvapotranspirationRate"
                        EvapotranspirationRate = CDbl(wnj.InnerText)
                    Case "DrySeason_SurfaceSat"
                        DrySeason_SurfaceSat = CDbl(wnj.InnerText)
                    Case "WetSeason_SurfaceSat"
                        WetSeason_SurfaceSat = CDbl(wnj.InnerText)
                    Case "AnalysisDescription"
                        AnalysisDescription = wnj.InnerText
                    Case "DataSource"
                        DataSource = wnj.InnerText
                    Case "LastModified"
                        LastModified = CDate(wnj.InnerText)
                    Case "IsValid"
                        IsValid = CBool(wnj.InnerText)
                    Case "UserDefinedUnsatLine"
                        ' The line is replaced, not appended to. Points keep the document order of
                        ' the UnsatLineComps elements.
                        UserDefinedUnsatLine.Clear()
                        For Each childNode As Xml.XmlNode In wnj.ChildNodes
                            If childNode.LocalName = "UnsatLineComps" Then
                                Dim suction As Double = 0
                                Dim wc As Double = 0
                                For Each grandChild As Xml.XmlNode In childNode.ChildNodes
                                    Select Case grandChild.LocalName
                                        Case "Suction"
                                            suction = CDbl(grandChild.InnerText)
                                        Case "VolWaterContent"
                                            wc = CDbl(grandChild.InnerText)
                                    End Select
                                Next
                                ' A missing Suction or VolWaterContent child leaves that
                                ' coordinate at 0. Values are narrowed from Double to Single for
                                ' PointF.
                                UserDefinedUnsatLine.Add(New PointF(CSng(suction), CSng(wc)))
                            End If
                        Next
                    Case "ValidationErrors"
                        ValidationErrors.Clear()
                        ' These entries last only until the ValidateSettings call that ends this
                        ' method. That call clears the list and sets IsValid again, so the stored
                        ' IsValid and errors never survive a read.
                        For Each childNode As Xml.XmlNode In wnj.ChildNodes
                            If childNode.LocalName = "ValidationError" Then
                                ValidationErrors.Add(childNode.InnerText)
                            End If
                        Next
                End Select
            Next

            ' Validate after reading
            ValidateSettings()
        End Sub
    End Class

    ''' <summary>
    ''' Class to define a single numbered stage of a phreatic line
    ''' </summary>
    Public Class StageRecord
        ''' <summary>
        ''' This number is the only thing ReturnFromStageNumber matches on.
        ''' </summary>
        Public StageNumber As Integer
        Public Points As List(Of PointF)

        Public Sub New()
            Points = New List(Of PointF)
        End Sub

        ''' <summary>
        ''' Searches the list in order and returns the first record whose StageNumber equals sn. It
        ''' returns Nothing when the list is Nothing, is empty, or has no match. With duplicate
        ''' numbers, later records are never returned.
        ''' </summary>
        Public Shared Function ReturnFromStageNumber(ByRef sn As Integer, ByRef mylist As List(Of UnsatAnalysisModule.StageRecord)) As UnsatAnalysisModule.StageRecord
            If mylist Is Nothing Then Return Nothing
            If mylist.Count = 0 Then Return Nothing
            For i As Integer = 0 To mylist.Count - 1
                If mylist(i).StageNumber = sn Then Return mylist(i)
            Next
            Return Nothing
        End Function
    End Class

End Module
