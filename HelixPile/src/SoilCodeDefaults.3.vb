' Fills a caller's list of pile resistance factors with three new entries set up for driven piles,
' drilled piles and micropiles under one of three AASHTO variants. Each routine clears the list,
' adds three new objects, configures the entries at indices given by BinaryResources.GetInt, and
' then stamps each entry's PileType with its list position. The routines differ only in which
' setup methods they call.
Imports System.Xml.Serialization

Partial Friend Module SoilCodeDefaults

#Region "MODULE VARIABLES"


    Public Sub SetUpAASHTO_PileResistanceFactors_2012(ByRef a As List(Of PileResistanceFactor))

        ' The caller's list is emptied and refilled in place. The index lookups below must
        ' therefore fall within the three entries added next.
        a.Clear()
        a.Add(New PileResistanceFactor)
        a.Add(New PileResistanceFactor)
        a.Add(New PileResistanceFactor)

        'SET AASHTO DF SETTINGS
        a(BinaryResources.GetInt(1)).SetAASHTO_DrivenPile_2012()
        a(BinaryResources.GetInt(0)).SetAASHTO_DrilledPile_2012()
        a(BinaryResources.GetInt(3)).SetAASHTO_Micropile_2012()

        ' The loop bounds and step come from BinaryResources.GetInt. Each entry the loop visits
        ' gets a PileType equal to its index, which ties the type code to list order.
        For i As Integer = BinaryResources.GetInt(1) To a.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
            a(i).PileType = i
        Next

    End Sub

    Public Sub SetUpAASHTO_PileResistanceFactors_9TH(ByRef a As List(Of PileResistanceFactor))

        a.Clear()
        a.Add(New PileResistanceFactor)
        a.Add(New PileResistanceFactor)
        a.Add(New PileResistanceFactor)

        'SET AASHTO DF SETTINGS
        a(BinaryResources.GetInt(1)).SetAASHTO_DrivenPile()
        a(BinaryResources.GetInt(0)).SetAASHTO_DrilledPile()
        a(BinaryResources.GetInt(3)).SetAASHTO_Micropile()

        For i As Integer = BinaryResources.GetInt(1) To a.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
            a(i).PileType = i
        Next

    End Sub

    ''' <summary>
    ''' This routine matches the 9th-edition routine, except that the drilled-pile entry uses the
    ''' Caltrans 2019 amendment settings.
    ''' </summary>
    Public Sub SetUpAASHTO_PileResistanceFactors_9TH_CALTRANS_2019_AMEDMENTS(ByRef a As List(Of PileResistanceFactor))

        a.Clear()
        a.Add(New PileResistanceFactor)
        a.Add(New PileResistanceFactor)
        a.Add(New PileResistanceFactor)

        'SET AASHTO DF SETTINGS
        a(BinaryResources.GetInt(1)).SetAASHTO_DrivenPile()
        a(BinaryResources.GetInt(0)).SetAASHTO_DrilledPile_CALTRANS_2019_AMENDMENTS()
        a(BinaryResources.GetInt(3)).SetAASHTO_Micropile()

        For i As Integer = BinaryResources.GetInt(1) To a.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
            a(i).PileType = i
        Next

    End Sub


#End Region 'END MODULE VARIABLES

End Module
