''' <summary>
''' Maps integer equation indices to short labels, full citations, lab-test requirements and image
''' paths for a catalogue of empirical equations. Each ReturnListOf...Equations function builds the
''' index list for one property group. The matching ...Describe function feeds each index through
''' ReturnReferenceDescription to give a parallel list of labels in the same order.
''' ReturnFullReferenceDescription gives the longer citation for the same indices.
''' GetRelativeImgFileName derives a zero-padded image name, which GetImgFileName and ImgFileExists
''' join to the shared ImageFolder. EquationUsesTestType reads the shared test-code fields to report
''' which tests an index needs.
''' </summary>
Module ReferenceData
    ''' <summary>
    ''' All members are Shared, so the class is used without creating an instance and its fields are
    ''' process-wide state.
    ''' </summary>
    Public Class EquationCatalog
        ''' <summary>
        ''' These are Shared fields rather than constants, so they can be reassigned at run time.
        ''' EquationUsesTestType reads them on every call, so a change alters every later result.
        ''' </summary>
        Public Shared DefaultTestCode As Integer = 1 '1 means optional, 2 means must have d50, 3 means must have d60
        Public Shared BaseCode As Integer = 0
        Public Shared RangeCode As Integer = 3 'd60
        Public Shared SecondCode As Integer = 2 'd50

        ''' <summary>
        ''' Evaluated once, before the class's shared members are first used, so a later change to
        ''' UnitConversions.ProjectFolder is not picked up. The trailing backslash lets
        ''' GetImgFileName and ImgFileExists append a bare file name.
        ''' </summary>
        Public Shared ImageFolder As String = UnitConversions.ProjectFolder & "\Images\"


        Public Const ModeOne = 1 'Should be applied to all Ui ONLY
        Public Const ModeTwo = 2
        Public Const ModeThree = 3
        Public Const ModeFour = 4
        Public Const ModeFive = 5 'Composite
        Public Const ModeSix = 6
        Public Const ModeSeven = 7
        Public Const ModeEight = 8 'Should be applied to all Ui ONLY

        Public Const LowGroupA = 500
        Public Const LowGroupB = 501
        Public Const LowGroupC = 502
        Public Const MidGroupA = 2000

        Public Const MidGroupB = 1000
        Public Const MidGroupC = 1001
        Public Const MidGroupD = 1002
        Public Const MidGroupE = 1003

        Public Const HighGroupA = 3000
        Public Const HighGroupB = 3001
        Public Const HighGroupC = 3002 'Ralnelor
        Public Const HighGroupD = 3003 'Wroth to1984 Document and Ralnelor
        Public Const HighGroupE = 3004

        Public Const HighGroupF = 3005 'Wroth 1984
        Public Const HighGroupG = 3006 'Mayne

        Public Const TopGroupA = 4000

        Public Const TopGroupB = 4001
        Public Const TopGroupC = 4002
        Public Const TopGroupD = 4003
        Public Const TopGroupE = 4004
        Public Const TopGroupF = 4005
        Public Const TopGroupG = 4006

        Public Const ExtraGroupA = 5000 'IMADA
        Public Const ExtraGroupB = 5001

        Public Const FinalGroupA = 6000
        Public Const FinalGroupB = 6001
        Public Const FinalGroupC = 6002  'Lunne et al

        Public Const LastGroup = 7000 'Jefferies and Day 2010, Robertson 2010

        ''' <summary>
        ''' Returns the short label for an index, and several labels carry a
        ''' GeometryHelpers.ConfigText prefix. An index with no Case ends the function without a
        ''' Return and so yields Nothing, the default for a String result.
        ''' </summary>
        Public Shared Function ReturnReferenceDescription(equationIndex As Integer) As String
            Select Case equationIndex
                Case 0
                    Return GeometryHelpers.ConfigTextTwo & " Atterberg"
                Case 2
                    Return GeometryHelpers.ConfigTextTwo & " Burmister"
                Case 3
                    Return GeometryHelpers.ConfigTextTwo & " Casagrande's A-Line"

                Case 15
                    Return GeometryHelpers.ConfigTextTwo & " Santamarina and Cho (2001)"
                Case 16
                    Return GeometryHelpers.ConfigTextTwo & " Pestana and Whittle (1999)"
                Case 17
                    Return GeometryHelpers.ConfigTextTwo & " Santamarina and Cho (2004)"
                Case 18
                    Return GeometryHelpers.ConfigTextTwo & " Chaney et al. (2017)"
                Case 19
                    Return GeometryHelpers.ConfigTextTwo & " Santamarina et al. (2017)"

                Case 861
                    Return GeometryHelpers.ConfigTextTwo & " Brignoli et al. (1996)"
                Case 3149
                    Return GeometryHelpers.ConfigTextTwo & ""
                Case 2081
                    Return GeometryHelpers.ConfigTextTwo & " Leroueil and Hight"

                Case 1381
                    Return "Skempton"
                Case 3489
                    Return "Cellai"
                Case 3361
                    Return "Bearing Capacity"
                Case 3363
                    Return "Ladd and DeGroot (2003)"

                Case 2255
                    Return GeometryHelpers.ConfigTextNine & " Jamiolkowski Empirical Formula"

                Case 2258
                    Return "Randolph and Wroth (1979)"
                Case 3810
                    Return "Randolph, M. F. and Wroth, C. P. (1979)"

                Case 3334
                    Return "Nguyen et al. (2013)"
                Case 3400
                    Return "Bica & Heads (1999)"
                Case 3401
                    Return "Meunier et al. (1985)"
                Case 3402
                    Return "Tomlinson (1980)"
                Case 3403
                    Return "Tomlinson (1980)"
                Case 3404
                    Return "Lehane et al. (1993) [used in Chow (1997)]"
                Case 3405
                    Return "Meunier et al. (1985)"

                Case 3809
                    Return "D'Aguiar et al. 1999 +"
                Case 3813
                    Return "Kreese et al. (1964)"
                Case 3814
                    Return "Kreese et al. (1964)"

                Case 3811
                    Return GeometryHelpers.ConfigTextTwelve & " (Clay only)"
                Case 3815
                    Return "Lehane et al. 1993"
                Case 3816
                    Return "Robertson et al. 1988"
                Case 3817
                    Return "Ohsaki and Iwasaki 1973 (Clay only)"
                Case 3818
                    Return "Ralnelor 1970 (Sand only)"
                Case 3819
                    Return "Trofimenkov 1983 (Sand only)"
                Case 3812
                    Return "ISOPT-1 (1988): Kochen and Handy (1988)"
            End Select
        End Function


        ''' <summary>
        ''' Each ReturnListOf... function builds a new List on every call, so a caller may add or
        ''' remove entries without affecting later calls or the Describe functions.
        ''' </summary>
        Public Shared Function ReturnListOfDensityEquations() As List(Of Integer)
            Return New List(Of Integer) From {2255}
        End Function
        ''' <summary>
        ''' Maps each index through ReturnReferenceDescription in list order, so descriptions(i)
        ''' labels item i of ReturnListOfDensityEquations. Every Describe function below repeats
        ''' this pattern with its own list.
        ''' </summary>
        Public Shared Function ReturnListOfDensityEquationsDescribe() As List(Of String)
            Dim descriptions As New List(Of String)
            For Each equationIndex In ReturnListOfDensityEquations()
                descriptions.Add(ReturnReferenceDescription(equationIndex))
            Next
            Return descriptions
        End Function

        ''' <summary>
        ''' Calls ReturnListOfElasticityEquations, which is declared further down; member order in
        ''' the file does not matter in VB.
        ''' </summary>
        Public Shared Function ReturnListOfElasticityEquationsDescribe() As List(Of String)
            Dim descriptions As New List(Of String)
            For Each equationIndex In ReturnListOfElasticityEquations()
                descriptions.Add(ReturnReferenceDescription(equationIndex))
            Next
            Return descriptions
        End Function

        Public Shared Function ReturnListOfFrictionEquations() As List(Of Integer)
            ' The order here sets the display order of the friction descriptions. For example, 0,
            ' 3, 2 yields the Atterberg, Casagrande's A-Line and Burmister labels in that order,
            ' each after the ConfigTextTwo prefix.
            Return New List(Of Integer) From {0, 3, 2, 15, 16, 17, 18, 19, 861, 3149, 2081}
        End Function

        Public Shared Function ReturnListOfe50equations() As List(Of Integer)
            Return New List(Of Integer) From {3811}
        End Function

        Public Shared Function ReturnListOfeKreeseEquations() As List(Of Integer)
            Return New List(Of Integer) From {3813, 3814}
        End Function
        Public Shared Function ReturnListOfOCREquations() As List(Of Integer)
            Return New List(Of Integer) From {3812}
        End Function

        Public Shared Function ReturnListOfElasticityEquations() As List(Of Integer)
            Return New List(Of Integer) From {3809, 3815, 3816, 3817, 3818, 3819}
        End Function

        Public Shared Function ReturnListOfBondEquations() As List(Of Integer)
            Return New List(Of Integer) From {3334, 3400, 3401, 3402, 3403, 3404, 3405}
        End Function


        ''' <summary>
        ''' The result has the same count as ReturnListOfFrictionEquations, eleven entries, because
        ''' each index adds exactly one label.
        ''' </summary>
        Public Shared Function ReturnListOfFrictionEquationsDescribe() As List(Of String)
            Dim descriptions As New List(Of String)
            For Each equationIndex In ReturnListOfFrictionEquations()
                descriptions.Add(ReturnReferenceDescription(equationIndex))
            Next
            Return descriptions
        End Function

        Public Shared Function ReturnListOfe50EquationsDescribe() As List(Of String)
            Dim descriptions As New List(Of String)
            For Each equationIndex In ReturnListOfe50equations()
                descriptions.Add(ReturnReferenceDescription(equationIndex))
            Next
            Return descriptions
        End Function

        Public Shared Function ReturnListOfSuEquations() As List(Of Integer)
            ' Among all the lists in this class, 3361 and 3363 are the only indices that
            ' EquationUsesTestType gives a test requirement other than the default.
            Return New List(Of Integer) From {1381, 3489, 3361, 3363}
        End Function

        Public Shared Function ReturnListOfSuEquationsDescribe() As List(Of String)
            Dim descriptions As New List(Of String)
            For Each equationIndex In ReturnListOfSuEquations()
                descriptions.Add(ReturnReferenceDescription(equationIndex))
            Next
            Return descriptions
        End Function
        Public Shared Function ReturnListOfKreeseEquationsDescribe() As List(Of String)
            Dim descriptions As New List(Of String)
            For Each equationIndex In ReturnListOfeKreeseEquations()
                descriptions.Add(ReturnReferenceDescription(equationIndex))
            Next
            Return descriptions
        End Function
        Public Shared Function ReturnListOfDREquations() As List(Of Integer)
            ' 3810 belongs to this group, yet in ReturnFullReferenceDescription it shares its
            ' citation with density index 2255, not with 2258.
            Return New List(Of Integer) From {2258, 3810}
        End Function
        Public Shared Function ReturnListOfDREquationsDescribe() As List(Of String)
            Dim descriptions As New List(Of String)
            For Each equationIndex In ReturnListOfDREquations()
                descriptions.Add(ReturnReferenceDescription(equationIndex))
            Next
            Return descriptions
        End Function
        Public Shared Function ReturnListOfOCREquationsDescribe() As List(Of String)
            Dim descriptions As New List(Of String)
            For Each equationIndex In ReturnListOfOCREquations()
                descriptions.Add(ReturnReferenceDescription(equationIndex))
            Next
            Return descriptions
        End Function

        Public Shared Function ReturnListOfBondEquationsDescribe() As List(Of String)
            Dim descriptions As New List(Of String)
            For Each equationIndex In ReturnListOfBondEquations()
                descriptions.Add(ReturnReferenceDescription(equationIndex))
            Next
            Return descriptions
        End Function

        ''' <summary>
        ''' Returns the long citation for the same set of indices that ReturnReferenceDescription
        ''' covers. Every index in the ReturnListOf... lists has a Case in both functions, and any
        ''' other index returns Nothing.
        ''' </summary>
        Public Shared Function ReturnFullReferenceDescription(equationIndex As Integer) As String
            Select Case equationIndex
                Case 0
                    Return "[Bowles (1996 - Table 4.3a, p. 76)]"
                Case 3
                    Return GeometryHelpers.ConfigTextTwo & " " & "(Unified Soil Classification System)"
                Case 2
                    Return "[Bowles (1996 - Table 4.3a, p. 46)]"

                Case 15
                    Return "[Bowles (1996 - Table 4.3a, p. 76)]"
                Case 16
                    Return GeometryHelpers.ConfigTextTwo & " [Bowles (1996 - Table 4.3a, p. 76)]"
                Case 17
                    Return "[Bowles (1996 - Table 4.3a, p. 76)]"
                Case 18
                    Return "[Bowles (1996 - Table 4.3a, p. 76)]"
                Case 19
                    Return GeometryHelpers.ConfigTextTwo & " [Bowles (1996 - Table 4.3a, p. 76)]"

                ' One comma-separated Case gives all three friction indices the same citation, so
                ' editing this text changes all of them.
                Case 861, 3149, 2081
                    Return "Keseberg (1998)"

                Case 1381
                    Return "Skempton (1986)"
                Case 3489
                    Return "Cellai (1998)"
                Case 3361
                    Return "[Terzaghi And Peck (1967)]"
                Case 3363
                    Return "Ladd and DeGroot (2003)"

                ' Density index 2255 and DR index 3810 share this citation through a single Case.
                Case 2255, 3810
                    Return "Jamiolkowski et al. (1985a, 1985b)"

                Case 2258
                    Return "Randolph and Wroth (1979)"

                Case 3334
                    Return "Nguyen et al. (2013)"
                Case 3400
                    Return "Bica & Heads (1999)"
                Case 3401
                    Return "Bica & Heads (1999)"
                Case 3402
                    Return "Tomlinson (1980)"
                Case 3403
                    Return "Tomlinson (1980)"
                Case 3404
                    Return "Lehane et al. (1993) [used in Chow (1997)]"
                Case 3405
                    Return "Meunier et al. (1985)"

                Case 3809
                    Return "D'Aguiar et al. 1999 +"
                Case 3813
                    Return "Kreese et al. (1964)"
                Case 3814
                    Return "Kreese et al. (1964)"

                Case 3811
                    Return GeometryHelpers.ConfigTextTwelve & " [clay only]"
                Case 3815
                    Return "Lehane et al. (1993)"
                Case 3816
                    Return "Robertson et al. (1988)"
                Case 3817
                    Return "Ohsaki and Iwasaki (1973)"
                Case 3818
                    Return "Ralnelor (1970)"
                Case 3819
                    Return "Trofimenkov (1983)"

                Case 3812
                    Return "Kochen and Handy (1988)"
            End Select
        End Function

        ''' <summary>
        ''' Builds the same path as GetImgFileName and asks the file system whether a file is there.
        ''' A missing folder and a missing file both give False.
        ''' </summary>
        Public Shared Function ImgFileExists(ByRef equationIndex As Integer) As Boolean
            Dim fileName As String = EquationCatalog.GetRelativeImgFileName(equationIndex)

            Return My.Computer.FileSystem.FileExists(EquationCatalog.ImageFolder & fileName)
        End Function

        ''' <summary>
        ''' Prepends fifteen zeros and keeps the last 17 characters, left-padding the index to 17
        ''' digits. For example, 861 becomes 000000000000000861, which is trimmed to
        ''' 00000000000000861.png, and 15 gives 00000000000000015.png. The index needs at least two
        ''' digits so that the start position Length - 17 is not negative. ByRef writes nothing
        ''' back, because the index is only read.
        ''' </summary>
        Public Shared Function GetRelativeImgFileName(ByRef equationIndex As Integer) As String
            Dim fileName As String = "000000000000000" & equationIndex
            Return fileName.Substring(fileName.Length - 17, 17) & ".png"
        End Function
        ''' <summary>
        ''' Returns the full path, ImageFolder plus the padded name, which is exactly the path that
        ''' ImgFileExists tests.
        ''' </summary>
        Public Shared Function GetImgFileName(ByRef equationIndex As Integer) As String
            Dim fileName As String = EquationCatalog.GetRelativeImgFileName(equationIndex)
            fileName = EquationCatalog.ImageFolder & fileName

            Return fileName
        End Function
        ''' <summary>
        ''' Takes no index and always returns the same fixed citation string.
        ''' </summary>
        Public Shared Function ReturnRefernceFullImageDescription() As String
            Return "Lunne, T., Powell, J. J. M., & Robertson, P. K. (1997). Ch 2: Sampling. In Cone Penetration Testing in Geotechnical Practice with a Section on Important Problems in Offshore Penetration Testing.pp. 35"
        End Function

        ''' <summary>
        ''' Input the index of an equation to get the required test if any
        ''' </summary> 
        ''' <param name="equationIndex">The equation index</param>
        ''' <returns>Returns a List that defines which test is required. 1 is Atterberg, 2 is d50, 3 is d60</returns>
        Public Shared Function EquationUsesTestType(ByRef equationIndex As Integer) As List(Of Integer)
            ' Each branch returns its own list. The codes come from the shared fields, so the
            ' numbers in the doc comment hold only while those fields keep their initial values.
            Dim testTypes As New List(Of Integer)
            ' The strict bounds select 849 to 860 inclusive, so 855 returns {3}. 861 itself is
            ' outside the range, has no Case below and so gets the default.
            If equationIndex < 861 And equationIndex > 848 Then
                testTypes.Add(EquationCatalog.RangeCode)

                Return testTypes
            End If
            Select Case equationIndex
                ' 3361 returns only SecondCode, which is {2} with the initial values, and does not
                ' reach the default.
                Case 3361
                    testTypes.Add(EquationCatalog.SecondCode)
                    Return testTypes
                ' 3363 needs both codes, returned in the order RangeCode then SecondCode, which is
                ' {3, 2} with the initial values.
                Case 3363
                    testTypes.Add(EquationCatalog.RangeCode)
                    testTypes.Add(EquationCatalog.SecondCode)
                    Return testTypes
            End Select
            ' Reached only when no branch above has returned, so the list is still empty and the
            ' default code is its sole entry. For example, 3813 gives {1}.
            If testTypes.Count = 0 Then
                testTypes.Add(EquationCatalog.DefaultTestCode)
            End If
            Return testTypes
        End Function


    End Class
End Module
