Imports System.Text.Json.JsonSerializer
Imports System.IO

Partial Module CostReports


    ''' <summary>
    ''' Reads the whole options file into one string and walks it field by field. SI marks the start
    ''' of the next field and LI the next delimiter: APO separates fields and a line end follows the
    ''' last field of each record. Each field is assigned to C_RM by implicit conversion from
    ''' String, so numbers convert with the current culture, and text that cannot convert throws
    ''' InvalidCastException out of this Sub.
    ''' </summary>
    Public Sub Open_Default_GeneralOPTIONS(ByRef C_RM As CostInputs, FileName As String, ByRef APO As String)
        Dim fi As Integer
        Dim FilN As String = ""
        Dim TMPNAME As String = ""
        Dim lin As String
        Dim LTXT As Integer
        FilN = FileName
        Try
            ' Uses the fixed file number 1. If the first open fails, number 1 is closed in case it
            ' is still open and the open is tried once more; a second failure reaches the outer
            ' Catch.
            fi = 1
            Try
                FileOpen(fi, FilN, OpenMode.Input)
            Catch ex As Exception
                FileClose({fi})
                FileOpen(fi, FilN, OpenMode.Input)
            End Try
            Do Until EOF(fi)
                lin = LineInput(fi)
                ' LineInput drops each line's ending, so every line is re-terminated with vbCrLf.
                ' The parser below relies on that two-character ending whatever the file itself
                ' used.
                TMPNAME += lin & vbCrLf
            Loop
            LTXT = TMPNAME.Length()
        Catch ex As Exception
            ' A missing or unreadable file shows a message and jumps to out before any field of
            ' C_RM is assigned.
            MsgBox("Could not find File " & FilN)
            GoTo out
        End Try

        Dim SI As Integer
        Dim LI As Integer

        ' Each step below advances SI by the field length plus 1, so APO must be a single
        ' character. With APO ";" and text "A;B;", field A leaves SI at 2, the start of B. If a
        ' delimiter is absent, IndexOf returns -1 and Substring throws ArgumentOutOfRangeException
        ' to the caller.
        SI = 0
        LI = TMPNAME.IndexOf(APO, SI)

        'Country
        lin = TMPNAME.Substring(SI, LI - SI)
        ' Fields are matched by position, not by name. The first record holds country, state,
        ' city, the three city multipliers, two ZIP fields and Use_Mtot, in that order.
        C_RM.CountryDes = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        'State
        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.StateDes = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        'City
        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.CityCST.City = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        'm_mat
        lin = TMPNAME.Substring(SI, LI - SI)
        ' The multipliers are Doubles, so the text converts with the current culture's decimal
        ' separator.
        C_RM.CityCST.M_mat = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        'm_inst
        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.CityCST.M_Inst = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        'm_tot
        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.CityCST.M_Tot = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        ' The ZIP fields are Strings and are stored as read.
        C_RM.CityCST.ZIP1 = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)


        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.CityCST.ZIP2 = lin
        SI = SI + lin.Length + 1
        ' The ninth field ends the record, so its end is found by searching for the line break
        ' instead of APO.
        LI = TMPNAME.IndexOf(vbCrLf, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.CityCST.Use_Mtot = lin
        ' Adding 2 skips the carriage return and line feed, which puts SI on the first field of
        ' the next record.
        SI = SI + lin.Length + 2
        LI = TMPNAME.IndexOf(APO, SI)

        ' The second record holds the currency description, the curve value and the auto-convert
        ' flag.
        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.CUR.DES = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.CUR.CurveValue = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(vbCrLf, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        ' Boolean fields take any text VB converts to Boolean, such as True or False, or a number
        ' where nonzero means True.
        C_RM.Currency_AutoConvert = lin
        SI = SI + lin.Length + 2
        LI = TMPNAME.IndexOf(APO, SI)

        ' The third record holds the length option, Exc_L, Exc_PER and Exc_Lsup.
        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.Use_Length = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.Exc_L = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.Exc_PER = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(vbCrLf, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.Exc_Lsup = lin
        SI = SI + lin.Length + 2
        LI = TMPNAME.IndexOf(APO, SI)

        ' The fourth record holds the duration input type, the days per stage and the total days.
        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.TimeType = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.TimePerStage = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(vbCrLf, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.TimeTotal = lin
        SI = SI + lin.Length + 2
        LI = TMPNAME.IndexOf(APO, SI)

        ' The fifth record holds seven excavation fields, from the multiplier flag through
        ' MassFactor.
        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_EXC.Use_Exc_Mult = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_EXC.Exc_Mult = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_EXC.VOL_EXP = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)


        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_EXC.Use_Mcompact = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        ' Use_Sizefactors is declared As Object, so it keeps the text itself rather than a
        ' converted Boolean.
        C_RM.C_EXC.Use_Sizefactors = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_EXC.FrictionFactor = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(vbCrLf, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_EXC.MassFactor = lin
        SI = SI + lin.Length + 2
        LI = TMPNAME.IndexOf(APO, SI)

        ' The sixth record holds the contamination type, D1, D2, CP, ContaminationM and the three
        ' MC values.
        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_EXC.ContaminationType = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_EXC.D1 = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_EXC.D2 = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_EXC.CP = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_EXC.ContaminationM = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        ' MC is reallocated to three elements (indices 0 to 2) before the first one is stored;
        ' ReDim without Preserve discards any array it held.
        ReDim C_RM.C_EXC.MC(2)
        C_RM.C_EXC.MC(0) = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_EXC.MC(1) = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(vbCrLf, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_EXC.MC(2) = lin
        SI = SI + lin.Length + 2
        LI = TMPNAME.IndexOf(APO, SI)

        ' The seventh record holds ten dewatering fields, from the include flags through the well
        ' and pump settings to Wells_User.
        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_WTR.Include = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_WTR.Include_Pumps = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_WTR.Include_wells = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        ' Wells_Nuser is Int32, so a fractional value is rounded by the conversion, half to even,
        ' and "2.5" becomes 2.
        C_RM.C_WTR.Wells_Nuser = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_WTR.Wells_ST_D = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_WTR.Pumps_Nwell = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_WTR.Pumps_Nuser = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_WTR.Pumps_User = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_WTR.Wells_SP = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(vbCrLf, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_WTR.Wells_User = lin
        SI = SI + lin.Length + 2
        LI = TMPNAME.IndexOf(APO, SI)

        ' The eighth record holds ten tieback fields and ends with grout_Over.
        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_TB.S_Type = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_TB.Use_M_Obstruct = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_TB.M_Obstruct = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_TB.R_Type = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_TB.Use_Header = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_TB.Header = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_TB.UseSizeFactors = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_TB.FactorF = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_TB.FactorM = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(vbCrLf, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_TB.grout_Over = lin
        SI = SI + lin.Length + 2
        LI = TMPNAME.IndexOf(APO, SI)

        ' The ninth record holds the slab fields Mties, Mtop and Conventional.
        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_SLB.Mties = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_SLB.Mtop = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(vbCrLf, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_SLB.Conventional = lin
        SI = SI + lin.Length + 2
        LI = TMPNAME.IndexOf(APO, SI)

        ' The tenth record holds the wale include flag, WaleFlag and WaleRateD.
        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_WALE.Include = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_WALE.WaleFlag = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(vbCrLf, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_WALE.WaleRateD = lin
        SI = SI + lin.Length + 2
        LI = TMPNAME.IndexOf(APO, SI)

        ' The eleventh record holds ten wall fields. M_Obstruct comes before its Use_M_Obstruct
        ' flag, the reverse of the tieback record.
        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_WALL.SP_Type = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)


        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_WALL.SHP_Type = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_WALL.SW_Over = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_WALL.SW_M_R = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_WALL.M_Obstruct = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)


        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_WALL.Use_M_Obstruct = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_WALL.FactorF = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_WALL.FactorM = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_WALL.Use_SizeFactors = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(vbCrLf, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.C_WALL.DoNotAllowLessThan1 = lin
        SI = SI + lin.Length + 2
        LI = TMPNAME.IndexOf(APO, SI)


        ' The twelfth and last record holds the four mark-up include flags, their four percentages
        ' and Use_total_M.
        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.Include_MOB = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.Include_Over = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.Include_Cont = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.Include_MGlobal = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.P_MOB = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.P_Over = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.P_Cont = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(APO, SI)

        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.M_Global = lin
        SI = SI + lin.Length + 1
        LI = TMPNAME.IndexOf(vbCrLf, SI)

        ' Every line read was re-terminated with vbCrLf, so the line break that ends this final
        ' field is always present in TMPNAME.
        lin = TMPNAME.Substring(SI, LI - SI)
        C_RM.Use_total_M = lin
        SI = SI + lin.Length + 2

' Reached after a full parse or from the read failure; any error from closing is caught and
' ignored.
out:
        Try
            FileClose({fi})
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Gets the file text from Default_GeneralCost_To_String through the ByRef lin, passing the
    ''' current version. It writes that text with one PrintLine, which adds a line end, to file
    ''' number 1199. Errors while opening or writing are caught and ignored, so the caller sees no
    ''' sign of a failed save.
    ''' </summary>
    Public Sub Save_Default_GeneralCost(ByRef C_RM As CostInputs, FileName As String, ByRef C_RMC As Currency, ByRef UnitSystem As Integer, ByRef apo As String, ByRef CM As CountryLookup.ProjectModel)
        Dim fi As Integer = 1199
        Dim lin As String
        Default_GeneralCost_To_String(C_RM, FileName, lin, UnitSystem, apo, UnitConversions.MyVersion, CM)
        Try
            FileOpen(fi, FileName, OpenMode.Output)

            PrintLine(fi, lin)
            FileClose({fi})
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same write pattern as Save_Default_GeneralCost, with the text built by
    ''' Deep_Cost_Options_To_String from C_RM and APO.
    ''' </summary>
    Public Sub Save_Default_GeneralOptions(ByRef C_RM As CostInputs, FileName As String, ByRef APO As String)
        Dim fi As Integer = 1199
        Dim lin As String

        Deep_Cost_Options_To_String(lin, C_RM, APO, UnitConversions.MyVersion)
        Try
            ' OpenMode.Output creates the file, or overwrites it if it already exists.
            FileOpen(fi, FileName, OpenMode.Output)
            PrintLine(fi, lin)
            FileClose({fi})
        Catch ex As Exception
        End Try
    End Sub
    ' The cost options file starts with the version on a line of its own: written with this line end,
    ' read back up to its carriage return (Open_DeepCostOptions), which GetTextToCharNew passes with its line feed.
    Private Const PrintLineUsedObjects As String = vbCrLf
    ''' <summary>
    ''' ChrW(13) is the carriage return, the first of the two characters in vbCrLf.
    ''' </summary>
    Private Const charA As Char = ChrW(13)
    ' The default general cost file under the program's folder (ProjectFolder holds no trailing separator),
    ' read by Default_GeneralCost_To_String: no file names it, so its value is its own name.
    Private Const DeepCostsFile As String = "\DeepCostsFile"
    ''' <summary>
    ''' Writes one file in three parts, in this order: the version line, the options text for C_RM,
    ''' and the general cost text built from the project model. A reader has to consume the parts in
    ''' the same order.
    ''' </summary>
    Public Sub Save_DeepCostOptions(ByRef C_RM As CostInputs, FileName As String, ByRef C_RMC As Currency, ByRef APO As String, ByRef Data As CountryLookup.ProjectModel)
        Dim fi As Integer = 1199
        Dim lin As String
        Dim lin2 As String = ""


        ' lin starts as Nothing, and VB concatenation treats Nothing as an empty string, so the
        ' text begins with the version and its line end.
        lin &= UnitConversions.MyVersion & PrintLineUsedObjects
        '1 - Deep_Cost_Options_To_String
        Deep_Cost_Options_To_String(lin, C_RM, APO, UnitConversions.MyVersion)
        '2 - Default General Cost to String
        Dim NewFileName As String = ProjectFolder & DeepCostsFile
        ' The general cost text comes from Data.CostInputs(0) and the project's unit system, not
        ' from C_RM, so the model must hold at least one cost input. lin2 is filled through its
        ' ByRef parameter.
        Default_GeneralCost_To_String(Data.CostInputs(0), NewFileName, lin2, Data.GeneralInfo.UnitSystem, APO, UnitConversions.MyVersion, Data)
        ' The general cost text is appended straight after the options text, with no separator
        ' added here.
        lin &= lin2

        Try
            ' As in the other save routines, output mode replaces the file and any failure is
            ' swallowed by the empty Catch.
            FileOpen(fi, FileName, OpenMode.Output)
            PrintLine(fi, lin)
            FileClose({fi})
        Catch ex As Exception
        End Try
    End Sub


End Module
