''' <summary>
''' Holds point loads placed on walls, each with a per-stage array of active flags, and lets callers
''' add, copy, move, rescale, hit-test, draw and store them. The stage routines resize every load's
''' IsActive array in one pass and take the length from the first load, so all loads in a list are
''' expected to share one stage count. Drawing picks one of three glyphs by iDIR and greys the load
''' out when it is inactive at the requested stage. Loads are stored either as a delimited string,
''' where the writer and the parser use the same field order, or as PR elements inside a named XML
''' list element.
''' </summary>
Module PrescribedLoads
Public Class PrescribedLoad
Public IsActive() As Boolean
Public WallIndex As Integer
Public XPos As Double
Public ZPos As Double
Public VAL As Double
Public iDIR As Integer
Public Type As Integer
Public Units As PathDetection.PathShape
''' <summary>
''' IsActive gets np+1 flags: false below sp and true from sp through np. For example, sp=2 and np=4
''' give F,F,T,T,T. If sp is greater than np, no stage is active. The new load is appended to A.
''' </summary>
Public Shared Sub Add_PrescribedLoad(ByRef A As List(Of PrescribedLoads.PrescribedLoad),ByVal V As Double,ByRef F As Double,ByVal T As Integer,ByVal S As Double,ByVal W As Integer,ByVal DR As Integer,ByVal sp As Integer,ByVal np As Integer)
	Dim i As Integer
	Dim NL As New PrescribedLoads.PrescribedLoad
	Dim N As Integer = A.Count
	NL.iDIR = DR
	NL.XPos = F
	NL.WallIndex = W
	NL.Type = T
	NL.ZPos = S
	ReDim Preserve NL.IsActive(np)
	For i = 0 To np
		NL.IsActive(i) = False
	Next i
	For i = sp To np
		NL.IsActive(i) = True
	Next i
	NL.VAL = V
	A.Add(NL)
End Sub
Public Sub Draw_PrescribedLoad(ByRef fb As Graphics,ByRef I As Integer,ByRef ZY0 As Double,ByRef ym As Double,ByRef XX0 As Double,ByRef xm As Double,ByRef nst As ProjectInfoHelper.ProjectInfo2,ByRef X_size As Double,ByRef FF As Font)
	Dim XX,ZY,XD,YD,Ang As Double
	Dim ST As String
	Dim grc As Color = Color.Red
	Dim gp As New Pen(Color.Red)
	Dim shex2 As New GraphDrawing2.SeriesStyle
	Dim sf As New SolidBrush(Color.White)
	shex2.ShowLine = False
	shex2.LineWidth = 1
	shex2.LinePen = New Pen(Color.DarkGray)
	shex2.LinePen.Width = 2
	shex2.UseBackColor = True
	shex2.BackColor = Color.White
	shex2.LineColor = Color.DarkGray
	' World-to-screen mapping in which larger ZPos draws higher. For example, XX0=10, ZY0=2,
	' XPos=5 and nst.Left=1 give XD=18.
	XD = XX0 + ZY0 * (Me.XPos - nst.Left)
	YD = ym + (nst.Top - (Me.ZPos)) * xm
	If iDIR = 1 Then
		ZY = YD
		' The arrow runs horizontally for 11.4*X_size*VAL pixels, so a negative VAL points it
		' left.
		XX = XD + 2 * 5.7 * X_size * Me.VAL
		ST = System.Math.Round(Me.VAL,2) & " unit " & nst.Finish
		If Not IsActive(I) Then
			grc = Color.DarkGray
			ST = "inActive "
		Else
			shex2.LinePen.Color = Color.Red
			If Me.Type = 0 Then
				ST = ST & " uniform"
			ElseIf Type = 1 Then
				ST = ST & " varys"
			End If
		End If
		Dim a1 As Single = XD - 6
		Dim b1 As Single = YD - 6
		fb.FillEllipse(sf,a1,b1,12,12)
		fb.DrawEllipse(shex2.LinePen,a1,b1,12,12)
		' Exceptions from the arrow or label drawing are swallowed, so the rest of the drawing
		' continues.
		Try
			GraphDrawing2.Draw_Arrow_FromToGR(fb,1,1,XD,YD,XX,ZY,ST,False,grc,FF)
			If Me.VAL = 2.0 And IsActive(I) Then
				a1 = a1 + 14
				b1 = b1 - 2
				fb.DrawString(ST,FF,Brushes.Red,a1,b1)
			End If
		Catch ex As Exception

		End Try
	ElseIf iDIR = 2 Then
		ST = System.Math.Round(Me.VAL,2) & " unit "
		If Not IsActive(I) Then
			grc = Color.LightGray
			gp.Color = Color.LightGray
			ST = "inActive "
		Else
			shex2.LinePen.Color = Color.Red
			shex2.LineColor = Color.Red
			If Me.Type = 0 Then
				ST = ST & " uniform"
			ElseIf Type = 1 Then
				ST = ST & " varys"
			End If

			grc = Color.Red
			gp.Color = Color.Red
			gp.Width = 1
		End If
		Dim XX1 As Integer = XD
		Dim YX1 As Integer = YD
		Dim a1 As Single = XD - 6
		Dim b1 As Single = YD - 6
		fb.FillEllipse(sf,a1,b1,12,12)
		fb.DrawEllipse(shex2.LinePen,a1,b1,12,12)
		fb.DrawLine(gp,XX1,YX1,XX1+42,YX1)
		' The leader angle scales with the value. For example, VAL=9 gives -1, and VAL=-18 gives
		' exactly 2.0, which the next line replaces with 5.01.
		Ang = -Me.VAL * 10 / 90
		If Ang = 2.0 Then Ang = 5.01
		GraphDrawing2.DrawLeaderAngle(fb,XD,YD,2.0,Ang,2,95,107,ST,grc)
	ElseIf iDIR = 3 Then
		ST = System.Math.Round(Me.VAL,3) & " unit " & nst.Packaging & " " & nst.Panel
		If Not IsActive(I) Then
			grc = Color.LightGray
			gp.Color = Color.LightGray
			ST = "inActive "
		Else
			grc = Color.Red
			gp.Color = Color.Red
			shex2.LineColor =  Color.Red
		End If
		Dim XX1 As Integer = XD
		Dim YX1 As Integer = YD
		Dim a1 As Single = XD - 6
		Dim b1 As Single = YD - 6
		fb.FillEllipse(sf,a1,b1,12,12)
		fb.DrawEllipse(gp,a1,b1,12,12)
		fb.DrawLine(gp,XX1,YX1,XX1+42,YX1)
		Ang = -Me.VAL * 10 / 90
		GraphDrawing2.DrawLeaderAngle(fb,XD,YD,2.0,Ang,2,95,107,ST,grc)
	End If
End Sub
''' <summary>
''' An index outside the list is ignored silently.
''' </summary>
Public Shared Sub Delete_PrescribedLoad(ByRef A As List(Of PrescribedLoads.PrescribedLoad),ByRef I As Integer)
	Try
		A.RemoveAt(I)
	Catch ex As Exception

	End Try

End Sub
''' <summary>
''' Copies the fields into M. M's IsActive is resized to this load's length and then fully
''' overwritten.
''' </summary>
Public Sub Copy_Prescribed(ByRef M As PrescribedLoads.PrescribedLoad)
	Dim  j,u As Integer
	u = IsActive.GetUpperBound(0)
	ReDim Preserve M.IsActive(u)
	M.iDIR = iDIR
	M.Type = Type
	M.WallIndex = WallIndex
	M.XPos = XPos
	M.ZPos = ZPos
	M.VAL = VAL
	For j = 0 To u
		M.IsActive(j) = IsActive(j)
	Next j
End Sub
Public Sub Move_Prescribed(ByRef DX As Double,ByRef DZ As Double)
	XPos = XPos + DX
	ZPos = ZPos + DZ
End Sub
''' <summary>
''' Positions are scaled by nst.L. VAL is scaled by Dx for iDIR 1 and by PoissonRatio for iDIR 3,
''' while iDIR 2 keeps its value. With Rnd_ set, positions are rounded to nst.h digits and VAL to j
''' or q digits.
''' </summary>
Public Sub ModifyUnits_Prescribed(ByRef nst As UnitConversions.UnitConversion,ByRef Rnd_ As Boolean)
	XPos = XPos * nst.L
	ZPos = ZPos * nst.L
	Select Case iDIR
		Case 1
			VAL = VAL * nst.Dx
		Case 3
			VAL = VAL * nst.PoissonRatio
	End Select
	If Rnd_ Then
		XPos = System.Math.Round(XPos, nst.h)
		ZPos = System.Math.Round(ZPos, nst.h)
		Select Case iDIR
			Case 1
				VAL = System.Math.Round(VAL, nst.j)
			Case 2
			Case 3
				VAL = System.Math.Round(VAL, nst.q)
		End Select
	End If
End Sub

''' <summary>
''' Appends one stage to every load and copies the previous last flag into it. For example, [T,F]
''' becomes [T,F,F]. An empty list is left unchanged.
''' </summary>
Public Shared Sub AddStage_PrescribedLoads(ByRef A As List(Of PrescribedLoads.PrescribedLoad))
	Dim i,j,k As Integer
	Try
		i = A.Count - 1
		If i >= 0 Then
			k = A(0).IsActive.GetUpperBound(0)
			k = k + 1
			For j = 0 To i
				ReDim Preserve A(j).IsActive(k)
				A(j).IsActive(k) = A(j).IsActive(k - 1)
			Next j
		End If
	Catch ex As Exception

	End Try
End Sub
''' <summary>
''' Shifts the flags after StageNumber down one place and then drops the last slot. For example,
''' [T,F,T] with StageNumber=1 becomes [T,T].
''' </summary>
Public Shared Sub DeleteStage_PrescribedLoads(ByRef A As List(Of PrescribedLoads.PrescribedLoad), ByVal StageNumber As Integer)
	Dim i,j,k,u As Integer
	Try
		i = A.Count - 1
		If i >= 0 Then
			u = A(0).IsActive.GetUpperBound(0)
			For j = 0 To i
				For k = StageNumber To u -1
				   A(j).IsActive(k) = A(j).IsActive(k + 1)
				Next k
				ReDim Preserve A(j).IsActive(u - 1)
			Next j
		End If
	Catch ex As Exception

	End Try
End Sub
''' <summary>
''' AddStage first grows every array by one slot. Entries from StageNumber+1 to the end are then
''' shifted up one place, so the new stage at StageNumber+1 copies StageNumber. For example, [T,F]
''' with StageNumber=0 becomes [T,F,F] and then [T,T,F].
''' </summary>
Public Shared Sub InsertStage_PrescribedLoads(ByRef A As List(Of PrescribedLoads.PrescribedLoad), ByVal StageNumber As Integer)
	Dim i,j,k,u As Integer
	Try
		i = A.Count - 1
		If i >= 0 Then
			Call PrescribedLoads.PrescribedLoad.AddStage_PrescribedLoads(A)
			u = A(0).IsActive.GetUpperBound(0)
			For j = 0 To i
				For k = u To StageNumber +1 Step -1
					A(j).IsActive(k) = A(j).IsActive(k-1)
				Next k
			Next j
		End If
	Catch ex As Exception

	End Try
End Sub
''' <summary>
''' Returns true when (X1,Y1) lies inside a square whose half-width is 1.524 (5*0.3048), or 5 when
''' UnitSystem is 2, centred on the load. The edges count as inside.
''' </summary>
Public Function    Detect_Prescribed(ByRef X1 As Double, ByRef Y1 As Double, ByRef nst As ProjectInfoHelper.ProjectInfo2) As Boolean
	Dim CW As Double = 5 * 0.3048
	If nst.UnitSystem = 2 Then CW = 5
	Dim XW As Integer
	Dim YW As Integer
	Dim DW As Double
	Detect_Prescribed = True

	' Assigning to Integer rounds the load position to a whole number before the comparison.
	YW = Me.ZPos
	XW = Me.XPos

	DW = CW
	If X1 > (XW + DW) Then Detect_Prescribed = False
	If X1 < (XW - DW) Then Detect_Prescribed = False
	If Y1 < (YW - DW) Then Detect_Prescribed = False
	If Y1 > (YW + DW) Then Detect_Prescribed = False
End Function
''' <summary>
''' Appends WallIndex, XPos, ZPos, iDIR, VAL, Type and the upper bound nm, each followed by L except
''' nm, which is followed by ";". The nm+1 flags follow, separated by L and closed by ";". For
''' example, with L="," and two stages: 3,1.5,2,1,4,0,1;True,False;
''' </summary>
Public Sub PrescribedLoadToString(ByRef N As String,ByVal L As String)
	Dim i,nm As Integer
	nm = Me.IsActive.GetUpperBound(0)
	N = N & Me.WallIndex & L & Me.XPos & L & Me.ZPos & L & Me.iDIR & L & Me.VAL & L & Me.Type & L & nm & ";"
	For i = 0 To nm
		N = N & Me.IsActive(i)
		If i < nm Then
			N = N & L
		Else
			N = N & ";"
		End If
	Next i
End Sub
''' <summary>
''' Reads fields in the order PrescribedLoadToString writes them, starting at LX and moving the
''' caller's LX forward past each field and delimiter. A missing delimiter makes IndexOf return -1,
''' and Substring then throws.
''' </summary>
Public Sub StringToPrescribedLoad(ByRef M As String,ByRef LX As Integer, ByRef L As String)
	Dim p As Integer = M.IndexOf(L, LX)
	Dim ST As String = M.Substring(LX, p - LX)
	Dim i,nm As Integer
	Me.WallIndex = CInt(ST)
	LX = LX + ST.Length + 1

	p = M.IndexOf(L, LX)
	ST = M.Substring(LX, p - LX)
	Me.XPos = CDbl(ST)
	LX = LX + ST.Length + 1

	p = M.IndexOf(L, LX)
	ST = M.Substring(LX, p - LX)
	Me.ZPos = CDbl(ST)
	LX = LX + ST.Length + 1

	p = M.IndexOf(L, LX)
	ST = M.Substring(LX, p - LX)
	Me.iDIR = CInt(ST)
	LX = LX + ST.Length + 1

	p = M.IndexOf(L, LX)
	ST = M.Substring(LX, p - LX)
	Me.VAL = CDbl(ST)
	LX = LX + ST.Length + 1

	p = M.IndexOf(L, LX)
	ST = M.Substring(LX, p - LX)
	Me.Type = CInt(ST)
	LX = LX + ST.Length + 1

	p = M.IndexOf(";", LX)
	ST = M.Substring(LX, p - LX)
	nm = CInt(ST)
	LX = LX + ST.Length + 2

	' The flag count comes from the stored upper bound, so nm+1 flags are read.
	ReDim Preserve Me.IsActive(nm)
	For i = 0 To nm
		If i < nm Then
			p = M.IndexOf(L, LX)
			ST = M.Substring(LX, p - LX)
			Me.IsActive(i) = CBool(ST)
			LX = LX + ST.Length + 1
		ElseIf i = nm Then
			p = M.IndexOf(";", LX)
			ST = M.Substring(LX, p - LX)
			Me.IsActive(i) = CBool(ST)
			LX = LX + ST.Length + 2
		End If
	Next i
End Sub
''' <summary>
''' Element names here match the cases in ReadXML, so a written load reads back field for field.
''' </summary>
Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter,ByRef ID As String)
	w.WriteStartElement("PR")
	w.WriteAttributeString("id", ID)

	XmlStore.WriteBooleanArrayToXM(w, "Actives", Me.IsActive, "nst")
	w.WriteElementString("Index", Me.WallIndex)
	w.WriteElementString("Xc", Me.XPos)
	w.WriteElementString("Zc", Me.ZPos)
	w.WriteElementString("Val", Me.VAL)
	w.WriteElementString("dir", Me.iDIR)
	w.WriteElementString("Type", Me.Type)
	w.WriteEndElement()   'end PR
End Sub
''' <summary>
''' Child PR elements get ids 0, 1, 2… in list order under the list element named listname.
''' </summary>
Public Shared Sub WriteToXMLlist(ByRef w As System.Xml.XmlWriter,ByRef ps As List(Of PrescribedLoads.PrescribedLoad) ,ByRef listname As String,ByRef pn As String)
	w.WriteStartElement(listname)
	w.WriteAttributeString("id", pn)
	Dim ID As Integer = -1
	For Each p In ps
		ID = ID + 1
		p.WriteToXML(w,ID)
	Next
	w.WriteEndElement()   'endof list
End Sub
''' <summary>
''' Clears ps and then rebuilds it from the PR nodes only. Any other node is skipped.
''' </summary>
Public Shared Sub ReadXMLlist(ByRef xnl As Xml.XmlNodeList,ByRef ps As List(Of PrescribedLoads.PrescribedLoad))
	ps.Clear()
	For Each xn1 As Xml.XmlNode In xnl
		Select Case xn1.LocalName
			Case "PR"
				Dim p As New PrescribedLoads.PrescribedLoad
				p.ReadXML(xn1.ChildNodes)
				ps.Add(p)
		End Select
	Next
End Sub
''' <summary>
''' Children are matched by local name in any order. Unknown names are ignored, and fields with no
''' element keep their current values.
''' </summary>
Public Sub ReadXML(ByRef xnl As Xml.XmlNodeList)
	For Each xn1 As Xml.XmlNode In xnl
		Select Case xn1.LocalName

			Case "Actives"
				XmlStore.ReadBooleanArrayFromXML(xn1,Me.IsActive)
			Case "Index"
				Me.WallIndex = CInt(xn1.InnerText)
			Case "Xc"
				Me.XPos = CDbl(xn1.InnerText)
			Case "Zc"
				Me.ZPos = CDbl(xn1.InnerText)
			Case "Val"
				Me.VAL = CDbl(xn1.InnerText)
			Case "dir"
				Me.iDIR = CInt(xn1.InnerText)
			Case "Type"
				Me.Type = CInt(xn1.InnerText)
		End Select
	Next
End Sub
End Class
End Module
