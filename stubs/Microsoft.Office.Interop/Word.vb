' Stand-in for Word's interop library (Microsoft.Office.Interop.Word). It is NOT Word nor its
' interop: Office is not on these machines. The report export builds a document through it
' (New Word.Application, Documents.Add, Content, Range.Collapse and InsertFile, Paragraphs, the page fields, SaveAs).
' What it does: keeps the document in memory as paragraphs of plain text (body, header, footer).
' InsertFile puts in a file's text (an RTF file is turned into its plain text), page fields are
' kept as {PAGE} and {NUMPAGES}, and SaveAs/SaveAs2 write the document as a plain UTF-8 text file
' (header, body, footer; a page break as a form feed) under the name given. What it does not do:
' no layout, formatting, tables or real .doc/.docx output; alignment and table settings are kept
' as values only. Application carries the ProgId "Word.Application" so that CreateObject finds it.

Namespace Global.Microsoft.Office.Interop.Word

    Public Enum WdFieldType
        wdFieldPage = 0
        wdFieldNumPages = 1
    End Enum

    Public Enum WdSeekView
        wdSeekMainDocument = 0
        wdSeekCurrentPageHeader = 1
        wdSeekCurrentPageFooter = 2
    End Enum

    Public Enum WdParagraphAlignment
        wdAlignParagraphLeft = 0
        wdAlignParagraphCenter = 1
        wdAlignParagraphRight = 2
    End Enum

    Public Enum WdAutoFitBehavior
        wdAutoFitFixed = 0
        wdAutoFitContent = 1
        wdAutoFitWindow = 2
    End Enum

    Public Enum WdCollapseDirection
        wdCollapseEnd = 0
        wdCollapseStart = 1
    End Enum

    Public Enum WdSaveOptions
        wdDoNotSaveChanges = 0
    End Enum

    Public Enum WdRowHeightRule
        wdRowHeightAuto = 0
        wdRowHeightAtLeast = 1
        wdRowHeightExactly = 2
    End Enum

    <Global.System.Runtime.InteropServices.ProgId("Word.Application")>
    Public Class Application
        Public Property Visible As Boolean
        Public ReadOnly Property Documents As New Documents()

        ''' <summary>The window of the last document added.</summary>
        Public ReadOnly Property ActiveWindow As Window
            Get
                If Documents.Items.Count = 0 Then Return Nothing
                Return Documents.Items.Last().Window
            End Get
        End Property

        ''' <summary>Closes every document; nothing is saved, whatever SaveChanges says.</summary>
        Public Sub Quit(Optional ByVal SaveChanges As Object = Nothing)
            Documents.Items.Clear()
        End Sub
    End Class

    Public Class ApplicationClass
        Inherits Application
    End Class

    Public Class Documents
        Friend ReadOnly Items As New List(Of Document)

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Public Function Add() As Document
            Dim d As New Document()
            Items.Add(d)
            Return d
        End Function
    End Class

    ''' <summary>A story of the document: its paragraphs' text (a page break is a form feed).</summary>
    Friend Class Story
        Public ReadOnly Paragraphs As New List(Of String) From {""}
        Public Alignment As WdParagraphAlignment
    End Class

    Public Class Document
        Friend ReadOnly Body As New Story()
        Friend ReadOnly Header As New Story()
        Friend ReadOnly Footer As New Story()
        Friend ReadOnly Window As Window

        Public Sub New()
            Window = New Window(Me)
        End Sub

        ''' <summary>The whole body.</summary>
        Public Function Range() As Range
            Return New Range(Body, 0, Body.Paragraphs.Count)
        End Function

        Public ReadOnly Property Paragraphs As Paragraphs
            Get
                Return Range().Paragraphs
            End Get
        End Property

        ''' <summary>The whole body, as Range().</summary>
        Public ReadOnly Property Content As Range
            Get
                Return Range()
            End Get
        End Property

        ''' <summary>No tables are kept: inserted files come in as text.</summary>
        Public ReadOnly Property Tables As New Tables()

        ''' <summary>Writes the document as plain text.</summary>
        Public Sub SaveAs(ByVal FileName As Object)
            Dim lines As New List(Of String)
            For Each s In {Header, Body, Footer}
                ' an untouched header or footer (one empty paragraph) is left out
                If s IsNot Body AndAlso s.Paragraphs.Count = 1 AndAlso s.Paragraphs(0) = "" Then Continue For
                lines.AddRange(s.Paragraphs)
            Next
            IO.File.WriteAllLines(CStr(FileName), lines, Text.Encoding.UTF8)
        End Sub

        Public Sub SaveAs2(ByVal FileName As Object)
            SaveAs(FileName)
        End Sub
    End Class

    ''' <summary>A run of whole paragraphs of one story, from Start (inclusive) to End (exclusive).</summary>
    Public Class Range
        Friend ReadOnly Story As Story
        Friend Start, [End] As Integer

        Friend Sub New(ByVal story As Story, ByVal start As Integer, ByVal [end] As Integer)
            Me.Story = story : Me.Start = start : Me.End = [end]
        End Sub

        Public ReadOnly Property Paragraphs As Paragraphs
            Get
                Return New Paragraphs(Me)
            End Get
        End Property

        Public ReadOnly Property Text As String
            Get
                Return String.Join(vbCr, Story.Paragraphs.Skip(Start).Take([End] - Start))
            End Get
        End Property

        ''' <summary>Puts the paragraphs of a file's text in place of this range.</summary>
        Public Sub InsertFile(ByVal FileName As String)
            Dim content = IO.File.ReadAllText(FileName)
            If content.StartsWith("{\rtf") Then
                Using box As New RichTextBox()
                    box.Rtf = content
                    content = box.Text
                End Using
            End If
            Replace(content.Replace(vbCrLf, vbLf).TrimEnd(ControlChars.Lf).Split(ControlChars.Lf))
        End Sub

        ''' <summary>Shrinks the range to its end or its start, where an insert then adds without replacing.</summary>
        Public Sub Collapse(Optional ByVal Direction As Object = WdCollapseDirection.wdCollapseStart)
            If CType(Direction, WdCollapseDirection) = WdCollapseDirection.wdCollapseEnd Then Start = [End] Else [End] = Start
        End Sub

        Public Sub InsertBreak(Optional ByVal Type As Object = Nothing)
            Replace({ControlChars.FormFeed})
        End Sub

        Public Sub InsertAfter(ByVal Text As String)
            Story.Paragraphs([End] - 1) &= Text
        End Sub

        Public Sub Delete()
            Replace({})
        End Sub

        Private Sub Replace(ByVal lines As IEnumerable(Of String))
            Dim items = lines.ToList()
            Story.Paragraphs.RemoveRange(Start, [End] - Start)
            Story.Paragraphs.InsertRange(Start, items)
            [End] = Start + items.Count
            ' a story always holds one paragraph, if empty
            If Story.Paragraphs.Count = 0 Then Story.Paragraphs.Add("")
        End Sub
    End Class

    Public Class Paragraphs
        Private ReadOnly _range As Range

        Friend Sub New(ByVal range As Range)
            _range = range
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _range.End - _range.Start
            End Get
        End Property

        Public ReadOnly Property Last As Paragraph
            Get
                Return New Paragraph(New Range(_range.Story, _range.End - 1, _range.End))
            End Get
        End Property

        Public Property Alignment As WdParagraphAlignment
            Get
                Return _range.Story.Alignment
            End Get
            Set(value As WdParagraphAlignment)
                _range.Story.Alignment = value
            End Set
        End Property

        ''' <summary>Adds an empty paragraph after the range.</summary>
        Public Function Add() As Paragraph
            _range.Story.Paragraphs.Insert(_range.End, "")
            _range.End += 1
            Return Last
        End Function
    End Class

    Public Class Paragraph
        Public ReadOnly Property Range As Range

        Friend Sub New(ByVal range As Range)
            Me.Range = range
        End Sub
    End Class

    Public Class Window
        Public ReadOnly Property ActivePane As Pane

        Friend Sub New(ByVal doc As Document)
            ActivePane = New Pane(doc)
        End Sub

        Public ReadOnly Property Selection As Selection
            Get
                Return ActivePane.Selection
            End Get
        End Property
    End Class

    Public Class Pane
        Public ReadOnly Property View As View
        Public ReadOnly Property Selection As Selection

        Friend Sub New(ByVal doc As Document)
            View = New View(doc)
            Selection = New Selection(View)
        End Sub
    End Class

    ''' <summary>Which story the selection types into: body, header or footer.</summary>
    Public Class View
        Private ReadOnly _doc As Document
        Public Property SeekView As WdSeekView

        Friend Sub New(ByVal doc As Document)
            _doc = doc
        End Sub

        Friend ReadOnly Property Story As Story
            Get
                Select Case SeekView
                    Case WdSeekView.wdSeekCurrentPageHeader : Return _doc.Header
                    Case WdSeekView.wdSeekCurrentPageFooter : Return _doc.Footer
                    Case Else : Return _doc.Body
                End Select
            End Get
        End Property
    End Class

    ''' <summary>The insertion point: the end of the last paragraph of the viewed story.</summary>
    Public Class Selection
        Private ReadOnly _view As View

        Friend Sub New(ByVal view As View)
            _view = view
        End Sub

        Public ReadOnly Property Range As Range
            Get
                Dim s = _view.Story
                Return New Range(s, s.Paragraphs.Count - 1, s.Paragraphs.Count)
            End Get
        End Property

        Public ReadOnly Property Paragraphs As Paragraphs
            Get
                Return Range.Paragraphs
            End Get
        End Property

        Public ReadOnly Property ParagraphFormat As Paragraphs
            Get
                Return Range.Paragraphs
            End Get
        End Property

        Public ReadOnly Property Fields As New Fields()

        Public Sub TypeText(ByVal Text As String)
            Range.InsertAfter(Text)
        End Sub
    End Class

    Public Class Fields
        ''' <summary>Puts the field's code, e.g. {PAGE}, at the end of the range.</summary>
        Public Function Add(ByVal Range As Range, ByVal Type As Object) As Object
            Dim code = If(CType(Type, WdFieldType) = WdFieldType.wdFieldPage, "{PAGE}", "{NUMPAGES}")
            Range.InsertAfter(code)
            Return code
        End Function
    End Class

    Public Class Tables
        Friend ReadOnly Items As New List(Of Table)

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As Table
            Get
                Return Items(Index - 1)
            End Get
        End Property
    End Class

    Public Class Table
        Public Property AllowAutoFit As Boolean
        Public Property LeftPadding As Single
        Public Property RightPadding As Single
        Public ReadOnly Property Rows As New Rows()
        Public Property Behavior As WdAutoFitBehavior

        Public Sub AutoFitBehavior(ByVal Behavior As WdAutoFitBehavior)
            Me.Behavior = Behavior
        End Sub
    End Class

    Public Class Rows
        Public Property HeightRule As WdRowHeightRule
    End Class

End Namespace
