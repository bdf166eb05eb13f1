' Rebuilds a CostReports.CostInputs record from one long text string by walking it left to right
' with a shared cursor. Each value is cut out with IndexOf and Substring up to the next separator
' and stored in a fixed field order. The order is the top-level country and state, then the
' CityCST, CUR, C_EXC, C_WTR, C_TB, C_SLB, C_WALE and C_WALL groups, then the global include and
' percentage fields. The cursor is passed ByRef, so the caller can keep reading from where this
' routine stops. The version number decides which fields appear after Exc_L and whether UnitSystem
' is read at the end.
Partial Module CostReports

    ''' <summary>
    ''' Reads in a strict sequence. Each read starts at index, takes the text up to the next [end]
    ''' (or up to vbNewLine for the last value on a line), stores it, then moves index past the
    ''' value and its separator. Moving, adding or removing one read shifts every later field, so
    ''' the read order must match the layout of the string exactly. On return, index points just
    ''' after the last value consumed.
    ''' </summary>
    Sub String_To_Deep_Cost_Options(ByRef version As Double, ByRef longstring As String, ByRef COstplan As CostReports.CostInputs, ByRef index As Integer, ByRef [end] As String)
        ' IndexOf searches from index, so ind is the first separator at or after the cursor. If
        ' none is found it returns -1, the length given to Substring becomes negative, and
        ' Substring throws ArgumentOutOfRangeException. A truncated string therefore ends the
        ' parse with an exception instead of leaving later fields blank.
        Dim ind As Integer = longstring.IndexOf([end], index)

        ' The value is the text between the cursor and the separator. When the separator sits
        ' right at the cursor the length is zero, and the field receives an empty string.
        Dim newstr As String = longstring.Substring(index, ind - index)
        ' CountryDes and StateDes open the first line, ahead of the seven CityCST values.
        COstplan.CountryDes = newstr
        ' The cursor skips the value plus two characters, which assumes the separator takes up two
        ' characters. Example: with index 10 and the separator found at 13, the value is the three
        ' characters at 10 to 12 and index becomes 15. If [end] had another length, the cursor
        ' would drift and every later value would be cut in the wrong place.
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.StateDes = newstr
        index = index + newstr.Length + 2


        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        ' From here the values go into the CityCST sub-record, ending with Use_Mtot.
        COstplan.CityCST.City = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.CityCST.M_mat = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.CityCST.M_Inst = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.CityCST.M_Tot = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.CityCST.ZIP1 = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.CityCST.ZIP2 = newstr
        index = index + newstr.Length + 2

        ' Use_Mtot is the last value on its line, so the search is for vbNewLine rather than
        ' [end].
        ind = longstring.IndexOf(vbNewLine, index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.CityCST.Use_Mtot = newstr
        ' After a line-ending value the cursor skips three characters past the value: the carriage
        ' return and line feed of vbNewLine plus one more. The next line's first value therefore
        ' starts one character after the line break. The same +3 step follows every vbNewLine read
        ' below.
        index = index + newstr.Length + 3

        ' The CUR values and Currency_AutoConvert make up the next line.
        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.CUR.DES = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.CUR.CurveValue = newstr
        index = index + newstr.Length + 2

        ' Currency_AutoConvert closes that line.
        ind = longstring.IndexOf(vbNewLine, index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.Currency_AutoConvert = newstr
        index = index + newstr.Length + 3

        ' Use_Length and Exc_L are read for every version; what follows them depends on version.
        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.Use_Length = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.Exc_L = newstr
        index = index + newstr.Length + 2
        ' Exactly 37 takes this branch, where Exc_PER closes the line and Exc_Lsup is not read, so
        ' Exc_Lsup keeps whatever value COstplan already held. Any other version of 20 or more
        ' reads Exc_PER with [end] and then Exc_Lsup as the last value on the line. Below 20
        ' neither field is read and no line break is consumed, so the TimeType read starts right
        ' after Exc_L.
        If version = 37 Then

            ind = longstring.IndexOf(vbNewLine, index)
            newstr = longstring.Substring(index, ind - index)
            COstplan.Exc_PER = newstr
            index = index + newstr.Length + 3
        ElseIf version >= 20 Then

            ind = longstring.IndexOf([end], index)
            newstr = longstring.Substring(index, ind - index)
            COstplan.Exc_PER = newstr
            index = index + newstr.Length + 2

            ind = longstring.IndexOf(vbNewLine, index)
            newstr = longstring.Substring(index, ind - index)
            COstplan.Exc_Lsup = newstr
            index = index + newstr.Length + 3
        End If
        ' TimeType, TimePerStage and TimeTotal form one line, which TimeTotal closes.
        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.TimeType = newstr
        index = index + newstr.Length + 2


        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.TimePerStage = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf(vbNewLine, index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.TimeTotal = newstr
        index = index + newstr.Length + 3

        ' The C_EXC group follows: seven values up to MassFactor end one line, then
        ' ContaminationType through MC(3) fill the next line.
        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_EXC.Use_Exc_Mult = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_EXC.Exc_Mult = newstr
        index = index + newstr.Length + 2


        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_EXC.VOL_EXP = newstr
        index = index + newstr.Length + 2


        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_EXC.Use_Mcompact = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_EXC.Use_Sizefactors = newstr
        index = index + newstr.Length + 2


        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_EXC.FrictionFactor = newstr
        index = index + newstr.Length + 2

        ' MassFactor ends the first C_EXC line.
        ind = longstring.IndexOf(vbNewLine, index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_EXC.MassFactor = newstr
        index = index + newstr.Length + 3

        ' The second C_EXC line has eight values: five named fields and then three MC entries.
        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_EXC.ContaminationType = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_EXC.D1 = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_EXC.D2 = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_EXC.CP = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_EXC.ContaminationM = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        ' ReDim without Preserve allocates a fresh array with indices 0 to 3 and discards any
        ' earlier MC contents. Only elements 1, 2 and 3 are filled from the string, so element 0
        ' keeps its type's default value.
        ReDim COstplan.C_EXC.MC(3)
        COstplan.C_EXC.MC(1) = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_EXC.MC(2) = newstr
        index = index + newstr.Length + 2

        ' MC(3) closes the second C_EXC line.
        ind = longstring.IndexOf(vbNewLine, index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_EXC.MC(3) = newstr
        index = index + newstr.Length + 3


        ' The C_WTR group has ten values, and the last, Wells_User, ends the line.
        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_WTR.Include = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_WTR.Include_Pumps = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_WTR.Include_wells = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_WTR.Wells_Nuser = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_WTR.Wells_ST_D = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_WTR.Pumps_Nwell = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_WTR.Pumps_Nuser = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_WTR.Pumps_User = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_WTR.Wells_SP = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf(vbNewLine, index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_WTR.Wells_User = newstr
        index = index + newstr.Length + 3


        ' The C_TB group has ten values, ending with grout_Over at the line break.
        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_TB.S_Type = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_TB.Use_M_Obstruct = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_TB.M_Obstruct = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_TB.R_Type = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_TB.Use_Header = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_TB.Header = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_TB.UseSizeFactors = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_TB.FactorF = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_TB.FactorM = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf(vbNewLine, index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_TB.grout_Over = newstr
        index = index + newstr.Length + 3


        ' C_SLB holds three values on one line, closed by Conventional.
        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_SLB.Mties = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_SLB.Mtop = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf(vbNewLine, index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_SLB.Conventional = newstr
        index = index + newstr.Length + 3


        ' C_WALE holds three values on one line, closed by WaleRateD.
        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_WALE.Include = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_WALE.WaleFlag = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf(vbNewLine, index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_WALE.WaleRateD = newstr
        index = index + newstr.Length + 3


        ' The C_WALL group has ten values, ending with DoNotAllowLessThan1 at the line break.
        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_WALL.SP_Type = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_WALL.SHP_Type = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_WALL.SW_Over = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_WALL.SW_M_R = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_WALL.M_Obstruct = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_WALL.Use_M_Obstruct = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_WALL.FactorF = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_WALL.FactorM = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_WALL.Use_SizeFactors = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf(vbNewLine, index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.C_WALL.DoNotAllowLessThan1 = newstr
        index = index + newstr.Length + 3


        ' The last positional line holds top-level fields: four Include_ values, then P_MOB,
        ' P_Over, P_Cont and M_Global, closed by Use_total_M.
        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.Include_MOB = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.Include_Over = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.Include_Cont = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.Include_MGlobal = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.P_MOB = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.P_Over = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.P_Cont = newstr
        index = index + newstr.Length + 2

        ind = longstring.IndexOf([end], index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.M_Global = newstr
        index = index + newstr.Length + 2


        ' Use_total_M is the last value read by position. After it, index points past its line
        ' break, which is where the UnitSystem read below begins for version 34 and later.
        ind = longstring.IndexOf(vbNewLine, index)
        newstr = longstring.Substring(index, ind - index)
        COstplan.Use_total_M = newstr
        index = index + newstr.Length + 3


        ' Only version 34 and later read UnitSystem; for older versions the field is left as it
        ' was.
        If version >= 34 Then
            ' GetTextToCharNew is given the string, the current cursor and a comma. CInt then
            ' turns its result into an Integer, rounding any fractional value.
            COstplan.UnitSystem = CInt(UnitConversions.GetTextToCharNew(longstring, index, ","c))
        End If

    End Sub


End Module
