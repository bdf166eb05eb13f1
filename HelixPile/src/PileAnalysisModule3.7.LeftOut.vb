Partial Module PileAnalysisModule3
    Partial Public Class DepthMultiplierTable
        'Pile group properties


        'COMMON properties

        'PY Options


        Public Sub New(ByRef U As ProjectInfoHelper.ProjectInfo2)

            ' Same defaults as the parameterless constructor, but the unit settings come from U.
            ' SetDefaultPY must run before DX or DXreport is read.
            AnalysisType = 0
            UsePYmultipliers = False
            NoCycles = BinaryResources.GetInt(2258)

            NonLinearPile = False
            IgnoreGeorgiadisCorrect = False
            ConsiderGroupEffect = False
            IncludePdeltaEffects = False

            SetDefaultPY(U)
            SetDefaultPYmult()
        End Sub

        ''' <summary>
        ''' Copies the essential properties to P2
        ''' </summary>
        Public Sub Copy(ByRef P2 As DepthMultiplierTable)
            ' P2 is ByRef, so a Nothing target is replaced by a new instance that the caller
            ' receives. ReportAtDXlevel, DXreport, ConvergenceMode, UseDefaultCurves and
            ' MultipliersLoaded are not copied and keep the target's values.
            If P2 Is Nothing Then P2 = New DepthMultiplierTable
            P2.HeadIsFixedForRotation = HeadIsFixedForRotation
            P2.AnalysisType = AnalysisType
            P2.IsCyclicLoading = IsCyclicLoading
            P2.NoCycles = NoCycles
            P2.NonLinearPile = NonLinearPile
            P2.UsePYmultipliers = UsePYmultipliers
            P2.ConsiderGroupEffect = ConsiderGroupEffect
            P2.IgnoreGeorgiadisCorrect = IgnoreGeorgiadisCorrect
            P2.IncludePdeltaEffects = IncludePdeltaEffects

            P2.UseCustomTolerance = UseCustomTolerance
            P2.CustomTolerancePercent = CustomTolerancePercent


            GeometryHelpers.Array_Copy(DX, P2.DX, BinaryResources.GetDouble(3))
            P2.MomentDirectionXX = MomentDirectionXX
            P2.MomentDirectionYY = MomentDirectionYY
            ' PYmult is rebuilt into a new array of the same length, so the target does not share
            ' the source array. A Nothing source leaves the target Nothing.
            If PYmult Is Nothing Then
                P2.PYmult = Nothing
            Else
                Dim MaxRow = PYmult.GetUpperBound(0)
                ReDim P2.PYmult(MaxRow)
                For j = 0 To MaxRow
                    P2.PYmult(j).Diameter = PYmult(j).Diameter
                    P2.PYmult(j).PushForce = PYmult(j).PushForce
                    P2.PYmult(j).PushDisplacement = PYmult(j).PushDisplacement
                Next
            End If
        End Sub

        ''' <summary>
        ''' DX is resized to a count from BinaryResources and filled with constants. The set for
        ''' unit system 1 differs from the set for other systems. Slots that receive no assignment
        ''' stay 0.
        ''' </summary>
        Public Sub SetDefaultPY(ByRef U As ProjectInfoHelper.ProjectInfo2)
            ReDim DX(BinaryResources.GetInt(20) - 1)

            If U.UnitSystem = 1 Then
                DX(0) = BinaryResources.GetDouble(8) : DX(1) = BinaryResources.GetDouble(467) : DX(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(1) : DX(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(491) : DX(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(17) : DX(BinaryResources.GetInt(16)) = BinaryResources.GetDouble(234) : DX(BinaryResources.GetInt(17)) = BinaryResources.GetDouble(9) : DX(BinaryResources.GetInt(18)) = BinaryResources.GetDouble(83) : DX(BinaryResources.GetInt(19)) = BinaryResources.GetDouble(11)
            Else
                DX(0) = BinaryResources.GetDouble(8) : DX(1) = BinaryResources.GetDouble(1) : DX(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(17) : DX(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(9) : DX(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(83) : DX(BinaryResources.GetInt(16)) = BinaryResources.GetDouble(11) : DX(BinaryResources.GetInt(17)) = BinaryResources.GetDouble(101) : DX(BinaryResources.GetInt(18)) = BinaryResources.GetDouble(315) : DX(BinaryResources.GetInt(19)) = BinaryResources.GetDouble(60)
                If U.UnitSystem > BinaryResources.GetInt(3) Then
                    ' fac = MaterialTable(1).Dx / MaterialTable(U.UnitSystem - 1).Dx. Example: Dx
                    ' values 1 and 0.5 give fac 2, which doubles every step.
                    Dim fac = UnitConversions.MaterialTable(1).Dx / UnitConversions.MaterialTable(U.UnitSystem - 1).Dx
                    For i = 0 To DX.GetUpperBound(0)
                        DX(i) *= fac
                    Next
                End If
            End If

            ' DXreport copies one DX slot, so it must be set after DX is filled.
            DXreport = DX(BinaryResources.GetInt(2))
            ReportAtDXlevel = False

        End Sub


        ''' <summary>
        ''' Converts stored lengths in place: DX by U.Dx, and PYmult diameters by U.L with force and
        ''' displacement untouched. Rounding, when asked for, uses U.j and U.h digits. A second call
        ''' applies the factors again.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            If DX IsNot Nothing Then
                For i = 0 To DX.GetUpperBound(0)
                    DX(i) *= U.Dx
                Next
                If DoRound Then
                    For i = 0 To DX.GetUpperBound(0)
                        DX(i) = Math.Round(DX(i), U.j)
                    Next
                End If
            End If
            If PYmult IsNot Nothing Then
                For i = 0 To PYmult.GetUpperBound(0)
                    PYmult(i).Diameter *= U.L
                Next
                If DoRound Then
                    For i = 0 To PYmult.GetUpperBound(0)
                        PYmult(i).Diameter = Math.Round(PYmult(i).Diameter, U.h)
                    Next
                End If
            End If
        End Sub

#Region "Load from XML"

        ''' <summary>
        ''' Matches child elements by name and assigns InnerText through implicit VB conversion, so
        ''' text that does not convert throws. Unknown names are ignored, and missing elements keep
        ''' their current values.
        ''' </summary>
        Sub ReadFromXML(ByRef ParentNode As Xml.XmlNode)

            For Each N As Xml.XmlNode In ParentNode.ChildNodes
                Select Case N.LocalName
                    Case "IncludePdeltaEffects" : IncludePdeltaEffects = N.InnerText
                    Case "HeadIsFixedForRotation" : HeadIsFixedForRotation = N.InnerText
                    Case "AnalysisType" : AnalysisType = N.InnerText
                    Case "IsCyclicLoading" : IsCyclicLoading = N.InnerText
                    Case "NoCycles" : NoCycles = N.InnerText
                    Case "NonLinearPile" : NonLinearPile = N.InnerText
                    ' ConsiderGroupEffect is stored under "UseEPrimeForClayBeta", the same name
                    ' WriteToXML uses.
                    Case "UseEPrimeForClayBeta" : ConsiderGroupEffect = N.InnerText
                    Case "DX" : XmlStore.ReadDoubleArrayFromXML(N, DX)
                    Case "UsePYmultipliers" : UsePYmultipliers = N.InnerText
                    Case "ReadPYMulFromXML" : ReadPYmultFromXML(N)
                    Case "ReportAtDXlevel" : ReportAtDXlevel = N.InnerText
                    Case "DXreport" : DXreport = N.InnerText
                    Case "IgnoreGeorgiadisCorrect" : IgnoreGeorgiadisCorrect = N.InnerText
                    Case "UseCustomTolerance" : UseCustomTolerance = N.InnerText
                    Case "CustomTolerancePercent" : CustomTolerancePercent = N.InnerText
                    Case "DYN_dt" : DYN_dt = N.InnerText
                    Case "DYN_N" : DYN_N = N.InnerText
                    Case "MomentDirectionXX" : MomentDirectionXX = N.InnerText
                    Case "MomentDirectionYY" : MomentDirectionYY = N.InnerText
                End Select
            Next
        End Sub

#End Region

#Region "Save to XML"
        ''' <summary>
        ''' Writes one "AnalysisOptions" element tagged with ID, with each field as text. The PYmult
        ''' block is nested inside before the element is closed.
        ''' </summary>
        Sub WriteToXML(ByRef x As Xml.XmlWriter, ID As String)
            x.WriteStartElement("AnalysisOptions")
            x.WriteAttributeString("id", ID)

            x.WriteElementString("AnalysisType", AnalysisType)
            x.WriteElementString("HeadIsFixedForRotation", HeadIsFixedForRotation)
            x.WriteElementString("IsCyclicLoading", IsCyclicLoading)
            x.WriteElementString("NoCycles", NoCycles)
            x.WriteElementString("NonLinearPile", NonLinearPile)
            x.WriteElementString("UseEPrimeForClayBeta", ConsiderGroupEffect)
            XmlStore.WriteDoubleArrayToXM(x, "DX", DX, "")
            x.WriteElementString("UsePYmultipliers", UsePYmultipliers)
            x.WriteElementString("ReportAtDXlevel", ReportAtDXlevel)
            x.WriteElementString("DXreport", DXreport)
            x.WriteElementString("IgnoreGeorgiadisCorrect", IgnoreGeorgiadisCorrect)
            x.WriteElementString("IncludePdeltaEffects", IncludePdeltaEffects)

            x.WriteElementString("UseCustomTolerance", UseCustomTolerance)
            x.WriteElementString("CustomTolerancePercent", CustomTolerancePercent)


            x.WriteElementString("DYN_dt", DYN_dt)
            x.WriteElementString("DYN_N", DYN_N)
            x.WriteElementString("MomentDirectionXX", MomentDirectionXX)
            x.WriteElementString("MomentDirectionYY", MomentDirectionYY)

            WritePYmultToXM(x, "id")
            x.WriteEndElement()
        End Sub

#End Region

#Region "Material Cyclic Properties"

        Public Sub SetDefaultPYmult()
            ' Sized from GetInt(3), with the first two rows set to constants. Any further rows
            ' keep default values.
            ReDim PYmult(BinaryResources.GetInt(3) - 1)
            PYmult(0).Diameter = BinaryResources.GetDouble(8)
            PYmult(0).PushForce = BinaryResources.GetDouble(9)
            PYmult(0).PushDisplacement = BinaryResources.GetDouble(9)

            PYmult(1).Diameter = BinaryResources.GetDouble(9)
            PYmult(1).PushForce = BinaryResources.GetDouble(9)
            PYmult(1).PushDisplacement = BinaryResources.GetDouble(9)
        End Sub

#End Region

#Region "READ/WRITE XML"

        ''' <summary>
        ''' Count is written as the upper bound, not the row count: -1 means no array and 0 means
        ''' one row. Each row is an ArrayColumn whose id is its index, with D, P and y children.
        ''' </summary>
        Public Sub WritePYmultToXM(ByRef Writer As Xml.XmlWriter, ByRef ID As String)
            Writer.WriteStartElement("ArrayDefinition")
            Writer.WriteAttributeString("id", ID)

            Dim numRows As Integer = -1
            If PYmult IsNot Nothing Then numRows = PYmult.GetUpperBound(0)
            Writer.WriteElementString("Count", numRows)
            If numRows >= 0 Then
                For i = 0 To numRows
                    Writer.WriteStartElement("ArrayColumn")
                    Writer.WriteAttributeString("id", i)
                    Writer.WriteElementString("D", PYmult(i).Diameter)
                    Writer.WriteElementString("P", PYmult(i).PushForce)
                    Writer.WriteElementString("y", PYmult(i).PushDisplacement)

                    Writer.WriteEndElement()
                Next
            End If

            Writer.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Starts from Nothing, so a missing or negative Count leaves PYmult Nothing. Count must
        ''' come before any ArrayColumn, because columns index into the array sized from Count, and
        ''' column ids must lie within 0..Count.
        ''' </summary>
        Sub ReadPYmultFromXML(ByRef ParentNode As Xml.XmlNode)
            Dim numRows As Integer = -1
            PYmult = Nothing
            For Each N As Xml.XmlNode In ParentNode.ChildNodes
                Select Case N.LocalName
                    ' Count is read back as the upper bound that WritePYmultToXM wrote.
                    Case "Count" : numRows = N.InnerText : If numRows >= 0 Then ReDim PYmult(numRows) : Continue For
                    Case "ArrayColumn"
                        Dim col As Integer = N.Attributes("id").InnerText
                        For Each NC As Xml.XmlNode In N.ChildNodes
                            Select Case NC.LocalName
                                Case "D" : PYmult(col).Diameter = NC.InnerText : Continue For
                                Case "P" : PYmult(col).PushForce = NC.InnerText : Continue For
                                Case "y" : PYmult(col).PushDisplacement = NC.InnerText : Continue For
                            End Select
                        Next

                End Select
            Next
        End Sub

        ''' <summary>
        ''' Exchange sort by ascending diameter. All three fields are swapped together so each row
        ''' stays paired. Example: diameters 2, 0.5, 1 become 0.5, 1, 2.
        ''' </summary>
        Public Sub SortPYmult()

            If PYmult IsNot Nothing Then
                Dim n = PYmult.GetUpperBound(0)
                ' A single row (upper bound 0) needs no sorting.
                If n = 0 Then Exit Sub
                For i = 0 To n - 1
                    For j = i + 1 To n
                        If PYmult(i).Diameter > PYmult(j).Diameter Then
                            GeometryHelpers.SwapValues(PYmult(i).Diameter, PYmult(j).Diameter)
                            GeometryHelpers.SwapValues(PYmult(i).PushForce, PYmult(j).PushForce)
                            GeometryHelpers.SwapValues(PYmult(i).PushDisplacement, PYmult(j).PushDisplacement)
                        End If
                    Next
                Next
            End If


        End Sub


#End Region

    End Class
End Module
