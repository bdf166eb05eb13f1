''' <summary>
''' Holds shared page-layout settings and the report records used for printing, and converts a
''' ReportData record to and from a flat delimited string. PrintReport_ToString writes the Values,
''' Detail and Sections arrays, each prefixed with its upper bound and ended by the
''' "&lt;?&lt;?&lt;?&lt;?&lt;?" marker. String_ToPrintReport reads the same fields in the same order
''' and returns the position after them, so both methods must change together. EquationOptions keeps
''' five display and design switches and stores them as XML elements. PrintShortLicenseNotice draws
''' a one-line notice onto a print page.
''' </summary>
Friend Module ReportPrinting
    ''' <summary>
    ''' Number of report entries SetDefaultPrintReports sizes the caller's array to, so Rs keeps
    ''' only index 0.
    ''' </summary>
    Private Const Def_Report_Count As Integer = 1

    Public PageWidth As Integer = 1
    Public IsLandscape As Boolean = True

    Public PageHeight As Integer
    Public Margin As Integer = 1

    Public FontSize As Integer = 1
    Public LineSpacing As Integer = 1
    Public Indent As Integer
    Public Columns As Integer = 1
    Public Rows As Integer = 1
    Public Copies As Integer = 1

    Public Scale As Integer = 1

    ''' <summary>
    ''' Resizes the caller's array in place through ByRef and fills entry 0 with defaults: Values,
    ''' Total = 3, selected Detail slots, and hidden sections with empty names and descriptions.
    ''' </summary>
    Public Sub SetDefaultPrintReports(ByRef Rs() As ReportData)

        ReDim Preserve Rs(Def_Report_Count - 1)

        ReDim Preserve Rs(0).Values(13)
        Rs(0).Total = 3
        Rs(0).Values(0) = 76
        For v As Integer = 1 To 27
            Rs(0).Values(v) = v - 1
        Next
        Rs(0).Values(28) = 68

        ' Detail gets indices 0..16. Preserve keeps any earlier contents, so slots not assigned
        ' below keep old values, or zero if they are new.
        ReDim Preserve Rs(0).Detail(16)

        Rs(0).Detail(0) = 1
        Rs(0).Detail(1) = 3
        Rs(0).Detail(3) = 2
        Rs(0).Detail(2) = 15
        Rs(0).Detail(15) = 16
        Rs(0).Detail(16) = 17

        ' Sections and Visible are sized together because the serializer reads Visible(v) for each
        ' index of Sections.
        ReDim Preserve Rs(0).Sections(1)
        ReDim Preserve Rs(0).Visible(1)

        ReDim Preserve Rs(0).Sections(0).Items(15)
        Rs(0).Visible(0) = False
        Rs(0).Sections(0).Name = ""
        Rs(0).Sections(0).Description = ""
        Rs(0).Sections(0).Items(0) = 0
        Rs(0).Sections(0).Items(1) = 1
        Rs(0).Sections(0).Items(3) = 3
        Rs(0).Sections(0).Items(2) = 2
        Rs(0).Sections(0).Items(15) = 18

        ReDim Preserve Rs(0).Sections(1).Items(0)
        Rs(0).Visible(1) = False
        Rs(0).Sections(1).Name = ""
        Rs(0).Sections(1).Description = ""
        Rs(0).Sections(1).Items(0) = 15


        ReDim Preserve Rs(0).Sections(3).Items(0)
        Rs(0).Visible(3) = False
        Rs(0).Sections(3).Name = ""
        Rs(0).Sections(3).Description = ""
        Rs(0).Sections(3).Items(0) = 17
    End Sub


    ''' <summary>
    ''' Appends to output rather than replacing it, so several records can be written into one
    ''' string. For each array it writes the upper bound, not the length. Values = {5, 6, 7} with
    ''' separator "," gives "2&lt;?&lt;?&lt;?&lt;?&lt;?5,6,7&lt;?&lt;?&lt;?&lt;?&lt;?".
    ''' </summary>
    Public Sub PrintReport_ToString(ByRef report As ReportData, ByRef output As String, ByRef separator As String)

        Dim l As Integer
        Dim v As Integer
        Dim k As Integer = report.Values.GetUpperBound(0)
        output += CStr(k) & "<?<?<?<?<?"

        ' The elements before the last are joined by separator. The last element is always written
        ' on its own with the section marker, so a single-element array gives
        ' "0<?<?<?<?<?5<?<?<?<?<?".
        If k > 0 Then
            l = k - 1
            For v = 0 To l
                output += CStr(report.Values(v)) & separator
            Next
        End If
        output += CStr(report.Values(k)) & "<?<?<?<?<?"


        ' Total is written between Detail's upper bound and its elements, and String_ToPrintReport
        ' expects it in that same position.
        k = report.Detail.GetUpperBound(0)
        output += CStr(k) & "<?<?<?<?<?"
        output += CStr(report.Total) & "<?<?<?<?<?"
        If k >= 0 Then
            l = k - 1
            For v = 0 To l
                output += CStr(report.Detail(v)) & separator
            Next
            output += CStr(report.Detail(k)) & "<?<?<?<?<?"
        End If


        ' Each section is written as Visible, Name and Description, then its own Items upper bound
        ' and items. Visible is written as CStr of a Boolean, such as "True".
        k = report.Sections.GetUpperBound(0)
        output += CStr(k) & "<?<?<?<?<?"
        Dim tt As Integer = k
        For v = 0 To tt
            output += CStr(report.Visible(v)) & separator
            output += report.Sections(v).Name & separator
            output += report.Sections(v).Description & "<?<?<?<?<?"
            l = report.Sections(v).Items.GetUpperBound(0)
            output += CStr(l) & "<?<?<?<?<?"
            If l >= 0 Then
                Dim tt2 As Integer = l - 1
                For v2 As Integer = 0 To tt2
                    output += CStr(report.Sections(v).Items(v2)) & separator
                Next v2
                output += CStr(report.Sections(v).Items(l)) & "<?<?<?<?<?"
            End If
        Next v
    End Sub

    ''' <summary>
    ''' Parses from startIndex and returns the position reached, so a caller can continue with the
    ''' next record in the same string. After each token the position moves by the length of the
    ''' value formatted back to text. Input must therefore match what PrintReport_ToString produces:
    ''' "007" parses to 7 but moves by only 1.
    ''' </summary>
    Public Function String_ToPrintReport(ByRef report As ReportData, ByVal startIndex As Integer, ByRef source As String, ByRef separator As String) As Integer


        Dim j As Integer
        Dim t As Integer
        Dim m As Integer
        Dim l As Integer
        Dim v As String
        ' F is the last valid index of source and is passed as the scan limit on every read.
        Dim F As Integer = source.Length - 1
        t = startIndex

        ' The first token is the upper bound of Values. Here the advance uses the raw text length,
        ' not the re-formatted number.
        v = UnitConversions.GetTextToChar(source, t, F, "<?<?<?<?<?", True)

        j = CInt(v)
        t += v.Length + 3


        ' ReDim Preserve sizes Values to the stored upper bound and keeps existing entries up to
        ' that bound.
        ReDim Preserve report.Values(j)
        If j > 0 Then
            Dim tt As Integer = j - 1
            For m = 0 To tt
                report.Values(m) = CInt(UnitConversions.GetTextToChar(source, t, F, separator, True))
                v = report.Values(m).ToString
                t += v.Length + 1
            Next
        End If
        report.Values(j) = CInt(UnitConversions.GetTextToChar(source, t, F, "<?<?<?<?<?", True))
        v = report.Values(j).ToString
        t += v.Length + 3

        ' Detail's upper bound comes before Total, matching the writer's order, and Total is read
        ' even when Detail is empty.
        j = CInt(UnitConversions.GetTextToChar(source, t, F, "<?<?<?<?<?", True))
        v = j.ToString
        t += v.Length + 3

        report.Total = CInt(UnitConversions.GetTextToChar(source, t, F, "<?<?<?<?<?", True))
        v = report.Total.ToString
        t += v.Length + 3

        ' An upper bound of -1 means Detail was written with no elements, so the array is left as
        ' it is.
        If j >= 0 Then
            ReDim Preserve report.Detail(j)
            Dim tt As Integer = j - 1
            For m = 0 To tt
                report.Detail(m) = CInt(UnitConversions.GetTextToChar(source, t, F, separator, True))
                v = report.Detail(m).ToString
                t += v.Length + 1
            Next
            report.Detail(j) = CInt(UnitConversions.GetTextToChar(source, t, F, "<?<?<?<?<?", True))
            v = report.Detail(j).ToString
            t += v.Length + 3
        End If


        ' The Sections upper bound also sizes Visible, keeping the two arrays parallel.
        j = CInt(UnitConversions.GetTextToChar(source, t, F, "<?<?<?<?<?", True))
        v = j.ToString
        t += v.Length + 3

        If j >= 0 Then
            ReDim Preserve report.Sections(j)
            ReDim Preserve report.Visible(j)
            Dim tt As Integer = j - 1

            For m = 0 To tt
                ' The text is converted with CBool, so it must be a form CBool accepts, such as
                ' the "True" or "False" the writer produces.
                report.Visible(m) = CBool(UnitConversions.GetTextToChar(source, t, F, separator, True))
                v = report.Visible(m).ToString
                t += v.Length + 1
                report.Sections(m).Name = UnitConversions.GetTextToChar(source, t, F, separator, True)
                v = report.Sections(m).Name
                t += v.Length + 1
                report.Sections(m).Description = UnitConversions.GetTextToChar(source, t, F, "<?<?<?<?<?", True)
                v = report.Sections(m).Description
                t += v.Length + 3
                ' Each section's Items upper bound is read after its Description, and -1 skips the
                ' items.
                Dim tq As Integer = CInt(UnitConversions.GetTextToChar(source, t, F, "<?<?<?<?<?", True))
                v = tq.ToString
                t += v.Length + 3

                If tq >= 0 Then
                    ReDim Preserve report.Sections(m).Items(tq)
                    Dim tt2 As Integer = tq - 1
                    For l = 0 To tt2
                        report.Sections(m).Items(l) = CInt(UnitConversions.GetTextToChar(source, t, F, separator, True))
                        v = report.Sections(m).Items(l).ToString
                        t += v.Length + 1
                    Next
                    report.Sections(m).Items(tq) = CInt(UnitConversions.GetTextToChar(source, t, F, "<?<?<?<?<?", True))
                    v = report.Sections(m).Items(tq).ToString
                    t += v.Length + 3
                End If
            Next
            ' After the loop the last section is read the same way, with its Items tail ended by
            ' the marker instead of the separator.
            report.Visible(j) = CBool(UnitConversions.GetTextToChar(source, t, F, separator, True))
            v = report.Visible(j).ToString
            t += v.Length + 1
            report.Sections(j).Name = UnitConversions.GetTextToChar(source, t, F, separator, True)
            v = report.Sections(m).Name
            t += v.Length + 1
            report.Sections(j).Description = UnitConversions.GetTextToChar(source, t, F, "<?<?<?<?<?", True)
            v = report.Sections(m).Description
            t += v.Length + 3
            Dim tq2 As Integer = CInt(UnitConversions.GetTextToChar(source, t, F, "<?<?<?<?<?", True))
            v = tq2.ToString
            t += v.Length + 3


            If tq2 >= 0 Then
                ReDim Preserve report.Sections(j).Items(tq2)
                Dim tt2 As Integer = tq2 - 1
                For l = 0 To tt2
                    report.Sections(j).Items(l) = CInt(UnitConversions.GetTextToChar(source, t, F, separator, True))
                    v = report.Sections(j).Items(l).ToString
                    t += v.Length + 1
                Next
                report.Sections(j).Items(tq2) = CInt(UnitConversions.GetTextToChar(source, t, F, "<?<?<?<?<?", True))
                v = report.Sections(m).Items(tq2).ToString
                t += v.Length + 3
            End If
        End If

        ' The position after the last token read. The next record starts here.
        Return t
    End Function

    ''' <summary>
    ''' One report record. Values, Detail and Total hold integers. Sections and Visible are parallel
    ''' arrays indexed together.
    ''' </summary>
    Public Structure ReportData

        Dim Values() As Integer
        Dim Detail() As Integer
        Dim Total As Integer
        Dim Sections() As ReportSection
        Dim Visible() As Boolean
        Dim Padding As Integer

    End Structure

    ''' <summary>
    ''' A named report section with its description and its list of integer items.
    ''' </summary>
    Public Structure ReportSection
        Dim Name As String
        Dim Description As String
        Dim Items() As Integer
    End Structure

    ''' <summary>
    ''' Pairs a header string with body text. Both default to empty strings, not Nothing.
    ''' </summary>
    Public Class HeaderText
        Public Header As String = ""
        Public Text As String = ""
    End Class


    ''' <summary>
    ''' Five Boolean switches. In XML, FirstFlag, SecondFlag and ThirdFlag are stored as
    ''' ShowUnitInEquation, ShowCalcArrowInEquation and Selection_InReport.
    ''' </summary>
    Public Class EquationOptions
        Public FirstFlag As Boolean = False
        Public SecondFlag As Boolean = False
        Public ThirdFlag As Boolean = False
        ''' <summary>
        ''' Design options that the spring setup reads: wall friction on the active side, and the
        ''' lateral arching effect in the basal stability check.
        ''' </summary>
        Public UseWallFriction As Boolean = False
        Public UseArchingLateralEffect As Boolean = False

        ''' <summary>
        ''' Builds a new instance and copies all five flags, so changes to the copy leave the source
        ''' unchanged.
        ''' </summary>
        Public Function Clone() As EquationOptions
            Dim com As New EquationOptions
            com.SecondFlag = Me.SecondFlag
            com.ThirdFlag = Me.ThirdFlag
            com.FirstFlag = Me.FirstFlag
            com.UseWallFriction = Me.UseWallFriction
            com.UseArchingLateralEffect = Me.UseArchingLateralEffect
            Return com
        End Function

        ''' <summary>
        ''' Writes one element named GENNAME, with an ID attribute and one child element per flag.
        ''' Each value is written with CStr, so it appears as "True" or "False".
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional ByVal GENNAME As String = "DeepEXequationOptions")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("ShowCalcArrowInEquation", CStr(Me.SecondFlag))
            w.WriteElementString("Selection_InReport", CStr(Me.ThirdFlag))
            w.WriteElementString("ShowUnitInEquation", CStr(Me.FirstFlag))
            w.WriteElementString("UseWallFriction", CStr(Me.UseWallFriction))
            w.WriteElementString("UseArchingLateralEffect", CStr(Me.UseArchingLateralEffect))
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Matches child nodes by LocalName and ignores any it does not know. A flag with no
        ''' element keeps its current value, so reading into a fresh instance leaves missing flags
        ''' False.
        ''' </summary>
        Public Sub ReadXML(ByRef XML_list As Xml.XmlNodeList)
            For Each node As Xml.XmlNode In XML_list
                Dim v = node.LocalName
                Select Case v
                    ' InnerText is converted implicitly from String to Boolean, so it must be text
                    ' that conversion accepts, such as "True".
                    Case "ShowCalcArrowInEquation" : Me.SecondFlag = node.InnerText
                    Case "Selection_InReport" : Me.ThirdFlag = node.InnerText
                    Case "ShowUnitInEquation" : Me.FirstFlag = node.InnerText
                    Case "UseWallFriction" : Me.UseWallFriction = node.InnerText
                    Case "UseArchingLateralEffect" : Me.UseArchingLateralEffect = node.InnerText
                End Select
            Next
        End Sub
    End Class


    ''' <summary>
    ''' Draws the notice text in 5-point black Arial at (x, y) on the page's Graphics and returns
    ''' the integer 290.
    ''' </summary>
    Public Function PrintShortLicenseNotice(ByVal x As Integer, ByVal y As Integer, ByRef e As System.Drawing.Printing.PrintPageEventArgs) As Object
        Dim d As Graphics
        d = e.Graphics
        Dim blackPen As New Pen(Color.Black)
        Dim fa As New Font("Arial", 5, FontStyle.Regular)
        Dim bb As New SolidBrush(System.Drawing.Color.Black)
        Dim tx As String
        tx = "© Technology Research Association for Bussiness RenveVo"
        tx += " Software Corp."
        ' The text includes the company name from CountryLookup.GeneralInfo() and the current
        ' project file path from SummaryTableBuilder.
        tx += " To: " & CountryLookup.GeneralInfo().Company & " register for using."
        tx += " d " & SummaryTableBuilder.ProjectFilePath & " "
        tx += Today.TimeOfDay.ToString
        d.DrawString(tx, fa, bb, x, y)
        Return 290
    End Function

End Module
