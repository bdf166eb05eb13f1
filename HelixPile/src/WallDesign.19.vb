#Region "Section Samples"

Partial Module WallDesign
    ''' <summary>Kinds of a wall's diaphragm slab (Diaphragm.Type)</summary>
    Private Enum eSlabType
        ''' <summary>
        ''' Slabs whose Type equals this value get their flange width and web thickness made equal
        ''' after each slab record is read in the multiple-slab branch below.
        ''' </summary>
        StayInPlace = 0
    End Enum
    ''' <summary>
    ''' Reads a wall instance from its text and returns the position after it.
    ''' Values missing from older versions get their defaults.
    ''' </summary>
    Public Function StringToWallInstance(ByRef myText As String, StartPosition As Integer, myVersion As Double, ByRef myDelimiter As String,
                                                CreateDefaultNameIfNecessary As Boolean,
                                                ByRef myWall As WallAnalysis.RetainingWall, ByRef myBeams As List(Of StageListHelpers.StageSettings), ByRef GenInput As ProjectInfoHelper.ProjectInfo2, ByRef GeneralSettings As CountryLookup.ProjectModel) As Integer
        ' myString holds the string form of a value already assigned to a field, and its length
        ' decides how far counter moves; myVal holds raw field text, so its length matches the
        ' text exactly.
        Dim myString As String
        Dim myVal As String

        ' Collects the section properties read below: materials, dimensions, slabs, sheet piles,
        ' beams and the version-gated options. Wall-level values such as position, length and
        ' friction go to myWall instead.
        Dim myWallSec As New Wall

        Dim counter As Integer

        Dim i As Integer
        Dim stringend As Integer

        ' Upper bound handed to every GetTextToChar call, so no field read runs past the end of
        ' myText less GetInt(0) characters.
        stringend = myText.Length - BinaryResources.GetInt(0)

        ' counter is the single read position for the whole record; every field, helper parser and
        ' version gate below moves it forward in file order, so the read order here must match the
        ' layout of the text.
        counter = StartPosition

        ' The name ends its group, so the terminator argument is empty and the advance adds
        ' GetInt(3) instead of GetInt(0) to step past the end of the group.
        myWall.Name = GetTextToChar(myText, counter, stringend, "", BinaryResources.GetInt(0))
        ' The advance uses the length of the assigned value's string form, so it stays aligned
        ' only while that form has the same length as the text in the file.
        myString = myWall.Name.ToString
        counter += myString.Length + BinaryResources.GetInt(3)

        ' GetTextToCharNew is never followed by a manual advance, so it moves counter past the
        ' field and its terminator by itself; the four calls read consecutive fields.
        myWall.X = UnitConversions.GetTextToCharNew(myText, counter, myDelimiter)
        myWall.Top = UnitConversions.GetTextToCharNew(myText, counter, myDelimiter)
        myWallSec.Econc = UnitConversions.GetTextToCharNew(myText, counter, myDelimiter)
        myWallSec.Esteel = UnitConversions.GetTextToCharNew(myText, counter, myDelimiter)

        ' From here on, each GetTextToChar read is followed by its own advance: field length plus
        ' GetInt(0) after a myDelimiter terminator, or plus GetInt(3) when the terminator argument
        ' is empty and the field closes its group.
        myWallSec.Fc = GetTextToChar(myText, counter, stringend, myDelimiter, BinaryResources.GetInt(0))
        myString = myWallSec.Fc.ToString
        counter += myString.Length + BinaryResources.GetInt(0)

        myWallSec.FyRebar = GetTextToChar(myText, counter, stringend, myDelimiter, BinaryResources.GetInt(0))
        myString = myWallSec.FyRebar.ToString
        counter += myString.Length + BinaryResources.GetInt(0)

        myWallSec.FySteel = GetTextToChar(myText, counter, stringend, myDelimiter, BinaryResources.GetInt(0))
        myString = myWallSec.FySteel.ToString
        counter += myString.Length + BinaryResources.GetInt(0)

        myWall.ELpass = GetTextToChar(myText, counter, stringend, myDelimiter, BinaryResources.GetInt(0))
        myString = myWall.ELpass.ToString
        counter += myString.Length + BinaryResources.GetInt(0)

        myWall.Nd = GetTextToChar(myText, counter, stringend, myDelimiter, BinaryResources.GetInt(0))
        myString = myWall.Nd.ToString
        counter += myString.Length + BinaryResources.GetInt(0)

        myWall.L = GetTextToChar(myText, counter, stringend, myDelimiter, BinaryResources.GetInt(0))
        myString = myWall.L.ToString
        counter += myString.Length + BinaryResources.GetInt(0)

        myWallSec.Lb = GetTextToChar(myText, counter, stringend, myDelimiter, BinaryResources.GetInt(0))
        myString = myWallSec.Lb.ToString
        counter += myString.Length + BinaryResources.GetInt(0)

        myWallSec.S = GetTextToChar(myText, counter, stringend, myDelimiter, BinaryResources.GetInt(0))
        myString = myWallSec.S.ToString
        counter += myString.Length + BinaryResources.GetInt(0)

        myWallSec.Sact = GetTextToChar(myText, counter, stringend, myDelimiter, BinaryResources.GetInt(0))
        myString = myWallSec.Sact.ToString
        counter += myString.Length + BinaryResources.GetInt(0)

        myWallSec.Spass = GetTextToChar(myText, counter, stringend, myDelimiter, BinaryResources.GetInt(0))
        myString = myWallSec.Spass.ToString
        counter += myString.Length + BinaryResources.GetInt(0)

        ' Reading into myVal first keeps the advance tied to the exact text read, whatever the
        ' conversion of the text into UseElPass produces.
        myVal = GetTextToChar(myText, counter, stringend, myDelimiter, BinaryResources.GetInt(0))
        myWall.UseElPass = myVal
        counter += myVal.Length + BinaryResources.GetInt(0)

        myVal = GetTextToChar(myText, counter, stringend, myDelimiter, BinaryResources.GetInt(0))
        myWallSec.WallType = myVal
        counter += myVal.Length + BinaryResources.GetInt(0)

        ' Width closes this group, hence the empty terminator argument and the GetInt(3) step.
        myVal = GetTextToChar(myText, counter, stringend, "", BinaryResources.GetInt(0))
        myWallSec.Width = myVal
        counter += myVal.Length + BinaryResources.GetInt(3)

        myWall.DFrictionType = GetTextToChar(myText, counter, stringend, myDelimiter, BinaryResources.GetInt(0))
        myString = myWall.DFrictionType.ToString
        counter += myString.Length + BinaryResources.GetInt(0)

        myWall.DFR = GetTextToChar(myText, counter, stringend, myDelimiter, BinaryResources.GetInt(0))
        myString = myWall.DFR.ToString
        counter += myString.Length + BinaryResources.GetInt(0)

        ' DFRP closes the friction group; DFR and DFRP are also the defaults later copied into
        ' DFR_A and DFR_AP for files without those fields.
        myWall.DFRP = GetTextToChar(myText, counter, stringend, "", BinaryResources.GetInt(0))
        myString = myWall.DFRP.ToString
        counter += myString.Length + BinaryResources.GetInt(3)

        ' From here, fields added in later formats are read only when myVersion reaches the gate
        ' for that field; older files skip the read, so counter does not move and defaults apply
        ' where the code sets them.
        If myVersion >= BinaryResources.GetDouble(15) Then
            myWall.Y = GetTextToChar(myText, counter, stringend, "", BinaryResources.GetInt(0))
            myString = myWall.Y.ToString
            counter += myString.Length + BinaryResources.GetInt(3)
        End If

        If myVersion >= BinaryResources.GetDouble(280) Then
            myVal = GetTextToChar(myText, counter, stringend, "", BinaryResources.GetInt(0))
            myWallSec.UseReinforcement = myVal
            counter += myVal.Length + BinaryResources.GetInt(3)
        End If


        ' Files at or below this version hold one diaphragm slab without a slab count, so both
        ' arrays are sized for one slab at index GetInt(1) and its offset is set to the wall
        ' length L.
        If myVersion <= BinaryResources.GetDouble(254) Then
            'old version
            ReDim Preserve myWallSec.Diaphragm(BinaryResources.GetInt(0) - 1)
            ReDim Preserve myWallSec.Offsets(BinaryResources.GetInt(0) - 1)
            myWallSec.Offsets(BinaryResources.GetInt(1)) = myWall.L
            ' StringToSlab parses the slab record starting at counter and returns the position
            ' after it, which becomes the new counter.
            counter = SlabReportHelpers.StringToSlab(myText, counter, myWallSec.Diaphragm(BinaryResources.GetInt(1)), myDelimiter, myVersion, GeneralSettings.GeneralInfo)

            ' The shear rebar fields for the single slab are read only when the version also
            ' passes this gate; otherwise the slab keeps what StringToSlab set.
            If myVersion >= BinaryResources.GetDouble(281) Then
                myVal = GetTextToChar(myText, counter, stringend, myDelimiter, BinaryResources.GetInt(0))
                myWallSec.Diaphragm(BinaryResources.GetInt(1)).IsSpiral = myVal
                counter += myVal.Length + BinaryResources.GetInt(0)
                myVal = GetTextToChar(myText, counter, stringend, myDelimiter, BinaryResources.GetInt(0))
                myWallSec.Diaphragm(BinaryResources.GetInt(1)).ShearRebar.Name = myVal
                counter += myVal.Length + BinaryResources.GetInt(0)
                myVal = GetTextToChar(myText, counter, stringend, myDelimiter, BinaryResources.GetInt(0))
                myWallSec.Diaphragm(BinaryResources.GetInt(1)).ShearRebar.SteelArea = myVal
                counter += myVal.Length + BinaryResources.GetInt(0)
                myVal = GetTextToChar(myText, counter, stringend, myDelimiter, BinaryResources.GetInt(0))
                myWallSec.Diaphragm(BinaryResources.GetInt(1)).ShearRebar.Diameter = myVal
                counter += myVal.Length + BinaryResources.GetInt(0)
                myVal = GetTextToChar(myText, counter, stringend, myDelimiter, BinaryResources.GetInt(0))
                myWallSec.Diaphragm(BinaryResources.GetInt(1)).ShearSpacingHorizontal = myVal
                counter += myVal.Length + BinaryResources.GetInt(0)
                myVal = GetTextToChar(myText, counter, stringend, "", BinaryResources.GetInt(0))
                myWallSec.Diaphragm(BinaryResources.GetInt(1)).ShearSpacingVertical = myVal
                counter += myVal.Length + BinaryResources.GetInt(3)
            End If

        Else
            ' Newer files start the slab block with a slab count and a multiple-slab flag, then
            ' list one record per slab: an offset, the slab, then six shear fields.
            myVal = GetTextToChar(myText, counter, stringend, myDelimiter, BinaryResources.GetInt(0))
            ' The count text is converted implicitly; text that is not a whole number raises an
            ' InvalidCastException and stops the read.
            Dim mySlabNum As Integer = myVal
            counter += myVal.Length + BinaryResources.GetInt(0)

            myVal = GetTextToChar(myText, counter, stringend, "", BinaryResources.GetInt(0))
            myWallSec.UseMultipleSlabs = myVal
            counter += myVal.Length + BinaryResources.GetInt(3)

            ' ReDim Preserve keeps entries already in the arrays and only changes their upper
            ' bounds to fit the slab count.
            ReDim Preserve myWallSec.Diaphragm(mySlabNum + BinaryResources.GetInt(0) - 1)
            ReDim Preserve myWallSec.Offsets(mySlabNum + BinaryResources.GetInt(0) - 1)
            For i = BinaryResources.GetInt(1) To mySlabNum Step BinaryResources.GetInt(0)
                myVal = GetTextToChar(myText, counter, stringend, "", BinaryResources.GetInt(0))
                myWallSec.Offsets(i) = myVal
                counter += myVal.Length + BinaryResources.GetInt(3)
                ' Each slab is parsed straight into its array entry, and the position StringToSlab
                ' returns is where the shear fields of that slab begin.
                counter = SlabReportHelpers.StringToSlab(myText, counter, myWallSec.Diaphragm(i), myDelimiter, myVersion, GeneralSettings.GeneralInfo)
                ' Worked cases: web 0.30 with flange 0.25 leaves both at 0.30; web 0.20 with
                ' flange 0.25 leaves both at 0.25; the larger of the two always wins.
                If myWallSec.Diaphragm(i).Type = eSlabType.StayInPlace Then
                    'ενσωμάτωση του πρασίνου καλουπιού στο μπετον
                    myWallSec.Diaphragm(i).FlangeWidth = Math.Max(myWallSec.Diaphragm(i).WebThickness, myWallSec.Diaphragm(i).FlangeWidth)
                    myWallSec.Diaphragm(i).WebThickness = myWallSec.Diaphragm(i).FlangeWidth
                End If

                myVal = GetTextToChar(myText, counter, stringend, myDelimiter, BinaryResources.GetInt(0))
                myWallSec.Diaphragm(i).IsSpiral = myVal
                counter += myVal.Length + BinaryResources.GetInt(0)

                myVal = GetTextToChar(myText, counter, stringend, myDelimiter, BinaryResources.GetInt(0))
                myWallSec.Diaphragm(i).ShearRebar.Name = myVal
                counter += myVal.Length + BinaryResources.GetInt(0)

                myVal = GetTextToChar(myText, counter, stringend, myDelimiter, BinaryResources.GetInt(0))
                myWallSec.Diaphragm(i).ShearRebar.SteelArea = myVal
                counter += myVal.Length + BinaryResources.GetInt(0)

                myVal = GetTextToChar(myText, counter, stringend, myDelimiter, BinaryResources.GetInt(0))
                myWallSec.Diaphragm(i).ShearRebar.Diameter = myVal
                counter += myVal.Length + BinaryResources.GetInt(0)

                myVal = GetTextToChar(myText, counter, stringend, myDelimiter, BinaryResources.GetInt(0))
                myWallSec.Diaphragm(i).ShearSpacingHorizontal = myVal
                counter += myVal.Length + BinaryResources.GetInt(0)

                ' The vertical spacing closes each slab group, so the next slab or the sheet pile
                ' record starts after the GetInt(3) step.
                myVal = GetTextToChar(myText, counter, stringend, "", BinaryResources.GetInt(0))
                myWallSec.Diaphragm(i).ShearSpacingVertical = myVal
                counter += myVal.Length + BinaryResources.GetInt(3)

            Next
        End If
        ' The sheet pile and steel beam records are read by their own helpers, each returning the
        ' position after the data it consumed.
        counter = SheetPileTools.StringToSheetPile(myText, counter, myWallSec.Sheet, myDelimiter, myVersion)

        counter = SteelBeamXml.StringToSteelBeam(myText, counter, myWallSec.Beam, myDelimiter, myVersion)
        ' DES is copied from Section only after StringToSteelBeam has filled the beam, so it holds
        ' the section just read.
        myWallSec.Beam.DES = myWallSec.Beam.Section

        ' Older files carry no user beams, so one default entry is built that spans the full wall:
        ' Ztop is the wall top and Zbot is top minus length, for example top 0 and L 12 give Zbot
        ' -12.
        If myVersion < BinaryResources.GetDouble(282) Then
            'old version
            ReDim myWallSec.UserBeams(BinaryResources.GetInt(0) - 1)
            myWallSec.UserBeams(BinaryResources.GetInt(1)).ElasticModulus = BinaryResources.GetDouble(9)
            myWallSec.UserBeams(BinaryResources.GetInt(1)).ERC1 = BinaryResources.GetInt(1)
            myWallSec.UserBeams(BinaryResources.GetInt(1)).ERC2 = BinaryResources.GetInt(1)
            myWallSec.UserBeams(BinaryResources.GetInt(1)).MomentOfInertia = BinaryResources.GetDouble(9)

            myWallSec.UserBeams(BinaryResources.GetInt(1)).Ztop = myWall.Top
            myWallSec.UserBeams(BinaryResources.GetInt(1)).Zbot = myWall.Top - myWall.L


        Else
            ' Newer files give the user beam count on its own, followed by that many records, each
            ' parsed by StringToUserBeam, which returns the next position.
            myVal = GetTextToChar(myText, counter, stringend, "", BinaryResources.GetInt(0))
            Dim myUserBeamNum As Integer = myVal
            counter += myVal.Length + BinaryResources.GetInt(3)

            ReDim myWallSec.UserBeams(myUserBeamNum + BinaryResources.GetInt(0) - 1)
            For i = BinaryResources.GetInt(1) To myUserBeamNum Step BinaryResources.GetInt(0)
                counter = StringToUserBeam(myText, counter, myWallSec.UserBeams(i), myVersion, myDelimiter)
            Next
        End If


        ' From here most gates read the new fields or, for older files, assign fixed defaults from
        ' BinaryResources, so every property below ends up with a value either way.
        If myVersion >= BinaryResources.GetDouble(283) Then
            myVal = GetTextToChar(myText, counter, stringend, myDelimiter, BinaryResources.GetInt(0))
            myWallSec.SP_ClaysIgnore = myVal
            counter += myVal.Length + BinaryResources.GetInt(0)

            myVal = GetTextToChar(myText, counter, stringend, "", BinaryResources.GetInt(0))
            myWallSec.SP_ClaysM = myVal
            counter += myVal.Length + BinaryResources.GetInt(3)
        Else
            myWallSec.SP_ClaysIgnore = BinaryResources.GetInt(1)
            myWallSec.SP_ClaysM = BinaryResources.GetDouble(83)
        End If

        If myVersion >= BinaryResources.GetDouble(284) Then
            myVal = GetTextToChar(myText, counter, stringend, "", BinaryResources.GetInt(0))
            ' The element length is read so that counter moves past it; the local is scoped to
            ' this branch.
            Dim elementLength As Double = myVal
            counter += myVal.Length + BinaryResources.GetInt(3)
        Else
            ' Older files compute the element length from the wall: L divided by Nd, rounded to
            ' GetInt(2) decimals; for example L of 12 and Nd of 40 give 0.3 before rounding.
            Dim elementLength As Double = Math.Round(myWall.L / myWall.Nd, BinaryResources.GetInt(2))
        End If

        ' Unit weights for older files depend on the project's unit system; a UnitSystem matching
        ' neither case leaves gConc and gSteel as the new Wall holds them.
        If myVersion <= BinaryResources.GetDouble(285) Then
            Select Case GeneralSettings.GeneralInfo.UnitSystem
                Case BinaryResources.GetInt(0)
                    myWallSec.gConc = BinaryResources.GetDouble(286)
                    myWallSec.gSteel = BinaryResources.GetDouble(287)
                Case BinaryResources.GetInt(3)
                    myWallSec.gConc = BinaryResources.GetDouble(288)
                    myWallSec.gSteel = BinaryResources.GetDouble(289)
            End Select
        Else
            myVal = GetTextToChar(myText, counter, stringend, myDelimiter, BinaryResources.GetInt(0))
            myWallSec.gConc = myVal
            counter += myVal.Length + BinaryResources.GetInt(0)

            myVal = GetTextToChar(myText, counter, stringend, "", BinaryResources.GetInt(0))
            myWallSec.gSteel = myVal
            counter += myVal.Length + BinaryResources.GetInt(3)
        End If

        ' This gate reads for versions at or above the bound, while the one before it reads only
        ' for versions above its bound, so each comparison must stay as written to keep the layout
        ' aligned.
        If myVersion < BinaryResources.GetDouble(290) Then
            myWall.adhesionPer = BinaryResources.GetDouble(291)
        Else
            myVal = GetTextToChar(myText, counter, stringend, "", BinaryResources.GetInt(0))
            myWall.adhesionPer = myVal
            counter += myVal.Length + BinaryResources.GetInt(3)
        End If

        If myVersion >= BinaryResources.GetDouble(292) Then
            myVal = GetTextToChar(myText, counter, stringend, myDelimiter, BinaryResources.GetInt(0))
            myWallSec.FcTP = myVal
            counter += myVal.Length + BinaryResources.GetInt(0)

            myVal = GetTextToChar(myText, counter, stringend, "", BinaryResources.GetInt(0))
            myWallSec.UsePlainConcrete = myVal
            counter += myVal.Length + BinaryResources.GetInt(3)
        Else
            myWallSec.FcTP = BinaryResources.GetDouble(85)
            myWallSec.UsePlainConcrete = BinaryResources.GetInt(1)
        End If

        If myVersion >= BinaryResources.GetDouble(293) Then
            myVal = GetTextToChar(myText, counter, stringend, "", BinaryResources.GetInt(0))
            myWallSec.FillWConcrete = myVal
            counter += myVal.Length + BinaryResources.GetInt(3)
        Else
            myWallSec.FillWConcrete = BinaryResources.GetInt(1)
        End If

        If myVersion >= BinaryResources.GetDouble(294) Then
            myVal = GetTextToChar(myText, counter, stringend, myDelimiter, BinaryResources.GetInt(0))
            myWallSec.UsePipeThread = myVal
            counter += myVal.Length + BinaryResources.GetInt(0)

            myVal = GetTextToChar(myText, counter, stringend, "", BinaryResources.GetInt(0))
            myWallSec.ThreadReduce = myVal
            counter += myVal.Length + BinaryResources.GetInt(3)
        Else
            myWallSec.UsePipeThread = BinaryResources.GetInt(1)
            myWallSec.ThreadReduce = BinaryResources.GetDouble(87)
        End If

        ' No else branch: older files leave the three material indices as the new Wall holds them.
        If myVersion >= BinaryResources.GetDouble(295) Then
            myVal = GetTextToChar(myText, counter, stringend, myDelimiter, BinaryResources.GetInt(0))
            myWallSec.SteelMatIndex = myVal
            counter += myVal.Length + BinaryResources.GetInt(0)

            myVal = GetTextToChar(myText, counter, stringend, myDelimiter, BinaryResources.GetInt(0))
            myWallSec.ConcMatIndex = myVal
            counter += myVal.Length + BinaryResources.GetInt(0)

            myVal = GetTextToChar(myText, counter, stringend, "", BinaryResources.GetInt(0))
            myWallSec.ConcSteelIndex = myVal
            counter += myVal.Length + BinaryResources.GetInt(3)
        End If

        ' The four fixity values are read in the order rotation bottom, rotation top, translation
        ' bottom, translation top, and all four default to GetInt(0) for older files.
        If myVersion >= BinaryResources.GetDouble(296) Then
            myVal = GetTextToChar(myText, counter, stringend, myDelimiter, BinaryResources.GetInt(0))
            myWall.FIX_ROT_bot = myVal
            counter += myVal.Length + BinaryResources.GetInt(0)

            myVal = GetTextToChar(myText, counter, stringend, myDelimiter, BinaryResources.GetInt(0))
            myWall.FIX_ROT_top = myVal
            counter += myVal.Length + BinaryResources.GetInt(0)

            myVal = GetTextToChar(myText, counter, stringend, myDelimiter, BinaryResources.GetInt(0))
            myWall.FIX_TR_bot = myVal
            counter += myVal.Length + BinaryResources.GetInt(0)

            myVal = GetTextToChar(myText, counter, stringend, "", BinaryResources.GetInt(0))
            myWall.FIX_TR_top = myVal
            counter += myVal.Length + BinaryResources.GetInt(3)
        Else
            myWall.FIX_ROT_bot = BinaryResources.GetInt(0)
            myWall.FIX_ROT_top = BinaryResources.GetInt(0)
            myWall.FIX_TR_bot = BinaryResources.GetInt(0)
            myWall.FIX_TR_top = BinaryResources.GetInt(0)
        End If

        If myVersion >= BinaryResources.GetDouble(297) Then
            myVal = GetTextToChar(myText, counter, stringend, myDelimiter, BinaryResources.GetInt(0))
            myWallSec.LagType = myVal
            counter += myVal.Length + BinaryResources.GetInt(0)

            myVal = GetTextToChar(myText, counter, stringend, myDelimiter, BinaryResources.GetInt(0))
            myWallSec.LagPosition = myVal
            counter += myVal.Length + BinaryResources.GetInt(0)

            myVal = GetTextToChar(myText, counter, stringend, myDelimiter, BinaryResources.GetInt(0))
            myWallSec.LagIndex_Conc = myVal
            counter += myVal.Length + BinaryResources.GetInt(0)

            myVal = GetTextToChar(myText, counter, stringend, myDelimiter, BinaryResources.GetInt(0))
            myWallSec.LagIndex_Timber = myVal
            counter += myVal.Length + BinaryResources.GetInt(0)

            myVal = GetTextToChar(myText, counter, stringend, "", BinaryResources.GetInt(0))
            myWallSec.CapThickness = myVal
            counter += myVal.Length + BinaryResources.GetInt(3)
        Else
            myWallSec.LagType = BinaryResources.GetInt(1)
            myWallSec.LagPosition = BinaryResources.GetInt(1)
            myWallSec.LagIndex_Conc = BinaryResources.GetInt(1)
            myWallSec.LagIndex_Timber = BinaryResources.GetInt(1)
            myWallSec.CapThickness = BinaryResources.GetDouble(8)
        End If

        If myVersion >= BinaryResources.GetDouble(298) Then
            myVal = GetTextToChar(myText, counter, stringend, "", BinaryResources.GetInt(0))
            myWallSec.ConcreteEffectI = myVal
            counter += myVal.Length + BinaryResources.GetInt(3)
        Else
            myWallSec.ConcreteEffectI = BinaryResources.GetDouble(288)
        End If

        If myVersion >= BinaryResources.GetDouble(299) Then
            myVal = GetTextToChar(myText, counter, stringend, "", BinaryResources.GetInt(0))
            myWallSec.LxUnbraced_Subgrade = myVal
            counter += myVal.Length + BinaryResources.GetInt(3)
        Else
            myWallSec.LxUnbraced_Subgrade = BinaryResources.GetDouble(60)
        End If

        ' The pile offset group is read as a flag, the offset, a rigid-behaviour flag and a
        ' stiffness factor, and each has its own default for older files.
        If myVersion >= BinaryResources.GetDouble(255) Then
            myVal = GetTextToChar(myText, counter, stringend, myDelimiter, BinaryResources.GetInt(0))
            myWallSec.UsePileOffset = myVal
            counter += myVal.Length + BinaryResources.GetInt(0)

            myVal = GetTextToChar(myText, counter, stringend, myDelimiter, BinaryResources.GetInt(0))
            myWallSec.PileOffset = myVal
            counter += myVal.Length + BinaryResources.GetInt(0)

            myVal = GetTextToChar(myText, counter, stringend, myDelimiter, BinaryResources.GetInt(0))
            myWallSec.PileOffsetRigidBehavior = myVal
            counter += myVal.Length + BinaryResources.GetInt(0)

            myVal = GetTextToChar(myText, counter, stringend, "", BinaryResources.GetInt(0))
            myWallSec.PileOffsetStiffnessFactor = myVal
            counter += myVal.Length + BinaryResources.GetInt(3)
        Else
            myWallSec.UsePileOffset = BinaryResources.GetInt(1)
            myWallSec.PileOffset = BinaryResources.GetDouble(8)
            myWallSec.PileOffsetRigidBehavior = BinaryResources.GetInt(1)
            myWallSec.PileOffsetStiffnessFactor = BinaryResources.GetDouble(8)
        End If

        If myVersion >= BinaryResources.GetDouble(256) Then
            myVal = GetTextToChar(myText, counter, stringend, "", BinaryResources.GetInt(0))
            myWall.adhesionPerSu = myVal
            counter += myVal.Length + BinaryResources.GetInt(3)
        Else
            myWall.adhesionPerSu = BinaryResources.GetDouble(8)
        End If

        ' Reversed gate: files at or below this version get the default, and only newer files
        ' carry the UseCover field.
        If myVersion <= BinaryResources.GetDouble(212) Then
            myWallSec.UseCover = BinaryResources.GetInt(1)
        Else
            myVal = GetTextToChar(myText, counter, stringend, "", BinaryResources.GetInt(0))
            myWallSec.UseCover = myVal
            counter += myVal.Length + BinaryResources.GetInt(3)
        End If

        ' The brace count is followed by one flag per brace; myBeams is grown or shrunk so its
        ' indices line up with the braces in the file.
        If myVersion > BinaryResources.GetDouble(300) Then
            myVal = GetTextToChar(myText, counter, stringend, "", BinaryResources.GetInt(0))
            Dim tempnumber As Integer = myVal
            counter += myVal.Length + BinaryResources.GetInt(3)

            If tempnumber >= BinaryResources.GetInt(1) Then
                Dim tempSc As StageListHelpers.StageSettings
                Dim nsbot As Integer
                For j As Integer = BinaryResources.GetInt(1) To tempnumber Step BinaryResources.GetInt(0)
                    myVal = GetTextToChar(myText, counter, stringend, "", BinaryResources.GetInt(0))
                    ' Recomputed for each j because the list can grow inside the loop; when j is
                    ' past Count minus GetInt(0), a new StageSettings named after its index is
                    ' appended before fa is set.
                    nsbot = myBeams.Count - BinaryResources.GetInt(0)
                    If j > nsbot Then
                        tempSc = New StageListHelpers.StageSettings
                        tempSc.Name = "Rigid Brace " & j
                        myBeams.Add(tempSc)
                    End If
                    ' CBool accepts text such as True, False or a number; any other text raises an
                    ' InvalidCastException.
                    myBeams(j).fa = CBool(myVal)

                    counter += myVal.Length + BinaryResources.GetInt(3)
                Next
                ' Entries beyond the brace count are removed from index tempnumber plus GetInt(0)
                ' onward, so stages from a larger list do not survive.
                If (myBeams.Count - BinaryResources.GetInt(0) > tempnumber) Then
                    nsbot = myBeams.Count - BinaryResources.GetInt(0) - tempnumber
                    myBeams.RemoveRange(tempnumber + BinaryResources.GetInt(0), nsbot)
                End If

            End If
        End If

        If myVersion >= BinaryResources.GetDouble(259) Then
            myVal = GetTextToChar(myText, counter, stringend, myDelimiter, BinaryResources.GetInt(0))
            myWallSec.UseDoubleChannel = myVal
            counter += myVal.Length + BinaryResources.GetInt(0)
            myVal = GetTextToChar(myText, counter, stringend, "", BinaryResources.GetInt(0))
            myWallSec.ChannelOffset = myVal
            counter += myVal.Length + BinaryResources.GetInt(3)
        Else
            myWallSec.UseDoubleChannel = BinaryResources.GetInt(1)
            myWallSec.ChannelOffset = BinaryResources.GetDouble(60)
        End If

        If myVersion >= BinaryResources.GetDouble(215) Then
            ' From here many fields are read with GetTextToCharNew and a fixed character from
            ' BinaryResources as the terminator, in place of myDelimiter, for a field that closes
            ' its group.
            myWall.IsSlave = UnitConversions.GetTextToCharNew(myText, counter, ChrW(BinaryResources.GetInt(24)))
        Else
            myWall.IsSlave = BinaryResources.GetInt(1)
        End If


        ' Swater starts as a copy of Sact and is overwritten further down only for files that
        ' store it, so this assignment must stay before that read.
        myWallSec.Swater = myWallSec.Sact
        If myVersion <= BinaryResources.GetDouble(301) Then
            ' For older files the wall type class is worked out from the section read so far, so
            ' every field that DetermineWallTypeClassInteger looks at must already be set at this
            ' point.
            Dim wallClass As New WallTypeCatalog.WallTypeClass
            myWallSec.WallTypeClassIndex = wallClass.DetermineWallTypeClassInteger(myWallSec)
            myWallSec.PipeIsCustom = BinaryResources.GetInt(1)
            myWallSec.PileType = BinaryResources.GetInt(1)
        Else
            myWallSec.WallTypeClassIndex = CInt(UnitConversions.GetTextToCharNew(myText, counter, myDelimiter))
            myWallSec.PipeIsCustom = CBool(UnitConversions.GetTextToCharNew(myText, counter, myDelimiter))
            myWallSec.PileType = CInt(UnitConversions.GetTextToCharNew(myText, counter, ChrW(BinaryResources.GetInt(24))))
        End If

        If myVersion >= BinaryResources.GetDouble(262) Then
            myWallSec.Swater = CDbl(UnitConversions.GetTextToCharNew(myText, counter, ChrW(BinaryResources.GetInt(24))))
        End If

        If myVersion >= BinaryResources.GetDouble(263) Then
            myWallSec.PipesIncludeConcreteCap = CBool(UnitConversions.GetTextToCharNew(myText, counter, ChrW(BinaryResources.GetInt(24))))
        Else
            myWallSec.PipesIncludeConcreteCap = BinaryResources.GetInt(1)
        End If


        ' Newer files store a separate combined sheet pile followed by its extra data; older ones
        ' get Sheet assigned as the combined sheet.
        If myVersion >= BinaryResources.GetDouble(253) Then
            counter = SheetPileTools.StringToSheetPile(myText, counter, myWallSec.CombinedSheet, myDelimiter, myVersion)
            ' This call returns no position, so the reads after it continue from counter as the
            ' call leaves it.
            SheetPileTools.CombinedSheetPileAdditionalData_FromString(myText, myWallSec.CombinedSheetData, myVersion, myDelimiter, counter)
        Else
            myWallSec.CombinedSheet = myWallSec.Sheet
        End If

        ' Always called, with no version gate here; it receives myVersion and counter and reads
        ' the anchorage tolerance limits into myWall.Anchorage.
        StringToToleranceLimits(myText, myWall.Anchorage, myDelimiter, myVersion, counter, GenInput)

        If myVersion >= BinaryResources.GetDouble(265) Then
            ' A new LaggingSettings is created only when none exists, then FromString fills it
            ' from the text; older files always get a fresh instance.
            If myWallSec.Lag_Settings Is Nothing Then
                myWallSec.Lag_Settings = New LaggingDesign.LaggingSettings
            End If
            myWallSec.Lag_Settings.FromString(myText, myDelimiter, counter, myVersion)
        Else
            myWallSec.Lag_Settings = New LaggingDesign.LaggingSettings
        End If


        If myVersion >= BinaryResources.GetDouble(266) Then
            myWallSec.Secant_EmptyPile_Different = CBool(UnitConversions.GetTextToCharNew(myText, counter, myDelimiter))
            myWallSec.Secant_EmptyPile_Size = CDbl(UnitConversions.GetTextToCharNew(myText, counter, ChrW(BinaryResources.GetInt(24))))
        Else
            myWallSec.Secant_EmptyPile_Different = BinaryResources.GetInt(1)
            ' The default for older files copies Width, which was read near the start of the
            ' record.
            myWallSec.Secant_EmptyPile_Size = myWallSec.Width
        End If


        If myVersion >= BinaryResources.GetDouble(267) Then
            myWallSec.UnreinforcedConcMatIndex = CInt(UnitConversions.GetTextToCharNew(myText, counter, ChrW(BinaryResources.GetInt(24))))
        Else
            ' Older files get -1 for this index, a value kept apart from any index read from newer
            ' files.
            myWallSec.UnreinforcedConcMatIndex = -1
        End If

        If myVersion >= BinaryResources.GetDouble(268) Then
            myWallSec.Secant_MultipleEmptyPiles = CBool(UnitConversions.GetTextToCharNew(myText, counter, myDelimiter))
            myWallSec.Secant_NemptyPiles = CInt(UnitConversions.GetTextToCharNew(myText, counter, ChrW(BinaryResources.GetInt(24))))
        Else
            myWallSec.Secant_MultipleEmptyPiles = BinaryResources.GetInt(1)
            myWallSec.Secant_NemptyPiles = BinaryResources.GetInt(0)
        End If

        If myVersion >= BinaryResources.GetDouble(269) Then
            myWall.OptUseDifferentActiveDelta = CBool(UnitConversions.GetTextToCharNew(myText, counter, myDelimiter))
            myWall.DFR_A = CDbl(UnitConversions.GetTextToCharNew(myText, counter, myDelimiter))
            myWall.DFR_AP = CDbl(UnitConversions.GetTextToCharNew(myText, counter, ChrW(BinaryResources.GetInt(24))))
        Else
            myWall.OptUseDifferentActiveDelta = BinaryResources.GetInt(1)
            ' Without separate active-side values, the active friction values copy the DFR and
            ' DFRP read earlier.
            myWall.DFR_A = myWall.DFR
            myWall.DFR_AP = myWall.DFRP
        End If

        ' Default first, then overwritten by one read for newer files; TimberMatIndex and ID below
        ' use the same pattern.
        myWallSec.IsCombined = BinaryResources.GetInt(1)
        If myVersion >= BinaryResources.GetDouble(270) Then myWallSec.IsCombined = CBool(UnitConversions.GetTextToCharNew(myText, counter, ChrW(BinaryResources.GetInt(24))))

        If myVersion >= BinaryResources.GetDouble(271) Then
            myWallSec.Lag_SteelFy = CDbl(UnitConversions.GetTextToCharNew(myText, counter, myDelimiter))
            myWallSec.Lag_SteelT = CDbl(UnitConversions.GetTextToCharNew(myText, counter, ChrW(BinaryResources.GetInt(24))))
        Else
            ' The lagging steel strength defaults to the section's FySteel for older files.
            myWallSec.Lag_SteelFy = myWallSec.FySteel
            myWallSec.Lag_SteelT = BinaryResources.GetDouble(9)
        End If

        ' MyBoxSheet is always replaced with a new SheetPile, so older files end up with an empty
        ' box sheet, not one left over from an earlier read.
        myWallSec.MyBoxSheet = New SheetPileModule.SheetPile
        If myVersion >= BinaryResources.GetDouble(272) Then myWallSec.MyBoxSheet.FromString(myText, myDelimiter, counter, myVersion)

        myWallSec.TimberMatIndex = BinaryResources.GetInt(1)
        If myVersion >= BinaryResources.GetDouble(273) Then myWallSec.TimberMatIndex = CInt(UnitConversions.GetTextToCharNew(myText, counter, ChrW(BinaryResources.GetInt(24))))

        myWallSec.ID = -1
        If myVersion >= BinaryResources.GetDouble(274) Then myWallSec.ID = CInt(UnitConversions.GetTextToCharNew(myText, counter, ChrW(BinaryResources.GetInt(24))))

        ' The secondary pile slab is parsed only for newer files; older ones leave SecondaryPile
        ' as the new Wall holds it.
        If myVersion >= BinaryResources.GetDouble(275) Then
            myWallSec.HasReinforcedSecondaryPile = CBool(UnitConversions.GetTextToCharNew(myText, counter, ChrW(BinaryResources.GetInt(24))))
            counter = SlabReportHelpers.StringToSlab(myText, counter, myWallSec.SecondaryPile, myDelimiter, myVersion, GeneralSettings.GeneralInfo)
        End If

        If myVersion >= BinaryResources.GetDouble(276) Then
            myWall.BaseDeltaPercent = CDbl(UnitConversions.GetTextToCharNew(myText, counter, ChrW(BinaryResources.GetInt(24))))
        Else
            myWall.BaseDeltaPercent = BinaryResources.GetDouble(291)
        End If

        If myVersion >= BinaryResources.GetDouble(277) Then
            myWall.WallIsInclined = CBool(UnitConversions.GetTextToCharNew(myText, counter, myDelimiter))
            myWall.BetaWall = CDbl(UnitConversions.GetTextToCharNew(myText, counter, ChrW(BinaryResources.GetInt(24))))
        Else
            myWall.WallIsInclined = BinaryResources.GetInt(1)
            myWall.BetaWall = BinaryResources.GetDouble(8)
        End If


        ' Tag starts from a value produced by TextDecoder; newer files overwrite it from the text,
        ' and older ones get a tag from SetNextWallSectionTag only when
        ' CreateDefaultNameIfNecessary is True.
        myWallSec.Tag = TextDecoder.Decode("", 61475)
        If myVersion >= BinaryResources.GetDouble(278) Then
            myWallSec.Tag = UnitConversions.GetTextToCharNew(myText, counter, ChrW(BinaryResources.GetInt(24)))
        ElseIf CreateDefaultNameIfNecessary Then
            myWallSec.Tag = GeneralSettings.SetNextWallSectionTag()
        End If

        ' Files at or below this version carry no GFRP fields, so the flag and material index take
        ' defaults.
        If myVersion <= BinaryResources.GetDouble(302) Then
            myWallSec.UseGFRP = BinaryResources.GetInt(1)
            myWallSec.GFRPmatIndex = BinaryResources.GetInt(1)
        Else
            myWallSec.UseGFRP = CBool(UnitConversions.GetTextToCharNew(myText, counter, myDelimiter))
            myWallSec.GFRPmatIndex = CInt(UnitConversions.GetTextToCharNew(myText, counter, ChrW(BinaryResources.GetInt(24))))
        End If


        ' Returns the position right after this wall record, so a caller can pass it on as the
        ' start of the next read.
        StringToWallInstance = counter
    End Function

End Module
#End Region
