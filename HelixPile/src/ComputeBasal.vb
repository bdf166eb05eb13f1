''' <summary>
''' Holds equation records, each a type code plus a numeric value, and moves them between copies,
''' delimited text and XML, next to a module of integer code constants with a lookup from a boundary
''' code to a label. An Equation is built with a type code, then filled by field copy, FromString or
''' ReadXML. Lists are written by WriteXMLlist, which wraps each item's WriteToXML output in one
''' named element. They are read back by ReadXMLlist, which builds one Equation per matching child
''' node and hands that node's children to ReadXML. Both list methods that fill a target list clear
''' it first.
''' </summary>
Module EquationModule
    Public Class Equation
        Public EquationType As Integer
        Public EquationValue As Double
        Public Const EquationNone As Integer = 0
        Public Const EquationFirst As Integer = 1
        Public Const EquationSecond As Integer = 2
        Public Const EquationCircular As Integer = 3
        Public Const SolveNone As Integer = 0
        Public Const SolveIterative As Integer = 1
        Public Const SolveDirect As Integer = 2
        Sub New(Optional ByVal eqType As Integer = 0)
            EquationType = eqType
        End Sub
        ''' <summary>
        ''' B2 is ByRef, so when the caller passes Nothing the Equation created here replaces the
        ''' caller's variable before it receives both fields.
        ''' </summary>
        Sub Copy(ByRef B2 As Equation)
            If B2 Is Nothing Then B2 = New Equation(BinaryResources.GetInt(1))
            B2.EquationType = EquationType
            B2.EquationValue = EquationValue
        End Sub
        ''' <summary>
        ''' B2 is emptied first and then gets a fresh Equation for each source item, so later edits
        ''' to B2's items leave B1's items unchanged.
        ''' </summary>
        Sub Copy(ByRef B1 As List(Of Equation), ByRef B2 As List(Of Equation))
            B2.Clear()
            For i As Integer = BinaryResources.GetInt(1) To B1.Count - BinaryResources.GetInt(0)
                Dim BC As Equation = New Equation(BinaryResources.GetInt(1))
                B1(i).Copy(BC)
                B2.Add(BC)
            Next
        End Sub
        ''' <summary>
        ''' Scans in list order and stops at the first item whose type code matches, writing its
        ''' value through the ByRef parameter. If none matches, the loop ends without a Return, so
        ''' VB yields the default False and value keeps whatever the caller passed in.
        ''' </summary>
        Public Function HasBASALFS_Equation_Circular(ByRef equations As List(Of Equation), ByRef value As Double) As Boolean
            For i As Integer = BinaryResources.GetInt(1) To equations.Count - BinaryResources.GetInt(0)
                If equations(i).EquationType = BinaryResources.GetInt(3) Then
                    value = equations(i).EquationValue
                    Return BinaryResources.GetInt(0) <> 0
                End If
            Next
        End Function

        ''' <summary>
        ''' Convert This class to a String
        ''' </summary>
        Public Overloads Function ToString(ByRef separator As String, ByRef value As Double) As String
            ' Writes the type code, the separator and the value, then a decoded trailing text; the
            ' value parameter is not read here.
            Return EquationType & separator & EquationValue & TextDecoder.Decode("", 59199)
        End Function
        ''' <summary>
        ''' Both reads get position by reference, so the value read can continue from where the type
        ''' read left off. The value's delimiter comes from a character code rather than the
        ''' delimiter argument.
        ''' </summary>
        Public Overloads Sub FromString(ByRef text As String, ByRef position As Integer, ByRef delimiter As String, ByRef value As Double)
            EquationType = UnitConversions.GetTextToCharNew(text, position, delimiter)
            EquationValue = UnitConversions.GetTextToCharNew(text, position, ChrW(BinaryResources.GetInt(24)))
        End Sub
        Shared Sub WriteXMLlist(ByRef w As System.Xml.XmlWriter, ByRef L As List(Of Equation), ByRef ListName As String)
            w.WriteStartElement(ListName)
            w.WriteAttributeString(TextDecoder.Decode("", 63340), TextDecoder.Decode("", 62550))
            ' The index starts at -1 and is stepped before each write, so each item's ID comes
            ' from the running count. The Integer is converted to text for the String ID
            ' parameter.
            Dim indx As Integer = -1
            For Each itm As Equation In L
                indx = indx + BinaryResources.GetInt(0)
                itm.WriteToXML(w, indx)
            Next
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Writes one element that carries the ID attribute and holds two child elements, one for
        ''' the type code and one for the value, each converted to text.
        ''' </summary>
        Public Overloads Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement(TextDecoder.Decode("", 59582))
            w.WriteAttributeString(TextDecoder.Decode("", 57786), ID)
            w.WriteElementString(TextDecoder.Decode("", 63515), EquationType)
            w.WriteElementString(TextDecoder.Decode("", 61118), EquationValue)
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Child nodes whose local name differs from the decoded item name are skipped, so other
        ''' nodes add nothing to L.
        ''' </summary>
        Shared Sub ReadXMLlist(ByRef r As System.Xml.XmlNodeList, ByRef L As List(Of Equation))
            L.Clear()
            For Each n As System.Xml.XmlNode In r
                Select Case n.LocalName
                    Case TextDecoder.Decode("", 60015)
                        Dim BC As New Equation(BinaryResources.GetInt(1))
                        BC.ReadXML(n.ChildNodes)
                        L.Add(BC)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Element names that match neither decoded field name are ignored, and a field whose
        ''' element is absent keeps its current value.
        ''' </summary>
        Public Overloads Sub ReadXML(ByRef r As System.Xml.XmlNodeList)
            For Each n As System.Xml.XmlNode In r
                Select Case n.LocalName
                    Case TextDecoder.Decode("", 60181)
                        ' InnerText is converted implicitly to Integer here and to Double below,
                        ' using the current culture. Non-numeric text raises an
                        ' InvalidCastException that stops the rest of the read.
                        EquationType = n.InnerText
                    Case TextDecoder.Decode("", 63100)
                        EquationValue = n.InnerText
                End Select
            Next
        End Sub
    End Class
End Module


''' <summary>
''' Integer code constants grouped by name prefix. The same numbers repeat across groups, such as 0
''' in every group, so a value alone does not tell which group it belongs to.
''' </summary>
Module DriveModule
    Public Const MethodNone As Integer = 0
    Public Const MethodFirst As Integer = 1
    Public Const MethodSecond As Integer = 2
    Public Const MethodThird As Integer = 3

    Public Class DriveCodes
        Public Const Drive_Ka As Integer = 0
        Public Const Drive_Ko As Integer = 1
        Public Const Drive_Peck As Integer = 2
        Public Const Drive_KaTrapezoid As Integer = 3
        Public Const Drive_Custom As Integer = 4
        Public Const Drive_TwoStep_Rect As Integer = 5
        Public Const Drive_FHWA As Integer = 6

        Public Const Drive_Sheet As Integer = 7
        Public Const Drive_Anchor As Integer = 8
        Public Const Drive_Wall As Integer = 9
        Public Const Drive_Brace As Integer = 10
        Public Const Drive_Strut As Integer = 11
        Public Const Drive_Pile As Integer = 12
        Public Const Drive_Slope As Integer = 13
        Public Const Drive_Berm As Integer = 14
        Public Const Drive_Bench As Integer = 15
        Public Const Drive_Column As Integer = 16
        Public Const Drive_Beam As Integer = 17
        Public Const Drive_Plate As Integer = 18

        Public Const Resist_Ko As Integer = 0
        Public Const Resist_Kp As Integer = 1
        Public Const Resist_Ko_Custom As Integer = 2
        Public Const Resist_KpMult As Integer = 3

        Public Const Resist_Mononobe As Integer = 4
        Public Const Resist_Terzaghi As Integer = 5

        Public Const Wall_None As Integer = -1

        Public Const Wall_Fixed As Integer = 0
        Public Const Wall_Free As Integer = 1
        Public Const Wall_Pinned As Integer = 2
        Public Const Wall_Sloped As Integer = 3
        Public Const Wall_Stepped As Integer = 4
        Public Const Wall_Curved As Integer = 5
        Public Const Wall_Composite As Integer = 6
        Public Const Wall_Other As Integer = 7

        Public Const Layer_Top As Integer = 0
        Public Const Layer_Middle As Integer = 1
        Public Const Layer_Bottom As Integer = 2
        Public Const Layer_Base As Integer = 3

        ''' <summary>
        ''' Maps codes 0 through 3 to their own decoded labels and every other code, including
        ''' Wall_None's -1, to a single fallback label.
        ''' </summary>
        Public Shared Function ReturnBCequation(ByRef BC As Integer) As String
            Select Case BC
                Case 0 : Return TextDecoder.Decode("", 57649)
                Case 1 : Return TextDecoder.Decode("", 58504)
                Case 2 : Return TextDecoder.Decode("", 58422)
                Case 3 : Return TextDecoder.Decode("", 61412)
                Case Else : Return TextDecoder.Decode("", 61572)
            End Select
        End Function
    End Class
End Module
