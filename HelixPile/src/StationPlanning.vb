Option Explicit On

Imports System.Windows.Forms
Imports System.Drawing
Imports netDxf
Imports netDxf.Entities

Imports netDxf.Header
Imports netDxf.Tables

Imports DXFEntityType = netDxf.Entities.EntityType

Imports CIrange = System.Int32 'Global alias
Imports STDT = System.Double 'Global alias
Imports dxfWriter = netDxf.DxfDocument 'Global Alias

Partial Module StationPlanning
#Region "Classes"

    ''' <summary>
    ''' Κλάση για Δημιουργία Στάσεων .
    ''' </summary>
    Partial Public Class AlignmentOptimizer


        ''' <summary>
        ''' Walks station option segments and enables each segment whose ShapeMaterial.IsDetected
        ''' accepts the StartNodeFID/endNodeFID pair, disabling the rest, and returns (option index,
        ''' segment index) pairs for the enabled ones. Change is only ever set to True when an
        ''' IsEnabled flag actually flips, never reset, so the caller must clear it first. With
        ''' justfIRSTfOUND only the option indexes in connectedStationOptionsINDEXES are scanned,
        ''' otherwise every option is; the two branches otherwise do the same work.
        ''' </summary>
        Public Shared Function ReturnDetectedStationIndex(ByRef StartNodeFID As Int32, ByRef endNodeFID As Int32, ByRef m As StationSettings, ByRef Change As Boolean, ByRef DoSetDoDetected As Boolean, ByRef justfIRSTfOUND As Boolean, ByRef connectedStationOptionsINDEXES As List(Of Int32)) As List(Of PairItemModule.PairItemSelection)
            ' Nothing rather than an empty list is returned for missing or empty options, so
            ' callers must test for Nothing as well as for Count.
            If m.StationOptions Is Nothing Then Return Nothing
            If m.StationOptions.Count = 0 Then Return Nothing

            Dim Ret As New List(Of PairItemModule.PairItemSelection)
            If justfIRSTfOUND Then
                ' Each listed index is used directly into m.StationOptions, so an index past its
                ' end throws; duplicate indexes scan the same option twice and add its match
                ' twice.
                For Each SubwaySegmentStationOptionItemIndex As Int32 In connectedStationOptionsINDEXES

                    If m.StationOptions(SubwaySegmentStationOptionItemIndex).Segments.Count > 0 Then
                        For i As Int32 = 0 To m.StationOptions(SubwaySegmentStationOptionItemIndex).Segments.Count - 1
                            If m.StationOptions(SubwaySegmentStationOptionItemIndex).Segments(i).ShapeMaterial.IsDetected(StartNodeFID, endNodeFID) Then
                                If m.StationOptions(SubwaySegmentStationOptionItemIndex).Segments(i).ShapeMaterial.IsEnabled = False Then
                                    Change = True
                                End If
                                m.StationOptions(SubwaySegmentStationOptionItemIndex).Segments(i).ShapeMaterial.IsEnabled = True
                                Ret.Add(New PairItemModule.PairItemSelection With {.ItemId = SubwaySegmentStationOptionItemIndex, .StartValue = i})
                                ' Continue For here belongs to the inner segment loop, so when
                                ' DoSetDoDetected is False every match is collected and every
                                ' non-matching segment is disabled. When it is True the method
                                ' returns at the first match, leaving later segments and options
                                ' with whatever IsEnabled they had.
                                If DoSetDoDetected = False Then Continue For
                                Return Ret
                            Else
                                If m.StationOptions(SubwaySegmentStationOptionItemIndex).Segments(i).ShapeMaterial.IsEnabled = True Then
                                    Change = True
                                End If
                                m.StationOptions(SubwaySegmentStationOptionItemIndex).Segments(i).ShapeMaterial.IsEnabled = False
                            End If
                        Next
                    End If
                Next
            Else
                For mopt1 As Int32 = 0 To m.StationOptions.Count - 1
                    If m.StationOptions(mopt1).Segments.Count > 0 Then
                        For mpoint As Int32 = 0 To m.StationOptions(mopt1).Segments.Count - 1
                            If m.StationOptions(mopt1).Segments(mpoint).ShapeMaterial.IsDetected(StartNodeFID, endNodeFID) Then
                                If m.StationOptions(mopt1).Segments(mpoint).ShapeMaterial.IsEnabled = False Then
                                    Change = True
                                End If
                                m.StationOptions(mopt1).Segments(mpoint).ShapeMaterial.IsEnabled = True
                                Ret.Add(New PairItemModule.PairItemSelection With {.ItemId = mopt1, .StartValue = mpoint})
                                If DoSetDoDetected = False Then Continue For
                                Return Ret
                            Else
                                If m.StationOptions(mopt1).Segments(mpoint).ShapeMaterial.IsEnabled = True Then
                                    Change = True
                                End If
                                m.StationOptions(mopt1).Segments(mpoint).ShapeMaterial.IsEnabled = False
                            End If
                        Next
                    End If
                Next
            End If
            ' An empty list here means options existed but no segment matched the node pair; all
            ' scanned segments are then disabled.
            Return Ret
        End Function

    End Class

#End Region
End Module
