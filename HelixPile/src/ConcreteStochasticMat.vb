''' <summary>
''' Holds a list of concrete materials and seeds it with four defaults. Each material has a mean
''' strength, a deviation and a modulus. The list can be deep-copied, and it is written and read as
''' comma-separated text through file number 1, which the caller must already have open.
''' </summary>
Public Class ConcreteMaterialList
    Public concretes As List(Of HelixPile.ConcreteStochasticMat)

    Sub New()
        concretes = New List(Of ConcreteStochasticMat)
        'default one
        Me.concretes.Add(New ConcreteStochasticMat("C55", 60.0, 1.0, 34_000))
        Me.concretes.Add(New ConcreteStochasticMat("C50", 57.0, 1.0, 34_000))
        Me.concretes.Add(New ConcreteStochasticMat("C45", 54.0, 1.0, 34_000))
        Me.concretes.Add(New ConcreteStochasticMat("C40", 50.0, 1.0, 34_000))
    End Sub

    Function copyMe()
        Dim s As New ConcreteMaterialList
        ' The new list's constructor already added the four defaults, so they are cleared before
        ' the copies go in.
        s.concretes.Clear()
        For i = 0 To Me.concretes.Count - 1
            s.concretes.Add(Me.concretes(i).copyme)
        Next
        Return s
    End Function

    Sub Save()
        PrintLine(1, "!Concrete Material")
        For i = 0 To Me.concretes.Count - 1
            Me.concretes(i).Save()
        Next
        PrintLine(1, "!")
    End Sub

    Sub Load(sr)
        Me.concretes.Clear()
        ' The first line read is discarded, which skips the header line that Save writes before
        ' the entries.
        Dim line As String() = sr.ReadLine.Split(New Char() {" "c, ","c}, StringSplitOptions.RemoveEmptyEntries)
        ' Reading stops at the "!" line that Save writes last; any line other than a Concrete
        ' entry only shows a message and is skipped.
        Do While line(0) <> "End"
            line = sr.ReadLine.Split(New Char() {" "c, ","c}, StringSplitOptions.RemoveEmptyEntries)
            If line(0) = "Concrete" Then
                Dim concrt As New ConcreteStochasticMat
                concrt.Load(line)
                Me.concretes.Add(concrt)
            ElseIf line(0) = "!" Then
                Exit Do
            Else
                MsgBox("Error Concrete Material Load")
            End If
        Loop
    End Sub
End Class


Public Class ConcreteStochasticMat
    Public Name As String
    Public FcMean As Double
    Public FcSTD As Double
    Public PeakStrain As Double = 0.002
    Public E As Double
    Public Density As Double = 24.5
    Sub New()
    End Sub

    Sub New(Name, Fcmean, Fcstd, E)
        Me.Name = Name
        Me.FcMean = Fcmean
        Me.FcSTD = Fcstd
        Me.E = E
    End Sub

    Function copyme()
        Dim s As New ConcreteStochasticMat(Me.Name, Me.FcMean, Me.FcSTD, Me.E)
        Return s
    End Function
    Sub Save()
        PrintLine(1, "Concrete " & Name & "," & FcMean & "," & FcSTD & "," & E)
    End Sub
    ''' <summary>
    ''' Expects the split entry: "Concrete C55,60,1,34000" puts C55, 60, 1 and 34000 at indexes 1 to
    ''' 4, so a name cannot hold a space or comma.
    ''' </summary>
    Sub Load(ByVal words() As Object)
        Me.Name = words(1)
        Me.FcMean = words(2)
        Me.FcSTD = words(3)
        Me.E = words(4)
    End Sub
End Class
