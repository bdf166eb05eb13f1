Imports System.Xml

Partial Module BeamDrawing

    Partial Public Class WallElement

        ''Section Options

        Private Structure CriticalMoment
            Dim Index As Integer
            Dim Count As Integer
            Dim Items() As Integer
        End Structure

        ''' <summary>
        ''' Repairs the element against its section and appends a line to strWarnings for each
        ''' repair. It rebuilds the per-stage arrays when IsActive's upper bound differs from the
        ''' stage count, and resets any WallProperty entry past the last wall section to 0. It also
        ''' restores a positive height when Top is not above Bottom. RowIndex appears only in the
        ''' messages.
        ''' </summary>
        Public Sub IntegrityCheck(ByRef Mydata As SummaryTableBuilder.DesignSection, ByRef strWarnings As String, ByRef RowIndex As Integer, ByRef Walls() As WallDesign.Wall)
            Dim NRows As Integer = Mydata.GetNumberOfStages
            Dim ncolsP_IA As Integer = IsActive.GetUpperBound(0)

            ' IsActive is expected to run 0..NRows, one slot per stage, which is the range the
            ' WallProperty loop below walks.
            If ncolsP_IA <> NRows Then
                ResetStages(NRows)
                strWarnings = strWarnings & vbCrLf & "Length of IsActive()" & vbTab & vbTab & vbCrLf & "Index i = " & RowIndex & "             [Property]  = " & ncolsP_IA & "             [Stage] = " & NRows & " does not match"
            End If


            ' Runs after any resize, so WallProperty covers 0..NRows. Only indices above the last
            ' wall section's index are reset.
            For i = 0 To NRows
                If WallProperty(i) > Walls.GetUpperBound(0) Then
                    WallProperty(i) = 0
                    strWarnings = strWarnings & vbCrLf & "Length of Wall()" & vbTab & vbTab & "Row " & RowIndex & vbTab & "WallProperty(" & i & ") was out of range reset to WallSecton Index 1"
                End If
            Next

            ' Equal values also trigger the repair. Top is kept and Bottom moves, and Left (the
            ' Top−Bottom height the constructors keep) becomes the new 0.02 gap. E.g. Top 3,
            ' Bottom 3.5 gives Bottom 2.98 and Left 0.02.
            If Top <= Bottom Then
                strWarnings = strWarnings & vbCrLf & "Plate " & Top & "(Top)" & Name & ": Top cannot be <= Bottom(" & Bottom & ").  Re-assigned value so that Bottom = Top-0.02"
                Bottom = Top - 0.02
                Left = 0.02
                strWarnings = strWarnings & "Setting Bottom to " & Bottom & ").  Re-assigned value so that Bottom = Top-0.02"
            End If

        End Sub


        ''' <summary>
        ''' Decides whether the element sits on the secondary side of its wall at the first stage
        ''' that can bound it. It returns True when the element reaches above the higher ground
        ''' level there. Otherwise the answer comes from PositionOption and the sign of that stage's
        ''' DR_Side, and paths without a Return end with the Boolean default False.
        ''' </summary>
        Public Function IsSecondaryElement(ByRef mydata As SummaryTableBuilder.DesignSection, ByRef Walls() As WallDesign.Wall) As Boolean

            Dim BoundingIndex As Integer = -1 'Corresponding wall index in property
            For i = 0 To Me.IsActive.GetUpperBound(0)
                If IsActive(i) Then
                    BoundingIndex = i
                    Exit For  'Primary Element adjacent to current bar exists
                End If
            Next
            ' Steps past stages whose wall section is SCBF, never beyond IsActive's last index.
            ' When no stage is active, the start of -1 is first raised to 0. E.g. active from
            ' stage 2, with stage 2 SCBF and stage 3 not, gives 3.
            Do While BoundingIndex < 0 OrElse (BoundingIndex < Me.IsActive.GetUpperBound(0) AndAlso Walls(Me.WallProperty(BoundingIndex)).WallType = eWall.SCBF)
                BoundingIndex = BoundingIndex + 1
            Loop
            Dim El_2, El_1 As Double
            Dim Side As Integer

            ' Only wall indices 0 and 1 are read; any other WallIndex leaves El_2, El_1 and Side
            ' at 0.
            Select Case Me.WallIndex
                Case 0
                    ' El_2 is the Y of the last left-surface point and El_1 the Y of the first
                    ' right-surface point, so the two ground levels meeting at the wall are
                    ' compared.
                    El_2 = mydata.Walls(0).Stages(BoundingIndex).LeftSurface(mydata.Walls(0).Stages(BoundingIndex).LeftSurface.GetUpperBound(0)).Y
                    El_1 = mydata.Walls(0).Stages(BoundingIndex).RightSurface(0).Y
                    Side = mydata.Walls(0).Stages(BoundingIndex).DR_Side

                Case 1
                    El_2 = mydata.Walls(1).Stages(BoundingIndex).LeftSurface(mydata.Walls(1).Stages(BoundingIndex).LeftSurface.GetUpperBound(0)).Y
                    El_1 = mydata.Walls(1).Stages(BoundingIndex).RightSurface(0).Y
                    Side = mydata.Walls(1).Stages(BoundingIndex).DR_Side
            End Select
            ' Tolerance by which Bottom may sit below the higher ground level and still count as
            ' above it; it is wider for SI units.
            Dim dz As Double = 0.02
            If mydata.ProjectInfo.UnitSystem = UnitConversions.UnitConversion.enumUnitSystem.SI Then
                dz = 0.05
            End If

            ' E.g. El_2 3.0, El_1 2.5, dz 0.02: Top 4.0 with Bottom 2.99 passes (2.99 ≥ 2.98).
            ' Bottom 2.9 fails and falls to the position rules.
            If ((Top > Math.Max(El_2, El_1)) And (Bottom >= (Math.Max(El_2, El_1) - dz))) Then
                Return True
            ElseIf Side <= 0 Then
                ' With DR_Side not positive, option 1 counts as secondary, option 2 when Xoff is
                ' not negative, and option 3 when XPosition is right of the wall X rounded to 3
                ' decimals. Options -1 and 0 do not count, and the positive-side branch mirrors
                ' these rules.
                Select Case PositionOption
                    Case -1
                        Return False
                    Case 0
                        Return False
                    Case 1
                        Return True
                    Case 2
                        ' When this test or the one for option 3 fails, the Select ends without a
                        ' Return and the function yields False.
                        If Xoff >= 0.0 Then Return True
                    Case 3

                        If Math.Round(XPosition, 3) > Math.Round(mydata.Walls(Me.WallIndex).MyWall.X, 3) Then Return True  'Right of primary element
                End Select
            Else
                Select Case PositionOption
                    Case -1
                        Return True
                    Case 0
                        Return False
                    Case 1
                        Return False
                    Case 2
                        If Xoff < 0.0 Then Return True
                    Case 3
                        If Math.Round(XPosition, 3) < Math.Round(mydata.Walls(Me.WallIndex).MyWall.X, 3) Then Return True  'left of primary element
                End Select
            End If

        End Function

        ''' <summary>
        ''' For stage I, computes the plate's effective thickness and hoop buckling ratio. It fills
        ''' BucklingStresses, Buckled, CapacityFactors and CircumferentialStresses at index I.
        ''' Ordinary plates compare HOOP_Buckling_Load with the circumferential force. Corrugated
        ''' sheets scan every elevation with the AASHTO load against the axial load there. Console
        ''' may be Nothing, as every log call uses ?.
        ''' </summary>
        Public Sub ComputeHoopStresses(ByRef I As Integer, ByRef Walls() As WallDesign.Wall, ByRef Console As FileUtilities.LogFile, ByRef guess_coordinates As StageListHelpers.StageSettings, ByRef retainingWall As WallAnalysis.RetainingWall, ByRef d4 As CountryLookup.ProjectModel, ByRef sectionInfo As WallAnalysis.WallSolver)
            Dim Leff, ax, dz1 As Double
            Console?.WriteMSG("Checking combined axial compression and hoop stress in the plate elements")

            Dim Dd As Double
            Dim PmityDmin As Double
            dz1 = Me.Top - Me.Bottom
            Dim plateWall As WallDesign.Wall = Walls(Me.WallProperty(I))
            ' ax starts at 0 and goes by reference into this call and then into
            ' HOOP_Buckling_Load. Leff is logged before negative values are clamped to 0, so the
            ' log can show a value the checks below do not use.
            Leff = SlopeStability.ReturnEffectiveWallAxisymThick(plateWall, ax, True, dz1, Nothing, retainingWall, d4.GeneralInfo)
            Console?.WriteStageNumber(I, d4)
            Console?.WriteMSG("Effective thickness (t)= " & Math.Round(Leff, 3) & d4.GeneralInfo.Panel)
            Leff = Math.Max(Leff, 0.0)
            PmityDmin = 0.02
            ' Dd is the horizontal distance from the first left-surface point to the plate's
            ' centre (XPosition plus half the section width); both buckling formulas use it.
            Dd = XPosition + (plateWall.Width / 2) - guess_coordinates.LeftSurface(0).X
            Leff = Math.Max(Leff, 0.0)
            ' PmityDmin turns force per effective thickness into the reported values; its divisor
            ' depends on the unit system.
            If d4.GeneralInfo.UnitSystem = UnitConversions.UnitConversion.enumUnitSystem.SI Then
                PmityDmin = 0.02 / (d4.GeneralInfo.Scale ^ 2)
            Else
                PmityDmin = 0.02 / (d4.GeneralInfo.Width)
            End If
            If plateWall.WallType <> eWall.Corrugated Then
                Dim PcrHOOP As Double = HOOP_Buckling_Load(ax, Leff, Dd, d4.GeneralInfo)
                If plateWall.WallType = eWall.SCBF Then
                    ' SCBF plates are never marked buckled and get the ratio 1000000, far above
                    ' any governing value.
                    Buckled(I) = False
                    BucklingStresses(I) = 1000000.0
                Else
                    ' Only a compressive (negative) force sets a ratio. E.g. PcrHOOP 500 with
                    ' force −250 gives 2, and a non-positive PcrHOOP gives 0. Tension leaves
                    ' BucklingStresses(I) as it was.
                    If Me.CircumferentialForces(I) < 0.0 Then
                        Dim Ratio_buc As Double
                        If PcrHOOP > 0.0 Then
                            Ratio_buc = PcrHOOP / Math.Abs(Me.CircumferentialForces(I))
                        Else

                            Ratio_buc = 0.0
                        End If
                        BucklingStresses(I) = Ratio_buc
                    End If
                    ' With Leff 0 the division is skipped and both arrays keep their earlier
                    ' values.
                    If Leff > 0.0 Then
                        CapacityFactors(I) = PmityDmin * Me.Areas(I) / Leff
                        CircumferentialStresses(I) = PmityDmin * Me.CircumferentialForces(I) / Leff
                    End If
                End If
            Else
                Dim PcrHOOP1 As Double
                ' Ratio_buc1_init starts at 86 and works as a cap. Only an elevation whose ratio
                ' is below it, and below every earlier one, replaces it and records its load in
                ' PcrHOOP1.
                Dim PcrAASHTOi As Double = 308.0
                Dim Ratioi As Double = 86.0
                Dim Ratio_buc1_init As Double = 86.0
                Dim Angle As Double
                Dim E_ksi As Double
                Dim rx_inch As Double
                Dim zg As Double
                Dim AreaSec As Double
                Dim iat As Integer
                For iel = 0 To Me.Elevations.GetUpperBound(0)
                    iat = Find_iAtEL(sectionInfo, Me.Elevations(iel))
                    Angle = DEG(sectionInfo.ActiveSpringsB(iat).e(I))
                    E_ksi = plateWall.CorrugatedSheet.ElasticModulus
                    rx_inch = plateWall.CorrugatedSheet.RadiusOfGyrationX
                    zg = Dd
                    ' Effective sheet area: area times the effective percentage, divided by
                    ' 1000000.
                    AreaSec = plateWall.CorrugatedSheet.Area * plateWall.CorrugatedSheet.PercentEffective / 1000000.0
                    PcrAASHTOi = Hoop_BucklingLoadAASHTO(E_ksi, rx_inch, zg, d4.GeneralInfo, Angle, plateWall.CorrugatedSheet.FySkin, AreaSec, plateWall.CorrugatedSheet.UltimateStrength)
                    ' Min with 0 keeps only compression, so zero or tensile axial load at an
                    ' elevation is skipped. E.g. axial −10 with load 308 gives 30.8, which beats
                    ' 86.
                    If Math.Abs(Math.Min(Me.AxialLoadJ(iel, I), 0.0)) <> 0.0 Then
                        Ratioi = PcrAASHTOi / Math.Abs(Math.Min(Me.AxialLoadJ(iel, I), 0.0))
                        If Ratioi < Ratio_buc1_init Then
                            PcrHOOP1 = PcrAASHTOi
                            Ratio_buc1_init = Ratioi
                        End If
                    End If
                Next
                ' A compressive circumferential force marks the stage buckled with the smallest
                ' ratio found. If no elevation beat 86, the ratio stays 86 and PcrHOOP1 stays 0,
                ' which makes the stress 0.
                If Me.CircumferentialForces(I) < 0.0 Then
                    BucklingStresses(I) = Ratio_buc1_init
                    Buckled(I) = True
                    If Leff > 0.0 Then
                        CapacityFactors(I) = PmityDmin * Me.Areas(I) / Leff
                        CircumferentialStresses(I) = PmityDmin * PcrHOOP1 / Leff
                    End If
                Else
                    BucklingStresses(I) = 1000000.0
                    Buckled(I) = False
                End If
            End If
        End Sub

        ''' <summary>
        ''' Gives every stage the same wall section; an index outside the project's wall sections
        ''' falls back to the first, as the integrity check resets it.
        ''' </summary>
        Public Sub PassSameWallSectionIndex(ByVal WallSectionIndex As Integer, ByRef Walls() As WallDesign.Wall)
            ' A Nothing Walls array and a negative index also fall back to 0.
            If Walls Is Nothing OrElse WallSectionIndex > Walls.GetUpperBound(0) OrElse WallSectionIndex < 0 Then WallSectionIndex = 0
            For i = 0 To WallProperty.GetUpperBound(0)
                WallProperty(i) = WallSectionIndex
            Next
        End Sub

        ''' <summary>
        ''' The position option of an element placed at x (see ExaminePosition): 0 when x is the
        ''' wall's own X, else 3, the element keeps the X it was placed at.
        ''' </summary>
        Public Function DeterminePositionIndex(ByVal x As Double, ByRef section As SummaryTableBuilder.DesignSection, ByVal sideIndex As Integer) As Integer
            If Math.Round(x, 3) = Math.Round(section.Walls(sideIndex).MyWall.X, 3) Then Return 0
            Return 3
        End Function

        ''' <summary>
        ''' Project-level form: when the element does not use different sections, stage 0's index is
        ''' copied to every stage and checked against the project's wall list.
        ''' </summary>
        Public Sub PassSameWallSectionIndex(ByRef WS As CountryLookup.ProjectModel)
            If UseDifferentWallSections = False Then
                Dim wsi As Integer = WallProperty(0)
                PassSameWallSectionIndex(wsi, WS.Walls)
            End If
        End Sub
#Region "Move"

        ''' <summary>
        ''' Moves the element rigidly. Top and Bottom shift by the same dz, so Left (their
        ''' difference) stays valid, while Xoff is not recomputed.
        ''' </summary>
        Public Sub Move(ByRef dU As Double, ByRef dz As Double)
            XPosition += dU
            Top += dz
            Bottom += dz
        End Sub
#End Region

#Region "IO"
        ''' <summary>
        ''' Wraps every element in one node named by ID. Each element's ID is its zero-based
        ''' position in the list, and ReadXMLlist rebuilds them in document order.
        ''' </summary>
        Public Shared Sub WriteToXMLlist(ByRef w As System.Xml.XmlWriter, ByRef list As List(Of WallElement), ByRef ID As String)
            w.WriteStartElement(ID)
            w.WriteAttributeString("Description", "Plate Object")
            Dim cnt As Integer = -1
            For Each item In list
                cnt += 1
                item.WriteToXML(w, cnt)
            Next
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Child node names are the ones ReadXML matches: X carries XPosition and L carries Left.
        ''' CStr formats with the current culture, the same culture CDbl parses with on reading.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement("Plate_Element")
            w.WriteAttributeString("ID", ID)

            w.WriteElementString("Name", Name)  'String
            w.WriteElementString("WallIndex", CStr(WallIndex))  'integer
            w.WriteElementString("Xoff", CStr(Xoff))  'double
            w.WriteElementString("X", CStr(XPosition))  'double
            w.WriteElementString("Top", CStr(Top))  'double
            w.WriteElementString("Bottom", CStr(Bottom))  'double
            w.WriteElementString("L", CStr(Left))  'double
            w.WriteElementString("PositionOption", CStr(PositionOption))  'integer
            w.WriteElementString("IsSlave", CStr(IsSlave))  'boolean
            w.WriteElementString("UseDifferentWallSections", CStr(UseDifferentWallSections))  'boolean
            w.WriteElementString("FIX_ROT_top", CStr(FIX_ROT_top))  'boolean
            w.WriteElementString("FIX_ROT_bot", CStr(FIX_ROT_bot))  'boolean
            w.WriteElementString("FIX_TR_top", CStr(FIX_TR_top))  'boolean
            w.WriteElementString("FIX_TR_bot", CStr(FIX_TR_bot))  'boolean
            XmlStore.WriteBooleanArrayToXM(w, "IsActive", IsActive, "")  'boolean 
            XmlStore.WriteIntegerArrayToXML(w, "WallProperty", WallProperty, "")  'integer
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Clears outList first, then builds one element per Plate_Element node through the
        ''' parameterless constructor and ReadXML. Nodes with other names are skipped.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef list As XmlNodeList, ByRef outList As List(Of WallElement))
            outList.Clear()
            For Each n As XmlNode In list
                Select Case n.LocalName
                    Case "Plate_Element"
                        Dim newE As New WallElement
                        newE.ReadXML(n.ChildNodes)
                        outList.Add(newE)
                End Select

            Next
        End Sub

        ''' <summary>
        ''' Child nodes match by name in any order. Unknown names are ignored and absent ones leave
        ''' the field unchanged. CInt, CDbl and CBool throw on text they cannot convert, and nothing
        ''' here catches that.
        ''' </summary>
        Public Sub ReadXML(ByRef list As XmlNodeList)
            For Each n As XmlNode In list
                Select Case n.LocalName

                    Case "Name"
                        Name = n.InnerText
                    Case "WallIndex"
                        WallIndex = CInt(n.InnerText)
                    Case "Xoff"
                        Xoff = CDbl(n.InnerText)
                    Case "X"
                        XPosition = CDbl(n.InnerText)
                    Case "Top"
                        Top = CDbl(n.InnerText)
                    Case "Bottom"
                        Bottom = CDbl(n.InnerText)
                    Case "L"
                        Left = CDbl(n.InnerText)
                    Case "PositionOption"
                        PositionOption = CInt(n.InnerText)
                    Case "IsSlave"
                        IsSlave = CBool(n.InnerText)
                    Case "UseDifferentWallSections"
                        UseDifferentWallSections = CBool(n.InnerText)
                    Case "FIX_ROT_top"
                        FIX_ROT_top = CBool(n.InnerText)
                    Case "FIX_ROT_bot"
                        FIX_ROT_bot = CBool(n.InnerText)
                    Case "FIX_TR_top"
                        FIX_TR_top = CBool(n.InnerText)
                    Case "FIX_TR_bot"
                        FIX_TR_bot = CBool(n.InnerText)
                    Case "IsActive"
                        XmlStore.ReadBooleanArrayFromXML(n, IsActive)
                    Case "WallProperty"
                        XmlStore.ReadIntegerArrayFromXML(n, WallProperty)
                End Select
            Next

        End Sub

#End Region


    End Class
    ''' <summary>Plate wall kinds of Wall.WallType (12 corrugated sheet pile wall)</summary>
    Private Enum eWall
        Corrugated = 12
        ''' <summary>
        ''' SCBF sections are stepped over when IsSecondaryElement picks its bounding stage, and are
        ''' never marked buckled in ComputeHoopStresses.
        ''' </summary>
        SCBF = 13
    End Enum
End Module
