' Holds the data classes for a helical pile model, each saving itself to and loading itself from
' XML with a writer/node pair of methods. PlateDisturbanceFactors keeps four parallel factor
' arrays. TorqueFactorProfile maps diameters to torque factors and supplies a factor for any
' diameter. HelicalPlateConfiguration stores a named list of plates in a given unit system and
' moves plate sets between itself and a Helical_Anchor. Every array is saved by its upper bound
' rather than its count, with -1 meaning no data, and readers expect that bound before the point
' data so the arrays exist when points arrive.
Partial Module MOD_Helical

    Partial Public Class PlateDisturbanceFactors
        ''' <summary>
        ''' Joins the mEL values into one string with "/" between them, so {1, 0.8} yields "1/0.8".
        ''' When mEL is Nothing it returns "1".
        ''' </summary>
        Public Function Return_String_Elastic() As String
            If mEL Is Nothing Then
                Return "1"
            End If
            Dim res As String = mEL(0)
            If m.GetUpperBound(0) > 0 Then
                For i As Integer = 1 To mEL.GetUpperBound(0)
                    res &= "/" & mEL(i)
                Next i
            End If
            Return res
        End Function

        ''' <summary>
        ''' Writes "Points" as the upper bound of m, or -1 when m is Nothing, then one
        ''' DisturbanceFactor element per index with all four values. mEL, mTension and mEL_Tension
        ''' are indexed with m's bounds, so they must be at least as long as m.
        ''' </summary>
        Public Sub WriteToXML(ByRef x As System.Xml.XmlWriter, ByRef ID As String)
            x.WriteStartElement("DisturbanceFactors")
            x.WriteAttributeString("ID", ID)
            Dim i As Integer
            Dim N As Integer = -1
            If m IsNot Nothing Then
                N = m.GetUpperBound(0)
            End If
            x.WriteElementString("Points", N)
            If N >= 0 Then
                x.WriteStartElement("PointData")
                x.WriteAttributeString("ID", N)
                For i = 0 To N
                    x.WriteStartElement("DisturbanceFactor")
                    x.WriteAttributeString("ID", i)
                    x.WriteElementString("m", m(i))
                    x.WriteElementString("mEL", mEL(i))
                    x.WriteElementString("mTension", mTension(i))
                    x.WriteElementString("mEL_Tension", mEL_Tension(i))
                    x.WriteEndElement()
                Next i
                x.WriteEndElement() 'end point data
            End If
            x.WriteEndElement() 'end disturbance
        End Sub
        ''' <summary>
        ''' Reads data written by WriteToXML. "Points" must come before "PointData" because the
        ''' ReDim there creates the arrays that the indexed assignments fill. Each point's slot
        ''' comes from its ID attribute, not from its position in the document.
        ''' </summary>
        Public Sub ReadFromXML(ByRef XL As System.Xml.XmlNode)
            Dim cNode As System.Xml.XmlNode
            Dim N As Integer
            Dim idx As Integer
            Dim DoTen As Boolean = False
            For Each cNode In XL.ChildNodes
                Select Case cNode.LocalName
                    Case "Points"
                        N = CInt(cNode.InnerText)
                        If N >= 0 Then
                            ' Points = 2 allocates three slots, 0 to 2, in each array. A negative
                            ' value clears all four arrays.
                            ReDim m(N), mEL(N), mTension(N), mEL_Tension(N)
                        Else
                            m = Nothing
                            mEL = Nothing
                            mTension = Nothing
                            mEL_Tension = Nothing
                        End If
                    Case "PointData"
                        For Each DISFNODE As System.Xml.XmlNode In cNode
                            idx = CInt(DISFNODE.Attributes("ID").InnerText)
                            Select Case DISFNODE.LocalName
                                Case "DisturbanceFactor"
                                    For Each d2_cNODE As System.Xml.XmlNode In DISFNODE.ChildNodes
                                        Select Case d2_cNODE.LocalName
                                            Case "m"
                                                m(idx) = CDbl(d2_cNODE.InnerText)
                                            Case "mEL"
                                                mEL(idx) = CDbl(d2_cNODE.InnerText)
                                            Case "mTension"
                                                mTension(idx) = CDbl(d2_cNODE.InnerText)
                                                ' Records that the file held tension values, so they
                                                ' are not overwritten after the loop.
                                                DoTen = True
                                            Case "mEL_Tension"
                                                mEL_Tension(idx) = CDbl(d2_cNODE.InnerText)
                                        End Select
                                    Next d2_cNODE
                            End Select
                        Next DISFNODE
                End Select
            Next cNode
            ' When no mTension element was read, the tension arrays are filled from m and mEL, so
            ' a file without tension entries still loads with tension factors.
            If Not DoTen AndAlso m IsNot Nothing Then
                Array_Copy(m, mTension, -1)
                Array_Copy(mEL, mEL_Tension, -1)
            End If
        End Sub
    End Class
    ''' <summary>
    ''' Piecewise table of torque factor against diameter. Lookups expect DIAM in ascending order,
    ''' because DIAM(0) is treated as the smallest diameter and DIAM(N) as the largest.
    ''' </summary>
    Public Class TorqueFactorProfile
        Public Name As String
        ''' <summary>
        ''' DIAM and FACTOR are parallel arrays: FACTOR(i) belongs to DIAM(i), and every method
        ''' sizes both together.
        ''' </summary>
        Public DIAM() As Double
        Public FACTOR() As Double
        ''' <summary>
        ''' When False, diameters above the last DIAM entry get -1 from
        ''' ReturnTorqueInstallationFactor.
        ''' </summary>
        Public AcceptBeyondLimits As Boolean
        ''' <summary>
        ''' Replaces T with two new profiles, AC358 at index 0 and the large-diameter table at index
        ''' 1. The values are entered in the units of UnitConvert(0); a project with UnitSystem
        ''' above 1 has them converted to UnitConvert(UnitSystem - 1) and rounded.
        ''' </summary>
        Public Sub SetDefault(ByRef T() As TorqueFactorProfile, ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            ReDim T(1)
            T(0) = New TorqueFactorProfile
            T(0).SetDefaultAC358()
            T(1) = New TorqueFactorProfile
            T(1).SetDefaultUserLargeDiameter()
            If MyI.UnitSystem > 1 Then
                Dim U As UnitConversions.UnitConversion = ModMain.DetermineUnitConvertor(ModMain.UnitConvert(0), ModMain.UnitConvert(MyI.UnitSystem - 1))
                T(0).ModifyUnits(U, True)
                T(1).ModifyUnits(U, True)
            End If
        End Sub

        ''' <summary>
        ''' Index of the AC358 profile within the array that SetDefault builds.
        ''' </summary>
        Public Const PROFILE_AC358 As Integer = 0
        Public Sub SetDefaultAC358()
            Name = "AC358-2007"
            ReDim DIAM(4)
            ReDim FACTOR(4)
            DIAM(0) = 0
            FACTOR(0) = 10
            DIAM(1) = 1.75
            FACTOR(1) = 10
            DIAM(2) = 2.875
            FACTOR(2) = 9
            DIAM(3) = 3
            FACTOR(3) = 8
            DIAM(4) = 3.5
            FACTOR(4) = 7
            AcceptBeyondLimits = False
        End Sub
        ''' <summary>
        ''' Holds the same first five points as SetDefaultAC358 and extends the table to diameter 8,
        ''' with factors falling to 3.
        ''' </summary>
        Public Sub SetDefaultUserLargeDiameter()
            Name = "User large diameter"
            ReDim DIAM(7)
            ReDim FACTOR(7)
            DIAM(0) = 0
            FACTOR(0) = 10
            DIAM(1) = 1.75
            FACTOR(1) = 10
            DIAM(2) = 2.875
            FACTOR(2) = 9
            DIAM(3) = 3
            FACTOR(3) = 8
            DIAM(4) = 3.5
            FACTOR(4) = 7
            DIAM(5) = 4.5
            FACTOR(5) = 5
            DIAM(6) = 6
            FACTOR(6) = 4
            DIAM(7) = 8
            FACTOR(7) = 3
            AcceptBeyondLimits = False
        End Sub
        ''' <summary>
        ''' Scales diameters by U.Dx and divides factors by U.L, then optionally rounds them to U.j
        ''' and U.h decimals. With Dx = 2 and L = 4, the point (3, 8) becomes (6, 2). A profile
        ''' without points is left unchanged.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            If DIAM Is Nothing Then
                Exit Sub
            End If

            Dim N As Integer = DIAM.GetUpperBound(0)
            Dim i As Integer
            For i = 0 To N
                DIAM(i) *= U.Dx
                FACTOR(i) *= (1 / U.L)
            Next i
            If DoRound Then
                For i = 0 To N
                    DIAM(i) = Math.Round(DIAM(i), U.j)
                    FACTOR(i) = Math.Round(FACTOR(i), U.h)
                Next i
            End If
        End Sub

        ''' <summary>
        ''' Writes the name, "Points" as the upper bound of DIAM (-1 when empty) and one TorquePoint
        ''' per index.
        ''' </summary>
        Public Sub WriteToXML(ByRef x As System.Xml.XmlWriter, ByRef ID As String)
            x.WriteStartElement("TorqueInstallationProfile")
            x.WriteAttributeString("ID", ID)
            x.WriteElementString("Name", Name)
            Dim i As Integer
            Dim N As Integer = -1
            If DIAM IsNot Nothing Then
                N = DIAM.GetUpperBound(0)
            End If
            x.WriteElementString("Points", N)
            If N >= 0 Then
                x.WriteStartElement("PointData")
                x.WriteAttributeString("ID", N)
                For i = 0 To N
                    x.WriteStartElement("TorquePoint")
                    x.WriteAttributeString("ID", i)
                    x.WriteElementString("DIAM", DIAM(i))
                    x.WriteElementString("FACTOR", FACTOR(i))
                    x.WriteEndElement()
                Next i
                x.WriteEndElement() 'end point data
            End If
            x.WriteEndElement() 'end torque profile
        End Sub
        ''' <summary>
        ''' Mirrors WriteToXML. "Points" must precede "PointData" so that DIAM and FACTOR are
        ''' allocated, and each point's slot comes from its ID attribute. AcceptBeyondLimits is
        ''' neither written nor read, so it keeps its current value.
        ''' </summary>
        Public Sub ReadFromXML(ByRef XL As System.Xml.XmlNode)
            Dim cNode As System.Xml.XmlNode
            Dim N As Integer
            Dim idx As Integer
            For Each cNode In XL.ChildNodes
                Select Case cNode.LocalName
                    Case "Name"
                        Name = cNode.InnerText
                    Case "Points"
                        N = CInt(cNode.InnerText)
                        If N >= 0 Then
                            ReDim DIAM(N), FACTOR(N)
                        Else
                            DIAM = Nothing
                            FACTOR = Nothing
                        End If
                    Case "PointData"
                        For Each DISFNODE As System.Xml.XmlNode In cNode
                            idx = CInt(DISFNODE.Attributes("ID").InnerText)
                            Select Case DISFNODE.LocalName
                                Case "TorquePoint"
                                    For Each d2_cNode As System.Xml.XmlNode In DISFNODE.ChildNodes
                                        Select Case d2_cNode.LocalName
                                            Case "DIAM"
                                                DIAM(idx) = CDbl(d2_cNode.InnerText)
                                            Case "FACTOR"
                                                FACTOR(idx) = CDbl(d2_cNode.InnerText)
                                        End Select
                                    Next d2_cNode
                            End Select
                        Next DISFNODE
                End Select
            Next cNode
        End Sub
        ''' <summary>
        ''' Writes a group element named GENNAME containing "Number", the upper bound of H or -1
        ''' when H is Nothing, followed by each profile tagged with its index.
        ''' </summary>
        Public Sub WriteInstallationFactorsToXML(ByRef X As System.Xml.XmlWriter, ByVal H() As TorqueFactorProfile, ByRef GENNAME As String)
            X.WriteStartElement(GENNAME)
            X.WriteAttributeString("ID", GENNAME)
            Dim i As Integer
            Dim N As Integer = -1
            If H IsNot Nothing Then
                N = H.GetUpperBound(0)
                X.WriteElementString("Number", N)
                For i = 0 To N
                    H(i).WriteToXML(X, i)
                Next i
            Else
                X.WriteElementString("Number", N)
            End If
            X.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Rebuilds H from the XML, starting from Nothing. "Number" must come before the profiles
        ''' because it allocates H. A Number of -1 gives a zero-length array rather than Nothing,
        ''' and profiles are placed by their ID attribute.
        ''' </summary>
        Public Sub ReadInstallationFactorsFromXML(ByRef xL As System.Xml.XmlNode, ByRef H() As TorqueFactorProfile)
            Dim nT As Integer
            H = Nothing
            For Each cNODE As System.Xml.XmlNode In xL.ChildNodes
                Select Case cNODE.LocalName
                    Case "Number"
                        nT = CInt(cNODE.InnerText)
                        ReDim H(nT)
                    Case "TorqueInstallationProfile"
                        Dim IT As Integer = CInt(cNODE.Attributes("ID").InnerText)
                        H(IT) = New TorqueFactorProfile
                        H(IT).ReadFromXML(cNODE)
                End Select
            Next cNODE

        End Sub

        ''' <summary>
        ''' Makes a deep copy. Because T2 is ByRef and reassigned, the caller's variable ends up
        ''' pointing at a new object, and any other reference to the old object is left untouched.
        ''' </summary>
        Public Sub CopyTo(ByRef T2 As TorqueFactorProfile)
            T2 = New TorqueFactorProfile
            T2.Name = Me.Name
            T2.AcceptBeyondLimits = Me.AcceptBeyondLimits
            If Me.DIAM IsNot Nothing Then
                Dim i As Integer
                Dim N As Integer = Me.DIAM.GetUpperBound(0)
                ReDim T2.DIAM(N)
                ReDim T2.FACTOR(N)
                For i = 0 To N
                    T2.DIAM(i) = Me.DIAM(i)
                    T2.FACTOR(i) = Me.FACTOR(i)
                Next i
            End If
        End Sub
        ''' <summary>
        ''' Inserts a point at position iIns by growing both arrays by one and shifting later
        ''' entries up. For DIAM {0, 1.75, 3} with iIns = 1 and VALinsP = 1, DIAM becomes {0, 1,
        ''' 1.75, 3}. A negative iIns changes nothing, and any exception is caught and discarded.
        ''' </summary>
        Public Sub InsertPoint(ByRef iIns As Integer, ByRef VALinsP As Double, ByRef VALinsY As Double)
            Try
                Dim i As Integer
                Dim N As Integer = DIAM.GetUpperBound(0)
                If iIns >= 0 Then
                    N += 1
                    ReDim Preserve DIAM(N), FACTOR(N)
                    For i = N To iIns + 1 Step -1
                        DIAM(i) = DIAM(i - 1)
                        FACTOR(i) = FACTOR(i - 1)
                    Next i
                    DIAM(iIns) = VALinsP
                    FACTOR(iIns) = VALinsY
                End If
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Removes entry iDEL from T, not from Me. Each later profile is copied down one slot and
        ''' the last slot is dropped. With three entries and iDEL = 0, T(0) receives a copy of T(1)
        ''' and T(1) a copy of T(2), then T shrinks to two. Removing the only entry sets T to
        ''' Nothing.
        ''' </summary>
        Public Sub RemoveAt(ByRef iDEL As Integer, ByRef T() As TorqueFactorProfile)
            If T Is Nothing Then
                Exit Sub
            End If
            Dim i As Integer
            Dim N As Integer = T.GetUpperBound(0)
            If N = 0 Then
                T = Nothing
                Exit Sub
            End If
            For i = iDEL To N - 1
                T(i + 1).CopyTo(T(i))
            Next i
            ReDim Preserve T(N - 1)
        End Sub
        ''' <summary>
        ''' Returns -1 when MyD is above the last diameter and AcceptBeyondLimits is False. With the
        ''' AC358 table, MyD = 5 exceeds 3.5 and so gives -1. At or below DIAM(0) it returns
        ''' FACTOR(0); otherwise Find_VALatX receives the table and MyD along with the result
        ''' variable.
        ''' </summary>
        Public Function ReturnTorqueInstallationFactor(ByRef MyD As Double) As Double
            ReturnTorqueInstallationFactor = -1
            Dim N As Integer = DIAM.GetUpperBound(0)
            Dim D_max As Double = DIAM(N)
            If MyD > D_max Then
                If Not AcceptBeyondLimits Then
                    Exit Function
                End If
                ReturnTorqueInstallationFactor = FACTOR(N)
            End If
            If MyD <= DIAM(0) Then
                ReturnTorqueInstallationFactor = FACTOR(0)
            Else
                Find_VALatX(DIAM, FACTOR, MyD, ReturnTorqueInstallationFactor, 0)
            End If
        End Function

    End Class
    ''' <summary>
    ''' Named set of helical plates whose dimensions are in the unit system MyU.
    ''' </summary>
    Public Class HelicalPlateConfiguration
        Public Name As String
        ''' <summary>
        ''' Plates in this list are owned copies; every method fills it with fresh Helical_Plate
        ''' instances rather than shared references.
        ''' </summary>
        Public PL As List(Of Helical_Plate)
        Sub New(ByRef MyU1 As Integer)
            PL = New List(Of Helical_Plate)
            Name = "Not defined"
            MyU = MyU1
        End Sub
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement("HelicalPileConfiguration")
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("Name", Name)
            w.WriteElementString("UnitSystem", MyU)
            If PL.Count > 0 Then
                For i As Integer = 0 To PL.Count - 1
                    PL(i).WriteToXML(w, i)
                Next i
            End If
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' The plates are converted from the file's unit system to MyUnits as they are read.
        ''' "UnitSystem" must appear before the plates, or the comparison uses the MyU held before
        ''' reading.
        ''' </summary>
        Public Sub ReadFromXML(ByRef XL As System.Xml.XmlNode, ByRef MyUnits As Integer)
            PL.Clear()
            For Each C As System.Xml.XmlNode In XL.ChildNodes
                Select Case C.LocalName
                    Case "Name"
                        Name = C.InnerText
                    Case "UnitSystem"
                        MyU = CInt(C.InnerText)
                    Case "HelicalPlate"
                        Dim HP As New Helical_Plate
                        HP.ReadFromXML(C)
                        If MyU <> MyUnits Then
                            ' UnitConvert is indexed with MyU - 1, so unit system numbers start at
                            ' 1.
                            Dim U As UnitConversions.UnitConversion = ModMain.DetermineUnitConvertor(UnitConvert(MyU - 1), UnitConvert(MyUnits - 1))
                            HP.ModifyUnits(U, True)
                        End If
                        PL.Add(HP)
                End Select
            Next C
        End Sub
        ''' <summary>
        ''' Records the target unit system in MyU, then converts each plate in place.
        ''' </summary>
        Public Sub ModifyUnits(ByRef Utemp As UnitConversions.UnitConversion, DoRound As Boolean, ByRef MyUnits As Integer)
            MyU = MyUnits
            If PL.Count > 0 Then
                For i As Integer = 0 To PL.Count() - 1
                    PL(i).ModifyUnits(Utemp, DoRound)
                Next i
            End If
        End Sub
        ''' <summary>
        ''' Unit system number, which starts at 1 and selects UnitConvert(MyU - 1) when converting.
        ''' </summary>
        Public MyU As Integer
        ''' <summary>
        ''' Replaces the anchor's plate array with copies of this configuration's plates and sets
        ''' UseDifferentPlates. An empty configuration leaves the anchor unchanged.
        ''' </summary>
        Public Sub PassConfigurationToPile(ByRef H As Helical_Anchor)
            If PL.Count > 0 Then
                H.MyPlates = Nothing
                Dim N As Integer = PL.Count - 1
                ' Because MyPlates was just set to Nothing, this ReDim Preserve only creates a new
                ' array of PL.Count slots.
                ReDim Preserve H.MyPlates(N)
                H.UseDifferentPlates = True
                For i As Integer = 0 To N
                    PL(i).CopyTo(H.MyPlates(i))
                Next i
            End If

        End Sub
        ''' <summary>
        ''' Refills PL with copies of the anchor's plates. With GenName, the name is built from each
        ''' plate's diameter, so plates with Dh 8 and 10 give "S8S10"; without it, Name stays "".
        ''' </summary>
        Public Sub PassPileSectionPlatesToConfig(ByRef H As Helical_Anchor, Optional ByVal GenName As Boolean = True)
            PL.Clear()
            Name = ""
            If H.MyPlates.Count > 0 Then
                For i As Integer = 0 To H.MyPlates.Count - 1
                    Dim thisP As New Helical_Plate
                    H.MyPlates(i).CopyTo(thisP)
                    PL.Add(thisP)
                Next i
                If GenName Then
                    For i As Integer = 0 To PL.Count - 1
                        Name &= "S" & Math.Round(PL(i).Dh, MOD_3D_Project.Project3D.GeneralInfo.RoundDX)
                    Next i

                End If

            End If

        End Sub
        ''' <summary>
        ''' H2 must already exist, because its list is cleared and refilled with copies of these
        ''' plates. Unlike TorqueFactorProfile.CopyTo, this method does not create a new object.
        ''' </summary>
        Public Sub CopyTo(ByRef H2 As HelicalPlateConfiguration)
            H2.Name = Me.Name
            H2.MyU = Me.MyU
            H2.PL.Clear()
            If PL.Count > 0 Then
                For i As Integer = 0 To PL.Count() - 1
                    Dim thisP As New Helical_Plate
                    PL(i).CopyTo(thisP)
                    H2.PL.Add(thisP)
                Next i
            End If
        End Sub
    End Class
    Public Structure NHsectionInfo
        Dim NonHelicalINdexes As Integer
        Dim Li As Double
        Dim IsTampered As Boolean
        Dim PreviousSection As Integer
    End Structure
    Public Structure Pipe_Properties
        Dim Dp As Double      'outer diameter
        Dim Tp As Double      'wall thickness
        Dim A As Double       'section area
        Dim I As Double       'moment of inertia (x)
        Dim Sxx As Double
        Dim Zxx As Double
        Dim Sxy As Double
        Dim r As Double       'radius of gyration
        Dim J As Double       'polar moment of inertia

    End Structure

End Module
