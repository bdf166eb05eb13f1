''' <summary>
''' Holds the strength and stiffness values of a vinyl sheet pile section and loads them from a
''' tab-separated section database text file. The database has one header row, then one section per
''' line, with the designation in the first column. ReadDataBaseList gathers the designations from
''' that file. PassMatchedSectionDataToWall finds one designation and copies its columns into the
''' wall's Sheet and SheetPile. If the file's unit code differs from the project's unit system, it
''' converts those values with UnitConversions and the SheetPile's own ModifyUnits. It then derives
''' the wall width from the section height and the project scale.
''' </summary>
Module SheetPileDataReader
    Public Class VinylSheetPile

        ''' <summary>
        ''' These seven values are in whatever unit system they were last loaded or converted into,
        ''' and ModifyUnits rescales them in place.
        ''' </summary>
        Public Mallow As Double
        Public Mult As Double
        Public Vallow As Double
        Public UltimateShear As Double
        Public YieldStress As Double 'Yield
        Public Fcreep As Double
        Public ElasticModulus As Double 'elasticity
        ''' <summary>
        ''' Every field is a Double, so the copy is fully independent of the source and later unit
        ''' changes to one do not affect the other.
        ''' </summary>
        Public Function Clone() As VinylSheetPile
            Dim r As New VinylSheetPile
            r.Mallow = Mallow
            r.Mult = Mult
            r.Vallow = Vallow
            r.UltimateShear = UltimateShear
            r.YieldStress = YieldStress
            r.Fcreep = Fcreep
            r.ElasticModulus = ElasticModulus
            Return r
        End Function
        ''' <summary>
        ''' Moments are multiplied by u.Moment / u.L, shears by u.PoissonRatio / u.L, and the three
        ''' stress values by u.DensityFactor. For example, Mallow 100 with Moment 2 and L 4 becomes
        ''' 50. Calling this twice applies the factors twice.
        ''' </summary>
        Public Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion, DoRound As Boolean)
            Mallow *= u.Moment / u.L
            Mult *= u.Moment / u.L
            Vallow *= u.PoissonRatio / u.L
            UltimateShear *= u.PoissonRatio / u.L
            YieldStress *= u.DensityFactor
            Fcreep *= u.DensityFactor
            ElasticModulus *= u.DensityFactor
            ' Moments are rounded to u.q decimals, shears to u.rF and stresses to u.n.
            If DoRound = True Then
                Mallow = Math.Round(Mallow, u.q)
                Mult = Math.Round(Mult, u.q)
                Vallow = Math.Round(Vallow, u.rF)
                UltimateShear = Math.Round(UltimateShear, u.rF)
                YieldStress = Math.Round(YieldStress, u.n)
                Fcreep = Math.Round(Fcreep, u.n)
                ElasticModulus = Math.Round(ElasticModulus, u.n)
            End If
        End Sub
        ''' <summary>
        ''' The caller must already have the writer positioned where a SheetPile element may start.
        ''' UltimateShear, YieldStress and ElasticModulus are written under the names Vult, Fy and
        ''' E.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement("SheetPile")
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("Mallow", Mallow)
            w.WriteElementString("Mult", Mult)
            w.WriteElementString("Vallow", Vallow)
            w.WriteElementString("Vult", UltimateShear)
            w.WriteElementString("Fy", YieldStress)
            w.WriteElementString("Fcreep", Fcreep)
            w.WriteElementString("E", ElasticModulus)
            w.WriteEndElement()
        End Sub
        Public Sub ReadXML(ByRef a As System.Xml.XmlNodeList)
            For Each s As System.Xml.XmlNode In a
                Select Case s.LocalName
                    Case "" : Continue For
                    Case "" : Mallow = s.InnerText
                    Case "" : Mult = s.InnerText
                    Case "" : Vallow = s.InnerText
                    Case "" : UltimateShear = s.InnerText
                    Case "" : YieldStress = s.InnerText
                    Case "" : Fcreep = s.InnerText
                    Case "" : ElasticModulus = s.InnerText
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Reads from the fixed VinylDB.txt path under the project folder.
        ''' </summary>
        Public Shared Function ReadDataBaseList() As List(Of String)
            Return ReadDataBaseList(UnitConversions.ProjectFolder & "Ops\Walls\VinylDB.txt")
        End Function
        ''' <summary>
        ''' Returns the first field of each data line that has more than two tab-separated fields.
        ''' Any read error is swallowed, so the list holds whatever was read before the failure, and
        ''' a missing file gives an empty list.
        ''' </summary>
        Public Shared Function ReadDataBaseList(ByRef LoadFndDBname As String) As List(Of String)
            ' File number 289 is shared with PassMatchedSectionDataToWall. It is closed first in
            ' case an earlier call left it open.
            Dim fileReader As Integer = 289
            Dim r As New List(Of String)
            Try
                FileClose(fileReader)
            Catch
            End Try
            Try
                FileOpen(fileReader, LoadFndDBname, OpenMode.Input)
                ' Skips the header row.
                LineInput(fileReader)
                While Not EOF(fileReader)
                    Dim r1 As String = LineInput(fileReader)
                    Dim r2() As String = r1.Split({Chr(9)})
                    If r2.Length > 2 Then
                        r.Add(r2(0))
                    End If
                End While
            Catch ex As Exception

            Finally
                ' Closes the file on both the normal path and the error path.
                FileClose(fileReader)
            End Try
            Return r
        End Function

        ''' <summary>
        ''' Uses the same fixed database path as ReadDataBaseList and maps any exception to False.
        ''' </summary>
        Public Shared Function PassMatchedSectionDataToWall(ByRef sDesignation As String, ByRef LoadWall As WallDesign.Wall, ByRef LoadStates As ProjectInfoHelper.ProjectInfo2) As Boolean
            Try
                Dim LoadFndDBname As String = UnitConversions.ProjectFolder & "Ops\Walls\VinylDB.txt"
                Return PassMatchedSectionDataToWall(sDesignation, LoadWall, LoadStates, LoadFndDBname)
            Catch
                Return False
            End Try
        End Function
        ''' <summary>
        ''' The designation match ignores case, and only the first matching line is used. The column
        ''' strings are converted to numbers implicitly. A non-numeric field throws, the exception
        ''' is caught, and the method returns False, but any wall fields assigned before that point
        ''' stay assigned.
        ''' </summary>
        Public Shared Function PassMatchedSectionDataToWall(ByRef sDesignation As String, ByRef LoadWall As WallDesign.Wall, ByRef LoadStates As ProjectInfoHelper.ProjectInfo2, ByRef LoadFndDBname As String) As Boolean
            Dim fileReader As Integer = 289
            Try
                FileClose(fileReader)
            Catch
            End Try
            Try
                FileOpen(fileReader, LoadFndDBname, OpenMode.Input)
                ' The header row is skipped so it is never compared with the designation.
                LineInput(fileReader)
                While Not EOF(fileReader)
                    Dim r1 As String = LineInput(fileReader)
                    Dim r2() As String = r1.Split({Chr(9)})
                    If r2.Length > 2 Then
                        If r2(0).ToUpper = sDesignation.ToUpper Then
                            ' Clears the wall's S, Sact, Spass and Swater before the new section's
                            ' data is loaded.
                            LoadWall.S = Nothing
                            LoadWall.Sact = Nothing
                            LoadWall.Spass = Nothing
                            LoadWall.Swater = Nothing
                            LoadWall.Sheet.Designation = r2(0)
                            LoadWall.Sheet.Manufacturer = r2(1)
                            LoadWall.Sheet.FlangeWidth = r2(3)
                            LoadWall.Sheet.Height = r2(2)
                            LoadWall.Sheet.Tf = r2(15)
                            LoadWall.Sheet.Tw = r2(15)
                            LoadWall.Sheet.Area = r2(16)
                            LoadWall.Sheet.Area *= 196.133
                            LoadWall.Sheet.Sxx = r2(17)
                            LoadWall.Sheet.Ixx = r2(18)
                            LoadWall.SheetPile.Mallow = r2(19)
                            LoadWall.SheetPile.Mult = r2(20)
                            LoadWall.Sheet.Mass = r2(23)
                            LoadWall.Sheet.Alpha = Nothing
                            LoadWall.Sheet.Shape = r2(25)
                            LoadWall.SheetPile.YieldStress = Nothing
                            LoadWall.SheetPile.UltimateShear = r2(27)
                            LoadWall.SheetPile.Vallow = r2(28)
                            LoadWall.SheetPile.ElasticModulus = r2(14)
                            LoadWall.SheetPile.Fcreep = Nothing

                            ' Column 66 holds the unit system the row was stored in. It is
                            ' compared with the project's UnitSystem below.
                            Dim Units As Integer = r2(66)
                            If Units = 3 Then
                                LoadWall.SheetPile.YieldStress = Nothing
                                LoadWall.SheetPile.Fcreep = Nothing
                            End If
                            ' Converts the sheet geometry and the pile strengths together with one
                            ' converter, so both end up in the project's units.
                            If LoadStates.UnitSystem <> Units Then
                                Dim uB As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(Units, LoadStates.UnitSystem)
                                UnitConversions.ModifyUnits_SheetPile(LoadWall.Sheet, uB, True)
                                LoadWall.SheetPile.ModifyUnits(uB, True)
                            End If
                            ' Uses the height after conversion. For example, Height 18 with Scale
                            ' 12 gives Width 1.5.
                            LoadWall.Width = System.Math.Round(LoadWall.Sheet.Height / LoadStates.Scale, 2)
                            Try
                                ' Closes the file before the early return, and the Finally block
                                ' closes it again under its own Try.
                                FileClose(fileReader)
                            Catch
                            End Try
                            Return True
                        End If
                    End If
                End While
            Catch
            Finally
                Try
                    FileClose(fileReader)
                Catch
                End Try
            End Try
            ' Reached when no line matches or when reading fails.
            Return False
        End Function
    End Class
End Module
