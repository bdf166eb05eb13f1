Partial Module StrutHelpers

    'Holds information of every strut
    Partial Public Class Strut

        '         Waler beams

        '       Indicator for activity of the strut


        '============================================

        Public Sub GenerateSummaryTable(ByRef SummaryTable(,) As String, ByRef Use_DESCRIPTION As Boolean, ByRef m_Gprop As ProjectInfoHelper.ProjectInfo2)
            Dim ModelSummaryTotalSpaceX As Integer
            Dim ModelSummaryTotalSpace As Integer

            Dim ModelSummaryTotalSpaceY As Integer
            ' Rows follow the stages in IsActive, so its upper bound is the last stage index; one
            ' row per stage plus any header rows.
            ModelSummaryTotalSpaceY = Me.IsActive.GetUpperBound(0)

            'Allocate mem for the support summary
            ModelSummaryTotalSpaceX = 0

            ' The two header rows (titles and units) move every data row down by 2 when
            ' Use_DESCRIPTION is set.
            If Use_DESCRIPTION Then ModelSummaryTotalSpaceX = 2

            ' The first index is the column (name, free length, axial, moment, utilisation) and
            ' the second the row. For example, IsActive with upper bound 3 and descriptions on
            ' gives SummaryTable(4, 5): rows 0-1 are headers and stages 0-3 land in rows 2-5.
            ReDim SummaryTable(4, ModelSummaryTotalSpaceY + ModelSummaryTotalSpaceX)

            If Use_DESCRIPTION Then
                ModelSummaryTotalSpace = 0
                SummaryTable(0, ModelSummaryTotalSpace) = ChrW(8470)
                SummaryTable(1, ModelSummaryTotalSpace) = ("Free")
                SummaryTable(2, ModelSummaryTotalSpace) = ("Axial")
                SummaryTable(3, ModelSummaryTotalSpace) = ("Moment")
                SummaryTable(4, ModelSummaryTotalSpace) = ("UR")

                ModelSummaryTotalSpace = 1
                SummaryTable(0, ModelSummaryTotalSpace) = ("Name")
                SummaryTable(1, ModelSummaryTotalSpace) = ("Span") + m_Gprop.Panel + ("]")
                SummaryTable(2, ModelSummaryTotalSpace) = ("Span") + m_Gprop.Packaging + ("]")
                SummaryTable(3, ModelSummaryTotalSpace) = ("Span") + m_Gprop.Material + ("]")
                SummaryTable(4, ModelSummaryTotalSpace) = ("NA")

            End If
            ' Each stage index becomes a row offset by the header count, and the name column
            ' always gets "ST" plus the stage number, whether or not the strut is active there.
            For countererer = 0 To ModelSummaryTotalSpaceY
                ModelSummaryTotalSpace = countererer + ModelSummaryTotalSpaceX
                SummaryTable(0, ModelSummaryTotalSpace) = ("ST") + CStr(countererer)
                ' An active stage shows the free length rounded to 3 decimals, the stage's axial
                ' force rounded to m_Gprop.Style digits and the stage's stress check rounded to 3
                ' decimals.
                If Me.IsActive(countererer) Then
                    SummaryTable(1, ModelSummaryTotalSpace) = CStr(System.Math.Round(Me.MySupport.Lfree, 3))
                    SummaryTable(2, ModelSummaryTotalSpace) = CStr(System.Math.Round(Me.MySupport.AxialForces(countererer), m_Gprop.Style))
                    ' Moments are optional: with no MomentsPrimary array the moment cell reads
                    ' "NA" instead of failing on the index.
                    If Me.MySupport.MomentsPrimary IsNot Nothing Then
                        SummaryTable(3, ModelSummaryTotalSpace) = CStr(System.Math.Round(Me.MySupport.MomentsPrimary(countererer), m_Gprop.Flags))
                    Else
                        SummaryTable(3, ModelSummaryTotalSpace) = "NA"
                    End If

                    SummaryTable(4, ModelSummaryTotalSpace) = CStr(System.Math.Round(Me.MySupport.StressCheck(countererer), 3))
                Else
                    ' An inactive stage fills every column from 1 to the last with "NA", leaving
                    ' only the name in column 0.
                    For ri = 1 To SummaryTable.GetUpperBound(0)
                        SummaryTable(ri, ModelSummaryTotalSpace) = ("NA")
                    Next
                End If
            Next
        End Sub

        ''' <summary>
        ''' Builds a seven-column table (name, free length, two maxima over stages, maximum
        ''' utilisation, weight, description) over many struts. UseWaleFilter True lists every strut
        ''' in order; False keeps only struts attached to a waler at elevation WaleElev.
        ''' </summary>
        Public Shared Sub GenerateSummaryTable(ByRef SummaryTable(,) As String,
                                               ByRef Use_DESCRIPTION As Boolean,
                                               ByRef MyStruts As List(Of Strut),
                                               ByRef UseWaleFilter As Boolean,
                                               ByRef WaleElev As Double,
                                               ByRef g As CountryLookup.ProjectModel)
            Dim Nstruts As Integer
            Dim ModelSummaryTotalSpace As Integer
            Dim ModelSummaryTotalSpaceX As Integer
            Dim ret As Double
            Dim ns As Integer
            Dim tol As Double
            Dim bl As Boolean
            ' A Nothing list leaves SummaryTable untouched.
            If MyStruts Is Nothing Then Exit Sub
            If UseWaleFilter Then
                ' The two header rows push data rows down by 2; without them data starts at row 0.
                If Use_DESCRIPTION Then ModelSummaryTotalSpaceX = 2

                Nstruts = MyStruts.Count - 1
                ReDim SummaryTable(6, Nstruts + ModelSummaryTotalSpaceX)
                If Use_DESCRIPTION Then
                    ModelSummaryTotalSpace = 0
                    SummaryTable(0, ModelSummaryTotalSpace) = ChrW(8470)
                    SummaryTable(1, ModelSummaryTotalSpace) = ("Free")
                    SummaryTable(2, ModelSummaryTotalSpace) = ("Axial")
                    SummaryTable(3, ModelSummaryTotalSpace) = ("Moment")
                    SummaryTable(4, ModelSummaryTotalSpace) = ("Util")
                    SummaryTable(5, ModelSummaryTotalSpace) = ("Mass")
                    SummaryTable(6, ModelSummaryTotalSpace) = ("Size")

                    ModelSummaryTotalSpace = 1
                    SummaryTable(0, ModelSummaryTotalSpace) = ("Name")
                    SummaryTable(1, ModelSummaryTotalSpace) = ("Span") + g.GeneralInfo.Panel + ("]")
                    SummaryTable(2, ModelSummaryTotalSpace) = ("Span") + g.GeneralInfo.Packaging + ("]")
                    SummaryTable(3, ModelSummaryTotalSpace) = ("Span") + g.GeneralInfo.Material + ("]")
                    SummaryTable(4, ModelSummaryTotalSpace) = ("UR")
                    SummaryTable(5, ModelSummaryTotalSpace) = ("Span") + g.GeneralInfo.Material + ("]")
                    SummaryTable(6, ModelSummaryTotalSpace) = ("Name")
                End If
                ' Row index is the strut's list position plus the header offset, so row order
                ' matches MyStruts order.
                For countererer = 0 To Nstruts
                    ModelSummaryTotalSpace = countererer + ModelSummaryTotalSpaceX
                    SummaryTable(0, ModelSummaryTotalSpace) = MyStruts(countererer).Name
                    SummaryTable(1, ModelSummaryTotalSpace) = CStr(System.Math.Round(MyStruts(countererer).MySupport.Lfree, 3))
                    ' Array_FindMax reduces the per-stage moment array to one value for the whole
                    ' strut; the axial column below is reduced the same way.
                    ret = GeometryHelpers.Array_FindMax(MyStruts(countererer).MySupport.MomentsPrimary)
                    SummaryTable(2, ModelSummaryTotalSpace) = CStr(System.Math.Round(ret, g.GeneralInfo.Flags))
                    ret = GeometryHelpers.Array_FindMax(MyStruts(countererer).MySupport.AxialForces)
                    SummaryTable(3, ModelSummaryTotalSpace) = CStr(System.Math.Round(ret, g.GeneralInfo.Style))
                    SummaryTable(4, ModelSummaryTotalSpace) = CStr(System.Math.Round(MyStruts(countererer).MySupport.StressCheckMax, 3))
                    ' Weight is rounded to two more digits than the force columns use
                    ' (GeneralInfo.Style + 2).
                    SummaryTable(5, ModelSummaryTotalSpace) = CStr(System.Math.Round(MyStruts(countererer).Return_Weight_ForceUnits(g), g.GeneralInfo.Style + 2))
                    SummaryTable(6, ModelSummaryTotalSpace) = MyStruts(countererer).ReturnDescription(g)
                Next
            Else
                ' First pass only counts matches, so the table can be sized exactly before any row
                ' is written; ns ends as the last data index, -1 when nothing matches.
                ns = -1
                ' Elevation tolerance read from the binary resource store and used by both passes.
                tol = BinaryResources.GetDouble(17)
                For i = 0 To MyStruts.Count - 1
                    bl = False
                    ' A strut matches if either of its wale connections is in use and that waler's
                    ' Z lies within tol of WaleElev; WL1_Index and WL2_Index index into g.Walers.
                    If MyStruts(i).UseWaleN1 AndAlso GeometryHelpers.VAL_IsWithinTolerance(g.Walers(MyStruts(i).WL1_Index).Z, WaleElev, tol) Then bl = True

                    If MyStruts(i).UseWaleN2 AndAlso GeometryHelpers.VAL_IsWithinTolerance(g.Walers(MyStruts(i).WL2_Index).Z, WaleElev, tol) Then bl = True

                    If bl Then ns += 1
                Next

                If Use_DESCRIPTION Then ModelSummaryTotalSpaceX = 2


                ' For example, 5 struts with 2 matches and descriptions on gives SummaryTable(6,
                ' 3): headers in rows 0-1, matches in rows 2-3.
                ReDim SummaryTable(6, ns + ModelSummaryTotalSpaceX)
                ' Nstruts is reused here as the row cursor: it is raised before each write, so -1
                ' puts the first data row at 0, and the value 1 left by the headers puts it at 2.
                Nstruts = -1
                If Use_DESCRIPTION Then

                    Nstruts = 0

                    SummaryTable(0, Nstruts) = ChrW(8470)
                    SummaryTable(1, Nstruts) = ("Free")
                    SummaryTable(2, Nstruts) = ("Axial")
                    SummaryTable(3, Nstruts) = ("Moment")
                    SummaryTable(4, Nstruts) = ("Util")
                    SummaryTable(5, Nstruts) = ("Mass")
                    SummaryTable(6, Nstruts) = ("Size")

                    Nstruts = 1
                    SummaryTable(0, Nstruts) = ("Name")
                    SummaryTable(1, Nstruts) = ("Span") + g.GeneralInfo.Panel + ("]")
                    SummaryTable(2, Nstruts) = ("Span") + g.GeneralInfo.Packaging + ("]")
                    SummaryTable(3, Nstruts) = ("Span") + g.GeneralInfo.Material + ("]")
                    SummaryTable(4, Nstruts) = ("UR")
                    SummaryTable(5, Nstruts) = ("Span") + g.GeneralInfo.Material + ("]")
                    SummaryTable(6, Nstruts) = ("Name")
                End If
                ' The second pass must use exactly the same match test as the counting pass, or
                ' the rows written would not fit the size chosen above.
                For countererer = 0 To MyStruts.Count - 1
                    bl = False
                    If MyStruts(countererer).UseWaleN1 AndAlso GeometryHelpers.VAL_IsWithinTolerance(g.Walers(MyStruts(countererer).WL1_Index).Z, WaleElev, tol) Then bl = True

                    If MyStruts(countererer).UseWaleN2 AndAlso GeometryHelpers.VAL_IsWithinTolerance(g.Walers(MyStruts(countererer).WL2_Index).Z, WaleElev, tol) Then bl = True

                    If bl Then
                        Nstruts += 1
                        SummaryTable(0, Nstruts) = MyStruts(countererer).Name
                        SummaryTable(1, Nstruts) = CStr(System.Math.Round(MyStruts(countererer).MySupport.Lfree, 3))
                        ret = GeometryHelpers.Array_FindMax(MyStruts(countererer).MySupport.MomentsPrimary)
                        SummaryTable(2, Nstruts) = CStr(System.Math.Round(ret, g.GeneralInfo.Flags))
                        ret = GeometryHelpers.Array_FindMax(MyStruts(countererer).MySupport.AxialForces)
                        SummaryTable(3, Nstruts) = CStr(System.Math.Round(ret, g.GeneralInfo.Style))
                        SummaryTable(4, Nstruts) = CStr(System.Math.Round(MyStruts(countererer).MySupport.StressCheckMax, 3))
                        SummaryTable(5, Nstruts) = CStr(System.Math.Round(MyStruts(countererer).Return_Weight_ForceUnits(g), g.GeneralInfo.Style + 2))
                        SummaryTable(6, Nstruts) = MyStruts(countererer).ReturnDescription(g)
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Builds a four-column length table: element name, strut type, profile name and lengths.
        ''' Two fixed header rows come first, so strut i goes to row i + 2. MyStruts must not be
        ''' Nothing, since its Count is read at once.
        ''' </summary>
        Public Shared Sub GenerateHYDstrutLengths(ByRef SummaryTable(,) As String, ByRef MyStruts As List(Of Strut), ByRef g As CountryLookup.ProjectModel)
            Dim ModelSummaryTotalSpace As Integer
            Dim ComponentsText As String

            Dim Nstruts As Integer

            Nstruts = MyStruts.Count - 1

            ReDim SummaryTable(3, Nstruts + 2)

            'Create header
            SummaryTable(0, 0) = ChrW(8470)
            SummaryTable(0, 1) = "Element"
            SummaryTable(1, 0) = ChrW(8470)
            SummaryTable(1, 1) = "Type"
            SummaryTable(2, 0) = "ID"
            SummaryTable(2, 1) = "Element"
            SummaryTable(3, 0) = "Values"
            SummaryTable(3, 1) = "Length [" + g.GeneralInfo.Panel + "]"

            For countererer = 0 To Nstruts
                ModelSummaryTotalSpace = countererer + 2

                SummaryTable(0, ModelSummaryTotalSpace) = MyStruts(countererer).Name
                'Table type
                If MyStruts(countererer).StrutSectionType <> 0 Then
                    ' A nonzero StrutSectionType means SP_Index points into g.Hangers, whose
                    ' JackType 0 is shown as jack-up and any other value as jack-down; type 0
                    ' struts are shown as standard.
                    If g.Hangers(MyStruts(countererer).SP_Index).JackType = 0 Then
                        SummaryTable(1, ModelSummaryTotalSpace) = ("Jack-UP")
                    Else
                        SummaryTable(1, ModelSummaryTotalSpace) = "Jack-Down"
                    End If
                Else
                    SummaryTable(1, ModelSummaryTotalSpace) = "Std."
                End If

                ' The same SP_Index names a hanger for nonzero section types but a corner entry
                ' for type 0, so the lookup list depends on the section type.
                If MyStruts(countererer).StrutSectionType <> 0 Then
                    'Make sure of type in regards to jacking or standard
                    SummaryTable(2, ModelSummaryTotalSpace) = g.Hangers(MyStruts(countererer).SP_Index).Name
                    'Section properties
                    SummaryTable(3, ModelSummaryTotalSpace) = "Free:" + CStr(Math.Round(MyStruts(countererer).MySupport.Lfree, 3)) + g.GeneralInfo.Panel
                    ' The component breakdown is appended only when the strut has more than one
                    ' hydraulic component, matching the cutoff in GenHYDcomponentsLengthString.
                    If MyStruts(countererer).HYDcomponents.Count > 1 Then
                        ComponentsText = MyStruts(countererer).GenHYDcomponentsLengthString(g.GeneralInfo)
                        'Details of components
                        SummaryTable(3, ModelSummaryTotalSpace) = SummaryTable(3, ModelSummaryTotalSpace) + "Type" + ComponentsText
                    End If
                Else
                    SummaryTable(2, ModelSummaryTotalSpace) = g.Corners(MyStruts(countererer).SP_Index).name
                    SummaryTable(3, ModelSummaryTotalSpace) = CStr(Math.Round(MyStruts(countererer).MySupport.Lfree, 3))
                End If

            Next
        End Sub
        ''' <summary>
        ''' Lists each hydraulic component of type 1, 0 or 3 as one line "label: length" with the
        ''' length rounded to 3 decimals, followed by g.Panel and a newline; components of any other
        ''' type add nothing. Fewer than two components returns "No components".
        ''' </summary>
        Public Function GenHYDcomponentsLengthString(ByRef g As ProjectInfoHelper.ProjectInfo2) As String
            ' Starting from Nothing works because VB string concatenation treats Nothing as an
            ' empty string. If no component has a listed type, the result stays Nothing.
            Dim ComponentsText As String = Nothing
            If Me.HYDcomponents.Count > 1 Then

                'Create returning string
                For countererer = 0 To Me.HYDcomponents.Count - 1
                    Select Case Me.HYDcomponents(countererer).Type
                        Case 1
                            ' For example, a type 0 component of length 1.23456 followed by a type
                            ' 1 component of length 0.5 gives "Hydraulic cylinder: 1.235" and
                            ' "Stage end connector: 0.5", each followed by g.Panel and a newline.
                            ComponentsText += CStr("Stage end connector" + ": ") + CStr(Math.Round(Me.HYDcomponents(countererer).Length, 3)) + g.Panel + vbNewLine
                        Case 0
                            ComponentsText += CStr("Hydraulic cylinder" + ": ") + CStr(Math.Round(Me.HYDcomponents(countererer).Length, 3)) + g.Panel + vbNewLine
                        Case 3
                            ComponentsText += CStr("Hydraulic cylinder-PadAddition" + ": ") + CStr(Math.Round(Me.HYDcomponents(countererer).Length, 3)) + g.Panel + vbNewLine
                    End Select
                Next
            Else
                ComponentsText = "No components"
            End If
            Return ComponentsText
        End Function

        '   Gets the struts arranged to have every strut have just once a correspondence in the profile and structural member series for
        '   further processing

        Public Shared Sub Explode_All(ByRef MyStruts As List(Of Strut), ByRef MyStrutSectionsPF As List(Of StrutFunctions.StrutSection), ByRef g As CountryLookup.ProjectModel)
            ' Gives each strut that shares a profile index (SP_Index) with another strut its own
            ' profile entry, so that later per-profile work touches one strut only.
            Dim i As Integer
            Dim N As Integer

            If MyStruts Is Nothing Then Exit Sub
            N = MyStruts.Count - 1

            ' An empty list has nothing to separate and would make IsUNIQUE(-1) invalid.
            If N < 0 Then Exit Sub
            Dim IsUNIQUE(N) As Boolean

Begin:
            For i = 0 To N

                IsUNIQUE(i) = MyStruts(i).IsUnique(MyStruts, i)
                ' Splitting changes SP_Index values across the list, so the scan restarts from
                ' strut 0 after every split instead of trusting earlier uniqueness results.
                If Not IsUNIQUE(i) Then ExlodeSameStrutList(i, MyStruts, MyStrutSectionsPF) : GoTo Begin
            Next
        End Sub
        ''' <summary>
        ''' Uniqueness compares only SP_Index against every other strut, ignoring section type; the
        ''' strut at PositionInList is skipped so that it does not match itself.
        ''' </summary>
        Private Function IsUnique(ByRef MyStruts As List(Of Strut), ByRef PositionInList As Integer) As Boolean
            IsUnique = True
            Dim index As Integer

            For index = 0 To MyStruts.Count - 1
                If index <> PositionInList Then
                    If MyStruts(index).SP_Index = Me.SP_Index Then IsUnique = False : Exit For
                End If
            Next
        End Function

        ''' <summary>
        ''' The strut at WhichNumb keeps its profile; every other strut of section type 0 with the
        ''' same SP_Index gets a new entry appended to MyStrutSectionsPF.
        ''' </summary>
        Private Shared Sub ExlodeSameStrutList(ByRef WhichNumb As Integer, ByRef MyStruts As List(Of Strut), ByRef MyStrutSectionsPF As List(Of StrutFunctions.StrutSection))
            Dim IndexesInStruts() As Integer = Nothing

            Dim WhatProfile As Integer
            Dim NprofilesFinal As Integer
            WhatProfile = MyStruts(WhichNumb).SP_Index

            ' Section type 0 is passed, so only struts of that section type are collected and
            ' moved to new profiles.
            ReturnSameStrutIndex(WhatProfile, MyStruts, IndexesInStruts, 0)
            'Update the struts
            If IndexesInStruts IsNot Nothing Then
                ' NprofilesFinal is raised before each Add, so it always equals the index of the
                ' entry just appended. For example, with 3 profiles and struts 0, 2 and 5 on
                ' profile 1 (WhichNumb 0), struts 2 and 5 get profiles 3 and 4, named "JSL-3" and
                ' "JSL-4".
                NprofilesFinal = MyStrutSectionsPF.Count - 1
                For countererer = 0 To IndexesInStruts.GetUpperBound(0)
                    If IndexesInStruts(countererer) = WhichNumb Then Continue For
                    NprofilesFinal += 1
                    'Add a new strut profile
                    MyStrutSectionsPF.Add(New StrutFunctions.StrutSection)
                    'Assign the new strut profile to the list
                    MyStrutSectionsPF(NprofilesFinal) = MyStrutSectionsPF(WhatProfile)
                    ' The new entry takes the shared profile's data and then gets a name of "JSL-"
                    ' plus its own index.
                    MyStrutSectionsPF(NprofilesFinal).Name = "JSL-" + CStr(NprofilesFinal)
                    'Change the strut profile
                    MyStruts(IndexesInStruts(countererer)).SP_Index = NprofilesFinal
                Next
            End If
        End Sub

        ''' <summary>
        ''' Collects, in list order, the positions of all struts whose SP_Index and StrutSectionType
        ''' both match. PP grows by one slot per match and is Nothing when nothing matches.
        ''' </summary>
        Private Shared Sub ReturnSameStrutIndex(ByRef StrutProfileIndex As Integer, ByRef MyStruts As List(Of Strut), ByRef PP() As Integer, ByRef STR_GENTYPE As Integer)
            PP = Nothing
            Dim NS As Integer
            NS = -1
            For countererer = 0 To MyStruts.Count - 1
                If MyStruts(countererer).SP_Index = StrutProfileIndex And MyStruts(countererer).StrutSectionType = STR_GENTYPE Then
                    NS += 1
                    ReDim Preserve PP(NS)
                    PP(NS) = countererer
                End If
            Next
        End Sub

        ''' <summary>
        ''' Only the first wale connection (UseWaleN1, WL1_TAG) is tested, together with GENERALTYPE
        ''' equal to TYPE (0 by default). The result is an empty list when nothing matches.
        ''' </summary>
        Public Shared Function ReturnIndexesAttachedToWaler(ByRef MyStruts As List(Of Strut), ByRef WL_TAG As String, Optional TYPE As Integer = 0) As List(Of Integer)
            ReturnIndexesAttachedToWaler = New List(Of Integer)
            For counterer = 0 To MyStruts.Count - 1
                If MyStruts(counterer).UseWaleN1 AndAlso MyStruts(counterer).GENERALTYPE = TYPE AndAlso MyStruts(counterer).WL1_TAG = WL_TAG Then
                    ReturnIndexesAttachedToWaler.Add(counterer)
                End If
            Next
        End Function
        ''' <summary>
        ''' Same test as ReturnIndexesAttachedToWaler, but also requiring the strut to be active at
        ''' StageIndex via ReturnIsActive.
        ''' </summary>
        Public Shared Function ReturnIndexesAttachedToWalerForStage(ByRef MyStruts As List(Of Strut), ByRef WL_TAG As String, ByRef StageIndex As Integer, Optional TYPE As Integer = 0) As List(Of Integer)
            ReturnIndexesAttachedToWalerForStage = New List(Of Integer)
            For counterer = 0 To MyStruts.Count - 1
                If MyStruts(counterer).ReturnIsActive(StageIndex) AndAlso MyStruts(counterer).UseWaleN1 AndAlso MyStruts(counterer).GENERALTYPE = TYPE AndAlso MyStruts(counterer).WL1_TAG = WL_TAG Then
                    ReturnIndexesAttachedToWalerForStage.Add(counterer)
                End If
            Next
        End Function
        ''' <summary>
        ''' Optimises one representative per group of struts that share SP_Index and section type,
        ''' so a group is sized once. Section type 1 struts are never optimised. Any exception is
        ''' reported in a message box and ends the whole pass.
        ''' </summary>
        Public Shared Sub OptimizeAllStruts(ByRef MyStruts As List(Of Strut), ByRef WalerNs() As StrutFunctions.StrutSection, ByRef TimberConEEcode As RedesignHelpers.RedesignSettings, ByRef TimberSizes As SummaryTableBuilder.DesignSection, ByRef ft As CountryLookup.ProjectModel)
            Dim NoOFStructuralElements As Integer
            Dim IsOpt() As Boolean

            Dim IsSameMember(,) As Boolean
            Dim BR() As Integer = Nothing
            Dim j As Integer

            Try
                NoOFStructuralElements = MyStruts.Count - 1
                If NoOFStructuralElements < 0 Then Exit Sub
                ReDim IsOpt(NoOFStructuralElements)
                ReDim IsSameMember(NoOFStructuralElements, NoOFStructuralElements)
                For countererer1 = 0 To NoOFStructuralElements
                    BR = Nothing
                    ReturnSameStrutIndex(MyStruts(countererer1).SP_Index, MyStruts, BR, MyStruts(countererer1).StrutSectionType)
                    ' BR cannot be Nothing here because each strut matches its own SP_Index and
                    ' section type, so it always holds at least its own position.
                    For countererer2 = 0 To BR.GetUpperBound(0)
                        j = BR(countererer2)
                        IsSameMember(countererer1, j) = True
                    Next
                Next
                For countererer1 = 0 To NoOFStructuralElements
                    For countererer2 = 0 To NoOFStructuralElements
                        ' IsOpt stops a strut from being optimised a second time once its group
                        ' has been handled.
                        If IsOpt(countererer2) = False And MyStruts(countererer2).StrutSectionType <> 1 Then
                            MyStruts(countererer2).OptimizeStruts3D(MyStruts, WalerNs, countererer2, TimberSizes, ft)
                            IsOpt(countererer2) = True
                            ' The group is looked up again after optimisation, so struts that the
                            ' optimiser moved onto the critical strut's SP_Index are also marked
                            ' as done.
                            ReturnSameStrutIndex(MyStruts(countererer2).SP_Index, MyStruts, BR, MyStruts(countererer2).StrutSectionType)
                            For countererer3 = 0 To BR.GetUpperBound(0)
                                j = BR(countererer3)
                                IsOpt(j) = True
                            Next
                        End If
                    Next
                Next
            Catch ex As Exception
                MsgBox(ex.ToString, , UnitConversions.AppTitle + " error- LTEl model optimization")
            End Try
        End Sub
        ''' <summary>
        ''' Optimises a whole group through its critical member. Returns False without changes for
        ''' section type 1, and otherwise returns whether OptimizeStrut3D succeeded.
        ''' </summary>
        Public Function OptimizeStruts3D(ByRef MyStruts As List(Of Strut), ByRef WalerNs() As StrutFunctions.StrutSection, ByRef whichStrut As Integer, ByRef TimberSizes As SummaryTableBuilder.DesignSection, ByRef ft As CountryLookup.ProjectModel) As Boolean
            If MyStruts(whichStrut).StrutSectionType = 1 Then Exit Function
            Dim BR() As Integer = Nothing
            Dim Timbersize As String = Nothing
            ReturnSameStrutIndex(MyStruts(whichStrut).SP_Index, MyStruts, BR, MyStruts(whichStrut).StrutSectionType)
            Dim IndexOfHeaviestStrutStage As Integer
            ' The group is the list of strut positions in BR; the strut returned by
            ' ReturnCriticalStrut3D is the only one redesigned.
            IndexOfHeaviestStrutStage = ReturnCriticalStrut3D(MyStruts, BR)

            MyStruts(IndexOfHeaviestStrutStage).ReturnCriticalStage()

            Dim CodeIndex As Integer
            Dim SS_TYPE As Integer

            ' The steel code and size standard always come from the first design section in ft.
            CodeIndex = ft.DesignSections(0).SteelCodeIndex
            SS_TYPE = ft.DesignSections(0).SizeStandard

            OptimizeStruts3D = MyStruts(IndexOfHeaviestStrutStage).OptimizeStrut3D(WalerNs, Timbersize, SteelCodes.CodeRecords(CodeIndex), ft.DesignSections(0).AnalysisSettings, SS_TYPE, TimberSizes, ft)
            If OptimizeStruts3D Then
                ' Only for section type ConnectionTypeF does a success move every group member
                ' onto the critical strut's SP_Index, so the group shares the optimised profile.
                Select Case MyStruts(whichStrut).StrutSectionType
                    Case ConnectionTypeF
                        If BR IsNot Nothing Then
                            For j = 0 To BR.GetUpperBound(0)
                                MyStruts(BR(j)).SP_Index = MyStruts(IndexOfHeaviestStrutStage).SP_Index
                            Next
                        End If
                End Select

            End If
        End Function
        ''' <summary>
        ''' Redesigns this strut for its critical stage, with a safety factor from
        ''' Return_STR_SafetyFactor for that stage. Type 0 uses the steel overload with the redesign
        ''' limits in CC; ConnectionTypeF uses timber sizing against the stiffener at SP_Index. Any
        ''' other type returns False.
        ''' </summary>
        Public Function OptimizeStrut3D(ByRef Walern() As StrutFunctions.StrutSection,
                                         ByRef Timbersize As String,
                                        ByRef SteelCode As SteelCodes.SteelCode,
                                        ByRef CC As RedesignHelpers.RedesignSettings,
                                        ByRef ss_type As Integer,
                                        ByRef TIMBER As SummaryTableBuilder.DesignSection,
                                        ByRef FT As CountryLookup.ProjectModel) _
                                        As Boolean
            Dim Se As Integer = Me.ReturnCriticalStage
            Dim FS As Double = BinaryResources.GetDouble(9)
            FS = Me.Return_STR_SafetyFactor(Se, TIMBER, SteelCode)
            Select Case Me.StrutSectionType
                Case 0
                    OptimizeStrut3D = Me.OptimizeStrut3D(Se, Walern, Timbersize, SteelCode,
                                                     CC.STR_KeepSame, CC.STR_KeepSame,
                                                      CC.STR_Dplus, CC.STR_Dminus,
                                                     CC.STR_DPmin, CC.STR_DPmax, CC.STR_DPs,
                                                     CC.STR_Tpmin, CC.STR_Tpmax, CC.STR_TP_DT,
                                                      ss_type, FS, FT)
                ' Timber optimisation counts as successful when its result, converted to Integer,
                ' is zero or more.
                Case ConnectionTypeF
                    If CInt(Me.OptimizeStrut3DTimber(Se, FT.Stiffeners(Me.SP_Index), Timbersize, TimberDesignModule.TimberDesignCodes(TIMBER.ConcCodeUlt), FS, FT)) >= 0 Then
                        OptimizeStrut3D = True
                    End If
            End Select

        End Function
    End Class
End Module
