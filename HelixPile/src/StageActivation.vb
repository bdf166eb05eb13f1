Imports System.Xml

Module StageActivation
   ' First index of a stage list, and the step to the next one.
   Private Const Default_I As Integer = 0, Default_Index As Integer = 1
   ' The state an activation sets, and the one a deactivation sets.
   Private Const Default_StageActive As Boolean = True, Default_StageDeactivate As Boolean = False
   ''' <summary>
   ''' Class to control the activation of an object for different stages. It is mainly used to deactivate elements (such as nodes, joints, meshes..etc), so that they can be visualized or exported.
   ''' </summary>
   ''' <remarks></remarks>
   Public Class ItemActiveStageManager

      ''' <summary>
      ''' Active state used when no state applies - Default is always active
      ''' </summary>
      ''' <remarks></remarks>
      Public DefaultActive As Boolean = True
      ''' <summary>
      ''' List of states. If the state is active after the stage 1 up to the next state stage it remains active. 
      ''' </summary>
      ''' <remarks></remarks>
      Public Items As New List(Of ItemStageActiveState)

      Public Const ModeToStage = -1

      Public Const ModeOnStage = 0, ModeFromStage = 1, ModeAll = 2

      ''' <summary>
      ''' Get the status of the state for the stageid value
      ''' </summary>
      ''' <param name="StageID"></param>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Public Function IsActive(ByRef StageID As Integer) As Boolean
         Dim ind = ItemStageActiveState.FindItemIndexFromStageNumber(StageID, Items)
         If ind < Default_I Then
            Return DefaultActive
         Else
            Return Me.Items(ind).Active
         End If
      End Function
      ''' <summary>
      ''' Return a clone copy of this instance
      ''' </summary>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Public Function Clone() As ItemActiveStageManager
         Clone = New ItemActiveStageManager
         Clone.DefaultActive = Me.DefaultActive
         For Each su In Items
            Clone.Items.Add(su.Clone)
         Next
      End Function

#Region "IO XML"
      ''' <summary>
      ''' Write to XML writter
      ''' </summary>
      ''' <param name="w"></param>
      ''' <param name="ID"></param>
      ''' <param name="GENNAME"></param>
      ''' <remarks></remarks>
      Public Overloads Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "ItemActiveStageManager")
         w.WriteStartElement(GENNAME) : w.WriteAttributeString(TextDecoder.Decode("", 63089), ID)
         w.WriteElementString(TextDecoder.Decode("", 57364), Me.DefaultActive)
         Dim sid As Integer = -1
         For Each sDM In Items
            sid += 1 : sDM.WriteToXML(w, sid, TextDecoder.Decode("", 57788))
         Next
         w.WriteEndElement()
      End Sub

      ''' <summary>
      ''' Read from XMLNodeList
      ''' </summary>
      ''' <param name="nodes"></param>
      ''' <remarks></remarks>
      Public Sub ReadXML(ByRef nodes As XmlNodeList)
         Items.Clear()
         For Each item As XmlNode In nodes
            Dim iname = item.LocalName
            Select Case iname
               Case TextDecoder.Decode("", 60894) : Me.DefaultActive = item.InnerText
               Case TextDecoder.Decode("", 58635)
                  Dim s As New ItemStageActiveState
                  s.ReadXML(item.ChildNodes)
                  Items.Add(s)
            End Select
         Next
      End Sub
#End Region

      ''' <summary>
      ''' Set the active state of the present stage. If the state is 0, it means deactivated
      ''' </summary>
      ''' <param name="CurrentStageID"> Current stage id</param>
      ''' <param name="SID">Set: ModeToStage=-1, ModeOnStage=0, ModeFromStage=1, ModeAll=2</param>
      ''' <param name="THISSTATUS">The status to be changed to</param> 
      ''' <remarks></remarks>
      Public Sub SetActiveGeneral(ByRef CurrentStageID As Integer, ByRef SID As Integer, ByRef THISSTATUS As Boolean)
         Select Case SID
            Case ModeToStage : SetActiveValToStage(CurrentStageID, THISSTATUS, ModeToStage)
            Case ModeOnStage : SetActiveOnStage(CurrentStageID, THISSTATUS)
            Case ModeFromStage : SetActiveValFromStage(CurrentStageID, THISSTATUS)
            Case ModeAll : SetActiveAll(THISSTATUS)
         End Select
      End Sub

      ''' <summary>
      ''' Set the active state for all stages
      ''' </summary>
      ''' <param name="THISSTATUS"></param>
      ''' <remarks></remarks>
      Public Sub SetActiveAll(ByRef THISSTATUS As Boolean)
         Items.Clear()
         Items.Add(New ItemStageActiveState() With {.StageNumber = 0, .Active = THISSTATUS})
      End Sub


      ''' <summary>
      ''' Set the active state of only this stage to the new value set by THISSTATUS
      ''' </summary>
      ''' <param name="CurrentStageID"></param>
      ''' <param name="THISSTATUS"></param>
      ''' <remarks></remarks>
      Public Sub SetActiveOnStage(ByRef CurrentStageID As Integer, ByRef THISSTATUS As Boolean)
         'If the state is the same, do nothing
         If IsActive(CurrentStageID) = THISSTATUS Then Exit Sub
         Dim tmp As Integer
         If Items.Count = 0 Then
            Dim s1 As New ItemStageActiveState() With {.StageNumber = CurrentStageID, .Active = THISSTATUS}
            Items.Add(s1)
         Else
            tmp = ItemStageActiveState.FindItemExactStageNumber(CurrentStageID, Items)
            If tmp < ModeOnStage Then
               'The state must be included at a specific place
               'Find nearest item with lower stage that the desired one
               Dim S_Stages = ItemStageActiveState.ReturnListOfStages(Items)
               Dim snew As New ItemStageActiveState() With {.StageNumber = CurrentStageID, .Active = THISSTATUS}
               If CurrentStageID <= S_Stages(Default_I) Then
                  Items.Insert(Default_I, snew) : Exit Sub
               End If
               'If the desired stage is higher than all the stage list add a new state
               Dim iH = S_Stages.Count - Default_Index
               If CurrentStageID > S_Stages(iH) Then
                  Items.Add(snew) : Exit Sub
               End If
               For i = 0 To iH - Default_Index
                  If CurrentStageID > S_Stages(i) And CurrentStageID < S_Stages(i + Default_Index) Then
                     Items.Insert(i + Default_Index, snew) : Exit Sub
                  End If
               Next
            Else
               Items(tmp).Active = THISSTATUS
            End If
         End If
      End Sub

      ''' <summary>
      ''' Activate this item from the CurrentStageID on
      ''' </summary>
      ''' <param name="CurrentStageID">Current identification of this stage</param>
      ''' <remarks></remarks>
      Public Sub ActivateFromStage(ByRef CurrentStageID As Integer)
         SetActiveValFromStage(CurrentStageID, Default_StageActive)
      End Sub

      ''' <summary>
      ''' Deactivate this item from the CurrentStageID on
      ''' </summary>
      ''' <param name="CurrentStageID">Current stage identifier</param>
      ''' <remarks></remarks>
      Public Sub DeactivateFromStage(ByRef CurrentStageID As Integer)
         SetActiveValFromStage(CurrentStageID, Default_StageDeactivate)
      End Sub

      ''' <summary>
      ''' Activate this item to the CurrentStageID 
      ''' </summary>
      ''' <param name="CurrentStageID">Current identification of the active stage</param>
      ''' <remarks></remarks>
      Public Sub ActivateToStage(ByRef CurrentStageID As Integer, Optional ByRef MaxStageID As Integer = ModeToStage)
         SetActiveValToStage(CurrentStageID, Default_StageActive, MaxStageID)
      End Sub

      ''' <summary>
      ''' Deactivate this item to the CurrentStageID. 
      ''' </summary>
      ''' <param name="CurrentStageID">Current stage ir.</param>
      ''' <param name="MaxStageID"></param>
      ''' <remarks></remarks>
      Public Sub DeactivateToStage(ByRef CurrentStageID As Integer, Optional ByRef MaxStageID As Integer = ModeToStage)
         SetActiveValToStage(CurrentStageID, Default_StageDeactivate, MaxStageID)
      End Sub

#Region "Set Active State"
      ''' <summary>
      ''' Assign a new active state to all the states from the CurrentStageID and higher ones. 
      ''' </summary>
      ''' <param name="CurrentStageID"></param>
      ''' <param name="ThisStatus"></param>
      ''' <remarks></remarks>
      Public Sub SetActiveValFromStage(ByRef CurrentStageID As Integer, ByRef ThisStatus As Boolean)
         'Find the current state
         Dim iCur = ItemStageActiveState.FindItemExactStageNumber(CurrentStageID, Items)
         Dim iLast = Items.Count - Default_Index
         If iLast = Default_I Then
            Dim s_first As New ItemStageActiveState() With {.Active = ThisStatus, .StageNumber = CurrentStageID}
            Items.Add(s_first) : Exit Sub
         End If

         'Find if there is a state for the ID
         If iCur >= Default_I Then
            'If the state exists and is also the last then change it. If it is not the last, remove the stages after and change the state.
            If iCur < iLast Then
               Dim I_Max As Integer = iCur + Default_Index
               RemoveToItemFromMaxTo(I_Max)
               Items(iCur).Active = ThisStatus
               Exit Sub
            Else
               Items(iCur).Active = ThisStatus
               Exit Sub
            End If
         End If

         'If it should be included at a specific place
         'Find nearest item with lower stage that the desired one
         Dim S_Stages = ItemStageActiveState.ReturnListOfStages(Items)


         If S_Stages.Count = 0 Then
            Items = New List(Of ItemStageActiveState)
            If CurrentStageID > Default_I Then
               For i = Default_I To CurrentStageID - Default_Index
                  Dim snew As New ItemStageActiveState() With {.Active = Default_StageDeactivate, .StageNumber = CurrentStageID}
                  Items.Add(snew)
               Next
            End If
            For i = CurrentStageID To CurrentStageID
               Dim snew As New ItemStageActiveState() With {.Active = ThisStatus, .StageNumber = CurrentStageID}
               Items.Add(snew)
            Next
            Exit Sub
         End If

         'First insert if the current stage is the first. Then clear to insert new state
         If CurrentStageID <= S_Stages(Default_I) Then
            Items.Clear()
            Dim s_f As New ItemStageActiveState() With {.Active = ThisStatus, .StageNumber = CurrentStageID}
            Items.Add(s_f)
            Exit Sub
         End If

         'If the desired stage is higher than all the stage list add a new state
         Dim iH = S_Stages.Count - Default_Index
         If CurrentStageID > S_Stages(iH) Then
            Dim s_last As New ItemStageActiveState() With {.Active = ThisStatus, .StageNumber = CurrentStageID}
            Items.Add(s_last)
            Exit Sub
         End If

         For i = 0 To iH - Default_Index
            If CurrentStageID > S_Stages(i) And CurrentStageID < S_Stages(i + Default_Index) Then
               Dim snew As New ItemStageActiveState() With {.Active = ThisStatus, .StageNumber = CurrentStageID}
               Items.Insert(i + Default_Index, snew)
               Exit Sub
            End If
         Next
      End Sub

      ''' <summary>
      ''' Set the active state from the CurrentStageID down to the MaxStageID as this active status stated.
      ''' </summary>
      ''' <param name="CurrentStageID"></param>
      ''' <param name="ThisStatus"></param>
      ''' <param name="MaxStageID"></param>
      ''' <remarks></remarks>
      Public Sub SetActiveValToStage(ByRef CurrentStageID As Integer, ByRef ThisStatus As Boolean, Optional ByRef MaxStageID As Integer = ModeToStage)

         Dim iCur = ItemStageActiveState.FindItemExactStageNumber(CurrentStageID, Items)
         Dim iLast = Items.Count - Default_Index
         'Create up to two states. One at stage id=0 with this status. Another one, for the next stage, with the opposite status. 
         If iLast = Default_I Then
            Dim s1 As New ItemStageActiveState() With {.Active = ThisStatus, .StageNumber = 0}
            Items.Add(s1)
            If MaxStageID < 0 Then
               Dim s_1_b As New ItemStageActiveState() With {.Active = Not ThisStatus, .StageNumber = CurrentStageID + Default_Index}
               Items.Add(s_1_b)
            ElseIf CurrentStageID + Default_Index <= MaxStageID Then
               Dim s_1_b As New ItemStageActiveState() With {.Active = Not ThisStatus, .StageNumber = CurrentStageID + Default_Index}
               Items.Add(s_1_b)
            End If

            Exit Sub
         End If

         'If the present state is in the list
         If iCur >= Default_I Then
            'The current must be changed
            If iCur > Default_I Then
               Dim snew As New ItemStageActiveState() With {.Active = ThisStatus, .StageNumber = 0}
               'If iCur =0 the change until iCur
               For i = Default_I To iCur
                  Items(i).Active = ThisStatus
               Next
               Items.Insert(Default_I, snew)
            Else
               Items(Default_I).Active = ThisStatus
            End If
            Exit Sub
         Else
            'this is the new beginning
            Dim s_f As New ItemStageActiveState() With {.Active = ThisStatus, .StageNumber = 0}
            Items.Add(s_f)
            'Remove states up to the first one
            Dim Last_I As Integer = -1
            For i = Default_Index To Items.Count - Default_Index
               If Items(i).StageNumber < CurrentStageID Then
                  Items(i).Active = ThisStatus
                  Last_I = i
               End If
            Next
            If Last_I > Default_I Then
               For i = Last_I To Default_Index Step -1
                  Items.RemoveAt(i)
               Next
            End If
            If MaxStageID < Default_I Then
               Dim s1 As New ItemStageActiveState() With {.Active = Not ThisStatus, .StageNumber = CurrentStageID + Default_Index}
               Items.Insert(Default_Index, s1) : Exit Sub
            End If
            If CurrentStageID + Default_Index <= MaxStageID Then
               Dim s1 As New ItemStageActiveState() With {.Active = Not ThisStatus, .StageNumber = CurrentStageID + Default_Index}
               Items.Insert(Default_Index, s1) : Exit Sub
            End If
         End If
      End Sub

#End Region

      ''' <summary>
      ''' Removes all the items from itemIndex to the last one
      ''' </summary>
      ''' <param name="itemIndex"></param>
      ''' <remarks></remarks>
      Public Sub RemoveToItemFromMaxTo(ByRef itemIndex As Integer)
         Dim iMin1 = itemIndex
         Dim iMax1 = Items.Count - Default_Index
         'Must remove the states after the one
         Dim i = iMax1
         While i >= iMin1
            Items.RemoveAt(i) : i -= Default_Index
         End While
      End Sub
      ''' <summary>
      ''' Removes all the items with index less or equal than itemIndex
      ''' </summary>
      ''' <param name="itemIndex"></param>
      ''' <remarks></remarks>
      Public Sub RemoveToItemFromZero(ByRef itemIndex As Integer)
         Dim iMinRemoveI = Default_I, iMinRemoveL = itemIndex
         Dim i = iMinRemoveL
         While i >= iMinRemoveI
            Items.RemoveAt(i) : i -= Default_Index
         End While
      End Sub
      Public Sub RemoveDuplicate()
         If Items.Count > Default_Index Then
            Dim s_num = ItemStageActiveState.ReturnListOfStages(Items)
            Dim s_distinct As New List(Of Integer)
            s_distinct.AddRange(s_num)
            GeometryHelpers.ListRemoveDuplicates(s_distinct)
            If s_distinct.Count <> s_num.Count Then
               For Each st In s_num
                  RemoveDuplicateStageNumber(st)
               Next
            End If
         End If
      End Sub
      ''' <summary>
      ''' Removes the items with the specific stage number, keeping the first one
      ''' </summary>
      ''' <param name="stageID"></param>
      ''' <remarks></remarks>
      Public Sub RemoveDuplicateStageNumber(ByRef stageID As Integer)
         If Items.Count > Default_Index Then
            Dim iMax1 = Items.Count - Default_Index
            'Must find the position of the items to remove
            Dim ListDelete As New List(Of Integer)
            For i = Default_I To iMax1
               If Items(i).StageNumber = stageID Then ListDelete.Add(i)
            Next
            If ListDelete.Count > Default_Index Then
               For i = ListDelete.Count - Default_Index To Default_Index Step -1
                  Items.RemoveAt(ListDelete(i))
               Next
            End If
         End If
      End Sub

      ''' <summary>
      ''' Finds the position of the stageID, removes it and rename all the stageID of the latest list,  therefore, it only affects Items, and if stage id present in other items remains !! but renames 
      ''' </summary>
      ''' <param name="stageID"></param>
      ''' <remarks></remarks>
      Public Sub DeleteStage(ByRef stageID As Integer)
         Dim iMax1 = Items.Count - Default_Index
         For i = iMax1 To Default_I Step -1
            If Items(i).StageNumber = stageID Then
               Items.RemoveAt(i)
            ElseIf Items(i).StageNumber > stageID Then
               Items(i).StageNumber -= Default_Index
            End If
         Next
      End Sub
      ''' <summary>
      ''' Clone the state data, move all the stages an stage id after and insert a new one. 
      ''' </summary>
      ''' <param name="stageIndex"></param>
      ''' <remarks></remarks>
      Public Sub InsertStage(ByRef stageIndex As Integer)
         Try
            Dim anew = Items(stageIndex).Clone
            For Each sS In Items
               If sS.StageNumber > stageIndex Then sS.StageNumber += Default_Index
            Next

            Items.Insert(stageIndex, anew)
         Catch ex As Exception
         End Try
      End Sub

      ''' <summary>
      ''' Return the first active stage up to maxStage
      ''' </summary>
      ''' <param name="maxStage"></param>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Public Function GetFirstActiveStage(ByRef maxStage As Integer) As Integer
         For ia = Default_I To maxStage
            If Me.IsActive(ia) = True Then Return ia
         Next
         Return -1
      End Function

      Public Sub New()

      End Sub
   End Class

   ''' <summary>
   ''' Used to monitor the active state of an item at a stage.
   ''' </summary>
   ''' <remarks></remarks>
   Public Class ItemStageActiveState
      ''' <summary>
      ''' Stage identifier
      ''' </summary>
      ''' <remarks></remarks>
      Public StageNumber As Integer
      ''' <summary>
      ''' Item active state identifier
      ''' </summary>
      ''' <remarks></remarks>
      Public Active As Boolean
      ''' <summary>
      ''' Numeric value stored with the state
      ''' </summary>
      ''' <remarks></remarks>
      Public Value As Double

      Public Sub New()

      End Sub

      Public Function Clone() As ItemStageActiveState
         Return New ItemStageActiveState() With {.StageNumber = Me.StageNumber, .Active = Active, .Value = Me.Value}
      End Function

#Region "IO XML"
      ''' <summary>
      ''' Write to XML writter
      ''' </summary>
      ''' <param name="w"></param>
      ''' <param name="ID"></param>
      ''' <param name="GENNAME"></param>
      ''' <remarks></remarks>
      Public Overloads Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "ItemStageActiveState")
         w.WriteStartElement(GENNAME) : w.WriteAttributeString(TextDecoder.Decode("", 60831), ID)
         w.WriteElementString(TextDecoder.Decode("", 63555), Me.StageNumber)
         w.WriteElementString(TextDecoder.Decode("", 57660), Me.Active)
         w.WriteElementString(TextDecoder.Decode("", 58236), Me.Value)
         w.WriteEndElement()

      End Sub
      ''' <summary>
      ''' Read from XMLNodeList
      ''' </summary>
      ''' <param name="nodes"></param>
      ''' <remarks></remarks>
      Public Sub ReadXML(ByRef nodes As XmlNodeList)
         For Each n As XmlNode In nodes
            Dim iname = n.LocalName
            Select Case iname
               Case TextDecoder.Decode("", 61469)
                  Me.StageNumber = n.InnerText
               Case TextDecoder.Decode("", 62168)
                  Me.Active = n.InnerText
               Case TextDecoder.Decode("", 63529)
                  Me.Value = n.InnerText
            End Select
         Next
      End Sub
#End Region

#Region "Collections"
      ''' <summary>
      ''' Find item index of the stageList from a stage ID in a sorted stageList
      ''' </summary>
      ''' <param name="StageID"></param>
      ''' <param name="stageList"></param>
      ''' <returns>Return the index of the item. -1 if the item is not found</returns>
      ''' <remarks></remarks>
      Shared Function FindItemIndexFromStageNumber(ByRef StageID As Integer, ByRef stageList As List(Of ItemStageActiveState)) As Integer
         If stageList Is Nothing Then Return -1
         If stageList.Count = 0 Then Return -1
         Dim iH = stageList.Count - Default_Index, stageTMPmax As Integer
         For i = Default_I To iH
            If stageList(i).StageNumber = StageID Then Return i
         Next
         stageTMPmax = stageList(iH).StageNumber
         If StageID >= stageTMPmax Then Return iH
         'If the stage is between
         Dim itmp As Integer = -1
         For i = Default_I To iH
            If stageList(i).StageNumber <= StageID Then
               itmp = i
            End If
         Next
         Return itmp
      End Function
      ''' <summary>
      ''' Find item index of the stageList with exactly this stage ID
      ''' </summary>
      ''' <param name="StageID"></param>
      ''' <param name="stageList"></param>
      ''' <returns>Return the index of the item. -1 if the item is not found</returns>
      ''' <remarks></remarks>
      Shared Function FindItemExactStageNumber(ByRef StageID As Integer, ByRef stageList As List(Of ItemStageActiveState)) As Integer
         If stageList Is Nothing Then Return -1
         If stageList.Count = 0 Then Return -1
         Dim iH = stageList.Count - Default_Index
         For i = Default_I To iH
            If stageList(i).StageNumber = StageID Then Return i
         Next
         Return -1
      End Function

      Shared Function ReturnListOfStages(ByRef st As List(Of ItemStageActiveState)) As List(Of Integer)
         Dim lstage As New List(Of Integer)
         For i = 0 To st.Count - 1
            lstage.Add(st(i).StageNumber)
         Next
         lstage.Sort()
         Return lstage
      End Function
#End Region
   End Class

End Module
