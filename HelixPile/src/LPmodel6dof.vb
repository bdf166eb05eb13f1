''' <summary>
''' Holds fifteen parallel Double arrays of stiffness, mass and damping coefficients. It saves them
''' as labelled text lines, loads them back, and writes them out as OpenSees-style Tcl commands, six
''' positions at a time. save writes one line per array to an already open file number, and load
''' reads lines back through the late-bound sr in the same fifteen-array order, so the two methods
''' have to change together. TclRecord writes recorder, mass and material commands to the same file
''' number. In its non-modal branch it first raises most entries to a floor value in place, so a
''' later save stores the raised values.
''' </summary>
Public Class LPmodel6dof
    ''' <summary>
    ''' Each array has upper bound GetInt(17) - 1, so it has GetInt(17) slots, all 0.0 when the
    ''' object is constructed. save, load and TclRecord all index them with the same six positions,
    ''' GetInt(1), GetInt(0), GetInt(3), GetInt(2), GetInt(15) and GetInt(16), in that order. A
    ''' position outside the bound throws IndexOutOfRangeException at the first access. The arrays
    ''' are public, so callers may also fill them directly before calling TclRecord.
    ''' </summary>
    Public Stiffness(BinaryResources.GetInt(17) - 1), Mass(BinaryResources.GetInt(17) - 1), Damping(BinaryResources.GetInt(17) - 1),
        Mass1(BinaryResources.GetInt(17) - 1), Mass2(BinaryResources.GetInt(17) - 1), Mass3(BinaryResources.GetInt(17) - 1),
        Damping1(BinaryResources.GetInt(17) - 1), Damping2(BinaryResources.GetInt(17) - 1), Damping3(BinaryResources.GetInt(17) - 1),
        CoupledStiffness1(BinaryResources.GetInt(17) - 1), CoupledStiffness2(BinaryResources.GetInt(17) - 1), CoupledStiffness3(BinaryResources.GetInt(17) - 1),
        Stiffness1(BinaryResources.GetInt(17) - 1), Stiffness2(BinaryResources.GetInt(17) - 1), Stiffness3(BinaryResources.GetInt(17) - 1) As Double

    ''' <summary>
    ''' PrintLine needs file number GetInt(0) to be opened for output first, for example with
    ''' FileOpen, and fails otherwise. Each of the fifteen lines is a label, "=", and six values
    ''' joined by the same decoded separator. The Doubles become text through string concatenation
    ''' under the current culture, so load must run under a culture that parses that text back the
    ''' same way.
    ''' </summary>
    Sub save()
        ' Every line uses the column order GetInt(1), GetInt(0), GetInt(3), GetInt(2), GetInt(15),
        ' GetInt(16). load stores tokens into consecutive slots, so a round trip puts each value
        ' back in its own slot only if this order matches the slots load fills.
        PrintLine(BinaryResources.GetInt(0), "mK1=" & Stiffness(BinaryResources.GetInt(1)) & TextDecoder.Decode("", 57410) & Stiffness(BinaryResources.GetInt(0)) & TextDecoder.Decode("", 57410) & Stiffness(BinaryResources.GetInt(3)) & TextDecoder.Decode("", 57410) & Stiffness(BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57410) & Stiffness(BinaryResources.GetInt(15)) & TextDecoder.Decode("", 57410) & Stiffness(BinaryResources.GetInt(16)))
        ' mM1 carries Mass and mC1 carries Damping, matching the second and third reads in load.
        PrintLine(BinaryResources.GetInt(0), "mM1=" & Mass(BinaryResources.GetInt(1)) & TextDecoder.Decode("", 57410) & Mass(BinaryResources.GetInt(0)) & TextDecoder.Decode("", 57410) & Mass(BinaryResources.GetInt(3)) & TextDecoder.Decode("", 57410) & Mass(BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57410) & Mass(BinaryResources.GetInt(15)) & TextDecoder.Decode("", 57410) & Mass(BinaryResources.GetInt(16)))
        PrintLine(BinaryResources.GetInt(0), "mC1=" & Damping(BinaryResources.GetInt(1)) & TextDecoder.Decode("", 57410) & Damping(BinaryResources.GetInt(0)) & TextDecoder.Decode("", 57410) & Damping(BinaryResources.GetInt(3)) & TextDecoder.Decode("", 57410) & Damping(BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57410) & Damping(BinaryResources.GetInt(15)) & TextDecoder.Decode("", 57410) & Damping(BinaryResources.GetInt(16)))

        ' The three rm lines hold Mass1, Mass2 and Mass3, in the order load reads them, fourth to
        ' sixth.
        PrintLine(BinaryResources.GetInt(0), "rm1=" & Mass1(BinaryResources.GetInt(1)) & TextDecoder.Decode("", 57410) & Mass1(BinaryResources.GetInt(0)) & TextDecoder.Decode("", 57410) & Mass1(BinaryResources.GetInt(3)) & TextDecoder.Decode("", 57410) & Mass1(BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57410) & Mass1(BinaryResources.GetInt(15)) & TextDecoder.Decode("", 57410) & Mass1(BinaryResources.GetInt(16)))
        PrintLine(BinaryResources.GetInt(0), "rm7=" & Mass2(BinaryResources.GetInt(1)) & TextDecoder.Decode("", 57410) & Mass2(BinaryResources.GetInt(0)) & TextDecoder.Decode("", 57410) & Mass2(BinaryResources.GetInt(3)) & TextDecoder.Decode("", 57410) & Mass2(BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57410) & Mass2(BinaryResources.GetInt(15)) & TextDecoder.Decode("", 57410) & Mass2(BinaryResources.GetInt(16)))
        PrintLine(BinaryResources.GetInt(0), "rm13=" & Mass3(BinaryResources.GetInt(1)) & TextDecoder.Decode("", 57410) & Mass3(BinaryResources.GetInt(0)) & TextDecoder.Decode("", 57410) & Mass3(BinaryResources.GetInt(3)) & TextDecoder.Decode("", 57410) & Mass3(BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57410) & Mass3(BinaryResources.GetInt(15)) & TextDecoder.Decode("", 57410) & Mass3(BinaryResources.GetInt(16)))

        ' The rc lines carry Damping1 to Damping3, which load reads seventh to ninth.
        PrintLine(BinaryResources.GetInt(0), "rc1=" & Damping1(BinaryResources.GetInt(1)) & TextDecoder.Decode("", 57410) & Damping1(BinaryResources.GetInt(0)) & TextDecoder.Decode("", 57410) & Damping1(BinaryResources.GetInt(3)) & TextDecoder.Decode("", 57410) & Damping1(BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57410) & Damping1(BinaryResources.GetInt(15)) & TextDecoder.Decode("", 57410) & Damping1(BinaryResources.GetInt(16)))
        PrintLine(BinaryResources.GetInt(0), "rc7=" & Damping2(BinaryResources.GetInt(1)) & TextDecoder.Decode("", 57410) & Damping2(BinaryResources.GetInt(0)) & TextDecoder.Decode("", 57410) & Damping2(BinaryResources.GetInt(3)) & TextDecoder.Decode("", 57410) & Damping2(BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57410) & Damping2(BinaryResources.GetInt(15)) & TextDecoder.Decode("", 57410) & Damping2(BinaryResources.GetInt(16)))
        PrintLine(BinaryResources.GetInt(0), "rc13=" & Damping3(BinaryResources.GetInt(1)) & TextDecoder.Decode("", 57410) & Damping3(BinaryResources.GetInt(0)) & TextDecoder.Decode("", 57410) & Damping3(BinaryResources.GetInt(3)) & TextDecoder.Decode("", 57410) & Damping3(BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57410) & Damping3(BinaryResources.GetInt(15)) & TextDecoder.Decode("", 57410) & Damping3(BinaryResources.GetInt(16)))

        ' The cs lines carry CoupledStiffness1 to CoupledStiffness3, which load reads tenth to
        ' twelfth.
        PrintLine(BinaryResources.GetInt(0), "cs1=" & CoupledStiffness1(BinaryResources.GetInt(1)) & TextDecoder.Decode("", 57410) & CoupledStiffness1(BinaryResources.GetInt(0)) & TextDecoder.Decode("", 57410) & CoupledStiffness1(BinaryResources.GetInt(3)) & TextDecoder.Decode("", 57410) & CoupledStiffness1(BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57410) & CoupledStiffness1(BinaryResources.GetInt(15)) & TextDecoder.Decode("", 57410) & CoupledStiffness1(BinaryResources.GetInt(16)))
        PrintLine(BinaryResources.GetInt(0), "cs7=" & CoupledStiffness2(BinaryResources.GetInt(1)) & TextDecoder.Decode("", 57410) & CoupledStiffness2(BinaryResources.GetInt(0)) & TextDecoder.Decode("", 57410) & CoupledStiffness2(BinaryResources.GetInt(3)) & TextDecoder.Decode("", 57410) & CoupledStiffness2(BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57410) & CoupledStiffness2(BinaryResources.GetInt(15)) & TextDecoder.Decode("", 57410) & CoupledStiffness2(BinaryResources.GetInt(16)))
        PrintLine(BinaryResources.GetInt(0), "cs13=" & CoupledStiffness3(BinaryResources.GetInt(1)) & TextDecoder.Decode("", 57410) & CoupledStiffness3(BinaryResources.GetInt(0)) & TextDecoder.Decode("", 57410) & CoupledStiffness3(BinaryResources.GetInt(3)) & TextDecoder.Decode("", 57410) & CoupledStiffness3(BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57410) & CoupledStiffness3(BinaryResources.GetInt(15)) & TextDecoder.Decode("", 57410) & CoupledStiffness3(BinaryResources.GetInt(16)))

        ' The rk lines are the last three, giving fifteen lines in all, one for each read that
        ' load performs.
        PrintLine(BinaryResources.GetInt(0), "rk1=" & Stiffness1(BinaryResources.GetInt(1)) & TextDecoder.Decode("", 57410) & Stiffness1(BinaryResources.GetInt(0)) & TextDecoder.Decode("", 57410) & Stiffness1(BinaryResources.GetInt(3)) & TextDecoder.Decode("", 57410) & Stiffness1(BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57410) & Stiffness1(BinaryResources.GetInt(15)) & TextDecoder.Decode("", 57410) & Stiffness1(BinaryResources.GetInt(16)))
        PrintLine(BinaryResources.GetInt(0), "rk7=" & Stiffness2(BinaryResources.GetInt(1)) & TextDecoder.Decode("", 57410) & Stiffness2(BinaryResources.GetInt(0)) & TextDecoder.Decode("", 57410) & Stiffness2(BinaryResources.GetInt(3)) & TextDecoder.Decode("", 57410) & Stiffness2(BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57410) & Stiffness2(BinaryResources.GetInt(15)) & TextDecoder.Decode("", 57410) & Stiffness2(BinaryResources.GetInt(16)))
        PrintLine(BinaryResources.GetInt(0), "rk13=" & Stiffness3(BinaryResources.GetInt(1)) & TextDecoder.Decode("", 57410) & Stiffness3(BinaryResources.GetInt(0)) & TextDecoder.Decode("", 57410) & Stiffness3(BinaryResources.GetInt(3)) & TextDecoder.Decode("", 57410) & Stiffness3(BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57410) & Stiffness3(BinaryResources.GetInt(15)) & TextDecoder.Decode("", 57410) & Stiffness3(BinaryResources.GetInt(16)))
    End Sub
    ''' <summary>
    ''' sr is untyped, so any object with the property named by the decoded string works. Each
    ''' CallByName with CallType.Get fetches that property once and splits the result, so each fetch
    ''' has to yield the next saved line. A missing or reordered line shifts every later array.
    ''' </summary>
    Sub load(sr)

        ' The split uses "=" and a second decoded separator, so the label before "=" also becomes
        ' a token; the loop's start index decides which tokens are skipped. The options value is
        ' cast from an integer. If it keeps empty entries, doubled separators produce empty
        ' tokens, which then fail numeric conversion.
        Dim s() As String = CallByName(sr, TextDecoder.Decode("", 62177), CallType.Get).Split(New String() {"=", TextDecoder.Decode("", 58524)}, CType(BinaryResources.GetInt(0), StringSplitOptions))
        ' Token i goes into slot i - GetInt(0), so the slot index lags the token index by
        ' GetInt(0). A line with no more than GetInt(17) tokens throws IndexOutOfRangeException at
        ' s(GetInt(17)).
        For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(17) Step BinaryResources.GetInt(0)
            ' Assigning a String to a Double element uses implicit conversion, which parses with
            ' the current culture and throws InvalidCastException on non-numeric text. Arrays
            ' filled before a failure keep their new values, so a failed load can leave the object
            ' partly updated.
            Stiffness(i - BinaryResources.GetInt(0)) = s(i)
        Next
        ' This is the second fetch, for Mass. Each block repeats the same separators as the first,
        ' and they must stay in step with the separator save writes.
        s = CallByName(sr, TextDecoder.Decode("", 62177), CallType.Get).Split(New String() {"=", TextDecoder.Decode("", 58524)}, CType(BinaryResources.GetInt(0), StringSplitOptions))
        For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(17) Step BinaryResources.GetInt(0)
            Mass(i - BinaryResources.GetInt(0)) = s(i)
        Next
        s = CallByName(sr, TextDecoder.Decode("", 62177), CallType.Get).Split(New String() {"=", TextDecoder.Decode("", 58524)}, CType(BinaryResources.GetInt(0), StringSplitOptions))
        For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(17) Step BinaryResources.GetInt(0)
            Damping(i - BinaryResources.GetInt(0)) = s(i)
        Next

        ' The next three fetches fill Mass1, Mass2 and Mass3, mirroring the rm lines.
        s = CallByName(sr, TextDecoder.Decode("", 62177), CallType.Get).Split(New String() {"=", TextDecoder.Decode("", 58524)}, CType(BinaryResources.GetInt(0), StringSplitOptions))
        For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(17) Step BinaryResources.GetInt(0)
            Mass1(i - BinaryResources.GetInt(0)) = s(i)
        Next
        s = CallByName(sr, TextDecoder.Decode("", 62177), CallType.Get).Split(New String() {"=", TextDecoder.Decode("", 58524)}, CType(BinaryResources.GetInt(0), StringSplitOptions))
        For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(17) Step BinaryResources.GetInt(0)
            Mass2(i - BinaryResources.GetInt(0)) = s(i)
        Next
        s = CallByName(sr, TextDecoder.Decode("", 62177), CallType.Get).Split(New String() {"=", TextDecoder.Decode("", 58524)}, CType(BinaryResources.GetInt(0), StringSplitOptions))
        For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(17) Step BinaryResources.GetInt(0)
            Mass3(i - BinaryResources.GetInt(0)) = s(i)
        Next

        ' The next three fetches fill Damping1 to Damping3, mirroring the rc lines.
        s = CallByName(sr, TextDecoder.Decode("", 62177), CallType.Get).Split(New String() {"=", TextDecoder.Decode("", 58524)}, CType(BinaryResources.GetInt(0), StringSplitOptions))
        For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(17) Step BinaryResources.GetInt(0)
            Damping1(i - BinaryResources.GetInt(0)) = s(i)
        Next
        s = CallByName(sr, TextDecoder.Decode("", 62177), CallType.Get).Split(New String() {"=", TextDecoder.Decode("", 58524)}, CType(BinaryResources.GetInt(0), StringSplitOptions))
        For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(17) Step BinaryResources.GetInt(0)
            Damping2(i - BinaryResources.GetInt(0)) = s(i)
        Next
        s = CallByName(sr, TextDecoder.Decode("", 62177), CallType.Get).Split(New String() {"=", TextDecoder.Decode("", 58524)}, CType(BinaryResources.GetInt(0), StringSplitOptions))
        For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(17) Step BinaryResources.GetInt(0)
            Damping3(i - BinaryResources.GetInt(0)) = s(i)
        Next

        ' The next three fetches fill CoupledStiffness1 to CoupledStiffness3, mirroring the cs
        ' lines.
        s = CallByName(sr, TextDecoder.Decode("", 62177), CallType.Get).Split(New String() {"=", TextDecoder.Decode("", 58524)}, CType(BinaryResources.GetInt(0), StringSplitOptions))
        For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(17) Step BinaryResources.GetInt(0)
            CoupledStiffness1(i - BinaryResources.GetInt(0)) = s(i)
        Next
        s = CallByName(sr, TextDecoder.Decode("", 62177), CallType.Get).Split(New String() {"=", TextDecoder.Decode("", 58524)}, CType(BinaryResources.GetInt(0), StringSplitOptions))
        For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(17) Step BinaryResources.GetInt(0)
            CoupledStiffness2(i - BinaryResources.GetInt(0)) = s(i)
        Next
        s = CallByName(sr, TextDecoder.Decode("", 62177), CallType.Get).Split(New String() {"=", TextDecoder.Decode("", 58524)}, CType(BinaryResources.GetInt(0), StringSplitOptions))
        For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(17) Step BinaryResources.GetInt(0)
            CoupledStiffness3(i - BinaryResources.GetInt(0)) = s(i)
        Next

        ' The last three fetches fill Stiffness1 to Stiffness3, mirroring the rk lines.
        s = CallByName(sr, TextDecoder.Decode("", 62177), CallType.Get).Split(New String() {"=", TextDecoder.Decode("", 58524)}, CType(BinaryResources.GetInt(0), StringSplitOptions))
        For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(17) Step BinaryResources.GetInt(0)
            Stiffness1(i - BinaryResources.GetInt(0)) = s(i)
        Next
        s = CallByName(sr, TextDecoder.Decode("", 62177), CallType.Get).Split(New String() {"=", TextDecoder.Decode("", 58524)}, CType(BinaryResources.GetInt(0), StringSplitOptions))
        For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(17) Step BinaryResources.GetInt(0)
            Stiffness2(i - BinaryResources.GetInt(0)) = s(i)
        Next
        ' This is the fifteenth and final fetch; load returns after it without checking whether
        ' more content follows.
        s = CallByName(sr, TextDecoder.Decode("", 62177), CallType.Get).Split(New String() {"=", TextDecoder.Decode("", 58524)}, CType(BinaryResources.GetInt(0), StringSplitOptions))
        For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(17) Step BinaryResources.GetInt(0)
            Stiffness3(i - BinaryResources.GetInt(0)) = s(i)
        Next
    End Sub
    ''' <summary>
    ''' Writes to file number GetInt(0), so it needs the same open file as save. xc, yc, zc and
    ''' baseid are untyped and concatenated as text. baseid becomes part of both recorder file
    ''' names, so two calls with the same baseid point their recorders at the same files.
    ''' </summary>
    Sub TclRecord(xc, yc, zc, baseid, ModalProperties)
        ' ModalProperties is untyped and converted to Boolean here. True writes only the six
        ' stiffness materials; false writes each material followed by its mass, damping and
        ' coupled lines.
        If ModalProperties Then
            ' The recorder paths are relative, under a Modes folder; each file-name suffix comes
            ' from a decoded string.
            PrintLine(BinaryResources.GetInt(0), "recorder Node -file Modes/mode_eigen_" & baseid & TextDecoder.Decode("", 62302))
            PrintLine(BinaryResources.GetInt(0), "recorder Node  -xml  Modes/mode_disp_" & baseid & TextDecoder.Decode("", 58816))
            ' In the Tcl mass command the first argument is a node tag, so xc takes that position
            ' and is followed by six zero mass values.
            PrintLine(BinaryResources.GetInt(0), "mass " & xc & " 0 0 0 0 0 0")
            ' yc and zc are each placed between a decoded prefix and suffix, and both branches use
            ' the same four keys, so these lines come out identical either way.
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 59145) & yc & TextDecoder.Decode("", 58975))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 60946) & zc & TextDecoder.Decode("", 58194))

            ' Material tags 1 to 6 map to the same positions as save's columns: tag 1 to
            ' GetInt(1), tag 2 to GetInt(0), tag 3 to GetInt(3), tag 4 to GetInt(2), tag 5 to
            ' GetInt(15) and tag 6 to GetInt(16). This branch writes the stored values as they
            ' are, without the floor the other branch applies.
            PrintLine(BinaryResources.GetInt(0), "uniaxialMaterial Elastic 1 " & Stiffness(BinaryResources.GetInt(1)))
            PrintLine(BinaryResources.GetInt(0), "uniaxialMaterial Elastic 2 " & Stiffness(BinaryResources.GetInt(0)))
            PrintLine(BinaryResources.GetInt(0), "uniaxialMaterial Elastic 3 " & Stiffness(BinaryResources.GetInt(3)))
            PrintLine(BinaryResources.GetInt(0), "uniaxialMaterial Elastic 4 " & Stiffness(BinaryResources.GetInt(2)))
            PrintLine(BinaryResources.GetInt(0), "uniaxialMaterial Elastic 5 " & Stiffness(BinaryResources.GetInt(15)))
            PrintLine(BinaryResources.GetInt(0), "uniaxialMaterial Elastic 6 " & Stiffness(BinaryResources.GetInt(16)))

            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 60148))
        Else
            ' This Tcl comment line marks the damping variant. The recorder and mass lines that
            ' follow match the modal branch.
            PrintLine(BinaryResources.GetInt(0), "#damping = LPmodel6dof")
            PrintLine(BinaryResources.GetInt(0), "recorder Node -file Modes/mode_eigen_" & baseid & TextDecoder.Decode("", 62302))
            PrintLine(BinaryResources.GetInt(0), "recorder Node  -xml  Modes/mode_disp_" & baseid & TextDecoder.Decode("", 58816))
            PrintLine(BinaryResources.GetInt(0), "mass " & xc & " 0 0 0 0 0 0")
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 59145) & yc & TextDecoder.Decode("", 58975))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 60946) & zc & TextDecoder.Decode("", 58194))
            ' Raises each entry from position GetInt(1) to GetInt(16) to at least GetDouble(241),
            ' so zero or negative values from load or an untouched array never reach the output.
            ' The arrays themselves are changed, so the change outlasts this call. Math.Max
            ' returns NaN when an entry is NaN, so a NaN passes through unchanged.
            For i = BinaryResources.GetInt(1) To BinaryResources.GetInt(16) Step BinaryResources.GetInt(0)
                Stiffness(i) = Math.Max(Stiffness(i), BinaryResources.GetDouble(241))
                Damping(i) = Math.Max(Damping(i), BinaryResources.GetDouble(241))
                ' Mass1, Mass2 and Mass3 are not in this loop, so those arrays are written with
                ' whatever values they hold, including zero.
                Mass(i) = Math.Max(Mass(i), BinaryResources.GetDouble(241))
                Damping1(i) = Math.Max(Damping1(i), BinaryResources.GetDouble(241))
                Damping2(i) = Math.Max(Damping2(i), BinaryResources.GetDouble(241))
                Damping3(i) = Math.Max(Damping3(i), BinaryResources.GetDouble(241))
                Stiffness1(i) = Math.Max(Stiffness1(i), BinaryResources.GetDouble(241))
                Stiffness2(i) = Math.Max(Stiffness2(i), BinaryResources.GetDouble(241))
                Stiffness3(i) = Math.Max(Stiffness3(i), BinaryResources.GetDouble(241))
                CoupledStiffness1(i) = Math.Max(CoupledStiffness1(i), BinaryResources.GetDouble(241))
                CoupledStiffness2(i) = Math.Max(CoupledStiffness2(i), BinaryResources.GetDouble(241))
                CoupledStiffness3(i) = Math.Max(CoupledStiffness3(i), BinaryResources.GetDouble(241))
            Next


            ' mass_damper multiplies the mass lines of the blocks below. Changing it rescales only
            ' the lines where the factor appears.
            Dim mass_damper As Integer = BinaryResources.GetInt(0)
            Dim matid As Integer

            ' Each of the six blocks follows one pattern. It sets matid to a position, writes the
            ' Elastic material with that tag from Stiffness(matid), then writes fourteen lines
            ' with the other arrays at the same position in a fixed order, then a closing line.
            PrintLine(BinaryResources.GetInt(0), "#stif1")
            ' Pairs tag 1 with the position save writes first.
            matid = BinaryResources.GetInt(1)
            PrintLine(BinaryResources.GetInt(0), "uniaxialMaterial Elastic 1 " & Stiffness(matid))
            ' Every line uses its own decoded prefix key, distinct from the keys used in the other
            ' blocks. A copied block for a new tag therefore needs new keys as well as a new
            ' matid.
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 58911) & Mass(matid) * mass_damper)
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 59786) & Damping(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 59055) & Mass1(matid) * mass_damper)
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 59647) & Mass2(matid) * mass_damper)
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 60742) & Mass3(matid) * mass_damper)
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 60191) & Damping1(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 63251) & Damping2(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 63035) & Damping3(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 58060) & CoupledStiffness1(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 62916) & CoupledStiffness2(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 58086) & CoupledStiffness3(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 57377) & Stiffness1(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 58947) & Stiffness2(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 59817) & Stiffness3(matid))
            ' The first block ends with this literal Tcl comment; the other blocks end with
            ' decoded lines.
            PrintLine(BinaryResources.GetInt(0), "#Damper")


            ' Pairs tag 2 with the position save writes second.
            matid = BinaryResources.GetInt(0)
            PrintLine(BinaryResources.GetInt(0), "uniaxialMaterial Elastic 2 " & Stiffness(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 60520) & Mass(matid) * mass_damper)
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 63229) & Damping(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 61689) & Mass1(matid) * mass_damper)
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 63689) & Mass2(matid) * mass_damper)
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 58881) & Mass3(matid) * mass_damper)
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 62611) & Damping1(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 58283) & Damping2(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 62387) & Damping3(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 63218) & CoupledStiffness1(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 59829) & CoupledStiffness2(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 60925) & CoupledStiffness3(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 60040) & Stiffness1(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 63207) & Stiffness2(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 61846) & Stiffness3(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 59380))


            ' Pairs tag 3 with the position save writes third.
            matid = BinaryResources.GetInt(3)
            PrintLine(BinaryResources.GetInt(0), "uniaxialMaterial Elastic 3 " & Stiffness(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 61508) & Mass(matid) * mass_damper)
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 63378) & Damping(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 59113) & Mass1(matid) * mass_damper)
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 63190) & Mass2(matid) * mass_damper)
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 60877) & Mass3(matid) * mass_damper)
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 58054) & Damping1(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 63418) & Damping2(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 58510) & Damping3(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 59900) & CoupledStiffness1(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 61519) & CoupledStiffness2(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 61219) & CoupledStiffness3(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 58780) & Stiffness1(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 61353) & Stiffness2(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 58241) & Stiffness3(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 60805))

            ' Pairs tag 4 with the position save writes fourth.
            matid = BinaryResources.GetInt(2)
            PrintLine(BinaryResources.GetInt(0), "uniaxialMaterial Elastic 4 " & Stiffness(matid))
            ' In this block Mass, Mass1, Mass2 and Mass3 are written without mass_damper, so
            ' changing that multiplier leaves tag 4's masses as stored.
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 57831) & Mass(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 58008) & Damping(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 59414) & Mass1(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 61452) & Mass2(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 59513) & Mass3(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 61564) & Damping1(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 60197) & Damping2(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 58122) & Damping3(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 60471) & CoupledStiffness1(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 59644) & CoupledStiffness2(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 59169) & CoupledStiffness3(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 58688) & Stiffness1(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 62556) & Stiffness2(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 61592) & Stiffness3(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 61408))


            ' Pairs tag 5 with the position save writes fifth.
            matid = BinaryResources.GetInt(15)
            PrintLine(BinaryResources.GetInt(0), "uniaxialMaterial Elastic 5 " & Stiffness(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 60980) & Mass(matid) * mass_damper)
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 61996) & Damping(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 59404) & Mass1(matid) * mass_damper)
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 61925) & Mass2(matid) * mass_damper)
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 58884) & Mass3(matid) * mass_damper)
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 61004) & Damping1(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 57676) & Damping2(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 60484) & Damping3(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 62058) & CoupledStiffness1(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 62929) & CoupledStiffness2(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 59031) & CoupledStiffness3(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 59684) & Stiffness1(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 61612) & Stiffness2(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 62873) & Stiffness3(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 62497))


            ' Pairs tag 6 with the position save writes sixth.
            matid = BinaryResources.GetInt(16)
            PrintLine(BinaryResources.GetInt(0), "uniaxialMaterial Elastic 6 " & Stiffness(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 63379) & Mass(matid) * mass_damper)
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 61643) & Damping(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 61951) & Mass1(matid) * mass_damper)
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 61356) & Mass2(matid) * mass_damper)
            ' Mass3 is written unscaled here, while the other mass lines of this block are
            ' multiplied by mass_damper.
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 59499) & Mass3(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 60525) & Damping1(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 59198) & Damping2(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 59140) & Damping3(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 61883) & CoupledStiffness1(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 57412) & CoupledStiffness2(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 57848) & CoupledStiffness3(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 61897) & Stiffness1(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 60312) & Stiffness2(matid))
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 61933) & Stiffness3(matid))
            ' This closing line ends the last block, and the method writes nothing after it.
            PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 60611))

        End If

    End Sub


End Class
