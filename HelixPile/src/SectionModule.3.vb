Partial Module SectionModule

    Partial Public Class ReinforcementLayer


        ''' <summary>
        ''' Reads back the record written by ToString: the same sixteen values in the same order,
        ''' each converted implicitly to the field's type. i is passed ByRef on every call, so the
        ''' read position carries from one field to the next. Placement is read with a different
        ''' separator argument, a character built from BinaryResources.GetInt(24), instead of
        ''' FieldSeparator.
        ''' </summary>
        Public Sub FromString(ByRef k As String, ByRef i As Integer, ByRef curIOlocation As Double, ByRef FieldSeparator As String)
            IsCircular = UnitConversions.GetTextToCharNew(k, i, FieldSeparator)
            ' The bar values are assigned one by one into this layer's existing Bar.
            Bar.Name = UnitConversions.GetTextToCharNew(k, i, FieldSeparator)
            Bar.SteelArea = UnitConversions.GetTextToCharNew(k, i, FieldSeparator)
            Bar.Diameter = UnitConversions.GetTextToCharNew(k, i, FieldSeparator)
            Bar.Standard = UnitConversions.GetTextToCharNew(k, i, FieldSeparator)
            Cover = UnitConversions.GetTextToCharNew(k, i, FieldSeparator)
            nBars = UnitConversions.GetTextToCharNew(k, i, FieldSeparator)
            cIsToOuter = UnitConversions.GetTextToCharNew(k, i, FieldSeparator)
            X1 = UnitConversions.GetTextToCharNew(k, i, FieldSeparator)
            Y1 = UnitConversions.GetTextToCharNew(k, i, FieldSeparator)
            X2 = UnitConversions.GetTextToCharNew(k, i, FieldSeparator)
            Y2 = UnitConversions.GetTextToCharNew(k, i, FieldSeparator)
            Radius = UnitConversions.GetTextToCharNew(k, i, FieldSeparator)
            ang1 = UnitConversions.GetTextToCharNew(k, i, FieldSeparator)
            ang2 = UnitConversions.GetTextToCharNew(k, i, FieldSeparator)
            Placement = UnitConversions.GetTextToCharNew(k, i, ChrW(BinaryResources.GetInt(24)))
            ' The record holds a single cover value, so clear cover is taken to be equal to it.
            ClearCover = Cover
        End Sub
    End Class

    ''' <summary>
    ''' A group of identical bars on one face. It holds the bar, the bar count in Position2
    ''' (multiplied by bar area in Slab_LongArea) and two linked distances from the section surface:
    ''' CentreCoord to the bar centre and Cclear to the bar surface. The SetC methods below derive
    ''' each distance from the other.
    ''' </summary>
    Public Class RebarGroup
        Public Bar As SlabDesign.Rebar
        Public Position2, CentreCoord As Double
        Public Cclear As Double
        Public SteelArea As Double
        Public UseSpacing As Boolean
        Public Space As Double
        Public Placement As Integer
        Public Length1 As Double
        Public Length2 As Double
        Public OffsetX As Double
        ''' <summary>
        ''' Groups start in use; clone carries the flag over.
        ''' </summary>
        Public Use As Boolean = True

        ''' <summary>
        ''' Field-by-field copy into a new group; Bar is assigned as it is, not through a copy of
        ''' its own.
        ''' </summary>
        Public Function clone() As RebarGroup
            Dim rv As New RebarGroup()
            rv.Bar = Me.Bar
            rv.Position2 = Me.Position2
            rv.CentreCoord = Me.CentreCoord
            rv.Cclear = Me.Cclear
            rv.SteelArea = Me.SteelArea
            rv.UseSpacing = Me.UseSpacing
            rv.Space = Me.Space
            rv.Placement = Me.Placement
            rv.Length1 = Me.Length1
            rv.Length2 = Me.Length2
            rv.OffsetX = Me.OffsetX
            rv.Use = Me.Use
            Return rv
        End Function

#Region "SetCvalueFromCclear"

        ''' <summary>
        ''' Function to evaluate total distance from cross-section surface to rebar centerline
        ''' </summary>
        ''' <param name="clearDistance">Distance from rebar surface to cross section (clear distance)</param>
        ''' <param name="stirrup">Stirrup rebar whose diameter is added to the distance.</param>
        ''' <remarks></remarks>
        Sub SetCvalueFromCclear(ByRef clearDistance As Double, ByRef stirrup As SlabDesign.Rebar)
            ' Centre distance = stirrup diameter + clear distance + bar diameter divided by the
            ' BinaryResources.GetDouble(11) value. A stirrup of 10 and a clear distance of 25 give
            ' 35 plus that share of the bar diameter. SetCclearvalueFromC removes the same terms,
            ' so the two undo each other for the same stirrup.
            Me.CentreCoord = stirrup.Diameter + clearDistance + Me.Bar.Diameter / BinaryResources.GetDouble(11)
        End Sub

        ''' <summary>
        ''' Subroutine to fix the distance from cross-section surface to rebar centerline
        ''' </summary>
        ''' <param name="Rb">Array of reinforcement layers</param>
        ''' <param name="clearDistance">Distance from rebar surface to cross section (clear distance)</param>
        ''' <remarks></remarks>
        Shared Sub SetCvalueFromCclear(ByRef Rb() As RebarGroup, ByRef tR As SlabDesign.Rebar, ByRef clearDistance As Double)
            ' Applies one clear distance to every group of a face: Cclear is stored first and
            ' CentreCoord is derived from it. A Nothing array and Nothing entries are skipped.
            If Not Rb Is Nothing Then
                For Each RbI As RebarGroup In Rb
                    If Not RbI Is Nothing Then
                        RbI.Cclear = clearDistance
                        RbI.SetCvalueFromCclear(clearDistance, tR)
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Subroutine to fix the distance from cross-section surface to rebar centerline
        ''' </summary>
        ''' <param name="Rb">Array of reinforcement layers</param>
        ''' <remarks></remarks>
        Shared Sub SetCvalueFromCclear(ByRef Rb() As RebarGroup, ByRef tR As SlabDesign.Rebar)
            ' Recomputes CentreCoord from each group's own stored Cclear, so a changed stirrup
            ' moves the centre distances while the clear distances stay as stored.
            If Not Rb Is Nothing Then
                For Each RbI As RebarGroup In Rb
                    If Not RbI Is Nothing Then
                        RbI.SetCvalueFromCclear(RbI.Cclear, tR)
                    End If
                Next
            End If
        End Sub

#End Region

#Region "SetCclearvalueFromC"

        ''' <summary>
        ''' Function to evaluate clear distance from cross-section surface to rebar
        ''' </summary>
        ''' <param name="totalDistance">Total distance from cross-section surface to rebar centerline</param>
        ''' <param name="stirrup">Stirrup rebar whose diameter is subtracted from the distance.</param>
        ''' <remarks></remarks>
        Sub SetCclearvalueFromC(ByRef totalDistance As Double, ByRef stirrup As SlabDesign.Rebar)
            ' Clear distance = total distance − (stirrup diameter + bar diameter / divisor). A
            ' total of 50 with a stirrup of 10 leaves 40 minus the bar share.
            Me.Cclear = totalDistance - (stirrup.Diameter + Me.Bar.Diameter / BinaryResources.GetDouble(11))
        End Sub

        ''' <summary>
        ''' Subroutine to fix the distance from cross-section surface to rebar centerline
        ''' </summary>
        ''' <remarks></remarks>
        Shared Sub SetCclearvalueFromC(ByRef Rb() As RebarGroup, ByRef tR As SlabDesign.Rebar, ByRef totalDistance As Double)
            ' Every group gets the same centre distance, and each then derives Cclear from its own
            ' bar diameter, so groups with different bars end up with different clear distances.
            If Not Rb Is Nothing Then
                For Each RbI As RebarGroup In Rb
                    If Not RbI Is Nothing Then
                        RbI.CentreCoord = totalDistance
                        RbI.SetCclearvalueFromC(totalDistance, tR)
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Subroutine to fix the distance from cross-section surface to rebar centerline
        ''' </summary>
        ''' <remarks></remarks>
        Shared Sub SetCclearvalueFromC(ByRef Rb() As RebarGroup, ByRef tR As SlabDesign.Rebar)
            ' Keeps each group's CentreCoord and recomputes Cclear from it with the given stirrup.
            If Not Rb Is Nothing Then
                For Each RbI As RebarGroup In Rb
                    If Not RbI Is Nothing Then
                        RbI.SetCclearvalueFromC(RbI.CentreCoord, tR)
                    End If
                Next
            End If
        End Sub

#End Region

    End Class

    Partial Public Class PrestressParameters

        Public PrestressType As Integer '0=pre all'  1=pre tesa  2=pre all+tesa
        Public PrestressMatType As Integer '0=acciaio ordinario  1=fibre di carbonio  2=cavi in acciaio armonico
        Public PrestressMatIndex2 As Integer
        ''' <summary>
        ''' Return values of ReturnPrestressMatOnBarIndex; they are the same codes 0 to 2 that
        ''' ReturnMatDescribe turns into text.
        ''' </summary>
        Public Const MatKindZero As Integer = 0
        Public Const MatKindOne As Integer = 1
        Public Const MatKindTwo As Integer = 2

        Public PrestressBarIndex As Integer
        Public PrestressBarLayout As Integer
        Public BarDiameter As Double
        Public BarSpacing As Double
        Public PrestressBar_cToOuter As Double
        Public e, f As Double 'set Dx and B
        Public PrestressSet_NbarsX As Integer = 4
        Public PrestressSet_NbarsY As Integer = 2
        ''' <summary>
        ''' WriteXML writes these layers after all scalar settings, one by one through
        ''' SteelBeamHelpers.WriteReinforcementLayerXML.
        ''' </summary>
        Public Layers As New List(Of ReinforcementLayer)

        'PRESTRESS CHARACTERISTICS
        'prestress material characteristics
        Public StrengthPercentAtJacking As Double = BinaryResources.GetDouble(504)
        'prestress tensioning parameters
        Public jackAtStressLimit As Boolean
        Public jackPercentage As Double
        'prestress loss percentage
        Public InitialStress As Double = BinaryResources.GetDouble(9)
        ''' <summary>
        ''' Defaults are read from BinaryResources. InitialStress and ConcreteEfficiency use the
        ''' same entry, 9, so they start equal.
        ''' </summary>
        Public DesignStress As Double = BinaryResources.GetDouble(99)
        Public FinalStress As Double = BinaryResources.GetDouble(236)
        Public ConcreteEfficiency As Double = BinaryResources.GetDouble(9)
        Public Height As Double = BinaryResources.GetDouble(373)

        ''' <summary>
        ''' Codes other than 0, 1 and 2 give an empty string.
        ''' </summary>
        Public Function ReturnMatDescribe() As String
            Select Case PrestressMatType
                Case 1
                    Return ("Carbon Fibre")
                Case 0
                    Return ("Steel")
                Case 2
                    Return ("High Strength Steel")
                Case Else
                    Return ""
            End Select
        End Function

        ''' <summary>
        ''' Maps a bar index to a material kind by range. An index of 2 or less, negatives included,
        ''' gives MatKindTwo. 3 and 4 give MatKindOne, and 5 or more gives MatKindZero, so index 4
        ''' gives MatKindOne.
        ''' </summary>
        Public Shared Function ReturnPrestressMatOnBarIndex(ByRef index As Integer) As Integer
            If index <= 2 Then
                Return MatKindTwo
            ElseIf index <= 4 Then
                Return MatKindOne
            Else
                Return MatKindZero
            End If
        End Function

        ''' <summary>
        ''' The bar-size name comes from the project's rebar entries at PrestressBarIndex, raised to
        ''' 0 if negative. Sizes are rounded to cU.Alignment decimals and followed by cU.Finish.
        ''' Layout 2 shows PrestressSet_NbarsX by PrestressSet_NbarsY + 2, so the defaults 4 and 2
        ''' read "4x4". Layout 3 gives fixed text, and unknown layouts give an empty string.
        ''' </summary>
        Public Function ReturnReinfDescribe(ByRef cU As ProjectInfoHelper.ProjectInfo2) As String
            Dim sBarDia As String = CountryLookup.Project3D.RebarUnitEntries(Math.Max(Me.PrestressBarIndex, 0)).Section.Name
            Select Case PrestressBarLayout
                Case 0
                    Return ("#" & Math.Round(BarDiameter, cU.Alignment) & cU.Finish & _
                                    "@ Layer #" & PrestressSet_NbarsX & " bars " & sBarDia)
                Case 2
                    Return ("#" & Math.Round(BarDiameter, cU.Alignment) & cU.Finish & "x" & Math.Round(BarSpacing, cU.Alignment) & cU.Finish & _
                                    "@ Layer #" & PrestressSet_NbarsX & "x" & (PrestressSet_NbarsY + 2) & " bars " & sBarDia)
                Case 1
                    Return ("#" & Math.Round(BarDiameter, cU.Alignment) & cU.Finish & "x" & Math.Round(BarDiameter, cU.Alignment) & cU.Finish & _
                                    "@ Layer #" & PrestressSet_NbarsX & " bars " & sBarDia)
                Case 3
                    Return ("Set of Layers")
                Case Else
                    Return ""
            End Select
        End Function

        ''' <summary>
        ''' Writes the settings as one element with name as an attribute, one child element per
        ''' scalar field in a fixed order, and then each entry of Layers. CStr formats numbers and
        ''' booleans with the current culture, so the written text depends on the culture in effect.
        ''' </summary>
        Public Sub WriteXML(ByRef writer As System.Xml.XmlWriter, ByRef name As String)
            writer.WriteStartElement(TextDecoder.Decode("", 58989))
            writer.WriteAttributeString(TextDecoder.Decode("", 58740), name)
            writer.WriteElementString(TextDecoder.Decode("", 58603), CStr(PrestressType))
            writer.WriteElementString(TextDecoder.Decode("", 62294), CStr(PrestressMatType))
            writer.WriteElementString(TextDecoder.Decode("", 63015), CStr(PrestressBarIndex))
            writer.WriteElementString(TextDecoder.Decode("", 58121), CStr(PrestressBarLayout))
            writer.WriteElementString(TextDecoder.Decode("", 62362), CStr(PrestressBar_cToOuter))
            writer.WriteElementString(TextDecoder.Decode("", 58224), CStr(BarDiameter))
            writer.WriteElementString(TextDecoder.Decode("", 63670), CStr(BarSpacing))
            writer.WriteElementString(TextDecoder.Decode("", 58836), CStr(PrestressSet_NbarsX))
            writer.WriteElementString(TextDecoder.Decode("", 61503), CStr(PrestressSet_NbarsY))
            writer.WriteElementString(TextDecoder.Decode("", 61181), CStr(StrengthPercentAtJacking))
            writer.WriteElementString(TextDecoder.Decode("", 62175), CStr(jackAtStressLimit))
            writer.WriteElementString(TextDecoder.Decode("", 57387), CStr(jackPercentage))
            writer.WriteElementString(TextDecoder.Decode("", 59192), CStr(InitialStress))
            writer.WriteElementString(TextDecoder.Decode("", 59539), CStr(DesignStress))
            writer.WriteElementString(TextDecoder.Decode("", 58206), CStr(FinalStress))
            writer.WriteElementString(TextDecoder.Decode("", 63211), CStr(ConcreteEfficiency))
            writer.WriteElementString(TextDecoder.Decode("", 60635), CStr(Height))
            For i As Integer = 0 To Layers.Count - 1
                SteelBeamHelpers.WriteReinforcementLayerXML(writer, name, Layers(i))
            Next
            ' Closes the element opened at the start; it comes after the layer elements so that
            ' they are nested inside it.
            writer.WriteEndElement()
        End Sub

    End Class

End Module
