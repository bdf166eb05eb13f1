''' <summary>
''' Holds JackBeam records: a primary, a secondary and two jack steel sections, ram values, three
''' JointDimensions sets and a list of distances STDL. These fields travel through three formats: a
''' delimited text record, a shorter jack-only database string, and XML elements matched by name. In
''' the text record, ToString and FromString must keep the field order and version thresholds
''' identical. ModifyUnits rescales every stored quantity between unit systems, the Return functions
''' give scaled stiffness values, and the drawing routines turn a section and two nodes into filled
''' plan polygons appended to a shared GraphicsPath. A shared counter hands out TAG strings, which
''' ReturnFromTag uses to find items in a list.
''' </summary>
Module BeamJackModule
  ''' <summary>
  ''' Dimensions of one joint. Each JackBeam keeps three of them (start, middle, end), written as
  ''' text in the order Type, Width, Louter, LbaseFlange, Linner, PinOffset, Dpin.
  ''' </summary>
  Public Structure JointDimensions
    Public Type As Integer
    Public Width As Double
    Public Louter As Double
    Public LbaseFlange As Double
    Public Linner As Double
    Public Dpin As Double
    Public PinOffset As Double
  End Structure
  Public Class JackBeam

    Public Const KindZero As Integer = 0
    Public Const KindOne As Integer = 1
    Public Const KindTwo As Integer = 2
    Public Const KindThree As Integer = 3
    Public Const KindFour As Integer = 4

    Public Name As String = ""
    Public Manufacturer As String = ""

    Public PrimaryBeam As SteelBeamXml.SteelBeamSection
    ''' <summary>
    ''' When true, ReturnEI and ReturnI multiply Ixx by nBeams.
    ''' </summary>
    Public UseMultipleBeams As Boolean
    Public nBeams As Integer
    Public Cclear As Double
    Public MyColor As Color = Color.Yellow
    '
    Public IsSecondaryUsed As Boolean
    Public SecondaryBeam As SteelBeamXml.SteelBeamSection
    Public SecondaryLength As Double
    '
    Public JackLabel As String
    Public JackType As Integer
    Public JackBeamA As SteelBeamXml.SteelBeamSection
    Public JackLabelVisible As Boolean
    Public JackBeamB As SteelBeamXml.SteelBeamSection
    Public RamSectionArea As Double
    Public RamSectionAreaAlt As Double
    Public HYD_Lmax As Double
    Public HYD_Lmin As Double
    Public RamLength As Double
    Public RamForce As Double
    Public RamMoment As Double
    Public PrimaryMoment As Double
    Public SecondaryMoment As Double
    Public PrimaryStress As Double
    Public SecondaryStress As Double
    Public DoubleListXml As Integer
    ''' <summary>
    ''' Distances list. The constructor seeds it with one value (1000 for kind 1, otherwise 4), and
    ''' the text reader replaces it entirely for records at or above the 21256 threshold.
    ''' </summary>
    Public STDL As New List(Of Double)
    Public BaseLength As Double
    Public HasJointDims As Boolean
    Public StartJoint As JointDimensions
    Public MidJoint As JointDimensions
    Public IsLocked As Boolean
    Public EndJoint As JointDimensions
    Public IsHidden As Boolean
    Public AuxiliaryOffsetA As Double
    Public AuxiliaryOffsetB As Double
    ' Read by the waler routines (v: compared to decide on the joints of the nonlinear springs;
    ' x: the station the module's joints are counted from); no file sets them, so they stay 0.
    Public v As Double
    Public x As Double

    Public TAG As String
    ''' <summary>
    ''' Shared by all instances; it starts at -1, so the first tag handed out is "0".
    ''' </summary>
    Public Shared TagCounter As Integer = -1

    ''' <summary>
    ''' Sets the four sections' profile types and flat flags, takes strength and modulus from the
    ''' first project steel, then seeds STDL. withTag decides whether this instance consumes a
    ''' number from the shared counter: the text list reader passes True, while the XML list reader
    ''' passes False and assigns tags itself.
    ''' </summary>
    Public Sub New(ByRef kind As Integer, ByVal withTag As Boolean)
      PrimaryBeam.Type = SteelBeamXml.SteelBeamSection.Profile.I
      nBeams = 0
      SecondaryBeam.Type = SteelBeamXml.SteelBeamSection.Profile.box
      JackBeamA.Type = SteelBeamXml.SteelBeamSection.Profile.box
      JackBeamB.Type = SteelBeamXml.SteelBeamSection.Profile.box
      PrimaryBeam.IsFlat = 0
      SecondaryBeam.IsFlat = 0
      JackBeamA.IsFlat = 0
      JackBeamB.IsFlat = 0        'False
      JackLabelVisible = 1 'True
      PrimaryBeam.Fy = CountryLookup.Project3D.Steel(0).Fb
      SecondaryBeam.Fy = CountryLookup.Project3D.Steel(0).Fb
      JackBeamA.Fy = CountryLookup.Project3D.Steel(0).Fb
      JackBeamB.Fy = CountryLookup.Project3D.Steel(0).Fb
      PrimaryBeam.E = CountryLookup.Project3D.Steel(0).E
      SecondaryBeam.E = CountryLookup.Project3D.Steel(0).E
      JackBeamA.E = CountryLookup.Project3D.Steel(0).E
      JackBeamB.E = CountryLookup.Project3D.Steel(0).E
      If kind = 1 Then
        STDL.Add(1000.0F)
      Else
        STDL.Add(4.0F)
      End If
      If withTag Then
        TAG = GetNextTag()
      End If

    End Sub
    ''' <summary>
    ''' Increments first, then returns the counter as text, so successive tags are "0", "1", "2" and
    ''' so on.
    ''' </summary>
    Public Shared Function GetNextTag() As String
      TagCounter += 1
      Return "" & TagCounter
    End Function
    ''' <summary>
    ''' Linear search that returns the first item whose TAG equals tg, or Nothing when no item
    ''' matches or the list is empty.
    ''' </summary>
    Public Shared Function ReturnFromTag(ByRef ls As List(Of JackBeam), ByRef tg As String) As JackBeam
      For Each sts As JackBeam In ls
        If sts.TAG = tg Then
          Return sts
        End If
      Next
      Return Nothing
    End Function
    ''' <summary>
    ''' Converts each stored quantity by the factor for its kind in U: lengths by U.L, Cclear and
    ''' pin diameters by U.Dx, moments and stresses by U.Moment, and the auxiliary offsets by
    ''' U.PoissonRatio. Rounding, when requested, happens after scaling, with the digit count U.h,
    ''' U.j, U.q or U.rF. Calling it twice applies the factors twice.
    ''' </summary>
    Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
      Call SteelBeamXml.ModifyUnits_SteelBeam(PrimaryBeam, U, DoRound)
      Call SteelBeamXml.ModifyUnits_SteelBeam(SecondaryBeam, U, DoRound)
      SecondaryLength *= U.L
      Call ModifyUnitsRam(U, DoRound)
      Cclear *= U.Dx
      PrimaryMoment *= U.Moment
      SecondaryMoment *= U.Moment
      PrimaryStress *= U.Moment
      SecondaryStress *= U.Moment
      BaseLength *= U.L
      AuxiliaryOffsetA *= U.PoissonRatio
      AuxiliaryOffsetB *= U.PoissonRatio

      Call ModifyUnitsJoint(U, StartJoint, DoRound)
      Call ModifyUnitsJoint(U, MidJoint, DoRound)
      Call ModifyUnitsJoint(U, EndJoint, DoRound)
      If STDL.Count > 0 Then
        For i As Integer = 0 To STDL.Count - 1
          STDL(i) *= U.L
        Next
      End If

      If DoRound Then
        SecondaryLength = Math.Round(SecondaryLength, U.h)
        Cclear = Math.Round(Cclear, U.j)
        PrimaryMoment = Math.Round(PrimaryMoment, U.q)
        SecondaryMoment = Math.Round(SecondaryMoment, U.q)
        PrimaryStress = Math.Round(PrimaryStress, U.q)
        SecondaryStress = Math.Round(SecondaryStress, U.q)
        AuxiliaryOffsetA = Math.Round(AuxiliaryOffsetA, U.rF)
        AuxiliaryOffsetB = Math.Round(AuxiliaryOffsetB, U.rF)
        BaseLength = Math.Round(BaseLength, U.h)
        If STDL.Count > 0 Then
          For i As Integer = 0 To STDL.Count - 1
            STDL(i) = Math.Round(STDL(i), U.q)
          Next
        End If
      End If
    End Sub
    ''' <summary>
    ''' Joint widths and lengths use U.L and U.h digits; the pin diameter uses U.Dx and U.j, like
    ''' Cclear. JD is ByRef, so the caller's joint is changed in place.
    ''' </summary>
    Public Sub ModifyUnitsJoint(ByRef U As UnitConversions.UnitConversion, ByRef JD As JointDimensions, ByRef DoRound As Boolean)
      JD.Width *= U.L
      JD.Louter *= U.L
      JD.LbaseFlange *= U.L
      JD.Linner *= U.L
      JD.Dpin *= U.Dx
      JD.PinOffset *= U.L
      If DoRound Then
        JD.Width = Math.Round(JD.Width, U.h)
        JD.Louter = Math.Round(JD.Louter, U.h)
        JD.LbaseFlange = Math.Round(JD.LbaseFlange, U.h)
        JD.Linner = Math.Round(JD.Linner, U.h)
        JD.Dpin = Math.Round(JD.Dpin, U.j)
        JD.PinOffset = Math.Round(JD.PinOffset, U.h)
      End If
    End Sub

    ''' <summary>
    ''' Ram values use the same factor kinds as ModifyUnits. The two jack sections are converted
    ''' after the rounding step, through SteelBeamXml.
    ''' </summary>
    Public Sub ModifyUnitsRam(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
      RamSectionArea *= U.PoissonRatio
      RamSectionAreaAlt *= U.PoissonRatio
      HYD_Lmax *= U.L
      HYD_Lmin *= U.L
      RamLength *= U.L
      RamForce *= U.Moment
      RamMoment *= U.Moment
      If DoRound Then
        RamSectionArea = Math.Round(RamSectionArea, U.rF)
        RamSectionAreaAlt = Math.Round(RamSectionAreaAlt, U.rF)
        HYD_Lmax = Math.Round(HYD_Lmax, U.h)
        HYD_Lmin = Math.Round(HYD_Lmin, U.h)
        RamLength = Math.Round(RamLength, U.h)
        RamForce = Math.Round(RamForce, U.q)
        RamMoment = Math.Round(RamMoment, U.q)
      End If

      Call SteelBeamXml.ModifyUnits_SteelBeam(JackBeamA, U, DoRound)
      Call SteelBeamXml.ModifyUnits_SteelBeam(JackBeamB, U, DoRound)
    End Sub
    ''' <summary>
    ''' Builds one text record. It writes name, manufacturer and ARGB color, then the sections in
    ''' the order primary, jack A, jack B, secondary, then ram values, then blocks gated by
    ''' My_Version. FromString reads the same fields in the same order with the same thresholds, so
    ''' a field added here must be added there at the same position.
    ''' </summary>
    Public Overloads Function ToString(ByRef Sp As String, ByRef My_Version As Double) As String
      Dim line As String

      line = Name + Sp + Manufacturer + Sp & MyColor.ToArgb & Sp
      ' Section Beam
      Call SteelBeamXml.SteelBeamToString(line, PrimaryBeam, Sp, My_Version)
      Call SteelBeamXml.SteelBeamToString(line, JackBeamA, Sp, My_Version)
      Call SteelBeamXml.SteelBeamToString(line, JackBeamB, Sp, My_Version)
      Call SteelBeamXml.SteelBeamToString(line, SecondaryBeam, Sp, My_Version)
      line += UseMultipleBeams & Sp & nBeams & Sp & Cclear & Sp & IsSecondaryUsed & Sp & SecondaryLength & Sp & JackType & Sp & RamSectionArea & Sp & RamSectionAreaAlt & Sp & HYD_Lmax & Sp & HYD_Lmin & Sp & RamLength & Sp & RamForce & Sp & RamMoment & Sp
      If My_Version >= 54728 Then
        ' Writing fills an empty JackLabel with the same default text FromString gives older
        ' records, and the field keeps that value afterwards.
        If JackLabel = "" Then JackLabel = "IPE 750"
        line += JackLabel & Sp & JackLabelVisible & Sp
      End If
      line += PrimaryMoment & Sp & SecondaryMoment & Sp
      If My_Version >= 21256 Then
        line += BaseLength & Sp
        ' The count goes before the values so the reader knows how many to take. For example, STDL
        ' {2.5, 4} writes 2, then 2.5 and 4, each followed by Sp.
        line += STDL.Count & Sp
        If STDL.Count > 0 Then
          For i As Integer = 0 To STDL.Count - 1
            line += STDL(i) & Sp
          Next
        End If
      End If
      If My_Version >= 29104 Then
        line += HasJointDims & Sp
        line += JointDimsToString(StartJoint, Sp, My_Version)
        line += JointDimsToString(MidJoint, Sp, My_Version)
        line += JointDimsToString(EndJoint, Sp, My_Version)
      End If
      If My_Version >= 53656 Then
        line += SecondaryStress & Sp
        line += PrimaryStress & Sp
      End If

      If My_Version >= 17332 Then
        line += IsLocked & Sp
      End If

      Return line
    End Function
    ''' <summary>
    ''' Reads the record written by ToString, advancing pos past each value. Some fields are read up
    ''' to OldTag and others up to a tab, so OldTag must match the separator the record was written
    ''' with. Records below each threshold get defaults: the fixed label text with the label hidden,
    ''' stresses equal to the moments, and IsLocked False.
    ''' </summary>
    Public Sub FromString(ByRef line As String, ByRef pos As Integer, ByRef OldTag As String, ByRef My_Version As Double)
      Name = UnitConversions.GetTextToCharNew(line, pos, OldTag)
      Manufacturer = UnitConversions.GetTextToCharNew(line, pos, vbTab)
      MyColor = Color.FromArgb(UnitConversions.GetTextToCharNew(line, pos, vbTab))

      ' Section Beam
      pos = SteelBeamXml.StringToSteelBeam(line, pos, PrimaryBeam, OldTag, My_Version)
      pos = SteelBeamXml.StringToSteelBeam(line, pos, JackBeamA, OldTag, My_Version)
      pos = SteelBeamXml.StringToSteelBeam(line, pos, JackBeamB, OldTag, My_Version)
      pos = SteelBeamXml.StringToSteelBeam(line, pos, SecondaryBeam, OldTag, My_Version)
      '---
      UseMultipleBeams = UnitConversions.GetTextToCharNew(line, pos, OldTag)
      nBeams = UnitConversions.GetTextToCharNew(line, pos, vbTab)
      Cclear = UnitConversions.GetTextToCharNew(line, pos, vbTab)
      IsSecondaryUsed = UnitConversions.GetTextToCharNew(line, pos, OldTag)
      SecondaryLength = UnitConversions.GetTextToCharNew(line, pos, vbTab)
      JackType = UnitConversions.GetTextToCharNew(line, pos, vbTab)
      RamSectionArea = UnitConversions.GetTextToCharNew(line, pos, OldTag)
      RamSectionAreaAlt = UnitConversions.GetTextToCharNew(line, pos, OldTag)
      HYD_Lmax = UnitConversions.GetTextToCharNew(line, pos, OldTag)
      HYD_Lmin = UnitConversions.GetTextToCharNew(line, pos, OldTag)
      RamLength = UnitConversions.GetTextToCharNew(line, pos, OldTag)
      RamForce = UnitConversions.GetTextToCharNew(line, pos, OldTag)
      RamMoment = UnitConversions.GetTextToCharNew(line, pos, vbTab)

      If My_Version >= 54728 Then
        JackLabel = UnitConversions.GetTextToCharNew(line, pos, vbTab)
        JackLabelVisible = UnitConversions.GetTextToCharNew(line, pos, vbTab)
      Else
        JackLabel = "IPE 750"
        JackLabelVisible = False
      End If
      PrimaryMoment = UnitConversions.GetTextToCharNew(line, pos, OldTag)
      SecondaryMoment = UnitConversions.GetTextToCharNew(line, pos, vbTab)

      If My_Version >= 21256 Then
        BaseLength = UnitConversions.GetTextToCharNew(line, pos, vbTab)
        Dim ds As Integer = UnitConversions.GetTextToCharNew(line, pos, vbTab)
        STDL.Clear()
        ' A zero or negative count leaves STDL empty, since it was just cleared. Records below the
        ' threshold keep the constructor's single seeded value.
        If ds >= 0 Then
          For i As Integer = 0 To ds - 1
            Dim val As Double = UnitConversions.GetTextToCharNew(line, pos, vbTab)
            STDL.Add(val)
          Next
        End If
      End If
      If My_Version >= 29104 Then
        HasJointDims = UnitConversions.GetTextToCharNew(line, pos, OldTag)
        Call JointDimsFromString(StartJoint, line, pos, OldTag, My_Version)
        Call JointDimsFromString(MidJoint, line, pos, OldTag, My_Version)
        Call JointDimsFromString(EndJoint, line, pos, OldTag, My_Version)
      End If

      If My_Version >= 53656 Then
        SecondaryStress = UnitConversions.GetTextToCharNew(line, pos, OldTag)
        PrimaryStress = UnitConversions.GetTextToCharNew(line, pos, vbTab)
      Else
        PrimaryStress = PrimaryMoment
        SecondaryStress = SecondaryMoment
      End If

      If My_Version >= 17332 Then
        IsLocked = UnitConversions.GetTextToCharNew(line, pos, vbTab)
      Else
        IsLocked = False
      End If

    End Sub

    ''' <summary>
    ''' l starts as Nothing, which string concatenation treats as empty. Each joint ends with a line
    ''' break after Dpin rather than Sp.
    ''' </summary>
    Public Function JointDimsToString(ByRef j As JointDimensions, ByRef Sp As String, ByRef My_Version As Double) As String
      Dim l As String
      l += j.Type & Sp
      l += j.Width & Sp
      l += j.Louter & Sp
      l += j.LbaseFlange & Sp
      l += j.Linner & Sp
      l += j.PinOffset & Sp
      l += j.Dpin & vbCrLf
      Return l
    End Function
    ''' <summary>
    ''' Reads the seven joint values in the order JointDimsToString writes them; the last one is
    ''' read up to a tab.
    ''' </summary>
    Public Sub JointDimsFromString(ByRef j As JointDimensions, ByRef line As String, ByRef pos As Integer, ByRef OldTag As String, ByRef My_Version As Double)
      j.Type = UnitConversions.GetTextToCharNew(line, pos, OldTag)
      j.Width = UnitConversions.GetTextToCharNew(line, pos, OldTag)
      j.Louter = UnitConversions.GetTextToCharNew(line, pos, OldTag)
      j.LbaseFlange = UnitConversions.GetTextToCharNew(line, pos, OldTag)
      j.Linner = UnitConversions.GetTextToCharNew(line, pos, OldTag)
      j.PinOffset = UnitConversions.GetTextToCharNew(line, pos, OldTag)
      j.Dpin = UnitConversions.GetTextToCharNew(line, pos, vbTab)


    End Sub

    ''' <summary>
    ''' Copies this item's data into H, including TAG only when OptCopyTags is true. STDL is cleared
    ''' and refilled, so H keeps its own list object; joints go through CopyJointDim. JackLabel,
    ''' IsHidden, the auxiliary offsets, DoubleListXml, v and x keep the values H already had.
    ''' </summary>
    Public Sub Copy(ByRef H As JackBeam, ByVal OptCopyTags As Boolean)
      H.Name = Name
      If OptCopyTags Then
        H.TAG = TAG
      End If
      H.Manufacturer = Manufacturer
      '
      H.PrimaryBeam = PrimaryBeam
      H.UseMultipleBeams = UseMultipleBeams
      H.nBeams = nBeams
      H.Cclear = Cclear
      H.MyColor = MyColor
      '
      H.IsSecondaryUsed = IsSecondaryUsed
      H.SecondaryBeam = SecondaryBeam
      H.SecondaryLength = SecondaryLength
      '
      H.JackType = JackType
      H.JackBeamA = JackBeamA
      H.JackBeamB = JackBeamB
      H.RamSectionArea = RamSectionArea
      H.RamSectionAreaAlt = RamSectionAreaAlt
      H.HYD_Lmax = HYD_Lmax
      H.HYD_Lmin = HYD_Lmin
      H.RamLength = RamLength
      H.RamForce = RamForce
      H.RamMoment = RamMoment
      H.JackLabelVisible = JackLabelVisible
      H.PrimaryMoment = PrimaryMoment
      H.SecondaryMoment = SecondaryMoment
      H.SecondaryStress = SecondaryStress
      H.PrimaryStress = PrimaryStress
      H.BaseLength = BaseLength
      '
      H.STDL.Clear()
      H.STDL.AddRange(STDL)
      H.HasJointDims = HasJointDims
      Call CopyJointDim(StartJoint, H.StartJoint)
      Call CopyJointDim(MidJoint, H.MidJoint)
      Call CopyJointDim(EndJoint, H.EndJoint)
      H.IsLocked = IsLocked

    End Sub
    Public Sub CopyJointDim(ByRef s As JointDimensions, ByRef d As JointDimensions)
      d.Type = s.Type
      d.Width = s.Width
      d.Louter = s.Louter
      d.LbaseFlange = s.LbaseFlange
      d.Linner = s.Linner
      d.Dpin = s.Dpin
      d.PinOffset = s.PinOffset
    End Sub
    ''' <summary>
    ''' Writes a "[Bases]" block holding the count N = ls.Count − 1 and the records ls(1) to ls(N),
    ''' so item 0 is not in the block. A list of one item writes N = 0, and an empty list writes −1,
    ''' each with no records.
    ''' </summary>
    Public Overloads Function ToString(ByRef Sp As String, ByRef My_Version As Double, ByRef ls As List(Of JackBeam)) As String

      Dim file As String
      Dim i, N As Integer

      file += "[Bases]" & vbTab
      N = ls.Count - 1
      file += N & vbTab
      If N >= 1 Then
        For i = 1 To N
          file += ls(i).ToString(Sp, My_Version)
        Next
      End If
      file += "[/Bases]" & Sp


      Return file

    End Function
    ''' <summary>
    ''' Rebuilds ls from a "[Bases]" block. It discards the opening token, reads N, parses N
    ''' records, then discards the closing token. Each record becomes a fresh kind 1 object with a
    ''' new tag, and Sp is passed as the item reader's OldTag separator. A count below 1 leaves ls
    ''' empty.
    ''' </summary>
    Public Sub FromString(ByRef line As String, ByRef Sp As String, ByRef My_Version As Double, ByRef pos As Integer, ByRef ls As List(Of JackBeam))
      Dim i As Integer
      Dim N As Integer
      ls.Clear()


      UnitConversions.GetTextToCharNew(line, pos, vbTab)

      N = UnitConversions.GetTextToCharNew(line, pos, vbTab)

      If N >= 1 Then
        For i = 1 To N
          Dim l_ As New JackBeam(KindOne, True)
          l_.FromString(line, pos, Sp, My_Version)
          ls.Add(l_)
        Next
      End If
      UnitConversions.GetTextToCharNew(line, pos, vbTab)

    End Sub
    ''' <summary>
    ''' Prefixes the full text record with the version number and the unit system.
    ''' </summary>
    Public Function ToDataBaseString(ByRef Sp As String, ByRef My_Version As Double, ByRef units As ProjectInfoHelper.ProjectInfo2) As String
      Dim line As String
      line = line & My_Version & ""
      line = line & units.UnitSystem & ""
      line += ToString(Sp, My_Version)
      Return line
    End Function
    ''' <summary>
    ''' Jack-only record: the two jack sections, jack type and ram values, plus the label and its
    ''' visibility at or above the 54728 threshold. JackFromDataBaseString starts reading at the
    ''' first jack section, not at the version and unit prefix written here.
    ''' </summary>
    Public Function JackToDatabaseString(ByRef Sp As String, ByRef My_Version As Double, ByRef units As ProjectInfoHelper.ProjectInfo2) As String
      Dim line As String
      line = line & My_Version & ""
      line = line & units.UnitSystem & ""
      If JackLabel = "" Then
        JackLabel = ""
      End If
      Call SteelBeamXml.SteelBeamToString(line, JackBeamA, Sp, My_Version)
      Call SteelBeamXml.SteelBeamToString(line, JackBeamB, Sp, My_Version)
      line = line & JackType & ""
      line = line & RamSectionArea & Sp
      line = line & RamSectionAreaAlt & Sp
      line = line & HYD_Lmax & Sp
      line = line & HYD_Lmin & Sp
      line = line & RamLength & Sp
      line = line & RamForce & Sp
      line = line & RamMoment & ""
      If My_Version >= 54728 Then
        line = line & JackLabel & ""
        line = line & JackLabelVisible & ""
      End If
      Return line
    End Function
    ''' <summary>
    ''' Records below the threshold get an empty, hidden label, whereas FromString substitutes a
    ''' fixed default text.
    ''' </summary>
    Public Sub JackFromDataBaseString(ByRef OldTag As String, ByRef My_Version As Double, ByRef line As String, ByRef pos As Integer)
      pos = SteelBeamXml.StringToSteelBeam(line, pos, JackBeamA, OldTag, My_Version)
      pos = SteelBeamXml.StringToSteelBeam(line, pos, JackBeamB, OldTag, My_Version)
      JackType = UnitConversions.GetTextToCharNew(line, pos, vbTab)
      RamSectionArea = UnitConversions.GetTextToCharNew(line, pos, OldTag)
      RamSectionAreaAlt = UnitConversions.GetTextToCharNew(line, pos, OldTag)
      HYD_Lmax = UnitConversions.GetTextToCharNew(line, pos, OldTag)
      HYD_Lmin = UnitConversions.GetTextToCharNew(line, pos, OldTag)
      RamLength = UnitConversions.GetTextToCharNew(line, pos, OldTag)
      RamForce = UnitConversions.GetTextToCharNew(line, pos, OldTag)
      RamMoment = UnitConversions.GetTextToCharNew(line, pos, vbTab)
      If My_Version >= 54728 Then
        JackLabel = UnitConversions.GetTextToCharNew(line, pos, vbTab)
        JackLabelVisible = UnitConversions.GetTextToCharNew(line, pos, vbTab)
      Else
        JackLabel = ""
        JackLabelVisible = False
      End If
    End Sub
    ''' <summary>
    ''' Works out the direction angle and length between the two nodes, offsets the pair by ESL in
    ''' the XY plane, then draws from NODEs(1), which holds NODE1.
    ''' </summary>
    Public Sub DrawBasicSectionPlanNodes(ByRef g As Graphics, ByRef sh As SteelBeamXml.SteelBeamSection, ByRef NODE1 As NodeTools.Node, ByRef NODE2 As NodeTools.Node, ByRef ESL As Double, ByRef dis As GraphDrawing2.GraphSettings, ByRef x0 As Integer, ByRef y0 As Integer, ByRef linea As Pen, ByRef Fondo As Brush, ByRef units As ProjectInfoHelper.ProjectInfo2, ByRef GP As System.Drawing.Drawing2D.GraphicsPath)
      Dim alfa As Double = GeometryHelpers.FindAnglefromX(NODE1, NODE2)
      Dim Lunghezza As Double = GeometryHelpers.Node_Distance(NODE1, NODE2)
      Dim NODEs(1) As NodeTools.Node, ZOff(1) As NodeTools.Node
      NODEs(1) = NODE1 : NODEs(0) = NODE2
      Call GeometryHelpers.Offset_NodePathXYplane(NODEs, ZOff, ESL, 0)

      Call Me.DrawBasicSectionPlan(g, sh, NODEs(1).X, NODEs(1).Y, Lunghezza, alfa, dis, x0, y0, linea, Fondo, units, GP)

    End Sub
    ''' <summary>
    ''' Draws a plan view of section sh as a bar. The outer rectangle has depth sh.D·units.Span
    ''' centred on CL and runs FE from FM in the direction of Dir()'s sign. It is rotated about (FM,
    ''' CL) by alfa unless alfa equals 5000. Points map to the screen as x0 + (X − Xmin)·XScale and
    ''' y0 + (Ymax − Y)·YScale, so model Y grows upward. An inner outline inset by the wall
    ''' thickness follows, then a plate at each end.
    ''' </summary>
    Public Sub DrawBasicSectionPlan(ByRef g As Graphics, ByRef sh As SteelBeamXml.SteelBeamSection, ByRef FM As Double, ByRef CL As Double, ByRef FE As Double, ByRef alfa As Double, ByRef dis As GraphDrawing2.GraphSettings, ByRef x0 As Integer, ByRef y0 As Integer, ByRef linea As Pen, ByRef Fondo As Brush, ByRef units As ProjectInfoHelper.ProjectInfo2, ByRef GP As System.Drawing.Drawing2D.GraphicsPath)
      Dim L As New Drawing2D.GraphicsPath
      Dim YP(3), XP(3) As Double
      Dim sectionDepth As Double = sh.D
      ' Example: D = 0.4 with Span 100 puts the long edges 20 units on either side of CL before
      ' scaling to pixels.
      XP(1) = FM : YP(1) = CL + sectionDepth * 0.5 * units.Span
      XP(0) = FM : YP(0) = CL - sectionDepth * 0.5 * units.Span

      XP(3) = FM + Dir() * FE : YP(3) = YP(0)
      XP(2) = XP(3) : YP(2) = YP(1)
      If alfa <> 5000 Then Call GeometryHelpers.Rotate_CoordinatesMult(XP, YP, FM, CL, alfa)


      Dim pf(3) As PointF


      Dim i As Integer

      For i = 0 To pf.GetUpperBound(0)
        pf(i).X = x0 + (XP(i) - dis.Xmin) * dis.XScale
        pf(i).Y = y0 + (dis.Ymax - YP(i)) * dis.YScale
      Next i

      L.AddPolygon(pf)
      GP.AddPath(L, 0)
      g.FillPath(Fondo, L)
      g.DrawPath(linea, L)

      L.Reset()
      ' The inset uses tf, or tP for Type 0. The inner outline is only stroked, dashed for Types 3
      ' and 0, and is not added to GP.
      Dim tp As Double = sh.tf

      If sh.Type = 3 Then tp = sh.tf
      If sh.Type = 0 Then tp = sh.tP
      XP(1) = FM : YP(1) = CL + (sectionDepth * 0.5 - tp) * units.Span
      XP(0) = FM : YP(0) = CL - (sectionDepth * 0.5 - tp) * units.Span

      XP(3) = FM + Dir() * FE : YP(3) = YP(0)
      XP(2) = XP(3) : YP(2) = YP(1)
      If alfa <> 5000 Then Call GeometryHelpers.Rotate_CoordinatesMult(XP, YP, FM, CL, alfa)


      For i = 0 To pf.GetUpperBound(0)
        pf(i).X = x0 + (XP(i) - dis.Xmin) * dis.XScale
        pf(i).Y = y0 + (dis.Ymax - YP(i)) * dis.YScale
      Next i

      L.AddPolygon(pf)
      Dim line As New Pen(linea.Color)
      If sh.Type = 3 Or sh.Type = 0 Then line.DashStyle = Drawing2D.DashStyle.Dash
      g.DrawPath(line, L)
      Dim blak As Boolean = False
      ' A square plate as deep as the section, with thickness tf; blak False keeps PlateDepth as
      ' its height.
      Dim PlJ As StrutModel.StrutPlate
      PlJ.PlateDepth = sh.D
      PlJ.PlateWidth = sh.D
      PlJ.Tplate = sh.tf

      Call DrawPlateConnector(g, FM, CL, PlJ, dis, x0, y0, units, blak, Dir(), alfa, GP, linea, Fondo, sectionDepth, 5000)

      ' XP and YP now hold the rotated inner outline, so the far plate sits at the midpoint of
      ' that outline's far edge.
      Dim FPX, FPY As Double
      FPX = 0.5 * (XP(3) + XP(2))
      FPY = 0.5 * (YP(3) + YP(2))

      Call DrawPlateConnector(g, FPX, FPY, PlJ, dis, x0, y0, units, blak, Dir(), alfa + 180000.0, GP, linea, Fondo, sectionDepth, 5000)

    End Sub
    ''' <summary>
    ''' Draws one end plate as a rectangle of height PlateDepth (PlateWidth when ShapeType is 3 and
    ''' Blak is set) and thickness F_Height·Tplate·Span, measured from (FM, CL). A negative F_Height
    ''' puts it on the other side. It is rotated like the bar, mapped by GenPointsF, filled,
    ''' outlined and appended to GP.
    ''' </summary>
    Public Sub DrawPlateConnector(ByRef g As Graphics, ByRef FM As Double, ByRef CL As Double, ByRef sh As StrutModel.StrutPlate, ByRef dis As GraphDrawing2.GraphSettings, ByRef x0 As Integer, ByRef y0 As Integer, ByRef units As ProjectInfoHelper.ProjectInfo2, ByRef Blak As Boolean, ByRef F_Height As Double, ByRef alfa As Double, ByRef GP As System.Drawing.Drawing2D.GraphicsPath, ByRef linea As Pen, ByRef Fondo As Brush, ByRef dra As Double, ByVal asft As Double)
      Dim XP(3), YP(3) As Double
      Dim pf(3) As PointF
      Dim sectionDepth As Double = sh.PlateDepth
      If sh.ShapeType = 3 Then
        If Blak Then sectionDepth = sh.PlateWidth
      End If

      XP(1) = FM : YP(1) = CL + sectionDepth * 0.5 * units.Span
      XP(0) = FM : YP(0) = CL - sectionDepth * 0.5 * units.Span
      XP(3) = FM + F_Height * sh.Tplate * units.Span : YP(3) = YP(0)
      XP(2) = XP(3) : YP(2) = YP(1)


      If alfa <> 5000 Then Call GeometryHelpers.Rotate_CoordinatesMult(XP, YP, FM, CL, alfa)


      Call SummaryTableBuilder.GenPointsF(pf, XP, YP, x0, y0, dis)


      Dim platePath As New Drawing2D.GraphicsPath

      platePath.AddPolygon(pf)

      g.FillPath(Fondo, platePath)
      g.DrawPath(linea, platePath)
      GP.AddPath(platePath, 0)
    End Sub

    ''' <summary>
    ''' Bending stiffness of the primary beam: E·Ratio/Span² times Ixx·Span⁴, which is
    ''' E·Ixx·Ratio·Span², multiplied by nBeams when multiple beams are used. Example: nBeams 3
    ''' triples it; with UseMultipleBeams set and nBeams 0 the result is 0.
    ''' </summary>
    Public Function ReturnEI(ByRef units As ProjectInfoHelper.ProjectInfo2) As Double

      Dim E As Double = PrimaryBeam.E
      Dim I As Double = PrimaryBeam.Ixx
      If UseMultipleBeams Then
        I *= nBeams
      End If
      Dim EI As Double = E * units.Ratio / (units.Span ^ 2.0F)
      I *= units.Span ^ 4.0F

      ReturnEI = EI * I

    End Function
    ''' <summary>
    ''' Uses the same scaling as ReturnEI, so ReturnE times ReturnI equals ReturnEI.
    ''' </summary>
    Public Function ReturnE(ByRef units As ProjectInfoHelper.ProjectInfo2) As Double
      Dim E As Double = PrimaryBeam.E
      ReturnE = E * units.Ratio / (units.Span ^ 2.0F)
    End Function
    Public Function ReturnI(ByRef units As ProjectInfoHelper.ProjectInfo2) As Double
      Dim I As Double = PrimaryBeam.Ixx

      If UseMultipleBeams Then
        I *= nBeams
      End If
      I *= units.Span ^ 4.0F

      ReturnI = I
    End Function
    ''' <summary>
    ''' Writes one GENNAME element with a fixed units attribute and every item as a child, numbered
    ''' with a running ID from 0. ReadXMLlist reads back only children carrying that same child
    ''' name.
    ''' </summary>
    Public Shared Sub WriteXMLlist(ByRef wr As System.Xml.XmlWriter, ByRef GENNAME As String, ByRef ls As List(Of JackBeam))

      wr.WriteStartElement(GENNAME)
      wr.WriteAttributeString("Units", "SI-m")

      Dim ID As Integer = -1
      For Each mysts As JackBeam In ls
        ID += 1
        Call mysts.WriteToXML(wr, "StutturaBase_4ImpBan", ID)
      Next

      wr.WriteEndElement()

    End Sub
    ''' <summary>
    ''' WriteToXML does not store TAG and ReadXML does not read it, so TAG is empty here and every
    ''' item read receives a new tag from the shared counter.
    ''' </summary>
    Public Shared Sub ReadXMLlist(ByRef nodes As System.Xml.XmlNodeList, ByRef ls As List(Of JackBeam))
      ls.Clear()
      For Each data_node As System.Xml.XmlNode In nodes
        Dim NODENAME As String = data_node.LocalName
        Select Case NODENAME
          Case "StutturaBase_4ImpBan"
            Dim item As New JackBeam(KindOne, False)
            Call item.ReadXML(data_node.ChildNodes)
            If item.TAG = "" Then
              item.TAG = JackBeam.GetNextTag
            End If
            ls.Add(item)
        End Select
      Next
    End Sub
    ''' <summary>
    ''' Writes one item as an element with an ID attribute and one child per field. Child names
    ''' differ from field names (IsSecondaryUsed is stored as H, JackLabel as CPT), and ReadXML must
    ''' use the same names. TAG, v and x are not written.
    ''' </summary>
    Public Sub WriteToXML(ByRef wn As System.Xml.XmlWriter, ByRef GENNAME As String, ByRef ID As String)

      wn.WriteStartElement(GENNAME)
      wn.WriteAttributeString("ID", ID)

      wn.WriteElementString("Name", Name)
      wn.WriteElementString("Manufacturer", Manufacturer)

      SteelBeamXml.WriteSteelBeamToXML(PrimaryBeam, wn, "Section", "A")

      wn.WriteElementString("MultipleBeams", UseMultipleBeams)
      wn.WriteElementString("nBeams", nBeams)
      wn.WriteElementString("Cclear", Cclear)
      wn.WriteElementString("MyColor", MyColor.ToArgb())
      wn.WriteElementString("H", IsSecondaryUsed)

      SteelBeamXml.WriteSteelBeamToXML(SecondaryBeam, wn, "Beam", "Beam")
      wn.WriteElementString("Dbeam", SecondaryLength)
      '
      wn.WriteElementString("CPT", JackLabel)
      wn.WriteElementString("Jacktype", JackType)
      SteelBeamXml.WriteSteelBeamToXML(JackBeamA, wn, "JackTrave", "JT")
      wn.WriteElementString("UseStandDist", JackLabelVisible)
      SteelBeamXml.WriteSteelBeamToXML(JackBeamB, wn, "JackMurata", "JackMurata")

      wn.WriteElementString("", RamSectionArea)
      wn.WriteElementString("", RamSectionAreaAlt)
      wn.WriteElementString("HYD_Lmax", HYD_Lmax)
      wn.WriteElementString("HYD_Lmin", HYD_Lmin)
      wn.WriteElementString("HYD_S", RamLength)
      wn.WriteElementString("HYD_S2", RamForce)
      '
      wn.WriteElementString("STR_H", RamMoment)
      wn.WriteElementString("STR_A", PrimaryMoment)
      wn.WriteElementString("STR_B", SecondaryMoment)
      wn.WriteElementString("", PrimaryStress)
      wn.WriteElementString("", SecondaryStress)
      wn.WriteElementString("NSTR", DoubleListXml)
      ' The distances go into their own STRDistances element, one child per value.
      XmlStore.WriteDoubleListToXML(wn, "STRDistances", STDL, "STD")
      wn.WriteElementString("CTRP", BaseLength)
      wn.WriteElementString("Flat31", HasJointDims)


      ' All three joints carry the attribute value "J1"; ReadJointDimensionsXML does not read it.
      WriteJointDimensionsToXML("Jts1", StartJoint, wn, "J1")

      WriteJointDimensionsToXML("Jts2", MidJoint, wn, "J1")

      wn.WriteElementString("Enable2opts", IsLocked)

      WriteJointDimensionsToXML("Jts3", EndJoint, wn, "J1")


      wn.WriteElementString("bATr", IsHidden)
      wn.WriteElementString("StutA", AuxiliaryOffsetA)
      wn.WriteElementString("StutB", AuxiliaryOffsetB)


      wn.WriteEndElement()

    End Sub
    ''' <summary>
    ''' Fills fields from child elements matched by name, in any order. Unknown names are ignored,
    ''' and absent ones keep their current values, such as the constructor defaults. CBool, CInt and
    ''' CDbl throw an InvalidCastException on text they cannot convert, which stops the read
    ''' partway.
    ''' </summary>
    Public Sub ReadXML(ByRef nodes As System.Xml.XmlNodeList)

      For Each data_node As System.Xml.XmlNode In nodes
        Dim NODENAME As String = data_node.LocalName
        Select Case NODENAME

          Case "Name"
            Name = data_node.InnerText
          Case "Manufacturer"
            Manufacturer = data_node.InnerText
          Case "Section"
            SteelBeamXml.ReadSteelBeamFromXML(PrimaryBeam, data_node)
          Case "MultipleBeams"
            UseMultipleBeams = CBool(data_node.InnerText)
          Case "nBeams"
            nBeams = CInt(data_node.InnerText)
          Case "Cclear"
            Cclear = CDbl(data_node.InnerText)
          Case "MyColor"
            MyColor = Color.FromArgb(CInt(data_node.InnerText))
          Case "H"
            IsSecondaryUsed = CBool(data_node.InnerText)
          Case "Beam"
            SteelBeamXml.ReadSteelBeamFromXML(SecondaryBeam, data_node)
          Case "Dbeam"
            SecondaryLength = CDbl(data_node.InnerText)
          Case "CPT"
            JackLabel = data_node.InnerText
          Case "Jacktype"
            JackType = CInt(data_node.InnerText)
          Case "JackTrave"
            SteelBeamXml.ReadSteelBeamFromXML(JackBeamA, data_node)
          Case "UseStandDist"
            JackLabelVisible = CBool(data_node.InnerText)
          Case "JackMurata"
            SteelBeamXml.ReadSteelBeamFromXML(JackBeamB, data_node)
          Case ""
            RamSectionArea = CDbl(data_node.InnerText)
          Case ""
            RamSectionAreaAlt = CDbl(data_node.InnerText)
          Case "HYD_Lmax"
            HYD_Lmax = CDbl(data_node.InnerText)
          Case "HYD_Lmin"
            HYD_Lmin = CDbl(data_node.InnerText)
          Case "HYD_S"
            RamLength = CDbl(data_node.InnerText)
          Case "HYD_S2"
            RamForce = CDbl(data_node.InnerText)
          Case "STR_H"
            RamMoment = CDbl(data_node.InnerText)
          Case "STR_A"
            PrimaryMoment = CDbl(data_node.InnerText)
          Case "STR_B"
            SecondaryMoment = CDbl(data_node.InnerText)
          Case ""
            PrimaryStress = CDbl(data_node.InnerText)
          Case ""
            SecondaryStress = CDbl(data_node.InnerText)
          Case "NSTR"
            DoubleListXml = CInt(data_node.InnerText)

          Case "STRDistances"
            XmlStore.ReadDoubleListFromXML(data_node, STDL)
          Case "CTRP"
            BaseLength = CDbl(data_node.InnerText)
          Case "Flat31"
            HasJointDims = CBool(data_node.InnerText)
          Case "Jts1"
            ReadJointDimensionsXML(StartJoint, data_node.ChildNodes)
          Case "Jts2"
            ReadJointDimensionsXML(MidJoint, data_node.ChildNodes)
          Case "Enable2opts"
            IsLocked = CBool(data_node.InnerText)
          Case "Jts3"
            ReadJointDimensionsXML(EndJoint, data_node.ChildNodes)
          Case "bATr"
            IsHidden = CBool(data_node.InnerText)
          Case "StutA"
            AuxiliaryOffsetA = CDbl(data_node.InnerText)
          Case "StutB"
            AuxiliaryOffsetB = CDbl(data_node.InnerText)

        End Select
      Next
    End Sub
    Public Shared Sub WriteJointDimensionsToXML(ByRef lbl As String, ByRef jd As JointDimensions, ByRef writer As System.Xml.XmlWriter, ByRef V As String)
      writer.WriteStartElement(lbl)
      writer.WriteAttributeString("Version", V)
      writer.WriteElementString("Type", jd.Type)
      writer.WriteElementString("Width", jd.Width)
      writer.WriteElementString("Louter", jd.Louter)
      writer.WriteElementString("LbaseFlange", jd.LbaseFlange)
      writer.WriteElementString("Linner", jd.Linner)
      writer.WriteElementString("Dpin", jd.Dpin)
      writer.WriteElementString("PinOffset", jd.PinOffset)
      writer.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Children are matched by name, so missing values leave the joint's existing fields unchanged.
    ''' </summary>
    Public Shared Sub ReadJointDimensionsXML(ByRef jd As JointDimensions, ByRef nods As System.Xml.XmlNodeList)
      For Each dato As System.Xml.XmlNode In nods
        Dim NODENAME As String = dato.LocalName
        Select Case NODENAME
          Case "Type"
            jd.Type = CInt(dato.InnerText)
          Case "Width"
            jd.Width = CDbl(dato.InnerText)
          Case "Louter"
            jd.Louter = CDbl(dato.InnerText)
          Case "LbaseFlange"
            jd.LbaseFlange = CDbl(dato.InnerText)
          Case "Linner"
            jd.Linner = CDbl(dato.InnerText)
          Case "Dpin"
            jd.Dpin = CDbl(dato.InnerText)
          Case "PinOffset"
            jd.PinOffset = CDbl(dato.InnerText)
        End Select
      Next
    End Sub
    ''' <summary>
    ''' Shallow copy of each item through MemberwiseClone. Fields are copied as they stand, so the
    ''' clone and the original share the same STDL List object, and editing one's distances edits
    ''' the other's. Copy gives an independent list.
    ''' </summary>
    Public Shared Function CloneList(ByRef ls As List(Of JackBeam)) As List(Of JackBeam)
      Dim l_ As New List(Of JackBeam)
      For Each c_ As JackBeam In ls
        l_.Add(c_.MemberwiseClone)
      Next
      Return l_
    End Function
  End Class
End Module
