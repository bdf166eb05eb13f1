''' <summary>
''' Keeps reinforcement joints and frame external resistances, and moves them to and from XML,
''' copies them, and converts their units. Each collection is written as a wrapper element holding
''' an UpperBound value followed by one indexed child element per entry, with -1 standing for a
''' Nothing array. Readers rely on that order, because the UpperBound value is what sizes the array
''' before the entries are filled. Unit conversion multiplies stored values by factors taken from a
''' UnitConversion object.
''' </summary>
Module JointStore

    Public DefaultJointIndex As Integer
    Public Const MinIndex As Int32 = 0
    Public Const FirstIndex As Integer = 1
    Public Const SecondIndex As Integer = 2 'Side Extension joints

    ''' <summary>
    ''' Writes every element of SectionModule.ConcreteGrades as a JOINT element, using the array
    ''' position as its Index attribute; an empty or Nothing array yields only the wrapper and
    ''' UpperBound -1.
    ''' </summary>
    Public Sub WriteJointsToXML(ByRef writer As System.Xml.XmlWriter, ByRef units As String)

        writer.WriteStartElement("JOINTS")
        writer.WriteAttributeString("Units", "0")
        Dim index As Integer
        Dim upperBound As Integer
        If SectionModule.ConcreteGrades Is Nothing Then
            upperBound = -1
        Else
            upperBound = SectionModule.ConcreteGrades.GetUpperBound(0)
        End If
        writer.WriteElementString("UpperBound", CStr(upperBound))
        If upperBound >= 0 Then
            For index = 0 To upperBound
                SectionModule.ConcreteGrades(index).WriteJointToXML(writer, index)
            Next
        End If
        writer.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Deep-copies a joint into an existing target: the position is replaced by a fresh SlabPoint
    ''' before its coordinates are copied, so the two joints never share it. If a source bar array
    ''' is Nothing, the target keeps whatever array it already had.
    ''' </summary>
    Public Sub Copy_Joints(ByRef source As JointStore.Joint, ByRef target As JointStore.Joint)

        target.Name = source.Name

        target.Position = New SlabReinforcement.SlabPoint

        GeometryHelpers.Copy_Node3D(source.Position, target.Position)
        target.Is_External_joint = source.Is_External_joint
        target.Max_bar_diameter = source.Max_bar_diameter
        Dim upperBound As Integer
        If Not source.PrimaryBars Is Nothing Then
            upperBound = source.PrimaryBars.GetUpperBound(0)
            ' ReDim without Preserve discards the target's previous entries; because BarEntry is a
            ' structure, each assignment below copies the values, not a reference.
            ReDim target.PrimaryBars(upperBound)
            For i = 0 To upperBound
                target.PrimaryBars(i) = source.PrimaryBars(i)
            Next
        End If

        If Not source.SecondaryBars Is Nothing Then

            upperBound = source.SecondaryBars.GetUpperBound(0)
            ReDim target.SecondaryBars(upperBound)

            For i = 0 To upperBound
                target.SecondaryBars(i) = source.SecondaryBars(i)
            Next
        End If


    End Sub

    Public Class Joint
        Public Name As String = "" ' Joint Name
        Public PrimaryBars, SecondaryBars As BarEntry() 'to save multiple afdd and fdd.
        Public Position As SlabReinforcement.SlabPoint 'Joint Location
        Public Is_External_joint As Boolean
        Public Max_bar_diameter As Double
        ''' <summary>
        ''' Starts each bar array with one inactive entry numbered 0, so the arrays are never
        ''' Nothing on a new joint; the diameter defaults to 20.
        ''' </summary>
        Public Sub New()
            PrimaryBars = New BarEntry(0) {} 'afdd
            PrimaryBars(0).Number = 0
            PrimaryBars(0).IsActive = False
            Me.SecondaryBars = New BarEntry(0) {}
            Me.SecondaryBars(0).Number = 0
            Me.SecondaryBars(0).IsActive = False
            Position = New SlabReinforcement.SlabPoint
            Is_External_joint = False
            Max_bar_diameter = 20
        End Sub
        ''' <summary>
        ''' Bar arrays are written as counted, index-suffixed elements, for example OutUB 0 followed
        ''' by AFDD_Node0 and AFDD_Level0 for a one-entry array.
        ''' </summary>
        Public Sub WriteJointToXML(ByRef writer As System.Xml.XmlWriter, ByRef index As String)
            writer.WriteStartElement("JOINT")
            writer.WriteAttributeString("Index", index)
            writer.WriteElementString("Name", Me.Name)

            writer.WriteElementString("X", CStr(Position.X))
            writer.WriteElementString("Y", CStr(Position.Y))
            writer.WriteElementString("Z", CStr(Position.Z))

            writer.WriteElementString("Is_External", CStr(Me.Is_External_joint))
            writer.WriteElementString("Max_bar_diameter", CStr(Me.Max_bar_diameter))

            Dim upperBound As Integer
            If Not Me.PrimaryBars Is Nothing Then
                upperBound = Me.PrimaryBars.GetUpperBound(0)
                writer.WriteElementString("OutUB", CStr(upperBound))
                For i As Integer = 0 To upperBound
                    writer.WriteElementString("AFDD_Node" & CStr(i), CStr(Me.PrimaryBars(i).Number))
                    writer.WriteElementString("AFDD_Level" & CStr(i), CStr(Me.PrimaryBars(i).IsActive))
                Next
            Else
                ' An upper bound of -1 records a Nothing array, so no indexed elements follow it.
                writer.WriteElementString("OutUB", CStr(-1))
            End If

            If Not Me.SecondaryBars Is Nothing Then


                upperBound = Me.SecondaryBars.GetUpperBound(0)
                writer.WriteElementString("InnUB", CStr(upperBound))
                For i As Integer = 0 To upperBound
                    writer.WriteElementString("FDD_Node" & CStr(i), CStr(Me.SecondaryBars(i).Number))
                    writer.WriteElementString("FDD_Level" & CStr(i), CStr(Me.SecondaryBars(i).IsActive))
                Next
            Else
                writer.WriteElementString("InnUB", CStr(-1))
            End If

            writer.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Converts the position through its own ModifyUnits when one exists, then scales the
        ''' maximum bar diameter by the Area factor.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)

            If Not Me.Position Is Nothing Then

                Me.Position.ModifyUnits(U, DoRound)

            End If

            Max_bar_diameter *= U.Area

        End Sub

        ''' <summary>
        ''' Value type, so copies of array elements are independent of the originals.
        ''' </summary>
        Public Structure BarEntry
            Dim Number As Integer 'Node No. located at Outter circle

            Dim IsActive As Boolean 'x+fdd.a means the force is subtracted.
        End Structure

    End Class

    Partial Public Class Frame_External_Resistance
        ''' <summary>
        ''' Both values are scaled by the same Moment factor in ModifyUnits.
        ''' </summary>
        Public Stiffness, Strength As Double

        Public Sub Write_To_XML(ByRef writer As System.Xml.XmlWriter, ByVal index As Integer)


            writer.WriteStartElement("FRAME_EXTERNAL_RESISTANCE")
            writer.WriteAttributeString("Index", CStr(index))
            ' The tag names are crossed over: Stiffness is written under Strength and Strength
            ' under Bearing, and ReadFromXML maps them back the same way.
            writer.WriteElementString("Strength", CStr(Me.Stiffness))
            writer.WriteElementString("Bearing", CStr(Me.Strength))

            writer.WriteEndElement()
        End Sub
        Public Sub ReadFromXML(ByRef node As System.Xml.XmlNode)
            'reads back what Write_To_XML writes
            For Each childNode As System.Xml.XmlNode In node.ChildNodes
                Select Case childNode.LocalName
                    Case "Strength" : Me.Stiffness = CDbl(childNode.InnerText)
                    Case "Bearing" : Me.Strength = CDbl(childNode.InnerText)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' F2 is passed ByRef, so when it is Nothing the new instance created here is handed back
        ''' to the caller.
        ''' </summary>
        Public Sub CopyTo(ByRef F2 As JointStore.Frame_External_Resistance)
            If F2 Is Nothing Then F2 = New JointStore.Frame_External_Resistance

            F2.Strength = Strength
            F2.Stiffness = Stiffness
        End Sub

        ''' <summary>
        ''' Every array entry must be non-Nothing, because each one writes itself.
        ''' </summary>
        Public Sub Write_To_XML(ByRef writer As System.Xml.XmlWriter, ByRef resistances() As JointStore.Frame_External_Resistance, ByRef units As String)

            writer.WriteStartElement("FRAME_EXTERNAL_RESISTANCES")
            writer.WriteAttributeString("Units", units)

            Dim upperBound As Integer = -1
            If Not resistances Is Nothing Then
                upperBound = resistances.GetUpperBound(0)
            End If
            writer.WriteElementString("UpperBound", CStr(upperBound))
            If upperBound >= 0 Then
                For i = 0 To upperBound
                    resistances(i).Write_To_XML(writer, i)
                Next
            End If

            writer.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Expects UpperBound to come before the entries. The array size is capped at one less than
        ''' the child count. For example, UpperBound 5 with 4 children gives indices 0 to 3. Entries
        ''' that arrive before UpperBound, or whose Index falls outside the array, are dropped.
        ''' </summary>
        Public Sub Read_From_Xml(ByRef node As System.Xml.XmlNode, ByRef resistances() As JointStore.Frame_External_Resistance)
            Dim index As Integer
            For Each childNode As System.Xml.XmlNode In node.ChildNodes
                Select Case childNode.LocalName
                    Case "UpperBound"
                        Dim upperBound As Integer = CInt(childNode.InnerText)
                        If upperBound >= 0 Then
                            ' ReDim clears any earlier contents, and slots that have no matching
                            ' entry stay Nothing.
                            ReDim resistances(Math.Min(upperBound, node.ChildNodes.Count - 1))
                        Else
                            resistances = Nothing
                        End If
                    Case "FRAME_EXTERNAL_RESISTANCE"
                        index = CInt(childNode.Attributes("Index").Value)
                        If Not resistances Is Nothing AndAlso index >= 0 AndAlso index <= resistances.GetUpperBound(0) Then
                            resistances(index) = New Frame_External_Resistance()
                            resistances(index).ReadFromXML(childNode)
                        End If

                End Select
            Next

        End Sub


        ''' <summary>
        ''' Multiplies both values by the Moment factor and, when DoRound is set, rounds them to U.h
        ''' decimal places.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            Strength *= U.Moment
            Stiffness *= U.Moment

            If DoRound Then
                Strength = Math.Round(Strength, U.h)
                Stiffness = Math.Round(Stiffness, U.h)
            End If

        End Sub

        ''' <summary>
        ''' Converts a whole array, passing over a Nothing array and any Nothing entries within it.
        ''' </summary>
        Public Sub ModifyUnits(ByRef F() As JointStore.Frame_External_Resistance, ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            If Not F Is Nothing Then
                For i = 0 To F.GetUpperBound(0)
                    If Not F(i) Is Nothing Then
                        F(i).ModifyUnits(U, DoRound)
                    End If
                Next
            End If

        End Sub


    End Class


End Module
