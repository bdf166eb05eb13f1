' Fills a CostInputs value and a Currency layer from one delimited text record by moving a
' character cursor through the string. The one method reads fields in a fixed order. Each field
' ends at the caller's separator. After every five fields, a segment ending at a marker string
' from TextDecoder.Decode is skipped, so the record is a chain of five-field groups. Only some
' fields are stored and the rest are read just to move the cursor. The cursor is passed ByRef, so
' the caller sees where parsing stopped, and the last fields are read only when Version reaches
' thresholds from BinaryResources.
Partial Module CostReports
    ''' <summary>
    ''' Reads the record starting at index and leaves index just past the last field it consumed, so
    ''' the caller can keep parsing from there. Each read takes the text from index up to the next
    ''' separator, stores it or drops it, then moves index forward. For example, with str = "ab;cd;"
    ''' and seperator ";" at index 0, IndexOf returns 2, Substring(0, 2) yields "ab", and index
    ''' grows by 2 plus BinaryResources.GetInt(0). Fields must appear in exactly this order, because
    ''' one missing or extra field shifts every later value into the wrong member.
    ''' </summary>
    Public Sub GeneneralCost_From_String(ByRef Me_Soil As CostInputs, ByRef str As String, ByRef index As Integer, ByRef Layer As Currency, ByRef Layer_Type As Integer, ByRef seperator As String, Version As Double, ByRef Model As CountryLookup.ProjectModel)
        ' s is an absolute position in str, not a length, and v is the current field's text.
        Dim s As Integer
        Dim v As String
        ' IndexOf searches only from the cursor onward. If no separator remains it returns -1, and
        ' the Substring length s - index goes negative, which makes Substring throw
        ' ArgumentOutOfRangeException. A null str throws NullReferenceException here. A truncated
        ' record therefore stops the whole parse instead of filling partial data.
        s = str.IndexOf(seperator, index)
        ' The length s - index leaves the separator itself out of v. A separator found right at
        ' index gives an empty v, and the cursor still moves on by the fixed amount.
        v = str.Substring(index, s - index)
        Layer.DES = v
        ' v.Length equals s - index, so this moves the cursor to the separator's position plus
        ' BinaryResources.GetInt(0). Every separator-ended read in this method uses this same
        ' step, so it has to match the width of the separator text in the record or later fields
        ' start at the wrong place.
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' The second field of the first group goes into the layer's curve value. Any conversion
        ' from the string depends on the declared type of CurveValue.
        Layer.CurveValue = v
        index += v.Length + BinaryResources.GetInt(0)

        ' This third field is read only to move the cursor. It must still be present, because the
        ' skip relies on finding its separator.
        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' Layer_Type is an Integer and v is a String, so VB converts implicitly. Non-numeric text
        ' throws InvalidCastException, and decimal text is rounded to the nearest even integer, so
        ' "2.5" gives 2. Being ByRef, the converted value reaches the caller.
        Layer_Type = v
        index += v.Length + BinaryResources.GetInt(0)

        ' The fifth field closes the first group. Its text is dropped before the marker-ended
        ' segment that follows.
        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        'C_WALL
        s = str.IndexOf(TextDecoder.Decode("", 60305), index)
        ' This read ends at the marker text, not at the separator, and drops everything between
        ' the fifth field and that marker. Every group in this method ends with a read like this.
        v = str.Substring(index, s - index)
        ' After a marker read the cursor moves by BinaryResources.GetInt(3), not GetInt(0). The
        ' step is tied to the marker's width, and using the field step here would misalign every
        ' field after it.
        index += v.Length + BinaryResources.GetInt(3)

        ' The next group begins, and its first field is dropped.
        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        ' The array is created anew on every call, with length BinaryResources.GetInt(3) because
        ' VB array bounds give the upper index. Any earlier contents of SP_INST are discarded. It
        ' has to exist before the stores into it in this group and the next one.
        Me_Soil.C_WALL.SP_INST = New Double(BinaryResources.GetInt(3) - 1) {}
        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        ' This is the fourth field of the group, and the slot index for the store below comes from
        ' BinaryResources.GetInt(1).
        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' The string goes into a Double element by implicit conversion, which reads the number
        ' with the current culture's format. Text written with a different decimal separator may
        ' parse differently or throw InvalidCastException.
        Me_Soil.C_WALL.SP_INST(BinaryResources.GetInt(1)) = v
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' SP_ST_D takes the group's fifth field, which is the last one stored before the marker.
        Me_Soil.C_WALL.SP_ST_D = v
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        ' This marker read closes the first SP_INST group. The next group fills the array's other
        ' slot.
        s = str.IndexOf(TextDecoder.Decode("", 60305), index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(3)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' The slot from GetInt(0) is filled one group after the slot from GetInt(1). This group
        ' therefore completes SP_INST, while its other four fields are only skipped.
        Me_Soil.C_WALL.SP_INST(BinaryResources.GetInt(0)) = v
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        ' This marker ends the SP_INST groups and starts the SHP pair.
        s = str.IndexOf(TextDecoder.Decode("", 60305), index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(3)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        ' SHP_MAT and SHP_INST are created together with the same length, so the paired stores
        ' below can use the same slot index in each.
        Me_Soil.C_WALL.SHP_MAT = New Double(BinaryResources.GetInt(3) - 1) {}
        Me_Soil.C_WALL.SHP_INST = New Double(BinaryResources.GetInt(3) - 1) {}

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' The second field of this group is the material entry for slot GetInt(1).
        Me_Soil.C_WALL.SHP_MAT(BinaryResources.GetInt(1)) = v
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' The third field is the install entry for the same slot as the material value just above.
        Me_Soil.C_WALL.SHP_INST(BinaryResources.GetInt(1)) = v
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' SHP_ST_D takes the group's fourth field, and the fifth field is skipped after it.
        Me_Soil.C_WALL.SHP_ST_D = v
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        ' This marker moves on to the group that fills the other SHP slot.
        s = str.IndexOf(TextDecoder.Decode("", 60305), index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(3)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' Here the material value for slot GetInt(0) comes from the second field, matching the
        ' position used in the group before.
        Me_Soil.C_WALL.SHP_MAT(BinaryResources.GetInt(0)) = v
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' The install value for slot GetInt(0) keeps the two SHP arrays aligned slot by slot.
        Me_Soil.C_WALL.SHP_INST(BinaryResources.GetInt(0)) = v
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        ' This marker starts the SCP group, and its first two fields are dropped.
        s = str.IndexOf(TextDecoder.Decode("", 60305), index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(3)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        ' SCP_INST is created fresh here with length BinaryResources.GetInt(3). Only an install
        ' array is built for this part, with no material array beside it.
        Me_Soil.C_WALL.SCP_INST = New Double(BinaryResources.GetInt(3) - 1) {}
        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        Me_Soil.C_WALL.SCP_INST(BinaryResources.GetInt(1)) = v
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' SCP_ST_D comes from the field that follows the slot GetInt(1) value.
        Me_Soil.C_WALL.SCP_ST_D = v
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(TextDecoder.Decode("", 60305), index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(3)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' The other SCP_INST slot is filled from the third field of this group, so its layout
        ' differs from the SHP groups.
        Me_Soil.C_WALL.SCP_INST(BinaryResources.GetInt(0)) = v
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        ' This marker closes the SCP groups. The next group skips two fields before the trench
        ' values.
        s = str.IndexOf(TextDecoder.Decode("", 60305), index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(3)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' The trench value for soil is the group's third field, and its fourth field goes to
        ' SW_ST_D.
        Me_Soil.C_WALL.SW_Trench_SOIL = v
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' SW_ST_D is assigned only in this group, and the rock-trench group that follows does not
        ' write it.
        Me_Soil.C_WALL.SW_ST_D = v
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(TextDecoder.Decode("", 60305), index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(3)


        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' The trench value for rock sits in the same third position as the soil value. The fields
        ' around it are only skipped.
        Me_Soil.C_WALL.SW_Trench_ROCK = v
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        ' From this marker on, the stored values go into Me_Soil.C_TB instead of C_WALL.
        s = str.IndexOf(TextDecoder.Decode("", 60305), index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(3)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' The grout material is the second field, and its install value comes straight after it in
        ' the third.
        Me_Soil.C_TB.grout_MAT = v
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        Me_Soil.C_TB.grout_INST = v
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(TextDecoder.Decode("", 60305), index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(3)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        ' RC is created with length BinaryResources.GetInt(2). Every RC store below must use an
        ' index lower than that length, or the assignment throws IndexOutOfRangeException.
        Me_Soil.C_TB.RC = New Double(BinaryResources.GetInt(2) - 1) {}
        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        Me_Soil.C_TB.RC(BinaryResources.GetInt(0)) = v
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' C_TB.ST_D is assigned again at 388, so the value kept after the parse is the one read
        ' there.
        Me_Soil.C_TB.ST_D = v
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(TextDecoder.Decode("", 60305), index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(3)


        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' This group stores only the RC slot from GetInt(1), taken from its third field.
        Me_Soil.C_TB.RC(BinaryResources.GetInt(1)) = v
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(TextDecoder.Decode("", 60305), index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(3)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' This store uses the slot index from BinaryResources.GetInt(3), so that index must fall
        ' inside the length set when RC was created.
        Me_Soil.C_TB.RC(BinaryResources.GetInt(3)) = v
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(TextDecoder.Decode("", 60305), index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(3)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        ' SC is built with the same length rule as RC and is filled in the same group pattern
        ' across three groups.
        Me_Soil.C_TB.SC = New Double(BinaryResources.GetInt(2) - 1) {}
        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        Me_Soil.C_TB.SC(BinaryResources.GetInt(1)) = v
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' This write replaces the C_TB.ST_D value stored from the RC group.
        Me_Soil.C_TB.ST_D = v
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(TextDecoder.Decode("", 60305), index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(3)


        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' The slot from GetInt(0) for SC comes from the third field, in the same position as the
        ' matching RC group.
        Me_Soil.C_TB.SC(BinaryResources.GetInt(0)) = v
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(TextDecoder.Decode("", 60305), index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(3)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' The third SC store again uses the slot index from GetInt(3), and the bound rule stated
        ' at RC applies here too.
        Me_Soil.C_TB.SC(BinaryResources.GetInt(3)) = v
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(TextDecoder.Decode("", 60305), index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(3)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        ' The field is read before Strand_MAT is created. This works only because the new array
        ' exists before the store two lines below.
        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' Strand_MAT gets length BinaryResources.GetInt(15). The slots this method fills are the
        ' ones picked by GetInt(0) to GetInt(3), and any other slots keep the Double default of
        ' zero.
        Me_Soil.C_TB.Strand_MAT = New Double(BinaryResources.GetInt(15) - 1) {}
        Me_Soil.C_TB.Strand_MAT(BinaryResources.GetInt(1)) = v
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(TextDecoder.Decode("", 60305), index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(3)


        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' Each Strand_MAT group takes its stored value from its second field and drops the other
        ' four.
        Me_Soil.C_TB.Strand_MAT(BinaryResources.GetInt(0)) = v
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(TextDecoder.Decode("", 60305), index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(3)


        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' The Strand_MAT slots are filled in the order GetInt(1), GetInt(0), GetInt(3), GetInt(2).
        ' A slot's index therefore does not follow the order of the groups.
        Me_Soil.C_TB.Strand_MAT(BinaryResources.GetInt(3)) = v
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(TextDecoder.Decode("", 60305), index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(3)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' This last Strand_MAT group is followed by the marker that opens the strut values.
        Me_Soil.C_TB.Strand_MAT(BinaryResources.GetInt(2)) = v
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(TextDecoder.Decode("", 60305), index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(3)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' StrutRateA is the second field, and the strut install value comes straight after it.
        Me_Soil.C_STR.StrutRateA = v
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' C_STR.INST is assigned again in the next group, so only the later value survives the
        ' parse.
        Me_Soil.C_STR.INST = v
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(TextDecoder.Decode("", 60305), index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(3)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        Me_Soil.C_STR.StrutRateB = v
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' This write replaces the install value stored with StrutRateA.
        Me_Soil.C_STR.INST = v
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(TextDecoder.Decode("", 60305), index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(3)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' The slab values C_MAT and C_INST sit in the second and third fields of their group.
        Me_Soil.C_SLB.C_MAT = v
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        Me_Soil.C_SLB.C_INST = v
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(TextDecoder.Decode("", 60305), index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(3)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' The R pair uses the same field positions as the C pair in the group before.
        Me_Soil.C_SLB.R_MAT = v
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        Me_Soil.C_SLB.R_INST = v
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(TextDecoder.Decode("", 60305), index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(3)

        ' All five fields of this group are dropped. They are still read one by one, because the
        ' marker search must begin after them.
        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(TextDecoder.Decode("", 60305), index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(3)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' WaleRateA and the wale install value repeat the strut layout, with the rate second and
        ' the install value third.
        Me_Soil.C_WALE.WaleRateA = v
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' C_WALE.INST is written only here. The WaleRateB group that follows stores just its rate.
        Me_Soil.C_WALE.INST = v
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(TextDecoder.Decode("", 60305), index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(3)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' The fields after WaleRateB are only skipped before the next marker.
        Me_Soil.C_WALE.WaleRateB = v
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(TextDecoder.Decode("", 60305), index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(3)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' The excavation values in this group and the next come in pairs, in the second and third
        ' fields.
        Me_Soil.C_EXC.B_M = v
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        Me_Soil.C_EXC.B_L = v
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(TextDecoder.Decode("", 60305), index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(3)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' The C_M and C_L pair follows the same positions as the B_M and B_L pair.
        Me_Soil.C_EXC.C_M = v
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        Me_Soil.C_EXC.C_L = v
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(TextDecoder.Decode("", 60305), index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(3)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' S_L is the third field, and its fourth field goes to C_EXC.ST_D.
        Me_Soil.C_EXC.S_L = v
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' C_EXC.ST_D is assigned in three groups, here and at 858 and 886, so the value kept is
        ' the one from the H_E group.
        Me_Soil.C_EXC.ST_D = v
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(TextDecoder.Decode("", 60305), index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(3)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' R_L takes the same third position as S_L in the group before.
        Me_Soil.C_EXC.R_L = v
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        Me_Soil.C_EXC.ST_D = v
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(TextDecoder.Decode("", 60305), index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(3)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' H_E is the last excavation value, and its ST_D write is the one that remains after the
        ' parse.
        Me_Soil.C_EXC.H_E = v
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        Me_Soil.C_EXC.ST_D = v
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(TextDecoder.Decode("", 60305), index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(3)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' The wells group stores three fields in a row: material, install and the ST_D value.
        Me_Soil.C_WTR.Wells_MAT = v
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        Me_Soil.C_WTR.Wells_INST = v
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        Me_Soil.C_WTR.Wells_ST_D = v
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(TextDecoder.Decode("", 60305), index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(3)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' The pumps group stores only an install value, taken from its third field.
        Me_Soil.C_WTR.Pumps_INST = v
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(TextDecoder.Decode("", 60305), index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(3)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' The lagging values are stored back into C_WALL, so the C_WALL members are filled from
        ' both the start and the end of the record.
        Me_Soil.C_WALL.SP_Lagging_M = v
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        Me_Soil.C_WALL.SP_Lagging_I = v
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(TextDecoder.Decode("", 60305), index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(3)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' The tremie material and install values sit in the second and third fields of their
        ' group.
        Me_Soil.C_WALL.SW_Tremie_MAT = v
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        Me_Soil.C_WALL.SW_Tremie_INST = v
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(TextDecoder.Decode("", 60305), index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(3)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        ' C_TB.Header is the third field of the final five-field group.
        Me_Soil.C_TB.Header = v
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)

        s = str.IndexOf(seperator, index)
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(0)


        s = str.IndexOf(TextDecoder.Decode("", 60305), index)
        ' This final marker read moves the cursor past the last fixed group and onto the fields
        ' that depend on Version.
        v = str.Substring(index, s - index)
        index += v.Length + BinaryResources.GetInt(3)


        ' The version limit comes from BinaryResources.GetDouble(642). A record at or above it
        ' carries its own unit-system field, and an older record takes it from the model.
        If Version >= BinaryResources.GetDouble(642) Then
            ' This read uses the character with code BinaryResources.GetInt(24) as its end mark
            ' instead of seperator, and it starts at the cursor left by the marker read.
            Me_Soil.UnitSystem = UnitConversions.GetTextToCharNew(str, index, ChrW(BinaryResources.GetInt(24)))
        Else
            ' The fallback copies the unit system from Model.GeneralInfo, so for older records the
            ' caller must pass a Model whose GeneralInfo is set.
            Me_Soil.UnitSystem = Model.GeneralInfo.UnitSystem
        End If

        ' A second, separate limit from GetDouble(644) decides whether the two excavation factors
        ' are in the record. The two checks are independent of each other.
        If Version >= BinaryResources.GetDouble(644) Then
            ' F_Struts ends at the separator, and F_TopDown, the last field, ends at the same
            ' special end character used for the unit system.
            Me_Soil.C_EXC.F_Struts = UnitConversions.GetTextToCharNew(str, index, seperator)

            Me_Soil.C_EXC.F_TopDown = UnitConversions.GetTextToCharNew(str, index, ChrW(BinaryResources.GetInt(24)))
        Else
            ' Older records get F_Struts and F_TopDown from BinaryResources.GetDouble instead of
            ' from the text, so both are always set whatever the Version.
            Me_Soil.C_EXC.F_Struts = BinaryResources.GetDouble(43)
            Me_Soil.C_EXC.F_TopDown = BinaryResources.GetDouble(60)
        End If

    End Sub

End Module
