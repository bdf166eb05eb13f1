' PointLoad models a concentrated load at a plan position whose depth, active flag and magnitude
' are stored per stage in three parallel arrays indexed by stage number. The object round-trips
' through XML via the paired WriteToXML, ReadXML and ReadXMLArray routines, and through a
' delimited text record via ToString and FromString, which must read fields in exactly the order
' they were written. Copy, move and unit-conversion helpers edit it in place. Draw_Plan, Detect
' and GetTransformedCoordinates place it on a plan view, hit-test it and map it into another
' frame. Many members clamp the stage index to the last stored stage, or swallow errors in an
' empty Catch instead of throwing.
Imports System.Drawing.Drawing2D
Imports System.Xml

Partial Module LoadCalculator

    ''' <summary>
    ''' The three stage arrays must share one upper bound: CopyTo, ToString and Modify_Units take
    ''' the bound from IsActive and index Depths and LoadValues with it.
    ''' </summary>
    Public Class PointLoad

        Public Name As String
        Public XCoord, YCoord As Double
        ''' <summary>
        ''' Vertical position of the load for each stage; Detect compares it with the cursor height
        ''' and the section drawing plots it on the vertical axis.
        ''' </summary>
        Public Depths() As Double
        ''' <summary>
        ''' Per-stage switch; when the flag for the clamped stage is False, the load calculators add
        ''' nothing and the drawings use muted styling.
        ''' </summary>
        Public IsActive() As Boolean
        ''' <summary>
        ''' Load magnitude for each stage, multiplied into the stresses by the CALC_PointLoad
        ''' routines and shown, rounded to two decimals, in the drawing labels.
        ''' </summary>
        Public LoadValues() As Double
        Public IsPerm As Boolean
        Public Windex As Integer
        ''' <summary>
        ''' Fill colour of the plan marker and pen colour of the active section leader; persisted as
        ''' the signed integer from ToArgb.
        ''' </summary>
        Public MyColor As Color
        Public MaterialInfo As PathDetection.PathShape

        ''' <summary>
        ''' ReDim with N_Stages gives N_Stages + 1 slots, so N_Stages = 3 allows stages 0 to 3.
        ''' Every flag starts False and every depth and load 0, so a fresh load is inactive at all
        ''' stages until a flag is set.
        ''' </summary>
        Sub New(ByVal N_Stages As Integer,
                ByVal Nombre As String)
            ReDim IsActive(N_Stages)
            ReDim LoadValues(N_Stages)
            ReDim Depths(N_Stages)
            XCoord = 0
            YCoord = 0
            Name = Nombre
            Windex = 1
            IsPerm = True
            MyColor = Color.OrangeRed
        End Sub

        ''' <summary>
        ''' Writes the whole array under GENNAME: first N, the upper bound, then one Item element
        ''' per entry with its index as ID. A Nothing or empty array yields N = -1 and no items,
        ''' which ReadXMLArray turns back into Nothing.
        ''' </summary>
        Public Shared Sub WriteToXML(ByRef w As XmlWriter,
                                     ByRef U() As PointLoad,
                                     ByRef GENNAME As String,
                                     ByRef ID As String)

            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)
            Dim N As Integer = -1
            If U IsNot Nothing Then N = U.GetUpperBound(0)
            w.WriteElementString("N", N)
            ' Jumping to out still reaches WriteEndElement, so the container element is closed in
            ' every case.
            If N < 0 Then GoTo out
            For i = 0 To N
                U(i).WriteToXML(w, "Item", i)
            Next i

out:
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' The element names are the tags ReadXML switches on. If one side is renamed alone, that
        ''' field silently keeps its default on load, because ReadXML ignores tags it does not know.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As XmlWriter,
                              ByRef GENNAME As String,
                              ByRef ID As String)

            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)

            w.WriteElementString("Name", Name)
            w.WriteElementString("X", XCoord)
            w.WriteElementString("Y", YCoord)
            XmlStore.WriteDoubleArrayToXM(w, "Z", Depths, "N")
            XmlStore.WriteBooleanArrayToXM(w, "A", IsActive, "N")
            XmlStore.WriteDoubleArrayToXM(w, "Pz", LoadValues, "N")
            w.WriteElementString("IsPerm", IsPerm)
            w.WriteElementString("Windex", Windex)
            ' Color.FromArgb in ReadXML and FromString rebuilds the colour from this single
            ' integer.
            w.WriteElementString("ARGB", MyColor.ToArgb)

            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Items are placed in document order, so the ID attribute written with each Item is not
        ''' used for placement. N must come before the Items because it allocates N + 1 slots. U is
        ''' set to Nothing first, so a negative N leaves Nothing.
        ''' </summary>
        Public Shared Sub ReadXMLArray(ByRef list As XmlNodeList,
                                       ByRef U() As PointLoad)

            Dim Nitems As Integer = -1
            Dim elemIndex As Integer = -1
            U = Nothing
            For Each xn As XmlNode In list

                Select Case xn.LocalName
                    Case "N"
                        Nitems = xn.InnerText
                        If Nitems < 0 Then Continue For
                        ReDim U(Nitems)
                    Case "Item"
                        elemIndex = elemIndex + 1
                        ' The new object is a placeholder whose fields ReadXML then overwrites
                        ' from the Item's children.
                        U(elemIndex) = New PointLoad(1, 1)
                        U(elemIndex).ReadXML(xn.ChildNodes)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Text is converted with implicit Visual Basic conversions; a tag that is absent leaves
        ''' the field at the value it already had.
        ''' </summary>
        Public Sub ReadXML(ByRef list As XmlNodeList)
            For Each xn As XmlNode In list

                Select Case xn.LocalName
                    Case "Name"
                        Name = xn.InnerText
                    Case "X"
                        XCoord = xn.InnerText
                    Case "Y"
                        YCoord = xn.InnerText
                    Case "Z"
                        XmlStore.ReadDoubleArrayFromXML(xn, Depths)
                    Case "A"
                        XmlStore.ReadBooleanArrayFromXML(xn, IsActive)
                    Case "Pz"
                        XmlStore.ReadDoubleArrayFromXML(xn, LoadValues)
                    Case "IsPerm"
                        IsPerm = xn.InnerText
                    Case "Windex"
                        Windex = xn.InnerText
                    Case "ARGB"
                        MyColor = Color.FromArgb(xn.InnerText)
                End Select

            Next
        End Sub

        ''' <summary>
        ''' Scalars are copied first. P2's stage arrays are then re-created with the upper bound of
        ''' this object's IsActive and filled element by element, so P2 does not share array
        ''' references with this load. If IsActive is Nothing, or Depths or LoadValues are shorter,
        ''' the empty Catch ends the copy: the scalars are done and the arrays are untouched or only
        ''' partly copied.
        ''' </summary>
        Public Sub CopyTo(ByRef P2 As PointLoad)
            P2.XCoord = XCoord
            P2.YCoord = YCoord
            P2.IsPerm = IsPerm
            P2.Name = Name
            P2.Windex = Windex

            P2.MyColor = MyColor
            Try
                Dim n As Integer
                n = IsActive.GetUpperBound(0)
                ReDim P2.IsActive(n)
                ReDim P2.LoadValues(n)
                ReDim P2.Depths(n)

                Dim j As Integer
                For j = 0 To n
                    P2.IsActive(j) = IsActive(j)
                    P2.Depths(j) = Depths(j)
                    P2.LoadValues(j) = LoadValues(j)
                Next j
            Catch : End Try
        End Sub

        ''' <summary>
        ''' Relative move: offsets are added, so (10, 5) moved by (2, -1) ends at (12, 4).
        ''' </summary>
        Public Sub MoveCoordXY(ByVal cordx As Double,
                               ByVal cordy As Double)
            Try
                XCoord += cordx
                YCoord += cordy
            Catch : End Try
        End Sub

        ''' <summary>
        ''' With ForAllStages False, only the depth at iStage changes; otherwise every stage shifts,
        ''' so depths {5, 8} with Distance 2 become {7, 10}. An iStage outside Depths raises inside
        ''' the Try and leaves everything unchanged.
        ''' </summary>
        Public Sub MoveZ(ByRef Distance As Double,
                         ByRef iStage As Integer,
                         ByRef ForAllStages As Boolean)
            Try
                If ForAllStages = False Then
                    Depths(iStage) += Distance

                Else
                    Dim i As Integer
                    For i = 0 To Depths.GetUpperBound(0)
                        Depths(i) += Distance
                    Next i

                End If
            Catch : End Try
        End Sub

        ''' <summary>
        ''' Produces the record FromString reads: Name, IsPerm, Windex and the ARGB colour; then n,
        ''' the IsActive upper bound; then n + 1 triples of active flag, depth and load; and last X
        ''' and Y, every field followed by tb. An empty Name is first replaced by P on the object
        ''' itself. If IsActive is Nothing, n is written as -1 and no triples follow.
        ''' </summary>
        Public Overloads Function ToString(ByVal tb As String) As String
            If Name = "" Then Name = "P"
            ToString = "" &
            Name & tb &
            IsPerm & tb &
            Windex & tb &
            MyColor.ToArgb & tb

            Dim i As Integer
            Dim n As Integer
            Try
                n = IsActive.GetUpperBound(0)
            Catch
                n = -1
            End Try

            ToString += n & tb

            If n >= 0 Then
                For i = 0 To n
                    ToString += "" &
                    IsActive(i) & tb &
                    Depths(i) & tb &
                    LoadValues(i) & tb
                Next i
            End If

            ToString += "" &
            XCoord & tb &
            YCoord & tb
        End Function

        ''' <summary>
        ''' Reads fields back in the order ToString wrote them, each one being the text from
        ''' startindex up to the next separator match. startindex is ByRef and ends just past the
        ''' consumed record, so the caller can read the next record from the same string. The step
        ''' after each field is fixed per field, so the separator passed in and the writer's layout
        ''' must agree field for field.
        ''' </summary>
        Public Sub FromString(ByRef startindex As Integer,
                              ByRef Str As String,
                              ByVal UnitL As Double,
                              ByVal tb As String)
            Dim SubStr As String
            Dim index As Integer
            Dim n As Integer

            index = Str.IndexOf(tb, startindex)
            SubStr = Str.Substring(startindex, index - startindex)
            Name = SubStr
            startindex += SubStr.Length + 1

            index = Str.IndexOf(tb, startindex)
            SubStr = Str.Substring(startindex, index - startindex)
            ' Implicit conversions here throw on text that is not a Boolean or a number. No Try
            ' surrounds these fields, so the exception reaches the caller.
            IsPerm = SubStr
            startindex = startindex + SubStr.Length + 1

            index = Str.IndexOf("<tb>", startindex)
            SubStr = Str.Substring(startindex, index - startindex)
            Windex = SubStr
            startindex = startindex + SubStr.Length + 2
            index = Str.IndexOf("<tb>", startindex)
            SubStr = Str.Substring(startindex, index - startindex)
            n = SubStr
            MyColor = Color.FromArgb(n)
            startindex = startindex + SubStr.Length + 2

            Try
                index = Str.IndexOf("<tb>", startindex)
                SubStr = Str.Substring(startindex, index - startindex)
                n = SubStr
                startindex = startindex + SubStr.Length + 2

            Catch : End Try

            ' n = 0 means a single stage. A negative n, written for a load without stage arrays,
            ' resets all three arrays to one slot.
            If n >= 0 Then
                ReDim IsActive(n)
                ReDim Depths(n)
                ReDim LoadValues(n)

                Dim j As Integer
                ' Each stage's triple is read in the order ToString wrote it: active flag, depth,
                ' load.
                For j = 0 To n

                    index = Str.IndexOf(tb, startindex)
                    SubStr = Str.Substring(startindex, index - startindex)
                    IsActive(j) = SubStr
                    startindex = startindex + SubStr.Length + 1

                    index = Str.IndexOf(tb, startindex)
                    SubStr = Str.Substring(startindex, index - startindex)
                    Depths(j) = SubStr
                    startindex = startindex + SubStr.Length + 1

                    index = Str.IndexOf("<tb>", startindex)
                    SubStr = Str.Substring(startindex, index - startindex)
                    LoadValues(j) = SubStr
                    startindex = startindex + SubStr.Length + 2
                Next j

            Else
                Try
                    ReDim IsActive(0)
                    ReDim Depths(0)
                    ReDim LoadValues(0)
                Catch : End Try

            End If

            index = Str.IndexOf(tb, startindex)
            SubStr = Str.Substring(startindex, index - startindex)
            XCoord = SubStr
            startindex = startindex + SubStr.Length + 1

            index = Str.IndexOf("<tb>", startindex)
            SubStr = Str.Substring(startindex, index - startindex)
            YCoord = SubStr
            startindex = startindex + SubStr.Length + 2

        End Sub

        ''' <summary>
        ''' Draws a small circle with a cross at the load's plan position. World X maps to pixels as
        ''' (XCoord - Xmin) times XScale plus HBase, and Y is flipped through Ymax - YCoord so
        ''' larger Y plots higher. With Xmin 0, XScale 2 and HBase 10, XCoord 5 lands at pixel 20.
        ''' </summary>
        Public Sub Draw_Plan(ByRef g As Graphics,
                             ByRef p As PointLoad,
                             ByRef iStage As Integer,
                             ByRef d As GraphDrawing2.GraphSettings,
                             ByRef HBase As Integer,
                             ByRef VBase As Integer,
                             ByRef FACFORCE As Double,
                             ByRef FACOORD As Double,
                             ByRef UnitF As Double,
                             ByRef i_UNIT As ProjectInfoHelper.ProjectInfo2)

            Dim myBrush As New HatchBrush(HatchStyle.Percent50, p.MyColor, Color.Empty)
            Dim Pen As New Pen(Color.Red)
            Dim MyStringFont As New Font("Arial", 7, FontStyle.Bold)
            Dim stringBrush As SolidBrush = New SolidBrush(System.Drawing.Color.Black)

            Dim ia As Integer
            ' The active-flag lookup uses the stage clamped to the last stored stage, so a later
            ' stage shows the load's final on/off state.
            ia = Math.Min(iStage, p.IsActive.GetUpperBound(0))
            If Not p.IsActive(ia) Then
                myBrush = New HatchBrush(HatchStyle.Percent50, Color.LightGray, Color.Empty)
                stringBrush.Color = Color.Black
                Pen.Color = Color.LightGray
                stringBrush.Color = Color.BlanchedAlmond
            End If

            Dim CIRC As RectangleF
            Dim xp, yP As Integer
            xp = CInt((p.XCoord - d.Xmin) * d.XScale)
            yP = CInt((d.Ymax - p.YCoord) * d.YScale)
            ' The circle's corner sits 4 pixels left of and above the point with a 5-pixel size,
            ' while each cross arm reaches 4 pixels from the point.
            CIRC.X = HBase + xp - 4
            CIRC.Y = VBase + yP - 4
            CIRC.Width = 5
            CIRC.Height = 5
            xp += HBase
            yP += VBase

            Dim MyPath As GraphicsPath = New GraphicsPath
            MyPath.AddEllipse(CIRC)

            MyPath.AddLine(xp - 4, yP, xp + 4, yP)
            MyPath.AddLine(xp, yP - 4, xp, yP + 4)
            g.FillPath(myBrush, MyPath)
            g.DrawPath(Pen, MyPath)

            Dim cString As String
            cString = p.Name & ";" & "P= " & Math.Round(p.LoadValues(iStage), 2) & " " & i_UNIT.Material
            g.DrawString(cString, MyStringFont, stringBrush, xp + 1, yP + 4)

        End Sub

        ''' <summary>
        ''' Converts in place: positions and depths multiply by U.L, and loads by a second factor
        ''' taken from U. With DoRound, positions and depths round to U.h decimals and loads to U.rF
        ''' decimals. With U.L = 2, XCoord 12 becomes 24. The loop bound comes from IsActive.
        ''' </summary>
        Public Sub Modify_Units(ByRef U As UnitConversions.UnitConversion,
                                ByVal DoRound As Boolean)

            Dim l, i As Integer
            Try
                XCoord *= U.L
                YCoord *= U.L
                l = IsActive.GetUpperBound(0)
                For i = 0 To l
                    Depths(i) *= U.L
                    LoadValues(i) *= U.PoissonRatio
                Next i
            Catch : End Try
            If DoRound Then
                XCoord = Math.Round(XCoord, U.h)
                YCoord = Math.Round(YCoord, U.h)
                For i = 0 To l
                    Depths(i) = Math.Round(Depths(i), U.h)
                    LoadValues(i) = Math.Round(LoadValues(i), U.rF)
                Next i
            End If
        End Sub

        ''' <summary>
        ''' Reports a hit when the load's plan Y lies within [llimit, ulimit] and the cursor is
        ''' within offsetX of the load both horizontally (cx against XCoord) and vertically (Hcursor
        ''' against the stage depth). With offsetX 0.5 and XCoord 10, cx 10.4 hits and 10.6 misses.
        ''' Any exception, such as iStage outside Depths, leaves False.
        ''' </summary>
        Public Function Detect(ByVal P As PointLoad,
                               ByRef iStage As Integer,
                               ByRef cx As Double,
                               ByRef cy As Double,
                               ByRef Hcursor As Double,
                               ByRef ia As Integer,
                               ByRef llimit As Double,
                               ByRef ulimit As Double) As Boolean
            Dim pz, px, py As Double
            Dim offsetX As Double = 0.5

            ' offsetX depends on ia: 0.5 by default and 21/12 = 1.75 when ia is 2. For larger ia
            ' it is that 1.75 times the ratio of the L entries of MaterialTable(0) and
            ' MaterialTable(ia - 1).
            If ia = 2 Then
                offsetX = 21 / 12
            ElseIf ia > 2 Then
                offsetX = 21 / 12 * UnitConversions.MaterialTable(0).L / UnitConversions.MaterialTable(ia - 1).L
            End If

            Detect = False
            Try
                pz = P.Depths(iStage)
                px = P.XCoord
                py = P.YCoord
                If py < llimit Or py > ulimit Then
                    Exit Function
                End If

                If ((cx <= (px + offsetX)) = True And (cx >= (px - offsetX)) = True) _
                AndAlso ((Hcursor >= (pz - offsetX)) = True And (Hcursor <= (pz + offsetX)) = True) Then
                    Detect = True

                End If


            Catch

            End Try
        End Function

        ''' <summary>
        ''' The point is wrapped in one-element arrays for GeometryHelpers.TransformCoordinatesXref.
        ''' x and y hold copies of the coordinates, so this load's XCoord and YCoord stay as they
        ''' are and only the returned Vertex carries the transformed position.
        ''' </summary>
        Public Function GetTransformedCoordinates(ByRef xcenter As Double,
                                                  ByRef ycenter As Double,
                                                  ByRef angRad As Double) As DeepExLink.Vertex
            Dim x(0), y(0) As Double
            x(0) = Me.XCoord
            y(0) = Me.YCoord
            GeometryHelpers.TransformCoordinatesXref(x, y, xcenter, ycenter, angRad, False)
            Dim v As New DeepExLink.Vertex
            v.x = x(0)
            v.y = y(0)
            Return v
        End Function

    End Class

End Module
