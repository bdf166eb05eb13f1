' Holds the lateral pile analysis settings. It loads them from XML child elements, saves and
' restores a depth-indexed table of P and y multipliers, and interpolates multipliers at a given
' depth. It also supplies default tables and depth lists. ReadFromXML matches each element name to
' a field and hands the "PYmult" element to ReadPYmultFromXML, which relies on "Points" arriving
' before any "Point" because only "Points" allocates the array. ReturnPYmultsAtDepth assumes the
' table rises in depth, which SortPYmult arranges. Values are assigned straight from element text,
' so conversion follows each field's declared type.
Partial Module MOD_HelicalPileAnalysisSettings

    Partial Public Class LateralPileAnalysisAssumptions

        ' 0 = Static, 1 = Cyclic
        ' 2 = Dynamic(Earthquake)





        ' report stress only at these depths



        ' tolerance controls


        ' dynamic analysis controls


        ' axial analysis controls
        ' moment about XX is defined by axial loads acting on the y direction = radius of helics in the y direction
        ' moment about YY is defined by axial loads acting on the x direction = radius of helics in the x direction
        ' moment direction = 0 only the negative y acts with respect to the center
        ' moment direction = 1 only the positive y acts with respect to the center
        ' moment direction = 2 both act with opposite sign

        Public Sub ReadFromXML(ByRef w As Xml.XmlNode)

            ' Unmatched element names are skipped, so any setting missing from the XML keeps the
            ' value it already had.
            For Each xL As Xml.XmlNode In w.ChildNodes

                Select Case xL.LocalName

                    Case "AnalysisType"
                        AnalysisType = xL.InnerText
                    Case "HeadIsFixedForRotation"
                        HeadIsFixedForRotation = xL.InnerText

                    Case "IsCyclicLoading"
                        IsCyclicLoading = xL.InnerText
                    Case "NoCycles"
                        NoCycles = xL.InnerText
                    Case "NonLinearPile"
                        NonLinearPile = xL.InnerText
                    Case "EstimatePropertiesFromSPTorCPT"
                        EstimatePropertiesFromSPTOrCPT = xL.InnerText
                    Case "DX"
                        ReadDoubleArrayFromXML(xL, DX)
                    Case "UsePYmultipliers"
                        UsePYmultipliers = xL.InnerText

                    Case "PYmult"
                        ReadPYmultFromXML(xL)

                    Case "ReportAtDXlevel"
                        ReportAtDXlevel = xL.InnerText

                    Case "DXreport"
                        DXreport = xL.InnerText
                    Case "IgnoreGeorgiadisCorrect"
                        IgnoreGeorgiadisCorrect = xL.InnerText
                    Case "IncludePdeltaEffects"
                        IncludePdeltaEffects = xL.InnerText
                    Case "UseCustomTolerance"
                        UseCustomTolerance = xL.InnerText
                    Case "CustomTolerancePercent"
                        CustomTolerancePercent = xL.InnerText

                    Case "DYN_dt"
                        DYN_dt = xL.InnerText
                    Case "DYN_N"
                        DYN_N = xL.InnerText

                    Case "MomentDirectionXX"
                        MomentDirectionXX = xL.InnerText
                    Case "MomentDirectionYY"
                        MomentDirectionYY = xL.InnerText
                End Select

            Next
        End Sub



        Public Sub SetDefaultPYmult()
            ' Two points at depths 0 and 1, both with multipliers of 1, so a lookup at any depth
            ' leaves soil resistance and deflection unscaled.
            ReDim PYmult(1)
            PYmult(0).D = 0
            PYmult(0).P = 1.0#
            PYmult(0).y = 1.0#
            PYmult(1).D = 1.0#
            PYmult(1).P = 1.0#
            PYmult(1).y = 1.0#
        End Sub

        Public Sub WritePYmultToXM(ByRef x As Xml.XmlWriter, ByRef ID As String)
            x.WriteStartElement("PYmult")
            x.WriteAttributeString("ID", ID)


            ' The "Points" element stores the upper bound, not the count. Two points write 1, and
            ' an empty table writes -1 with no Point elements.
            Dim u As Integer = -1
            If IsNothing(PYmult) = False Then
                u = PYmult.GetUpperBound(0)
            End If
            x.WriteElementString("Points", CStr(u))
            If u >= 0 Then
                For i As Integer = 0 To u
                    x.WriteStartElement("Point")
                    ' The reader uses this index to place each point, so points keep their slots
                    ' after a round trip.
                    x.WriteAttributeString("ID", i)
                    x.WriteElementString("D", PYmult(i).D)
                    x.WriteElementString("P", PYmult(i).P)
                    x.WriteElementString("Y", PYmult(i).y)
                    x.WriteEndElement()
                Next
            End If


            x.WriteEndElement()
        End Sub


        Public Sub ReadPYmultFromXML(ByRef xL As Xml.XmlNode)
            Dim u As Integer = -1
            ' Clearing first means a negative or absent "Points" value leaves PYmult as Nothing.
            ' Any later "Point" element then has no array to fill, so "Points" must come first.
            PYmult = Nothing
            For Each xnL As Xml.XmlNode In xL.ChildNodes
                Select Case xnL.LocalName
                    Case "Points"
                        u = xnL.InnerText
                        If u >= 0 Then
                            ReDim PYmult(u)
                        End If
                    Case "Point"
                        ' The ID attribute picks the slot, so points may be listed in any order,
                        ' but each ID must lie within 0 to the "Points" value.
                        Dim ID As Integer = xnL.Attributes("ID").InnerText
                        For Each x As Xml.XmlNode In xnL.ChildNodes
                            Select Case x.LocalName
                                Case "D"
                                    PYmult(ID).D = x.InnerText
                                Case "P"
                                    PYmult(ID).P = x.InnerText
                                Case "Y"
                                    PYmult(ID).y = x.InnerText
                            End Select
                        Next

                End Select
            Next
        End Sub


        ''' <summary>
        ''' Exchange sort on depth that swaps D, P and y together so each row stays whole. For
        ''' example, depths 3, 1, 2 become 1, 2, 3.
        ''' </summary>
        Public Sub SortPYmult()
            If IsNothing(PYmult) Then Exit Sub
            Dim uB As Integer = PYmult.GetUpperBound(0)
            ' A one-point table is already in order.
            If uB = 0 Then Exit Sub
            Dim i As Integer
            Dim j As Integer
            For i = 0 To uB - 1
                For j = i + 1 To uB
                    If PYmult(i).D > PYmult(j).D Then
                        SwapValues(PYmult(i).D, PYmult(j).D)
                        SwapValues(PYmult(i).P, PYmult(j).P)
                        SwapValues(PYmult(i).y, PYmult(j).y)
                    End If
                Next
            Next

        End Sub

        Public Function ReturnPYmultsAtDepth(ByRef MyDepth As Double) As LateralPYmult
            ' These neutral values of 1 are returned when multipliers are turned off or no table
            ' exists.
            ReturnPYmultsAtDepth.D = 0
            ReturnPYmultsAtDepth.P = 1.0#
            ReturnPYmultsAtDepth.y = 1.0#
            If UsePYmultipliers AndAlso IsNothing(PYmult) = False Then

                Dim uB As Integer = PYmult.GetUpperBound(0)

                ' The first point's values are kept for depths above the first D, and for a
                ' one-point table at every depth.
                ReturnPYmultsAtDepth.P = PYmult(0).P
                ReturnPYmultsAtDepth.y = PYmult(0).y
                If uB <> 0 Then

                    ' Depths at or below the last point hold the last point's values, with no
                    ' extrapolation.
                    If MyDepth >= PYmult(uB).D Then
                        ReturnPYmultsAtDepth.P = PYmult(uB).P
                        ReturnPYmultsAtDepth.y = PYmult(uB).y
                    End If

                    ' Each segment that brackets the depth sends its endpoints to
                    ' Find_VALinBetweenX. A depth on a shared boundary matches two segments, and
                    ' the later one wins. With depths 0, 2, 4, a lookup at 2 keeps the result of
                    ' the segment from 2 to 4.
                    For i As Integer = 0 To uB - 1
                        If MyDepth >= PYmult(i).D And MyDepth <= PYmult(i + 1).D Then
                            ReturnPYmultsAtDepth.P = Find_VALinBetweenX(MyDepth, PYmult(i).D, PYmult(i).P, PYmult(i + 1).D, PYmult(i + 1).P)
                            ReturnPYmultsAtDepth.y = Find_VALinBetweenX(MyDepth, PYmult(i).D, PYmult(i).y, PYmult(i + 1).D, PYmult(i + 1).y)
                        End If
                    Next
                End If
            End If

            ' D reports the requested depth rather than a table depth.
            ReturnPYmultsAtDepth.D = MyDepth

        End Function
        ''' <summary>
        ''' Builds a flat two-point table from depth 0 to MyDepth. Depths in between get Puser and
        ''' Yuser, and deeper depths hold them as well.
        ''' </summary>
        Public Sub SetPYMult(ByRef Puser As Double, ByRef Yuser As Double, ByRef MyDepth As Double)
            ReDim PYmult(1)

            PYmult(0).D = 0
            PYmult(0).y = Yuser
            PYmult(0).P = Puser

            PYmult(1).D = MyDepth
            PYmult(1).y = Yuser
            PYmult(1).P = Puser

        End Sub

        Public Sub SetDefaultDX(ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            ReDim DX(10)
            'meters area
            Select Case MyI.UnitSystem
                ' UnitSystem 1 takes this list as written, with no conversion.
                Case 1

                    DX = {0.0#, 0.1, 0.25, 0.375, 0.5, 0.75, 1.0, 1.5, 2.0, 4.0, 10}

                Case Else
                    ' Every other unit system takes this list and scales each entry by MyI.ConvLD,
                    ' so 0.1 becomes 0.1 times ConvLD.
                    DX = {0.0#, 0.002, 0.005, 0.01, 0.015, 0.02, 0.03, 0.05, 0.07, 0.1, 0.3}

                    Dim uB As Integer = DX.GetUpperBound(0)
                    For I As Integer = 0 To uB
                        DX(I) *= MyI.ConvLD
                    Next

            End Select
        End Sub

    End Class

End Module
