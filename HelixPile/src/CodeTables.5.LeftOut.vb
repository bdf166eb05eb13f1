Imports System.Xml

Partial Friend Module CodeTables
    Partial Public Class HelicalAnchor


#Region "Tower Use"
        ''' <summary>
        ''' Collects the pile indexes of helical anchors from every leg in tableLegStruct into
        ''' iHelical, then tidies the list. It returns True when any leg reports a helical. iHelical
        ''' is ByRef because the per-leg overload replaces the array when it grows, and the caller
        ''' must see the new array.
        ''' </summary>
        Public Function UsedHelicals(ByRef tableLegStruct() As SummaryTableBuilder.DesignSection, ByRef iHelical() As Integer) As Boolean
            tableLegStruct.GetUpperBound(0)
            Dim RunLoop As Integer
            Dim answer As Boolean

            ' Every leg is visited even after a match, so indexes from all legs build up in the
            ' same array; answer is latched to True and never reset.
            For RunLoop = 0 To tableLegStruct.GetUpperBound(0)
                If UsedHelicals(tableLegStruct(RunLoop), iHelical) Then answer = True
            Next

            ' Tidying runs only when at least one leg reported True.
            If answer Then
                ' Several legs can append the same pile index, so duplicates are collapsed before
                ' the -1 pass.
                GeometryHelpers.Array_removeDuplicates(iHelical)

                ' Runs backwards so that removing an entry shifts only entries already visited; a
                ' forward loop would skip the element after each removal. Entries equal to -1 are
                ' dropped.
                For RunLoop = iHelical.GetUpperBound(0) To 0 Step -1
                    If iHelical(RunLoop) = -1 Then
                        GeometryHelpers.Array_RemoveItem(iHelical, RunLoop)
                    End If
                Next
            End If

            Return answer
        End Function
        ''' <summary>
        ''' Appends to iHelical the MyPile.Index of each anchor in this leg whose pile Type is 0 and
        ''' that is helical, keeping any entries already there. The result comes from flag, compared
        ''' with the resource value at index 8.
        ''' </summary>
        Public Function UsedHelicals(ByRef TowerLeg As SummaryTableBuilder.DesignSection, ByRef iHelical() As Integer) As Boolean

            Dim flag As Double
            ' A leg with no anchor list sets flag to that same resource value and skips the
            ' search, so it returns False and leaves iHelical untouched.
            If TowerLeg.Anchors3 Is Nothing Then
                flag = BinaryResources.GetDouble(8)
                GoTo finish
            End If


            'checks
            Dim runloop, CurrentCount As Integer
            ' CurrentCount holds the upper bound in use, so the next append goes one past it; -1
            ' for a Nothing array makes the first append land at index 0.
            If iHelical Is Nothing Then
                CurrentCount = -1
            Else
                CurrentCount = iHelical.GetUpperBound(0)
            End If


            'search
            For runloop = 0 To TowerLeg.Anchors3.Count - 1
                If TowerLeg.Anchors3(runloop).MyPile.Type = 0 And TowerLeg.Anchors3(runloop).IsHelical Then
                    'count 
                    CurrentCount += 1
                    ' Grows by one slot per match and keeps earlier entries: {2, 5} with a new
                    ' index 7 becomes {2, 5, 7}, with CurrentCount 2.
                    ReDim Preserve iHelical(CurrentCount)

                    iHelical(CurrentCount) = TowerLeg.Anchors3(runloop).MyPile.Index
                    ' Set on each match; when no anchor matches, flag keeps its default of 0 and
                    ' the outcome rests on the comparison below.
                    flag = BinaryResources.GetDouble(3)


                End If


            Next runloop
' The early exit and the finished search meet here, so the return value is decided in one place.
finish:
            'assign return value

            If flag = BinaryResources.GetDouble(8) Then Return False Else Return True
        End Function
#End Region

#Region "File Controls"
        ''' <summary>
        ''' Writes this section as one XML element carrying ID as an attribute, with its properties
        ''' as child elements, nested helix plates, attachments, the optional concrete section and
        ''' the coating model. Start and end calls must stay paired in this order, since each
        ''' WriteEndElement closes the most recently opened element.
        ''' </summary>
        Public Sub WriteToXML(ByRef x As XmlWriter, ByRef ID As String)
            Dim i As Integer

            'Header 
            x.WriteStartElement(TextDecoder.Decode("}|}|}w{}x", 59756))
            x.WriteAttributeString(TextDecoder.Decode("vzy{t", 57745), ID)
            ' The project's unit system is written with the data, so a reader can tell which units
            ' the numbers are in.
            x.WriteElementString(TextDecoder.Decode("y", 59019), CountryLookup.Project3D.GeneralInfo.UnitSystem)

            'write section info
            x.WriteElementString(TextDecoder.Decode("}~}~}yԁ", 58558), Name)
            x.WriteElementString(TextDecoder.Decode("Ԁ}|}", 57754), Manufacturer)
            x.WriteElementString(TextDecoder.Decode("}~}~}z{Ԁԁ~}", 62910), Telephone)
            x.WriteElementString(TextDecoder.Decode("~}~Ԁyy}", 61552), WEB)
            x.WriteElementString(TextDecoder.Decode("{Ԁ}~}", 58731), Me.PipeDiameter)
            x.WriteElementString(TextDecoder.Decode("}Ԁv", 58649), Me.PipeThickness)
            x.WriteElementString(TextDecoder.Decode("}Ԁz", 58918), Me.CrossSectionArea)

            x.WriteElementString(TextDecoder.Decode("}u", 59725), Me.MomentOfInertia)

            x.WriteElementString(TextDecoder.Decode("}yԁ}z{x~z{}", 60934), Me.SectionModulusX)


            x.WriteElementString(TextDecoder.Decode("}yԁ}z{x~zy{}", 59780), Me.ElasticModulusXY)
            x.WriteElementString(TextDecoder.Decode("}y~}", 59986), Me.PlasticModulusX)
            x.WriteElementString(TextDecoder.Decode("{y{y}~z~{yy{y~}", 61607), Me.RadiusOfGyration)
            x.WriteElementString(TextDecoder.Decode("{y}", 63178), Me.TorsionalConstant)
            x.WriteElementString(TextDecoder.Decode("t}", 61838), Me.YieldTorque)
            x.WriteElementString(TextDecoder.Decode("}yԁϹ", 57987), Me.Tplastic)


            'plates materials
            x.WriteElementString(TextDecoder.Decode("t{}w{v{x}z{y{x~}~Ԁϳ", 59035), Me.UseDifferentPlates)

            Dim r, c As Integer
            ' r is the upper bound of Helices, not its count: three plates give r = 2, and that
            ' bound is what gets written.
            r = Me.Helices.GetUpperBound(0)
            x.WriteElementString(TextDecoder.Decode("vωʹŴı", 57994), r)
            ' Opens the container for the plates; the WriteEndElement after the loop closes it.
            x.WriteStartElement(TextDecoder.Decode("vω", 58214))

            For c = 0 To r
                ' Each plate writes its own element and receives its array position c.
                Me.Helices(c).WriteToXML(x, c)
            Next c
            x.WriteEndElement()


            'helicals
            x.WriteElementString(TextDecoder.Decode("tϲ", 62873), Me.Nhelix)
            x.WriteElementString(TextDecoder.Decode("w{Ԁ|}yԁԁԁԁ}w", 60942), Me.InitialOffset)
            x.WriteElementString(TextDecoder.Decode("t~}", 62104), Me.YieldStrength)
            x.WriteElementString(TextDecoder.Decode("t}", 61983), Me.UltimateStrength)
            x.WriteElementString(TextDecoder.Decode("t", 62686), Me.ElasticModulus)

            'uplift
            x.WriteElementString(TextDecoder.Decode("ϲȶնQuuT}w", 62641), Me.TipCapacity)
            x.WriteElementString(TextDecoder.Decode("ϲȶնQQshaftԁԁԁԁ}w", 60427), Me.ShaftCapacity)
            x.WriteElementString(TextDecoder.Decode("ϲȶնQkTԁԁԁԁ}w", 62374), Me.TipStiffness)
            x.WriteElementString(TextDecoder.Decode("ϲȶնQTorqueRatingԁԁԁԁ}w", 62598), Me.TorqueRating)

            x.WriteElementString(TextDecoder.Decode("ϲ", 59043), Me.SectionType)
            x.WriteElementString(TextDecoder.Decode("ϲȶ", 60803), Me.PlateShape)
            x.WriteElementString(TextDecoder.Decode("t|{}yԁԁԁԁ}w", 57794), Me.ConcreteStrength)
            x.WriteElementString(TextDecoder.Decode("t|{}yԁԁԁԁ}w", 61180), Me.ConcreteModulus)


            'mech
            x.WriteElementString(TextDecoder.Decode("|׻ȶHasMechanicalConnection", 62637), Me.HasMechanicalConnection)
            x.WriteElementString(TextDecoder.Decode("|׻ȶQyԁԁԁԁ}w", 58283), Me.QyMechanical)
            'perimeter user
            x.WriteElementString(TextDecoder.Decode("Ի~}yԁԁԁԁ}w", 58950), Me.PerimeterUser)


            'external section props
            x.WriteElementString(TextDecoder.Decode("{}z{v{z~е", 62190), Me.HasExternalPipe)
            x.WriteElementString(TextDecoder.Decode("{Ԁ}~}", 57932), Me.ExternalPipe.OuterDiameter)
            x.WriteElementString(TextDecoder.Decode("}Ԁv", 63560), Me.ExternalPipe.WallThickness)
            x.WriteElementString(TextDecoder.Decode("}Ԁz", 62026), Me.ExternalPipe.Area)
            x.WriteElementString(TextDecoder.Decode("}u", 58756), Me.ExternalPipe.MomentOfInertia)
            x.WriteElementString(TextDecoder.Decode("x~}yԁ}z{x~z{}", 60850), Me.ExternalPipe.SectionModulusXX)
            x.WriteElementString(TextDecoder.Decode("}y~}", 58171), Me.ExternalPipe.PlasticModulusXX)
            x.WriteElementString(TextDecoder.Decode("{y{y}~z~{yy{y~}", 62382), Me.ExternalPipe.RadiusOfGyration)
            x.WriteElementString(TextDecoder.Decode("{y}", 59118), Me.ExternalPipe.TorsionalConstant)

            'wields
            x.WriteStartElement(TextDecoder.Decode("utv}y{x{}w", 58031))
            ' The attachment count is written as an attribute of the container, so it is present
            ' even when there are no attachments.
            x.WriteAttributeString(TextDecoder.Decode("vzy{t", 57745), Me.Attachments.Count)
            If Me.Attachments.Count > 0 Then
                For i = 0 To Me.Attachments.Count - 1
                    ' Each attachment is written with its zero-based position as a string.
                    Me.Attachments(i).WriteToXML(x, i.ToString)
                Next 
            End If
            ' Closes the attachments container before the remaining section fields are written.
            x.WriteEndElement()

            'write external RC
            x.WriteElementString(TextDecoder.Decode("}~Ա~}~}w{Բ{z{", 60405), Me.HasExternalRC)
            ' The concrete section is written only when one exists; the flag just before it is
            ' written either way.
            If Not Me.ConcreteSection Is Nothing Then Me.ConcreteSection.WriteConcreteSectionToXML(x, TextDecoder.Decode("~{zԱ", 63721), TextDecoder.Decode("|~z}v~}ԱԲ", 63721))

            x.WriteElementString(TextDecoder.Decode("|Գ~{ԱԲ", 63015), Me.HasFins)
            ' The coating model is written with no existence check.
            Me.CoatingModel.WriteToXML(x, TextDecoder.Decode("|Գ~{", 63075), TextDecoder.Decode("~{z", 61353))


            'end
            x.WriteEndElement()
        End Sub


#End Region


    End Class
End Module
