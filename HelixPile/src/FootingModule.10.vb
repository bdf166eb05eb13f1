' Rebuilds a footing's whole state from one XML element. The load, pile and perimeter collections
' are emptied first. Each child element is then matched by its local name and either converted
' into a scalar property, spread into per-stage values, or handed to its own type's ReadFromXML or
' ReadXML routine. Element names not listed are skipped without error. Pile coordinates are
' recomputed through ResetPileXYZ only after every child has been read, so that step sees the
' final values whatever order the elements came in.
Imports System.Math
Imports MathNet.Numerics
Imports System.Runtime.InteropServices.Marshal

Partial Module FootingModule
#Region "Footing"
    Partial Class Footing
        ''' <summary>
        ''' Scalar cases assign InnerText straight to typed properties and rely on Visual Basic's
        ''' implicit string conversion. Text that cannot be converted raises an
        ''' InvalidCastException, which ends the read partway with the earlier fields already
        ''' overwritten.
        ''' </summary>
        Public Sub ReadXML(ByRef n0 As System.Xml.XmlNode)
            ' numStages is only used to size the stage arrays. iStage starts at -1 because it is
            ' incremented before each STAGE element is read, so the first STAGE gets index 0.
            Dim numStages As Integer = -1
            Dim iStage As Integer = -1

            ' Clearing these before the loop means a document that omits one of these elements
            ' leaves that collection empty rather than keeping items from an earlier load.
            Piles.Clear()
            MyLoads.Clear()
            MyAreaLoads.Clear()
            MyLinearLoads.Clear()
            ' A fresh empty perimeter is set here for the same reason, in case the UserPerimeter
            ' element is absent.
            UserPerimeter = New SurfaceLineModule.SurfaceLine

            For Each n1 As System.Xml.XmlNode In n0.ChildNodes
                Select Case n1.LocalName
                    Case "SlabName" : Name = n1.InnerText
                    Case "By" : BaseWidthY = n1.InnerText
                    Case "Bx" : BaseWidthX = n1.InnerText
                    Case "Dx" : DepthX = n1.InnerText
                    Case "Dy" : DepthY = n1.InnerText
                    Case "ElasticityEquation" : ElasticityEquation = n1.InnerText
                    Case "L" : Length = n1.InnerText
                    Case "Shape" : Shape = n1.InnerText
                    Case "T" : Thickness = n1.InnerText
                    Case "THETA" : THETA = n1.InnerText
                    Case "X" : CenterX = n1.InnerText
                    Case "Y" : CenterY = n1.InnerText
                    Case "Z" : BaseElevation = n1.InnerText

                    Case "WallIndex" : WallIndex = n1.InnerText

                    Case "PilesAreFixed" : PilesAreFixed = n1.InnerText
                    Case "NumOfPiles_T" : LoadType = n1.InnerText
                    Case "LateralGroupMode" : LateralGroupMode = n1.InnerText
                    Case "VerticalGroupMode" : VerticalGroupMode = n1.InnerText
                    Case "TreatAsPileRaft" : TreatAsPileRaft = n1.InnerText
                    Case "IgnorePileCapWeight" : IgnorePileCapWeight = n1.InnerText
                    Case "RigidPerimeterConnection" : RigidPerimeterConnection = n1.InnerText
                    Case "PileRaftPileMethod" : PileRaftPileMethod = n1.InnerText
                    Case "PileRaftSoilSpringMethod" : PileRaftSoilSpringMethod = n1.InnerText
                    Case "PileRaftLateralResMethod" : PileRaftLateralResMethod = n1.InnerText
                    Case "ConcMatIndex" : ConcMatIndex = n1.InnerText
                    Case "RebarMatIndex" : RebarMatIndex = n1.InnerText
                    Case "dtopbars" : Eccentricity = n1.InnerText
                    Case "dbottombars" : Radius = n1.InnerText

                    Case "MaterialType" : MaterialType = n1.InnerText
                    Case "SteelMatIndex" : SteelMatIndex = n1.InnerText
                    ' CInt throws on text that is not a number. The count goes to RedimStages with
                    ' False before any STAGE element that follows it in the document is read.
                    Case "NumOfIterations"
                        numStages = CInt(n1.InnerText)
                        RedimStages(numStages, False)
                    ' Each STAGE element advances the counter once, even if none of its children
                    ' are recognised. Stage numbers therefore follow element order, not any value
                    ' inside the element: with NumOfIterations 3 and three STAGE elements, the
                    ' last one writes index 2.
                    Case "STAGE" : iStage += 1
                        For Each n2 As System.Xml.XmlNode In n1.ChildNodes
                            Select Case n2.LocalName
                                Case "FootingIsActive" : IsActive(iStage) = n2.InnerText
                                Case "AverageLoad" : AverageLoad(iStage) = n2.InnerText
                                Case "Mx" : MomentX(iStage) = n2.InnerText
                                Case "My" : MomentY(iStage) = n2.InnerText
                                Case "Vx" : ShearX(iStage) = n2.InnerText
                                Case "Vy" : ShearY(iStage) = n2.InnerText
                                Case "P" : Pressures(iStage) = n2.InnerText
                                Case "TreatAsPointLoad" : TreatAsPointLoad(iStage) = n2.InnerText
                                Case "Torsion" : Torsion(iStage) = n2.InnerText
                            End Select
                        Next

                    ' Each PILE child becomes a new FootingPile, appended in document order. Other
                    ' children of Piles are ignored.
                    Case "Piles"
                        For Each n2 As System.Xml.XmlNode In n1.ChildNodes
                            Select Case n2.LocalName
                                Case "PILE"
                                    Dim newPile As New FootingModule.FootingPile
                                    newPile.ReadFromXML(n2)
                                    Piles.Add(newPile)
                            End Select
                        Next
                    Case "RestrainSlabSprings"
                        For Each n2 As System.Xml.XmlNode In n1.ChildNodes
                            Select Case n2.LocalName
                                Case "SoilSpring"
                                    Dim myNode As New HelixPile.slabSpring
                                    myNode.ReadFromXML(n2)
                                    Me.RestrainSlabSprings.Add(myNode)
                            End Select
                        Next
                    ' Unlike MyAreaLoads and MyLinearLoads, this collection is not cleared again
                    ' here, so two MyLoads elements add both sets of load groups.
                    Case "MyLoads"
                        For Each n2 As System.Xml.XmlNode In n1.ChildNodes
                            Select Case n2.LocalName
                                Case "LoadGroup"
                                    Dim myLoadList = New Loads.LoadGroup
                                    myLoadList.ReadFromXML(n2)
                                    MyLoads.Add(myLoadList)
                            End Select
                        Next

                    ' The perimeter is replaced on entry, and every SurfaceLine child is read into
                    ' that same instance.
                    Case "UserPerimeter"
                        UserPerimeter = New SurfaceLineModule.SurfaceLine
                        For Each n2 As System.Xml.XmlNode In n1.ChildNodes
                            Select Case n2.LocalName
                                Case "SurfaceLine"
                                    UserPerimeter.ReadFromXML(n2)
                            End Select
                        Next
                    Case "MyAreaLoads"
                        ' Because the list is cleared again here, only the last MyAreaLoads
                        ' element survives if the document holds more than one.
                        MyAreaLoads.Clear()
                        For Each n2 As System.Xml.XmlNode In n1.ChildNodes
                            Select Case n2.LocalName
                                Case "AreaLoad"
                                    Dim myLoadList = New AreaLoads.AreaLoad
                                    myLoadList.ReadFromXML(n2)
                                    MyAreaLoads.Add(myLoadList)
                            End Select
                        Next

                    Case "MyLinearLoads"
                        ' The same clearing applies, so a repeated MyLinearLoads element keeps
                        ' only its last set.
                        MyLinearLoads.Clear()
                        For Each n2 As System.Xml.XmlNode In n1.ChildNodes
                            Select Case n2.LocalName
                                Case "LinearLoad"
                                    Dim myLoadList = New LinearLoadModule.LinearLoad
                                    myLoadList.ReadFromXML(n2)
                                    MyLinearLoads.Add(myLoadList)
                            End Select
                        Next
                    ' Reading of the strip list is left to the shared ReadXMLlist, which receives
                    ' the raw child nodes together with the SlabStrips collection.
                    Case "SlabStrips"
                        Dim stripNodes As System.Xml.XmlNodeList = n1.ChildNodes
                        StripModel.SlabStrip.ReadXMLlist(stripNodes, SlabStrips)
                    Case "FootingStrips"

                        ' A new PreferredReinforcements replaces any earlier design data before
                        ' the child nodes are read into it.
                        SlabDesignData = New StripModel.PreferredReinforcements()
                        Dim designData As StripModel.PreferredReinforcements = SlabDesignData
                        Dim designNodes As System.Xml.XmlNodeList = n1.ChildNodes
                        designData.ReadXML(designNodes)

                    Case "TreatAsSlab" : TreatAsSlab = n1.InnerText

                    Case "UseSideWalls" : UseSideWalls = n1.InnerText
                    Case "Hwalls" : Hwalls = n1.InnerText
                    Case "Twalls" : Twalls = n1.InnerText

                End Select
            Next

            'Reset pile X, Y, Z
            ResetPileXYZ(CountryLookup.Project3D)

        End Sub

    End Class
#End Region
End Module
