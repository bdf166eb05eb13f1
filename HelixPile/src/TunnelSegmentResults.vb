''' <summary>
''' Class holding tunnel results in segment of lining
''' </summary>
Public Class TunnelSegmentResults
    Private Const ID_ATRIBUTE As String = "ID" ' the id attribute, named as the other XML writers name it
    Public sectionId As Integer
    ''' <summary>
    ''' coordinates X,Y 
    ''' </summary>
    Public x() As Double
    Public y() As Double

    ''' <summary>
    ''' The two-dimensional result arrays are indexed (node, stage). After
    ''' RedimTunnelResults(nstages, npoints), the first index runs 0..npoints and the second
    ''' 0..nstages. Per the class's own amplify method, M, N and Q are moment, axial force and
    ''' shear, each with an i and a j value per row.
    ''' </summary>
    Public Mi(,) As Double
    Public Mj(,) As Double
    Public Ni(,) As Double
    Public Nj(,) As Double
    Public Qi(,) As Double
    Public Qj(,) As Double
    Public dx(,) As Double
    Public dy(,) As Double
    Public crackWidth(,) As Double
    Public McapL(,) As Double
    Public McapR(,) As Double
    Public VcapTOP(,) As Double
    Public VcapBOT(,) As Double
    Public Pcap(,) As Double
    Public StressCheck(,) As Double
    Public StressCheckP(,) As Double
    Public StressCheckM(,) As Double
    Public StressCheckV(,) As Double
    ''' <summary>
    ''' The one-dimensional arrays such as these are indexed by stage only.
    ''' </summary>
    Public StressCheckMaxMST() As Double
    Public StressCheckMaxPST() As Double
    Public StressCheckMaxV() As Double
    Public ReactionPer(,) As Double
    Public Reactionshear(,) As Double
    Public Mmax() As Double
    Public Mmin() As Double
    Public Dxmax() As Double
    Public dxmin() As Double
    Public Qmax() As Double
    Public Qmin() As Double
    Public Nmax() As Double
    Public Nmin() As Double

    Public Dymax() As Double
    Public dymin() As Double

    Public crackEXT() As Double
    Public crackINT() As Double


    ''' <summary>
    ''' Also indexed by stage. The one-argument RedimTunnelResults reads its upper bound to find the
    ''' number of stages.
    ''' </summary>
    Public IsActive() As Boolean
    Public ResultsExist() As Boolean
    Public TlossFire() As Double

    Public StressCheckMax As Double
    ''' <summary>
    ''' surface loading in the point Qx (qx) horizontal 
    ''' </summary>
    Public qx(,) As Double
    Public qy(,) As Double

    Public Water(,) As Double

    Public sh(,) As Double
    Public sv(,) As Double
    Public sr(,) As Double

    ''' <summary>
    ''' Copies node coordinates into x and y, which must already be allocated with an upper bound of
    ''' at least Nv.Count − 1. Entries beyond the list's count keep their previous values.
    ''' </summary>
    Sub addXYcoordinates(ByRef Nv As List(Of MeshNode))
        For i = 0 To Nv.Count - 1
            Me.x(i) = Nv(i).x
            Me.y(i) = Nv(i).y
        Next
    End Sub

    ''' <summary>
    ''' redim tunnel results arrays nstages = nuber of excavation/support stages to be analysed and npoints = number of nodes in mesh
    ''' </summary>
    ''' <param name="nstages">number of excaration/support stage to be analyzed</param>
    ''' <param name="npoints">number of nodes in mesh</param>
    Sub RedimTunnelResults(ByRef nstages As Integer, ByRef npoints As Integer)
        ' ReDim sets the upper bound, not the count, so npoints = 36 gives 37 entries (0..36).
        ' Without Preserve, every array reallocated here loses its earlier contents.
        ReDim x(npoints)
        ReDim y(npoints)

        ReDim Mi(npoints, nstages)
        ReDim Mj(npoints, nstages)

        ReDim Ni(npoints, nstages)
        ReDim Nj(npoints, nstages)

        ReDim Qi(npoints, nstages)
        ReDim Qj(npoints, nstages)
        ReDim dx(npoints, nstages)
        ReDim dy(npoints, nstages)

        ReDim McapL(npoints, nstages)
        ReDim McapR(npoints, nstages)

        ReDim VcapTOP(npoints, nstages)
        ReDim VcapBOT(npoints, nstages)
        ReDim Pcap(npoints, nstages)


        ReDim sh(npoints, nstages)
        ReDim sv(npoints, nstages)
        ReDim sr(npoints, nstages)
        ReDim Water(npoints, nstages)

        ReDim StressCheck(npoints, nstages)
        ReDim StressCheckP(npoints, nstages)
        ReDim StressCheckM(npoints, nstages)
        ReDim StressCheckV(npoints, nstages)
        ReDim StressCheckMaxMST(nstages)
        ReDim StressCheckMaxV(nstages)
        ReDim StressCheckMaxPST(nstages)
        ReDim crackWidth(npoints, nstages)


        ' This overload allocates the per-stage flags and min/max arrays. qx, qy and TlossFire are
        ' allocated only by the one-argument overload.
        ReDim IsActive(nstages)
        ReDim ResultsExist(nstages)
        ReDim Mmax(nstages)
        ReDim Mmin(nstages)
        ReDim Qmax(nstages)
        ReDim Qmin(nstages)
        ReDim Nmax(nstages)
        ReDim Nmin(nstages)
        ReDim Dxmax(nstages)
        ReDim dxmin(nstages)
        ReDim Dymax(nstages)
        ReDim dymin(nstages)
        ReDim crackEXT(nstages)
        ReDim crackINT(nstages)
    End Sub


    ''' <summary>
    ''' Recomputes the stored extremes for one stage column by scanning every row. M, N and Q
    ''' combine their i and j arrays, while dx and dy are scanned on their own. stg must lie within
    ''' the stage bound given to RedimTunnelResults.
    ''' </summary>
    Sub calculateMinMax(ByVal stg As Integer)


        ' The maxima are seeded at −1e6 and the minima at +1e6. If every value in a column lies
        ' below −1e6, the maximum stays at −1e6 (and likewise for the minima above +1e6).
        Dxmax(stg) = -1000000.0F
        Dymax(stg) = -1000000.0F
        Mmax(stg) = -1000000.0F
        Nmax(stg) = -1000000.0F
        Qmax(stg) = -1000000.0F
        dxmin(stg) = 1000000.0F
        dymin(stg) = 1000000.0F
        Mmin(stg) = 1000000.0F
        Nmin(stg) = 1000000.0F
        Qmin(stg) = 1000000.0F


        ' The crack extremes are set to −8 here, and none of the loops below change them.
        crackEXT(stg) = -8
        crackINT(stg) = -8


        ' For example, if Mi in the column is {2, −5} and Mj is {3, 1}, then Mmax = 3 and Mmin =
        ' −5.
        For i = 0 To Mi.GetUpperBound(0)
            Mmax(stg) = Math.Max(Mmax(stg), Mi(i, stg))
            Mmin(stg) = Math.Min(Mmin(stg), Mi(i, stg))
            Mmax(stg) = Math.Max(Mmax(stg), Mj(i, stg))
            Mmin(stg) = Math.Min(Mmin(stg), Mj(i, stg))
        Next

        For i = 0 To Ni.GetUpperBound(0)
            Nmax(stg) = Math.Max(Nmax(stg), ni(i, stg))
            Nmin(stg) = Math.Min(Nmin(stg), ni(i, stg))
            Nmax(stg) = Math.Max(Nmax(stg), nj(i, stg))
            Nmin(stg) = Math.Min(Nmin(stg), nj(i, stg))

        Next

        For i = 0 To Qi.GetUpperBound(0)
            Qmax(stg) = Math.Max(Qmax(stg), qi(i, stg))
            Qmin(stg) = Math.Min(Qmin(stg), qi(i, stg))
            Qmax(stg) = Math.Max(Qmax(stg), qj(i, stg))
            Qmin(stg) = Math.Min(Qmin(stg), qj(i, stg))
        Next

        For i = 0 To Me.dx.GetUpperBound(0)
            Dxmax(stg) = Math.Max(Dxmax(stg), Me.dx(i, stg))
            dxmin(stg) = Math.Min(dxmin(stg), Me.dx(i, stg))
        Next

        For i = 0 To Me.dy.GetUpperBound(0)
            Dymax(stg) = Math.Max(Dymax(stg), Me.dy(i, stg))
            dymin(stg) = Math.Min(dymin(stg), Me.dy(i, stg))
        Next

    End Sub

    ''' <summary>
    ''' redim tunnel results arrays nstages = nuber of excavation/support stages to be analysed and npoints = number of nodes in mesh
    ''' </summary>
    ''' <param name="npoints">number of nodes in mesh</param>
    Sub RedimTunnelResults(ByRef npoints As Integer)
        ' Reallocates the node-by-stage arrays for a new node count and keeps the stage count
        ' already implied by IsActive. IsActive must therefore be allocated first, by the
        ' two-argument overload or by ReadXML. All arrays reallocated here are cleared.
        ReDim x(npoints)
        ReDim y(npoints)

        ' This is an upper bound, so with IsActive sized 0..4 the stage dimension is also 0..4.
        Dim nstages As Integer = Me.IsActive.GetUpperBound(0)

        ReDim Mi(npoints, nstages)
        ReDim Ni(npoints, nstages)
        ReDim Qi(npoints, nstages)


        ReDim Mj(npoints, nstages)
        ReDim Nj(npoints, nstages)
        ReDim Qj(npoints, nstages)
        ReDim dx(npoints, nstages)
        ReDim dy(npoints, nstages)

        ReDim McapL(npoints, nstages)
        ReDim McapR(npoints, nstages)

        ReDim VcapTOP(npoints, nstages)
        ReDim VcapBOT(npoints, nstages)
        ReDim Pcap(npoints, nstages)

        ReDim qx(npoints, nstages)
        ReDim qy(npoints, nstages)
        ReDim sh(npoints, nstages)
        ReDim sv(npoints, nstages)
        ReDim sr(npoints, nstages)
        ReDim Water(npoints, nstages)

        ReDim StressCheck(npoints, nstages)
        ReDim StressCheckP(npoints, nstages)
        ReDim StressCheckM(npoints, nstages)
        ReDim StressCheckV(npoints, nstages)
        ReDim StressCheckMaxMST(nstages)
        ReDim StressCheckMaxV(nstages)
        ReDim StressCheckMaxPST(nstages)
        ReDim crackWidth(npoints, nstages)

        ReDim TlossFire(nstages)

    End Sub

    ''' <summary>
    ''' Returns the dx range of one stage through the ByRef arguments, without touching the stored
    ''' Dxmax or dxmin. The seeds are ±1e6, as in calculateMinMax.
    ''' </summary>
    Sub ReturnMaxMinDX(ByRef stg As Integer, ByRef dxmin As Double, ByRef dxmax As Double)

        dxmin = 1000000
        dxmax = -1000000

        For i = 0 To Me.dx.GetUpperBound(0)
            dxmin = Math.Min(dxmin, Me.dx(i, stg))
            dxmax = Math.Max(dxmax, Me.dx(i, stg))
        Next

    End Sub

    ''' <summary>
    ''' Same as ReturnMaxMinDX, but scans dy.
    ''' </summary>
    Sub ReturnMaxMinDZ(ByRef stg As Integer, ByRef dxmin As Double, ByRef dxmax As Double)

        dxmin = 1000000
        dxmax = -1000000

        For i = 0 To Me.dy.GetUpperBound(0)
            dxmin = Math.Min(dxmin, Me.dy(i, stg))
            dxmax = Math.Max(dxmax, Me.dy(i, stg))
        Next

    End Sub

    ''' <summary>
    ''' Returns one combined range over both Mi and Mj for the stage.
    ''' </summary>
    Sub ReturnMaxMinMoment(ByRef stg As Integer, ByRef dxmin As Double, ByRef dxmax As Double)

        dxmin = 1000000
        dxmax = -1000000

        For i = 0 To Mi.GetUpperBound(0)
            dxmin = Math.Min(dxmin, Mi(i, stg))
            dxmax = Math.Max(dxmax, Mi(i, stg))
        Next

        For i = 0 To Mj.GetUpperBound(0)
            dxmin = Math.Min(dxmin, Mj(i, stg))
            dxmax = Math.Max(dxmax, Mj(i, stg))
        Next
    End Sub

    ''' <summary>
    ''' Combines qx and qy into a single range, so the result covers both load directions. qy has
    ''' the same shape as qx because both are allocated together.
    ''' </summary>
    Sub ReturnMaxMinSurcharge(ByRef stg As Integer, ByRef dxmin As Double, ByRef dxmax As Double)

        dxmin = 1000000
        dxmax = -1000000

        For i = 0 To qx.GetUpperBound(0)
            dxmin = Math.Min(dxmin, qx(i, stg))
            dxmax = Math.Max(dxmax, qx(i, stg))
            dxmin = Math.Min(dxmin, qy(i, stg))
            dxmax = Math.Max(dxmax, qy(i, stg))
        Next

    End Sub


    ''' <summary>
    ''' Returns one combined range over Qi and Qj for the stage.
    ''' </summary>
    Sub ReturnMaxMinShear(ByRef stg As Integer, ByRef dxmin As Double, ByRef dxmax As Double)

        dxmin = 1000000
        dxmax = -1000000

        For i = 0 To Qi.GetUpperBound(0)
            dxmin = Math.Min(dxmin, Qi(i, stg))
            dxmax = Math.Max(dxmax, Qi(i, stg))
        Next

        For i = 0 To Qj.GetUpperBound(0)
            dxmin = Math.Min(dxmin, Qj(i, stg))
            dxmax = Math.Max(dxmax, Qj(i, stg))
        Next
    End Sub

    ''' <summary>
    ''' Returns one combined range over Ni and Nj for the stage.
    ''' </summary>
    Sub ReturnMaxMinAxial(ByRef stg As Integer, ByRef dxmin As Double, ByRef dxmax As Double)
        dxmin = 1000000
        dxmax = -1000000

        For i = 0 To Ni.GetUpperBound(0)
            dxmin = Math.Min(dxmin, Ni(i, stg))
            dxmax = Math.Max(dxmax, Ni(i, stg))
        Next

        For i = 0 To Nj.GetUpperBound(0)
            dxmin = Math.Min(dxmin, Nj(i, stg))
            dxmax = Math.Max(dxmax, Nj(i, stg))
        Next
    End Sub

    ''' <summary>
    ''' Smooths, in place and for every stage, the N and M values so that the i and j values at the
    ''' same row agree. Shear is left unchanged. Because it alters the stored values,
    ''' calculateMinMax gives different extremes depending on whether it runs before or after this.
    ''' </summary>
    Sub SmoothStressRing()
        Dim ss As Double
        For ii = 0 To Ni.GetUpperBound(1)

            ' Interior rows take the mean of their own i and j values: for Ni = 8 and Nj = 12 both
            ' become 10.
            For i = 1 To (Ni.GetUpperBound(0) - 1)
                ss = (ni(i, ii) + nj(i, ii)) / 2
                ni(i, ii) = ss
                nj(i, ii) = ss
                ss = (Mi(i, ii) + Mj(i, ii)) / 2
                Mi(i, ii) = ss
                Mj(i, ii) = ss
            Next

            ' The first and last rows are joined as the same point of a closed ring. The mean of
            ' ni(0) and nj(last) is written to all four end entries: for 10 and 14, all four
            ' become 12.
            ss = (ni(0, ii) + nj(ni.GetUpperBound(0), ii)) / 2
            ni(0, ii) = ss
            ni(ni.GetUpperBound(0), ii) = ss

            nj(0, ii) = ss
            nj(ni.GetUpperBound(0), ii) = ss

            ss = (Mi(0, ii) + Mj(Mi.GetUpperBound(0), ii)) / 2
            Mi(0, ii) = ss
            Mi(ni.GetUpperBound(0), ii) = ss
            Mj(0, ii) = ss
            Mj(ni.GetUpperBound(0), ii) = ss


        Next

    End Sub

    ''' <summary>
    ''' XML write results list
    ''' </summary>
    ''' <param name="w">XmlWriter</param>
    ''' <param name="ID">ID of object as array</param>
    ''' <param name="L">List</param>
    ''' <param name="GENNAME">Element Name</param>
    Public Shared Sub WriteXMLlist(ByRef w As Xml.XmlWriter, ByRef ID As String, ByRef L As List(Of TunnelSegmentResults),
                                   Optional ByRef GENNAME As String = "TunnelSegmentResult")
        ' Writes one wrapper element named GENNAME with an ID attribute, containing one child per
        ' list item. The default wrapper name equals the item name used by WriteToXML.
        Dim i As Integer
        'Write starting element
        w.WriteStartElement(GENNAME)
        w.WriteAttributeString(ID_ATRIBUTE, ID)

        ' Starting at −1 makes the first item's ID "0", then "1", and so on. ReadXMLlist does not
        ' read these IDs back and rebuilds the list in node order.
        i = -1 'cause it starts with adding
        For Each SectRes As TunnelSegmentResults In L
            i += 1
            SectRes.WriteToXML(w, i)
        Next

        w.WriteEndElement()
    End Sub


    ''' <summary>
    ''' TunnelReadXMLList
    ''' </summary>
    ''' <param name="wn">XmlNodeList</param>
    ''' <param name="L">List of TunnelSegmentResults</param>
    Public Shared Sub ReadXMLlist(ByRef wn As Xml.XmlNodeList,
                                  ByRef L As List(Of TunnelSegmentResults))
        ' Always replaces L with a new list, even when no node matches. Only nodes named
        ' "TunnelSegmentResult" become items, so the caller passes the wrapper's children, not the
        ' wrapper itself.
        Dim SectRes As TunnelSegmentResults
        L = New List(Of TunnelSegmentResults)
        For Each node As Xml.XmlNode In wn
            Select Case node.LocalName
                Case "TunnelSegmentResult"
                    SectRes = New TunnelSegmentResults
                    Call SectRes.ReadXML(node.ChildNodes)
                    L.Add(SectRes)
            End Select
        Next

    End Sub


    ''' <summary>
    ''' XML write segment results
    ''' </summary>
    ''' <param name="w">XmlWriter</param>
    ''' <param name="ID">ID of object as array</param>
    ''' <param name="GENNAME">Element Name</param>
    Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "TunnelSegmentResult")
        ' Writes one item element, with an ID attribute, whose children are the named arrays
        ' below. Only these arrays are stored. qx, qy, sh, sv, sr and Water are not, so a reloaded
        ' object leaves them as Nothing.
        w.WriteStartElement(GENNAME)
        w.WriteAttributeString(ID_ATRIBUTE, ID)

        ' An exception from any write is swallowed, and WriteEndElement still runs. The element
        ' then closes holding only the children written before the failure.
        Try
            Call XmlStore.WriteDoubleArrayToXM(w, "X", Me.x, "double")
            Call XmlStore.WriteDoubleArrayToXM(w, "Y", Me.y, "double")


            Call XmlStore.WriteDouble2ArrayToXML(w, "Mi", Me.Mi, "double")
            Call XmlStore.WriteDouble2ArrayToXML(w, "Mj", Me.Mj, "double")

            Call XmlStore.WriteDouble2ArrayToXML(w, "Ni", Me.Ni, "double")
            Call XmlStore.WriteDouble2ArrayToXML(w, "Nj", Me.Nj, "double")
            Call XmlStore.WriteDouble2ArrayToXML(w, "Qi", Me.Qi, "double")
            Call XmlStore.WriteDouble2ArrayToXML(w, "Qj", Me.Qj, "double")

            Call XmlStore.WriteDouble2ArrayToXML(w, "dx", Me.dx, "double")
            Call XmlStore.WriteDouble2ArrayToXML(w, "dy", Me.dy, "double")
            Call XmlStore.WriteDouble2ArrayToXML(w, "crackWidth", Me.crackWidth, "double")


            Call XmlStore.WriteDouble2ArrayToXML(w, "McapL", Me.McapL, "double")
            Call XmlStore.WriteDouble2ArrayToXML(w, "McapR", Me.McapR, "double")

            Call XmlStore.WriteDouble2ArrayToXML(w, "VcapTOP", Me.VcapTOP, "double")
            Call XmlStore.WriteDouble2ArrayToXML(w, "VcapBOT", Me.VcapBOT, "double")
            Call XmlStore.WriteDouble2ArrayToXML(w, "Pcap", Me.Pcap, "double")

            Call XmlStore.WriteDouble2ArrayToXML(w, "StressCheck", Me.StressCheck, "double")
            Call XmlStore.WriteDouble2ArrayToXML(w, "StressCheckP", Me.StressCheckP, "double")
            Call XmlStore.WriteDouble2ArrayToXML(w, "StressCheckM", Me.StressCheckM, "double")
            Call XmlStore.WriteDouble2ArrayToXML(w, "StressCheckV", Me.StressCheckV, "double")

            Call XmlStore.WriteDoubleArrayToXM(w, "StressCheckMaxMST", Me.StressCheckMaxMST, "double")
            Call XmlStore.WriteDoubleArrayToXM(w, "StressCheckMaxPST", Me.StressCheckMaxPST, "double")
            Call XmlStore.WriteDoubleArrayToXM(w, "StressCheckMaxV", Me.StressCheckMaxV, "double")


            Call XmlStore.WriteDouble2ArrayToXML(w, "ReactionPer", Me.ReactionPer, "double")
            Call XmlStore.WriteDouble2ArrayToXML(w, "Reactionshear", Me.Reactionshear, "double")

            Call XmlStore.WriteDoubleArrayToXM(w, "Mmax", Me.Mmax, "double")
            Call XmlStore.WriteDoubleArrayToXM(w, "Mmin", Me.Mmin, "double")
            Call XmlStore.WriteDoubleArrayToXM(w, "Dxmax", Me.Dxmax, "double")
            Call XmlStore.WriteDoubleArrayToXM(w, "dxmin", Me.dxmin, "double")

            Call XmlStore.WriteDoubleArrayToXM(w, "Qmax", Me.Qmax, "double")
            Call XmlStore.WriteDoubleArrayToXM(w, "Qmin", Me.Qmin, "double")
            Call XmlStore.WriteDoubleArrayToXM(w, "Nmax", Me.Nmax, "double")
            Call XmlStore.WriteDoubleArrayToXM(w, "Nmin", Me.Nmin, "double")


            Call XmlStore.WriteDoubleArrayToXM(w, "Dymax", Me.Dymax, "double")
            Call XmlStore.WriteDoubleArrayToXM(w, "dymin", Me.dymin, "double")

            Call XmlStore.WriteDoubleArrayToXM(w, "crackEXT", Me.crackEXT, "double")
            Call XmlStore.WriteDoubleArrayToXM(w, "crackINT", Me.crackINT, "double")

            Call XmlStore.WriteBooleanArrayToXM(w, "IsActive", Me.IsActive, "boolean")
            Call XmlStore.WriteBooleanArrayToXM(w, "ResultsExist", Me.ResultsExist, "boolean")
            w.WriteElementString("StressCheckMax", Me.StressCheckMax)


            Call XmlStore.WriteDoubleArrayToXM(w, "TlossFire", Me.TlossFire, "double")

        Catch exp As Exception

        End Try

        w.WriteEndElement()

    End Sub

    ''' <summary>
    ''' XML read segment results
    ''' </summary>
    ''' <param name="wn">XmlNode</param>
    Public Sub ReadXML(ByRef wn As Xml.XmlNodeList)
        ' Each child is matched by name, so the order of the children does not matter and unknown
        ' names are ignored. One-dimensional arrays are read from the node itself and
        ' two-dimensional ones from its children, matching how WriteToXML stored them.
        For Each nd As Xml.XmlNode In wn
            Select Case nd.LocalName

                Case "X"
                    Call XmlStore.ReadDoubleArrayFromXML(nd, Me.x)
                Case "Y"
                    Call XmlStore.ReadDoubleArrayFromXML(nd, Me.y)

                Case "Mi"
                    Call XmlStore.ReadDouble2ArrayXML(nd.ChildNodes, Me.Mi)
                Case "Mj"
                    Call XmlStore.ReadDouble2ArrayXML(nd.ChildNodes, Me.Mj)

                Case "Ni"
                    Call XmlStore.ReadDouble2ArrayXML(nd.ChildNodes, Me.Ni)
                Case "Nj"
                    Call XmlStore.ReadDouble2ArrayXML(nd.ChildNodes, Me.Nj)
                Case "Qi"
                    Call XmlStore.ReadDouble2ArrayXML(nd.ChildNodes, Me.Qi)
                Case "Qj"
                    Call XmlStore.ReadDouble2ArrayXML(nd.ChildNodes, Me.Qj)

                Case "dx"
                    Call XmlStore.ReadDouble2ArrayXML(nd.ChildNodes, Me.dx)
                Case "dy"
                    Call XmlStore.ReadDouble2ArrayXML(nd.ChildNodes, Me.dy)
                Case "crackWidth"
                    Call XmlStore.ReadDouble2ArrayXML(nd.ChildNodes, Me.crackWidth)

                Case "McapL"
                    Call XmlStore.ReadDouble2ArrayXML(nd.ChildNodes, Me.McapL)
                Case "McapR"
                    Call XmlStore.ReadDouble2ArrayXML(nd.ChildNodes, Me.McapR)

                Case "VcapTOP"
                    Call XmlStore.ReadDouble2ArrayXML(nd.ChildNodes, Me.VcapTOP)
                Case "VcapBOT"
                    Call XmlStore.ReadDouble2ArrayXML(nd.ChildNodes, Me.VcapBOT)
                Case "Pcap"
                    Call XmlStore.ReadDouble2ArrayXML(nd.ChildNodes, Me.Pcap)


                Case "StressCheck"
                    Call XmlStore.ReadDouble2ArrayXML(nd.ChildNodes, Me.StressCheck)
                Case "StressCheckP"
                    Call XmlStore.ReadDouble2ArrayXML(nd.ChildNodes, Me.StressCheckP)
                Case "StressCheckM"
                    Call XmlStore.ReadDouble2ArrayXML(nd.ChildNodes, Me.StressCheckM)
                Case "StressCheckV"
                    Call XmlStore.ReadDouble2ArrayXML(nd.ChildNodes, Me.StressCheckV)
                Case "ReactionPer"
                    Call XmlStore.ReadDouble2ArrayXML(nd.ChildNodes, Me.ReactionPer)
                Case "Reactionshear"
                    Call XmlStore.ReadDouble2ArrayXML(nd.ChildNodes, Me.Reactionshear)

                Case "StressCheckMaxMST"
                    Call XmlStore.ReadDoubleArrayFromXML(nd, Me.StressCheckMaxMST)

                Case "StressCheckMaxPST"
                    Call XmlStore.ReadDoubleArrayFromXML(nd, Me.StressCheckMaxPST)
                Case "StressCheckMaxV"
                    Call XmlStore.ReadDoubleArrayFromXML(nd, Me.StressCheckMaxV)

                Case "Mmax"
                    Call XmlStore.ReadDoubleArrayFromXML(nd, Me.Mmax)
                Case "Mmin"
                    Call XmlStore.ReadDoubleArrayFromXML(nd, Me.Mmin)
                Case "Dxmax"
                    Call XmlStore.ReadDoubleArrayFromXML(nd, Me.Dxmax)
                Case "dxmin"
                    Call XmlStore.ReadDoubleArrayFromXML(nd, Me.dxmin)

                Case "Qmax"
                    Call XmlStore.ReadDoubleArrayFromXML(nd, Me.Qmax)
                Case "Qmin"
                    Call XmlStore.ReadDoubleArrayFromXML(nd, Me.Qmin)
                Case "Nmax"
                    Call XmlStore.ReadDoubleArrayFromXML(nd, Me.Nmax)
                Case "Nmin"
                    Call XmlStore.ReadDoubleArrayFromXML(nd, Me.Nmin)

                Case "Dymax"
                    Call XmlStore.ReadDoubleArrayFromXML(nd, Me.Dymax)
                Case "dymin"
                    Call XmlStore.ReadDoubleArrayFromXML(nd, Me.dymin)

                Case "crackEXT"
                    Call XmlStore.ReadDoubleArrayFromXML(nd, Me.crackEXT)
                Case "crackINT"
                    Call XmlStore.ReadDoubleArrayFromXML(nd, Me.crackINT)


                Case "IsActive"
                    Call XmlStore.ReadBooleanArrayFromXML(nd, Me.IsActive)
                Case "ResultsExist"
                    Call XmlStore.ReadBooleanArrayFromXML(nd, Me.ResultsExist)
                Case "StressCheckMax"
                    ' The text is converted implicitly to Double under Option Strict Off.
                    Me.StressCheckMax = nd.InnerText
                Case "TlossFire"
                    Call XmlStore.ReadDoubleArrayFromXML(nd, Me.TlossFire)
            End Select
        Next

    End Sub

    ''' <summary>
    ''' function to return index of closest node to a given location
    ''' </summary>
    ''' <param name="xINT">X coordinate of interest</param>
    ''' <param name="yINT">Y coordinate of interest</param>
    Function FindClosestNode(ByRef xINT As Double, ByRef yINT As Double) As Integer
        ' Linear scan by Euclidean distance. x must have at least one entry, and y must be as long
        ' as x. With a strict "<", ties keep the lowest index. For nodes (0,0) and (3,4) and query
        ' (2,2): d0 ≈ 2.83 and d1 = √5 ≈ 2.24, so the result is 1.
        Dim indeks As Integer = 0

        Dim dd As Double = Math.Sqrt((x(0) - xINT) ^ 2 + (yINT - y(0)) ^ 2)
        For i = 1 To x.GetUpperBound(0)
            Dim d As Double = Math.Sqrt((x(i) - xINT) ^ 2 + (yINT - y(i)) ^ 2)
            If d < dd Then
                dd = d
                indeks = i
            End If
        Next
        Return indeks
    End Function

    ''' <summary>
    ''' PROC amplified moment, axial force, shear force of section results when load factor (LWSI) is calculated after analysis is performed.
    ''' </summary>
    Public Sub AmplifyMomentShearAxialResults(ByRef MyN As Integer, ByRef LF As Double)
        ' Multiplies the N, M and Q values of stage MyN by LF, so with LF = 1.5 a moment of 10
        ' becomes 15. Calling it twice scales twice. The stored min/max arrays are not updated, so
        ' calculateMinMax is needed afterwards. Any exception is swallowed, leaving the rows
        ' already processed scaled.
        Try

            For i = 0 To Ni.GetUpperBound(0)
                ni(i, MyN) *= LF
                nj(i, MyN) *= LF
                Mi(i, MyN) *= LF
                Mj(i, MyN) *= LF
                Qi(i, MyN) *= LF
                Qj(i, MyN) *= LF
            Next
        Catch ex As Exception

        End Try
    End Sub


End Class
