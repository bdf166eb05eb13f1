Partial Module SteelDesignChecks

    Partial Public Class BeamChecker


        ''' <summary>
        ''' Writes the member's lengths, factors and loads into _doc as label-equals-value rows.
        ''' Lengths and factors are rounded to GetInt(2) digits with the MathSet.Panel unit; loads
        ''' are rounded to MathSet.Style digits with the Material or Packaging unit. When isInverted
        ''' is set, three extra rows come from FlexuralCapacity, ShearCapacity and Eccentricity, and
        ''' the axial row is labelled P.
        ''' </summary>
        Public Sub InsertLoadsAndDimensions(ByRef beamData As SteelBeamXml.BeamCheckData, ByRef load As BeamLoadFunctions.BeamLoad, ByRef _doc As FormulaFormatting.FractionBuilder, ByRef MathSet As ProjectInfoHelper.ProjectInfo2, ByRef isInverted As Boolean)

            _doc.Add_SimpleText("The corbel's loads compose of: ")

            If isInverted Then
                ' Each label carries <Sub> markup for its subscript part as plain text inside the
                ' label string.
                _doc.Add_SimpleEqual("L<Sub>x", "=", Math.Round(beamData.Lx, BinaryResources.GetInt(2)), MathSet.Panel)
                _doc.Add_SimpleEqual("L<Sub>y", "=", Math.Round(beamData.Ly, BinaryResources.GetInt(2)), MathSet.Panel)
                _doc.Add_SimpleEqual("L<Sub>b", "=", Math.Round(beamData.Lb, BinaryResources.GetInt(2)), MathSet.Panel)
                _doc.Add_SimpleEqual("K<Sub>x", "=", Math.Round(beamData.Kx, BinaryResources.GetInt(2)), MathSet.Panel)
                _doc.Add_SimpleEqual("K<Sub>y", "=", Math.Round(beamData.Ky, BinaryResources.GetInt(2)), MathSet.Panel)
                ' FlexuralCapacity and ShearCapacity are the multipliers in the AASHTO interaction
                ' check, and Eccentricity is the leading factor of its major-axis bending formula,
                ' so these rows show inputs of that check.
                _doc.Add_SimpleEqual("d<Sub>f", "=", Math.Round(beamData.FlexuralCapacity, BinaryResources.GetInt(2)), MathSet.Panel)
                _doc.Add_SimpleEqual("d<Sub>g", "=", Math.Round(beamData.ShearCapacity, BinaryResources.GetInt(2)), MathSet.Panel)
                _doc.Add_SimpleEqual("t<Sub>b", "=", Math.Round(beamData.Eccentricity, BinaryResources.GetInt(2)), MathSet.Panel)
                _doc.Add_SimpleEqual("P", "=", Math.Round(load.AxialForce, MathSet.Style), MathSet.Material)
                _doc.Add_SimpleEqual("M<Sub>x", "=", Math.Round(load.MomentX, MathSet.Style), MathSet.Packaging)
                _doc.Add_SimpleEqual("M<Sub>yy", "=", Math.Round(load.MomentY, MathSet.Style), MathSet.Packaging)
            Else
                _doc.Add_SimpleEqual("L<Sub>x", "=", Math.Round(beamData.Lx, BinaryResources.GetInt(2)), MathSet.Panel)
                _doc.Add_SimpleEqual("L<Sub>y", "=", Math.Round(beamData.Ly, BinaryResources.GetInt(2)), MathSet.Panel)
                _doc.Add_SimpleEqual("L<Sub>b", "=", Math.Round(beamData.Lb, BinaryResources.GetInt(2)), MathSet.Panel)
                _doc.Add_SimpleEqual("K<Sub>x", "=", Math.Round(beamData.Kx, BinaryResources.GetInt(2)), MathSet.Panel)
                _doc.Add_SimpleEqual("K<Sub>y", "=", Math.Round(beamData.Ky, BinaryResources.GetInt(2)), MathSet.Panel)
                ' In this branch the axial row is written with an empty label and operator, so
                ' only the value and unit appear.
                _doc.Add_SimpleEqual("", "", Math.Round(load.AxialForce, MathSet.Style), MathSet.Material)
                _doc.Add_SimpleEqual("M<Sub>x", "=", Math.Round(load.MomentX, MathSet.Style), MathSet.Packaging)
                _doc.Add_SimpleEqual("M<Sub>yy", "=", Math.Round(load.MomentY, MathSet.Style), MathSet.Packaging)
            End If

        End Sub

    End Class

End Module
