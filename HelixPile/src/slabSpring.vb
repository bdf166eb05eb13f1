Imports System.Xml

''' <summary>
''' A point spring at plan position (xc, yc) with one translational stiffness per direction. Each
''' direction is either linear (Kx, Ky, Kz) or follows a force–displacement table supplied by the
''' caller. record turns the spring into material and element lines for the analysis input file.
''' </summary>
Public Class slabSpring
    Public name As String = ""
    ''' <summary>
    ''' Element id written by the last call of record that found a node at (xc, yc); a call that
    ''' finds no node leaves it unchanged.
    ''' </summary>
    Public ELid As Integer
    ''' <summary>
    ''' record compares xc and yc with node coordinates, and it uses Kx, Ky, Kz only for directions
    ''' whose userdefined flag is False.
    ''' </summary>
    Public Kx, Ky, Kz, xc, yc As Double ' Spring stiffness
    ''' <summary>
    ''' Set only by the Adduserdefined methods and never cleared here. Neither WriteToXML nor copyme
    ''' carries these flags, so a saved or copied spring is linear in all three directions.
    ''' </summary>
    Public userdefinedx As Boolean = False
    Public userdefinedy As Boolean = False
    Public userdefinedz As Boolean = False

    ''' <summary>
    ''' Displacement points, paired by index with the force lists below. record loops over the
    ''' displacement count and reads the force at the same index, so each force list needs at least
    ''' as many entries.
    ''' </summary>
    Private xx As New List(Of Double)
    Private yy As New List(Of Double)
    Private zz As New List(Of Double)

    Private forceX As New List(Of Double) ' Actual forces
    Private forceY As New List(Of Double) ' Actual forces
    Private forceZ As New List(Of Double) ' Actual forces


    Public SideIndex As Integer = -1 ' If assigned to a perimeter spring, reference to the side index
    Public WresIndex As Integer = -1 ' If assigned to a perimeter spring, reference to the wall resistance fd index



    ' For analysis
    Public FKo() As Double ' Spring force at time zero
    Public FKact() As Double ' Spring current force
    Public FKpass() As Double ' Passive spring force for inverting sign
    ''' <summary>
    ''' These stay Nothing until ResizeResults runs.
    ''' </summary>
    Public Rx() As Double
    Public Ry() As Double
    Public Rz() As Double ' Reactions


    ' Constructors
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Leaves name empty and all three directions linear until an Adduserdefined method is called.
    ''' </summary>
    Public Sub New(Kx As Double, Ky As Double, Kz As Double, xc As Double, yc As Double)
        Me.Kx = Kx
        Me.Ky = Ky
        Me.Kz = Kz
        Me.xc = xc
        Me.yc = yc
    End Sub

    ''' <summary>
    ''' Keeps references to the caller's lists rather than copies, so later edits to those lists
    ''' change what record writes.
    ''' </summary>
    Public Sub AdduserdefinedX(ux As List(Of Double), fx As List(Of Double))
        userdefinedx = True
        xx = ux
        forceX = fx
    End Sub

    ''' <summary>
    ''' ReDim Preserve keeps existing values and sets the upper bound to nST, so nST = 3 gives
    ''' indices 0 to 3. Arrays that are still Nothing are created.
    ''' </summary>
    Sub ResizeThrusts(nST As Integer)
        ReDim Preserve FKact(nST)
        ReDim Preserve FKo(nST)
        ReDim Preserve FKpass(nST)
    End Sub
    ''' <summary>
    ''' Without Preserve, earlier reactions are discarded and every entry restarts at zero.
    ''' </summary>
    Sub ResizeResults(nST As Integer)
        ReDim Rx(nST)
        ReDim Ry(nST)
        ReDim Rz(nST)
    End Sub
    Public Sub Adduserdefinedy(uy As List(Of Double), fy As List(Of Double))
        userdefinedy = True
        yy = uy
        forceY = fy
    End Sub

    Public Sub Adduserdefinedz(uz As List(Of Double), fz As List(Of Double))
        userdefinedz = True
        zz = uz
        forceZ = fz
    End Sub

    ' Plan symbol of the spring at (xc, yc): a small circle with a cross and the spring's name.
    ' The symbol is the same at every stage and for every rotation of its footing.
    Friend Sub Draw(ByRef gr As System.Drawing.Graphics, ByRef graph As GraphDrawing2.GraphSettings, stage As Integer, x0 As Double, y0 As Double, ByRef info As ProjectInfoHelper.ProjectInfo2, Optional ByVal RotDEG As Double = 0)
        Const r As Integer = 5
        ' Maps model to pixel coordinates. x grows right from Xmin; y is flipped through Ymax -
        ' yc, so a larger yc is drawn higher. Both axes use XScale, which keeps equal scale.
        ' Example: x0 = 10, Xmin = 0, xc = 2, XScale = 50 gives px = 110.
        Dim px As Integer = CInt(x0 + (xc - graph.Xmin) * graph.XScale)
        Dim py As Integer = CInt(y0 + (graph.Ymax - yc) * graph.XScale)
        Using pen As New System.Drawing.Pen(System.Drawing.Color.DarkGreen)
            gr.DrawEllipse(pen, px - r, py - r, 2 * r, 2 * r)
            gr.DrawLine(pen, px - r, py, px + r, py)
            gr.DrawLine(pen, px, py - r, px, py + r)
        End Using
        ' The label sits below and to the right of the circle, and it is skipped when name is
        ' empty.
        If name <> "" Then
            Using f As New System.Drawing.Font(System.Drawing.SystemFonts.DefaultFont.FontFamily, 7)
                gr.DrawString(name, f, System.Drawing.Brushes.DarkGreen, px + r, py + r)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Writes only the name, the location and the linear stiffnesses. Numbers become text by
    ''' implicit conversion, which ReadFromXML reverses with CDbl; both follow the current culture's
    ''' number format.
    ''' </summary>
    Public Sub WriteToXML(ByRef x As XmlWriter, ByRef ID As String)
        x.WriteStartElement("Spring")
        x.WriteElementString("Name", name)
        x.WriteElementString("XC", xc)
        x.WriteElementString("YC", yc)
        x.WriteElementString("Kx", Kx)
        x.WriteElementString("Ky", Ky)
        x.WriteElementString("Kz", Kz)
        x.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Copies location and stiffnesses only. The copy starts with an empty name, linear directions,
    ''' -1 indices and no analysis arrays.
    ''' </summary>
    Public Function copyme() As Object
        Dim p As New slabSpring
        p.xc = xc
        p.yc = yc
        p.Kx = Kx
        p.Ky = Ky
        p.Kz = Kz
        Return p
    End Function
    ''' <summary>
    ''' Unknown child elements are ignored, and missing ones leave the current value in place. CDbl
    ''' throws on text that is not a number.
    ''' </summary>
    Public Sub ReadFromXML(ByRef XL As XmlNode)
        For Each x As XmlNode In XL.ChildNodes
            Select Case x.LocalName
                Case "Name"
                    name = x.InnerText
                Case "XC"
                    xc = CDbl(x.InnerText)
                Case "YC"
                    yc = CDbl(x.InnerText)
                Case "Kx"
                    Kx = CDbl(x.InnerText)
                Case "Ky"
                    Ky = CDbl(x.InnerText)
                Case "Kz"
                    Kz = CDbl(x.InnerText)
            End Select
        Next
    End Sub


    ''' <summary>
    ''' The parameters are late-bound. nodes must expose length and items with X and y, and matid
    ''' and eleid carry the running id counters. Output goes through PrintLine to file number 1,
    ''' which must already be open. Example: matid = 6 and eleid = 2 with a matching node writes
    ''' materials 7, 8, 9 and element 3, and leaves matid = 9 and eleid = 3.
    ''' </summary>
    Public Sub record(ByRef nodes, ByRef eleid, ByRef matid, ByRef nodei)
        ' verify location is in the list
        Dim ind As Integer = -1
        ' Coordinates are compared after rounding to 15 decimals. The first matching node wins,
        ' and its zero-based position in nodes is the number the element line uses.
        For i As Integer = 0 To nodes.length - 1
            If Math.Round(nodes(i).X, 15) = Math.Round(xc, 15) And
               Math.Round(nodes(i).y, 15) = Math.Round(yc, 15) Then
                ind = i
                Exit For
            End If
        Next

        ' Without a match nothing is written and ELid is kept, yet the counters at the end still
        ' advance, so the ids stay reserved.
        If ind > -1 Then
            ' Fx===============================
            If userdefinedx Then
                Dim xcc As String = ""
                Dim fcc As String = ""
                ' Builds two space-separated lists. xx = {0, 0.01} and forceX = {0, 5} give " 0
                ' 0.01" and " 0 5", each with a leading space.
                For i = 0 To xx.Count - 1
                    xcc = xcc & " " & xx(i)
                    fcc = fcc & " " & forceX(i)
                Next
                PrintLine(1, "matCurve " & matid + 1 & " 0 centeredProfile " & xcc & " pressureCurve " & fcc)

            Else
                ' Linear direction: a single elastic material carrying the stiffness.
                PrintLine(1, "elasticMaterial " & matid + 1 & " " & Kx)
            End If

            ' Fy===============================
            If userdefinedy Then
                Dim xcc As String = ""
                Dim fcc As String = ""
                For i = 0 To yy.Count - 1
                    xcc = xcc & " " & yy(i)
                    fcc = fcc & " " & forceY(i)
                Next
                PrintLine(1, "matCurve " & matid + 2 & " 0 centeredProfile " & xcc & " pressureCurve " & fcc)

            Else
                PrintLine(1, "elasticMaterial " & matid + 2 & " " & Ky)
            End If

            ' Fz===============================
            If userdefinedz Then
                Dim xcc As String = ""
                Dim fcc As String = ""
                For i = 0 To zz.Count - 1
                    xcc = xcc & " " & zz(i)
                    fcc = fcc & " " & forceZ(i)
                Next
                PrintLine(1, "matCurve " & matid + 3 & " 0 centeredProfile " & xcc & " pressureCurve " & fcc)

            Else
                PrintLine(1, "elasticMaterial " & matid + 3 & " " & Kz)
            End If


            ' The two node numbers swap order depending on userdefinedy: nodei comes first when it
            ' is True, and the matched node comes first otherwise.
            If userdefinedy Then
                PrintLine(1, "disElement " & eleid + 1 & " " & nodei & " " & ind & " quadD " & " " & matid + 1 & " " & matid + 2 & " " & matid + 3 & "")
            Else
                PrintLine(1, "disElement " & eleid + 1 & " " & ind & " " & nodei & " quadD " & " " & matid + 1 & " " & matid + 2 & " " & matid + 3 & "")
            End If

            ELid = eleid + 1
        End If


        ' Because the counters are passed ByRef, the caller's variables advance and are ready for
        ' the next spring.
        matid += 3
        eleid = eleid + 1
    End Sub
End Class
