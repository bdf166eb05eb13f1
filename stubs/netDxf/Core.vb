' Replacement for the netDxf drawing-file library (not the real library): only the members that
' HelixPile calls. DxfDocument keeps layers, blocks, layouts and entities in memory, writes them as
' DXF text (DxfWriter.vb) and reads DXF text back (DxfReader.vb) for LINE, LWPOLYLINE, POLYLINE,
' CIRCLE, ARC, TEXT, POINT and INSERT; HATCH, DIMENSION and VIEWPORT are written but not read back.
' No binary DXF, no DWG, no rendering of dimension blocks.
Namespace Global.netDxf

    Public Structure Vector2
        Public Property X As Double
        Public Property Y As Double
        Public Sub New(x As Double, y As Double)
            Me.X = x
            Me.Y = y
        End Sub
    End Structure

    Public Structure Vector3
        Public Property X As Double
        Public Property Y As Double
        Public Property Z As Double
        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub
    End Structure

    ''' <summary>AutoCAD colour index: 0 by block, 256 by layer, 1-255 a colour.</summary>
    Public Class AciColor
        Public Property Index As Short = 256
        Public Sub New()
        End Sub
        Public Sub New(index As Short)
            Me.Index = index
        End Sub
        Public Overrides Function ToString() As String
            If Index = 256 Then Return "ByLayer"
            If Index = 0 Then Return "ByBlock"
            Return Index.ToString(CultureInfo.InvariantCulture)
        End Function
    End Class

    ''' <summary>Line weight in hundredths of a millimetre; -1 by layer.</summary>
    Public Class Lineweight
        Public Property Value As Short = -1
        Public Sub New()
        End Sub
        Public Sub New(value As Short)
            Me.Value = value
        End Sub
    End Class

    ''' <summary>Base of every table entry, block, layout and entity.</summary>
    Public MustInherit Class DxfObject
        Public Property Handle As String
    End Class

    Public Class DocumentViewport
        Public Property ViewCenter As New Vector2(0, 0)
        Public Property ViewHeight As Double = 1
        Public Property ShowGrid As Boolean
    End Class

    Public Class DxfDocument
        Public Const ModelLayoutName As String = "Model"

        Public ReadOnly Property Layers As New List(Of Tables.Layer)
        Public ReadOnly Property Blocks As New Collections.BlockCollection
        Public ReadOnly Property Layouts As New Collections.Layouts
        Public ReadOnly Property Viewport As New DocumentViewport
        Private _activeLayout As String = ModelLayoutName

        Public Sub New()
            Layers.Add(New Tables.Layer("0"))
            Layouts.Add(New Objects.Layout(ModelLayoutName))
        End Sub

        ''' <summary>Name of the layout that AddEntity writes to; setting an unknown name throws.</summary>
        Public Property ActiveLayout As String
            Get
                Return _activeLayout
            End Get
            Set(value As String)
                If Layouts.Find(value) Is Nothing Then Throw New ArgumentException("No layout named " & value)
                _activeLayout = value
            End Set
        End Property

        Public Sub AddEntity(entity As Entities.EntityObject)
            If entity Is Nothing Then Return
            Dim lay As Objects.Layout = Layouts.Find(_activeLayout)
            entity.Owner = lay.AssociatedBlock
            lay.AssociatedBlock.Entities.Add(entity)
            RegisterLayer(entity.Layer)
            If TypeOf entity Is Entities.Insert Then
                Dim ins As Entities.Insert = entity
                If Blocks(ins.Block.Name) Is Nothing Then Blocks.Add(ins.Block)
            End If
        End Sub

        Friend Function RegisterLayer(layer As Tables.Layer) As Tables.Layer
            If layer Is Nothing Then Return Nothing
            For Each l In Layers
                If String.Equals(l.Name, layer.Name, StringComparison.OrdinalIgnoreCase) Then Return l
            Next
            Layers.Add(layer)
            Return layer
        End Function

        ''' <summary>Every entity of every layout, in layout order.</summary>
        Public Function AllEntities() As IEnumerable(Of Entities.EntityObject)
            Dim all As New List(Of Entities.EntityObject)
            For Each lay In Layouts
                all.AddRange(lay.AssociatedBlock.Entities)
            Next
            Return all
        End Function

        Private Function OfType(Of T As Entities.EntityObject)() As IEnumerable(Of T)
            Return AllEntities().OfType(Of T)().ToList()
        End Function

        Public ReadOnly Property Lines As IEnumerable(Of Entities.Line)
            Get
                Return OfType(Of Entities.Line)()
            End Get
        End Property
        Public ReadOnly Property LwPolylines As IEnumerable(Of Entities.LwPolyline)
            Get
                Return OfType(Of Entities.LwPolyline)()
            End Get
        End Property
        Public ReadOnly Property Polylines As IEnumerable(Of Entities.Polyline)
            Get
                Return OfType(Of Entities.Polyline)()
            End Get
        End Property
        Public ReadOnly Property Texts As IEnumerable(Of Entities.Text)
            Get
                Return OfType(Of Entities.Text)()
            End Get
        End Property
        Public ReadOnly Property Points As IEnumerable(Of Entities.Point)
            Get
                Return OfType(Of Entities.Point)()
            End Get
        End Property
        Public ReadOnly Property Circles As IEnumerable(Of Entities.Circle)
            Get
                Return OfType(Of Entities.Circle)()
            End Get
        End Property
        Public ReadOnly Property Arcs As IEnumerable(Of Entities.Arc)
            Get
                Return OfType(Of Entities.Arc)()
            End Get
        End Property
        Public ReadOnly Property Inserts As IEnumerable(Of Entities.Insert)
            Get
                Return OfType(Of Entities.Insert)()
            End Get
        End Property

        ''' <summary>Writes the drawing as DXF text. isBinary is not supported and must be False.</summary>
        Public Sub Save(file As String, Optional isBinary As Boolean = False)
            If isBinary Then Throw New NotSupportedException("Binary DXF is not supported.")
            Using w As New StreamWriter(file, False, New System.Text.UTF8Encoding(False))
                Call New DxfWriter(Me, w).Write()
            End Using
        End Sub

        ''' <summary>Reads a DXF text file; Nothing when the file is missing or is not DXF text.</summary>
        Public Shared Function Load(file As String) As DxfDocument
            If Not IO.File.Exists(file) Then Return Nothing
            Try
                Return New DxfReader(IO.File.ReadAllLines(file)).Read()
            Catch ex As FormatException
                Return Nothing
            End Try
        End Function
    End Class

End Namespace
