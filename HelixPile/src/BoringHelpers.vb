' Holds the soil-boring model: a Boring carries plan coordinates, descriptive fields, a list of
' SoilLayer entries and owned lists of samples, geological units, remarks and notes, and
' module-level routines reset a project's borings or fill Ko values across whole boring lists. The
' layer list, and most boring lists, keep a placeholder at index 0, so real layers run from index
' 1 to Nlayers. The constructor, the resets, the readers and the layer edits all keep that slot in
' place. Borings are stored three ways: a separator-delimited text form (BoringToString /
' StringToBoring), a full XML element (WriteToXML / ReadXML) and a second XML reader
' (ReadXmlGeobase) that adds its own placeholder layer. Other methods edit layers by elevation
' while keeping them ordered top-down, split or re-index layers against a shared soil-type list,
' draw plan symbols with GDI+, and map exploration type indices to codes and descriptions.
Imports System.Xml

Module BoringHelpers
    Public ValueOne As Integer = 0
    Public ValueZero As Integer = 1
    Public ValueThree As Integer = 2


    ''' <summary>
    ''' Rebuilds the project's boring list in place. SurfaceLineModule.LayerCounter is zeroed first.
    ''' The list then gets a placeholder boring at index 0 and one working boring at index 1, each
    ''' built with its own two-entry layer list. Only index 1 receives the default position and
    ''' first-layer values; index 0 keeps the constructor defaults. Boring.SetNewBoring writes the
    ''' same defaults, so a change to one belongs in both.
    ''' </summary>
    Public Sub ResetBorings(ByRef project As CountryLookup.ProjectModel)
        SurfaceLineModule.LayerCounter = 0

        'AddNewboring
        project.Borings.Clear()
        ' Both borings are built with layers (withoutLayers = False), because the lines below
        ' write Layers(1) of the second one.
        project.Borings.Add(New Boring(False, False))
        project.Borings.Add(New Boring(False, False))

        'SetNewBoring
        project.Borings(1).Name = ""
        project.Borings(1).X = 745
        project.Borings(1).Y = 0
        project.Borings(1).Z = 88 '86 'Prev VAl

        ' Layer 1 is the first real layer; giving it the same EL as Z makes the soil column start
        ' at the boring's Z.
        project.Borings(1).Layers(1).EL = 88 '86
        project.Borings(1).Layers(1).SoilTypeIndex = 1
        project.Borings(1).Layers(1).OCR = 1
        project.Borings(1).Layers(1).Ko = 0.5
    End Sub


    ''' <summary>
    ''' Applies the single-boring overload to every boring in the list; only the layers' Ko values
    ''' can change, never the list itself.
    ''' </summary>
    Public Sub CheckBoringsZeroKoClays(ByRef borings As List(Of Boring), ByRef soilTypes As List(Of EarthPressure.SoilLayer2))
        For Each item As Boring In borings
            CheckBoringsZeroKoClays(item, soilTypes)
        Next
    End Sub
    ''' <summary>
    ''' Fills in Ko for layers that still hold zero and point at a soil type above index 0, so the
    ''' placeholder layer with its default index 0 is passed over. Only soil types whose SoilType is
    ''' 1 are touched. Their Ko becomes KoJacky of the layer's OCR, raised to at least 1, rounded to
    ''' 4 decimals; for example an OCR of 0.6 is evaluated as 1. Any exception, such as an index
    ''' past the end of soilTypes, is caught, and the layer keeps Ko = 0 while the loop goes on.
    ''' </summary>
    Public Sub CheckBoringsZeroKoClays(ByRef boringItem As Boring, ByRef soilTypes As List(Of EarthPressure.SoilLayer2))
        For Each sL As SoilLayer In boringItem.Layers
            If sL.Ko = 0 And sL.SoilTypeIndex > 0 Then
                Try
                    If soilTypes(sL.SoilTypeIndex).SoilType = 1 Then
                        sL.Ko = Math.Round(soilTypes(sL.SoilTypeIndex).KoJacky(Math.Max(sL.OCR, 1)), 4)
                    End If
                Catch ex As Exception

                End Try

            End If
        Next
    End Sub


    ''' <summary>
    ''' One exploration point. Coordinates and descriptive data are plain public fields. Layers is
    ''' kept ordered from the highest to the lowest EL by the editing methods and holds a
    ''' placeholder at index 0 that elevation methods skip, so Nlayers is Layers.Count - 1. The
    ''' samplers, geological units, remarks and adaptable notes belong to this boring and are
    ''' rebuilt with new objects by CopyTo.
    ''' </summary>
    Public Class Boring
        ''' <summary>
        ''' Stays -1 until it is read from XML or copied by CopyTo with CopyDBids; the database
        ''' lookups below compare against this field.
        ''' </summary>
        Public DataBaseID As Integer = -1
        Public DetectPath As PathDetection.PathShape 'selection outline, built by the drawing routines
        Public ProjectID As Integer
        Public Name As String
        ''' <summary>
        ''' Matched by ReturnFromTag and copied only when CopyTags is requested. The empty default
        ''' is never found, because ReturnFromTag refuses an empty tag.
        ''' </summary>
        Public TAG As String = ""
        Public X As Double
        Public Y As Double
        Public Z As Double
        Public Layers As New List(Of SoilLayer)
        ''' <summary>
        ''' TotalDepth, the dates, the water-table depths, Piezometer, SPT_TYPE and FigureName are
        ''' declared without a type, so they are Object and start as Nothing. WriteToXML leaves out
        ''' the ones that are Nothing, and ReturnTotalDepth computes a depth when TotalDepth is
        ''' Nothing.
        ''' </summary>
        Public TotalDepth
        Public DateStarted
        Public DateCompleted
        Public HoleSize As Double
        Public DrillMethod As String
        Public LoggedBy As String
        Public CheckedBy As String
        Public Notes As String
        Public Contractor As String
        Public DepthStartWaterTable
        Public DepthWaterTable
        Public Longitude As Double
        Public Latitude As Double
        ''' <summary>
        ''' Written to the text form only for version 746 and later; reading older text sets it back
        ''' to -1.
        ''' </summary>
        Public SPTindex As Integer = -1
        ''' <summary>
        ''' Figure, PlanSymbol and DetectPath are not copied by CopyTo, so every copy keeps its own
        ''' shapes.
        ''' </summary>
        Public Figure As New PathDetection.PathShape
        Public PlanSymbol As New PathDetection.PathShape ' used for in drawing cursor over a boring
        ''' <summary>
        ''' Chooses the plan symbol in DrawPlan; only the four Style constants below draw anything.
        ''' </summary>
        Public Style As Integer
        Public Const StyleCircle = 0
        Public Const StyleCircleNoFillCross = 1
        Public Const StyleCircleNoFillX = 2
        Public Const StyleCircleFillDiagX = 3
        ''' <summary>
        ''' The circle color is used for the lines, the outline, the label and two of the four
        ''' wedges; BackColor fills the other wedges. Both colors are stored in XML as ARGB
        ''' integers.
        ''' </summary>
        Public FrontColor As Color = Color.Red
        Public BackColor As Color = Color.Transparent
        Public Samplers As New List(Of SoilSampleModule.SoilSample)
        Public GeologicalUnits As New List(Of GeologyModule.GeologicalUnit)
        Public Remarks As New List(Of GeologyModule.GeoNote)
        Public Piezometer
        Public AdaptableNotes As New List(Of NoteModule.AdaptableNote)
        Public ExtraData As Object = ""

        Public SPT_TYPE
        Public FigureName
        Public TemplateTag As String
        Public SchemaVersion As Integer = 0
        Public Const Slot0 = 0
        Public Const Slot1 = 1
        Public Const Slot2 = 2
        Public Const Slot3 = 3
        Public Const Slot4 = 4
        Public Const Slot5 = 5
        Public Const Slot6 = 6
        Public Const Slot7 = 7
        Public Const Slot8 = 8
        Public Const Slot9 = 9
        Public Const Slot10 = 10
        Public Const MinimumSymbolSize = 11
        ''' <summary>
        ''' Shared by every boring. It scales the world-unit symbol radius in all four plan-drawing
        ''' routines: in unit system 0 the radius is 0.25 × 6 = 1.5 world units.
        ''' </summary>
        Public Shared SymbolScale As Double = 6


        ''' <summary>
        ''' Shared counter behind GetNextTag; starting at -1 makes the first tag "Boring-0".
        ''' </summary>
        Public Shared TagCounter As Integer = -1
        ''' <summary>
        ''' By default creates the index-0 placeholder layer plus one real layer, the minimum that
        ''' SetNewBoring and the Layers(1) lookups need. Passing True leaves Layers empty for
        ''' callers that fill it themselves, as CopyTo does with a new target.
        ''' </summary>
        Public Sub New(Optional withoutLayers As Boolean = False, Optional unusedFlag As Boolean = False)
            If withoutLayers = False Then
                Me.Layers.Add(New SoilLayer)
                Me.Layers.Add(New SoilLayer)
            End If

        End Sub
        ''' <summary>
        ''' Increments the shared counter before formatting, so successive calls give "Boring-0",
        ''' "Boring-1" and so on. Nothing here resets the counter.
        ''' </summary>
        Public Shared Function GetNextTag() As String
            Boring.TagCounter = Boring.TagCounter + 1
            Return "Boring-" & CStr(Boring.TagCounter)
        End Function
        ''' <summary>
        ''' Returns the soil-type index of the given layer; layerIndex 0 reads the placeholder.
        ''' </summary>
        Public Function MyLayerIndex(ByRef layerIndex As Integer) As Integer
            MyLayerIndex = Me.Layers(layerIndex).SoilTypeIndex
        End Function

        ''' <summary>
        ''' Writes the same default position and first-layer values as ResetBorings. It needs at
        ''' least two layers, as the default constructor provides; a boring built with withoutLayers
        ''' = True throws at Layers(1).
        ''' </summary>
        Public Sub SetNewBoring()
            Me.X = 745
            Me.Y = 0
            Me.Z = 88 '86 'Prev VAl

            Me.Layers(1).EL = 88 '86
            Me.Layers(1).Ko = 0.5
            Me.Layers(1).OCR = 1
            Me.Layers(1).SoilTypeIndex = 1
        End Sub
        ''' <summary>
        ''' Instance method that does not read Me: it resets every boring in the list, including a
        ''' placeholder at index 0.
        ''' </summary>
        Public Sub ResetBoringLayersToSoilType1Boring(ByRef borings As List(Of Boring), ByRef soilTypes As List(Of EarthPressure.SoilLayer2))
            For i = 0 To (borings.Count - 1)
                borings(i).ResetBoringLayersToSoilType1(soilTypes)
            Next
        End Sub
        ''' <summary>
        ''' Replaces all layers with a placeholder plus one layer of soil soilIndex, with OCR 1 and
        ''' that soil type's KoNormallyConsolidated. The new layer's EL stays at its default of 0,
        ''' so a caller that needs a real top has to set it afterwards, for example through
        ''' MoveToElevation. soilIndex must be a valid index into soilTypes.
        ''' </summary>
        Public Sub ResetBoringLayersToSoilType1(ByRef soilTypes As List(Of EarthPressure.SoilLayer2), Optional soilIndex As Integer = 1)
            Me.Layers.Clear()
            Me.Layers.Add(New SoilLayer)
            Me.Layers.Add(New SoilLayer)
            Me.Layers(1).OCR = 1
            Me.Layers(1).SoilTypeIndex = soilIndex
            Me.Layers(1).Ko = soilTypes(soilIndex).KoNormallyConsolidated
        End Sub
        ''' <summary>
        ''' Builds a fresh boring and copies this one into it. The layers built by the constructor
        ''' are discarded, because CopyTo clears the target's layer list.
        ''' </summary>
        Public Overloads Function Clone(Optional ByRef copyIds As Boolean = False, Optional ByRef copyTags As Boolean = False) As Boring
            Dim clone_Boring As New Boring(False, False)
            Me.CopyTo(clone_Boring, copyIds, copyTags)
            Return clone_Boring
        End Function


        ''' <summary>
        ''' Copies this boring's data into B2 and creates B2 when the caller passes Nothing; B2 is
        ''' ByRef, so the caller's variable receives the new boring. DataBaseID/ProjectID and
        ''' TemplateTag/TAG are copied only when their flags are set. With the defaults, the copy is
        ''' therefore not found under the source's keys by ReturnIndexBasedOnDatabaseID or
        ''' ReturnFromTag. Child lists are rebuilt from new objects, while the drawing shapes and
        ''' SchemaVersion are not copied.
        ''' </summary>
        Public Sub CopyTo(ByRef B2 As Boring, Optional ByRef CopyDBids As Boolean = False, Optional ByRef CopyTags As Boolean = False)
            If B2 Is Nothing Then B2 = New Boring(True, False)

            If CopyDBids Then
                B2.DataBaseID = DataBaseID
                B2.ProjectID = ProjectID
            End If
            If CopyTags Then
                B2.TemplateTag = TemplateTag
                B2.TAG = TAG
            End If

            B2.Name = Name
            B2.X = X
            B2.Y = Y
            B2.Z = Z
            B2.Layers.Clear()
            B2.SPTindex = SPTindex
            B2.TotalDepth = TotalDepth
            B2.DateStarted = DateStarted
            B2.DateCompleted = DateCompleted
            B2.HoleSize = HoleSize
            B2.DrillMethod = DrillMethod
            B2.LoggedBy = LoggedBy
            B2.CheckedBy = CheckedBy
            B2.Notes = Notes
            B2.Contractor = Contractor
            B2.Latitude = Latitude
            B2.Longitude = Longitude
            B2.Style = Style
            B2.BackColor = BackColor
            B2.FrontColor = FrontColor
            B2.DepthStartWaterTable = DepthStartWaterTable
            B2.DepthWaterTable = DepthWaterTable
            B2.ExtraData = Me.ExtraData
            B2.SPT_TYPE = SPT_TYPE
            B2.FigureName = FigureName

            ' Each layer is a new SoilLayer filled by SoilLayer.Copy, so later edits to the copy's
            ' layers do not reach this boring. The placeholder at index 0 is copied too, which
            ' keeps the indices aligned.
            B2.Layers.Clear()
            For i As Integer = 0 To (Layers.Count - 1)
                B2.Layers.Add(New SoilLayer)
                Layers(i).Copy(B2.Layers(i))
            Next

            B2.Samplers.Clear()
            For Each ab As SoilSampleModule.SoilSample In Samplers
                B2.Samplers.Add(ab.Clone)
            Next


            ' Geological units and remarks receive CopyDBids, so their database IDs follow the
            ' same rule as the boring's own.
            B2.GeologicalUnits.Clear()
            For Each ab As GeologyModule.GeologicalUnit In GeologicalUnits
                Dim ba As New GeologyModule.GeologicalUnit
                ab.CopyTo(ba, CopyDBids)
                B2.GeologicalUnits.Add(ba)
            Next


            B2.Remarks.Clear()
            For Each ab As GeologyModule.GeoNote In Remarks
                B2.Remarks.Add(ab.Clone(CopyDBids))
            Next

            ' Piezometer is Object, so its CopyTo is bound at run time and writes into
            ' B2.Piezometer. When this boring has no piezometer, B2 keeps whatever piezometer it
            ' already had.
            If Me.Piezometer IsNot Nothing Then
                Me.Piezometer.CopyTo(B2.Piezometer, CopyDBids)
            End If

            B2.AdaptableNotes.Clear()
            For Each ab As NoteModule.AdaptableNote In Me.AdaptableNotes
                B2.AdaptableNotes.Add(ab.Clone)
            Next


        End Sub

        ''' <summary>
        ''' Replaces target with a new list holding copies of every source boring; the caller's
        ''' previous list object is not modified. Tags are always copied here, database IDs only
        ''' when copyIds is True.
        ''' </summary>
        Public Shared Sub CopyList(ByRef source As List(Of Boring), ByRef target As List(Of Boring), ByRef copyIds As Boolean)
            target = New List(Of Boring)
            For Each item In source
                Dim cl As New Boring(False, False)
                item.CopyTo(cl, copyIds, True)
                target.Add(cl)
            Next
        End Sub

        ''' <summary>
        ''' Instance method that does not read Me. It reuses B2 when it exists, clearing it first,
        ''' and fills it with copies of B1 that carry neither database IDs nor tags.
        ''' </summary>
        Public Sub CopyTo(ByRef B1 As List(Of Boring), ByRef B2 As List(Of Boring))
            If B2 Is Nothing Then B2 = New List(Of Boring)
            B2.Clear()
            For i As Integer = 0 To (B1.Count - 1)
                B2.Add(New Boring(True, False))
                B1(i).CopyTo(B2(i), False, False)
            Next
        End Sub

        ''' <summary>
        ''' Appends one boring to text. The order is name, X, Y, Z and the layer count joined by
        ''' separator, then the SPTindex for version 746 or later, then EL, soil index, soil name,
        ''' Ko and OCR for each real layer. An empty Name is replaced by "NewBoring" on this boring
        ''' itself before writing. Every layer's SoilTypeIndex must be valid in soilTypes, because
        ''' the soil name is looked up there.
        ''' </summary>
        Public Sub BoringToString(ByRef text As String,
                                  ByRef separator As String,
                                  ByRef version As Double,
                                  ByRef soilTypes As List(Of EarthPressure.SoilLayer2))
            If Name = "" Then Name = "NewBoring"
            text &= Name & separator & X & separator & Y & separator & Z & separator & Me.Nlayers & ""
            If version >= 746 Then
                text += Me.SPTindex & ""
            End If

            ' Starts at 1, so the placeholder layer is never written.
            For ia As Integer = 1 To Me.Nlayers
                text &= Me.Layers(ia).EL & separator & Me.Layers(ia).SoilTypeIndex & separator & soilTypes(Me.Layers(ia).SoilTypeIndex).Name & separator
                text += Me.Layers(ia).Ko & separator & Me.Layers(ia).OCR
                text += "" 'next ia
            Next ia

        End Sub
        ''' <summary>
        ''' Reads one boring from text, starting at character start, and returns the position just
        ''' past the last field read, so calls can be chained over text holding several borings.
        ''' Each field is read up to the separator by GetTextToChar. The cursor then moves by the
        ''' length of the value converted back to text, plus one for the separator. Stored numbers
        ''' must therefore have the same text form as the value's ToString; for example "88" moves
        ''' the cursor by 3.
        ''' </summary>
        Public Function StringToBoring(ByRef text As String,
                                       ByVal start As Integer,
                                       ByRef separator As String,
                                       ByRef version As Double) As Integer
            Dim Icount As Integer = text.Length - 1
            Dim Ia As Integer
            Dim Ib As Integer
            Dim Ic As Integer
            Dim part As String
            Ic = start
            Name = UnitConversions.GetTextToChar(text, Ic, Icount, separator, True)
            Dim tx As String = Name.ToString
            Ic = Ic + tx.Length + 1
            X = UnitConversions.GetTextToChar(text, Ic, Icount, separator, True)
            tx = X.ToString
            Ic = Ic + tx.Length + 1
            Y = UnitConversions.GetTextToChar(text, Ic, Icount, separator, True)
            tx = Y.ToString
            Ic = Ic + tx.Length + 1
            Z = UnitConversions.GetTextToChar(text, Ic, Icount, separator, True)
            tx = Z.ToString
            Ic = Ic + tx.Length + 1
            ' The layer count, and later each OCR, is read with an empty separator, and the cursor
            ' then moves by the value's length plus 2 instead of plus 1.
            Ib = UnitConversions.GetTextToChar(text, Ic, Icount, "", True)
            tx = Ib.ToString
            Ic = Ic + tx.Length + 2

            ' Old layers are dropped and a placeholder is added first, so the Ib layers read below
            ' land at indices 1 to Ib.
            Me.Layers.Clear()
            Me.Layers.Add(New SoilLayer)
            If version >= 746 Then
                ' SPTindex is read up to a carriage return without moving Ic; for earlier versions
                ' it is reset to -1.
                Me.SPTindex = UnitConversions.GetTextToCharNew(text, Ic, CChar(vbCr))
            Else
                Me.SPTindex = -1
            End If
            For Ia = 1 To Ib
                Me.Layers.Add(New SoilLayer)
                part = UnitConversions.GetTextToChar(text, Ic, Icount, separator, True)
                Me.Layers(Ia).EL = part
                tx = part.ToString
                Ic = Ic + tx.Length + 1

                part = UnitConversions.GetTextToChar(text, Ic, Icount, separator, True)
                Me.Layers(Ia).SoilTypeIndex = part
                tx = part.ToString
                Ic = Ic + tx.Length + 1

                ' The soil name field is only skipped over. The layer keeps the numeric
                ' SoilTypeIndex, so the name stored in the text has no effect on reading.
                tx = UnitConversions.GetTextToChar(text, Ic, Icount, separator, True)
                Ic = Ic + tx.Length + 1

                Me.Layers(Ia).Ko = UnitConversions.GetTextToChar(text, Ic, Icount, separator, True)
                tx = Me.Layers(Ia).Ko.ToString
                Ic = Ic + tx.Length + 1

                Me.Layers(Ia).OCR = UnitConversions.GetTextToChar(text, Ic, Icount, "", True)
                tx = Me.Layers(Ia).OCR.ToString
                Ic = Ic + tx.Length + 2

            Next
            StringToBoring = Ic
        End Function
        ''' <summary>
        ''' Rebuilds the list from the child nodes: a placeholder boring goes to index 0, then one
        ''' boring per "Boring" element in document order. Elements with other names are ignored.
        ''' </summary>
        Public Shared Sub ReadBoringsFromXMLGeo(ByRef nodes As XmlNodeList,
                                                ByRef borings As List(Of Boring))
            borings.Clear()
            borings.Add(New Boring(False, False))
            For Each ab As Xml.XmlNode In nodes
                Select Case ab.LocalName
                    Case "Boring"
                        Dim ba As New Boring(False, False)
                        ba.ReadXmlGeobase(ab.ChildNodes)
                        borings.Add(ba)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Reads one boring from the child nodes of a "Boring" element. All owned lists are emptied
        ''' first, and a placeholder layer is added before any "SoilLayer" element, so the layers
        ''' from the file start at index 1. ReadXML differs here, because it expects the placeholder
        ''' to be in the file. Numeric fields are converted implicitly from InnerText, so
        ''' non-numeric text throws and stops the read. Dates are OLE Automation day numbers and
        ''' colors are ARGB integers, the forms WriteToXML produces.
        ''' </summary>
        Public Sub ReadXmlGeobase(ByRef nodes As XmlNodeList)
            Layers.Clear()
            Me.Layers.Add(New SoilLayer)
            Samplers.Clear()
            GeologicalUnits.Clear()
            Remarks.Clear()
            AdaptableNotes.Clear()
            For Each Ac As Xml.XmlNode In nodes
                ' Element names not listed here are ignored. A repeated scalar element overwrites
                ' the earlier value, while a repeated list element appends another entry.
                Select Case Ac.LocalName
                    Case "Name"
                        Name = Ac.InnerText
                    Case "BackColor"
                        Dim ab As Integer = Ac.InnerText
                        BackColor = Color.FromArgb(ab)
                    Case "CheckedBy"
                        CheckedBy = Ac.InnerText
                    Case "Contractor"
                        Contractor = Ac.InnerText
                    Case "DataBaseID"
                        DataBaseID = Ac.InnerText
                    Case "DateCompleted"
                        Dim ab As Double = Ac.InnerText
                        DateCompleted = DateTime.FromOADate(ab)
                    Case "DateStarted"
                        Dim ab As Double = Ac.InnerText
                        DateStarted = DateTime.FromOADate(ab)
                    Case "DrillMethod"
                        DrillMethod = Ac.InnerText
                    Case "FrontColor"
                        Dim ab As Integer = Ac.InnerText
                        FrontColor = Color.FromArgb(ab)
                    Case "HoleSize"
                        HoleSize = Ac.InnerText
                    Case "Latitude"
                        Latitude = Ac.InnerText
                    Case "Longitude"
                        Longitude = Ac.InnerText
                    Case "LoggedBy"
                        LoggedBy = Ac.InnerText
                    Case "Notes"
                        Notes = Ac.InnerText
                    Case "ProjectID"
                        ProjectID = Ac.InnerText
                    Case "SPTindex"
                        SPTindex = Ac.InnerText
                    Case "Style"
                        Style = Ac.InnerText
                    Case "TotalDepth"
                        TotalDepth = Ac.InnerText
                    Case "X"
                        X = Ac.InnerText
                    Case "Y"
                        Y = Ac.InnerText
                    Case "Z"
                        Z = Ac.InnerText
                    Case "DepthWaterTable"
                        DepthWaterTable = Ac.InnerText
                    Case "DepthStartWaterTable"
                        DepthStartWaterTable = Ac.InnerText
                    Case "TemplateTag"
                        TemplateTag = Ac.InnerText
                    Case "SoilLayer"
                        Dim bw As New SoilLayer
                        bw.ReadXML(Ac.ChildNodes)
                        Me.Layers.Add(bw)
                    Case "SampleObject"
                        Dim ab As New SoilSampleModule.SoilSample
                        ab.ReadFromXML(Ac.ChildNodes)
                        Me.Samplers.Add(ab)
                    Case "GeologicalUnit"
                        Dim bw As New GeologyModule.GeologicalUnit
                        bw.ReadXML(Ac.ChildNodes)
                        Me.GeologicalUnits.Add(bw)
                    ' Remarks arrive wrapped in one "Remarks" element; only its "GeoNote" children
                    ' are read.
                    Case "Remarks"
                        For Each ab As Xml.XmlNode In Ac.ChildNodes
                            Select Case ab.LocalName
                                Case "GeoNote"
                                    Dim ca As New GeologyModule.GeoNote
                                    ca.ReadXML(ab.ChildNodes)
                                    Remarks.Add(ca)
                            End Select
                        Next
                    ' The "ExplorationBoringTypeIndex" element is kept as text in ExtraData, the
                    ' field WriteToXML writes back under that name.
                    Case "ExplorationBoringTypeIndex"
                        Me.ExtraData = Ac.InnerText
                    Case "SPT_TYPE_Index"
                        Me.SPT_TYPE = Ac.InnerText
                    Case "PiezometerInstall"
                        Dim pi As New PiezometerFormats.PiezometerInstall
                        pi.ReadXML(Ac.ChildNodes)
                        Me.Piezometer = pi
                    Case "FigureName"
                        Me.FigureName = Ac.InnerText
                    Case "AdaptableNote"
                        Dim pf As New NoteModule.AdaptableNote
                        pf.ReadFromXML(Ac.ChildNodes)
                        If pf IsNot Nothing Then
                            Me.AdaptableNotes.Add(pf)
                        End If
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Sorts borings by ascending X with an exchange sort starting at index 1, so a placeholder
        ''' at index 0 never moves. A swap moves data, not objects. The contents are exchanged
        ''' through a temporary boring with CopyTo (no IDs or tags), and each boring object stays in
        ''' its slot.
        ''' </summary>
        Public Sub SortBoringListBasedOnX(ByRef borings As List(Of Boring))
            If borings.Count > 1 Then
                For Ia = 1 To (borings.Count - 1)
                    For Ib = (Ia + 1) To (borings.Count - 1)
                        If borings(Ia).X > borings(Ib).X Then
                            Dim ba As New Boring(True, False)
                            borings(Ia).CopyTo(ba, False, False)
                            borings(Ib).CopyTo(borings(Ia), False, False)
                            ba.CopyTo(borings(Ib), False, False)
                        End If
                    Next
                Next
            End If
        End Sub
        ''' <summary>
        ''' Orders the real layers from highest to lowest EL, leaving index 0 in place, by swapping
        ''' layer contents through SoilLayer.Copy. Returns True when at least one swap was made.
        ''' Returns False, the default return value, when the layers were already in order. For
        ''' example, tops 80 and 88 become 88 and 80, and the result is True.
        ''' </summary>
        Public Function SortLayersBasedOnElevation() As Boolean
            If Layers.Count > 1 Then
                For Ia = 1 To (Layers.Count - 2)
                    For Ib = (Ia + 1) To (Layers.Count - 1)
                        If Layers(Ia).EL < Layers(Ib).EL Then
                            Dim ba As New SoilLayer
                            Layers(Ia).Copy(ba)
                            Layers(Ib).Copy(Layers(Ia))
                            ba.Copy(Layers(Ib))
                            SortLayersBasedOnElevation = True
                        End If
                    Next
                Next
            End If
        End Function

        ''' <summary>
        ''' Number of real layers, not counting the placeholder at index 0: a new boring gives 1 and
        ''' an empty Layers list gives -1.
        ''' </summary>
        Public Function Nlayers() As Integer
            Nlayers = Layers.Count - 1
        End Function
        Public Function OCR(ByVal layerIndex As Integer) As Double
            OCR = Layers(layerIndex).OCR
        End Function
        Public Function EL(ByVal layerIndex As Integer) As Double
            EL = Layers(layerIndex).EL
        End Function
        Public Function Ko(ByVal layerIndex As Integer) As Double
            Ko = Layers(layerIndex).Ko
        End Function
        ''' <summary>
        ''' Moves the top of the soil column to surfaceElevation. With one layer, or with a surface
        ''' at or above the current top, only Layers(1).EL changes. Otherwise the layer containing
        ''' the surface gets that surface as its top, and every layer above it is removed. Example:
        ''' tops 88, 80, 70 and a surface of 75. LayerIndexAtEL returns 2, its EL becomes 75, layer
        ''' 1 is removed, and the tops become 75, 70. Z is not changed.
        ''' </summary>
        Public Sub AdjustBoringForSurfaceElevation(ByRef surfaceElevation As Double)
            If Nlayers() = 1 Then
                Layers(1).EL = surfaceElevation
                Exit Sub
            End If
            If surfaceElevation >= Layers(1).EL Then
                Layers(1).EL = surfaceElevation
                Exit Sub
            End If
            Dim Ila = LayerIndexAtEL(surfaceElevation)
            Layers(Ila).EL = surfaceElevation
            If Ila > 1 Then
                ' Removes from the highest index down to 1, so the indices still to be removed
                ' stay valid after each removal.
                For Ilu = (Ila - 1) To 1 Step -1
                    Layers.RemoveAt(Ilu)
                Next

            End If
        End Sub
        ''' <summary>
        ''' Inserts a layer with the given top and soil. When layerIndex is below Nlayers - 1, the
        ''' new layer goes in at layerIndex and first takes Ko and OCR from the layer it pushed down
        ''' to layerIndex + 1. Otherwise it is appended at the bottom as a copy of the last real
        ''' layer, or as a blank layer when there is none, with OCR reset to 1. The given EL is not
        ''' checked against the neighbouring layers.
        ''' </summary>
        Public Sub BoringInsertLayer(ByRef layerIndex As Integer, ByRef elevation As Double, ByRef soilIndex As Integer)
            If layerIndex < (Nlayers() - 1) Then
                Layers.Insert(layerIndex, New SoilLayer)
                Layers(layerIndex + 1).Copy(Layers(layerIndex))
                Layers(layerIndex).EL = elevation
                Layers(layerIndex).SoilTypeIndex = soilIndex
            Else
                Dim [iN] As Integer = Nlayers()
                Dim bb As New SoilLayer
                If [iN] >= 1 Then Layers([iN]).Copy(bb)
                Layers.Add(bb)
                Dim ii As Integer = Nlayers()
                Layers(ii).EL = elevation
                Layers(ii).OCR = 1
                Layers(ii).SoilTypeIndex = soilIndex
            End If
        End Sub
        ''' <summary>
        ''' Adds a layer whose top is elevation, unless a real layer already starts exactly there;
        ''' at least one real layer is needed. Above the current top, a copy of layer 1 goes in
        ''' front. Below the lowest top, a copy of the last layer is appended. In between, the first
        ''' layer starting below the elevation is found, and a copy of the layer above it is
        ''' inserted before it. Example: tops 88, 80, 70 and elevation 75: index 3 is the first
        ''' below, a copy of layer 2 is inserted there, and the tops become 88, 80, 75, 70.
        ''' </summary>
        Public Sub InsertLayerAtElevation(ByRef elevation As Double)
            Dim iEach As Integer
            Dim Nl As Integer = Layers.Count - 1
            For iEach = 1 To Nl
                If Layers(iEach).EL = elevation Then
                    Exit Sub
                End If
            Next iEach

            If elevation > Layers(1).EL Then
                Dim bb As New SoilLayer
                Layers(1).Copy(bb)
                bb.EL = elevation
                Layers.Insert(1, bb)
            ElseIf elevation < Layers(Nl).EL Then
                Dim bb As New SoilLayer
                Layers(Nl).Copy(bb)
                bb.EL = elevation
                Layers.Add(bb)

            Else
                For iEach = 2 To Nl
                    If elevation > Layers(iEach).EL Then
                        Dim bb As New SoilLayer
                        Layers(iEach - 1).Copy(bb)
                        bb.EL = elevation
                        Layers.Insert(iEach, bb)
                        Exit Sub
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Returns the index of the real layer whose top equals elevation exactly, or -1; when tops
        ''' repeat, the last match wins. A boring with a single layer always gives -1, because the
        ''' search runs only when Nlayers is above 1.
        ''' </summary>
        Public Function Is_At_LayerChange(ByRef elevation As Double) As Integer
            Dim iEach As Integer
            Is_At_LayerChange = -1
            Dim N As Integer = Nlayers()
            If N > 1 Then
                For iEach = 1 To N
                    If elevation = Layers(iEach).EL Then Is_At_LayerChange = iEach
                Next iEach
            End If
        End Function
        ''' <summary>
        ''' Shifts the whole boring vertically so that its first real layer starts at elevation; Z
        ''' and every layer top move by the same amount. Nothing happens when there is no real
        ''' layer.
        ''' </summary>
        Public Sub MoveToElevation(ByRef elevation As Double)
            If Layers IsNot Nothing Then
                If Layers.Count >= 2 Then
                    Dim oldEl = Layers(1).EL
                    Move(0, elevation - oldEl)
                End If
            End If
        End Sub
        ''' <summary>
        ''' Adds dx to X, and dz to Z and to every real layer top; Y is not changed here.
        ''' </summary>
        Public Sub Move(ByVal dx As Double, ByVal dz As Double)
            Dim j As Integer
            Dim [iN] As Integer = Nlayers()
            Z += dz
            X += dx
            For j = 1 To [iN]
                Layers(j).EL += dz
            Next
        End Sub
        ''' <summary>
        ''' Instance method that does not read Me: it moves every boring in the list, index 0
        ''' included.
        ''' </summary>
        Public Sub Move_Borings(ByVal dx As Double,
                                ByVal dz As Double,
                                ByRef borings As List(Of Boring))
            For Ia As Integer = 0 To (borings.Count - 1)
                borings(Ia).Move(dx, dz)
            Next Ia
        End Sub
        ''' <summary>
        ''' Converts lengths with the factors in U. X, Y, Z, TotalDepth and the layer tops are
        ''' multiplied by U.L, and HoleSize by U.D. With DoRound, the layer tops and coordinates are
        ''' rounded to 3 decimals after scaling, while TotalDepth and HoleSize stay unrounded.
        ''' TotalDepth is Object, so its multiplication is late bound.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByVal DoRound As Boolean)
            Dim ia As Integer
            Dim Iln As Integer = Nlayers()

            X *= U.L
            Y *= U.L
            Z *= U.L
            TotalDepth *= U.L
            HoleSize *= U.D
            For ia = 1 To Iln
                Layers(ia).EL *= U.L
            Next
            If DoRound Then
                For ia = 1 To Iln
                    Layers(ia).EL = Math.Round(Layers(ia).EL, 3)
                Next
                X = Math.Round(X, 3)
                Y = Math.Round(Y, 3)
                Z = Math.Round(Z, 3)
            End If
        End Sub
        ''' <summary>
        ''' Adds each real layer's soil index that soilList does not already hold, keeping
        ''' first-seen order; the placeholder's index is not added.
        ''' </summary>
        Public Sub AddSoilTypesToSoilList(ByRef soilList As List(Of Integer))
            For ia = 1 To (Nlayers)
                If Not soilList.Contains(Layers(ia).SoilTypeIndex) Then
                    soilList.Add(Me.Layers(ia).SoilTypeIndex)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Builds a copy of this boring in which every layer has its own soil-type entry.
        ''' independentSoilTypes first receives every entry of soilTypes at the same index. It then
        ''' gets one more entry per real layer, set to that layer's soil type, and the new boring's
        ''' layer points at that entry. Example: 4 soil types (0 to 3) and 2 layers add entries 4
        ''' and 5, used by layers 1 and 2. The entries are assigned from soilTypes, not cloned.
        ''' </summary>
        Public Function SetBoringWithIndependentLayers(
                                                      ByRef soilTypes As List(Of EarthPressure.SoilLayer2),
                                                      ByRef independentSoilTypes As List(Of EarthPressure.SoilLayer2)) As Boring
            Dim NewBoring As New Boring(True, False)
            ' The new boring was built without layers, so its placeholder is added by hand.
            NewBoring.Layers.Add(New SoilLayer)

            Dim BoringSoilTypes As New List(Of EarthPressure.SoilLayer2)
            Dim id As Integer = soilTypes.Count - 1
            EarthPressure.SoilLayer2.RedimPreserve(independentSoilTypes, id)
            For i As Integer = 0 To id
                independentSoilTypes(i) = soilTypes(i)
            Next

            For j As Integer = 1 To Nlayers()
                id += 1
                EarthPressure.SoilLayer2.RedimPreserve(independentSoilTypes, id)
                independentSoilTypes(id) = soilTypes(Layers(j).SoilTypeIndex)
                Dim NewLayer As New SoilLayer
                Layers(j).Copy(NewLayer)
                NewLayer.SoilTypeIndex = id
                NewBoring.Layers.Add(NewLayer)
            Next
            SetBoringWithIndependentLayers = NewBoring
        End Function

        ''' <summary>
        ''' Scans the real layers from the bottom up and returns the deepest one whose top is at or
        ''' above elevation, which is the layer containing that elevation. When elevation lies above
        ''' every top, 1 is returned. With tops 88, 80, 70: elevation 75 gives 2, 65 gives 3, and 90
        ''' gives 1.
        ''' </summary>
        Public Function LayerIndexAtEL(ByRef elevation As Double) As Integer
            Dim i As Integer
            Dim ji As Integer = 1
            For i = Layers.Count - 1 To 1 Step -1
                If elevation <= Layers(i).EL Then
                    LayerIndexAtEL = i
                    Exit Function
                End If
            Next
            LayerIndexAtEL = ji
        End Function
        ''' <summary>
        ''' Draws every boring in the list with its own Style. drawingCursor is passed through, so
        ''' with True every symbol is centred at x0, y0.
        ''' </summary>
        Public Shared Sub DrawPlanBorings(ByRef borings As List(Of Boring),
                                          ByRef gr As Graphics,
                                          ByRef graph As GraphDrawing2.GraphSettings,
                                          ByRef x0 As Integer,
                                          ByRef y0 As Integer,
                                          ByRef flag As Boolean,
                                          ByRef unused As Integer,
                                          ByRef info As ProjectInfoHelper.ProjectInfo2,
                                          drawingCursor As Boolean)
            Dim backcolor As Color = System.Drawing.Color.Empty
            Dim frontColor As Color = System.Drawing.Color.Red

            For ia As Integer = 0 To (borings.Count - 1)
                borings(ia).DrawPlan(gr, graph, x0, y0, info, drawingCursor)

            Next
        End Sub
        ''' <summary>
        ''' Chooses one of four symbol routines by Style, each using this boring's colors. Any other
        ''' Style value draws nothing and leaves PlanSymbol's path as it was.
        ''' </summary>
        Public Sub DrawPlan(ByRef gr As Graphics,
                            ByRef graph As GraphDrawing2.GraphSettings,
                            ByRef x0 As Integer,
                            ByRef y0 As Integer,
                            ByRef info As ProjectInfoHelper.ProjectInfo2,
                            ByVal drawingCursor As Boolean)
            Select Case Me.Style
                Case StyleCircle
                    Me.DrawPlanCircle(gr, Me.BackColor, Me.FrontColor, graph, x0, y0, info, drawingCursor)
                Case StyleCircleNoFillCross
                    Me.DrawPlanCircleNoFillCross(gr, Me.BackColor, Me.FrontColor, graph, x0, y0, info, drawingCursor)
                Case StyleCircleNoFillX
                    Me.DrawPlanCircleNoFillX(gr, Me.BackColor, Me.FrontColor, graph, x0, y0, info, drawingCursor)
                Case StyleCircleFillDiagX
                    Me.DrawPlanCircleFillDiagX(gr, Me.BackColor, Me.FrontColor, graph, x0, y0, info, drawingCursor)
            End Select
        End Sub
        ''' <summary>
        ''' Draws a circle split into four quarters in alternating colors, a plus-shaped cross
        ''' through the centre, and the name as a label. The centre comes from world X and Y through
        ''' the graph's Xmin, Ymax and scales; screen y grows downward, so larger Y plots higher. In
        ''' cursor mode the given pixel origin is used as the centre. PlanSymbol's path is rebuilt
        ''' from the drawn circle on every call, so its outline follows the current scale.
        ''' </summary>
        Public Sub DrawPlanCircle(ByRef g As Graphics,
                                  ByRef fillColor As Color,
                                  ByRef Circlecolor As Color,
                                  ByRef graph As GraphDrawing2.GraphSettings,
                                  ByRef pX0 As Integer,
                                  ByRef pY0 As Integer,
                                  ByRef oil As ProjectInfoHelper.ProjectInfo2,
                                  ByVal DrawingCursor As Boolean)
            Dim CirDia As Double
            Dim px, py, Dia, td, sd As Integer
            px = CInt(pX0 + (Me.X - graph.Xmin) * graph.XScale)
            py = CInt(pY0 + (graph.Ymax - Me.Y) * graph.YScale)
            If DrawingCursor Then
                px = pX0
                py = pY0
            End If

            ' The base size depends on the unit system, and halving it gives the radius before
            ' SymbolScale. Unit system 0: 0.5 × 0.5 × 6 = 1.5, which gives a pixel radius sd of 15
            ' at XScale 10. Other systems: 0.15 gives 0.45, and 4.5 pixels become sd 4 because
            ' CInt rounds to even.
            CirDia = 0.15
            If oil.UnitSystem = 0 Then
                CirDia = 0.5
            End If
            CirDia *= 0.5
            CirDia *= Boring.SymbolScale
            ' The radius never drops below 2 pixels, so symbols stay visible at small scales.
            sd = CInt(Math.Max(CirDia * graph.XScale, 2))
            Dia = sd
            Dim Rb As Brush = New SolidBrush(Circlecolor)
            Dim Bb As Brush = New SolidBrush(fillColor)
            Dim Ri As Pen = New System.Drawing.Pen(Circlecolor)
            ' Half-length of the cross arms: at least 1.5 times the radius and at least one pixel
            ' past the circle. For example, sd 15 gives 22.5, which CInt rounds to 22.
            td = CInt(Math.Max(sd * 1.5, sd + 1))
            Dia *= 2
            Dim pLeft = px - sd
            Dim pTop = py - sd
            ' GDI+ measures pie angles clockwise from the positive x axis. The circle color
            ' therefore fills the lower-right and upper-left quarters, and the fill color fills
            ' the other two.
            g.FillPie(Rb, pLeft, pTop, Dia, Dia, 0, 90)
            g.FillPie(Bb, pLeft, pTop, Dia, Dia, 90, 90)
            g.FillPie(Rb, pLeft, pTop, Dia, Dia, 180, 90)
            g.FillPie(Bb, pLeft, pTop, Dia, Dia, 270, 90)

            g.DrawLine(Ri, px - td, py, px + td, py)
            g.DrawLine(Ri, px, py - td, px, py + td)
            g.DrawEllipse(Ri, px - sd, py - sd, Dia, Dia)

            Me.PlanSymbol.Path.Reset()
            Me.PlanSymbol.Path.AddEllipse(pLeft, pTop, Dia, Dia)
            Me.PlanSymbol.Path.CloseFigure()
            ' When IsEnabled is set, the path is outlined in cyan, 2 pixels wide, on top of the
            ' symbol.
            If Me.PlanSymbol.IsEnabled Then
                Dim PenCursor As Pen = New Pen(Color.Cyan, 2)
                g.DrawPath(PenCursor, Me.PlanSymbol.Path)
            End If

            ' The label uses the pixel diameter as its font size and sits to the right of and
            ' above the centre. ba caps the extra lift at 26 pixels: with Dia 30, the text starts
            ' 30 + 26 = 56 pixels above the centre.
            Dim ba = Math.Min(Dia, 26)
            If ba > 2 Then
                Dim fnt As New Font("Arial", Dia, FontStyle.Regular)
                g.DrawString(Me.Name, fnt, Rb, CSng(px + 3), CSng(py - Dia - ba))
            End If

        End Sub
        ''' <summary>
        ''' Same placement and sizing as DrawPlanCircle, but only the outline circle and the
        ''' horizontal and vertical cross are drawn, with no wedge fill; the label uses a different
        ''' font.
        ''' </summary>
        Public Sub DrawPlanCircleNoFillCross(ByRef g As Graphics,
                                             ByRef fillColor As Color,
                                             ByRef Circlecolor As Color,
                                             ByRef graph As GraphDrawing2.GraphSettings,
                                             ByRef pX0 As Integer,
                                             ByRef pY0 As Integer,
                                             ByRef oil As ProjectInfoHelper.ProjectInfo2,
                                             ByVal DrawingCursor As Boolean)
            Dim CirDia As Double
            Dim px, py, Dia, td, sd As Integer
            px = CInt(pX0 + (Me.X - graph.Xmin) * graph.XScale)
            py = CInt(pY0 + (graph.Ymax - Me.Y) * graph.YScale)
            If DrawingCursor Then
                px = pX0
                py = pY0
            End If
            CirDia = 0.15
            If oil.UnitSystem = 0 Then
                CirDia = 0.5
            End If
            CirDia *= 0.5
            CirDia *= Boring.SymbolScale
            sd = CInt(Math.Max(CirDia * graph.XScale, 2))

            Dia = sd
            Dim Rb As Brush = New SolidBrush(Circlecolor)
            Dim Bb As Brush = New SolidBrush(fillColor)
            Dim Ri As Pen = New System.Drawing.Pen(Circlecolor)
            td = CInt(Math.Max(sd * 1.5, sd + 1))
            Dia *= 2
            Dim pLeft = px - sd
            Dim pTop = py - sd
            g.DrawLine(Ri, px - td, py, px + td, py)
            g.DrawLine(Ri, px, py - td, px, py + td)

            g.DrawEllipse(Ri, px - sd, py - sd, Dia, Dia)
            Me.PlanSymbol.Path.Reset()
            Me.PlanSymbol.Path.AddEllipse(px - sd, py - sd, Dia, Dia)
            Me.PlanSymbol.Path.CloseFigure()
            If Me.PlanSymbol.IsEnabled Then
                Dim PenCursor As Pen = New Pen(Color.Cyan, 2)
                g.DrawPath(PenCursor, Me.PlanSymbol.Path)
            End If
            Dim ba = Math.Min(Dia, 26)
            If ba > 2 Then
                Dim fnt As New Font("Times New Roman", Dia, FontStyle.Regular)
                g.DrawString(Me.Name, fnt, Rb, CSng(px + 3), CSng(py - Dia - ba))
            End If

        End Sub
        ''' <summary>
        ''' Outline circle crossed by diagonal lines instead of a plus, with the same placement,
        ''' sizing and path handling as the other styles.
        ''' </summary>
        Public Sub DrawPlanCircleNoFillX(ByRef g As Graphics,
                                         ByRef fillColor As Color,
                                         ByRef Circlecolor As Color,
                                         ByRef graph As GraphDrawing2.GraphSettings,
                                         ByRef pX0 As Integer,
                                         ByRef pY0 As Integer,
                                         ByRef oil As ProjectInfoHelper.ProjectInfo2,
                                         ByVal DrawingCursor As Boolean)
            Dim CirDia As Double
            Dim px, py, Dia, td, sd As Integer
            px = CInt(pX0 + (Me.X - graph.Xmin) * graph.XScale)
            py = CInt(pY0 + (graph.Ymax - Me.Y) * graph.YScale)
            If DrawingCursor Then
                px = pX0
                py = pY0
            End If
            CirDia = 0.15
            If oil.UnitSystem = 0 Then
                CirDia = 0.5
            End If
            CirDia *= 0.5
            CirDia *= Boring.SymbolScale
            sd = CInt(Math.Max(CirDia * graph.XScale, 2))
            Dia = sd
            Dim Rb As Brush = New SolidBrush(Circlecolor)
            Dim Bb As Brush = New SolidBrush(fillColor)
            Dim Ri As Pen = New System.Drawing.Pen(Circlecolor)
            td = CInt(Math.Max(sd * 1.5, sd + 1))
            ' Scaling by 0.707, close to one over the square root of 2, makes the diagonal arms as
            ' long as the straight arms of the plus styles. For example, td 22 becomes 16.
            td = CInt(td * 0.707)
            Dia *= 2
            Dim pLeft = px - sd
            Dim pTop = py - sd
            g.DrawLine(Ri, px - td, py - td, px + td, py + td)
            g.DrawLine(Ri, px + td, py - td, px - td, py + td)

            g.DrawEllipse(Ri, px - sd, py - sd, Dia, Dia)
            Me.PlanSymbol.Path.Reset()
            Me.PlanSymbol.Path.AddEllipse(px - sd, py - sd, Dia, Dia)
            Me.PlanSymbol.Path.CloseFigure()
            If Me.PlanSymbol.IsEnabled Then
                Dim PenCursor As Pen = New Pen(Color.Cyan, 2)
                g.DrawPath(PenCursor, Me.PlanSymbol.Path)
            End If
            Dim ba = Math.Min(Dia, 26)
            If ba > 2 Then
                Dim fnt As New Font("Tahoma", Dia, FontStyle.Regular)
                g.DrawString(Me.Name, fnt, Rb, CSng(px + 3), CSng(py - Dia - ba))
            End If

        End Sub
        ''' <summary>
        ''' Like DrawPlanCircleNoFillX, but with four filled wedges turned by 45 degrees. The circle
        ''' color fills the bottom and top wedges and the fill color the left and right ones, so the
        ''' diagonal lines run along the wedge borders.
        ''' </summary>
        Public Sub DrawPlanCircleFillDiagX(ByRef g As Graphics,
                                         ByRef fillColor As Color,
                                         ByRef Circlecolor As Color,
                                         ByRef graph As GraphDrawing2.GraphSettings,
                                         ByRef pX0 As Integer,
                                         ByRef pY0 As Integer,
                                         ByRef oil As ProjectInfoHelper.ProjectInfo2,
                                         ByVal DrawingCursor As Boolean)
            Dim CirDia As Double
            Dim px, py, Dia, td, sd As Integer
            px = CInt(pX0 + (Me.X - graph.Xmin) * graph.XScale)
            py = CInt(pY0 + (graph.Ymax - Me.Y) * graph.YScale)
            If DrawingCursor Then
                px = pX0
                py = pY0
            End If

            CirDia = 0.15
            If oil.UnitSystem = 0 Then
                CirDia = 0.5
            End If
            CirDia *= 0.5
            CirDia *= Boring.SymbolScale
            sd = CInt(Math.Max(CirDia * graph.XScale, 2))
            Dia = sd
            Dim Rb As Brush = New SolidBrush(Circlecolor)
            Dim Bb As Brush = New SolidBrush(fillColor)
            Dim Ri As Pen = New System.Drawing.Pen(Circlecolor)
            td = CInt(Math.Max(sd * 1.5, sd + 1))
            td = CInt(td * 0.707)

            Dia *= 2
            Dim pLeft = px - sd
            Dim pTop = py - sd
            g.FillPie(Rb, pLeft, pTop, Dia, Dia, 45, 90)
            g.FillPie(Bb, pLeft, pTop, Dia, Dia, 135, 90)
            g.FillPie(Rb, pLeft, pTop, Dia, Dia, 225, 90)
            g.FillPie(Bb, pLeft, pTop, Dia, Dia, 315, 90)


            g.DrawLine(Ri, px - td, py - td, px + td, py + td)
            g.DrawLine(Ri, px + td, py - td, px - td, py + td)

            g.DrawEllipse(Ri, px - sd, py - sd, Dia, Dia)
            Me.PlanSymbol.Path.Reset()
            Me.PlanSymbol.Path.AddEllipse(px - sd, py - sd, Dia, Dia)
            Me.PlanSymbol.Path.CloseFigure()
            If Me.PlanSymbol.IsEnabled Then
                Dim PenCursor As Pen = New Pen(Color.Cyan, 2)
                g.DrawPath(PenCursor, Me.PlanSymbol.Path)
            End If
            Dim ba = Math.Min(Dia, 26)
            If ba > 2 Then
                Dim fnt As New Font("Calibri", Dia, FontStyle.Regular)
                g.DrawString(Me.Name, fnt, Rb, CSng(px + 3), CSng(py - Dia - ba))
            End If

        End Sub
        ''' <summary>
        ''' Overload without cursor mode: every boring is drawn at its own position.
        ''' </summary>
        Public Shared Sub DrawPlanBorings(ByRef borings As List(Of Boring),
                                          ByRef gr As Graphics,
                                          ByRef graph As GraphDrawing2.GraphSettings,
                                          ByRef x0 As Integer,
                                          ByRef y0 As Integer,
                                          ByRef flag As Boolean,
                                          ByRef unused As Integer,
                                          ByRef info As ProjectInfoHelper.ProjectInfo2)
            For Ia As Integer = 0 To (borings.Count - 1)
                borings(Ia).DrawPlan(gr, graph, x0, y0, info, False)
            Next
        End Sub
        ''' <summary>
        ''' Draws only the borings whose indices appear in indices, in that order; each index must
        ''' be valid for borings.
        ''' </summary>
        Public Shared Sub DrawPlanBorings(ByRef borings As List(Of Boring),
                                          ByRef gr As Graphics,
                                          ByRef graph As GraphDrawing2.GraphSettings,
                                          ByRef x0 As Integer,
                                          ByRef y0 As Integer,
                                          ByRef flag As Boolean,
                                          ByRef unused As Integer,
                                          ByRef info As ProjectInfoHelper.ProjectInfo2,
                                          ByRef indices As List(Of Integer))
            For Each j As Integer In indices
                borings(j).DrawPlan(gr, graph, x0, y0, info, False)
            Next
        End Sub

        ''' <summary>
        ''' Case-insensitive exact name search that returns the first matching index. Nothing
        ''' entries and unnamed borings are skipped, and the result is -1 when nothing matches or
        ''' the list is empty.
        ''' </summary>
        Public Shared Function ReturnIndexFromName(ByRef borings As List(Of Boring),
                                                     ByRef boringName As String) As Integer
            If borings.Count = 0 Then
                ReturnIndexFromName = -1
            Else
                For ia As Integer = 0 To borings.Count - 1
                    If borings(ia) IsNot Nothing Then
                        If borings(ia).Name IsNot Nothing Then
                            If borings(ia).Name.ToLower = boringName.ToLower Then
                                Return ia
                            End If
                        End If
                    End If
                Next
                Return -1
            End If
        End Function


        ''' <summary>
        ''' Returns the first boring whose DataBaseID equals databaseId, or -1; list entries must
        ''' not be Nothing. Borings that were never given an ID hold -1, so searching for -1 returns
        ''' the first of them.
        ''' </summary>
        Public Shared Function ReturnIndexBasedOnDatabaseID(ByRef borings As List(Of Boring),
                                             ByRef databaseId As Integer) As Integer
            If borings.Count = 0 Then
                ReturnIndexBasedOnDatabaseID = -1
            Else
                For ia As Integer = 0 To (borings.Count - 1)
                    If borings(ia).DataBaseID = databaseId Then
                        Return ia
                    End If
                Next
                Return -1
            End If
        End Function

        ''' <summary>
        ''' Same first-match search over this boring's samplers, giving -1 when none matches.
        ''' </summary>
        Public Function ReturnSampleIdexOnDatabaseID(ByRef databaseId As Integer) As Integer
            If Me.Samplers.Count = 0 Then
                ReturnSampleIdexOnDatabaseID = -1
            Else
                For ia As Integer = 0 To (Me.Samplers.Count - 1)
                    If Me.Samplers(ia).DataBaseID = databaseId Then
                        Return ia
                    End If
                Next
                Return -1
            End If
        End Function

#Region "DB REMARKS"
        ''' <summary>
        ''' Database IDs of the geological units in list order, duplicates kept; the list is empty
        ''' when there are no units.
        ''' </summary>
        Public Function ReturnListOfDBGeoUnits() As List(Of Integer)
            ReturnListOfDBGeoUnits = New List(Of Integer)
            For Each ab As GeologyModule.GeologicalUnit In Me.GeologicalUnits
                ReturnListOfDBGeoUnits.Add(ab.DataBaseID)
            Next
        End Function
        ''' <summary>
        ''' Collects the IDs of the notes held inside the geological units; the boring's own Remarks
        ''' are listed by ReturnListOfDBremarks instead.
        ''' </summary>
        Public Function ReturnListOfDBGeoNotes() As List(Of Integer)
            ReturnListOfDBGeoNotes = New List(Of Integer)
            For Each ab As GeologyModule.GeologicalUnit In Me.GeologicalUnits
                For Each ba As GeologyModule.GeoNote In ab.Notes
                    ReturnListOfDBGeoNotes.Add(ba.DataBaseID)
                Next
            Next
        End Function

        ''' <summary>
        ''' Index of the first geological unit with that database ID, or -1.
        ''' </summary>
        Public Function ReturnIndexOfGeoUnitFromDBindex(ByRef databaseId As Integer) As Integer
            If Me.GeologicalUnits.Count = 0 Then
                ReturnIndexOfGeoUnitFromDBindex = -1
            Else
                For ia As Integer = 0 To (Me.GeologicalUnits.Count - 1)
                    If Me.GeologicalUnits(ia).DataBaseID = databaseId Then
                        Return ia
                    End If
                Next
                Return -1
            End If
        End Function

        ''' <summary>
        ''' Database IDs of the boring-level remarks, in list order.
        ''' </summary>
        Public Function ReturnListOfDBremarks() As List(Of Integer)
            ReturnListOfDBremarks = New List(Of Integer)
            For Each ab As GeologyModule.GeoNote In Me.Remarks
                ReturnListOfDBremarks.Add(ab.DataBaseID)
            Next
        End Function

        ''' <summary>
        ''' Index of the first boring-level remark with that database ID, or -1.
        ''' </summary>
        Public Function ReturnRemarkIndexFromDBid(ByRef databaseId As Integer) As Integer
            If Me.Remarks.Count = 0 Then
                ReturnRemarkIndexFromDBid = -1
            Else
                For ia As Integer = 0 To (Me.Remarks.Count - 1)
                    If Me.Remarks(ia).DataBaseID = databaseId Then
                        Return ia
                    End If
                Next
                Return -1
            End If
        End Function

#End Region
        ''' <summary>
        ''' Collects every sampler's Type, then GeometryHelpers.ListRemoveDuplicates removes the
        ''' repeats.
        ''' </summary>
        Public Function ReturnListOfSamplerTypes() As List(Of Integer)
            ReturnListOfSamplerTypes = New List(Of Integer)
            For Each ab As SoilSampleModule.SoilSample In Me.Samplers
                ReturnListOfSamplerTypes.Add(ab.Type)

            Next
            GeometryHelpers.ListRemoveDuplicates(ReturnListOfSamplerTypes)
        End Function

        ''' <summary>
        ''' Uses the stored TotalDepth when it is set and not negative. Otherwise the depth runs
        ''' from the first real layer's top to a fixed margin below the last layer's top: 10 in unit
        ''' system 0, 2 in other systems. Example: tops 88 and 70 in unit system 0 give 88 - (70 -
        ''' 10) = 28. This fallback needs at least one real layer.
        ''' </summary>
        Public Function ReturnTotalDepth(ByRef info As ProjectInfoHelper.ProjectInfo2) As Double
            If Me.TotalDepth IsNot Nothing Then
                If Not Me.TotalDepth < 0 Then
                    Return CDbl(Me.TotalDepth)
                End If
            End If
            Dim dMinDepth As Integer = 10
            If info.UnitSystem > 0 Then
                dMinDepth = 2
            End If
            Dim bz As Double = Me.Layers(1).EL
            Dim iLastIndex As Integer = Me.Layers.Count - 1
            Dim dLastLayerElevationTD As Double = Me.Layers(iLastIndex).EL - dMinDepth
            Return bz - dLastLayerElevationTD
        End Function
        ''' <summary>
        ''' Returns the first boring whose TAG equals tagText exactly, with case mattering. Returns
        ''' Nothing for a Nothing list or an empty tag. It also returns Nothing when no tag matches,
        ''' because the function then ends without a Return.
        ''' </summary>
        Public Shared Function ReturnFromTag(ByRef borings As List(Of Boring),
                                ByRef tagText As String) As Boring
            If borings Is Nothing Then
                Return Nothing
            ElseIf tagText = "" Then
                Return Nothing
            Else
                For Each ab As Boring In borings
                    If ab.TAG = tagText Then Return ab
                Next
            End If
        End Function
        ''' <summary>
        ''' Writes this boring as one "Boring" element carrying the ID attribute. The scalar fields
        ''' come first as child elements, then the layers, samplers, geological units, the "Remarks"
        ''' wrapper, the piezometer and the adaptable notes. Every layer is written, including the
        ''' placeholder at index 0, which ReadXML expects. Object fields are written only when they
        ''' are not Nothing.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter,
                                     ByRef ID As String)
            w.WriteStartElement("Boring")
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("Name", Me.Name)
            w.WriteElementString("BackColor", Me.BackColor.ToArgb)
            w.WriteElementString("CheckedBy", Me.CheckedBy)
            w.WriteElementString("Contractor", Me.Contractor)
            w.WriteElementString("DataBaseID", Me.DataBaseID)
            If Me.DateCompleted IsNot Nothing Then
                ' Dates are stored as OLE Automation day numbers, and ReadXML turns them back with
                ' DateTime.FromOADate. The field is Object, so ToOADate is bound at run time and
                ' needs a DateTime in the field.
                w.WriteElementString("DateCompleted", Me.DateCompleted.ToOAdate)
            End If
            If Me.DateStarted IsNot Nothing Then
                w.WriteElementString("DateStarted", Me.DateStarted.ToOAdate)
            End If
            w.WriteElementString("DrillMethod", Me.DrillMethod)
            w.WriteElementString("FrontColor", Me.FrontColor.ToArgb)
            w.WriteElementString("HoleSize", Me.HoleSize)
            w.WriteElementString("Latitude", Me.Latitude)
            w.WriteElementString("Longitude", Me.Longitude)
            w.WriteElementString("LoggedBy", Me.LoggedBy)
            w.WriteElementString("Notes", Me.Notes)
            w.WriteElementString("ProjectID", Me.ProjectID)
            w.WriteElementString("SPTindex", Me.SPTindex)
            w.WriteElementString("Style", Me.Style)
            If Me.TotalDepth IsNot Nothing Then
                w.WriteElementString("TotalDepth", Me.TotalDepth)
            End If
            w.WriteElementString("X", Me.X)
            w.WriteElementString("Y", Me.Y)
            w.WriteElementString("Z", Me.Z)

            w.WriteElementString("TemplateTag", Me.TemplateTag)
            If Me.DepthWaterTable IsNot Nothing Then
                w.WriteElementString("DepthWaterTable", Me.DepthWaterTable)
            End If
            If Me.DepthStartWaterTable IsNot Nothing Then
                w.WriteElementString("DepthStartWaterTable", Me.DepthStartWaterTable)
            End If
            If Me.ExtraData IsNot Nothing Then
                w.WriteElementString("ExplorationBoringTypeIndex", Me.ExtraData)
            End If
            If Me.SPT_TYPE IsNot Nothing Then
                w.WriteElementString("SPT_TYPE_Index", Me.SPT_TYPE)
            End If
            If Me.FigureName IsNot Nothing Then
                w.WriteElementString("FigureName", Me.FigureName)
            End If
            ' The loop index is passed to each layer as its ID.
            For iEach = 0 To Layers.Count - 1
                Me.Layers(iEach).WriteToXML(w, iEach)
            Next iEach
            Dim index = -1
            For Each wa In Me.Samplers
                index = index + 1
                wa.WriteToXML(w, index)
            Next wa

            index = -1
            For Each wa In Me.GeologicalUnits
                wa.WriteToXML(w, index)
            Next


            index = -1
            ' The wrapper is written even when there are no remarks, and both readers look for
            ' "GeoNote" children inside it.
            w.WriteStartElement("Remarks")
            w.WriteStartAttribute("ID", "")
            For Each wa In Remarks
                index = index + 1
                wa.WriteToXML(w, index)
            Next wa
            w.WriteEndElement()

            ' The Object field is cast to PiezometerInstall, so any other type stored there throws
            ' here.
            If Me.Piezometer IsNot Nothing Then
                CType(Me.Piezometer, PiezometerFormats.PiezometerInstall).WriteToXML(w, "PiezometerInstall")
            End If

            index = -1
            For Each ab As NoteModule.AdaptableNote In Me.AdaptableNotes
                index = index + 1
                ab.WriteToXML(w, index)
            Next

            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Writes a "BoringList" wrapper holding IntegerCount, followed by each boring with its
        ''' list index as ID. IntegerCount is the last index (Count - 1), not the count. A Nothing
        ''' entry is replaced in the caller's list by a new default boring before it is written, so
        ''' this call can change the list.
        ''' </summary>
        Public Shared Sub WriteBoringsToXML(ByRef w As Xml.XmlWriter,
                                            ByRef borings As List(Of Boring),
                                            ByRef listId As String)
            w.WriteStartElement("BoringList")
            w.WriteAttributeString("ID", listId)
            Dim Nboring As Integer = borings.Count - 1
            w.WriteElementString("IntegerCount", Nboring)
            For Ia = 0 To Nboring
                If borings(Ia) Is Nothing Then borings(Ia) = New Boring(False, False)
                borings(Ia).WriteToXML(w, Ia)
            Next
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Empties the list and adds one boring per "Boring" child in document order. No
        ''' placeholder boring is inserted, so the list mirrors the file as WriteBoringsToXML wrote
        ''' it. Neither IntegerCount nor the ID attribute sets the list's size or order. A "Boring"
        ''' without an ID attribute throws a NullReferenceException.
        ''' </summary>
        Public Shared Sub ReadBoringsFromXML(ByRef node As Xml.XmlNode,
                                             ByRef borings As List(Of Boring))
            borings.Clear()
            For Each Ac As Xml.XmlNode In node.ChildNodes
                Select Case Ac.LocalName
                    Case "IntegerCount"
                        Dim Ncount As Integer = Ac.InnerText
                    Case "Boring"
                        Dim index As Integer = Ac.Attributes("ID").InnerText
                        Dim B2 As New Boring(False, False)
                        B2.ReadXML(Ac.ChildNodes)
                        borings.Add(B2)

                End Select
            Next Ac
        End Sub
        ''' <summary>
        ''' Full reader matching WriteToXML. Layers are taken from the file as written, including
        ''' the placeholder at index 0. Only when the file has no "SoilLayer" at all is a single
        ''' placeholder added, which leaves Nlayers at 0. Conversions from InnerText are implicit,
        ''' so malformed numbers throw.
        ''' </summary>
        Public Sub ReadXML(ByRef nodes As Xml.XmlNodeList)
            Dim ab As Integer
            Layers.Clear()
            Samplers.Clear()
            GeologicalUnits.Clear()
            Me.Remarks.Clear()
            AdaptableNotes.Clear()
            For Each Ac As Xml.XmlNode In nodes
                Select Case Ac.LocalName
                    Case "Name"
                        Name = Ac.InnerText
                    Case "BackColor"
                        ab = Ac.InnerText
                        BackColor = Color.FromArgb(ab)
                    Case "CheckedBy"
                        CheckedBy = Ac.InnerText
                    Case "Contractor"
                        Contractor = Ac.InnerText
                    Case "DataBaseID"
                        DataBaseID = Ac.InnerText
                    Case "DateCompleted"
                        Dim bb As Double = Ac.InnerText
                        DateCompleted = DateTime.FromOADate(bb)
                    Case "DateStarted"
                        Dim bb As Double = Ac.InnerText
                        DateStarted = DateTime.FromOADate(bb)
                    Case "DrillMethod"
                        DrillMethod = Ac.InnerText
                    Case "FrontColor"
                        ab = Ac.InnerText
                        FrontColor = Color.FromArgb(ab)
                    Case "HoleSize"
                        HoleSize = Ac.InnerText
                    Case "Latitude"
                        Latitude = Ac.InnerText
                    Case "Longitude"
                        Longitude = Ac.InnerText
                    Case "LoggedBy"
                        LoggedBy = Ac.InnerText
                    Case "Notes"
                        Notes = Ac.InnerText
                    Case "ProjectID"
                        ProjectID = Ac.InnerText
                    Case "SPTindex"
                        SPTindex = Ac.InnerText
                    Case "Style"
                        Style = Ac.InnerText
                    Case "TotalDepth"
                        TotalDepth = Ac.InnerText
                    Case "X"
                        X = Ac.InnerText
                    Case "Y"
                        Y = Ac.InnerText
                    Case "Z"
                        Z = Ac.InnerText
                    Case "DepthWaterTable"
                        DepthWaterTable = Ac.InnerText
                    Case "DepthStartWaterTable"
                        DepthStartWaterTable = Ac.InnerText
                    Case "TemplateTag"
                        TemplateTag = Ac.InnerText
                    Case "SoilLayer"
                        Dim bw As New SoilLayer
                        bw.ReadXML(Ac.ChildNodes)
                        Layers.Add(bw)
                    Case "SampleObject"
                        Dim bw As SoilSampleModule.SoilSample = New SoilSampleModule.SoilSample
                        bw.ReadFromXML(Ac.ChildNodes)
                        Samplers.Add(bw)
                    Case "GeologicalUnit"
                        Dim bw As New GeologyModule.GeologicalUnit
                        bw.ReadXML(Ac.ChildNodes)
                        GeologicalUnits.Add(bw)
                    Case "Remarks"
                        For Each ap As Xml.XmlNode In Ac.ChildNodes
                            Select Case ap.LocalName
                                Case "GeoNote"
                                    Dim ca As New GeologyModule.GeoNote
                                    ca.ReadXML(ap.ChildNodes)
                                    Me.Remarks.Add(ca)
                            End Select
                        Next
                    Case "ExplorationBoringTypeIndex"
                        Me.ExtraData = Ac.InnerText
                    Case "SPT_TYPE_Index"
                        Me.SPT_TYPE = Ac.InnerText
                    Case "PiezometerInstall"
                        Dim pi As New PiezometerFormats.PiezometerInstall
                        pi.ReadXML(Ac.ChildNodes)
                        Me.Piezometer = pi
                    Case "FigureName"
                        Me.FigureName = Ac.InnerText
                    Case "AdaptableNote"
                        Dim pf As New NoteModule.AdaptableNote
                        pf.ReadFromXML(Ac.ChildNodes)
                        If pf IsNot Nothing Then
                            Me.AdaptableNotes.Add(pf)
                        End If

                End Select
            Next
            If Layers.Count = 0 Then
                Layers.Add(New SoilLayer)
            End If
        End Sub
        ''' <summary>
        ''' Splits thick layers whose soil type has SoilType 1 into pieces no thicker than
        ''' maxThickness; each piece copies the soil index, Ko and OCR. The bottom layer is measured
        ''' down to bottomElevation, every other layer down to the top of the layer below it. A
        ''' maxThickness of 0 or less does nothing, which also keeps the While loop from running
        ''' forever. soilTypes must hold every layer's SoilTypeIndex.
        ''' </summary>
        Public Sub SplitClayLayers(ByRef maxThickness As Double,
                                   ByRef bottomElevation As Double,
                                   ByRef soilTypes As List(Of EarthPressure.SoilLayer2))
            If maxThickness > 0 Then
                Dim la As Integer = Layers.Count - 1
                Dim ElNew = bottomElevation
                Dim ib As Integer
                Dim ia = la
                If soilTypes(Layers(ia).SoilTypeIndex).SoilType = 1 Then
                    If Layers(ia).EL - bottomElevation > maxThickness Then
                        Dim ClayLayer = Layers(ia)
                        ElNew = Math.Round(Layers(ia).EL - maxThickness, 3)
                        ' Appends new tops every maxThickness below the bottom layer's top while
                        ' they stay above bottomElevation; only the first new top is rounded to 3
                        ' decimals. For example, top 70, bottom 55 and max 4 give 66, 62 and 58.
                        While ElNew > bottomElevation
                            Dim ClayCloneLayer As New SoilLayer With {.EL = ElNew, .Ko = ClayLayer.Ko, .OCR = ClayLayer.OCR, .SoilTypeIndex = ClayLayer.SoilTypeIndex}
                            Layers.Add(ClayCloneLayer)
                            ElNew = ElNew - maxThickness
                        End While


                    End If
                End If
                ' Walks upward from the second-lowest layer. Inserts below the current index never
                ' shift layers still to be visited, and Layers(ib + 1) in the first pass is the
                ' original bottom layer, not one of the pieces appended above.
                If la > 1 Then
                    For ib = (la - 1) To 1 Step -1
                        If soilTypes(Layers(ib).SoilTypeIndex).SoilType = 1 Then
                            ElNew = Layers(ib + 1).EL
                            If Layers(ib).EL - ElNew > maxThickness Then
                                Dim ClayLayer = Layers(ib)
                                ' bc is the number of equal pieces and bd their thickness: a layer
                                ' 10 thick with max 4 gives Int(2.5) + 1 = 3 pieces of 3.333. Each
                                ' new layer is inserted at ib + 1, so the latest one lands
                                ' directly under layer ib and the tops stay in descending order.
                                Dim bc = CInt(Int((Layers(ib).EL - ElNew) / maxThickness) + 1)
                                Dim bd As Double = (Layers(ib).EL - ElNew) / bc
                                ElNew = ElNew
                                For i As Integer = 0 To bc - 1
                                    ElNew = ElNew + bd
                                    Dim ClayCloneLayer As New SoilLayer With {.EL = ElNew, .Ko = ClayLayer.Ko, .OCR = ClayLayer.OCR, .SoilTypeIndex = ClayLayer.SoilTypeIndex}
                                    Layers.Insert(ib + 1, ClayCloneLayer)

                                Next
                            End If
                        End If
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Maps a type index to its short code; indices outside 0 to 11 give an empty string. Index
        ''' 6 returns "Auger" in mixed case, while GetAllExplorationBoringTypeCodes lists "AUGER".
        ''' Both map back to 6, because GetExplorationBoringTypeFromCode upper-cases its input.
        ''' </summary>
        Public Function GetExplorationBoringTypeCode(typeIndex As Integer) As String
            'Exploration Boring String Code from Index/This can be used as a ComboBox-like function

            Select Case typeIndex
                Case 0 : Return "UH"
                Case 1 : Return "LH"
                Case 2 : Return "BH"
                Case 3 : Return "GM"
                Case 4 : Return "PCPT"
                Case 5 : Return "TB"
                Case 6 : Return "Auger"
                Case 7 : Return "HDB"
                Case 8 : Return "MDB"
                Case 9 : Return "WB"
                Case 10 : Return "VST"
                Case 11 : Return "MC"
                Case Else : Return ""
            End Select

        End Function
        ''' <summary>
        ''' Description for each index. Indices 1 and 3 share the same text, so a description alone
        ''' does not identify one index.
        ''' </summary>
        Public Function GetExplorationBoringTypeDescription(ByVal typeIndex As Integer) As String
            'Exploration Boring String Description from Index/This can be used as a ComboBox-like function

            Select Case typeIndex
                Case 0 : Return "Under-reamed Holes"
                Case 1 : Return "Large Holes (with Auger)"
                Case 2 : Return "Borehole (BH)"
                Case 3 : Return "Large Holes (with Auger)"
                Case 4 : Return "Piezocone Penetration Testing"
                Case 5 : Return "Test Boring"
                Case 6 : Return "Auger"
                Case 7 : Return "Hand Dug BH"
                Case 8 : Return "Machine Dug BH"
                Case 9 : Return "WaterBoring"
                Case 10 : Return "Vane Shear Test"
                Case 11 : Return "MC"
                Case Else : Return ""
            End Select

        End Function
        ''' <summary>
        ''' Reverse of GetExplorationBoringTypeCode after trimming and upper-casing, so " bh " gives
        ''' 2. Unknown codes give -1, and a Nothing code throws.
        ''' </summary>
        Public Function GetExplorationBoringTypeFromCode(code As String) As Integer
            'Exploration Boring Index from String Code/This can be used as a ComboBox-like function
            Dim key As String = code.Trim.ToUpper()
            Select Case key
                Case "UH" : Return 0
                Case "LH" : Return 1
                Case "BH" : Return 2
                Case "GM" : Return 3
                Case "PCPT" : Return 4
                Case "TB" : Return 5
                Case "AUGER" : Return 6
                Case "HDB" : Return 7
                Case "MDB" : Return 8
                Case "WB" : Return 9
                Case "VST" : Return 10
                Case "MC" : Return 11

                Case Else : Return -1
            End Select
        End Function

        ''' <summary>
        ''' True for any code that GetExplorationBoringTypeFromCode recognises, in any letter case
        ''' and with surrounding spaces.
        ''' </summary>
        Public Function IsValidExplorationBoringTypeCode(code As String) As Boolean
            Return (Me.GetExplorationBoringTypeFromCode(code) <> -1)
        End Function

        ''' <summary>
        ''' Codes in index order, all in upper case; a code's position in the list equals its type
        ''' index.
        ''' </summary>
        Public Function GetAllExplorationBoringTypeCodes() As List(Of String)
            Return New List(Of String) From {
            "UH", "LH", "BH", "GM", "PCPT", "TB", "AUGER", "HDB", "MDB", "WB", "VST", "MC"
        }
        End Function
        ''' <summary>
        ''' Maps index to description for 0 to 11; the fixed upper bound has to match the Select
        ''' Case tables above.
        ''' </summary>
        Public Function GetAllExplorationBoringTypes() As Dictionary(Of Integer, String)
            Dim dct As New Dictionary(Of Integer, String)
            For i As Integer = 0 To 11
                dct.Add(i, GetExplorationBoringTypeDescription(i))
            Next
            Return dct
        End Function
        ''' <summary>
        ''' One row per index from 0 to 11, with columns Index, Code and Description filled from the
        ''' two lookup functions.
        ''' </summary>
        Public Function GetExplorationBoringTypesAsDataTable() As System.Data.DataTable
            Dim dt As New DataTable()
            dt.Columns.Add("Index", GetType(Integer))
            dt.Columns.Add("Code", GetType(String))
            dt.Columns.Add("Description", GetType(String))

            For i As Integer = 0 To 11
                dt.Rows.Add(i, GetExplorationBoringTypeCode(i), GetExplorationBoringTypeDescription(i))
            Next

            Return dt

        End Function
        ''' <summary>
        ''' Joins the code and description. An unknown index leaves both parts empty, giving just
        ''' the prefix and the dash.
        ''' </summary>
        Public Function GetExplorationBoringTypeInfo(typeIndex As Integer) As String
            Return $"Boring Type: {GetExplorationBoringTypeCode(typeIndex)} - {GetExplorationBoringTypeDescription(typeIndex)}"
        End Function
        ''' <summary>
        ''' Case-insensitive substring search over the descriptions, returning each index with its
        ''' original description. An empty or blank search text matches all 12 entries, and
        ''' searching for "large holes" returns both 1 and 3.
        ''' </summary>
        Public Function FindExplorationBoringTypesByDescription(searchText As String) As List(Of KeyValuePair(Of Integer, String))
            Dim results As New List(Of KeyValuePair(Of Integer, String))
            Dim search As String = searchText.Trim.ToLower()

            For i As Integer = 0 To 11
                Dim desc As String = GetExplorationBoringTypeDescription(i).ToLower()
                If desc.Contains(search) Then
                    results.Add(New KeyValuePair(Of Integer, String)(i, GetExplorationBoringTypeDescription(i)))
                End If
            Next

            Return results

        End Function

        ''' <summary>
        ''' Top elevation of the last layer, or defaultElevation when there are no layers. With only
        ''' the placeholder, this is the placeholder's EL.
        ''' </summary>
        Public Function ReturnBottomElevation(ByRef defaultElevation As Double) As Double
            If Me.Layers Is Nothing Then
                Return defaultElevation
            ElseIf Me.Layers.Count <= 0 Then
                Return defaultElevation
            Else
                Dim ia As Integer = Me.Layers.Count - 1
                ReturnBottomElevation = Me.Layers(ia).EL
            End If
        End Function
        ''' <summary>
        ''' Indices of the borings whose name contains namePart, ignoring case. A missing or empty
        ''' borings list gives Nothing rather than an empty list, so callers must test for Nothing.
        ''' A boring whose Name is Nothing throws.
        ''' </summary>
        Public Shared Function ReturnIndexFromNameMatch(ByRef borings As List(Of Boring),
                                                        ByRef namePart As String) As List(Of Integer)
            If borings Is Nothing Then
                ReturnIndexFromNameMatch = Nothing
            ElseIf borings.Count <= 0 Then
                ReturnIndexFromNameMatch = Nothing
            Else
                ReturnIndexFromNameMatch = New List(Of Integer)
                For ia As Integer = 0 To (borings.Count - 1)
                    If borings(ia).Name.ToLower.Contains(namePart.ToLower) Then
                        ReturnIndexFromNameMatch.Add(ia)
                    End If
                Next
            End If

        End Function

        ''' <summary>
        ''' Top of the first real layer, falling back to Z when Layers is Nothing or empty.
        ''' </summary>
        Public Function TopElevation() As Double
            If Me.Layers Is Nothing Then
                TopElevation = Me.Z
            ElseIf Me.Layers.Count <= 0 Then
                TopElevation = Me.Z
            Else
                TopElevation = Me.Layers(1).EL
            End If
        End Function

        ''' <summary>
        ''' Builds a descending list of distinct elevations from 0.5 below the surface down to
        ''' surfaceElevation - searchDepth. Each layer lying wholly inside that range adds its top
        ''' and bottom, its middle when thicker than 1, and points at 10% and 86% of its thickness
        ''' when thicker than 6. Example: surface 100, depth 20 and a layer from 95 to 85 give 99.5,
        ''' 95, 94, 90, 86.4, 85, 80. If anything fails, the result is only the start and bottom
        ''' elevations.
        ''' </summary>
        Public Function GenerateLayerAwareSearchElevations(surfaceElevation As Double, searchDepth As Double) As List(Of Double)
            Dim elevations As New List(Of Double)

            Try
                Dim bottomLimit = surfaceElevation - searchDepth
                Dim startElevation = surfaceElevation - 0.5

                elevations.Add(startElevation)

                For j As Integer = 0 To (Layers.Count - 1)
                    ' An error while handling one layer is swallowed, so the remaining layers
                    ' still add their points.
                    Try
                        Dim layerTop = Layers(j).EL
                        Dim layerBottom As Double
                        If j < (Layers.Count - 1) Then
                            layerBottom = Layers(j + 1).EL
                        Else
                            ' The last layer has no layer below it, so its bottom is the lower of
                            ' the search bottom and 8.5 below its own top.
                            layerBottom = Math.Min(bottomLimit, layerTop - 8.5)
                        End If
                        ' A layer that reaches above the start elevation or below the search
                        ' bottom is skipped completely, even the part of it that lies in range.
                        If layerTop <= startElevation AndAlso layerBottom >= bottomLimit Then
                            Dim segmentTop = Math.Min(layerTop, startElevation)
                            Dim segmentBottom = Math.Max(layerBottom, bottomLimit)
                            Dim thickness = segmentTop - segmentBottom
                            If layerTop <= startElevation AndAlso layerTop >= bottomLimit Then
                                If Not elevations.Contains(layerTop) Then elevations.Add(layerTop)
                            End If
                            If thickness > 1 Then

                                Dim middle = (segmentTop + segmentBottom) / 2
                                If Not elevations.Contains(middle) Then elevations.Add(middle)
                                If thickness > 6 Then
                                    Dim upper = segmentTop - thickness * 0.1
                                    Dim lower = segmentTop - thickness * 0.86

                                    If Not elevations.Contains(upper) Then elevations.Add(upper)
                                    If Not elevations.Contains(lower) Then elevations.Add(lower)
                                End If
                            End If

                            If layerBottom <= startElevation AndAlso layerBottom >= bottomLimit Then
                                If Not elevations.Contains(layerBottom) Then elevations.Add(layerBottom)
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                Next
                If Not elevations.Contains(bottomLimit) Then elevations.Add(bottomLimit)
                ' Sorted from highest to lowest. Duplicates are then dropped by exact value, so
                ' two floating values that differ only slightly both remain.
                elevations.Sort(Function(first, second) second.CompareTo(first))

                Dim uniqueZ As New List(Of Double)
                For Each value In elevations
                    If Not uniqueZ.Contains(value) Then uniqueZ.Add(value)
                Next
                Return uniqueZ
            Catch ex As Exception
                elevations.Clear()
                elevations.Add(surfaceElevation - 0.5)
                elevations.Add(surfaceElevation - searchDepth)
                Return elevations
            End Try
        End Function


        ''' <summary>
        ''' Gives each repeated soil type its own copy. When a later layer uses the same soil index
        ''' as an earlier one, the later layer is pointed at a new clone of that soil type. The
        ''' clone gets a fresh tag and its name plus "-" and the list count taken before it is
        ''' added. Example: 5 soil types and layer indices 2, 3, 2 become 2, 3, 5, with the new type
        ''' named after type 2 plus "-5". Nothing happens with fewer than two real layers.
        ''' </summary>
        Public Sub ExplodeBoringLayers(ByRef soilTypes As List(Of EarthPressure.SoilLayer2))
            If Layers.Count > 2 Then
                Dim qu As New List(Of Integer)
                For i = 1 To (Layers.Count - 2)
                    Dim u = Layers(i).SoilTypeIndex
                    For i2 = i + 1 To (Layers.Count - 1)
                        Dim u2 = Layers(i2).SoilTypeIndex
                        If u2 = u Then
                            Dim nb As New EarthPressure.SoilLayer2(False)
                            nb = soilTypes(u2).Clone(False, False)
                            nb.TAG = EarthPressure.SoilLayer2.GetNextTag()
                            nb.Name = nb.Name & "-" & CStr(soilTypes.Count)
                            soilTypes.Add(nb)
                            Layers(i2).SoilTypeIndex = soilTypes.Count - 1
                        End If
                    Next
                Next
            End If
        End Sub
    End Class


    ''' <summary>
    ''' One layer of a boring. EL is the layer's top elevation, SoilTypeIndex points into the shared
    ''' soil-type list, and OCR and Ko are values for this layer only.
    ''' </summary>
    Public Class SoilLayer
        Public EL As Double
        Public SoilTypeIndex As Integer
        Public OCR As Double
        Public Ko As Double

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Copies all four fields into S2, creating S2 when it is Nothing; S2 is ByRef, so the
        ''' caller's variable then holds the new layer.
        ''' </summary>
        Public Sub Copy(ByRef S2 As SoilLayer)
            If S2 Is Nothing Then S2 = New SoilLayer
            S2.EL = Me.EL
            S2.SoilTypeIndex = Me.SoilTypeIndex
            S2.Ko = Me.Ko
            S2.OCR = Me.OCR

        End Sub
        ''' <summary>
        ''' Writes a "SoilLayer" element with children EL, Soil, OCR and Ko, the names ReadXML looks
        ''' for; the soil index is stored under "Soil".
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement("SoilLayer")
            w.WriteStartAttribute("ID", ID)
            w.WriteElementString("EL", Me.EL)
            w.WriteElementString("Soil", Me.SoilTypeIndex)
            w.WriteElementString("OCR", Me.OCR)
            w.WriteElementString("Ko", Me.Ko)
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Sets only the fields whose elements are present, so missing ones keep their current
        ''' values; non-numeric text throws.
        ''' </summary>
        Public Sub ReadXML(ByRef Reader As Xml.XmlNodeList)
            For Each A As Xml.XmlNode In Reader
                Select Case A.LocalName
                    Case "EL" : Me.EL = A.InnerText
                    Case "Soil" : Me.SoilTypeIndex = A.InnerText
                    Case "OCR" : Me.OCR = A.InnerText
                    Case "Ko" : Me.Ko = A.InnerText
                End Select
            Next
        End Sub

    End Class

End Module
