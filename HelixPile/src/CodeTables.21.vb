Partial Module CodeTables
    Partial Public Class FactorTable

        ''' <summary>
        ''' Loads a FactorTable from XML and defines TorqueFactorProfile, a named table of diameters
        ''' paired with torque factors. TorqueFactorProfile has defaults, unit conversion, XML
        ''' writing and reading, point insertion and removal, and value lookup. Both XML readers
        ''' size their arrays from a count element and then fill entries by their ID attribute, so
        ''' the count must come before the entries. When the FactorTable data holds no U1 value, the
        ''' two tension tables are filled from Disturbance and ElasticDisturbance through
        ''' GeometryHelpers.Array_Copy. ReturnTorqueInstallationFactor treats Diameters and Factors
        ''' as one table and uses ExtendsBeyondRange to decide what happens above the last diameter.
        ''' </summary>
        Public Sub ReadFromXML(ByRef XL As System.Xml.XmlNode)
            Dim K As Integer
            Dim i As Integer
            Dim XLS As Xml.XmlNode
            Dim XLSS As Xml.XmlNode

            ' bx1 records whether any U1 value was read, and decides the copy step after the loop.
            Dim bx1 As Boolean = False
            For Each XLS In XL.ChildNodes

                Select Case XLS.LocalName

                    Case "Number"
                        ' A count below BinaryResources.GetInt(1) sets all four tables to Nothing,
                        ' which the lookups answer with their default. Any other count reallocates
                        ' all four tables, discarding earlier values.
                        K = CInt(XLS.InnerText)
                        If K >= BinaryResources.GetInt(1) Then
                            ReDim Me.Disturbance(K)
                            ReDim ElasticDisturbance(K)
                            ReDim Me.Diameters(K)
                            ReDim Me.ElasticTensionDisturbance(K)
                        Else
                            Me.Disturbance = Nothing
                            ElasticDisturbance = Nothing
                            Me.Diameters = Nothing
                            Me.ElasticTensionDisturbance = Nothing
                        End If

                    Case "Def"
                        For Each XLSS In XLS

                            ' The ID is converted to Integer implicitly and used directly as the
                            ' index. An ID above the count throws, and a Def read before any count
                            ' writes into whatever arrays exist at that point.
                            i = XLSS.Attributes("ID").InnerText
                            Select Case XLSS.LocalName

                                Case "OutsideDimensions"
                                    For Each XLSSS As Xml.XmlNode In XLSS.ChildNodes
                                        Select Case XLSSS.LocalName
                                            Case "OD"
                                                ' Element text is converted to Double implicitly,
                                                ' using the current culture.
                                                Me.Disturbance(i) = XLSSS.InnerText
                                            Case "Ai"
                                                ElasticDisturbance(i) = XLSSS.InnerText
                                            Case "U1"
                                                Me.Diameters(i) = XLSSS.InnerText
                                                bx1 = True
                                            Case "U2"
                                                Me.ElasticTensionDisturbance(i) = XLSSS.InnerText

                                        End Select
                                    Next

                            End Select
                        Next

                End Select

            Next

            If Not bx1 Then
                ' Checking Disturbance alone is enough, because the count handling above allocates
                ' or clears all four tables together.
                If Me.Disturbance IsNot Nothing Then
                    GeometryHelpers.Array_Copy(Me.Disturbance, Me.Diameters, BinaryResources.GetDouble(3))
                    GeometryHelpers.Array_Copy(ElasticDisturbance, Me.ElasticTensionDisturbance, BinaryResources.GetDouble(3))
                End If
            End If
        End Sub


    End Class
    ''' <summary>
    ''' Diameters and Factors are parallel arrays: Factors(i) belongs to Diameters(i), and each
    ''' method here resizes, fills or copies the two together.
    ''' </summary>
    Public Class TorqueFactorProfile

        Public Name As String
        Public Diameters() As Double
        Public Factors() As Double
        ''' <summary>
        ''' When False, a value above the last diameter returns the BinaryResources.GetDouble(3)
        ''' default at once. When True, the last factor is preset as the result and the same lookup
        ''' used for in-range values still runs.
        ''' </summary>
        Public ExtendsBeyondRange As Boolean
        Public Const BaseIndex As Integer = 0

        ''' <summary>
        ''' Replaces T with a new array and fills two slots: the AC358 profile and the
        ''' large-diameter profile. When the project's UnitSystem exceeds BinaryResources.GetInt(0),
        ''' both profiles are converted with rounding. The conversion maps from the MaterialTable
        ''' entry at BinaryResources.GetInt(1) to the project's entry. Otherwise the built-in values
        ''' are kept.
        ''' </summary>
        Public Sub SetDefault(ByRef T As TorqueFactorProfile(), ByRef GenInfo As ProjectInfoHelper.ProjectInfo2)
            ReDim T(BinaryResources.GetInt(3) - 1)
            T(BinaryResources.GetInt(1)) = New TorqueFactorProfile()
            T(BinaryResources.GetInt(1)).SetDefaultAC358()
            T(BinaryResources.GetInt(0)) = New TorqueFactorProfile()
            T(BinaryResources.GetInt(0)).SetDefaultUserLargeDiameter()

            If GenInfo.UnitSystem > BinaryResources.GetInt(0) Then
                Dim U As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(BinaryResources.GetInt(1)), UnitConversions.MaterialTable(GenInfo.UnitSystem - BinaryResources.GetInt(0)))
                T(BinaryResources.GetInt(1)).ModifyUnits(U, True)
                T(BinaryResources.GetInt(0)).ModifyUnits(U, True)
            End If
        End Sub

        ''' <summary>
        ''' Loads the AC358 profile as five diameter and factor pairs. Slots not set here stay zero
        ''' from ReDim. The lookup reads the slot at the upper bound as the last diameter, so the
        ''' length taken from BinaryResources.GetInt(16) decides which value ends the range.
        ''' </summary>
        Public Sub SetDefaultAC358()

            Name = "AC358"
            ReDim Diameters(BinaryResources.GetInt(16) - 1)
            ReDim Factors(BinaryResources.GetInt(16) - 1)
            Diameters(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8) : Factors(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(85)
            Diameters(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(629) : Factors(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(85)
            Diameters(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(2513) : Factors(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(690)
            Diameters(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(43) : Factors(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(93)
            Diameters(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(315) : Factors(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(94)
            ExtendsBeyondRange = False
        End Sub
        ''' <summary>
        ''' Holds the same first five pairs as AC358 plus three more, in a longer array, under the
        ''' name UserLargeDiameter.
        ''' </summary>
        Public Sub SetDefaultUserLargeDiameter()

            Name = "UserLargeDiameter"
            ReDim Diameters(BinaryResources.GetInt(19) - 1)
            ReDim Factors(BinaryResources.GetInt(19) - 1)
            Diameters(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8) : Factors(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(85)
            Diameters(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(629) : Factors(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(85)
            Diameters(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(2513) : Factors(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(690)
            Diameters(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(43) : Factors(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(93)
            Diameters(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(315) : Factors(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(94)
            Diameters(BinaryResources.GetInt(16)) = BinaryResources.GetDouble(503) : Factors(BinaryResources.GetInt(16)) = BinaryResources.GetDouble(60)
            Diameters(BinaryResources.GetInt(17)) = BinaryResources.GetDouble(92) : Factors(BinaryResources.GetInt(17)) = BinaryResources.GetDouble(15)
            Diameters(BinaryResources.GetInt(18)) = BinaryResources.GetDouble(93) : Factors(BinaryResources.GetInt(18)) = BinaryResources.GetDouble(43)
            ExtendsBeyondRange = False
        End Sub

        ''' <summary>
        ''' Each diameter is multiplied by U.Dx, and each factor by BinaryResources.GetDouble(9)
        ''' divided by U.L. With DoRound, diameters are then rounded to U.i digits and factors to
        ''' U.h digits. Factors must be at least as long as Diameters, because both are walked to
        ''' the bound of Diameters. Calling twice converts twice.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            If Diameters IsNot Nothing Then
                Dim x1 As Integer = Diameters.GetUpperBound(BinaryResources.GetInt(1))
                For i = BinaryResources.GetInt(1) To x1
                    Diameters(i) *= U.Dx
                    Factors(i) *= (BinaryResources.GetDouble(9) / U.L)
                Next
                If DoRound Then
                    For i = BinaryResources.GetInt(1) To x1
                        Diameters(i) = Math.Round(Diameters(i), U.i)
                        Factors(i) = Math.Round(Factors(i), U.h)
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Writes Name and Number, which is the upper bound of Diameters or -1 when it is Nothing.
        ''' When Number is at least BinaryResources.GetInt(1), a Defs group follows with one def per
        ''' index holding the diameter as abc and the factor as TorqueIndex.
        ''' </summary>
        Public Sub WriteToXML(ByRef x As Xml.XmlWriter, ByRef ID As String)
            x.WriteStartElement("TorqueFactor")
            x.WriteAttributeString("ID", ID)
            x.WriteElementString("Name", Name)
            Dim N As Integer = -1
            If Diameters IsNot Nothing Then
                N = Diameters.GetUpperBound(BinaryResources.GetInt(1))
            End If
            x.WriteElementString("Number", N)
            If N >= BinaryResources.GetInt(1) Then
                x.WriteStartElement("Defs")
                x.WriteAttributeString("ID", N)
                Dim i As Integer
                For i = BinaryResources.GetInt(1) To N
                    x.WriteStartElement("def")
                    x.WriteAttributeString("ID", CStr(i))
                    ' Doubles go through implicit String conversion, so the written text follows
                    ' the current culture.
                    x.WriteElementString("abc", Diameters(i))
                    x.WriteElementString("TorqueIndex", Factors(i))
                    x.WriteEndElement()
                Next
                x.WriteEndElement()
            End If
            x.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Reads Name, Number and Defs. Number must come before Defs because it allocates the
        ''' arrays that the entries fill. A Number below BinaryResources.GetInt(1) leaves both
        ''' arrays Nothing, and indexes with no entry in the file stay zero.
        ''' </summary>
        Public Sub ReadFromXML(ByRef XL As System.Xml.XmlNode)
            Dim i As Integer
            Dim N As Integer
            Dim XLS As Xml.XmlNode
            Dim XLSS As Xml.XmlNode
            For Each XLS In XL.ChildNodes

                Select Case XLS.LocalName
                    Case "Name"
                        Name = XLS.InnerText
                    Case "Number"
                        N = CInt(XLS.InnerText)
                        If N >= BinaryResources.GetInt(1) Then
                            ReDim Diameters(N)
                            ReDim Factors(N)
                        Else
                            Diameters = Nothing
                            Factors = Nothing
                        End If
                    Case "Defs"
                        For Each XLSS In XLS
                            ' The ID is converted to Integer implicitly and used as the array
                            ' index, so it must lie within the Number read earlier.
                            i = XLSS.Attributes("ID").InnerText
                            Select Case XLSS.LocalName
                                Case TextDecoder.Decode("", 59535)
                                    For Each XLSSS As Xml.XmlNode In XLSS.ChildNodes
                                        Select Case XLSSS.LocalName
                                            Case "abc"
                                                Diameters(i) = XLSSS.InnerText
                                            Case "TorqueIndex"
                                                Factors(i) = XLSSS.InnerText
                                        End Select
                                    Next
                            End Select
                        Next
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Writes a wrapper element named by tag, which also serves as its ID. It holds the array's
        ''' upper bound as Number, or -1 when profiles is Nothing, and then each profile in index
        ''' order with its index as ID. Every slot from BinaryResources.GetInt(1) to the bound must
        ''' hold a profile.
        ''' </summary>
        Public Sub WriteInstallationFactorsToXML(ByRef writer As Xml.XmlWriter, ByVal profiles() As TorqueFactorProfile, ByRef tag As String)
            writer.WriteStartElement(tag)
            writer.WriteAttributeString("ID", tag)
            Dim N As Integer = -1
            If profiles Is Nothing = False Then
                N = profiles.GetUpperBound(BinaryResources.GetInt(1))
                writer.WriteElementString("Number", N)
                For i As Integer = BinaryResources.GetInt(1) To N
                    profiles(i).WriteToXML(writer, i)
                Next
            Else
                writer.WriteElementString("Number", N)
            End If
            writer.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Starts profiles from Nothing, allocates the array when Number is read, and fills a slot
        ''' for each Def by its ID attribute. Slots with no Def stay Nothing. With no Number element
        ''' the array stays Nothing, so any Def would fail.
        ''' </summary>
        Public Sub ReadInstallationFactorsFromXML(ByRef node As Xml.XmlNode, ByRef profiles() As TorqueFactorProfile)
            Dim i As Integer
            Dim N As Integer
            profiles = Nothing
            For Each Ca As System.Xml.XmlNode In node.ChildNodes
                Select Case Ca.LocalName
                    Case "Number"
                        N = Ca.InnerText
                        ReDim profiles(N)

                    Case "Def"
                        i = Ca.Attributes("ID").InnerText
                        profiles(i) = New TorqueFactorProfile()
                        profiles(i).ReadFromXML(Ca)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Because T2 is ByRef, the caller's variable is pointed at a new profile with its own
        ''' arrays, so later edits to either profile do not affect the other. A Nothing Diameters
        ''' leaves both arrays Nothing in the copy.
        ''' </summary>
        Public Sub CopyTo(ByRef T2 As TorqueFactorProfile)
            T2 = New TorqueFactorProfile()
            T2.Name = Name
            T2.ExtendsBeyondRange = ExtendsBeyondRange
            If Diameters IsNot Nothing Then
                Dim K As Integer = Diameters.GetUpperBound(BinaryResources.GetInt(1))
                ReDim T2.Diameters(K)
                ReDim T2.Factors(K)
                For J = BinaryResources.GetInt(1) To K
                    T2.Diameters(J) = Me.Diameters(J)
                    T2.Factors(J) = Me.Factors(J)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Inserts the pair P0 and TiF at index i, growing both arrays by BinaryResources.GetInt(0)
        ''' and moving the entries from i upward one slot higher. Any exception is swallowed, for
        ''' example when Diameters is Nothing or i lies beyond the grown arrays. The profile then
        ''' stays as far as the method got, which can mean grown arrays with nothing inserted.
        ''' </summary>
        Public Sub InsertPoint(ByRef i As Integer, ByRef P0 As Double, ByRef TiF As Double)

            Try
                Dim x As Integer = Me.Diameters.GetUpperBound(BinaryResources.GetInt(1))
                If i >= BinaryResources.GetInt(1) Then
                    x += BinaryResources.GetInt(0)
                    ReDim Preserve Me.Diameters(x)
                    ReDim Preserve Me.Factors(x)

                    ' Moving downward from the end copies each entry before its old slot is
                    ' overwritten.
                    For j = x To i + BinaryResources.GetInt(0) Step -1
                        Me.Diameters(j) = Me.Diameters(j - BinaryResources.GetInt(0))
                        Me.Factors(j) = Me.Factors(j - BinaryResources.GetInt(0))
                    Next
                    Me.Diameters(i) = P0
                    Me.Factors(i) = TiF
                End If
            Catch ex As Exception
            End Try

        End Sub
        ''' <summary>
        ''' Removes the profile at index i by copying each later profile one slot down and shrinking
        ''' the array. An upper bound of 0 means one profile is left, so TF becomes Nothing.
        ''' </summary>
        Public Sub RemoveAt(ByRef i As Integer, ByRef TF() As TorqueFactorProfile)
            If TF Is Nothing = False Then
                Dim x As Integer = TF.GetUpperBound(BinaryResources.GetInt(1))
                If x = 0 Then
                    TF = Nothing
                    Exit Sub
                End If
                For j = i To x - BinaryResources.GetInt(0)
                    ' CopyTo assigns a new object to TF(j) through ByRef, so each slot from i
                    ' onward ends up holding a separate copy.
                    TF(j + BinaryResources.GetInt(0)).CopyTo(TF(j))
                Next
                ReDim Preserve TF(x - BinaryResources.GetInt(0))
            End If
        End Sub
        ''' <summary>
        ''' Looks up the factor for value V and treats the entry at the upper bound as the top of
        ''' the range. A V at or below the first diameter gets the first factor. In between, the
        ''' result is whatever GeometryHelpers.Find_VALatX leaves in ReturnValue. Diameters must be
        ''' allocated, or this throws.
        ''' </summary>
        Public Function ReturnTorqueInstallationFactor(ByRef V As Double) As Double

            Dim ReturnValue As Double = BinaryResources.GetDouble(3)

            Dim N As Integer = Me.Diameters.GetUpperBound(BinaryResources.GetInt(1))
            Dim PIT As Double = Me.Diameters(N)
            If V > PIT Then
                If ExtendsBeyondRange Then
                    ReturnValue = Me.Factors(N)
                Else
                    Return ReturnValue
                End If

            End If
            If V <= Me.Diameters(BinaryResources.GetInt(1)) Then
                ReturnValue = Me.Factors(BinaryResources.GetInt(1))
            Else
                GeometryHelpers.Find_VALatX(Me.Diameters, Me.Factors, V, ReturnValue, BinaryResources.GetInt(1))
            End If

            Return ReturnValue

        End Function

    End Class
    Public Structure HelicalPileSettings
        Public NonHelicalINdexes As Integer
        Public Length As Double
        Public IsTampered As Boolean
        Public ReferenceIndex As Integer
    End Structure
End Module
