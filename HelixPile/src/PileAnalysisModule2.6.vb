Imports System.Math

Partial Module PileAnalysisModule2
    Partial Public Class PileModel
        ''' <summary>
        ''' Returns an array of one or two Doubles (typed as Object, since there is no As clause).
        ''' Each value is a section's db scaled by GeneralInfo.x and halved, for the layer section
        ''' found at elevation z. Section q covers z values between _topDepth minus its UpperBound
        ''' (below) and _topDepth minus its LowerBound (above). Every comparison rounds both sides
        ''' to four decimals, so z = 3.00004 matches an edge at 3.0.
        ''' </summary>
        Public Function getPerimeterAtZ(z As Double)

            ' Strict interior test: z lies inside section q but not on either edge. For example,
            ' _topDepth 10, LowerBound 2 and UpperBound 5 give a range of 5 < z < 8, so z = 6
            ' returns one value. This loop starts at index 1.
            For q = 1 To _layerSections.Count - 1
                If Math.Round(_topDepth - _layerSections(q).LowerBound, 4) > Math.Round(z, 4) And Math.Round(_topDepth - _layerSections(q).UpperBound, 4) < Math.Round(z, 4) Then Return {CountryLookup.NonHelicalSections(_layerSections(q).NonHelicalIndex).db * CountryLookup.GeneralInfo.x / 2}
            Next

            ' On-edge cases at the two ends: z equal to the first section's LowerBound edge, or to
            ' the last section's UpperBound edge, returns that single section's value.
            If Math.Round(_topDepth - _layerSections(0).LowerBound, 4) = Math.Round(z, 4) Then
                Return {CountryLookup.NonHelicalSections(_layerSections(0).NonHelicalIndex).db * CountryLookup.GeneralInfo.x / 2}
            ElseIf Math.Round(_topDepth - _layerSections.Last.UpperBound, 4) = Math.Round(z, 4) Then
                Return {CountryLookup.NonHelicalSections(_layerSections.Last.NonHelicalIndex).db * CountryLookup.GeneralInfo.x / 2}
            Else
                ' Inner edges: z on the UpperBound edge of section q is where section q+1 begins.
                ' The loop stops at Count - 2, so q + 1 is always a valid index.
                For q = 1 To _layerSections.Count - 2
                    If Math.Round(_topDepth - _layerSections(q).UpperBound, 4) = Math.Round(z, 4) Then
                        ' If both sections have the same db after rounding, one value is returned.
                        ' Otherwise the result holds two values, section q first and then q+1.
                        If Math.Round(CountryLookup.NonHelicalSections(_layerSections(q).NonHelicalIndex).db, 4) = Math.Round(CountryLookup.NonHelicalSections(_layerSections(q + 1).NonHelicalIndex).db, 4) Then
                            Return {CountryLookup.NonHelicalSections(_layerSections(q).NonHelicalIndex).db * CountryLookup.GeneralInfo.x / 2}
                        Else
                            Return {CountryLookup.NonHelicalSections(_layerSections(q).NonHelicalIndex).db * CountryLookup.GeneralInfo.x / 2, CountryLookup.NonHelicalSections(_layerSections(q + 1).NonHelicalIndex).db * CountryLookup.GeneralInfo.x / 2}
                        End If
                    End If

                Next
                ' Nothing matched. After the message box, no Return runs, so the caller receives
                ' Nothing rather than an array.
                MsgBox("No Macth error! getPerimeterAtZ. ", CType(BinaryResources.GetInt(27), MsgBoxStyle))
            End If
        End Function
        ''' <summary>
        ''' Writes to file number 1, which the caller must already have open, and uses file number 2
        ''' for the displacement list. Each count printed is a collection size plus one.
        ''' </summary>
        Sub Pushover3DFEMsingle(prefix$, patternId%)
            Nodes(0).recordDispRecorder(patternId + 1)
            PrintLine(1, "      Nodes               " & Nodes.Count + 1)
            PrintLine(1, "      Elements            " & SecondaryItems.Count + 1)
            PrintLine(1, "      EquationInstances   " & SecondaryItems.Count + Elements.Count + 1)
            PrintLine(1, "      FiniteElements      " & SecondaryItems.Count + 1)
            ' Closes file 2 in case an earlier write left it open. The error raised when it is not
            ' open is swallowed.
            Try
                FileClose(2)
            Catch ex As Exception
            End Try
            ' Target name is prefix followed by "`DX". GetResultspushover3DfemSingle waits for and
            ' then deletes this same name, so both must stay in step.
            FileOpen(2, prefix & "`DX", OpenMode.Output)
            For q = 1 To PrimaryResults.DX.GetUpperBound(0) + 1
                Dim dx = PrimaryResults.DX(q - 1) * CountryLookup.GeneralInfo.x
                ' A scaled value equal to one BinaryResources constant is replaced by another
                ' before it is written, one value per line.
                If dx = BinaryResources.GetDouble(8) Then dx = BinaryResources.GetDouble(811)
                PrintLine(2, dx)
            Next
            FileClose(2)
            ' Node range for the pushover record: one past the SecondaryItems count, and that plus
            ' the Elements count. For example, 20 items and 19 elements give 21 and 40.
            Dim NodeFrom As Single = SecondaryItems.Count + 1
            Dim NodeTo As Single = SecondaryItems.Count + Elements.Count + 1
            AnalysisFileIO.recordPushoverANalysis3D(1, patternId + 1, NodeFrom, NodeTo, PrimaryResults.DX.GetUpperBound(0) + 1, patternId, PrimaryResults.UseCustomTolerance, PrimaryResults.CustomTolerancePercent)
        End Sub
        ''' <summary>
        ''' Reads back what Pushover3DFEMsingle and the run produced for this prefix. It fills
        ''' curves and pointCount through ByRef, then removes the files.
        ''' </summary>
        Sub GetResultspushover3DfemSingle(prefix$, ByRef curves() As MOD_HelicalPileResults.LateralPilePushOverResult, ByRef pointCount As Integer)
            FileUtilities.DefaultLog.WriteMSG("Reading Pushover Curve For Pile Group" & prefix & "...")
            ' Waits first on the "`DX" file, then on disp file 1, with timing arguments taken from
            ' BinaryResources.
            UnitConversions.WaitFileToOpen(prefix & "`DX", BinaryResources.GetFloat(26), BinaryResources.GetFloat(30))
            UnitConversions.WaitIfFileExists(prefix & "`DX", BinaryResources.GetFloat(26), BinaryResources.GetFloat(30))
            FileUtilities.DefaultLog.WriteMSG("Reading Pushover Curve For Group " & prefix & "...Now Done")
            UnitConversions.WaitFileToOpen(prefix & "`" & 1 & "`disp", BinaryResources.GetFloat(26), BinaryResources.GetFloat(58))
            UnitConversions.WaitIfFileExists(prefix & "`" & 1 & "`disp", BinaryResources.GetFloat(26), BinaryResources.GetFloat(58))
            ' Reading happens before any deletion, so the files are consumed while they still
            ' exist.
            AnalysisFileIO.getPushoverFY(prefix, curves, pointCount)
            ' Deletes disp files numbered 1 through curves.Length.
            ' My.Computer.FileSystem.DeleteFile throws if a file is absent, so every such number
            ' must have been written.
            For q = 1 To curves.Length
                My.Computer.FileSystem.DeleteFile(prefix & "`" & q & "`disp")
            Next
            My.Computer.FileSystem.DeleteFile(prefix & "`DX")
        End Sub
        ''' <summary>
        ''' Emits one pile of a group into file 1 and returns the id of Nodes(0). ntag and ntagSec
        ''' are tag bases shared across piles, which lets several piles live in one script.
        ''' </summary>
        Function ModelTclPilegroupFEM(ByRef op As MOD_Helical.Helical_Pile, ByRef ntag%, ByRef ntagSec%, ByRef etag%, ByRef zFirstSection#)
            If PrimaryResults.NonLinearPile Then
                ' Material tags are ntag plus each material's id. Section tags run ntagSec+1,
                ' ntagSec+2 and so on. Both are written only for a nonlinear pile.
                For q = 1 To _materials.Count
                    _materials(q - 1).printmaterial(ntag + _materials(q - 1).id)
                Next
                For q = 1 To _sections.Count
                    _sections(q - 1).SectionRecorder(ntagSec + q)
                Next
            End If
            For q = 1 To Nodes.Count
                Nodes(q - 1).recordNode3D()
            Next
            ' Node 0 is restrained only in its sixth degree of freedom.
            Nodes(0).recordfixity3D(0, 0, 0, 0, 0, 1)
            ' When _rotationAngle equals the BinaryResources value, a fixed equalDOF line is
            ' written. Otherwise the line carries minus the sine and the cosine of the angle after
            ' scaling by BinaryResources factors.
            If _rotationAngle = BinaryResources.GetFloat(20) Then
                PrintLine(1, "equalDOF " & etag & " 5 1 3")
            Else
                PrintLine(1, "equalDOF " & etag & " " & -Sin(_rotationAngle / BinaryResources.GetFloat(57) * BinaryResources.GetFloat(2) * BinaryResources.GetDouble(10)) & " " & Cos(_rotationAngle / BinaryResources.GetFloat(57) * BinaryResources.GetFloat(2) * BinaryResources.GetDouble(10)) & "")
            End If

            For q = 1 To Elements.Count
                ' Each element's section index is Kind minus ntagSec, clamped to 0 when the
                ' difference is negative.
                Elements(q - 1).recordElement3D(_sections(Max(Elements(q - 1).Kind - ntagSec, 0)), etag)
            Next
            ' The base is advanced only after the elements have used the old one. Because it is
            ' ByRef, the next pile written gets section tags beyond this pile's tags.
            ntagSec = ntagSec + _sections.Count
            Return Nodes(0).id

        End Function

    End Class

End Module
