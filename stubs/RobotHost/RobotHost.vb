' RobotHost: a plain stand-in for the application object model of the outside structural-analysis
' host (namespace RobotOM) that HelixPile drives to import support reactions
' (RobotGetBaseReactionsNew in LoadImportData.vb and MOD_ExternalLoadImporter.vb). It is not the
' host program and not its library, and it does no analysis: Project.Open reads a plain text model
' file that holds the nodes, supports, load cases, units and reactions, and the calls return them as
' written there. GenerateModel and Calculate change nothing. It holds only the members those callers
' use; the third argument of ValueEx is not used.
'
' Model file: plain text, one record a line, fields split by spaces or tabs, '#' starts a comment
' line, numbers with a decimal point.
'   UNIT <I_UT_FORCE | I_UT_STRUCTURE_DIMENSION | I_UT_MOMENT> <unit name>
'   NODE <number> <x> <y> <z> [RZ=<fixity>] [CALC]
'        RZ= gives the node a support with that RZ fixity; CALC marks a node that the host made
'        itself when it generated the model (IsCalc).
'   CASE <name>                    the name is the rest of the line; cases count 1, 2, 3... in
'                                  the order of their CASE lines
'   REACTION <node number> <case count> <FX> <FY> <FZ> <MX> <MY> <MZ>
' Collections keep the order of the file (Get(1) is the first record). ValueEx(node, case, _)
' takes a node number and a case count as above, and returns zeros for a pair that no REACTION
' line names. A unit that no UNIT line names has an empty name.

Namespace Global.RobotOM

    <System.Runtime.InteropServices.ProgId("Robot.Application")>
    Public Class RobotApplication
        Public Property Interactive As Integer
        Public Property Visible As Integer
        Public ReadOnly Property Project As New RobotProject
    End Class

    Public Class RobotProject
        Public ReadOnly Property [Structure] As New RobotStructure
        Public ReadOnly Property CalcEngine As New RobotCalcEngine
        Public ReadOnly Property Preferences As New RobotProjectPreferences

        Public Sub Open(ByVal path As String)
            Dim lines = System.IO.File.ReadAllLines(path)
            Close()
            Dim s = [Structure]
            Dim sep = New Char() {" "c, ControlChars.Tab}
            Dim inv = System.Globalization.CultureInfo.InvariantCulture
            For Each raw In lines
                Dim line = raw.Trim()
                If line = "" OrElse line.StartsWith("#") Then Continue For
                Dim f = line.Split(sep, StringSplitOptions.RemoveEmptyEntries)
                Select Case f(0).ToUpperInvariant()
                    Case "UNIT"
                        Dim t = CType([Enum].Parse(GetType(IRobotUnitType), f(1), True), IRobotUnitType)
                        Preferences.Units.Names(t) = String.Join(" ", f, 2, f.Length - 2)
                    Case "NODE"
                        Dim isCalc = False
                        Dim support As RobotNodeSupportData = Nothing
                        For i = 5 To f.Length - 1
                            If f(i).ToUpperInvariant() = "CALC" Then
                                isCalc = True
                            ElseIf f(i).ToUpperInvariant().StartsWith("RZ=") Then
                                support = New RobotNodeSupportData With {.RZ = Double.Parse(f(i).Substring(3), inv)}
                            Else
                                Throw New System.IO.InvalidDataException(path & ": " & raw)
                            End If
                        Next
                        s.NodeList.Add(New RobotNode(CInt(f(1)), Double.Parse(f(2), inv), Double.Parse(f(3), inv), Double.Parse(f(4), inv), isCalc, support))
                    Case "CASE"
                        Dim c = line.Split(sep, 2, StringSplitOptions.RemoveEmptyEntries)
                        s.CaseList.Add(New RobotCase(If(c.Length > 1, c(1).Trim(), "")))
                    Case "REACTION"
                        Dim v(5) As Double
                        For i = 0 To 5
                            v(i) = Double.Parse(f(i + 3), inv)
                        Next
                        s.Reactions(Tuple.Create(CInt(f(1)), CInt(f(2)))) = New RobotReactionData With {.FX = v(0), .FY = v(1), .FZ = v(2), .MX = v(3), .MY = v(4), .MZ = v(5)}
                    Case Else
                        Throw New System.IO.InvalidDataException(path & ": " & raw)
                End Select
            Next
        End Sub

        Public Sub Close()
            Dim s = [Structure]
            s.NodeList.Clear()
            s.CaseList.Clear()
            s.Reactions.Clear()
            Preferences.Units.Names.Clear()
        End Sub
    End Class

    Public Class RobotCalcEngine
        Public ReadOnly Property GenerationParams As New RobotCalcGenerationParams
        Public Property AutoGenerateModel As Boolean
        Public Property UseStatusWindow As Boolean

        Public Sub GenerateModel()
        End Sub

        Public Sub Calculate()
        End Sub
    End Class

    Public Class RobotCalcGenerationParams
        Public Property GenerateNodes_BarsAndFiniteElems As Boolean
    End Class

    Public Interface IRobotProjectPreferences
    End Interface

    Public Class RobotProjectPreferences
        Implements IRobotProjectPreferences
        Public ReadOnly Property Units As New RobotUnitServer
    End Class

    Public Enum IRobotUnitType
        I_UT_STRUCTURE_DIMENSION = 1
        I_UT_FORCE = 7
        I_UT_MOMENT = 8
    End Enum

    Public Interface IRobotUnitData
        ReadOnly Property Name As String
    End Interface

    Public Class RobotUnitServer
        Friend ReadOnly Names As New Dictionary(Of IRobotUnitType, String)

        Public Function [Get](ByVal type As IRobotUnitType) As IRobotUnitData
            Dim name As String = ""
            Names.TryGetValue(type, name)
            Return New RobotUnitData(name)
        End Function
    End Class

    Public Class RobotUnitData
        Implements IRobotUnitData
        Public ReadOnly Property Name As String Implements IRobotUnitData.Name

        Friend Sub New(ByVal name As String)
            Me.Name = name
        End Sub
    End Class

    Public Interface IRobotStructure
        ReadOnly Property Nodes As RobotNodeServer
        ReadOnly Property Cases As RobotCaseServer
        ReadOnly Property Results As RobotResultServer
    End Interface

    Public Class RobotStructure
        Implements IRobotStructure
        Friend ReadOnly NodeList As New List(Of IRobotNode)
        Friend ReadOnly CaseList As New List(Of IRobotCase)
        Friend ReadOnly Reactions As New Dictionary(Of Tuple(Of Integer, Integer), RobotReactionData)

        Public ReadOnly Property Nodes As RobotNodeServer Implements IRobotStructure.Nodes
            Get
                Return New RobotNodeServer(NodeList)
            End Get
        End Property

        Public ReadOnly Property Cases As RobotCaseServer Implements IRobotStructure.Cases
            Get
                Return New RobotCaseServer(CaseList)
            End Get
        End Property

        Public ReadOnly Property Results As RobotResultServer Implements IRobotStructure.Results
            Get
                Return New RobotResultServer(New RobotReactionServer(Reactions))
            End Get
        End Property
    End Class

    Public Interface IRobotNode
        ReadOnly Property Number As Integer
        ReadOnly Property X As Double
        ReadOnly Property Y As Double
        ReadOnly Property Z As Double
        ReadOnly Property IsCalc As Boolean
        Function GetCalcSupport() As RobotNodeSupportData
    End Interface

    Public Class RobotNode
        Implements IRobotNode
        Private ReadOnly support As RobotNodeSupportData
        Public ReadOnly Property Number As Integer Implements IRobotNode.Number
        Public ReadOnly Property X As Double Implements IRobotNode.X
        Public ReadOnly Property Y As Double Implements IRobotNode.Y
        Public ReadOnly Property Z As Double Implements IRobotNode.Z
        Public ReadOnly Property IsCalc As Boolean Implements IRobotNode.IsCalc

        Friend Sub New(ByVal number As Integer, ByVal x As Double, ByVal y As Double, ByVal z As Double, ByVal isCalc As Boolean, ByVal support As RobotNodeSupportData)
            Me.Number = number
            Me.X = x
            Me.Y = y
            Me.Z = z
            Me.IsCalc = isCalc
            Me.support = support
        End Sub

        Public Function GetCalcSupport() As RobotNodeSupportData Implements IRobotNode.GetCalcSupport
            Return support
        End Function
    End Class

    Public Class RobotNodeSupportData
        Public Property RZ As Double
    End Class

    Public Interface IRobotCase
        ReadOnly Property Name As String
    End Interface

    Public Class RobotCase
        Implements IRobotCase
        Public ReadOnly Property Name As String Implements IRobotCase.Name

        Friend Sub New(ByVal name As String)
            Me.Name = name
        End Sub
    End Class

    Public Interface IRobotCollection
        ReadOnly Property Count As Integer
        Function [Get](ByVal index As Integer) As Object
    End Interface

    Public Interface IRobotCaseCollection
        ReadOnly Property Count As Integer
        Function [Get](ByVal index As Integer) As IRobotCase
    End Interface

    Public Class RobotNodeServer
        Private ReadOnly items As List(Of IRobotNode)

        Friend Sub New(ByVal items As List(Of IRobotNode))
            Me.items = items
        End Sub

        Public Function GetAll() As IRobotCollection
            Return New RobotCollection(items.ToArray())
        End Function
    End Class

    Public Class RobotCaseServer
        Private ReadOnly items As List(Of IRobotCase)

        Friend Sub New(ByVal items As List(Of IRobotCase))
            Me.items = items
        End Sub

        Public Function GetAll() As IRobotCaseCollection
            Return New RobotCollection(items.ToArray())
        End Function
    End Class

    ''' <summary>A snapshot of the model's nodes or cases; Get counts from 1.</summary>
    Public Class RobotCollection
        Implements IRobotCollection, IRobotCaseCollection
        Private ReadOnly items As Object()

        Friend Sub New(ByVal items As Object())
            Me.items = items
        End Sub

        Public ReadOnly Property Count As Integer Implements IRobotCollection.Count, IRobotCaseCollection.Count
            Get
                Return items.Length
            End Get
        End Property

        Public Function [Get](ByVal index As Integer) As Object Implements IRobotCollection.Get
            Return items(index - 1)
        End Function

        Private Function GetCase(ByVal index As Integer) As IRobotCase Implements IRobotCaseCollection.Get
            Return DirectCast(items(index - 1), IRobotCase)
        End Function
    End Class

    Public Class RobotResultServer
        Public ReadOnly Property Nodes As RobotNodeResultServer

        Friend Sub New(ByVal reactions As IRobotReactionServer)
            Nodes = New RobotNodeResultServer(reactions)
        End Sub
    End Class

    Public Class RobotNodeResultServer
        Public ReadOnly Property Reactions As IRobotReactionServer

        Friend Sub New(ByVal reactions As IRobotReactionServer)
            Me.Reactions = reactions
        End Sub
    End Class

    Public Interface IRobotReactionServer
        Function ValueEx(ByVal node As Integer, ByVal [case] As Integer, ByVal mode As Integer) As RobotReactionData
    End Interface

    Public Class RobotReactionServer
        Implements IRobotReactionServer
        Private ReadOnly values As Dictionary(Of Tuple(Of Integer, Integer), RobotReactionData)

        Friend Sub New(ByVal values As Dictionary(Of Tuple(Of Integer, Integer), RobotReactionData))
            Me.values = values
        End Sub

        Public Function ValueEx(ByVal node As Integer, ByVal [case] As Integer, ByVal mode As Integer) As RobotReactionData Implements IRobotReactionServer.ValueEx
            Dim r As RobotReactionData = Nothing
            If values.TryGetValue(Tuple.Create(node, [case]), r) Then Return r
            Return New RobotReactionData
        End Function
    End Class

    Public Class RobotReactionData
        Public Property FX As Double
        Public Property FY As Double
        Public Property FZ As Double
        Public Property MX As Double
        Public Property MY As Double
        Public Property MZ As Double
    End Class

End Namespace
