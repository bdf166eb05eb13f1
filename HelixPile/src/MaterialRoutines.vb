''' <summary>
''' The structural material records of a project (concrete, steel, rebar, timber and user
''' materials). The program's files use them as MaterialRoutines.Material and, in the older files,
''' as MOD_Materials.StructuralMaterial; no file held the type, so it is written from its callers.
''' The older files read the same values under short names (E, Fc, g, v, Fb, Fv, FcTP, eru, Ft,
''' Fut): those are properties over the same fields, so a value set under one name is read under
''' the other (the reports of both kinds show them in the same columns).
''' </summary>
Module MaterialRoutines

    Public Structure Material
        Public Name As String
        Public [Type] As Integer
        Public ElasticModulus As Double
        Public PoissonRatio As Double
        Public UnitWeight As Double
        Public CompressiveStrength As Double
        Public SecondaryStrength As Double
        Public BaseStrength As Double
        Public ShearStrength As Double
        ''' <summary>Stress-strain points: Stresses(i) at Strains(i); Stresses(0) is the base (yield) strength.</summary>
        Public Stresses() As Double
        Public UltimateStresses() As Double
        Public ReferenceStresses() As Double
        Public Strains() As Double
        Public StrainAtPeakStress As Double
        Public StrainAtYield As Double
        Public UltimateStrain As Double
        Public YieldStrain As Double
        Public fckcube As Double

        Public Property E As Double
            Get
                Return ElasticModulus
            End Get
            Set(value As Double)
                ElasticModulus = value
            End Set
        End Property

        Public Property Fc As Double
            Get
                Return CompressiveStrength
            End Get
            Set(value As Double)
                CompressiveStrength = value
            End Set
        End Property

        Public Property g As Double
            Get
                Return UnitWeight
            End Get
            Set(value As Double)
                UnitWeight = value
            End Set
        End Property

        Public Property v As Double
            Get
                Return PoissonRatio
            End Get
            Set(value As Double)
                PoissonRatio = value
            End Set
        End Property

        Public Property Fb As Double
            Get
                Return BaseStrength
            End Get
            Set(value As Double)
                BaseStrength = value
            End Set
        End Property

        Public Property Fv As Double
            Get
                Return ShearStrength
            End Get
            Set(value As Double)
                ShearStrength = value
            End Set
        End Property

        Public Property FcTP As Double
            Get
                Return SecondaryStrength
            End Get
            Set(value As Double)
                SecondaryStrength = value
            End Set
        End Property

        Public Property eru As Double
            Get
                Return UltimateStrain
            End Get
            Set(value As Double)
                UltimateStrain = value
            End Set
        End Property

        Public Property Ft As Double()
            Get
                Return Stresses
            End Get
            Set(value As Double())
                Stresses = value
            End Set
        End Property

        Public Property Fut As Double()
            Get
                Return UltimateStresses
            End Get
            Set(value As Double())
                UltimateStresses = value
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' A change of a material's amount at one stage; MatType picks the material list that MatIndex
    ''' points into.
    ''' </summary>
    Public Class StageMaterialChange
        Public Stage As Integer
        Public MatIndex As Integer
        Public MatType As Integer
        Public ChangeAmount As Double

        ' when a stage is deleted, a change at a later stage moves up with its stage
        Public Sub DeleteStage(ByVal DeletedStage As Integer)
            If Stage > DeletedStage Then Stage -= 1
        End Sub
    End Class


    ''' <summary>Copies every value of a material into another; the arrays are copied, not shared.</summary>
    Public Sub Copy_Material(ByRef Source As Material, ByRef Target As Material)
        Target = Source
        If Source.Stresses IsNot Nothing Then Target.Stresses = CType(Source.Stresses.Clone(), Double())
        If Source.UltimateStresses IsNot Nothing Then Target.UltimateStresses = CType(Source.UltimateStresses.Clone(), Double())
        If Source.ReferenceStresses IsNot Nothing Then Target.ReferenceStresses = CType(Source.ReferenceStresses.Clone(), Double())
        If Source.Strains IsNot Nothing Then Target.Strains = CType(Source.Strains.Clone(), Double())
    End Sub

    Public Function CopyMaterialArray(ByRef Materials() As Material) As Material()
        If Materials Is Nothing Then Return Nothing
        Dim Result(Materials.GetUpperBound(0)) As Material
        For i = 0 To Materials.GetUpperBound(0)
            Copy_Material(Materials(i), Result(i))
        Next
        Return Result
    End Function

    ''' <summary>Removes the material at Index; the ones after it move up by one.</summary>
    Public Sub Delete_Material(ByRef Materials() As Material, ByVal Index As Integer)
        If Materials Is Nothing OrElse Index < 0 OrElse Index > Materials.GetUpperBound(0) Then Exit Sub
        For i = Index To Materials.GetUpperBound(0) - 1
            Materials(i) = Materials(i + 1)
        Next
        ReDim Preserve Materials(Materials.GetUpperBound(0) - 1)
    End Sub

    Public Sub ResetMat(ByRef M As Material)
        M = New Material With {.Name = ""}
    End Sub

    ''' <summary>Fills a list or combo box with the names of the materials.</summary>
    Public Sub UpdateMaterialList(ByRef a As Object, ByRef b As MaterialRoutines.Material())
        Try
            a.Items.Clear()
        Catch ex As Exception

        End Try

        Try
            'Load material list
            For i = 0 To b.GetUpperBound(0)
                a.Items.Add(b(i).Name)
            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>Lists the materials of one type: 0 steel, 1 concrete, 2 rebar, 3 timber.</summary>
    Public Sub UpdateMaterialListFrom4Types(ByRef a As Object, ByVal MatType As Integer, ByRef Steel() As Material, ByRef Concrete() As Material, ByRef Rebar() As Material, ByRef Timber() As Material)
        Select Case MatType
            Case 0 : UpdateMaterialList(a, Steel)
            Case 1 : UpdateMaterialList(a, Concrete)
            Case 2 : UpdateMaterialList(a, Rebar)
            Case Else : UpdateMaterialList(a, Timber)
        End Select
    End Sub

    ''' <summary>
    ''' Converts the materials to other units: moduli by the modulus factor, strengths and the
    ''' stress points by the stress factor, unit weights by the weight factor.
    ''' </summary>
    Public Sub ModifyUnits_Materials(ByRef Materials() As Material, ByVal U As UnitConversions.UnitConversion, ByVal DoRound As Boolean)
        If Materials Is Nothing Then Exit Sub
        For i = 0 To Materials.GetUpperBound(0)
            With Materials(i)
                .ElasticModulus *= U.E
                .CompressiveStrength *= U.SectionModulus
                .BaseStrength *= U.SectionModulus
                .ShearStrength *= U.SectionModulus
                .fckcube *= U.SectionModulus
                .UnitWeight *= U.Weight
                ScaleValues(.Stresses, U.SectionModulus)
                ScaleValues(.UltimateStresses, U.SectionModulus)
                ScaleValues(.ReferenceStresses, U.SectionModulus)
            End With
        Next
    End Sub

    Private Sub ScaleValues(ByRef Values() As Double, ByVal Factor As Double)
        If Values Is Nothing Then Exit Sub
        For i = 0 To Values.GetUpperBound(0)
            Values(i) *= Factor
        Next
    End Sub

    ''' <summary>Modulus of elasticity of normal-weight concrete, 57000 sqrt(f'c), f'c and E in psi.</summary>
    Public Function ConcreteE(ByVal fc As Double) As Double
        Return 57000 * Math.Sqrt(Math.Max(fc, 0))
    End Function

    Public Sub WriteStructuralMaterialToXML(ByRef M As Material, ByRef w As Xml.XmlWriter, ByVal ElementName As String, ByVal ID As String)
        w.WriteStartElement(ElementName)
        w.WriteAttributeString("ID", ID)
        w.WriteElementString("Name", If(M.Name, ""))
        w.WriteElementString("Type", M.Type)
        w.WriteElementString("E", M.ElasticModulus)
        w.WriteElementString("v", M.PoissonRatio)
        w.WriteElementString("g", M.UnitWeight)
        w.WriteElementString("Fc", M.CompressiveStrength)
        w.WriteElementString("FcTP", M.SecondaryStrength)
        w.WriteElementString("Fb", M.BaseStrength)
        w.WriteElementString("Fv", M.ShearStrength)
        w.WriteElementString("eps0", M.StrainAtPeakStress)
        w.WriteElementString("epsY", M.StrainAtYield)
        w.WriteElementString("eru", M.UltimateStrain)
        w.WriteElementString("ey", M.YieldStrain)
        w.WriteElementString("fckcube", M.fckcube)
        If M.Stresses IsNot Nothing Then XmlStore.WriteDoubleArrayToXM(w, "Ft", M.Stresses)
        If M.UltimateStresses IsNot Nothing Then XmlStore.WriteDoubleArrayToXM(w, "Fut", M.UltimateStresses)
        If M.ReferenceStresses IsNot Nothing Then XmlStore.WriteDoubleArrayToXM(w, "Fref", M.ReferenceStresses)
        If M.Strains IsNot Nothing Then XmlStore.WriteDoubleArrayToXM(w, "Strains", M.Strains)
        w.WriteEndElement()
    End Sub

    Public Sub ReadStructuralMaterialXML(ByRef M As Material, ByRef Node As Xml.XmlNode)
        For Each x As Xml.XmlNode In Node.ChildNodes
            Select Case x.Name
                Case "Name" : M.Name = x.InnerText
                Case "Type" : M.Type = x.InnerText
                Case "E" : M.ElasticModulus = x.InnerText
                Case "v" : M.PoissonRatio = x.InnerText
                Case "g" : M.UnitWeight = x.InnerText
                Case "Fc" : M.CompressiveStrength = x.InnerText
                Case "FcTP" : M.SecondaryStrength = x.InnerText
                Case "Fb" : M.BaseStrength = x.InnerText
                Case "Fv" : M.ShearStrength = x.InnerText
                Case "eps0" : M.StrainAtPeakStress = x.InnerText
                Case "epsY" : M.StrainAtYield = x.InnerText
                Case "eru" : M.UltimateStrain = x.InnerText
                Case "ey" : M.YieldStrain = x.InnerText
                Case "fckcube" : M.fckcube = x.InnerText
                Case "Ft" : XmlStore.ReadDoubleArrayFromXML(x, M.Stresses)
                Case "Fut" : XmlStore.ReadDoubleArrayFromXML(x, M.UltimateStresses)
                Case "Fref" : XmlStore.ReadDoubleArrayFromXML(x, M.ReferenceStresses)
                Case "Strains" : XmlStore.ReadDoubleArrayFromXML(x, M.Strains)
            End Select
        Next
    End Sub

    Public Sub MaterialsToXML(ByRef w As Xml.XmlWriter, ByRef Materials() As Material, ByVal ElementName As String)
        w.WriteStartElement(ElementName)
        If Materials IsNot Nothing Then
            For i = 0 To Materials.GetUpperBound(0)
                WriteStructuralMaterialToXML(Materials(i), w, "MAT", CStr(i))
            Next
        End If
        w.WriteEndElement()
    End Sub

    ''' <summary>Reads what MaterialsToXML wrote: one material for each MAT element, in order; none gives Nothing.</summary>
    Public Sub MaterialsFromXML(ByRef xL As Xml.XmlNode, ByRef Materials() As Material)
        Dim L As New List(Of Material)
        For Each x As Xml.XmlNode In xL.ChildNodes
            If x.Name = "MAT" Then
                Dim M As New Material
                ReadStructuralMaterialXML(M, x)
                L.Add(M)
            End If
        Next
        Materials = If(L.Count > 0, L.ToArray, Nothing)
    End Sub

    ''' <summary>
    ''' One line: name, type, E, v, g, f'c, FcTP, Fb, Fv, ultimate strain, then the count of
    ''' stress points and each stress with its strain, separated by Spacer and ended by vbCrLf.
    ''' </summary>
    Public Function Material_ToString(ByRef M As Material, ByVal Spacer As String, ByVal Version As Double) As String
        Dim n As Integer = If(M.Stresses Is Nothing, -1, M.Stresses.GetUpperBound(0))
        Dim S As String = M.Name & Spacer & M.Type & Spacer & M.ElasticModulus & Spacer & M.PoissonRatio & Spacer & M.UnitWeight & Spacer &
            M.CompressiveStrength & Spacer & M.SecondaryStrength & Spacer & M.BaseStrength & Spacer & M.ShearStrength & Spacer & M.UltimateStrain & Spacer & n
        For i = 0 To n
            S &= Spacer & M.Stresses(i) & Spacer & If(M.Strains Is Nothing OrElse i > M.Strains.GetUpperBound(0), 0, M.Strains(i))
        Next
        Return S & vbCrLf
    End Function

    ''' <summary>Reads what Material_ToString wrote, from Index on; Index ends after the line.</summary>
    Public Sub String_ToMaterial(ByRef M As Material, ByRef S As String, ByRef Index As Integer, ByVal Spacer As String, ByVal Version As Double)
        Dim EndIndex As Integer = S.IndexOf(vbCrLf, Index)
        Dim v() As String = S.Substring(Index, EndIndex - Index).Split({Spacer}, StringSplitOptions.None)
        Index = EndIndex + 2
        M.Name = v(0) : M.Type = CInt(v(1)) : M.ElasticModulus = CDbl(v(2)) : M.PoissonRatio = CDbl(v(3))
        M.UnitWeight = CDbl(v(4)) : M.CompressiveStrength = CDbl(v(5)) : M.SecondaryStrength = CDbl(v(6))
        M.BaseStrength = CDbl(v(7)) : M.ShearStrength = CDbl(v(8)) : M.UltimateStrain = CDbl(v(9))
        Dim n As Integer = CInt(v(10))
        If n < 0 Then M.Stresses = Nothing : M.Strains = Nothing : Exit Sub
        ReDim M.Stresses(n) : ReDim M.Strains(n)
        For i = 0 To n
            M.Stresses(i) = CDbl(v(11 + 2 * i))
            M.Strains(i) = CDbl(v(12 + 2 * i))
        Next
    End Sub

    ''' <summary>
    ''' Stress of concrete at a compressive (negative) strain, as a positive value. CalculationType 0
    ''' is the parabola-rectangle law: Alpha * f'c * (1 - (1 - e / e0)^2) up to the strain at peak
    ''' stress e0 (0.002 where the material gives none), Alpha * f'c beyond it. Any other type is the
    ''' rectangular block: Alpha * f'c where the strain is at least (1 - Beta) times the extreme
    ''' fibre strain ExtremeStrain, none elsewhere. No stress beyond the ultimate strain where the
    ''' material gives one, and none in tension.
    ''' </summary>
    Public Function Concrete_SigmaC(ByVal Strain As Double, ByVal CalculationType As Integer, ByRef Concrete As Material, ByVal Beta As Double, ByVal Alpha As Double, ByVal ExtremeStrain As Double) As Double
        Dim e As Double = -Strain
        If e <= 0 Then Return 0
        If Concrete.UltimateStrain > 0 AndAlso e > Concrete.UltimateStrain * 1.000001 Then Return 0
        Dim fc As Double = Alpha * Concrete.CompressiveStrength
        If CalculationType = 0 Then
            Dim e0 As Double = If(Concrete.StrainAtPeakStress > 0, Concrete.StrainAtPeakStress, 0.002)
            If e >= e0 Then Return fc
            Return fc * (1 - (1 - e / e0) ^ 2)
        End If
        If e >= (1 - Beta) * Math.Abs(ExtremeStrain) Then Return fc
        Return 0
    End Function

    ''' <summary>
    ''' The material database in the program's folder (MaterialsDB.txt, shipped in ProgramData): one
    ''' material a line, tab separated: kind (Concrete, Rebar, Steel, Timber), standard (the place of
    ''' the standard in the materials window's list), name, the unit system of the values, E, v, unit
    ''' weight, f'c, the base strength (yield, or bending for timber), the second strength (ultimate,
    ''' or tension for timber), the shear strength and the ultimate strain. Lines that begin with '
    ''' are notes. The steel database files that the window names are read in the same layout.
    ''' </summary>
    Public Const MaterialsDataBaseFile As String = "MaterialsDB.txt"

    ''' <summary>Material types as UpdateMaterialListFrom4Types lists them.</summary>
    Private Function MaterialTypeOfKind(ByVal Kind As String) As Integer
        Select Case Kind.ToLower()
            Case "steel" : Return 0
            Case "concrete" : Return 1
            Case "rebar" : Return 2
            Case Else : Return 3
        End Select
    End Function

    ''' <summary>
    ''' The materials of one kind (of one standard, unless Standard is below 0) of a database file, in
    ''' the unit system UnitSystem (0 leaves them as the file gives them).
    ''' </summary>
    Public Function ReadMaterialsDataBase(ByVal FilePath As String, ByVal Kind As String, ByVal Standard As Integer, ByVal UnitSystem As Integer) As List(Of Material)
        Dim Result As New List(Of Material)
        If Not IO.File.Exists(FilePath) Then Return Result
        For Each Line As String In IO.File.ReadAllLines(FilePath)
            If Line.Trim() = "" OrElse Line.StartsWith("'") Then Continue For
            Dim v() As String = Line.Split(ControlChars.Tab)
            If v.Length < 12 Then Continue For
            If v(0).Trim().ToLower() <> Kind.ToLower() Then Continue For
            If Standard >= 0 AndAlso CInt(v(1)) <> Standard Then Continue For
            Dim Num As Func(Of Integer, Double) = Function(k As Integer) Double.Parse(v(k), Globalization.CultureInfo.InvariantCulture)
            Dim M As New Material
            M.Name = v(2).Trim()
            M.Type = MaterialTypeOfKind(v(0).Trim())
            M.ElasticModulus = Num(4)
            M.PoissonRatio = Num(5)
            M.UnitWeight = Num(6)
            M.CompressiveStrength = Num(7)
            M.BaseStrength = Num(8)
            M.Stresses = {If(M.Type = 3, Num(9), Num(8))}
            M.UltimateStresses = {Num(9)}
            M.ShearStrength = Num(10)
            M.UltimateStrain = Num(11)
            M.StrainAtYield = If(M.ElasticModulus > 0, M.BaseStrength / M.ElasticModulus, 0)
            Dim RowUnits As Integer = CInt(v(3))
            If UnitSystem > 0 AndAlso RowUnits <> UnitSystem Then
                Dim One() As Material = {M}
                ModifyUnits_Materials(One, UnitConversions.DetermineUnitConvertor(UnitSystem, RowUnits), False)
                M = One(0)
            End If
            Result.Add(M)
        Next
        Return Result
    End Function

    Private Function MaterialsDataBasePath() As String
        Return IO.Path.Combine(UnitConversions.ProjectFolder, MaterialsDataBaseFile)
    End Function

    ''' <summary>Lists the names of one standard's materials of one kind in a list or combo box.</summary>
    Private Sub ReadDataBaseList(ByRef a As Object, ByVal Kind As String, ByVal Standard As Integer)
        a.Items.Clear()
        For Each M As Material In ReadMaterialsDataBase(MaterialsDataBasePath(), Kind, Standard, 0)
            a.Items.Add(M.Name)
        Next
    End Sub

    ''' <summary>Finds a material by name; Target is left as it was when none is found.</summary>
    Private Function GetFromDataBase(ByVal Name As String, ByVal Kind As String, ByVal Standard As Integer, ByVal UnitSystem As Integer, ByVal FilePath As String, ByRef Target As Material) As Boolean
        For Each M As Material In ReadMaterialsDataBase(FilePath, Kind, Standard, UnitSystem)
            If M.Name.ToUpper() = Name.Trim().ToUpper() Then
                Copy_Material(M, Target)
                Return True
            End If
        Next
        Return False
    End Function

    Public Sub ConcreteMaterials_ReadDataBaseList(ByRef a As Object, ByVal Standard As Integer)
        ReadDataBaseList(a, "Concrete", Standard)
    End Sub

    Public Sub ReinforcementMaterials_ReadDataBaseList(ByRef a As Object, ByVal Standard As Integer)
        ReadDataBaseList(a, "Rebar", Standard)
    End Sub

    Public Function ConcreteMaterials_GetFromDataBase(ByVal Name As String, ByVal Standard As Integer, ByRef Info As ProjectInfoHelper.ProjectInfo2, ByRef Target As Material) As Boolean
        Return GetFromDataBase(Name, "Concrete", Standard, Info.UnitSystem, MaterialsDataBasePath(), Target)
    End Function

    Public Function ReinforcementMaterials_GetFromDataBase(ByVal Name As String, ByVal Standard As Integer, ByRef Info As ProjectInfoHelper.ProjectInfo2, ByRef Target As Material) As Boolean
        Return GetFromDataBase(Name, "Rebar", Standard, Info.UnitSystem, MaterialsDataBasePath(), Target)
    End Function

    ''' <summary>The structural steels of the US standard (the first steel standard of the list).</summary>
    Public Sub StandardUsSteelMaterials(ByRef Materials() As Material, ByVal UnitSystem As Integer)
        Materials = ReadMaterialsDataBase(MaterialsDataBasePath(), "Steel", 0, UnitSystem).ToArray()
    End Sub

    ''' <summary>The timbers of the first timber standard, in place of the list.</summary>
    Public Sub DefaultTimberMaterials(ByRef Materials() As Material, ByVal UnitSystem As Integer)
        Materials = ReadMaterialsDataBase(MaterialsDataBasePath(), "Timber", 0, UnitSystem).ToArray()
    End Sub

    ''' <summary>
    ''' The default materials of a project in the unit system given: the concrete, rebar, structural
    ''' steel and timber of the first standard of the materials database, and the plastics list
    ''' (MaterialData.Material.SetDefaultMaterials). A list the database leaves empty keeps one blank
    ''' material (ResetDefaultMaterialsIfRequired).
    ''' </summary>
    Public Sub SetDefaultMaterials(ByVal UnitSystem As Integer, ByRef Project As CountryLookup.ProjectModel)
        Project.Concrete = ReadMaterialsDataBase(MaterialsDataBasePath(), "Concrete", 0, UnitSystem).ToArray()
        Project.RebarSteel = ReadMaterialsDataBase(MaterialsDataBasePath(), "Rebar", 0, UnitSystem).ToArray()
        StandardUsSteelMaterials(Project.Steel, UnitSystem)
        DefaultTimberMaterials(Project.StructuralMaterials, UnitSystem)
        Project.Materials = MaterialData.Material.SetDefaultMaterials(Project.GeneralInfo)
        SummaryTableBuilder.ResetDefaultMaterialsIfRequired(UnitSystem, Project)
    End Sub

    ''' <summary>The names of the steels in a steel database file.</summary>
    Public Sub Material_ReadNamesfromSteelWDatabase(ByRef Names() As String, ByVal FilePath As String)
        Names = ReadMaterialsDataBase(FilePath, "Steel", -1, 0).Select(Function(M) M.Name).ToArray()
    End Sub

    ''' <summary>Reads the steel of that name from a steel database file into Target.</summary>
    Public Function Material_fromSteelWDatabase(ByVal Name As String, ByVal FilePath As String, ByRef Target As Material, ByVal UnitSystem As Integer) As Boolean
        Return GetFromDataBase(Name, "Steel", -1, UnitSystem, FilePath, Target)
    End Function
End Module
