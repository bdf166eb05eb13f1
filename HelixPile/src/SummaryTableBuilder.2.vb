Partial Module SummaryTableBuilder

    ''' <summary>
    ''' Builds a list of indexes starting with DDsIndex. For a linked section it then adds, in array
    ''' order, the parent and every other section linked to that same parent. For example, if
    ''' sections 2 and 3 link to 0 and GetMyDSparent returns 0 for 2, then DDsIndex 2 gives {2, 0,
    ''' 3}.
    ''' </summary>
    Sub LinkedDSlist(ByRef DesignSections() As DesignSection, ByRef DDsIndex As Integer, ByRef DSlist() As Integer)
        ReDim DSlist(0)
        DSlist(0) = DDsIndex
        Dim MyDSparent As Integer
        Dim CountNumberOfLinkedDS As Integer
        ' An unlinked section yields the one-element list {DDsIndex}.
        If DesignSections(DDsIndex).LinkToDesignSection = True Then
            MyDSparent = GetMyDSparent(DesignSections, DDsIndex)
            For i = 0 To DesignSections.GetUpperBound(0)
                Dim condition As Boolean
                If i <> DDsIndex Then
                    'check if linked to the same design section
                    condition = False
                    ' A section counts as a sibling when it is linked and its LinkIndex equals the
                    ' resolved parent.
                    If DesignSections(i).LinkToDesignSection = True _
                        And DesignSections(i).LinkIndex = MyDSparent Then
                        condition = True
                    End If
                    'add the parent to the list
                    If i = MyDSparent Then
                        ' The parent joins the list by its own index, even though it is not itself
                        ' linked.
                        condition = True
                    End If

                    If condition = True Then
                        CountNumberOfLinkedDS = CountNumberOfLinkedDS + 1
                        ' The array grows by one for each match; slot 0 keeps DDsIndex.
                        ReDim Preserve DSlist(CountNumberOfLinkedDS)
                        DSlist(CountNumberOfLinkedDS) = i
                    End If
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' Collects, in ascending order, the index of every section linked to the parent of DDsIndex;
    ''' the parent itself is not included. The list is Nothing when there is none, which callers
    ''' test before looping.
    ''' </summary>
    Sub FindAllChildrenIndexes(ByRef LinkedDsList() As Integer, ByVal DDsIndex As Integer, ByRef DesignSections As ProjectModel)
        'must be called from a parent DSindex


        LinkedDsList = Nothing
        Dim NewArraySize As Integer = -1
        ' The parent is resolved here, so the result is the same whether DDsIndex is the parent or
        ' one of its children.
        Dim myDSparent As Integer = GetMyDSparent(DesignSections.DesignSections, DDsIndex)

        For i = 0 To DesignSections.DesignSections.GetUpperBound(0)

            'If the design section is linked to the parent design section
            If DesignSections.DesignSections(i).LinkToDesignSection = True _
                            And DesignSections.DesignSections(i).LinkIndex = myDSparent Then
                NewArraySize = NewArraySize + 1
                ReDim Preserve LinkedDsList(NewArraySize)
                LinkedDsList(NewArraySize) = i
            End If

        Next

    End Sub

    ''' <summary>
    ''' Pushes the parent's data out to all its linked sections. Each one is reset, overwritten with
    ''' the parent's data and has its plate positions updated.
    ''' </summary>
    Sub ExamineAllLinks(ByRef myDSindex As Integer, ByRef DesignSections() As DesignSection)

        If DesignSections Is Nothing Then Exit Sub
        Dim myDSparent As Integer
        Dim LinkedDsList() As Integer
        FindAllChildrenIndexes(LinkedDsList, myDSindex, CountryLookup.Project3D)
        myDSparent = GetMyDSparent(DesignSections, myDSindex)

        ' The given section is reset even when it has no linked sections and the method returns
        ' early.
        ResetCalculatedDesignSection(DesignSections(myDSindex), False)

        If LinkedDsList Is Nothing Then Exit Sub

        For i = 0 To LinkedDsList.GetUpperBound(0)
            Dim myDSlink As Integer
            Try
                myDSlink = LinkedDsList(i)
                ResetCalculatedDesignSection(DesignSections(myDSlink), False)


                ' The copy uses the same flag set as the stage add, delete and insert code, so
                ' stage edits and link refreshes carry the same data. Errors are swallowed for
                ' each section.
                Copy_DesignSection(DesignSections(myDSparent), DesignSections(myDSlink),
                   True, True, True, True, True, True, False, False, False, False)

                DesignSections(myDSlink).UpdateAllPlatePositions(True)
            Catch ex As Exception

            End Try
        Next

    End Sub

    ''' <summary>
    ''' The loop bound comes from CountryLookup.DesignSections(), so the array passed in must be at
    ''' least that long.
    ''' </summary>
    Sub ResetALLDesignSections(ByRef DesignSections() As DesignSection)



        For i = 0 To CountryLookup.DesignSections().GetUpperBound(0)
            ResetCalculatedDesignSection(DesignSections(i), False)
        Next
    End Sub
    ''' <summary>
    ''' Creates one new linked section per case of the chosen soil-code column and names each after
    ''' that case. A section that is itself linked is refused with a message.
    ''' </summary>
    Sub GenerateAllSoilCodeCases(ByRef DesignSections() As DesignSection, ByRef ds As Integer,
                                 ByRef SoilCodeIndex As Integer)

        Dim ParentDs As Integer = ds
        Try
            If DesignSections(ds).LinkToDesignSection = True Then
                MsgBox("Design Section " & CStr(DesignSections(ds).LinkIndex) & ": " _
                       & DesignSections(DesignSections(ds).LinkIndex).Name & ". " & "This design section is linked to it.", , "Generating Design Sections Feture Is Not Active For This Design Section")
                ' The throw only jumps to the empty Catch, ending the method without creating any
                ' section.
                Throw New System.Exception
            End If


            For i = 0 To SoilCodeDefaults.Columns(SoilCodeIndex).Cases.Count - 1
                ' New sections are expected at ds+1, ds+2 and so on: with ds 4 and three cases
                ' they are 5, 6 and 7.
                Dim NewDsIndex As Integer = ds + 1 + i
                'Create a new design section
                ADD_DesignSection(CountryLookup.DesignSections(), ds, True)
                ' ds is set back to the parent index before it is used in the name and the link.
                ds = ParentDs
                'apply the selected analysis
                AnalisysCodeSelection(SoilCodeIndex, i, 17, True, False, NewDsIndex)
                'update the name
                ds = ParentDs
                ' Names look like "4_<column name>_<case name>" for parent 4.
                DesignSections(NewDsIndex).Name = CStr(ds) & "_" & SoilCodeDefaults.Columns(SoilCodeIndex).Name & "_" _
                    & SoilCodeDefaults.Columns(SoilCodeIndex).Cases(i).Name

                DesignSections(NewDsIndex).BoringIndex = DesignSections(NewDsIndex).BoringIndex

                'update the link to the design section
                DesignSections(NewDsIndex).LinkToDesignSection = True
                ' Every generated section links back to the parent, so FindAllChildrenIndexes and
                ' ExamineAllLinks will treat it as a child.
                DesignSections(NewDsIndex).LinkIndex = ds


            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Appends a copy of section ds at the end of the array and names it after its position and
    ''' source. For example, with an upper bound of 2 and ds 1, the new section is index 3, "Design
    ''' Section 3 Linked to Design Section 1".
    ''' </summary>
    Sub ADD_DesignSection(ByRef DesignSections() As DesignSection,
                                 ByVal ds As Integer,
                                 ByRef FlipZ As Boolean,
                              ByVal isAbutFooting As Boolean,
                              ByRef nf As ProjectModel)
        Try
            Dim LastIndex As Integer = DesignSections.GetUpperBound(0)
            ' The array is grown before the copy, so if the copy throws, the array stays one
            ' longer and only a message box reports the error.
            ReDim Preserve DesignSections(LastIndex + 1)
            Dim myDSindex As Integer = ds
            LastIndex = LastIndex + 1
            Dim LastIndexName As String = "Design Section " & CStr(LastIndex)
            DesignSections(myDSindex).Copy_DesignSection(DesignSections(LastIndex), True, True, True,
                               True, True, True, True, True,
                               FlipZ, True, False, isAbutFooting, True, nf
                               )


            DesignSections(LastIndex).Name = "Design Section " & CStr(LastIndex) & " Linked to Design Section " _
                 & CStr(ds)
            DesignSections(LastIndex).IncludeInReport = True


        Catch ex As Exception
            MsgBox(ex.ToString, , UnitConversions.AppTitle & "DesignM.vb ADD_DesignSection")
        End Try


    End Sub

    ''' <summary>
    ''' This overload has no source index: it always copies the current last section into the new
    ''' slot.
    ''' </summary>
    Sub ADD_DesignSection(ByRef DesignSections() As DesignSection, ByRef FlipZ As Boolean)

        Try
            Dim LastIndex As Integer = DesignSections.GetUpperBound(0)
            ReDim Preserve DesignSections(LastIndex + 1)
            Dim myDSindex As Integer = LastIndex
            LastIndex = LastIndex + 1
            ' The name is this fixed prefix followed by the new index.
            Dim LastIndexName As String = "الحفر نمط " & CStr(LastIndex)

            Copy_DesignSection(DesignSections(myDSindex), DesignSections(LastIndex), True, True, True, True,
                               True, True, True, True, FlipZ, True)
            DesignSections(LastIndex).Name = LastIndexName
            DesignSections(LastIndex).IncludeInReport = True

        Catch ex As Exception
            MsgBox(ex.ToString, , "الحفر نمط جديد")
        End Try


    End Sub


    ''' <summary>
    ''' Same as the five-argument overload, except it calls the module-level Copy_DesignSection with
    ''' a shorter flag list and leaves ds unchanged because ds is passed ByVal.
    ''' </summary>
    Sub ADD_DesignSection(ByRef DesignSections() As DesignSection, ByVal ds As Integer, ByRef FlipZ As Boolean)

        Try
            Dim LastIndex As Integer = DesignSections.GetUpperBound(0)
            ReDim Preserve DesignSections(LastIndex + 1)
            Dim myDSindex As Integer = ds
            LastIndex = LastIndex + 1
            Dim LastIndexName As String = "Design Section " & CStr(LastIndex)
            Copy_DesignSection(DesignSections(myDSindex), DesignSections(LastIndex),
                               True, True, True, True,
                               True, True, True, True, FlipZ, True)

            DesignSections(LastIndex).Name = "Design Section " & CStr(LastIndex) & " Linked to Design Section " _
                 & CStr(ds)
            DesignSections(LastIndex).IncludeInReport = True
        Catch ex As Exception
            MsgBox(ex.ToString, , "DesignM.vb ADD_DesignSection")
        End Try


    End Sub


End Module
