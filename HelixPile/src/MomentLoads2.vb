Imports System.Math

Module MomentLoads2

    ''' <summary>
    ''' IsActive, M and IsFavorable are parallel arrays with one entry per stage, and every stage
    ''' method below resizes all three together so that one index means the same stage in each.
    ''' </summary>
    Public Class MomentLoad

        Public name As String
        Public IsActive() As Boolean
        Public X As Double
        Public Z As Double
        Public M() As Double
        Public WallIndex As Integer
        Public IsPerm As Boolean    'Permanent or Variable Load Case
        Public IsFavorable() As Boolean
        Public Type As Integer = 1
        Public Profile As PathDetection.PathShape

        ''' <summary>
        ''' Arrays get aMaxStage+1 slots, but only stages aMinStage to aMaxStage become active with
        ''' a moment of 10. Earlier stages stay inactive with a moment of 0. X is placed a third of
        ''' the wall width to the right of the wall's X.
        ''' </summary>
        Public Sub New(ByVal aName As String, ByVal aMinStage As Integer, ByVal aMaxStage As Integer, ByRef aAnchorWallIndex As Integer, ByRef aZ As Double, ByRef M1 As WallAnalysis.RetainingWall, ByRef U As CountryLookup.ProjectModel)

            ReDim M(aMaxStage) : ReDim IsFavorable(aMaxStage) : ReDim IsActive(aMaxStage)
            For i As Integer = aMinStage To aMaxStage
                IsActive(i) = True : IsFavorable(i) = False
                M(i) = 10
            Next
            Z = aZ
            X = M1.X + U.Walls(M1.MyWallIndex).Width / 3

            WallIndex = aAnchorWallIndex
            IsPerm = False
            name = aName

        End Sub
        Public Sub New()
        End Sub

        ''' <summary>
        ''' The arrays must already exist, because GetUpperBound on Nothing throws. The new stage
        ''' copies the last one, so with stages 0 to 2 a stage 3 is appended holding stage 2's
        ''' values.
        ''' </summary>
        Public Sub AddStage()
            Dim LastIndex As Integer = Me.IsActive.GetUpperBound(0)
            Dim OldLastIndex As Integer = LastIndex
            LastIndex += 1
            'RESIZE ARRAYS
            ReDim Preserve Me.IsActive(LastIndex)
            ReDim Preserve Me.M(LastIndex)
            ReDim Preserve Me.IsFavorable(LastIndex)
            ' Add parameters to added stage
            Me.IsActive(LastIndex) = Me.IsActive(OldLastIndex)
            Me.IsFavorable(LastIndex) = Me.IsFavorable(OldLastIndex)
            Me.M(LastIndex) = Me.M(OldLastIndex)
        End Sub
        ''' <summary>
        ''' At least one stage is always kept. A removal that throws, for example for an
        ''' out-of-range index, is swallowed.
        ''' </summary>
        Public Sub DeleteStage(ByVal a As Integer)
            'If only one value (that corresponds to one stage) remains the stage cannot be deleted
            If Me.IsActive.GetUpperBound(0) <= 0 Then Exit Sub
            Try
                GeometryHelpers.Array_RemoveItem(Me.IsActive, a)
                GeometryHelpers.Array_RemoveItem(Me.IsFavorable, a)
                GeometryHelpers.Array_RemoveItem(Me.M, a)
            Catch ex1 As Exception
                Exit Sub
            End Try
        End Sub
        ''' <summary>
        ''' Each array receives a copy of its own value at index a, inserted at position a, so the
        ''' stage is duplicated in place.
        ''' </summary>
        Public Sub InsertStage(ByVal a As Integer)
            GeometryHelpers.Array_InsertPoint(Me.IsActive, Me.IsActive(a), a)
            GeometryHelpers.Array_InsertPoint(Me.IsFavorable, Me.IsFavorable(a), a)
            GeometryHelpers.Array_InsertPoint(Me.M, Me.M(a), a)
        End Sub

        ''' <summary>
        ''' The range is clamped to the last stage only from above. With stages 0 to 4, MinStage 6
        ''' and MaxStage 8 give a loop from 4 to 4, so only the last stage changes. A negative
        ''' MinStage throws.
        ''' </summary>
        Public Sub SetState(ByRef IsForAll As Boolean, ByVal MinStage As Integer, ByVal MaxStage As Integer,
                            ByRef aState As Boolean)
            Dim i2 As Integer = Me.IsActive.GetUpperBound(0)
            If IsForAll = True Then MinStage = 0 : MaxStage = i2
            For i As Integer = Min(MinStage, i2) To Min(MaxStage, i2)
                Me.IsActive(i) = aState
            Next i
        End Sub

        ''' <summary>
        ''' Uses the same clamping as the other SetState overload, but also overwrites the moment
        ''' and the favourable flag for every stage in the range.
        ''' </summary>
        Public Sub SetState(ByRef IsForAll As Boolean, ByVal MinStage As Integer, ByVal MaxStage As Integer,
                            ByRef aState As Boolean, ByRef aMoment As Double, ByRef IsFav As Boolean)
            Dim i2 As Integer = Me.IsActive.GetUpperBound(0)
            If IsForAll = True Then MinStage = 0 : MaxStage = i2

            For i As Integer = Min(MinStage, i2) To Min(MaxStage, i2)
                Me.IsActive(i) = aState
                Me.M(i) = aMoment
                Me.IsFavorable(i) = IsFav
            Next
        End Sub

        Public Sub Draw(ByRef g As Graphics, ByRef M1 As MomentLoad, ByRef i As Integer, ByRef Multiplier As Double, ByRef ZMultiplier As Double, ByRef KX As Double, ByRef KZ As Double, ByRef ScaleUnits As ProjectInfoHelper.ProjectInfo2, ByRef TotWidth As Double, ByRef oFont As Font)
            Dim DrawColor As Color = Color.Red
            Dim DrawX As Double
            Dim DrawZ As Double
            Dim X1 As Single
            Dim Z1 As Single
            Dim TEXT As String = ""
            Dim P As New System.Drawing.Pen(Color.Red)
            Dim ty As GraphDrawing2.SeriesStyle
            Dim PT As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(Color.White)

            ty.ShowLine = False
            ty.LineWidth = 1
            ty.LinePen = New System.Drawing.Pen(Color.DarkGray)
            ty.LinePen.Width = 2
            ty.UseBackColor = True
            ty.BackColor = Color.White
            ty.LineColor = Color.DarkGray

            ' Screen Z grows downward, so a larger Z (higher position) draws nearer the top. Both
            ' axes are offset by the view's Left and Top before scaling.
            DrawX = KX + Multiplier * (M1.X - ScaleUnits.Left)
            DrawZ = KZ + (ScaleUnits.Top - M1.Z) * ZMultiplier
            TEXT = Math.Round(M1.M(i), 3) & ChrW(&HE111) & ScaleUnits.Packaging & ChrW(&HF089) & ScaleUnits.Panel
            ' An inactive stage is drawn in light gray with only the ChrW(&HE111) text instead of
            ' the value.
            If M1.IsActive(i) = False Then
                DrawColor = Color.LightGray
                P.Color = Color.LightGray : TEXT = ChrW(&HE111)
            Else
                DrawColor = Color.Red
                P.Color = Color.Red : ty.LineColor = Color.Red
            End If

            'draw anchor
            Dim PX As Integer = CInt(DrawX)
            Dim PZ As Integer = CInt(DrawZ)
            ' The 44-pixel circle spans from DrawX-43 to DrawX+1, so it sits just left of the load
            ' point. The link line then runs 42 pixels to the right of that point.
            X1 = CSng(DrawX - 43)
            Z1 = CSng(DrawZ - 43)
            g.FillEllipse(PT, X1, Z1, 4 * 11, 4 * 11)
            g.DrawEllipse(P, X1, Z1, 4 * 11, 4 * 11)

            'Draw Link Line
            g.DrawLine(P, PX, PZ, PX + 42, PZ)

            'Draw moment text
            If Me.M(i) >= 0 Then
                GraphDrawing2.DrawLeaderAngle(g, DrawX, DrawZ, 0, 2 * 345, 2, 85, 97, TEXT, DrawColor, oFont)
            Else
                GraphDrawing2.DrawLeaderAngle(g, DrawX, DrawZ, 0, 2 * 115, 2, 85, 97, TEXT, DrawColor, oFont)
            End If

        End Sub
        ''' <summary>
        ''' M2 is replaced by a new object, so whatever the caller passed in is discarded. Only the
        ''' listed fields are carried over: X and Profile of the copy keep their defaults.
        ''' </summary>
        Public Sub Copy(ByRef M2 As MomentLoad)
            Dim LastIndex As Integer = Me.IsActive.GetUpperBound(0)
            M2 = New MomentLoad
            ReDim M2.IsActive(LastIndex)
            ReDim M2.IsFavorable(LastIndex)
            ReDim M2.M(LastIndex)
            For i As Integer = 0 To LastIndex
                M2.IsActive(i) = Me.IsActive(i)
                M2.IsFavorable(i) = Me.IsFavorable(i)
                M2.M(i) = Me.M(i)
            Next i
            M2.name = name

            M2.WallIndex = Me.WallIndex
            M2.IsPerm = Me.IsPerm
            M2.Z = Me.Z
            M2.Type = Me.Type

        End Sub
        ''' <summary>
        ''' M2 must already exist and is emptied first. Each element is a fresh copy, so the two
        ''' lists share no MomentLoad objects.
        ''' </summary>
        Public Shared Sub Copy(ByRef M1 As List(Of MomentLoad), ByRef M2 As List(Of MomentLoad))
            M2.Clear()
            For Each Me1 As MomentLoad In M1
                Dim Me2 As New MomentLoad
                Me1.Copy(Me2)
                M2.Add(Me2)
            Next

        End Sub

        ''' <summary>
        ''' The new name is based on the current count, so with three loads the new one is EL3.
        ''' After a deletion a name can repeat. Arguments are passed positionally: ends becomes the
        ''' first stage, uZ the last stage, ZMin the wall index and ZMax the Z.
        ''' </summary>
        Public Shared Sub AddMomentLoad(ByRef M1 As List(Of MomentLoad), ByVal ends As Integer, ByRef ZMin As Integer, ByRef ZMax As Double, ByRef P1 As WallAnalysis.RetainingWall, ByVal uZ As Integer, ByRef U As CountryLookup.ProjectModel)

            'FIND NEW ID
            Dim MaxID As Integer = M1.Count - 1

            M1.Add(New MomentLoad("EL" & CStr(MaxID + 1), ends, uZ, ZMin, ZMax, P1, U))

        End Sub
        Public Shared Sub DeleteMomentLoad(ByRef M1 As List(Of MomentLoad), ByVal Index As Integer)
            ' An out-of-range index is ignored.
            Try : M1.RemoveAt(Index)
            Catch ex1 As Exception : End Try
        End Sub

        ''' <summary>
        ''' An empty name is replaced by "EL" on the object itself. The layout is: name, the stage
        ''' upper bound, Z, X, WallIndex and IsPerm, then per stage IsActive, M and IsFavorable.
        ''' Groups end with ChrW(&amp;HE111) and fields are split by divider. Numbers use the
        ''' current culture's formatting.
        ''' </summary>
        Public Overloads Function ToString(ByVal divider As String, ByVal MSQRD As Double) As String
            Dim i2, i As Integer
            If Me.name = "" Then Me.name = "EL"
            Dim s As String = ""
            Try : i2 = Me.IsActive.GetUpperBound(0)
            Catch ex As Exception : i2 = -1 : End Try
            s = s & Me.name & divider & i2 & ChrW(&HE111)
            s = s & Me.Z & divider & Me.X & divider & Me.WallIndex & divider & Me.IsPerm & ChrW(&HE111)
            If i2 >= 0 Then
                For i = 0 To i2
                    s = s & Me.IsActive(i) & divider & Me.M(i) & divider & Me.IsFavorable(i) & ChrW(&HE111)
                Next i
            End If
            Return s
        End Function

        ''' <summary>
        ''' Fields are read into M1 in the order ToString writes them, and Index is left after the
        ''' last field so a caller can continue parsing the same string. A negative stage bound
        ''' sizes the arrays to MaxStage with default values.
        ''' </summary>
        Public Sub FromString(ByRef M1 As MomentLoad, ByRef s As String, ByRef Index As Integer, ByRef divider As String, ByRef MSQRD As Double, ByRef MaxStage As Integer)
            Dim CurStage As String = ""
            Dim i2 As Integer
            Dim ThirdSpot As Integer = s.IndexOf(divider, Index)
            CurStage = s.Substring(Index, ThirdSpot - Index) : M1.name = CurStage : Index += CurStage.Length + 1
            ThirdSpot = s.IndexOf(ChrW(&HE111), Index)
            CurStage = s.Substring(Index, ThirdSpot - Index) : i2 = CInt(CurStage) : Index += CurStage.Length + 2
            ThirdSpot = s.IndexOf(divider, Index)
            CurStage = s.Substring(Index, ThirdSpot - Index) : M1.Z = CDbl(CurStage) : Index += CurStage.Length + 1

            ThirdSpot = s.IndexOf(divider, Index)
            CurStage = s.Substring(Index, ThirdSpot - Index) : M1.X = CDbl(CurStage) : Index += CurStage.Length + 1

            ThirdSpot = s.IndexOf(divider, Index)
            CurStage = s.Substring(Index, ThirdSpot - Index) : M1.WallIndex = CInt(CurStage) : Index += CurStage.Length + 1

            ThirdSpot = s.IndexOf(ChrW(&HE111), Index)
            CurStage = s.Substring(Index, ThirdSpot - Index) : M1.IsPerm = CBool(CurStage) : Index += CurStage.Length + 2

            If i2 >= 0 Then
                ReDim M1.M(i2)
                ReDim M1.IsActive(i2)
                ReDim M1.IsFavorable(i2)

                For i As Integer = 0 To i2
                    ThirdSpot = s.IndexOf(divider, Index)
                    CurStage = s.Substring(Index, ThirdSpot - Index) : M1.IsActive(i) = CBool(CurStage) : Index += CurStage.Length + 1
                    ThirdSpot = s.IndexOf(divider, Index)
                    CurStage = s.Substring(Index, ThirdSpot - Index) : M1.M(i) = CDbl(CurStage) : Index += CurStage.Length + 1
                    ThirdSpot = s.IndexOf(ChrW(&HE111), Index)
                    CurStage = s.Substring(Index, ThirdSpot - Index) : M1.IsFavorable(i) = CBool(CurStage) : Index += CurStage.Length + 2
                Next i
            Else
                ReDim M1.M(MaxStage)
                ReDim M1.IsActive(MaxStage)
                ReDim M1.IsFavorable(MaxStage)
            End If
        End Sub

        ''' <summary>
        ''' The stage drawn for every load is the value passed as Anchors_IsOnEditMode. An exception
        ''' stops the loop, so the remaining loads are not drawn.
        ''' </summary>
        Public Sub DrawAll(ByRef g As Graphics, ByRef M As List(Of MomentLoad), ByRef Anchors_IsOnEditMode As Integer, ByRef LineWork As GraphDrawing2.GraphSettings, ByRef KX As Double,
                           ByRef KZ As Double, ByRef ScaleUnits As ProjectInfoHelper.ProjectInfo2, ByRef TotWidth As Double, ByRef oFont As Font)
            Dim i As Integer
            Dim M1 As MomentLoad
            Try
                i = M.Count - 1
                For index As Integer = 0 To i
                    M1 = M(index)
                    M1.Draw(g, M(index), Anchors_IsOnEditMode, LineWork.XScale, LineWork.YScale, KX, KZ, ScaleUnits, TotWidth, oFont)
                Next
            Catch ex As Exception

            End Try

        End Sub
        ''' <summary>
        ''' An inactive stage returns 0 and leaves description untouched. Otherwise the factor comes
        ''' from IsPerm and IsFavorable(i). For example, M 20 with F_LV 1.5 and the global
        ''' multiplier F_DriveEarth 1.25 gives 20 × 1.5 / 1.25 = 24.
        ''' </summary>
        Public Function FindMoment(ByRef i As Integer, ByRef SCC As SoilCodeDefaults.SoilCodeCase, ByRef description As String, ByRef ScaleUnits As ProjectInfoHelper.ProjectInfo2) As Object
            Dim FINALMOMENT, LF As Double
            LF = 10
            If Me.IsActive(i) Then
                FINALMOMENT = Me.M(i)
                If Me.IsPerm = False Then
                    description = "Move Earth Load: " & Me.name & " P = " & Me.M(i) & " " & ScaleUnits.Packaging & " λ = " & ScaleUnits.Panel & " V"
                    If Me.IsFavorable(i) Then
                        description = description & " favor"
                        LF = SCC.F_LVfavor
                    Else
                        description = description & " unfavor"
                        LF = SCC.F_LV
                    End If
                Else
                    description = "Move Earth Load: " & Me.name & " P = " & Me.M(i) & " " & ScaleUnits.Packaging & " λ = " & ScaleUnits.Panel & " P"
                    If Me.IsFavorable(i) Then
                        description = description & " favor"
                        LF = SCC.F_LPfavor
                    Else
                        description = description & " unfavor"
                        LF = SCC.F_LP
                    End If
                End If
                ' Both the description text and the division belong to the single-line If, so
                ' without UseGlobalMultiplierInParatie the factor is applied undivided.
                description &= " x " & LF & " / " : If SCC.UseGlobalMultiplierInParatie Then description &= " γ = " & SCC.F_DriveEarth & " / " : LF /= SCC.F_DriveEarth
                FINALMOMENT *= LF
            End If
            Return FINALMOMENT
        End Function
        ''' <summary>
        ''' The factor depends only on IsPerm and IsFavorable(i). IsActive(i) is not checked, so an
        ''' inactive stage still gets a factor.
        ''' </summary>
        Public Function ReturnLoadFactor(ByRef i As Integer, ByRef SCC As SoilCodeDefaults.SoilCodeCase, ByVal IsActive_UseGammaM As Boolean) As Object
            Dim LF As Double = 10
            If Me.IsPerm = False Then
                If Me.IsFavorable(i) Then LF = SCC.F_LVfavor Else LF = SCC.F_LV
            Else
                If Me.IsFavorable(i) Then LF = SCC.F_LPfavor Else Return SCC.F_LP
            End If
            ' For the cases that reach here, IsActive_UseGammaM divides the chosen factor by
            ' F_DriveEarth, in the same way FindMoment does.
            If IsActive_UseGammaM Then LF /= SCC.F_DriveEarth
            Return LF
        End Function

        ''' <summary>
        ''' Returns the factored description followed by a line of the form "moment &lt;wall
        ''' name&gt; &lt;Z&gt; &lt;factored moment&gt;" on the same line. Returns Nothing for an
        ''' inactive stage. WallName must have an entry at WallIndex.
        ''' </summary>
        Public Function Return_ParatieString(ByRef i As Integer,
                                             ByRef WallName() As String, ByRef SCC As SoilCodeDefaults.SoilCodeCase, ByRef ScaleUnits As ProjectInfoHelper.ProjectInfo2) As String
            Dim s As String = Nothing, temp As String, M As Double
            If Me.IsActive(i) Then
                M = CDbl(FindMoment(i, SCC, s, ScaleUnits))
                temp = "moment " & WallName(Me.WallIndex) & " " & Me.Z & " " & M & vbCrLf
                s &= temp
            End If
            If s <> "" Then Return s
            Return Nothing

        End Function
        Public Sub Move(ByVal Dx As Double, ByVal Dz As Double)
            Me.X += Dx
            Me.Z += Dz
        End Sub
        ''' <summary>
        ''' Coordinates scale by U.L and moments by U.PoissonRatio. When rounding, positions keep
        ''' U.h decimals and moments keep U.q.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            Me.X *= U.L
            Me.Z *= U.L
            For i As Integer = 0 To Me.M.GetUpperBound(0)
                Me.M(i) *= U.PoissonRatio
            Next
            If DoRound Then
                Me.X = Math.Round(Me.X, U.h)
                Me.Z = Math.Round(Me.Z, U.h)
                For i As Integer = 0 To Me.M.GetUpperBound(0)
                    Me.M(i) = Math.Round(Me.M(i), U.q)
                Next
            End If
        End Sub
        ''' <summary>
        ''' X is re-derived from the wall: its X plus a third of its width, shifted for an inclined
        ''' wall by (Top − Z)·tan(BetaWall°). With Top 10, Z 4 and BetaWall 10°, about 6 × 0.176 =
        ''' 1.06 is added. An invalid WallIndex leaves X as it was.
        ''' </summary>
        Public Sub ExamineXposition(ByRef pr As SummaryTableBuilder.DesignSection)
            Try
                Me.X = pr.Walls(Me.WallIndex).MyWall.X + pr.Walls(Me.WallIndex).MyWall.WallWidth() / 3
                If pr.Walls(Me.WallIndex).MyWall.WallIsInclined Then Me.X += (pr.Walls(Me.WallIndex).MyWall.Top - Me.Z) * System.Math.Tan(pr.Walls(Me.WallIndex).MyWall.BetaWall * Math.PI / 180)
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Doubles, integers and booleans are passed to WriteElementString and converted to text
        ''' implicitly, so the written form follows the current culture.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String)

            w.WriteStartElement("ml")
            w.WriteAttributeString("id", ID)

            w.WriteElementString("name", Me.name)
            w.WriteElementString("x", Me.X)
            XmlStore.WriteBooleanArrayToXM(w, "IsActive", Me.IsActive, "ic")

            w.WriteElementString("z", Me.Z)
            XmlStore.WriteDoubleArrayToXM(w, "M", Me.M, "ic")

            w.WriteElementString("Type", Me.Type)
            w.WriteElementString("WallIndex", Me.WallIndex)
            w.WriteElementString("IsPerm", Me.IsPerm)
            XmlStore.WriteBooleanArrayToXM(w, "IsFavorable", Me.IsFavorable, "ic")

            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Items get ids 0, 1, 2 and so on in list order. ReadXMLlist ignores these ids and keeps
        ''' document order.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef w As System.Xml.XmlWriter, ByRef collectionName As String, ByRef List As List(Of MomentLoad), ByRef itemsName As String)
            w.WriteStartElement(collectionName)
            w.WriteAttributeString("items", itemsName)
            Dim k As Integer = -1
            For Each jm As MomentLoad In List
                k += 1 : jm.WriteToXML(w, k)
            Next
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Children may appear in any order and unknown names are skipped. Array fields are left as
        ''' they were when their element is absent.
        ''' </summary>
        Public Sub ReadXML(ByRef C As System.Xml.XmlNodeList)

            For Each n As System.Xml.XmlNode In C
                Dim s As String = n.LocalName
                Select Case s
                    Case "name" : Me.name = n.InnerText
                    Case "x" : Me.X = n.InnerText
                    Case "IsActive" : XmlStore.ReadBooleanArrayFromXML(n, Me.IsActive)

                    Case "z" : Me.Z = n.InnerText
                    Case "M" : XmlStore.ReadDoubleArrayFromXML(n, Me.M)

                    Case "WallIndex" : Me.WallIndex = n.InnerText
                    Case "IsPerm" : Me.IsPerm = n.InnerText
                    Case "IsFavorable" : XmlStore.ReadBooleanArrayFromXML(n, Me.IsFavorable)

                    Case "Type" : Me.Type = n.InnerText
                End Select

            Next
        End Sub

        ''' <summary>
        ''' The list is emptied first, and only "ml" children become items.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef C As System.Xml.XmlNodeList, ByRef ListToCollect As List(Of MomentLoad))
            ListToCollect.Clear()
            For Each n As System.Xml.XmlNode In C
                Dim s As String = n.LocalName
                Select Case s
                    Case "ml"
                        Dim aItem As New MomentLoad
                        aItem.ReadXML(n.ChildNodes)
                        ListToCollect.Add(aItem)
                End Select
            Next
        End Sub
    End Class

End Module
