Module StagePlanning

    ' CPT side-friction and tip methods that a stage's GeneralInfo stores; numbered in the order the callers list them.
    Public Enum CPT_sidefriction_method
        XML_CoDe_Approved_method = 0
        Universal_All_Soil_Types = 1
        ASInBoroughApproved = 2
    End Enum

    ' CPT tip search window (GeneralInfo.CPT_TipSearchMethod).
    Public Enum CPT_search_method
        nMinus10_Times_All_Stresses = 0
    End Enum

    ' Saves the information for different runs
    ' for all the foundations
    Public Class StagePlan

        ' The list of the analysis
        Public Footings As New List(Of Footing2)

        Public Stages As New List(Of Stage)

        Public Sub ClearFootings()
            Footings.Clear()
        End Sub

        Public Sub AddFooting(ByRef X As Integer, ID As Integer)
            Dim f As New Footing2
            ' ID is stored as StageNumber, which is what GetFootingResultIndex matches.
            f.StageNumber = ID
            ' ReDim gives X+1 slots, with indexes 0 to X.
            ReDim f.Results(X)

            For I = BinaryResources.GetInt(1) To X
                f.Results(I) = New MOD_HelicalPileResults.HelicalPileResults

            Next
            Footings.Add(f)
        End Sub
        ''' <summary>
        ''' Returns the index of the first footing whose StageNumber equals id. Gives -1 when none
        ''' match.
        ''' </summary>
        Public Function GetFootingResultIndex(ByRef id As Integer) As Integer

            ' Searchs the index of a footing with the "id" 
            If Footings.Count = 0 Then Return -1
            For I = BinaryResources.GetInt(1) To Footings.Count - 1
                If Footings(I).StageNumber = id Then Return I
            Next
            ' Not found, return error
            Return -1

        End Function

    End Class

    Public Class Footing2
        Public StageNumber As Integer
        Public Results() As MOD_HelicalPileResults.HelicalPileResults

    End Class


    Public Class Stage
        Public MyN As Integer
        ' The elements of the stage
        Public Elements As New List(Of SlopeStability2.SlopeAnalysis)

        ''' <summary>
        ''' Returns the first stage whose MyN equals stageNumber. Gives Nothing for a null list or
        ''' when none match.
        ''' </summary>
        Public Shared Function ReturnFromStageNumber(ByRef lista As List(Of Stage),
                                                     ByRef stageNumber As Integer) As Stage
            If lista Is Nothing Then Return Nothing
            For Each item In lista
                If item.MyN = stageNumber Then Return item
            Next

            Return Nothing
        End Function

    End Class

End Module
