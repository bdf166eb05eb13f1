''' <summary>
''' Holds line loads for a staged model, each with per-stage activity, elevation and horizontal and
''' vertical load arrays that must stay the same length. Stage edits (AddStage, Delete_Stage,
''' CopyStage, RedimStages and the shared list helpers) resize or shift all four arrays together, so
''' index i refers to the same stage in each. A load is saved in one of two ways. LineLoadToString
''' writes a delimited text form that StringToLineLoad parses in the same field order, and a version
''' number decides which trailing fields are present. WriteToXML and WriteXMLlist write an XML form
''' that ReadXML and ReadXMLlist read back.
''' </summary>
Friend Module LineLoads
    Public Class LineLoad
        Public name As String
        ''' <summary>
        ''' Para la multi-tarea, es necesario dejar activo cada línea de carga en una determinada tarea. 
        ''' Se guarda en esta variable esta relación
        ''' </summary>
        Public IsActive() As Boolean
        ''' <summary>
        ''' Determines wether the linear load is acting on a wall (then horizontal pressures apply) or hanging in the space (then, only vertical loads apply)
        ''' </summary>
        Public IsOnWall As Boolean
        ''' <summary>
        ''' Determines wether the linear load is distributed on a surface or acting on a hanging wall
        ''' </summary>
        Public IsSurface As Boolean
        Public IsElastic As Boolean
        ''' <summary>
        ''' Determines wether the linear load, through its origin (point defined X,Z), is kept behind the wall or going to the wall
        ''' </summary>
        Public KeepBehindWall As Boolean
        Public KeepBackX As Double
        ''' <summary>
        ''' X coordinate of the line load on the defined stage.
        ''' </summary>
        Public XPosition As Double
        ''' <summary>
        ''' One Cota for each stage
        ''' </summary>
        Public ZPositions() As Double
        ''' <summary>
        ''' Per-stage load components, indexed like ZPositions; every stage-editing method resizes
        ''' them in step with IsActive and ZPositions.
        ''' </summary>
        Public PxLoads() As Double
        Public PzLoads() As Double
        Public WallIndex As Integer
        ''' <summary>
        ''' Defaults to 1. StringToLineLoad also resets it to 1 before reading, and text from
        ''' versions 2.95 to 8.53 can only turn it into 0.
        ''' </summary>
        Public Type As Integer = 1
        ''' <summary>
        ''' Read from text only for version 32.22 and later; otherwise it is set to 0.
        ''' </summary>
        Public ElasticityEquation As Integer
        Public Model As New PathDetection.PathShape
        Public DetectPath As PathDetection.PathShape
        ''' <summary>
        ''' Read from text only for version 32.21 and later; otherwise it is set to False.
        ''' </summary>
        Public CutOffAboveElevation As Boolean
        ''' <summary>
        ''' Copies this load into L2, creating L2 when it is Nothing. With CheckMinN, L2's arrays
        ''' keep the larger of the two stage counts, so stages that L2 already had beyond this
        ''' load's last stage survive. For example, a source with upper bound 2 and a target with
        ''' upper bound 4 gives n = 4, with stages 0 to 2 overwritten and stages 3 to 4 left as they
        ''' were. Model, DetectPath and CutOffAboveElevation are not transferred.
        ''' </summary>
        Public Sub Copy(ByRef L2 As LineLoad, CheckMinN As Boolean)
            If IsNothing(L2) Then L2 = New LineLoad
            Dim i As Integer
            Dim n1 As Integer = IsActive.GetUpperBound(0)
            If IsNothing(L2) Then L2 = New LineLoad

            Dim n As Integer = n1
            ' A freshly created L2 has no IsActive array, so GetUpperBound throws and the Catch
            ' falls back to the source's size.
            Try
                If CheckMinN = True Then
                    n = Math.Max(n1, L2.IsActive.GetUpperBound(0))
                End If
            Catch ex As Exception
                n = n1
            End Try

            ' Any exception during the copy is swallowed, leaving L2 partly filled.
            Try

                ReDim Preserve L2.IsActive(0 To n)
                ReDim Preserve L2.ZPositions(0 To n)
                ReDim Preserve L2.PxLoads(0 To n)
                ReDim Preserve L2.PzLoads(0 To n)
                ReDim Preserve L2.ZPositions(0 To n)

                L2.IsElastic = IsElastic
                L2.IsOnWall = IsOnWall
                L2.IsSurface = IsSurface
                L2.KeepBehindWall = KeepBehindWall
                L2.name = name
                L2.WallIndex = WallIndex

                L2.KeepBackX = KeepBackX
                L2.XPosition = XPosition
                L2.Type = Type
                L2.ElasticityEquation = ElasticityEquation
                ' Only the source's stages are copied. When n is larger than n1, the upper target
                ' entries keep their earlier values because ReDim Preserve kept them.
                For i = 0 To n1
                    L2.IsActive(i) = IsActive(i)
                    L2.ZPositions(i) = ZPositions(i)
                    L2.PxLoads(i) = PxLoads(i)
                    L2.PzLoads(i) = PzLoads(i)
                Next

            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Appends this load to a. The first seven fields end with the separator b or with "$",
        ''' followed by the stage upper bound, four values per stage, and then optional fields
        ''' chosen by the version number c. For example, c = 2.5 writes WallIndex but not Type,
        ''' while c = 32.22 writes all four optional fields. StringToLineLoad must read in the same
        ''' order under the same version checks.
        ''' </summary>
        Public Sub LineLoadToString(ByRef a As String, ByRef b As String, ByRef c As Double)
            a &= Me.IsSurface & b
            a &= Me.IsOnWall & b
            a &= Me.IsElastic & b

            ' An empty name is replaced with a placeholder on the object itself, so writing
            ' changes the load's name and the text never has an empty field there.
            If Me.name = "" Then Me.name = "Nothing!"
            a &= Me.name & b
            a &= Me.XPosition & b
            a &= Me.KeepBehindWall & b
            a &= Me.KeepBackX & "$"
            Dim n1 As Integer = Me.IsActive.GetUpperBound(0)
            If c >= 2.03 Then a &= Me.WallIndex & "$"
            ' The stage count written is the ZPositions upper bound, and the loop reads the other
            ' arrays at the same indices, so they must be at least as long.
            Dim n As Integer = Me.ZPositions.GetUpperBound(0)
            a &= n & "$"

            Dim i As Integer
            For i = 0 To n Step 1
                a &= Me.IsActive(i) & b
                a &= Me.PxLoads(i) & b
                a &= Me.PzLoads(i) & b
                a &= Me.ZPositions(i) & "$"
            Next
            If c >= 2.95 Then a &= Type & "$"
            If c >= 32.21 Then a &= CutOffAboveElevation & "$"
            If c >= 32.22 Then a &= ElasticityEquation & "$"
        End Sub
        ''' <summary>
        ''' Parses one load from a, starting at index ico, and returns the cursor position reached,
        ''' so a caller can read several loads in sequence. Each field is fetched by GetTextToChar
        ''' at the cursor jj. jj then moves on by the length of the value printed back as text, plus
        ''' 1 after a field ended by b or plus 3 after one ended by "$". The text must match that
        ''' spacing, or later fields are read from the wrong place.
        ''' </summary>
        Public Function StringToLineLoad(ByRef a As String, ByVal ico As Integer, ByRef b As String, ByVal _ver As Double) As Integer
            Dim c As String
            Dim ll As Integer = a.Length - 1
            Dim jj As Integer = ico


            Me.IsSurface = GetTextToChar(a, jj, ll, b, True)
            c = Me.IsSurface.ToString
            jj += c.Length + 1

            Me.IsOnWall = GetTextToChar(a, jj, ll, b, True)
            c = Me.IsOnWall.ToString
            jj += c.Length + 1

            Me.IsElastic = GetTextToChar(a, jj, ll, b, True)
            c = Me.IsElastic.ToString
            jj += c.Length + 1

            If Me.name = "" Then Me.name = "Nothing!"
            Me.name = GetTextToChar(a, jj, ll, b, True)
            c = Me.name.ToString
            jj += c.Length + 1

            Me.XPosition = GetTextToChar(a, jj, ll, b, True)
            c = Me.XPosition.ToString
            jj += c.Length + 1

            Me.KeepBehindWall = GetTextToChar(a, jj, ll, b, True)
            c = Me.KeepBehindWall.ToString
            jj += c.Length + 1
            ' The stored value is read only to move the cursor; the field is then set to False
            ' whatever the text held.
            Me.KeepBehindWall = False

            Me.KeepBackX = GetTextToChar(a, jj, ll, "$", True)
            c = Me.KeepBackX.ToString
            jj += c.Length + 3

            If _ver >= 2.03 Then
                Me.WallIndex = GetTextToChar(a, jj, ll, "$", True)
                c = Me.WallIndex.ToString
                jj += c.Length + 3
            End If

            c = GetTextToChar(a, jj, ll, "$", True)
            ' n is the stage upper bound, so n + 1 stage groups follow; for example, "2" gives
            ' three groups of four values.
            Dim n As Integer = c
            jj += c.Length + 3

            ReDim Preserve Me.IsActive(0 To n)
            ReDim Preserve Me.PxLoads(0 To n)
            ReDim Preserve Me.PzLoads(0 To n)
            ReDim Preserve Me.ZPositions(0 To n)

            Dim i As Integer
            For i = 0 To n Step 1
                c = GetTextToChar(a, jj, ll, b, True)
                Me.IsActive(i) = c
                jj += c.Length + 1

                c = GetTextToChar(a, jj, ll, b, True)
                Me.PxLoads(i) = c
                jj += c.Length + 1

                c = GetTextToChar(a, jj, ll, b, True)
                Me.PzLoads(i) = c
                jj += c.Length + 1

                c = GetTextToChar(a, jj, ll, "$", True)
                Me.ZPositions(i) = c
                jj += c.Length + 3
            Next

            Me.Type = 1

            ' Versions 2.95 to 8.53 stored a Boolean here: True maps to Type 0, and False leaves
            ' the default of 1. Later versions store the integer itself.
            If _ver >= 2.95 Then
                c = GetTextToChar(a, jj, ll, "$", True)
                jj += c.Length + 3

                If _ver <= 8.53 Then
                    If CBool(c) = True Then
                        Me.Type = 0
                    End If
                Else
                    Me.Type = c
                End If
            End If


            If _ver >= 32.21 Then
                c = GetTextToChar(a, jj, ll, "$", True)
                Me.CutOffAboveElevation = CBool(c)
                jj += c.Length + 3
            Else
                Me.CutOffAboveElevation = False
            End If

            If _ver >= 32.22 Then
                ' This last field is read with a different delimiter, and jj is not advanced after
                ' it, so the returned index points at its start.
                Me.ElasticityEquation = CInt(UnitConversions.GetTextToCharNew(a, jj, "˚"c))
            Else
                Me.ElasticityEquation = 0
            End If

            Return jj
        End Function

        ''' <summary>
        ''' Extends all four stage arrays by one and fills the new stage with the previous last
        ''' stage's values, so a load active in the last stage stays active in the added one. The
        ''' arrays must already exist.
        ''' </summary>
        Public Sub AddStage()
            Dim n As Integer = Me.IsActive.GetUpperBound(0) + 1
            ReDim Preserve Me.IsActive(0 To n)
            ReDim Preserve Me.ZPositions(0 To n)
            ReDim Preserve Me.PxLoads(0 To n)
            ReDim Preserve Me.PzLoads(0 To n)
            Dim i0 As Integer = n - 1
            Me.IsActive(n) = Me.IsActive(i0)
            Me.ZPositions(n) = Me.ZPositions(i0)
            Me.PxLoads(n) = Me.PxLoads(i0)
            Me.PzLoads(n) = Me.PzLoads(i0)

        End Sub

        ''' <summary>
        ''' Removes stage a when b is the current last index: later stages shift down by one and all
        ''' arrays shrink to upper bound b - 1. For b = 3 and a = 1, stages 2 and 3 move to 1 and 2,
        ''' and the arrays end at 2. When a equals b, only the tail is cropped. With a = b = 0
        ''' nothing changes, so the only stage is never removed, and a greater than b also leaves
        ''' the arrays untouched.
        ''' </summary>
        Public Sub Delete_Stage(ByVal a As Integer, ByVal b As Integer)

            '"a" is the deleted stage
            Dim i As Integer
            Dim i1 As Integer
            If a < b Then
                For i = a To b - 1 Step 1
                    i1 = i + 1
                    Me.IsActive(i) = Me.IsActive(i1)
                    Me.PxLoads(i) = Me.PxLoads(i1)
                    Me.PzLoads(i) = Me.PzLoads(i1)
                    Me.ZPositions(i) = Me.ZPositions(i1)
                Next
                i = b - 1
                ReDim Preserve Me.IsActive(0 To i)
                ReDim Preserve Me.PxLoads(0 To i)
                ReDim Preserve Me.PzLoads(0 To i)
                ReDim Preserve Me.ZPositions(0 To i)
            ElseIf a = b And b > 0 Then
                'If the last is erased, crop it!
                i = b - 1
                ReDim Preserve Me.IsActive(0 To i)
                ReDim Preserve Me.PxLoads(0 To i)
                ReDim Preserve Me.PzLoads(0 To i)
                ReDim Preserve Me.ZPositions(0 To i)
            End If
        End Sub

        ''' <summary>
        ''' Overwrites stage b with the four values of stage a; both indices must lie within the
        ''' arrays.
        ''' </summary>
        Public Sub CopyStage(ByVal a As Integer, ByVal b As Integer)
            Dim i As Integer = a
            Dim ii As Integer = b
            Me.IsActive(ii) = Me.IsActive(i)
            Me.PxLoads(ii) = Me.PxLoads(i)
            Me.PzLoads(ii) = Me.PzLoads(i)
            Me.ZPositions(ii) = Me.ZPositions(i)
        End Sub

        ''' <summary>
        ''' Implements the function to delete or crop a stage for the whole array of line loads
        ''' </summary>
        Public Shared Sub Delete_Stage_LineLoads(ByRef PL As List(Of LineLoad), ByVal a As Integer, ByRef b As Integer)
            Dim w As LineLoad
            ' Every load gets the same indices, so all loads in PL must share the same stage
            ' count; b is passed ByRef but only read.
            For Each w In PL
                w.Delete_Stage(a, b)
            Next
        End Sub

        ''' <summary>
        ''' Implements the function to copy a stage for the whole array of line loads
        ''' </summary>
        Public Shared Sub CopyStage_LineLoads(ByRef PL As List(Of LineLoad), ByVal a As Integer, ByVal b As Integer)
            Dim w As LineLoad
            For Each w In PL
                w.CopyStage(a, b)
            Next
        End Sub

        ''' <summary>
        ''' Shifts the load by X horizontally and each stage's elevation by Z. The loop bound comes
        ''' from PzLoads, so ZPositions must have at least as many entries.
        ''' </summary>
        Public Sub Move(ByVal X As Double, ByVal Z As Double)
            Dim i As Integer
            Dim n As Integer = PzLoads.GetUpperBound(0)
            Me.XPosition += X
            For i = 0 To n Step 1
                Me.ZPositions(i) += Z
            Next
        End Sub
        ''' <summary>
        ''' Writes one LineLoad element, with the stage arrays going through XmlStore and the scalar
        ''' fields written as text by implicit conversion. ReadXML matches these element names, so
        ''' renaming one means changing both sides.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement("LineLoad")
            w.WriteAttributeString("ID", ID)

            w.WriteElementString("Name", name)
            XmlStore.WriteBooleanArrayToXM(w, "IsActive", IsActive, "T")

            w.WriteElementString("IsOnWall", IsOnWall)
            w.WriteElementString("IsSurface", IsSurface)
            w.WriteElementString("IsElastic", IsElastic)
            w.WriteElementString("KeepBehindWall", KeepBehindWall)
            w.WriteElementString("Xkeepback", KeepBackX)
            w.WriteElementString("X", XPosition)

            XmlStore.WriteDoubleArrayToXM(w, "Z", ZPositions, "Z")
            XmlStore.WriteDoubleArrayToXM(w, "Px", PxLoads, "Px")
            XmlStore.WriteDoubleArrayToXM(w, "Pz", PzLoads, "Pz")
            w.WriteElementString("WallIndex", WallIndex)
            w.WriteElementString("Type", Type)
            w.WriteElementString("ElasticityEquation", ElasticityEquation)
            w.WriteElementString("CutOffAboveElevation", CutOffAboveElevation)
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Sets only the fields whose elements are present and ignores unknown ones. An older file
        ''' without, say, ElasticityEquation leaves the current value, which for a new LineLoad is 0
        ''' (and 1 for Type).
        ''' </summary>
        Public Sub ReadXML(ByRef nodes As Xml.XmlNodeList)
            For Each n As Xml.XmlNode In nodes
                Select Case n.LocalName

                    Case "Name" : name = n.InnerText
                    Case "IsActive" : XmlStore.ReadBooleanArrayFromXML(n, IsActive)
                    Case "IsOnWall" : IsOnWall = CBool(n.InnerText)
                    Case "IsSurface" : IsSurface = CBool(n.InnerText)
                    Case "IsElastic" : IsElastic = CBool(n.InnerText)
                    Case "KeepBehindWall" : KeepBehindWall = CBool(n.InnerText)
                    Case "Xkeepback" : KeepBackX = CDbl(n.InnerText)
                    Case "X" : XPosition = CDbl(n.InnerText)
                    Case "Z" : XmlStore.ReadDoubleArrayFromXML(n, ZPositions)
                    Case "Px" : XmlStore.ReadDoubleArrayFromXML(n, PxLoads)
                    Case "Pz" : XmlStore.ReadDoubleArrayFromXML(n, PzLoads)
                    Case "WallIndex" : WallIndex = CInt(n.InnerText)
                    Case "Type" : Type = CInt(n.InnerText)
                    Case "ElasticityEquation" : ElasticityEquation = CInt(n.InnerText)
                    Case "CutOffAboveElevation" : CutOffAboveElevation = CBool(n.InnerText)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' IDs are the 0-based positions in AA; the integer is converted implicitly to the String
        ''' parameter of WriteToXML.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef w As Xml.XmlWriter, ByRef AA As List(Of LineLoad), ByRef ID As String)
            w.WriteStartElement(ID)

            Dim i As Integer = -1

            For Each n As LineLoad In AA
                i += 1
                n.WriteToXML(w, i)
            Next
            w.WriteEndElement()
        End Sub
        Public Shared Sub ReadXMLlist(ByRef nodes As Xml.XmlNodeList, ByRef AA As List(Of LineLoad))
            ' The target list is emptied first, so its old contents are lost even when nodes holds
            ' no LineLoad elements.
            AA.Clear()
            For Each n As Xml.XmlNode In nodes
                Select Case n.LocalName
                    Case "LineLoad"
                        Dim it As New LineLoad
                        it.ReadXML(n.ChildNodes)
                        AA.Add(it)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Sets the upper bound of all four stage arrays to nn, keeping existing entries; new
        ''' stages start inactive with zero values, and shrinking drops the tail.
        ''' </summary>
        Public Sub RedimStages(ByRef nn As Integer)
            ReDim Preserve Me.IsActive(0 To nn)
            ReDim Preserve Me.ZPositions(0 To nn)
            ReDim Preserve Me.PxLoads(0 To nn)
            ReDim Preserve Me.PzLoads(0 To nn)
        End Sub
    End Class
End Module
