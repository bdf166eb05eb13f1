' Builds the project's soil list and borings from the geology layers of an imported Dingo file.
' Soils are registered first, one per distinct code and description, because each boring layer
' later refers to its soil by its index in P3.Sleeves. Layers are then grouped by LocationId, one
' boring per location, with each elevation taken as the project reference minus the layer's top
' depth. A placeholder boring stays at index 0 of P3.Borings, so imported borings start at index
' 1, and soil names are shortened only after every index has been assigned.
Imports System.Drawing.Text
Imports System.Text.Json
Imports System.Windows.Forms.AxHost
Imports Elegant.Ui
Imports HelixPile.NcrossIsoparametric
Imports HelixPile.Shapes
Imports Microsoft.VisualBasic.ApplicationServices

Partial Module MOD_ImportDingo
    Partial Public Class DingoImporter



#Region "geology"


        Public Sub ImportBoringsFromDingo(ByRef d As DingoFile, ByRef P3 As CountryLookup.ProjectModel)
            If d.GeologyLayers Is Nothing Then Return

            Dim defaultGWL As Double = 3
            If d.ProjectInfo.GroundWaterLevel.HasValue Then
                ' TryParse sets defaultGWL to 0, not 3, when the text does not parse; 3 remains
                ' only when no level is given at all.
                Double.TryParse(d.ProjectInfo.GroundWaterLevel.Value, defaultGWL)
            End If

            ' --- 1. Knjiga soil layer-ja
            EarthPressure.SoilLayer2.ResizeList(P3.Sleeves, 0)
            For Each gl In d.GeologyLayers
                ' A layer with an empty code gets no soil here, so it later finds no index and is
                ' left out of its boring.
                If gl.GeologyCode <> "" Then
                    Dim ix = EarthPressure.SoilLayer2.returnIndexFromName(P3.Sleeves, gl.GeologyCode, gl.Description)
                    ' A negative index means no soil with this code and description exists yet, so
                    ' locations that repeat a soil share one entry.
                    If ix < 0 Then
                        Dim m = CreateSoilFromCode(d, gl.GeologyCode, gl, defaultGWL, gl.Description, gl.LocationId)
                        m.Description = gl.Description
                        P3.Sleeves.Add(m)
                    End If
                End If
            Next

            ' --- 2. Grupiši layer-e po LocationId i kreiraj Borings ---
            P3.Borings.Clear()
            ' This placeholder sits at index 0; the count check after the loop relies on it to
            ' tell whether any boring was imported.
            P3.Borings.Add(New BoringHelpers.Boring(False))
            Dim grouped = d.GeologyLayers.GroupBy(Function(o) o.LocationId)

            Dim referentElevation As Double = 0.0

            If d.ProjectInfo.Reference <> "" Then
                Double.TryParse(d.ProjectInfo.Reference, referentElevation)
            End If

            Dim iBoringName As Integer = -1
            For Each grupa In grouped
                Dim ID = grupa.Key
                iBoringName = iBoringName + 1
                Try

                    ' A group with no location is skipped, but the counter has already advanced
                    ' for it.
                    If String.IsNullOrWhiteSpace(ID) Then Continue For

                    ' Kreiraj novu Boring klasu
                    Dim bor As New BoringHelpers.Boring(False)

                    'remove default layer - it should start at El 0
                    bor.Name = ID
                    ' A new boring holds default layers; removing the one at index 1 lets the
                    ' imported layers follow the surface layer at index 0.
                    bor.Layers.RemoveAt(1)
                    bor.X = 0
                    bor.Y = 0
                    bor.Z = referentElevation 'mora da bude z top, za import lokacija na top

                    For Each layer In grupa.OrderBy(Function(l) l.TopDepth).ToList()
                        Dim ix = EarthPressure.SoilLayer2.returnIndexFromName(P3.Sleeves, layer.GeologyCode, layer.Description)
                        If ix >= 0 Then
                            Dim sl As New SoilLayer
                            ' With a reference of 100 and a top depth of 2.5, the elevation is
                            ' 97.5; a missing depth counts as 0.
                            sl.EL = referentElevation - layer.TopDepth.GetValueOrDefault(0)
                            sl.SoilTypeIndex = ix
                            ' OCR is held at 1 or more before Ko is derived from it.
                            sl.OCR = Math.Max(1, P3.Sleeves(ix).OCR)
                            sl.Ko = MODsoils.Ko_nOCR(P3.Sleeves(ix), sl.OCR)
                            bor.Layers.Add(sl)
                        End If
                    Next

                    If bor.Layers.Count > 1 Then
                        ' The surface layer takes the elevation of the first imported layer.
                        bor.Layers(0).EL = bor.Layers(1).EL 'add surface layer

                        ' For example, a reference of 10 and a top depth of 10 give 0, and every
                        ' layer is then shifted up by 10. A non-numeric reference makes the
                        ' conversion throw, which leaves the layers unshifted.
                        If bor.Layers(1).EL = 0 Then 'ako je rpva na 0, olecica referentElevation, sad je projekat na top

                            If d.ProjectInfo.Reference <> "" Then 'ako postoji top, onda referentElevation ide u koti
                                Try
                                    Dim rel As Double = d.ProjectInfo.Reference
                                    For Each l In bor.Layers
                                        l.EL += rel
                                    Next
                                Catch ex As Exception
                                End Try
                            End If
                        End If
                        ' A boring is added only if at least one layer matched a soil.
                        P3.Borings.Add(bor)

                    End If

                Catch ex As Exception
                    iBoringName = iBoringName
                End Try

            Next
            'iBoringName je broj
            If P3.Borings.Count = 1 Then
                Dim dummyBor As New BoringHelpers.Boring(False)
                dummyBor.Layers.Add(New SoilLayer With {.EL = 0, .SoilTypeIndex = 1, .Ko = 0.5, .OCR = 1})
            End If
            'pakujemo imena da bude kraci string
            EarthPressure.SoilLayer2.SimplifyLongSoilNames(P3.Sleeves)

        End Sub
#End Region
    End Class


End Module
