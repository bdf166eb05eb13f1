Partial Module AnchorModule2

    Partial Public Class Anchor

        ''' <summary>
        ''' Reads the anchor from a separated text from Start on, as StrutHelpers.Strut.FromString reads
        ''' a strut: one token a value, each ended by Separator, in the order WriteToXML writes them
        ''' (points as three tokens); Start ends past the last token read.
        ''' </summary>
        Public Sub FromString(ByRef Str As String, ByRef Start As Integer, ByVal Separator As String, ByVal FileVersion As Double)
            ' Parsing uses the invariant culture so numbers read back the same on any machine,
            ' matching the invariant-culture writing in WriteToXML.
            Dim inv = Globalization.CultureInfo.InvariantCulture
            Dim text As String = Str
            Dim pos As Integer = Start
            ' NextToken returns the text from pos up to the next Separator and moves pos past that
            ' separator. When no separator follows, IndexOf gives -1 and Substring throws, so
            ' every token, the last included, must end with Separator.
            Dim NextToken = Function() As String
                                Dim ind As Integer = text.IndexOf(Separator, pos)
                                Dim s As String = text.Substring(pos, ind - pos)
                                pos = ind + Separator.Length
                                Return s
                            End Function
            Name = NextToken()
            Tag = NextToken()
            ' Stage flags arrive as one comma-joined token, e.g. "1,0,1" becomes {True, False,
            ' True}; any entry other than "1" reads as False.
            IsActive = NextToken().Split(","c).Select(Function(v) v = "1").ToArray()
            UserActive = Boolean.Parse(NextToken())
            StartConnectionKind = Integer.Parse(NextToken(), inv)
            EndConnectionKind = Integer.Parse(NextToken(), inv)
            StartWalerTag = NextToken()
            EndWalerTag = NextToken()
            StartNodeIndex = Integer.Parse(NextToken(), inv)
            EndNodeIndex = Integer.Parse(NextToken(), inv)
            StartOffset = Double.Parse(NextToken(), inv)
            EndOffset = Double.Parse(NextToken(), inv)
            ' Each point takes three tokens in X, Y, Z order. The values go into the existing
            ' X_START and X_END objects, not into new ones.
            X_START.X = Double.Parse(NextToken(), inv) : X_START.Y = Double.Parse(NextToken(), inv) : X_START.Z = Double.Parse(NextToken(), inv)
            X_END.X = Double.Parse(NextToken(), inv) : X_END.Y = Double.Parse(NextToken(), inv) : X_END.Z = Double.Parse(NextToken(), inv)
            Dim dx As Double = Double.Parse(NextToken(), inv)
            Dim dy As Double = Double.Parse(NextToken(), inv)
            Dim dz As Double = Double.Parse(NextToken(), inv)
            DIR = New SlabReinforcement.SlabPoint(dx, dy, dz)
            angleZ = Double.Parse(NextToken(), inv)
            angleB = Double.Parse(NextToken(), inv)
            Lfree = Double.Parse(NextToken(), inv)
            Lfix = Double.Parse(NextToken(), inv)
            TB_Index = Integer.Parse(NextToken(), inv)
            IsPrestressed = Boolean.Parse(NextToken())
            Prestress = Double.Parse(NextToken(), inv)
            TUNNEL_TAG = NextToken()
            TUNNEL_LINESEGTAG = NextToken()
            TUNNEL_CALCITEM_TAG = NextToken()
            ' Start is handed back past the last separator, so the caller can go on to read the
            ' next item from the same string.
            Start = pos
        End Sub

    End Class

End Module
