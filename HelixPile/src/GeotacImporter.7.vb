' Holds triaxial test readings and strength-estimate settings, with the settings written to and
' read back from XML, plus a plain record of strength and soil-index values with attached samples.
' Readings and settings are filled by walking a node list and matching each element's local name
' to a field. Settings lists are written under one parent element and rebuilt by clearing the list
' and adding one freshly read object per child element. Numbers, dates and booleans are formatted
' and parsed with the VB conversion functions, which follow the current culture.
Option Explicit On
Imports System.Xml

Partial Module GeotacImporter

    Partial Public Class TriaxialInstrumentReading
        ''' <summary>
        ''' Each field is set only by ReadFromXML below, and several XML names differ from the field
        ''' names (s1e fills EffectiveStress1, AA fills Area, e1 fills AxialStrain); a field whose
        ''' element is missing keeps its default of zero or the minimum Date.
        ''' </summary>
        Public TestTime As Date
        Public TestTimeMin As Double
        Public DCDT As Double
        Public LOAD As Double
        Public PLATEN As Double
        Public EffectiveStress1 As Double
        Public EffectiveStress3 As Double
        Public Sigma1Total As Double
        Public Sigma3Total As Double
        Public TotalMeanStress As Double
        Public TotalDeviatorStress As Double
        Public MeanStress As Double
        Public DeviatorStress As Double
        Public PorePressure As Double
        Public uExcess As Double
        Public AxialStrain As Double
        Public eEncoder As Double
        Public Area As Double
        Public OBLIQUITY As Double
        Public READ_LOAD As Double
        Public READ_DCDT As Double
        Public READ_CELL As Double
        Public READ_PORE As Double
        Public READ_PLATTEN As Double

        ''' <summary>
        ''' Elements with unrecognised names are skipped, and a repeated element overwrites the
        ''' earlier value, so the last one wins. Text that CDbl or CDate cannot parse throws and
        ''' stops the loop, leaving earlier fields already set.
        ''' </summary>
        Public Sub ReadFromXML(ByRef w As XmlNodeList)
            For Each X As XmlNode In w
                Select Case X.LocalName
                    Case Is = "TestTime" : Me.TestTime = CDate(X.InnerText)
                    Case Is = "TestTimeMin" : Me.TestTimeMin = CDbl(X.InnerText)
                    Case Is = "DCDT" : Me.DCDT = CDbl(X.InnerText)
                    Case Is = "LOAD" : Me.LOAD = CDbl(X.InnerText)
                    Case Is = "PLATEN" : Me.PLATEN = CDbl(X.InnerText)
                    Case Is = "s1e" : Me.EffectiveStress1 = CDbl(X.InnerText)
                    Case Is = "s3e" : Me.EffectiveStress3 = CDbl(X.InnerText)
                    Case Is = "s1t" : Me.Sigma1Total = CDbl(X.InnerText)
                    Case Is = "s3t" : Me.Sigma3Total = CDbl(X.InnerText)
                    Case Is = "pT" : Me.TotalMeanStress = CDbl(X.InnerText)
                    Case Is = "qT" : Me.TotalDeviatorStress = CDbl(X.InnerText)
                    Case Is = "p" : Me.MeanStress = CDbl(X.InnerText)
                    Case Is = "q" : Me.DeviatorStress = CDbl(X.InnerText)
                    Case Is = "u" : Me.PorePressure = CDbl(X.InnerText)
                    Case Is = "uExcess" : Me.uExcess = CDbl(X.InnerText)
                    Case Is = "e1" : Me.AxialStrain = CDbl(X.InnerText)
                    Case Is = "eEncoder" : Me.eEncoder = CDbl(X.InnerText)
                    Case Is = "AA" : Me.Area = CDbl(X.InnerText)
                    Case Is = "OBLIQUITY" : Me.OBLIQUITY = CDbl(X.InnerText)
                    Case Is = "READ_LOAD" : Me.READ_LOAD = CDbl(X.InnerText)
                    Case Is = "READ_DCDT" : Me.READ_DCDT = CDbl(X.InnerText)
                    Case Is = "READ_CELL" : Me.READ_CELL = CDbl(X.InnerText)
                    Case Is = "READ_PORE" : Me.READ_PORE = CDbl(X.InnerText)
                    Case Is = "READ_PLATTEN" : Me.READ_PLATTEN = CDbl(X.InnerText)
                End Select
            Next
        End Sub
    End Class


    ''' <summary>
    ''' Name, BoringIndex and SoilIndex have initial values ("Triaxial Analysis", -1, -1), so any
    ''' object built here or read from XML without those elements keeps them.
    ''' </summary>
    Public Class TriaxialStrengthEstimateSettings
        Public Name As String = "Triaxial Analysis"
        Public CF_Type As Integer
        Public CF_ForceZero As Boolean
        Public CF_UseConly As Boolean
        Public c_user As Double
        Public FR_User As Double
        Public BoringIndex As Integer = -1
        Public SoilIndex As Integer = -1
        Public ExtraIndices As New List(Of Integer)

        Public Const StrengthModeDefault As Integer = 0
        Public Const StrengthModeAlternate As Integer = 1

        ''' <summary>
        ''' Passing False skips the default call, so ExtraIndices starts empty; Clone and the shared
        ''' reader rely on this to avoid a stray 0 entry.
        ''' </summary>
        Public Sub New(Optional SetDefault As Boolean = True)
            If SetDefault Then
                Call Me.SetDefaultStrength_EstimateSettings()
            End If
        End Sub
        ''' <summary>
        ''' ExtraIndices gets its own new list with the same integers, so changing the clone's list
        ''' does not affect the original.
        ''' </summary>
        Public Function Clone() As TriaxialStrengthEstimateSettings
            Dim xC As New TriaxialStrengthEstimateSettings(False)
            xC.Name = Me.Name
            xC.CF_Type = Me.CF_Type
            xC.CF_ForceZero = Me.CF_ForceZero
            xC.CF_UseConly = Me.CF_UseConly
            xC.c_user = Me.c_user
            xC.FR_User = Me.FR_User
            xC.BoringIndex = Me.BoringIndex
            xC.SoilIndex = Me.SoilIndex
            xC.ExtraIndices.Clear()
            xC.ExtraIndices.AddRange(Me.ExtraIndices)
            Return xC
        End Function
        ''' <summary>
        ''' Appends rather than replaces, so each extra call adds another 0 to ExtraIndices.
        ''' </summary>
        Public Sub SetDefaultStrength_EstimateSettings()
            Me.CF_ForceZero = False
            Me.CF_Type = 0
            Me.CF_UseConly = False
            Me.ExtraIndices.Add(0)
        End Sub

        ''' <summary>
        ''' The Count attribute takes the caller's ID string as given. Each item gets its zero-based
        ''' position as its ID; with three settings they are written with IDs "0", "1" and "2".
        ''' </summary>
        Public Shared Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String, ByRef TL As List(Of TriaxialStrengthEstimateSettings))
            w.WriteStartElement("TriaxialStrengthEstimates")
            w.WriteAttributeString("Count", ID)
            Dim int As Integer = -1
            For Each TX As TriaxialStrengthEstimateSettings In TL
                int += 1
                ' The Integer index is converted to String when passed to the ByRef String
                ' parameter, so the counter itself is not changed by the call.
                TX.WriteToXML(w, int)
            Next
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' The ID attributes are not read, so items come back in document order rather than by ID.
        ''' Children with any other name are ignored.
        ''' </summary>
        Public Shared Sub ReadFromXML(ByRef w As XmlNodeList, ByRef TL As List(Of TriaxialStrengthEstimateSettings))
            TL.Clear()
            For Each X As XmlNode In w
                Select Case X.LocalName
                    Case Is = "TriaxialStrengthEstimate"
                        ' Built without defaults so the list comes only from the
                        ' StrengthCorrelation elements.
                        Dim xy As New TriaxialStrengthEstimateSettings(False)
                        xy.ReadFromXML(X.ChildNodes)
                        TL.Add(xy)
                End Select
            Next
        End Sub

        Public Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String)
            w.WriteStartElement("TriaxialStrengthEstimate")
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("Name", Name)
            w.WriteElementString("Type", CStr(CF_Type))
            w.WriteElementString("ForceZero", CStr(Me.CF_ForceZero))
            w.WriteElementString("UseConly", CStr(Me.CF_UseConly))
            w.WriteElementString("c_user", CStr(Me.c_user))
            w.WriteElementString("FR_User", CStr(Me.FR_User))
            w.WriteElementString("BoringIndex", CStr(Me.BoringIndex))
            w.WriteElementString("SoilIndex", CStr(Me.SoilIndex))
            ' Each entry becomes its own StrengthCorrelation element in list order, so duplicates
            ' and order survive a write followed by ReadFromXML.
            For Each sel As Integer In Me.ExtraIndices
                w.WriteElementString("StrengthCorrelation", CStr(sel))
            Next
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Clearing first makes the read replace the list instead of appending to it. Scalar fields
        ''' whose elements are absent keep their current values.
        ''' </summary>
        Public Sub ReadFromXML(ByRef xl As XmlNodeList)
            Me.ExtraIndices.Clear()
            For Each x As XmlNode In xl
                Select Case x.LocalName
                    Case Is = "Name" : Name = x.InnerText
                    Case Is = "Type" : CF_Type = CInt(x.InnerText)
                    ' CStr writes booleans as "True" or "False", which CBool parses back.
                    Case Is = "ForceZero" : Me.CF_ForceZero = CBool(x.InnerText)
                    Case Is = "UseConly" : Me.CF_UseConly = CBool(x.InnerText)
                    Case Is = "c_user" : Me.c_user = CDbl(x.InnerText)
                    Case Is = "FR_User" : Me.FR_User = CDbl(x.InnerText)
                    Case Is = "BoringIndex" : Me.BoringIndex = CInt(x.InnerText)
                    Case Is = "SoilIndex" : Me.SoilIndex = CInt(x.InnerText)
                    ' Entries are appended in the order the elements appear, matching the order
                    ' WriteToXML used.
                    Case Is = "StrengthCorrelation"
                        Dim aa As Integer = CInt(x.InnerText)
                        Me.ExtraIndices.Add(aa)
                End Select
            Next
        End Sub
    End Class

    ''' <summary>
    ''' A plain data holder with no behaviour of its own.
    ''' </summary>
    Public Class StrengthRecord
        Public Name As String
        Public Cohesion As Double
        Public Strength As Double
        Public FR As Double
        Public OverburdenPressure As Double
        Public Depth4 As Double
        Public IsCalculated As Boolean
        Public VoidRatio As Double
        Public WaterContent As Double
        Public UnitWeight As Double
        Public Saturation As Double
        Public Porosity As Double
        Public Permeability As Double
        ''' <summary>
        ''' Each record starts with its own empty sample list.
        ''' </summary>
        Public Samples As New List(Of TestDataModule.TestRecord2)
    End Class

End Module
