''' <summary>
''' Holds the Stage class, one record of per-stage settings (volume loss, active state,
''' consolidation time, permeability, drawdown, internal and face pressure) keyed by a construction
''' stage number, with projects keeping these records in a List(Of Stage). The shared lookups answer
''' "what applies at stage T" by scanning the whole list, in any order, for the entry with the
''' highest StageNumber not above T that defines the property in question, so a setting carries
''' forward until a later entry redefines it. Clone and CloneList make independent copies, and
''' WriteXMLlist/ReadXMLlist with WriteToXML/ReadXML round-trip a list through XML under fixed
''' element names.
''' </summary>
Module StageFunctions
    'note this is currently only designed for the fractured tunnel project
    Public Class Stage
        ''' <summary>
        ''' Stage from which this entry applies; every lookup compares it with the requested stage
        ''' T, and list order does not matter for the highest-stage-not-above-T searches.
        ''' </summary>
        Public StageNumber As Integer

        ''' <summary>
        ''' Active-state codes; Undefined (-1) is the only negative one, so the "&gt;= 0" tests in
        ''' the active-state lookups mean "defined".
        ''' </summary>
        Public Const ActiveStateUndefined As Integer = -1
        Public Const ActiveStateInactive As Integer = 0
        Public Const ActiveStateActive As Integer = 1

        ''' <summary>
        ''' valid when UseVolumeLoss
        ''' </summary>
        ''' <remarks></remarks>
        Public StageActiveState_Lining As Integer = ActiveStateUndefined

        ''' <summary>
        ''' use a single state or dynamic state
        ''' </summary>
        ''' <remarks></remarks>
        Public StageActiveState As Integer = ActiveStateUndefined

        ''' <summary>
        ''' Gates both ReturnVolumelossPercent and ReturnItemFromStageAndBeyondWithVolumeLoss, so
        ''' VolumeLossPercent is ignored while this is False.
        ''' </summary>
        Public UseVolumeLoss As Boolean
        Public VolumeLossPercent As Double
        ''' <summary>
        ''' Here it is only copied and serialized; no method in this class reads it.
        ''' </summary>
        Public VolumeLossPercent_start As Double ' for checking

        ''' <summary>
        ''' Only this flag is tested by ReturnListOfStagesWithInternalPressure; the pressure and its
        ''' dp_dz gradient are carried along untouched.
        ''' </summary>
        Public UseInternalPressure As Boolean = False
        Public InternalPressure As Double = 0.0#
        Public InternalPressure_dp_dz As Double = 0.0#

        Public UseFaceVolumeLoss As Boolean
        Public FaceVolumeLossPercent As Double

        ''' <summary>
        ''' Only this flag is tested by ReturnListOfStagesWithFacePressure.
        ''' </summary>
        Public UsefacePressure As Boolean = False
        Public facePressure As Double = 0.0#
        Public facePressure_dp_dz As Double = 0.0#

        ''' <summary>
        ''' ReturnIsActiveState treats this code as active whether or not the stage is
        ''' post-construction.
        ''' </summary>
        Public Const ActiveStateOther As Integer = 2

        ''' <summary>
        ''' Default taken from the resource table; within this class the value is only copied and
        ''' serialized.
        ''' </summary>
        Public PercentActive As Double = BinaryResources.GetDouble(88)

        Public HasConsolidationTime As Boolean
        Public TotalConsolidationTime As Double = BinaryResources.GetDouble(1882)

        Public HasPermeability As Boolean
        Public Permeability As Double = BinaryResources.GetDouble(795)

        ''' <summary>
        ''' ReturnItemFromStageAndBeyondWithDrawDown only picks entries whose state equals
        ''' DrawDownNo, so Undefined and Yes entries are skipped by that lookup.
        ''' </summary>
        Public DrawDownState As Integer = DrawDownUndefined
        Public Const DrawDownUndefined As Integer = -1
        Public Const DrawDownNo As Integer = 0
        Public Const DrawDownYes As Integer = 1
        ''' <summary>
        ''' Starts from the same resource entry as PercentActive; ReturnDrawDownPercentage returns
        ''' this value from the selected entry.
        ''' </summary>
        Public DrainagePercent As Double = BinaryResources.GetDouble(88)

        ''' <summary>
        ''' A Nothing list gives Nothing rather than an empty list; otherwise each element is cloned
        ''' in order, so the copies can be edited without touching the source list.
        ''' </summary>
        Public Shared Function CloneList(ByRef d As List(Of Stage)) As List(Of Stage)
            If d Is Nothing Then
                CloneList = Nothing
            Else
                Dim Newi As New List(Of Stage)
                For Each l In d
                    Newi.Add(l.Clone)
                Next
                CloneList = Newi
            End If
        End Function
        ''' <summary>
        ''' Copies all 21 instance fields, all value types, so the clone shares no state with the
        ''' original; a new field must be added here as well as in WriteToXML and ReadXML or it is
        ''' lost on copy or save.
        ''' </summary>
        Public Function Clone() As Stage
            Clone = New Stage With {
                .StageNumber = StageNumber,
                .UseVolumeLoss = UseVolumeLoss,
                .VolumeLossPercent = VolumeLossPercent,
                .VolumeLossPercent_start = VolumeLossPercent_start,
                .UseFaceVolumeLoss = UseFaceVolumeLoss,
                .FaceVolumeLossPercent = FaceVolumeLossPercent,
                .PercentActive = PercentActive,
                .StageActiveState = StageActiveState,
                .StageActiveState_Lining = StageActiveState_Lining,
                .HasConsolidationTime = HasConsolidationTime,
                .TotalConsolidationTime = TotalConsolidationTime,
                .HasPermeability = HasPermeability,
                .Permeability = Permeability,
                .DrawDownState = DrawDownState, 'note we have to keep states for non-permeable properties as this relates to drawdown in each case
                .DrainagePercent = DrainagePercent,
                .UseInternalPressure = UseInternalPressure,
                .InternalPressure = InternalPressure,
                .InternalPressure_dp_dz = InternalPressure_dp_dz,
                .UsefacePressure = UsefacePressure,
                .facePressure = facePressure,
                .facePressure_dp_dz = facePressure_dp_dz
           }
        End Function
        ''' <summary>
        ''' Writes one wrapper element named by GENNAME with an empty ID attribute, then one
        ''' "StageRate" child per entry; a Nothing list still produces the empty wrapper.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef xmlW As Xml.XmlWriter, ByRef A As List(Of Stage), ByRef GENNAME As String)
            xmlW.WriteStartElement(GENNAME)
            xmlW.WriteAttributeString("ID", "")
            If A Is Nothing = False Then
                ' Starts at -1 so the first entry gets ID 0; the integer is converted implicitly
                ' to the String ID parameter of WriteToXML.
                Dim i As Integer = -1
                For Each d In A
                    i += 1
                    d.WriteToXML(xmlW, "StageRate", i)
                Next
            End If
            xmlW.WriteEndElement()
        End Sub

        ''' <summary>
        ''' A is always replaced by a new list, even when w holds no nodes; w should be the child
        ''' nodes of the wrapper written by WriteXMLlist.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef w As Xml.XmlNodeList, ByRef A As List(Of Stage))
            A = New List(Of Stage)
            For Each l As Xml.XmlNode In w
                Dim s As String = l.LocalName
                ' Only "StageRate" nodes become entries; any other sibling nodes are skipped
                ' silently, and the stored ID attribute is not read back.
                Select Case s
                    Case "StageRate"
                        Dim dd As New Stage
                        dd.ReadXML(l.ChildNodes)
                        A.Add(dd)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Every field is written as a child element through VB's implicit string conversion, so
        ''' Booleans become "True"/"False" and numbers follow the current culture's formatting.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef GENNAME As String, ByRef ID As String)
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)
            ' StageNumber is stored under "MyN", the name ReadXML expects.
            w.WriteElementString("MyN", Me.StageNumber)
            w.WriteElementString("UseVolumeLoss", Me.UseVolumeLoss)
            w.WriteElementString("VolumeLossPercent", Me.VolumeLossPercent)
            w.WriteElementString("VolumeLossPercent_start", Me.VolumeLossPercent_start)
            w.WriteElementString("UseFaceVolumeLoss", Me.UseFaceVolumeLoss)
            w.WriteElementString("FaceVolumeLossPercent", Me.FaceVolumeLossPercent)
            w.WriteElementString("StageActiveState", StageActiveState)
            w.WriteElementString("StageActiveState_Lining", StageActiveState_Lining)
            w.WriteElementString("PercentActive", Me.PercentActive)
            w.WriteElementString("HasConsolidationTime", Me.HasConsolidationTime)
            w.WriteElementString("TotalConsolidationTime", Me.TotalConsolidationTime)
            w.WriteElementString("HasPermeability", Me.HasPermeability)
            w.WriteElementString("Permeability", Me.Permeability)
            w.WriteElementString("DrainagePercent", Me.DrainagePercent)
            w.WriteElementString("DrawDownState", DrawDownState)
            w.WriteElementString("UseInternalPressure", Me.UseInternalPressure)
            w.WriteElementString("InternalPressure", Me.InternalPressure)
            w.WriteElementString("InternalPressure_dp_dz", Me.InternalPressure_dp_dz)

            w.WriteElementString("UsefacePressure", Me.UsefacePressure)
            w.WriteElementString("facePressure", Me.facePressure)
            w.WriteElementString("facePressure_dp_dz", Me.facePressure_dp_dz)

            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Fields are filled by element name, so element order is irrelevant; a missing element
        ''' leaves the field at its initializer value and unknown elements are ignored. InnerText is
        ''' converted implicitly, which throws if the text does not parse as the field's type.
        ''' </summary>
        Public Sub ReadXML(ByRef w As Xml.XmlNodeList)
            For Each r As Xml.XmlNode In w
                Dim s As String = r.LocalName
                Select Case s
                    Case "MyN" : StageNumber = r.InnerText
                    Case "UseVolumeLoss" : UseVolumeLoss = r.InnerText
                    Case "VolumeLossPercent" : VolumeLossPercent = r.InnerText
                    Case "VolumeLossPercent_start" : VolumeLossPercent_start = r.InnerText
                    Case "UseFaceVolumeLoss" : UseFaceVolumeLoss = r.InnerText
                    Case "FaceVolumeLossPercent" : FaceVolumeLossPercent = r.InnerText
                    Case "StageActiveState" : StageActiveState = r.InnerText
                    Case "StageActiveState_Lining" : StageActiveState_Lining = r.InnerText
                    Case "PercentActive" : PercentActive = r.InnerText
                    Case "HasConsolidationTime" : HasConsolidationTime = r.InnerText
                    Case "TotalConsolidationTime" : TotalConsolidationTime = r.InnerText
                    Case "HasPermeability" : HasPermeability = r.InnerText
                    Case "Permeability" : Permeability = r.InnerText
                    Case "DrainagePercent" : DrainagePercent = r.InnerText
                    Case "DrawDownState" : DrawDownState = r.InnerText
                    Case "UseInternalPressure" : UseInternalPressure = r.InnerText
                    Case "InternalPressure" : InternalPressure = r.InnerText
                    Case "InternalPressure_dp_dz" : InternalPressure_dp_dz = r.InnerText
                    Case "UsefacePressure" : UsefacePressure = r.InnerText
                    Case "facePressure" : facePressure = r.InnerText
                    Case "facePressure_dp_dz" : facePressure_dp_dz = r.InnerText
                End Select
            Next
        End Sub
        'this next is not relevant for the fractured tunnel and hence not included in the XML Sub
        Public Shared Function ReturnItemFromStageAndBeyond(ByRef a As List(Of Stage), ByRef T As Integer) As Stage
            ' For T = 3 and stages [0, 2, 5] the loop keeps stage 2; because the test is ">=",
            ' when two entries share the winning stage number the later one in the list is
            ' returned.
            If a Is Nothing Then Return Nothing
            Dim FirstStage As Integer = -1
            Dim FirstStageIndex As Integer = -1
            For j = 0 To a.Count - 1
                ' FirstStage starts at -1, so entries numbered below -1 can never be chosen.
                If a(j).StageNumber <= T AndAlso a(j).StageNumber >= FirstStage Then
                    FirstStage = a(j).StageNumber
                    FirstStageIndex = j
                End If
            Next
            ' The matching list item itself is returned, not a copy, so changes made by the caller
            ' alter the list.
            If FirstStageIndex >= 0 Then
                Return a(FirstStageIndex)
            Else
                Return Nothing
            End If
        End Function
        ''' <summary>
        ''' Same search as ReturnItemFromStageAndBeyond but only over entries with UseVolumeLoss
        ''' set; entries without it are transparent, so an earlier volume-loss setting still applies
        ''' past them.
        ''' </summary>
        Public Shared Function ReturnItemFromStageAndBeyondWithVolumeLoss(ByRef a As List(Of Stage), ByRef T As Integer) As Stage
            If a Is Nothing Then Return Nothing
            Dim FirstStage As Integer = -1
            Dim FirstStageIndex As Integer = -1
            For j = 0 To a.Count - 1
                If a(j).StageNumber <= T And a(j).UseVolumeLoss AndAlso a(j).StageNumber >= FirstStage Then
                    FirstStage = a(j).StageNumber
                    FirstStageIndex = j
                End If
            Next
            If FirstStageIndex >= 0 Then
                Return a(FirstStageIndex)
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' A stage with volume loss switched off reports 0 regardless of the stored percentage.
        ''' </summary>
        Public Function ReturnVolumelossPercent() As Double
            If UseVolumeLoss Then
                ReturnVolumelossPercent = VolumeLossPercent
            Else
                ReturnVolumelossPercent = 0.0#
            End If

        End Function
        Public Shared Function ReturnItemLastApplicableUpToStage(ByRef a As List(Of Stage), ByRef T As Integer) As Stage
            'This returns the last value of the dependent variables. This ensures that we can use a STAGERATE rather than having to propagate each and every dependent variable. This is applicable up to layer T
            'This Function is particularly important for questions such as what is the current last item
            If a Is Nothing Then Return Nothing
            ' Same result as ReturnItemFromStageAndBeyond except on ties and at stage -1: the
            ' strict ">" keeps the first of several entries with equal stage numbers, and S
            ' starting at -1 means an entry numbered -1 is never chosen.
            Dim a_index As Integer = -1
            Dim S As Integer = -1
            Dim i As Integer = -1 'no longer the layer
            For Each j In a
                i += 1
                ' For T = 4 and stages [1, 3, 3, 6] this stops at the first 3 (index 1).
                If j.StageNumber > S And j.StageNumber <= T Then
                    S = j.StageNumber
                    a_index = i
                End If
            Next
            If a_index >= 0 Then
                ReturnItemLastApplicableUpToStage = a(a_index)
            Else
                Return Nothing
            End If
        End Function
        ''' <summary>
        ''' Gives the index of the entry ReturnItemLastApplicableUpToStage would return, so the two
        ''' stay consistent on ties.
        ''' </summary>
        Public Shared Function ReturnItemIndexApplicableUpToStage(ByRef a As List(Of Stage), ByRef T As Integer) As Integer

            ' A Nothing list yields 0, while a list with no entry at or below T yields -1; callers
            ' must tell these apart before indexing.
            If a Is Nothing Then Return 0 'we need to do something sensible here
            Dim a_index As Integer = -1
            Dim S As Integer = -1
            Dim i As Integer = -1 'no longer the layer
            For Each j In a
                i += 1
                If j.StageNumber > S And j.StageNumber <= T Then
                    S = j.StageNumber
                    a_index = i
                End If
            Next
            Return a_index
        End Function


        ''' <summary>
        ''' Picks the latest entry at or below T whose StageActiveState is defined (0 or above);
        ''' Undefined entries are passed over.
        ''' </summary>
        Public Shared Function ReturnItemFromStageAndBeyondWithDefinedActiveState(ByRef a As List(Of Stage), ByRef T As Integer) As Stage
            If a Is Nothing Then Return Nothing
            Dim FirstStage As Integer = -1
            Dim FirstStageIndex As Integer = -1
            For j = 0 To a.Count - 1
                If a(j).StageNumber <= T And a(j).StageActiveState >= 0 AndAlso a(j).StageNumber >= FirstStage Then
                    FirstStage = a(j).StageNumber
                    FirstStageIndex = j
                End If
            Next
            ' When such an entry exists the list item itself is returned, so edits by the caller
            ' reach the list.
            If FirstStageIndex >= 0 Then
                Return a(FirstStageIndex)
            Else
                ' With no defined entry yet, the first entry in list order (not the lowest stage)
                ' that lies after T and is Active or Other is cloned and marked Inactive, so a
                ' stage before a later activation reads as inactive. For stages [3 (Active)] and T
                ' = 1 the result is a copy of stage 3 with StageActiveState 0.
                For j = 0 To a.Count - 1
                    If a(j).StageNumber > T And a(j).StageActiveState > 0 Then
                        Dim b As Stage
                        ' Cloning keeps the forced Inactive state from being written back into the
                        ' list.
                        b = a(j).Clone
                        b.StageActiveState = 0
                        Return b
                    End If
                Next
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Same rules as the StageActiveState lookup above, applied to StageActiveState_Lining,
        ''' including the cloned Inactive fallback from a later lining activation.
        ''' </summary>
        Public Shared Function ReturnItemFromStageAndBeyondWithDefinedActiveState_lining(ByRef a As List(Of Stage), ByRef T As Integer) As Stage
            If a Is Nothing Then Return Nothing
            Dim FirstStage As Integer = -1
            Dim FirstStageIndex As Integer = -1
            For j = 0 To a.Count - 1
                If a(j).StageNumber <= T And a(j).StageActiveState_Lining >= 0 AndAlso a(j).StageNumber >= FirstStage Then
                    FirstStage = a(j).StageNumber
                    FirstStageIndex = j
                End If
            Next
            If FirstStageIndex >= 0 Then
                Return a(FirstStageIndex)
            Else
                For j = 0 To a.Count - 1
                    If a(j).StageNumber > T And a(j).StageActiveState_Lining > 0 Then
                        Dim b As Stage
                        b = a(j).Clone
                        b.StageActiveState_Lining = 0
                        Return b
                    End If
                Next
                Return Nothing
            End If
        End Function


        ''' <summary>
        ''' Latest entry at or below T with HasConsolidationTime set; entries without it do not
        ''' interrupt an earlier setting.
        ''' </summary>
        Public Shared Function ReturnItemFromStageAndBeyondWithConsolidationTime(ByRef a As List(Of Stage), ByRef T As Integer) As Stage
            If a Is Nothing Then Return Nothing
            Dim FirstStage As Integer = -1
            Dim FirstStageIndex As Integer = -1
            For j = 0 To a.Count - 1
                If a(j).StageNumber <= T And a(j).HasConsolidationTime AndAlso a(j).StageNumber >= FirstStage Then
                    FirstStage = a(j).StageNumber
                    FirstStageIndex = j
                End If
            Next
            If FirstStageIndex >= 0 Then
                Return a(FirstStageIndex)
            Else
                Return Nothing
            End If
        End Function
        ''' <summary>
        ''' Latest entry at or below T with HasPermeability set; used by ReturnPermeability.
        ''' </summary>
        Public Shared Function ReturnItemFromStageAndBeyondWithPermeability(ByRef a As List(Of Stage), ByRef T As Integer) As Stage
            If a Is Nothing Then Return Nothing
            Dim FirstStage As Integer = -1
            Dim FirstStageIndex As Integer = -1
            For j = 0 To a.Count - 1
                If a(j).StageNumber <= T And a(j).HasPermeability AndAlso a(j).StageNumber >= FirstStage Then
                    FirstStage = a(j).StageNumber
                    FirstStageIndex = j
                End If
            Next
            If FirstStageIndex >= 0 Then
                Return a(FirstStageIndex)
            Else
                Return Nothing
            End If
        End Function
        ''' <summary>
        ''' Falls back to the caller's default when no entry up to stage T defines a permeability,
        ''' including when the list is Nothing.
        ''' </summary>
        Public Shared Function ReturnPermeability(ByRef a As List(Of Stage), ByRef T As Integer, ByRef DefaultPermeability As Double) As Double
            Dim b As Stage = ReturnItemFromStageAndBeyondWithPermeability(a, T)
            If b Is Nothing Then
                Return DefaultPermeability
            Else
                Return b.Permeability
            End If
        End Function
        ''' <summary>
        ''' Returns the item from stage T and beyond which includes either a drawdown by layer at that point or uses previous drawdown values stored on the item
        ''' </summary>
        ''' <param name="a"></param>
        ''' <param name="T"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function ReturnItemFromStageAndBeyondWithDrawDown(ByRef a As List(Of Stage), ByRef T As Integer) As Stage
            ' Selection uses the same highest-stage-not-above-T rule, restricted to entries whose
            ' DrawDownState is DrawDownNo.
            If a Is Nothing Then Return Nothing
            Dim FirstStage As Integer = -1
            Dim FirstStageIndex As Integer = -1
            For j = 0 To a.Count - 1
                If a(j).StageNumber <= T And a(j).DrawDownState = DrawDownNo AndAlso a(j).StageNumber >= FirstStage Then
                    FirstStage = a(j).StageNumber
                    FirstStageIndex = j
                End If
            Next
            If FirstStageIndex >= 0 Then
                Return a(FirstStageIndex)
            Else
                Return Nothing
            End If
        End Function
        ''' <summary>
        ''' Returns DrainagePercent from the entry chosen by
        ''' ReturnItemFromStageAndBeyondWithDrawDown, or the caller's default when none qualifies or
        ''' the list is Nothing.
        ''' </summary>
        Public Shared Function ReturnDrawDownPercentage(ByRef a As List(Of Stage), ByRef T As Integer, ByRef DefaultPercentActive As Double) As Double
            Dim b As Stage = ReturnItemFromStageAndBeyondWithDrawDown(a, T)
            If b Is Nothing Then
                Return DefaultPercentActive
            Else
                Return b.DrainagePercent
            End If
        End Function
        ''' <summary>
        ''' The integer state constants are converted to Boolean on return, so Inactive (0) becomes
        ''' False and Active (1) becomes True. Active and Inactive swap meaning once
        ''' IsPostConstrStage is True: for example an Active entry reports True during construction
        ''' and False afterwards.
        ''' </summary>
        Public Function ReturnIsActiveState(IsPostConstrStage As Boolean) As Boolean
            Select Case StageActiveState
                Case ActiveStateActive
                    If IsPostConstrStage Then
                        Return ActiveStateInactive
                    Else
                        If IsPostConstrStage = False Then Return ActiveStateActive
                    End If
                Case ActiveStateInactive
                    If IsPostConstrStage Then
                        Return ActiveStateActive
                    Else
                        Return ActiveStateInactive
                    End If
                ' Undefined reports False and Other reports True in every case; a state value
                ' outside these four codes leaves the function without a Return, giving the
                ' Boolean default False.
                Case ActiveStateUndefined
                    Return ActiveStateInactive
                Case ActiveStateOther
                    Return ActiveStateActive
            End Select
        End Function
        ''' <summary>
        ''' Collects every entry with UseInternalPressure set, in list order, as references to the
        ''' original items; the result is empty rather than Nothing when none match.
        ''' </summary>
        Public Shared Function ReturnListOfStagesWithInternalPressure(ByRef a As List(Of Stage), ByRef T As Integer) As List(Of Stage)

            If a Is Nothing Then Return Nothing
            Dim LST As New List(Of Stage)

            For Each At As Stage In a
                If At.UseInternalPressure Then
                    LST.Add(At)
                End If
            Next
            Return LST
        End Function
        ''' <summary>
        ''' Collects every entry with UsefacePressure set, in list order, sharing the original
        ''' items; an input of Nothing gives Nothing, no matches gives an empty list.
        ''' </summary>
        Public Shared Function ReturnListOfStagesWithFacePressure(ByRef a As List(Of Stage), ByRef T As Integer) As List(Of Stage)

            If a Is Nothing Then Return Nothing
            Dim LST As New List(Of Stage)

            For Each At As Stage In a
                If At.UsefacePressure Then
                    LST.Add(At)
                End If
            Next
            Return LST

        End Function
    End Class

End Module
