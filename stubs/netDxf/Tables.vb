' Replacement for the netDxf drawing-file library (not the real library): layer, line type and
' dimension style table entries, with the members HelixPile calls.
Namespace Global.netDxf.Tables

    Public Class Layer
        Inherits DxfObject
        Public Property Name As String
        Public Property Color As New AciColor(7)
        Public Property IsVisible As Boolean = True
        Public Property IsFrozen As Boolean
        Public Property IsLocked As Boolean
        Public Property Lineweight As New Lineweight(-3)
        Public Property LineType As New LineType("Continuous")
        Public Sub New(name As String)
            ' A null or empty name becomes layer 0 in this stub. netDxf's table objects throw for
            ' a null or empty name.
            Me.Name = If(String.IsNullOrEmpty(name), "0", name)
        End Sub
    End Class

    Public Class LineType
        Inherits DxfObject
        Public Property Name As String
        Public Sub New(name As String)
            ' A null or empty name becomes ByLayer in this stub, where netDxf throws.
            Me.Name = If(String.IsNullOrEmpty(name), "ByLayer", name)
        End Sub
    End Class

    Public Class DimensionStyle
        Inherits DxfObject
        Public Property Name As String
        Public Sub New(name As String)
            ' This stub keeps any name, even an empty one. netDxf throws for a null or empty style
            ' name.
            Me.Name = name
        End Sub
    End Class

End Namespace

Namespace Global.netDxf.Blocks

    ''' <summary>A named group of entities. The model and paper spaces are blocks too.</summary>
    Public Class Block
        Inherits DxfObject
        Public Property Name As String
        Public ReadOnly Property Entities As New List(Of netDxf.Entities.EntityObject)
        ''' <summary>The block's record; its Layout is set for the blocks of model and paper spaces.</summary>
        Public Property Record As New BlockRecord
        Public Sub New(name As String)
            Me.Name = name
        End Sub

        ''' <summary>A deep copy: the entities are cloned and owned by the copy.</summary>
        Public Function Clone() As Block
            Dim b As New Block(Name)
            For Each e In Entities
                Dim c As netDxf.Entities.EntityObject = e.Clone()
                c.Owner = b
                b.Entities.Add(c)
            Next
            Return b
        End Function
    End Class

    Public Class BlockRecord
        Inherits DxfObject
        Public Property Layout As netDxf.Objects.Layout
    End Class

End Namespace

Namespace Global.netDxf.Objects

    Public Class Layout
        Inherits DxfObject
        Public Property Name As String
        Public Property PlotSettings As New PlotSettings
        Public Property Viewport As New netDxf.Entities.Viewport
        ''' <summary>The block that holds the layout's entities.</summary>
        Public Property AssociatedBlock As netDxf.Blocks.Block
        Public ReadOnly Property IsPaperSpace As Boolean
            Get
                Return Not String.Equals(Name, DxfDocument.ModelLayoutName, StringComparison.OrdinalIgnoreCase)
            End Get
        End Property
        Public Sub New(name As String)
            Me.Name = name
            AssociatedBlock = New netDxf.Blocks.Block(If(IsPaperSpace, "*Paper_Space", "*Model_Space"))
            AssociatedBlock.Record.Layout = Me
        End Sub
    End Class

    Public Enum PlotPaperUnits
        Inches = 0
        Milimeters = 1
        Pixels = 2
    End Enum

    Public Class PlotSettings
        Inherits DxfObject
        Public Property PaperSizeName As String = ""
        Public Property PaperSize As New Vector2(210, 297)
        Public Property LeftMargin As Double
        Public Property RightMargin As Double
        Public Property BottomMargin As Double
        Public Property TopMargin As Double
        Public Property PaperUnits As PlotPaperUnits = PlotPaperUnits.Milimeters
    End Class

End Namespace

Namespace Global.netDxf.Collections

    Public Class BlockCollection
        Implements IEnumerable(Of netDxf.Blocks.Block)
        Private ReadOnly items As New List(Of netDxf.Blocks.Block)

        ''' <summary>The block of that name, or Nothing.</summary>
        Default Public ReadOnly Property Item(name As String) As netDxf.Blocks.Block
            Get
                Return items.FirstOrDefault(Function(b) String.Equals(b.Name, name, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property

        ''' <summary>Adds the block; a block with the same name already there throws.</summary>
        Public Function Add(block As netDxf.Blocks.Block) As netDxf.Blocks.Block
            ' This stub throws when the name is already taken. netDxf's block collection returns
            ' the block already stored under that name, as Layouts.Add below does in this stub.
            If Item(block.Name) IsNot Nothing Then Throw New ArgumentException("A block named " & block.Name & " already exists.")
            items.Add(block)
            Return block
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return items.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of netDxf.Blocks.Block) Implements IEnumerable(Of netDxf.Blocks.Block).GetEnumerator
            Return items.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return items.GetEnumerator()
        End Function
    End Class

    Public Class Layouts
        Implements IEnumerable(Of netDxf.Objects.Layout)
        Private ReadOnly items As New List(Of netDxf.Objects.Layout)
        Public Function Find(name As String) As netDxf.Objects.Layout
            Return items.FirstOrDefault(Function(l) String.Equals(l.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>Adds the layout, or returns the one of that name already there.</summary>
        Public Function Add(layout As netDxf.Objects.Layout) As netDxf.Objects.Layout
            Dim known = Find(layout.Name)
            If known IsNot Nothing Then Return known
            items.Add(layout)
            Return layout
        End Function

        ''' <summary>The entities drawn on the named layout.</summary>
        Public Function GetReferences(name As String) As List(Of DxfObject)
            Dim lay = Find(name)
            If lay Is Nothing Then Return New List(Of DxfObject)
            Return lay.AssociatedBlock.Entities.Cast(Of DxfObject)().ToList()
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return items.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of netDxf.Objects.Layout) Implements IEnumerable(Of netDxf.Objects.Layout).GetEnumerator
            Return items.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return items.GetEnumerator()
        End Function
    End Class

End Namespace
