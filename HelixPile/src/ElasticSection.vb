''' <summary>
''' Stores the section properties passed to inputElastic and writes them as comma-separated element
''' lines to a file number taken from NumericConstants; the getters return the stored values, so
''' inputElastic must run first or every output is zero.
''' </summary>
Public Class ElasticSection : Inherits Section
    Dim A, Iy, Iz As Single
    Dim sectionId As Single
    Dim J As Single
    Dim E As Single
    Dim G As Single
    Dim v As Single = NumericConstants.GetFloat(39)
    Dim mass As Double

    Public Overrides Sub inputElastic(ID, Area, youngmodulus, Iy, Iz, mass, D, Optional Dy = 0)
        A = Area : Me.mass = mass
        Me.Iy = Iy
        Me.Iz = Iz
        ' The torsional constant scales the larger of the two bending inertias by a fixed factor.
        J = Math.Max(Iy, Iz) * NumericConstants.GetInt(21)
        Me.sectionId = ID
        E = youngmodulus
        ' G is derived from E and v only when inputElastic runs, so later changes to E leave G
        ' unchanged.
        G = E / NumericConstants.GetFloat(2) / (NumericConstants.GetFloat(0) + v)
        Me.DiameterValue = D : Me.Width = D : Me.Height = D
        ' Dy overrides Height only when positive, so the default 0 keeps a D by D section.
        If Dy > 0 Then Height = Dy

    End Sub
    Public Overrides Sub elementRecorder(id, nodei, nodej)
        ' The 2D line writes Iy but not Iz, G or J.
        PrintLine(NumericConstants.GetInt(0), "ele," & id & "," & nodei & "," & nodej & "," & A & "," & E & "," & Iy & "," & " -mass " & mass)

    End Sub
    Public Overrides Sub elementRecorder3D(id, nodei, nodej, geotrid)
        ' Iz is written before Iy here, the reverse of the order they are stored.
        PrintLine(NumericConstants.GetInt(0), "element elasticBeamColumn " & id & "," & nodei & "," & nodej & "," & A & "," & E & "," & G & "," & J & "," & Iz & "," & Iy & "," & geotrid & ",-mass  " & mass)

    End Sub
    Public Overrides Function getIy()
        Return Iy
    End Function
    Public Overrides Function GetIz()
        Return Iz
    End Function
    Public Overrides Function getA()
        Return A
    End Function
    Public Overrides Function getE()
        Return E
    End Function

End Class
