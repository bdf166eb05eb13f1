''' <summary>
''' Holds a piezometer installation and its ordered layers in memory, and moves them to and from XML
''' and between instances. WriteToXML emits a PiezometerInstall element whose layers become Pointw
''' children. ReadXML walks the child nodes of such an element and rebuilds each Pointw through
''' PiezometerLayer.ReadXML. Copy and Clone make new layer objects, so edits to a copy's layers
''' leave the source alone, and database IDs are carried across only on request.
''' </summary>
Module PiezometerFormats
    Public Class PiezometerInstall
        ''' <summary>
        ''' Stays -1 until read from XML or copied with CopyDBids True; Copy with CopyDBids False
        ''' leaves the target's own value unchanged.
        ''' </summary>
        Public DatabaseID As Integer = -1
        Public Name As String
        Public Layers As New List(Of PiezometerLayer)


        Public HasGeoRef As Boolean
        Public Latitude As Double
        Public Longitude As Double
        Public Elevation As Double
        Public LocalEasting As Double
        Public LocalNorthing As Double


        ''' <summary>
        ''' p is ByRef, so a Nothing target is replaced by a new instance that the caller receives.
        ''' The target's layers are cleared and refilled with clones, which drops any layers it
        ''' held, and Name is overwritten even when it is Nothing.
        ''' </summary>
        Public Sub Copy(ByRef p As PiezometerInstall, ByRef CopyDBids As Boolean)

            If p Is Nothing Then
                p = New PiezometerInstall
            End If

            If CopyDBids Then
                p.DatabaseID = DatabaseID
            End If

            p.Name = Name

            p.Layers.Clear()
            For Each pp As PiezometerLayer In Layers
                Dim new_pp As New PiezometerLayer
                new_pp = pp.Clone(CopyDBids)
                p.Layers.Add(new_pp)
            Next

        End Sub
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement("PiezometerInstall")
            w.WriteStartAttribute("ID", ID)
            w.WriteElementString("DatabaseID", DatabaseID)
            w.WriteElementString("NAME", Name)
            ' The ID counter starts at -1 and advances by GetInt(0) before each layer, so the
            ' first layer gets -1 plus that step and each later layer one more step. The Integer
            ' is converted to the String ID parameter.
            Dim a As Integer = -1
            For Each pp As PiezometerLayer In Layers
                a += BinaryResources.GetInt(0)
                pp.WriteToXML(w, a)
            Next
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Expects the child nodes of a PiezometerInstall element. Layers are cleared first, so
        ''' rereading replaces the list rather than appending to it. DatabaseID and Name keep their
        ''' old values when their elements are absent, and DatabaseID text that is not an integer
        ''' throws in the implicit conversion.
        ''' </summary>
        Public Sub ReadXML(ByRef a As System.Xml.XmlNodeList)
            Layers.Clear()
            For Each i As Xml.XmlNode In a
                Select Case i.LocalName
                    Case "DatabaseID"
                        DatabaseID = i.InnerText
                    Case "NAME"
                        Me.Name = i.InnerText
                    ' Matches the element name that PiezometerLayer.WriteToXML emits; layers are
                    ' appended in document order.
                    Case "Pointw"
                        Dim new_point As New PiezometerLayer
                        new_point.ReadXML(i.ChildNodes)
                        Layers.Add(new_point)
                End Select
            Next
        End Sub

    End Class
    Public Class PiezometerLayer
        Public DatabaseID As Integer = -1
        Public Name As String
        Public StartDepth As Double
        Public EndDepth As Double
        Public TYPE As Integer
        ''' <summary>
        ''' Offset, Note, DepthShowNote and DepthToPointArrow are untyped Object fields. They stay
        ''' Nothing until set, and after ReadXML they hold the element text as a String.
        ''' </summary>
        Public Offset
        Public Note
        Public DepthShowNote
        Public DepthToPointArrow
        Sub New()
        End Sub

        Public Const TypeCode0 = 0
        Public Const TypeCode1 = 1
        Public Const TypeCode2 = 2
        Public Const TypeCode3 = 3
        Public Const TypeCode4 = 4
        Public Const TypeCode5 = 5
        Public Const TypeCode6 = 6
        Public Const TypeCode7 = 7
        Public Const TypeCode8 = 8
        Public Const TypeCode9 = 9
        Public Const TypeCode10 = 10

        ''' <summary>
        ''' When a is False the clone keeps DatabaseID -1; every other field is copied by
        ''' assignment.
        ''' </summary>
        Public Function Clone(ByVal a As Boolean) As PiezometerLayer
            Dim New_pivot As New PiezometerLayer
            If a = True Then
                New_pivot.DatabaseID = DatabaseID
            End If

            New_pivot.Name = Name
            New_pivot.EndDepth = EndDepth
            New_pivot.DepthShowNote = DepthShowNote
            New_pivot.StartDepth = StartDepth
            New_pivot.TYPE = TYPE
            New_pivot.Offset = Offset
            New_pivot.Note = Note
            New_pivot.DepthToPointArrow = DepthToPointArrow

            Return New_pivot

        End Function
        ''' <summary>
        ''' The four Object fields are written only when they are not Nothing, so rereading leaves
        ''' them Nothing. TYPE travels under the element name TYPECUT.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement("Pointw")


            w.WriteStartAttribute("ID", ID)

            w.WriteElementString("NAME", Name)
            w.WriteElementString("EndDepth", EndDepth)
            w.WriteElementString("StartDepth", StartDepth)
            w.WriteElementString("TYPECUT", TYPE)
            If Offset IsNot Nothing Then
                w.WriteElementString("Offset", Offset)
            End If
            If Note IsNot Nothing Then
                w.WriteElementString("Note", Note)
            End If
            If DepthShowNote IsNot Nothing Then
                w.WriteElementString("DepthShowNote", DepthShowNote)
            End If
            If DepthToPointArrow IsNot Nothing Then
                w.WriteElementString("DepthToPointArrow", DepthToPointArrow)
            End If
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Sets only fields whose elements appear; the rest keep their current values. Numeric
        ''' elements rely on implicit String conversion and throw on non-numeric text.
        ''' </summary>
        Public Sub ReadXML(ByRef a As System.Xml.XmlNodeList)
            For Each i As Xml.XmlNode In a
                Select Case i.LocalName
                    Case "NAME"
                        Me.Name = i.InnerText
                    Case "EndDepth"
                        EndDepth = i.InnerText
                    Case "StartDepth"
                        StartDepth = i.InnerText
                    Case "TYPECUT"
                        TYPE = i.InnerText
                    Case "Offset"
                        Dim Ofsetper = i.InnerText
                        Offset = Ofsetper
                    Case "Note"
                        Note = i.InnerText
                    Case "DepthShowNote"
                        Dim Ofsetper = i.InnerText
                        DepthShowNote = Ofsetper
                    Case "DepthToPointArrow"
                        Dim DepthToPointArrowv = i.InnerText
                        DepthToPointArrow = DepthToPointArrowv
                End Select
            Next

        End Sub

    End Class

End Module
