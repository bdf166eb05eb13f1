' Writes and reads a bent's description and analysis input through VB file numbers: save and
' PierOPTcreateTcl print to file number 1, which the caller must already have opened, while load
' parses a text reader line by line and rebuilds the section evolution through
' modifyPierProperties. getGridValues sweeps mesh and integration counts, scores each pair with
' ObjectiveFunction against the result at 37 by 21, and writes the scores to dataTable.csv. The
' SECOPTgetvalue readers pull result numbers from text files named after the given folder.
Partial Public Class Bent
    Public Sub optimize()
    End Sub
    Public Function getGridValues(url)
        FileOpen(2, url & "\dataTable.csv", OpenMode.Output)
        Dim tar = SECOPTgetAccuracy(url, 37, 21)
        Dim listtar As New List(Of Object)
        For i = 3 To 37
            For j = 2 To 21
                Dim err = ObjectiveFunction(url, i, j, tar)
                ' Each row holds the mesh count, the integration count, then the two error sums,
                ' for example 5,3,0.12,0.04.
                PrintLine(2, (i & "," & j & "," & err(0) & "," & err(1)))
            Next
        Next

        FileClose(2)
        Return listtar

    End Function
    Public Function ObjectiveFunction(url, Nmesh, Nintg, tarVal)

        Dim values = SECOPTgetAccuracy(url, Nmesh, Nintg)

        Dim er1, er2 As Object
        ' Sums the relative errors of the first three values; with a target of 10 and a value of
        ' 9, that term adds 0.1. er2 does the same for values 3 to 5.
        er1 = (
                Math.Abs((tarVal(0) - values(0)) / tarVal(0)) +
                Math.Abs((tarVal(1) - values(1)) / tarVal(1)) +
                Math.Abs((tarVal(2) - values(2)) / tarVal(2))
                )
        er2 = (
                Math.Abs((tarVal(3) - values(3)) / tarVal(3)) +
                Math.Abs((tarVal(4) - values(4)) / tarVal(4)) +
                Math.Abs((tarVal(5) - values(5)) / tarVal(5))
                )

        Return {er1, er2}
    End Function


    Public Function SECOPTgetAccuracy(url, NMesh, Nintg)

    End Function

    Public Sub PierOPTcreateTcl(N, Fx, Fy)
        PrintLine(1, "destroy foldername")
        PrintLine(1, "source ../../Components.tcl")
        PrintLine(1, "disp 4 4 gvrmodetoggle 0")
        PrintLine(1, "disp 4 4 gvgoffset 0 0")
        PrintLine(1, "disp 4 4 gvlinewidth 0")
        PrintLine(1, "")
        PrintLine(1, "disp 4 4 gvframetoggle 3")
        PrintLine(1, "disp 4 4 gvgaxis 1")
        PrintLine(1, "disp 4 4 gvgcube 1")
        PrintLine(1, "disp 4 4 gvdpnode 1")
        PrintLine(1, "")
        PrintLine(1, "AppGeneralModeler rotate y 90")
        ' The load pattern is tagged with the first node's id and applies Fx, Fy and N at that
        ' node, in that order.
        PrintLine(1, "pattern Plain " & Nodes(0).id & " Series")
        PrintLine(1, "{")
        PrintLine(1, "load " & Nodes(0).id & vbTab & Fx & vbTab & Fy & vbTab & N & " }")
        PrintLine(1, "")
        PrintLine(1, "analysis Static")
        PrintLine(1, "test EnergyIncr 1e-3 2000 1")
        ' The 1000 steps of 0.001 run by analyze below take the load factor to 1.0, the full
        ' applied load.
        PrintLine(1, "integrator LoadControl 0.001")
        PrintLine(1, "numberer RCM")
        PrintLine(1, "constraints Transformation")
        PrintLine(1, "system BandGeneral")
        PrintLine(1, "algorithm ModifiedNewton")
        PrintLine(1, "analyze 1000")


    End Sub

    Public Function SECOPTgetvalueT(url)
        ' The folder and file name are joined by plain concatenation, so url must already end with
        ' a path separator.
        Dim Filepath As String = url + "pierdatadispsandT.txt"
        'open the circuit to the stream file
        Dim Reader As New IO.StreamReader(Filepath)
        'define the container for the line
        Dim tarv As New List(Of Double)
        Dim currentline() As String
        ' Four lines are read with the leading "Tx: " label and tabs stripped, but only the first
        ' three values are returned; the fourth is read and dropped.
        For i = 0 To 3
            currentline = Reader.ReadLine().Split({"Tx: ", vbTab}, StringSplitOptions.RemoveEmptyEntries)
            ' Adding the string to a Double list converts it implicitly, so a non-numeric first
            ' token throws.
            tarv.Add(currentline(0))

        Next
        Reader.Close()
        Return ({tarv(0), tarv(1), tarv(2)})
    End Function

    Public Function SECOPTgetvalueDisp(url)
        Dim Filepath As String = url + "pierdatadisps.txt"
        'open the circuit to the stream file
        Dim Reader As New IO.StreamReader(Filepath)
        'define the container for the line

        Dim currentline() As String

        currentline = Reader.ReadLine().Split({" ", vbTab}, StringSplitOptions.RemoveEmptyEntries)
        Reader.Close()

        ' Only the first line is read; its first token is skipped and the next three are returned
        ' as strings.
        Return ({currentline(1), currentline(2), currentline(3)})
    End Function

    Public Sub save()

        'print label 
        PrintLine(1, "setBent " & Me.id)
        'print pier length
        PrintLine(1, "pierLength " & Me.Length)
        'print topwayconnection
        If MonolithicConnection = True Then
            ' A monolithic deck writes only this marker; otherwise the connection object writes
            ' its own lines to the same file.
            PrintLine(1, "monolithicDeck")
        Else
            Me.pierDeckConnection.save()
        End If
        'print the section evolution factors
        If Me.SectionEvolution.sectionIds.Count = 1 Then
            ' One section id means a constant pier; otherwise each section is written with its
            ' start and end location, and an end line closes the block.
            PrintLine(1, "constantPier " & Me.SectionEvolution.sectionIds(0))
        Else
            PrintLine(1, "TaperPier")
            For i = 0 To Me.SectionEvolution.sectionIds.Count - 1
                PrintLine(1, (Me.SectionEvolution.sectionIds(i) & " from " & Me.SectionEvolution.StartLocations(i) & " to " & Me.SectionEvolution.EndLocations(i)))
            Next
            PrintLine(1, "end")
        End If
        'print fixed or pile foundation
        If Me.fixedFoundation = True Then
            ' A foundation that is not fixed writes no line here.
            PrintLine(1, "fixedBottom")
        End If
    End Sub

    ''' <summary>
    ''' Expects the reader to be positioned at the bent's label line, which is read and discarded;
    ''' startpoint must already be set, since its RotationZ is passed to the deck connection.
    ''' </summary>
    Public Sub load(sr, url)

        'read the pile length
        Dim currentline() As String = sr.readline.split({" ", vbTab}, StringSplitOptions.RemoveEmptyEntries)
        currentline = sr.ReadLine.Split({" ", vbTab}, StringSplitOptions.RemoveEmptyEntries)
        Me.Length = currentline(1)
        'read the topway if exists
        currentline = sr.ReadLine.Split({" ", vbTab}, StringSplitOptions.RemoveEmptyEntries)
        ' The keyword is the line's second token; any other value is treated as a continuous
        ' connection, which parses the same token array.
        If currentline(1) = "monolithicDeck" Then
            MonolithicConnection = True
        Else
            'read cap to deck connection type
            MonolithicConnection = False

            pierDeckConnection = New ContineousPierToDeckConnection
            With pierDeckConnection
                .load(currentline, startpoint.RotationZ)
            End With

        End If

        Dim Lis As New List(Of Double)
        Dim Lfs As New List(Of Double)
        Dim secIDs As New List(Of Integer)
        currentline = sr.ReadLine.Split({" ", vbTab}, StringSplitOptions.RemoveEmptyEntries)


        'read the pier variability
        If currentline(0) = "constantPier" Then
            secIDs.Add(currentline(1))
            ' A constant pier spans from -Length to 0, so the length passed on is unchanged:
            ' Length 8 gives -8 to 0, and |0 - (-8)| = 8.
            Lis.Add(-Length)
            Lfs.Add(0.0)
            Dim pierSectionEvolution = New PierSectionEvolution(secIDs, Lis, Lfs)
            Call modifyPierProperties(pierSectionEvolution, Math.Abs(Lfs(0) - Lis(0)))

        ElseIf currentline(0) = "TaperPier" Then
            ' Each row is a section id, a start and an end, read until an end line; the end line
            ' itself is not stored.
            Do Until currentline(0) = "end"
                currentline = sr.ReadLine.Split({" ", vbTab}, StringSplitOptions.RemoveEmptyEntries)
                If currentline(0) = "end" Then Exit Do
                secIDs.Add(currentline(0))
                Lis.Add(currentline(1))
                Lfs.Add(currentline(2))
            Loop
            Dim pierSectionEvolution = New PierSectionEvolution(secIDs, Lis, Lfs)
            ' The pier length comes from the first row only: a first row of 3, -12, -5 gives 7,
            ' whatever the later rows span. A taper block with no rows makes Lfs(0) throw, and any
            ' keyword other than these two leaves the section evolution as it was.
            Call modifyPierProperties(pierSectionEvolution, Math.Abs(Lfs(0) - Lis(0)))

        End If

        currentline = sr.ReadLine.Split({" ", vbTab}, StringSplitOptions.RemoveEmptyEntries)

        'read the foundation if it exists
        If currentline(1) = "fixedBottom" Then 'fixed foundation in case of none
            fixedFoundation = True
        ElseIf currentline(1) = "fixedBottomPile" Then
            fixedFoundation = False
            foundation = New surfaceFoundation
            ' The foundation file lives in a pier folder beside the url's folder, under the name
            ' given as the line's third token.
            Dim filepath = IO.Directory.GetParent(url).FullName + "\pier\" + currentline(2)
            With foundation
                Call .Load(filepath)
            End With
        ElseIf currentline(1) = "fixedBottomShell" Then
        End If
    End Sub

End Class
