''' <summary>
''' Holds a list of steel materials, starting with one default. Each has yield and ultimate
''' strength, a yield deviation and a modulus. The list can be deep-copied, and it is written and
''' read as text lines through file number 1, with a header line before the entries and a closing
''' line after them.
''' </summary>
Public Class SteelMaterialList
    Public steels As List(Of HelixPile.steelStochasticMat)

    Sub New()
        steels = New List(Of steelStochasticMat)
        'default one
        Me.steels.Add(New steelStochasticMat("Steel", 355.0, 510.0, 500.0, 20.39 * 1000000.0))
    End Sub

    Function copyMe()
        Dim s As New SteelMaterialList
        s.steels.Clear()
        For i = 0 To Me.steels.Count - 1
            s.steels.Add(Me.steels(i).copyme)
        Next
        Return s
    End Function

    Sub Save()
        PrintLine(1, "!Steel Material")
        For i = 0 To Me.steels.Count - 1
            Me.steels(i).Save()
        Next
        PrintLine(1, "!")
    End Sub
    Sub Load(sr)
        Me.steels.Clear()
        ' The first line read, the header from Save, is dropped; after that only Steel entries are
        ' taken, and loading ends at a line starting with End.
        Dim line As String() = sr.ReadLine.Split(New Char() {" "c, ","c}, StringSplitOptions.RemoveEmptyEntries)
        Do While line(0) <> "End"
            line = sr.ReadLine.Split(New Char() {" "c, ","c}, StringSplitOptions.RemoveEmptyEntries)
            If line(0) = "Steel" Then
                Dim stel As New steelStochasticMat
                stel.Load(line)
                Me.steels.Add(stel)
            ElseIf line(0) = "End" Then
                Exit Do
            Else
                MsgBox("Error Steel Material Load")
            End If
        Loop
    End Sub
End Class

Public Class steelStochasticMat
    Public Name As String
    Public FyMean As Double
    Public FuMean As Double
    Public FySTD As Double
    Public E As Double
    Sub New()
    End Sub
    Sub New(Name, Fymean, Fumean, Fystd, E)
        Me.Name = Name
        Me.FyMean = Fymean
        Me.FuMean = Fumean
        Me.FySTD = Fystd
        Me.E = E
    End Sub
    Function copyme()
        Dim s As New steelStochasticMat(Me.Name, Me.FyMean, Me.FuMean, Me.FySTD, Me.E)
        Return s
    End Function
    Sub Save()
        ' The written order puts the deviation before the ultimate mean, unlike the constructor's
        ' order; Load reads the fields back in this same order.
        PrintLine(1, "Steel " & Name & "," & FyMean & "," & FySTD & "," & FuMean & "," & E)
    End Sub
    Sub Load(ByVal words() As Object)
        Me.Name = words(1)
        Me.FyMean = words(2)
        Me.FySTD = words(3)
        Me.FuMean = words(4)
        Me.E = words(5)
    End Sub
End Class
