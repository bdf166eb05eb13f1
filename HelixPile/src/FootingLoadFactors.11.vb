Imports System.Xml

Partial Module FootingLoadFactors
    Partial Public Class LoadCombination


        ''' <summary>
        ''' Holds one load combination as arrays of `LoadFactor`, one array per load source, and
        ''' moves them in and out of XML, a grid, another combination and a delimited string.
        ''' `ReadXML` matches child elements by local name and fills each array through
        ''' `LoadFactor.ReadXMLarray`; unknown elements are ignored. `ResetLocalLoadItems` resizes
        ''' each array to the current project counts, either rebuilding every entry or only filling
        ''' new slots. `ToString(sep)` and `FromString` must handle the arrays in the same fixed
        ''' order, and point loads are not part of that string form.
        ''' </summary>
        Sub ReadXML(ByRef nl As XmlNodeList)

            For Each n As XmlNode In nl
                Select Case n.LocalName
                    Case "Name" : Name = n.InnerText
                    Case "LineLoadFactors" : LoadFactor.ReadXMLarray(n.ChildNodes, LineLoadFactors)
                    Case "SurchargeFactors" : LoadFactor.ReadXMLarray(n.ChildNodes, SurchargeFactors)
                    Case "FootingFactors" : LoadFactor.ReadXMLarray(n.ChildNodes, FootingFactors)
                    Case "BuildingFactors" : LoadFactor.ReadXMLarray(n.ChildNodes, BuildingFactors)
                    Case "VehicleFactors" : LoadFactor.ReadXMLarray(n.ChildNodes, VehicleFactors)
                    Case "AreaLoads" : LoadFactor.ReadXMLarray(n.ChildNodes, AreaLoads)
                    Case "PointLoads" : LoadFactor.ReadXMLarray(n.ChildNodes, PointLoads)
                    Case "MomentLoads" : LoadFactor.ReadXMLarray(n.ChildNodes, MomentLoads)
                End Select
            Next
        End Sub


        ''' <summary>
        ''' For each source, `lastind` is the array's current upper bound and `u` is the source's
        ''' last index. Line loads and surcharges size to the larger of `u` and the passed count;
        ''' the other sources size to `u`. When the size is negative the array becomes `Nothing`.
        ''' </summary>
        Sub ResetLocalLoadItems(ByRef elem As LoadCombination, ByVal p As SummaryTableBuilder.DesignSection, ByVal doreset As Boolean, ByVal NumLineLoads As Integer, ByVal numsurch As Integer)
            Dim u, cnt As Integer
            Dim lastind As Integer

            Try
                ' `GetUpperBound` on a `Nothing` array throws, so -1 stands for "no existing
                ' entries". This pattern is repeated for every array below.
                lastind = elem.LineLoadFactors.GetUpperBound(0)
            Catch ex As Exception
                lastind = -1
            End Try

            u = p.LineLoads.Count - 1

            'resize to new dimension
            If u >= 0 Or NumLineLoads >= 0 Then
                cnt = u
                If NumLineLoads > u Then cnt = NumLineLoads
                ' `ReDim Preserve` keeps existing entries up to the new bound and drops any above
                ' it.
                ReDim Preserve elem.LineLoadFactors(0 To cnt)

                'reset values according to doreset option
                If doreset = True Then
                    ' With reset, the two loops together cover 0..u and u+1..`NumLineLoads`, so
                    ' every slot gets a fresh factor.
                    If u >= 0 Then
                        For cnt = 0 To u
                            elem.LineLoadFactors(cnt) = New LoadFactor(cnt, "point load # " & cnt, 3)
                        Next
                    End If

                    If NumLineLoads > u And NumLineLoads >= 0 Then
                        For cnt = u + 1 To NumLineLoads
                            elem.LineLoadFactors(cnt) = New LoadFactor(cnt, "point load # " & cnt, 3)
                        Next
                    End If
                Else 'not do reset
                    ' Without reset, only slots past the old bound are created. For example,
                    ' `lastind`=1 and `NumLineLoads`=4 create slots 2–4 and keep 0–1 as they were.
                    If NumLineLoads > lastind Then
                        For cnt = lastind + 1 To NumLineLoads
                            elem.LineLoadFactors(cnt) = New LoadFactor(cnt, "point load # " & cnt, 3)
                        Next
                    End If
                End If
            Else
                Try
                    elem.LineLoadFactors = Nothing
                Catch ex As Exception
                End Try
            End If

            'surcharge loads

            Try
                lastind = elem.SurchargeFactors.GetUpperBound(0)
            Catch ex As Exception
                lastind = -1
            End Try
            Try
                ' Reading the count is wrapped because `Surcharges` may be missing; a failure
                ' counts as no surcharges.
                u = p.Surcharges.Count - 1
            Catch ex As Exception
                u = -1
            End Try


            'resize to new dimension
            If u >= 0 Or numsurch >= 0 Then
                cnt = u
                If numsurch > u Then cnt = numsurch
                ReDim Preserve elem.SurchargeFactors(0 To cnt)

                'reset values according to doreset option
                If doreset = True Then
                    If u >= 0 Then
                        For cnt = 0 To u
                            elem.SurchargeFactors(cnt) = New LoadFactor(cnt, "surcharge load # " & cnt, 3)
                        Next
                    End If

                    If numsurch > u And numsurch >= 0 Then
                        For cnt = u + 1 To numsurch
                            elem.SurchargeFactors(cnt) = New LoadFactor(cnt, "surcharge load # " & cnt, 3)
                        Next
                    End If
                Else 'not do reset
                    If numsurch > lastind Then
                        For cnt = lastind + 1 To numsurch
                            elem.SurchargeFactors(cnt) = New LoadFactor(cnt, "surcharge load # " & cnt, 3)
                        Next
                    End If
                End If
            Else
                Try : elem.SurchargeFactors = Nothing : Catch ex As Exception : End Try
            End If

            'footings

            Try
                lastind = elem.FootingFactors.GetUpperBound(0)
            Catch ex As Exception
                lastind = -1
            End Try
            ' Footings come from the project, so this array always tracks the project's footing
            ' count regardless of the passed counts.
            u = CountryLookup.Project3D.Footings.Count - 1

            'resize to new dimension
            If u >= 0 Then
                ReDim Preserve elem.FootingFactors(0 To u)

                'reset values according to doreset option
                If doreset = True Then
                    For cnt = 0 To u
                        elem.FootingFactors(cnt) = New LoadFactor(cnt, "footing id: " & cnt & " - " & CountryLookup.Project3D.Footings(cnt).Name, 3)
                    Next
                End If
                ' This pass runs whether or not `doreset` is set, so after a resize every footing
                ' slot holds a factor, labelled with the footing's index and name.
                For cnt = 0 To u
                    If elem.FootingFactors(cnt) Is Nothing Then
                        elem.FootingFactors(cnt) = New LoadFactor(cnt, "footing id: " & cnt & " - " & CountryLookup.Project3D.Footings(cnt).Name, 3)
                    End If
                Next
            Else
                Try : elem.FootingFactors = Nothing : Catch ex As Exception : End Try
            End If

            'loads from buildings

            Try
                lastind = elem.BuildingFactors.GetUpperBound(0)
            Catch ex As Exception
                lastind = -1
            End Try
            ' Building factors are sized to the project's foundation elements and labelled with
            ' each element's name.
            u = CountryLookup.Project3D.FoundationElements.Count - 1

            'resize to new dimension
            If u >= 0 Then
                ReDim Preserve elem.BuildingFactors(0 To u)

                'reset values according to doreset option
                If doreset = True Then
                    For cnt = 0 To u
                        elem.BuildingFactors(cnt) = New LoadFactor(cnt, "building id: " & cnt & " - " & CountryLookup.Project3D.FoundationElements(cnt).Name, 3)
                    Next
                Else
                    ' Without reset, existing building factors are kept and only indices above the
                    ' old bound are created.
                    If lastind < u Then
                        For cnt = lastind + 1 To u
                            elem.BuildingFactors(cnt) = New LoadFactor(cnt, "building id: " & cnt & " - " & CountryLookup.Project3D.FoundationElements(cnt).Name, 3)
                        Next
                    End If

                End If
            Else
                Try : elem.BuildingFactors = Nothing : Catch ex As Exception : End Try
            End If


            'area loads

            Try
                lastind = elem.AreaLoads.GetUpperBound(0)
            Catch ex As Exception
                lastind = -1
            End Try
            Try
                ' Area loads follow the project's uniform surcharges; a failure to read them
                ' counts as none.
                u = CountryLookup.Project3D.UniformSurcharges.Count - 1
            Catch ex As Exception
                u = -1
            End Try

            'resize to new dimension
            If u >= 0 Then
                ReDim Preserve elem.AreaLoads(0 To u)

                'reset values according to doreset option
                If doreset = True Then
                    For cnt = 0 To u
                        elem.AreaLoads(cnt) = New LoadFactor(cnt, "area load id: " & cnt & " - " & CountryLookup.Project3D.UniformSurcharges(cnt).Name, 3)
                    Next
                Else
                    If lastind < u Then
                        For cnt = lastind + 1 To u
                            elem.AreaLoads(cnt) = New LoadFactor(cnt, "area load id: " & cnt & " - " & CountryLookup.Project3D.UniformSurcharges(cnt).Name, 3)
                        Next
                    End If
                End If
            Else
                Try : elem.AreaLoads = Nothing : Catch ex As Exception : End Try
            End If

            'point loads 

            Try
                lastind = elem.PointLoads.GetUpperBound(0)
            Catch ex As Exception
                lastind = -1
            End Try
            Try
                ' `PointLoads` and `Vehicles` are read with `GetUpperBound`, so a `Nothing`
                ' collection throws and is treated as -1.
                u = CountryLookup.Project3D.PointLoads.GetUpperBound(0)
            Catch ex As Exception
                u = -1
            End Try

            'resize to new dimension
            If u >= 0 Then
                ReDim Preserve elem.PointLoads(0 To u)

                'reset values according to doreset option
                If doreset = True Then
                    For cnt = 0 To u
                        elem.PointLoads(cnt) = New LoadFactor(cnt, "point load id: " & cnt & " - " & CountryLookup.Project3D.PointLoads(cnt).Name, 3)
                    Next
                Else
                    If lastind < u Then
                        For cnt = lastind + 1 To u
                            elem.PointLoads(cnt) = New LoadFactor(cnt, "point load id: " & cnt & " - " & CountryLookup.Project3D.PointLoads(cnt).Name, 3)
                        Next
                    End If
                End If
            Else
                Try : elem.PointLoads = Nothing : Catch ex As Exception : End Try
            End If

            'vehicles loads 

            Try
                lastind = elem.VehicleFactors.GetUpperBound(0)
            Catch ex As Exception
                lastind = -1
            End Try
            Try
                u = CountryLookup.Project3D.Vehicles.GetUpperBound(0)
            Catch ex As Exception
                u = -1
            End Try

            'resize to new dimension
            If u >= 0 Then
                ReDim Preserve elem.VehicleFactors(0 To u)

                'reset values according to doreset option
                If doreset = True Then
                    For cnt = 0 To u
                        elem.VehicleFactors(cnt) = New LoadFactor(cnt, "Vehicle load id: " & cnt & " - " & CountryLookup.Project3D.Vehicles(cnt).name, 3)
                    Next
                Else
                    If lastind < u Then
                        For cnt = lastind + 1 To u
                            elem.VehicleFactors(cnt) = New LoadFactor(cnt, "Vehicle load id: " & cnt & " - " & CountryLookup.Project3D.Vehicles(cnt).name, 3)
                        Next
                    End If
                End If
            Else
                Try : elem.VehicleFactors = Nothing : Catch ex As Exception : End Try
            End If

        End Sub

        ''' <summary>
        ''' Clears the grid, adds one row per factor, and puts the name in column 0. Column 1 gets
        ''' the entry of `c` at `Factor + 1`, so `c(0)` matches a factor of -1; for example,
        ''' `Factor` 0 shows `c(1)`. A `Nothing` array or a bad index stops filling silently.
        ''' </summary>
        Sub PopulateDataGrid(ByRef df As DataGridView, ByRef element() As LoadFactor, c() As String)
            Dim i, u, strID As Integer

            Try
                df.Rows.Clear()
            Catch ex As Exception
            End Try
            Try
                u = element.GetUpperBound(0)
                df.Rows.Add(u + 1)
                For i = 0 To u
                    df.Item(0, i).Value = element(i).Name
                    strID = element(i).Factor + 1
                    df.Item(1, i).Value = c(strID)
                Next
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Copies the name and then each of the eight arrays through `CopyLoadArray`, so `copyto`
        ''' gets its own `LoadFactor` objects rather than sharing those of `sender`.
        ''' </summary>
        Sub CopyLoadCombination(ByRef sender As LoadCombination, ByRef copyto As LoadCombination)
            copyto.Name = sender.Name
            CopyLoadArray(sender.LineLoadFactors, copyto.LineLoadFactors)
            CopyLoadArray(sender.SurchargeFactors, copyto.SurchargeFactors)
            CopyLoadArray(sender.FootingFactors, copyto.FootingFactors)
            CopyLoadArray(sender.BuildingFactors, copyto.BuildingFactors)
            CopyLoadArray(sender.VehicleFactors, copyto.VehicleFactors)
            CopyLoadArray(sender.AreaLoads, copyto.AreaLoads)
            CopyLoadArray(sender.PointLoads, copyto.PointLoads)
            CopyLoadArray(sender.MomentLoads, copyto.MomentLoads)
        End Sub

        ''' <summary>
        ''' Rebuilds `arraycopy` with new `LoadFactor` objects and fills each one through `CopyTo`.
        ''' A `Nothing` source makes `GetUpperBound` throw, and an empty source has upper bound -1;
        ''' both leave `arraycopy` as `Nothing`.
        ''' </summary>
        Sub CopyLoadArray(ByRef loadarray() As LoadFactor, ByRef arraycopy() As LoadFactor)
            Dim u, cnt As Integer

            Try
                u = loadarray.GetUpperBound(0)
                ReDim arraycopy(0 To u)
                For cnt = 0 To u
                    arraycopy(cnt) = New LoadFactor(0, "line load # " & 1, 0)
                    loadarray(cnt).CopyTo(arraycopy(cnt))
                Next
            Catch ex As Exception
                u = -1
            End Try
            If u < 0 Then
                Try
                    arraycopy = Nothing
                Catch ex As Exception
                End Try
            End If

        End Sub

        ''' <summary>
        ''' Writes the name followed by "&lt;A&gt;", then seven arrays in a fixed order, each as its
        ''' upper bound, "&lt;N&gt;", and each factor's own string. For example, two area loads
        ''' start that section with "1&lt;N&gt;". `FromString` depends on this exact order.
        ''' </summary>
        Overloads Function ToString(sep As String) As String
            Dim ris As String
            Dim tmp As String
            If Name = "" Then Name = ""
            ris = Name & "<A>"

            tmp = LoadBehaveArrayToString(AreaLoads, sep)
            ris = ris & tmp
            tmp = LoadBehaveArrayToString(BuildingFactors, sep)
            ris = ris & tmp
            tmp = LoadBehaveArrayToString(FootingFactors, sep)
            ris = ris & tmp
            tmp = LoadBehaveArrayToString(LineLoadFactors, sep)
            ris = ris & tmp
            tmp = LoadBehaveArrayToString(MomentLoads, sep)
            ris = ris & tmp
            tmp = LoadBehaveArrayToString(SurchargeFactors, sep)
            ris = ris & tmp
            tmp = LoadBehaveArrayToString(VehicleFactors, sep)
            ris = ris & tmp
            Return ris
        End Function

        Sub FromString(ByRef el As LoadCombination, ByRef sep As String, ByRef ind As Integer, ByRef str As String, ByRef progr As Double)
            Dim i As Integer
            Dim tmp As String
            ' The name runs from `ind` up to the next "<A>". For example, `str`="Dead<A>…" with
            ' `ind`=0 gives `i`=4, name "Dead", and then `ind`=7 after skipping the
            ' three-character marker.
            i = str.IndexOf("<A>", ind)
            tmp = str.Substring(ind, i - ind)
            el.Name = tmp
            ind = ind + tmp.Length + 3

            ' `ind` is passed by reference, so each call resumes where the previous array ended.
            ' The order must match `ToString(sep)`.
            StringToLoadBehaveArray(el.AreaLoads, sep, ind, str, progr)
            StringToLoadBehaveArray(el.BuildingFactors, sep, ind, str, progr)
            StringToLoadBehaveArray(el.FootingFactors, sep, ind, str, progr)
            StringToLoadBehaveArray(el.LineLoadFactors, sep, ind, str, progr)
            StringToLoadBehaveArray(el.MomentLoads, sep, ind, str, progr)
            StringToLoadBehaveArray(el.SurchargeFactors, sep, ind, str, progr)
            StringToLoadBehaveArray(el.VehicleFactors, sep, ind, str, progr)

        End Sub

        ''' <summary>
        ''' A `Nothing` array makes `GetUpperBound` throw, and the Catch writes "-1&lt;N&gt;" so a
        ''' reader sees an empty section instead of missing text.
        ''' </summary>
        Function LoadBehaveArrayToString(ByRef elx() As LoadFactor, ByRef sep As String) As String
            Dim res As String
            Dim tmp As String
            Dim u, i As Integer
            Try
                u = elx.GetUpperBound(0)
                res = res & u & "<N>"
                For i = 0 To u
                    tmp = elx(i).ToString(sep)
                    res = res & tmp
                Next
            Catch ex As Exception
                u = -1
                res = res & u & "<N>"
            End Try
            Return res
        End Function

    End Class

End Module
