Partial Module WalerAnalysis
    Partial Public Class Waler

        ''' <summary>
        ''' Capacity checks of a timber waler at each result point of stage MywalerIndex, as the steel
        ''' waler's PerformCapacityChecks does them: the unbraced lengths at the point, the moment and
        ''' axial force (times the structural factor of safety) checked by the timber post analysis
        ''' of the design section's timber code (as the timber struts are checked).
        ''' </summary>
        Public Sub PerformCapacityChecksTimber(ByRef waleind As Integer, ByRef GeneralInfo As SummaryTableBuilder.DesignSection, ByRef timber As TimberSectionLibrary.TimberSection, ByRef MywalerIndex As Integer, ByRef Project As CountryLookup.ProjectModel, ByVal FullBeamView As Boolean)
            Dim LB() As Double, Lb2() As Integer, LbJ() As Integer, LbNum() As Integer, LbMin() As Integer
            Dim UnbracedIndex As Integer = -1
            Dim UNBrace() As Double, SLength() As Double, YBrace() As Double, XBrace() As Double
            GenerateUnbracedLengthsAndIndexes(LB, Lb2, LbJ, LbNum, LbMin, UnbracedIndex, MywalerIndex, waleind, UNBrace, SLength, Project, FullBeamView, YBrace, XBrace)

            Dim FS As Double = GetFS_Structural(MywalerIndex, GeneralInfo)
            Dim code As TimberDesignModule.TimberDesignCode = TimberDesignModule.TimberDesignCodes(GeneralInfo.ConcCodeUlt)
            If code.IsService Then FS = XZ
            Dim calculator As New TimberDesignModule.DesignCalculator
            With Results.RES(MywalerIndex)
                For k As Integer = 0 To Results.CoordX.GetUpperBound(0)
                    Dim check As New SteelBeamXml.BeamCheckData
                    check.Kx = XZ : check.Ky = XZ
                    check.FlexuralCapacity = XZ : check.ShearCapacity = XZ : check.Eccentricity = XZ
                    check.Lb = UNBrace(k) : check.Lx = SLength(k) : check.Ly = YBrace(k)
                    .Lux(k) = check.Lx : .Luy(k) = check.Ly : .Lub(k) = check.Lb : .FS(k) = FS
                    .MyXML(k).Add_SimpleText("Waler: " & Name)
                    Dim load As BeamLoadFunctions.BeamLoad
                    load.MomentX = Math.Max(Math.Abs(.MI(k)), Math.Abs(.MJ(k))) * FS
                    load.AxialForce = Math.Max(Math.Abs(.PI(k)), Math.Abs(.PJ(k))) * FS
                    load.ShearX = Math.Max(Math.Abs(.VI(k)), Math.Abs(.VJ(k))) * FS
                    load.MomentY = XBrace(k)
                    calculator.AnalyzePost(timber, load, check, GeneralInfo.ProjectInfo, Project.StructuralMaterials(timber.TimbMatIndex), code, False, False, .MyXML(k))
                    .StressCheck(k) = check.StressCheck
                    .StressCheckM(k) = check.StressCheck
                    .StressCheckV(k) = check.StressCheckV
                Next
            End With
        End Sub

        ''' <summary>
        ''' Capacity checks of a concrete waler (its slab section SL, with the section's concrete and
        ''' rebar) at each result point of stage smi: the rectangular section's moment capacity under
        ''' the point's axial force and the slab shear capacity, against the demand times FS.
        ''' </summary>
        Public Sub PerformCapacityCheckConcrete(ByRef smi As Integer, ByRef msec As WaleSectionModule.WaleSection, ByRef Concretes() As MaterialRoutines.Material, ByRef Rebars() As MaterialRoutines.Material, ByRef GeneralInfo As SummaryTableBuilder.DesignSection, ByRef Code As ConcreteCodeDefaults.ConcreteCode, ByRef FS As Double)
            If msec.SL Is Nothing Then Exit Sub
            msec.SL.ConcreteDesignStrength = Concretes(msec.ConcMatIndex).Fc
            msec.SL.DesignSteelYield = Rebars(msec.RebarMatIndex).Fb
            Dim units As Integer = GeneralInfo.ProjectInfo.UnitSystem
            With Results.RES(smi)
                For k As Integer = 0 To Results.CoordX.GetUpperBound(0)
                    Dim M As Double = If(Math.Abs(.MI(k)) >= Math.Abs(.MJ(k)), .MI(k), .MJ(k))
                    Dim P As Double = Math.Max(Math.Abs(.PI(k)), Math.Abs(.PJ(k)))
                    Dim V As Double = Math.Max(Math.Abs(.VI(k)), Math.Abs(.VJ(k)))
                    Dim Mcap As Double = SlabDesign.Mu_RectConc(msec.SL, P * FS, M >= 0, units, Code.AllowBending)
                    Dim Mu As Double = Math.Abs(M) * FS
                    Dim Vcap As Double = SlabDesign.Vconc_Cap_Slab(msec.SL, Mu, GeneralInfo.ProjectInfo)
                    .FS(k) = FS
                    .McapL(k) = Mcap / FS : .McapR(k) = Mcap / FS
                    .VcapL(k) = Vcap / FS : .VcapR(k) = Vcap / FS
                    .StressCheckM(k) = If(Mcap > XW, Mu / Mcap, XW)
                    .StressCheckV(k) = If(Vcap > XW, V * FS / Vcap, XW)
                    .StressCheck(k) = Math.Max(.StressCheckM(k), .StressCheckV(k))
                    .MyXML(k).Add_SimpleText("Waler: " & Name & "  Mu = " & Math.Round(Mu, 2) & "  Mcap = " & Math.Round(Mcap, 2) & "  Vcap = " & Math.Round(Vcap, 2))
                Next
            End With
        End Sub
    End Class
End Module
