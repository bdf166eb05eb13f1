' Turns crew productivity data into unit costs and stage downtime for a construction cost
' estimate, and holds the crew, team and expense records behind them. Charge_TiebackDownTime
' compares a stage's tieback totals with the previous stage and hands at most one charge to
' Charge_Downtime, booking the result on the stage. Pass_SelectedCrews_ToBasicCost uses
' SubCrewAverageCost to reduce one sub-crew of ConstructionTeam.Crews to a production-weighted
' installation cost and writes it into the matching CostInputs field. ExpenseGroup and ExpenseItem
' copy expense orders to and from XML, reading child nodes by local name.
Partial Module ConstructionTeamXml
    ''' <summary>
    ''' Works on PileLayerData.ax and aw of the given stage. Every parameter is ByRef, but this code
    ''' only changes chargeType, downTime and the stage's ao or ap. Stage 0 is judged on its own
    ''' totals and later stages on the rise from stage - 1, so stage must be 0 or a valid index
    ''' whose predecessor exists.
    ''' </summary>
    Public Sub Charge_TiebackDownTime(ByRef stage As Integer, ByRef elapsedTime As Double, ByRef costs As CostReports.CostInputs, ByRef stages As List(Of StageListHelpers.StageSettings), ByRef team As ConstructionTeam, ByRef dateFrom As DateTime, ByRef dateTo As DateTime, ByRef downTime As Double, ByRef chargeType As Integer)
        Dim dAx, dAw As Double
        Dim found As Boolean = False
        Dim tDown As Double = 0
        ' -1 is what chargeType gets back when no charge is made, and downTime is then 0.
        Dim chargeIndex As Integer = -1
        ' The first stage has no predecessor, so its totals are themselves the new amounts.
        If stage = 0 Then
            If stages(0).PileLayerData.ax > 0 Or stages(0).PileLayerData.aw > 0 Then
                found = True
                dAx = stages(0).PileLayerData.ax
                dAw = stages(0).PileLayerData.aw
            End If
        ElseIf stages(stage).PileLayerData.ax > 0 Or stages(stage).PileLayerData.aw > 0 Then
            ' Entry needs only one current total to be positive, so the deltas below can still be
            ' zero or negative. For example, ax 5 after 5 and aw 3 after 3 give dAx = dAw = 0, and
            ' no branch charges.
            found = True
            dAx = stages(stage).PileLayerData.ax - stages(stage - 1).PileLayerData.ax
            dAw = stages(stage).PileLayerData.aw - stages(stage - 1).PileLayerData.aw
        End If
        ' The three tests below exclude each other, so one call charges at most once. Example:
        ' previous ax 4, aw 1 and now ax 4, aw 3 give dAx 0, dAw 2, which takes the first branch:
        ' a charge with fifth argument 0, added to ao, with chargeType 0. A negative delta, such
        ' as dAx -1 with dAw 2, matches none of the tests.
        If found Then
            If dAx = 0 And dAw > 0 Then
                Charge_Downtime(stage, elapsedTime, costs, 1, 0, team, dateFrom, dateTo, tDown)
                stages(stage).PileLayerData.ao += tDown
                chargeIndex = 0
            End If
            ' A rise in ax alone is the only case charged with fifth argument 1 and booked to ap,
            ' and chargeType 1 reports it.
            If dAx > 0 And dAw = 0 Then
                Charge_Downtime(stage, elapsedTime, costs, 1, 1, team, dateFrom, dateTo, tDown)
                chargeIndex = 1
                stages(stage).PileLayerData.ap += tDown
            End If
            ' A rise in both is handled like a rise in aw alone: fifth argument 0, booked to ao,
            ' chargeType 0.
            If dAx > 0 And dAw > 0 Then
                Charge_Downtime(stage, elapsedTime, costs, 1, 0, team, dateFrom, dateTo, tDown)
                chargeIndex = 0
                stages(stage).PileLayerData.ao += tDown
            End If
        End If
        ' The outputs are written last, so callers see -1 and 0 when found is False or no delta
        ' test matched.
        chargeType = chargeIndex
        downTime = tDown
    End Sub
    ''' <summary>
    ''' crewIndex picks which CostInputs group is filled: C_WALL for 0, C_EXC for 1, and C_TB,
    ''' C_STR, C_WALE or C_SLB for 2. Any other crewIndex writes nothing. Every stored value is
    ''' SubCrewAverageCost of one sub-crew, rounded to BinaryResources.GetInt(2) decimal digits.
    ''' </summary>
    Public Sub Pass_SelectedCrews_ToBasicCost(ByRef crewIndex As Integer, ByRef subCrewIndex As Integer, ByRef wall As WallDesign.Wall, ByRef team As ConstructionTeam, ByRef costs As CostReports.CostInputs)
        Dim subIndex As Integer
        Dim cost As Double
        Select Case crewIndex
            Case 0
                ' For crew 0 the sub-crew comes from wall.WallType and, for types 0 and 1, from
                ' the cost type; subCrewIndex is not used.
                Select Case wall.WallType
                    Case 0
                        ' SP_Type 0 or 1 picks both the sub-crew and the SP_INST slot. Any other
                        ' value leaves subIndex at its Integer default of 0, so sub-crew 0 is
                        ' priced into SP_INST(0).
                        Select Case costs.C_WALL.SP_Type
                            Case 0
                                subIndex = 0
                            Case 1
                                subIndex = 1
                        End Select
                        cost = Math.Round(SubCrewAverageCost(team.Crews(crewIndex).SubCrews(subIndex)), BinaryResources.GetInt(2))
                        costs.C_WALL.SP_INST(subIndex) = cost
                    Case 1
                        ' Unlike SP_Type, an SHP_Type other than 0 or 1 writes nothing. The two
                        ' slots take the sub-crews given by BinaryResources.GetInt(3) and
                        ' GetInt(2).
                        Select Case costs.C_WALL.SHP_Type
                            Case 0
                                subIndex = BinaryResources.GetInt(3)
                                cost = Math.Round(SubCrewAverageCost(team.Crews(crewIndex).SubCrews(subIndex)), BinaryResources.GetInt(2))
                                costs.C_WALL.SHP_INST(0) = cost
                            Case 1
                                subIndex = BinaryResources.GetInt(2)
                                cost = Math.Round(SubCrewAverageCost(team.Crews(crewIndex).SubCrews(subIndex)), BinaryResources.GetInt(2))
                                costs.C_WALL.SHP_INST(1) = cost
                        End Select
                    ' Types 2 and 3 both fill SCP_INST, in slots 0 and 1, each from its own
                    ' sub-crew.
                    Case 2
                        subIndex = BinaryResources.GetInt(15)
                        cost = Math.Round(SubCrewAverageCost(team.Crews(crewIndex).SubCrews(subIndex)), BinaryResources.GetInt(2))
                        costs.C_WALL.SCP_INST(0) = cost
                    Case 3
                        subIndex = BinaryResources.GetInt(16)
                        cost = Math.Round(SubCrewAverageCost(team.Crews(crewIndex).SubCrews(subIndex)), BinaryResources.GetInt(2))
                        costs.C_WALL.SCP_INST(1) = cost
                    ' Types 4 and 5 are priced the same way, each filling both the soil and the
                    ' rock trench cost from two sub-crews.
                    Case 4
                        subIndex = BinaryResources.GetInt(17)
                        cost = Math.Round(SubCrewAverageCost(team.Crews(crewIndex).SubCrews(subIndex)), BinaryResources.GetInt(2))
                        costs.C_WALL.SW_Trench_SOIL = cost
                        subIndex = BinaryResources.GetInt(18)
                        cost = Math.Round(SubCrewAverageCost(team.Crews(crewIndex).SubCrews(subIndex)), BinaryResources.GetInt(2))
                        costs.C_WALL.SW_Trench_ROCK = cost
                    Case 5
                        subIndex = BinaryResources.GetInt(17)
                        cost = Math.Round(SubCrewAverageCost(team.Crews(crewIndex).SubCrews(subIndex)), BinaryResources.GetInt(2))
                        costs.C_WALL.SW_Trench_SOIL = cost
                        subIndex = BinaryResources.GetInt(18)
                        cost = Math.Round(SubCrewAverageCost(team.Crews(crewIndex).SubCrews(subIndex)), BinaryResources.GetInt(2))
                        costs.C_WALL.SW_Trench_ROCK = cost
                End Select
            Case 1
                ' Sub-crews 0 to 3 each fill one C_EXC field, and any other subCrewIndex writes
                ' nothing.
                Select Case subCrewIndex
                    Case 0
                        cost = Math.Round(SubCrewAverageCost(team.Crews(crewIndex).SubCrews(subCrewIndex)), BinaryResources.GetInt(2))
                        costs.C_EXC.S_L = cost
                    Case 1
                        cost = Math.Round(SubCrewAverageCost(team.Crews(crewIndex).SubCrews(subCrewIndex)), BinaryResources.GetInt(2))
                        costs.C_EXC.R_L = cost
                    Case 2
                        cost = Math.Round(SubCrewAverageCost(team.Crews(crewIndex).SubCrews(subCrewIndex)), BinaryResources.GetInt(2))
                        costs.C_EXC.B_L = cost
                    Case 3
                        cost = Math.Round(SubCrewAverageCost(team.Crews(crewIndex).SubCrews(subCrewIndex)), BinaryResources.GetInt(2))
                        costs.C_EXC.H_E = cost
                End Select
            Case 2
                ' Cases 0 and 1 do the same work. Sub-crew 0 goes into SC at index S_Type and
                ' sub-crew 1 into RC at index R_Type, so both type fields must be valid indexes of
                ' those arrays.
                Select Case subCrewIndex
                    Case 0
                        cost = Math.Round(SubCrewAverageCost(team.Crews(crewIndex).SubCrews(0)), BinaryResources.GetInt(2))
                        costs.C_TB.SC(costs.C_TB.S_Type) = cost
                        cost = Math.Round(SubCrewAverageCost(team.Crews(crewIndex).SubCrews(1)), BinaryResources.GetInt(2))
                        costs.C_TB.RC(costs.C_TB.R_Type) = cost
                    Case 1
                        cost = Math.Round(SubCrewAverageCost(team.Crews(crewIndex).SubCrews(0)), BinaryResources.GetInt(2))
                        costs.C_TB.SC(costs.C_TB.S_Type) = cost
                        cost = Math.Round(SubCrewAverageCost(team.Crews(crewIndex).SubCrews(1)), BinaryResources.GetInt(2))
                        costs.C_TB.RC(costs.C_TB.R_Type) = cost
                    ' One sub-crew cost serves as the installation cost of both C_STR and C_WALE.
                    Case 2
                        cost = Math.Round(SubCrewAverageCost(team.Crews(crewIndex).SubCrews(BinaryResources.GetInt(3))), BinaryResources.GetInt(2))
                        costs.C_STR.INST = cost
                        costs.C_WALE.INST = cost
                    Case 3
                        cost = Math.Round(SubCrewAverageCost(team.Crews(crewIndex).SubCrews(BinaryResources.GetInt(2))), BinaryResources.GetInt(2))
                        costs.C_SLB.C_INST = cost
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' Returns the production-weighted mean of the resources' INST: the sum of INST * PROD * Count
    ''' over the sum of PROD * Count. Example: INST 100, PROD 2, Count 1 and INST 40, PROD 1, Count
    ''' 2 give 280 / 4 = 70. Counts must have at least as many entries as Resources.
    ''' </summary>
    Public Function SubCrewAverageCost(ByRef group As CrewGroup) As Double
        Dim i As Integer
        Dim result As Double
        Dim sumCost, sumProd As Double
        For i = 0 To group.Resources.GetUpperBound(0)
            sumCost += group.Resources(i).INST * group.Resources(i).PROD * group.Counts(i)
            sumProd += group.Resources(i).PROD * group.Counts(i)
        Next
        Try
            ' A group whose weighted production sums to zero, such as one whose counts are all 0,
            ' costs 0 instead of being divided by zero.
            If sumProd <> 0 Then
                result = sumCost / sumProd
            Else
                result = 0
            End If
        Catch ex As Exception
            result = 0
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Holds one group of ExpenseItem records. The constructor creates Orders, so a new instance
    ''' starts with an empty list.
    ''' </summary>
    Public Class ExpenseGroup
        Public Orders As List(Of ExpenseItem)
        Sub New()
            Orders = New List(Of ExpenseItem)
        End Sub
        ''' <summary>
        ''' Writes all groups inside one GENNAME element, each as a child named Crew whose ID is its
        ''' zero-based position in groups.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef xw As Xml.XmlWriter, ByRef GENNAME As String, ByRef groups As List(Of ExpenseGroup))
            xw.WriteStartElement(GENNAME)
            xw.WriteAttributeString("Size", "")
            ' Starts at -1 so that the first increment gives ID 0.
            Dim i As Integer = -1
            For Each itm As ExpenseGroup In groups
                i = i + 1
                itm.WriteToXML(xw, "Crew", i)
            Next
            xw.WriteEndElement()
        End Sub
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef GENNAME As String, ByRef ID As String)
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)

            Dim i As Integer = -1
            For Each itm As ExpenseItem In Orders
                itm.WriteToXML(w, i)
            Next

            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Replaces rather than appends: Orders is cleared first, then one ExpenseItem is read from
        ''' each child named Crew, and other children are skipped.
        ''' </summary>
        Public Sub ReadFromXML(ByRef wn As Xml.XmlNode)
            Me.Orders.Clear()
            For Each item As Xml.XmlNode In wn.ChildNodes
                Select Case item.LocalName
                    Case "Crew"
                        Dim newInstance As New ExpenseItem
                        newInstance.ReadFromXML(item)
                        Orders.Add(newInstance)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Clears groups and rebuilds it in document order from the children named Group, ignoring
        ''' any other nodes.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef node As Xml.XmlNode, ByRef groups As List(Of ExpenseGroup))
            groups.Clear()
            For Each item As Xml.XmlNode In node.ChildNodes
                Select Case item.LocalName
                    Case "Group"
                        Dim newInstance As New ExpenseGroup
                        newInstance.ReadFromXML(item)
                        groups.Add(newInstance)
                End Select
            Next
        End Sub
    End Class
    ''' <summary>
    ''' Holds one expense order with its contact details. Quantity is kept as text, while Cost is a
    ''' Double.
    ''' </summary>
    Public Class ExpenseItem
        Public OrderNo As String
        Public Name As String
        Public Edate As Date
        Public Type As String
        Public Quantity As String
        Public Unit As String
        Public Cost As Double
        Public Contact As String
        Public ContactCompany As String
        Public ContactTel As String
        Public ContactEmail As String

        ''' <summary>
        ''' Copies field by field. Every field is a String, Date or Double, so the copy shares
        ''' nothing mutable with the original.
        ''' </summary>
        Public Function Clone() As ExpenseItem
            Dim newInstance As New ExpenseItem With {.OrderNo = Me.OrderNo, .Name = Me.Name, .Edate = Me.Edate, .Type = Me.Type, .Quantity = Me.Quantity, .Unit = Me.Unit, .Cost = Me.Cost, .Contact = Me.Contact, .ContactCompany = Me.ContactCompany, .ContactTel = Me.ContactTel, .ContactEmail = Me.ContactEmail}
            Return newInstance
        End Function
        ''' <summary>
        ''' Writes one Task element with a child per field. Edate and Cost are turned into text by
        ''' Visual Basic's implicit conversion.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement("Task")
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("OrderNo", Me.OrderNo)
            w.WriteElementString("Name", Me.Name)
            w.WriteElementString("Edate", Me.Edate)
            w.WriteElementString("Type", Me.Type)
            w.WriteElementString("Quantity", Me.Quantity)
            w.WriteElementString("Unit", Me.Unit)
            w.WriteElementString("Cost", Me.Cost)
            w.WriteElementString("Contact", Me.Contact)
            w.WriteElementString("ContactCompany", Me.ContactCompany)
            w.WriteElementString("ContactTel", Me.ContactTel)
            w.WriteElementString("ContactEmail", Me.ContactEmail)
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Reads the child elements of wn by local name. A field whose element is absent keeps its
        ''' current value, and unknown elements are ignored.
        ''' </summary>
        Public Sub ReadFromXML(ByRef wn As Xml.XmlNode)
            For Each item As Xml.XmlNode In wn
                Select Case item.LocalName
                    Case "OrderNo"
                        Me.OrderNo = item.InnerText
                    Case "Name"
                        Me.Name = item.InnerText
                    Case "Edate"
                        Dim cult As Globalization.CultureInfo = Globalization.CultureInfo.CurrentCulture
                        Dim sim As String = item.InnerText
                        ' The text is parsed with ConvertToDateUS, not with the current culture.
                        Me.Edate = ConvertToDateUS(sim)
                    Case "Type"
                        Me.Type = item.InnerText
                    Case "Quantity"
                        Me.Quantity = item.InnerText
                    Case "Unit"
                        Me.Unit = item.InnerText
                    Case "Cost"
                        ' Uses the implicit String-to-Double conversion, so non-numeric text
                        ' raises an exception here.
                        Me.Cost = item.InnerText
                    Case "Contact"
                        Me.Contact = item.InnerText
                    Case "ContactCompany"
                        Me.ContactCompany = item.InnerText
                    Case "ContactTel"
                        Me.ContactTel = item.InnerText
                    Case "ContactEmail"
                        Me.ContactEmail = item.InnerText
                End Select
            Next
        End Sub
    End Class
    ''' <summary>
    ''' Describes one crew kind in ConstructionTeam.Crews. SubCrews is indexed by the sub-crew
    ''' numbers used in Pass_SelectedCrews_ToBasicCost.
    ''' </summary>
    Public Structure GeneralCrew
        Public GenType As Integer
        Public Index As Integer
        Public Count As Integer
        Public IsSelected As Boolean

        Public SubCrews() As CrewGroup
        Public IsActive() As Boolean
    End Structure
    Public Structure DateBoundaries
        Public Dates() As DateTime
        Public Values() As Double
        Public Weights() As Double
    End Structure
    ''' <summary>
    ''' Crews is indexed by crewIndex, which Pass_SelectedCrews_ToBasicCost handles for the values
    ''' 0, 1 and 2.
    ''' </summary>
    Public Structure ConstructionTeam
        Public Crews() As GeneralCrew
        Public SHIFT_EFF_USE() As Boolean
        Public SHIFT_EFF() As Double
        Public SHIFT_Cost_F() As Double

        Public Use_Wall_CONC_Delay As Boolean
        Public Use_Wall_Delay_ALL As Boolean
        Public Wall_Tdelay As Double
        Public Use_EXC_Overlap As Boolean
        Public EXC_Toverlap As Double
        Public EXC_ChargeDownTime As Boolean
        Public SLABS_UseCuring As Boolean
        Public Slabs_Tcuring As Double

        Public TB_ChargeDownTime As Boolean
        Public SHIFTS_REG As Double
        Public SHIFTS_SAT As Double
        Public SHIFTS_SUN As Double
        Public SAT_WORK As Boolean
        Public SUN_WORK As Boolean
        Public OVER_REG As Double
        Public OVER_SAT As Double
        Public OVER_SUN As Double
        Public OVER_REG_USE As Boolean
        Public OVER_SAT_USE As Boolean
        Public OVER_SUN_USE As Boolean
    End Structure
    ''' <summary>
    ''' Describes a single resource. SubCrewAverageCost averages INST using PROD times the count as
    ''' the weight.
    ''' </summary>
    Public Structure Crew
        Public ID As String
        Public Name As String
        Public DES As String
        Public GenType As Integer
        Public SubType As Integer
        Public MAT As Double
        Public INST As Double
        Public UN As String
        Public PROD As Double
        Public HasMAT As Boolean
        Public IsActive() As Boolean
    End Structure
    ''' <summary>
    ''' Resources and Counts are parallel arrays: Counts(i) multiplies Resources(i) in
    ''' SubCrewAverageCost.
    ''' </summary>
    Public Structure CrewGroup
        Public Resources() As Crew
        Public Counts() As Integer
        Public IsActive() As Boolean
    End Structure
End Module
