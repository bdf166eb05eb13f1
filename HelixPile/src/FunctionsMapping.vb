' Holds small soil and pile data types for the wider program. These are a node span with a soil
' index and depth, a pair of depth and weight arrays, and a table of integer soil codes.
' ReturnDescription and ReturnPrefferedName switch on a code to produce a text, and
' GenerateKnownSoilArray fills a string array by calling one of them for each index in a range.
' PairItemSelection holds a chosen item with start and end values; it can be cloned and written to
' or read from XML through System.Xml. Text values come from TextDecoder.Decode and integer limits
' from BinaryResources.GetInt, so their actual values are fixed outside this code.
Imports System.Xml

Partial Friend Module SoilSpringSetup
    ''' <summary>
    ''' Private to SoilSpringSetup, so only code inside that partial module can use it; as a
    ''' Structure it is copied by value on assignment, and its Dim fields are public to that module.
    ''' </summary>
    Private Structure ActiveZone
        'Integer: Starting Node
        Dim StartNode As Integer
        'Integer: Ending Node
        Dim EndNode As Integer
        'Integer: Index of Soil Parameters
        Dim SoilIndex As Integer
        'Double: Length
        Dim Depth As Double
    End Structure
End Module

''' <summary>
''' Wraps ProfileArrays so other code reaches it through this module.
''' </summary>
Friend Module ProfileModule
    ''' <summary>
    ''' Nothing in the class sizes the arrays or keeps Depths and Weights the same length; both stay
    ''' Nothing until a caller assigns them.
    ''' </summary>
    Public Class ProfileArrays
        Public Depths() As Double
        Public Weights() As Double
    End Class
End Module

Friend Module SoilTypeModule

    ''' <summary>
    ''' Class for methods and constant variables to be used for reading and writing soil parameters
    ''' </summary>
    Public Class SoilTypeCodes
        ''' <summary>
        ''' The codes run 0 through 53 without gaps and serve as the Case labels in both text
        ''' lookups, so changing a value changes which text a stored id returns.
        ''' </summary>
        Public Const SoilKind0 As Integer = 0
        Public Const SoilKind1 As Integer = 1
        Public Const SoilKind2 As Integer = 2
        Public Const SoilKind3 As Integer = 3
        Public Const SoilKind4 As Integer = 4
        Public Const SoilKind5 As Integer = 5
        Public Const SoilKind6 As Integer = 6
        Public Const SoilKind7 As Integer = 7
        Public Const SoilKind8 As Integer = 8
        Public Const SoilKind9 As Integer = 9
        Public Const SoilKind10 As Integer = 10
        Public Const SoilKind11 As Integer = 11
        Public Const SoilKind12 As Integer = 12
        Public Const SoilKind13 As Integer = 13
        Public Const SoilKind14 As Integer = 14
        Public Const SoilKind15 As Integer = 15
        Public Const SoilKind16 As Integer = 16
        Public Const SoilKind17 As Integer = 17
        Public Const SoilKind18 As Integer = 18
        Public Const SoilKind19 As Integer = 19
        Public Const SoilKind20 As Integer = 20
        Public Const SoilKind21 As Integer = 21
        Public Const SoilKind22 As Integer = 22
        Public Const SoilKind23 As Integer = 23
        Public Const SoilKind24 As Integer = 24
        Public Const SoilKind25 As Integer = 25
        Public Const SoilKind26 As Integer = 26
        Public Const SoilKind27 As Integer = 27
        Public Const SoilKind28 As Integer = 28
        Public Const SoilKind29 As Integer = 29
        Public Const SoilKind30 As Integer = 30
        Public Const SoilKind31 As Integer = 31
        Public Const SoilKind32 As Integer = 32
        Public Const SoilKind33 As Integer = 33
        ''' <summary>
        ''' Takes value 34 in the same sequence, so a stored 34 is handled by the Colluvium branch
        ''' of each lookup.
        ''' </summary>
        Public Const Colluvium As Integer = 34
        Public Const SoilKind35 As Integer = 35
        Public Const SoilKind36 As Integer = 36
        Public Const SoilKind37 As Integer = 37
        Public Const SoilKind38 As Integer = 38
        Public Const SoilKind39 As Integer = 39
        Public Const SoilKind40 As Integer = 40
        Public Const SoilKind41 As Integer = 41
        Public Const SoilKind42 As Integer = 42
        Public Const SoilKind43 As Integer = 43
        Public Const SoilKind44 As Integer = 44
        Public Const SoilKind45 As Integer = 45
        Public Const SoilKind46 As Integer = 46
        Public Const SoilKind47 As Integer = 47
        Public Const SoilKind48 As Integer = 48
        Public Const SoilKind49 As Integer = 49
        Public Const SoilKind50 As Integer = 50
        Public Const SoilKind51 As Integer = 51
        Public Const SoilKind52 As Integer = 52
        Public Const SoilKind53 As Integer = 53
        ''' <summary>
        ''' Equals SoilKind53, the highest code, so the table spans 54 codes from 0 to SoilKindLast.
        ''' </summary>
        Public Const SoilKindLast As Integer = 53

        ''' <summary>
        ''' Reads Soil Description for Ground Investigation form. Returns a multiline string that can be directly assigned to TextBox.Text property
        ''' </summary>
        ''' <param name="SoilTypeID">Index of ENR or Multilayer Soils in the List(of Plaxis3DSoil)</param>
        ''' <returns>A string containing descriptive explanation of the soil</returns>
        ''' <remarks>Descriptive Explanation should be updated if deemed necessary</remarks>
        Public Shared Function ReturnDescription(ByRef SoilTypeID As Integer) As String
            ' r is assigned on every branch, including Case Else, so the Return never sees an
            ' unset variable.
            Dim r As String
            ' Select Case tests the constants in order, but they are all distinct, so listing
            ' SoilKind7 before SoilKind2 changes nothing; any id outside 0 to 53, including
            ' negatives, takes the Case Else text.
            Select Case SoilTypeID
                Case SoilKind0
                    r = TextDecoder.Decode("", 62504)
                Case SoilKind1
                    r = TextDecoder.Decode("", 62630)
                Case SoilKind7
                    r = TextDecoder.Decode("", 60811)
                Case SoilKind2
                    r = TextDecoder.Decode("", 58868)
                Case SoilKind3
                    r = TextDecoder.Decode("", 59527)
                Case SoilKind4
                    r = TextDecoder.Decode("", 63137)
                Case SoilKind5
                    r = TextDecoder.Decode("", 61029)
                Case SoilKind6
                    r = TextDecoder.Decode("", 60788)
                Case SoilKind8
                    r = TextDecoder.Decode("", 61025)
                Case SoilKind9
                    r = TextDecoder.Decode("", 59421)
                Case SoilKind10
                    r = TextDecoder.Decode("", 57803)
                Case SoilKind11
                    r = TextDecoder.Decode("", 60712)
                Case SoilKind12
                    r = TextDecoder.Decode("", 61626)
                Case SoilKind13
                    ' Passes the same arguments to Decode as the SoilKind0 branch.
                    r = TextDecoder.Decode("", 62504)
                Case SoilKind14
                    r = TextDecoder.Decode("", 63370)
                Case SoilKind15
                    r = TextDecoder.Decode("", 58816)
                Case SoilKind16
                    r = TextDecoder.Decode("", 62187)
                Case SoilKind17
                    r = TextDecoder.Decode("", 59329)
                Case SoilKind18
                    r = TextDecoder.Decode("", 60779)
                Case SoilKind19
                    r = TextDecoder.Decode("", 59399)
                Case SoilKind20
                    r = TextDecoder.Decode("", 62891)
                Case SoilKind21
                    r = TextDecoder.Decode("", 59420)
                Case SoilKind22
                    r = TextDecoder.Decode("", 60505)
                Case SoilKind23
                    r = TextDecoder.Decode("", 59110)
                Case SoilKind24
                    r = TextDecoder.Decode("", 60514)
                Case SoilKind25
                    r = TextDecoder.Decode("", 62219)
                Case SoilKind26
                    r = TextDecoder.Decode("", 57426)
                Case SoilKind27
                    r = TextDecoder.Decode("", 58340)
                Case SoilKind28
                    r = TextDecoder.Decode("", 61779)
                Case SoilKind29
                    r = TextDecoder.Decode("", 59274)
                Case SoilKind30
                    r = TextDecoder.Decode("", 60148)
                Case SoilKind31
                    r = TextDecoder.Decode("", 61210)
                Case SoilKind32
                    r = TextDecoder.Decode("", 62012)
                Case SoilKind33
                    r = TextDecoder.Decode("", 62352)
                Case Colluvium
                    r = TextDecoder.Decode("", 60129)
                Case SoilKind35
                    r = TextDecoder.Decode("", 59064)
                Case SoilKind36
                    r = TextDecoder.Decode("", 58183)
                Case SoilKind37
                    r = TextDecoder.Decode("", 58804)
                Case SoilKind38
                    r = TextDecoder.Decode("", 59092)
                Case SoilKind39
                    r = TextDecoder.Decode("", 62141)
                Case SoilKind40
                    r = TextDecoder.Decode("", 62619)
                Case SoilKind41
                    r = TextDecoder.Decode("", 61506)
                Case SoilKind42
                    r = TextDecoder.Decode("", 63170)
                Case SoilKind43
                    r = TextDecoder.Decode("", 60115)
                Case SoilKind44
                    r = TextDecoder.Decode("", 61233)
                Case SoilKind45
                    r = TextDecoder.Decode("", 60410)
                Case SoilKind46
                    r = TextDecoder.Decode("", 62338)
                Case SoilKind47
                    r = TextDecoder.Decode("", 61342)
                Case SoilKind48
                    r = TextDecoder.Decode("", 57548)
                Case SoilKind49
                    r = TextDecoder.Decode("", 60352)
                Case SoilKind50
                    r = TextDecoder.Decode("", 62550)
                Case SoilKind51
                    r = TextDecoder.Decode("", 58394)
                Case SoilKind52
                    r = TextDecoder.Decode("", 58384)
                Case SoilKind53
                    r = TextDecoder.Decode("", 57715)
                Case Else
                    r = TextDecoder.Decode("", 58387)
            End Select
            ' SoilTypeID is passed ByRef but never assigned here, so the caller's variable is left
            ' as it was.
            Return r
        End Function

        ''' <summary>
        ''' ReturnPrefferedName
        ''' </summary>
        ''' <param name="SoilTypeID">Index of ENR or Multilayer Soils in the List(of Plaxis3DSoil)</param>
        Public Shared Function ReturnPrefferedName(ByRef SoilTypeID As Integer) As String
            ' Receives the text chosen below; Case Else covers every id outside 0 to 53, so pName
            ' is always set before the Return.
            Dim pName As String
            ' Same branch layout as ReturnDescription, with a different Decode number for each
            ' code, so the two lookups stay independent and can be edited separately.
            Select Case SoilTypeID
                Case SoilKind0
                    pName = TextDecoder.Decode("", 59069)
                Case SoilKind1
                    pName = TextDecoder.Decode("", 58978)
                Case SoilKind7
                    pName = TextDecoder.Decode("", 58584)
                Case SoilKind2
                    pName = TextDecoder.Decode("", 60812)
                Case SoilKind3
                    pName = TextDecoder.Decode("", 60526)
                Case SoilKind4
                    pName = TextDecoder.Decode("", 62360)
                Case SoilKind5
                    pName = TextDecoder.Decode("", 60692)
                Case SoilKind6
                    pName = TextDecoder.Decode("", 62535)
                Case SoilKind8
                    pName = TextDecoder.Decode("", 61929)
                Case SoilKind9
                    pName = TextDecoder.Decode("", 59798)
                Case SoilKind10
                    pName = TextDecoder.Decode("", 59919)
                Case SoilKind11
                    pName = TextDecoder.Decode("", 60591)
                Case SoilKind12
                    pName = TextDecoder.Decode("", 62683)
                Case SoilKind13
                    pName = TextDecoder.Decode("", 63515)
                Case SoilKind14
                    pName = TextDecoder.Decode("", 60910)
                Case SoilKind15
                    pName = TextDecoder.Decode("", 59854)
                Case SoilKind16
                    pName = TextDecoder.Decode("", 62631)
                Case SoilKind17
                    pName = TextDecoder.Decode("", 62536)
                Case SoilKind18
                    pName = TextDecoder.Decode("", 62970)
                Case SoilKind19
                    pName = TextDecoder.Decode("", 57633)
                Case SoilKind20
                    pName = TextDecoder.Decode("", 61786)
                Case SoilKind21
                    pName = TextDecoder.Decode("", 63742)
                Case SoilKind22
                    pName = TextDecoder.Decode("", 62310)
                Case SoilKind23
                    pName = TextDecoder.Decode("", 61222)
                Case SoilKind24
                    pName = TextDecoder.Decode("", 59990)
                Case SoilKind25
                    pName = TextDecoder.Decode("", 58622)
                Case SoilKind26
                    pName = TextDecoder.Decode("", 63258)
                Case SoilKind27
                    pName = TextDecoder.Decode("", 59421)
                Case SoilKind28
                    pName = TextDecoder.Decode("", 60268)
                Case SoilKind29
                    pName = TextDecoder.Decode("", 61117)
                Case SoilKind30
                    pName = TextDecoder.Decode("", 59930)
                Case SoilKind31
                    pName = TextDecoder.Decode("", 63248)
                Case SoilKind32
                    pName = TextDecoder.Decode("", 59545)
                Case SoilKind33
                    pName = TextDecoder.Decode("", 60670)
                Case Colluvium
                    pName = TextDecoder.Decode("", 60479)
                Case SoilKind35
                    pName = TextDecoder.Decode("", 63670)
                Case SoilKind36
                    pName = TextDecoder.Decode("", 62959)
                Case SoilKind37
                    pName = TextDecoder.Decode("", 61791)
                Case SoilKind38
                    pName = TextDecoder.Decode("", 62098)
                Case SoilKind39
                    pName = TextDecoder.Decode("", 61965)
                Case SoilKind40
                    pName = TextDecoder.Decode("", 62288)
                Case SoilKind41
                    pName = TextDecoder.Decode("", 59804)
                Case SoilKind42
                    pName = TextDecoder.Decode("", 61936)
                Case SoilKind43
                    pName = TextDecoder.Decode("", 59879)
                Case SoilKind44
                    pName = TextDecoder.Decode("", 60280)
                Case SoilKind45
                    pName = TextDecoder.Decode("", 63719)
                Case SoilKind46
                    pName = TextDecoder.Decode("", 61355)
                Case SoilKind47
                    pName = TextDecoder.Decode("", 60128)
                Case SoilKind48
                    pName = TextDecoder.Decode("", 61639)
                Case SoilKind49
                    pName = TextDecoder.Decode("", 59290)
                Case SoilKind50
                    pName = TextDecoder.Decode("", 57784)
                Case SoilKind51
                    pName = TextDecoder.Decode("", 60966)
                Case SoilKind52
                    pName = TextDecoder.Decode("", 61957)
                Case SoilKind53
                    pName = TextDecoder.Decode("", 58033)
                Case Else
                    pName = TextDecoder.Decode("", 57932)
            End Select
            Return pName
        End Function

        ''' <summary>
        ''' If Indexes are those that may occur in ENR or Multilayered structures (PlaxisSoil List) then that corresponding SoilType is returned.
        ''' For Layered structure (SoilProfileLayer List), soil index is already SoilType, but for ENR and Multilayer structure (PlaxissSoil List)
        ''' this function makes conversion possible for SoilType Checks with Layered structures
        ''' Returned values are read against the corresponding section names.
        ''' </summary>
        ''' <param name="SoilTypeID">Read section name to be checked against returned value.</param>
        ''' <remarks>Added 18/06/2014</remarks>
        Public Shared Function ReturnSoilType(ByRef SoilTypeID As Integer) As Integer
            ' Computed before the Select on every call, even when the Case 0 branch returns first.
            Dim DefaultValue As Integer = BinaryResources.GetInt(0)

            ' Case expressions here are evaluated when the Select runs, since VB allows
            ' non-constant Case values, and the first matching Case wins.
            Select Case SoilTypeID
                ' Tested first, so an id of 0 returns GetInt(1) here even if one of the computed
                ' values below also equals 0.
                Case 0
                    'Base Case
                    Return BinaryResources.GetInt(1)
                ' If GetInt(SoilKind21) yields k, then ids k, k+3, k+4 and k+5 match this branch,
                ' while k+1 and k+2 fall through to the default.
                Case BinaryResources.GetInt(SoilKind21), BinaryResources.GetInt(SoilKind21) + 3, BinaryResources.GetInt(SoilKind21) + 4, BinaryResources.GetInt(SoilKind21) + 5
                    ' Gives the same result as the Case 0 branch, so these ids are treated like
                    ' the base case.
                    Return BinaryResources.GetInt(1)
                Case Else
                    ' Every other id, including negatives, returns the value read into
                    ' DefaultValue.
                    Return DefaultValue
            End Select
        End Function

        ''' <summary>
        ''' Returns all possible default known soil values in coders using pre-set indexes
        ''' </summary>
        ''' <param name="ReturnDescriptiveExplanation">Return Known Soil Lithostratigraphical Descriptions or Soil Names</param>
        Public Shared Function GenerateKnownSoilArray(ByVal ReturnDescriptiveExplanation As Boolean) As String()
            ' Passed ByRef to the lookups below; the lookups only read it, so the loop counter is
            ' not disturbed.
            Dim i As Integer
            ' The array's upper bound is GetInt(301) - 1, so it holds GetInt(301) elements, and
            ' any slot the loop does not reach stays Nothing.
            Dim txt(BinaryResources.GetInt(301) - 1) As String

            'Reads Full Descriptive Explanations in the index items and prepare Soil Data
            If ReturnDescriptiveExplanation Then
                ' Start, end and step all come from GetInt, so GetInt(304) must not exceed the
                ' array's upper bound or the assignment throws IndexOutOfRangeException; slot 0 is
                ' filled only if the start value is 0.
                For i = BinaryResources.GetInt(1) To BinaryResources.GetInt(304) Step BinaryResources.GetInt(0)
                    ' Indices above 53 receive the Case Else fallback text, so each slot in range
                    ' gets a string.
                    txt(i) = ReturnDescription(i)
                Next
            Else
                'Reads Prefferred Name of the Soils in the index items and prepare Soil Data
                For i = BinaryResources.GetInt(1) To BinaryResources.GetInt(304) Step BinaryResources.GetInt(0)
                    ' Uses the same bounds and step as the description branch, so both modes fill
                    ' the same slots.
                    txt(i) = ReturnPrefferedName(i)
                Next
            End If
            ' Returns the array itself without copying it, so callers that change an element
            ' change this returned array.
            Return txt
        End Function

    End Class

End Module

''' <summary>
''' Wraps PairItemSelection so other code reaches it through this module.
''' </summary>
Friend Module PairItemModule
    Public Class PairItemSelection
        Public ItemId As Integer
        Public StartValue As Integer
        ''' <summary>
        ''' -1 is the value a new instance keeps when ReadXML finds no matching child for EndValue.
        ''' </summary>
        Public EndValue As Integer = -1
        ''' <summary>
        ''' Left Nothing by default; no member shown here creates the list for a new instance.
        ''' </summary>
        Public Selections As List(Of Integer)

        ''' <summary>
        ''' Makes a copy whose Selections list is independent of the source. Changing either list
        ''' afterwards does not affect the other. A source with a Nothing list gives a copy whose
        ''' list is also Nothing.
        ''' </summary>
        Public Function Clone() As PairItemSelection
            Dim copy As New PairItemSelection()
            copy.ItemId = ItemId
            copy.StartValue = Me.StartValue
            copy.EndValue = Me.EndValue
            If Me.Selections IsNot Nothing Then
                copy.Selections = New List(Of Integer)()
                ' AddRange copies the Integer values themselves, since they are value types, so
                ' the copy holds its own numbers.
                copy.Selections.AddRange(Me.Selections)
            End If
            Return copy
        End Function

        ''' <summary>
        ''' Writes one element named GENNAME with the ID as an attribute and three child elements.
        ''' Selections is not written, so saving and reloading keeps only ItemId, StartValue and
        ''' EndValue. The writer must be at a position where an element may start.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "PairItemSelection")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString(TextDecoder.Decode("", 62188), ID)
            ' CStr turns the Integer into text, and ReadXML converts it back with CInt.
            w.WriteElementString(TextDecoder.Decode("", 62927), CStr(ItemId))
            w.WriteElementString(TextDecoder.Decode("", 60885), CStr(Me.StartValue))
            w.WriteElementString(TextDecoder.Decode("", 60745), CStr(Me.EndValue))
            ' Closes the GENNAME element, so each call leaves the writer at the level where it
            ' began.
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Expects the child nodes of an element written by WriteToXML. Each field is set only when
        ''' a node's LocalName equals its decoded name; other nodes are skipped and absent fields
        ''' keep their current values. The ID attribute is not read here.
        ''' </summary>
        Public Sub ReadXML(ByRef nodeList As XmlNodeList)
            For Each node As XmlNode In nodeList
                Select Case node.LocalName
                    Case TextDecoder.Decode("", 57593)
                        ' CInt throws InvalidCastException if InnerText is not numeric, which
                        ' stops the loop with the fields set so far already assigned.
                        ItemId = CInt(node.InnerText)
                    Case TextDecoder.Decode("", 61582)
                        Me.StartValue = CInt(node.InnerText)
                    Case TextDecoder.Decode("", 58682)
                        ' On a fresh instance a missing end node leaves EndValue at -1.
                        Me.EndValue = CInt(node.InnerText)
                End Select
            Next
        End Sub
    End Class
End Module
