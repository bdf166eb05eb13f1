' Checks the edge strips of a reinforced concrete slab against the minimum reinforcement area in
' one direction, and writes the working into two reports. EC2_Calculate_Extra_Reinf_For_edges
' derives an edge section's bar area from section 1 by a stored factor. It turns that into a
' provided area with Return_As_prov_from_spacing, asks As_req_slab for the required area, then
' compares the two. The plain Total_REPORT string and the DeepReport formula list are both
' appended to as each check runs. The slab sections are changed in place: an edge section's area
' is overwritten and, when a check fails, its Extra_reinf_area is set.
Imports System.ComponentModel.Design
Imports COMPONENTS.BaseClasses
Imports Elegant.Ui
Imports ETABSv1
Imports SAP2000v1
Imports COMPONENTS
Imports MathNet.Numerics
Imports DevExpress
Imports DevExpress.Utils
Imports DevExpress.XtraSpreadsheet.Model
Imports System.Security.Cryptography
Imports DevExpress.XtraSpreadsheet.Commands
Imports COMPONENTS.TYPES
Imports System.Security.Policy
Imports System.Buffers.Text
Imports ZedGraph
Imports OpenTK
Imports OpenTK.Graphics.OpenGL
Imports System.Runtime.Intrinsics.Arm
Imports MathNet.Numerics.Interpolation
Imports System.Reflection.Emit
Imports System.Reflection
Imports MathNet.Numerics.Integration
Imports MathNet.Numerics.LinearAlgebra
Imports MathNet.Numerics.LinearAlgebra.Solvers
Imports netDxf.Entities

Partial Friend Module ShearDesign
    Partial Public Class ShearCalculator


        ''' <summary>
        ''' dir selects the pair of sections. With 1 the method works on the
        ''' As_DL_slab/spacing_DL_slab layer of sections 3 and 0 using MomentY. With 0 it works on
        ''' the As_UL_slab/spacing_UL_slab layer of section 2 and the section at index IndexFifteen
        ''' using MomentX. Any other dir matches no case, so nothing is reported or changed.
        ''' inp_slab and Total_REPORT are modified through their ByRef parameters, and DeepReport
        ''' gets items added.
        ''' </summary>
        Public Sub EC2_Calculate_Extra_Reinf_For_edges(ByRef inp_slab As SlabReinforcement.RcSlab, ByRef dir As Integer, ByRef cover As Double, ByRef Total_REPORT As String, ByRef Txt_details As ProjectInfoHelper.ProjectInfo2, ByRef DD As ConcreteCodeDefaults.ConcreteCode, ByRef DeepReport As FormulaFormatting.FractionBuilder, ByRef bars() As MaterialRoutines.Material)
            ' Index 1 holds the first check (STEP 1) and index 0 the second (STEP 2); index 2 is
            ' not used here. The arrays are local, so nothing carries over between calls.
            Dim ASMIN_U(2) As Double
            Dim As_main_spacing(2) As Double
            ' Elements start at 0, so if As_req_slab leaves its spacing argument unchanged, the
            ' notes about spacing above 8 are skipped.
            Dim As_distr_spacing(2) As Double
            Select Case dir


                Case Is = 1

                    Total_REPORT = Total_REPORT & vbNewLine & "COMPARING THE REQUIRED  AREA OF REINF. ALONG Y-DIRECTION REOUIREMENTS WITH THE AS_MIN REQUIREMENTS FOR Y-EDGE SLAB"
                    ' The SelectConfigTextByIndex text is inserted only into the DeepReport
                    ' heading; the Total_REPORT heading above has none.
                    DeepReport.Formulas.Add("COMPARING THE REQUIRED  AREA OF REINF. ALONG Y-DIRECTION REOUIREMENT" & SelectConfigTextByIndex(2920) & " WITH THE AS_MIN REQUIREMENT FOR Y-EDGE SLAB")

                    'STEP 1
                    DeepReport.Formulas.Add("STEP 1: The area of reinforcement, As, for any bar diameter per meter width is given as follow:")
                    ' Section 3's area is rebuilt from section 1's value times the factor read
                    ' from BinaryResources, so any value already in Sections(3).As_DL_slab(1) is
                    ' lost. This must run before Return_As_prov_from_spacing, which reads it.
                    inp_slab.Sections(3).As_DL_slab(1) = inp_slab.Sections(1).As_DL_slab(1) * BinaryResources.GetDouble(DepthDivisor)
                    ' The numeric provided area is kept for the comparison below; the next call
                    ' only writes the matching text into both reports, reusing this value.
                    As_main_spacing(1) = Return_As_prov_from_spacing(inp_slab.Sections(3).As_DL_slab(1), inp_slab.Sections(3).spacing_DL_slab(1), Txt_details)
                    Return_As_prov_String_from_spacing(inp_slab.Sections(3).As_DL_slab(1), inp_slab.Sections(3).spacing_DL_slab(1), As_main_spacing(1), Total_REPORT, Txt_details, DeepReport)

                    'As min CHECK
                    ASMIN_U(1) = As_req_slab(inp_slab, 3, inp_slab.MomentY(3), cover, Total_REPORT, False, Txt_details, DD, DeepReport, As_distr_spacing(1), bars)
                    ' As_req_slab returns the required area for section 3 under MomentY(3), which
                    ' As_main_spacing(1) must reach. The explanatory notes are added only when the
                    ' reported spacing exceeds 8, and they go to DeepReport only, not to
                    ' Total_REPORT.
                    If As_distr_spacing(1) > 8 Then
                        DeepReport.Add_SimpleText("The required spacing of reinf. is greater than 200 mm. ")
                        DeepReport.Add_SimpleText("Hence the distance between parallel bars will be increased so that one bar will be inactive")
                        DeepReport.Add_SimpleText("Thus, As_req will be equal to the minimum reinforcing area considering the crack control spacing limitations as follows")
                        DeepReport.Add_SimpleText("As_minimum approach is used to determine the longitudinal spacing of each layer of reinforcement")
                    End If

                    ' Equal areas count as adequate. Example: a provided area of 500 against a
                    ' required 450 appends the adequate text and OK, while 400 against 450 takes
                    ' the Else branch. The adequate text is appended to Total_REPORT without a
                    ' leading line break.
                    If As_main_spacing(1) >= ASMIN_U(1) Then
                        Total_REPORT = Total_REPORT & ("The provided area is adequate")

                        Total_REPORT = Total_REPORT & vbNewLine & "OK"
                        DeepReport.Formulas.Add("The provided area" & SelectConfigTextByIndex(2921) & " is adequate")
                        DeepReport.Formulas.Add("----> OK")
                    Else
                        ' On failure, Extra_reinf_area takes the section's full As_DL_slab(1)
                        ' value, so in the example above it becomes 400. Return_Extra_reinf_String
                        ' then reports it with the section's spacing.
                        inp_slab.Sections(3).Extra_reinf_area(1) = inp_slab.Sections(3).As_DL_slab(1)
                        Return_Extra_reinf_String(inp_slab.Sections(3).Extra_reinf_area(1), inp_slab.Sections(3).spacing_DL_slab(1), Total_REPORT, DeepReport)
                        Total_REPORT = Total_REPORT & vbNewLine
                    End If


                    ' STEP 2 repeats the same sequence for section 0 and again derives its area
                    ' from section 1, so section 1 is the common source for both edge checks.
                    Total_REPORT = Total_REPORT & vbNewLine & "STEP 2: Mid-span"
                    DeepReport.Formulas.Add("COMPARING THE REQUIRED  AREA OF REINF. ALONG Y-DIRECTION REOUIREMENT" & SelectConfigTextByIndex(2922) & " WITH THE AS_MIN REQUIREMENT FOR Y-EDGE SLAB")

                    DeepReport.Formulas.Add("STEP 2: The area of reinforcement, As, for any bar diameter per meter width is given as follow:")

                    inp_slab.Sections(0).As_DL_slab(1) = inp_slab.Sections(1).As_DL_slab(1) * BinaryResources.GetDouble(DepthDivisor)
                    As_main_spacing(0) = Return_As_prov_from_spacing(inp_slab.Sections(0).As_DL_slab(1), inp_slab.Sections(0).spacing_DL_slab(1), Txt_details)

                    Return_As_prov_String_from_spacing(inp_slab.Sections(0).As_DL_slab(1), inp_slab.Sections(0).spacing_DL_slab(1), As_main_spacing(0), Total_REPORT, Txt_details, DeepReport)

                    'As min CHECK
                    ASMIN_U(0) = As_req_slab(inp_slab, 0, inp_slab.MomentY(1), cover, Total_REPORT, False, Txt_details, DD, DeepReport, As_distr_spacing(0), bars)
                    ' Section 0 is checked against MomentY(1), and its spacing is read back from
                    ' As_distr_spacing(0).
                    If As_distr_spacing(0) > 8 Then
                        DeepReport.Add_SimpleText("The required spacing of reinf. is greater than 200 mm. ")
                        DeepReport.Add_SimpleText("Hence the distance between parallel bars will be increased so that one bar will be inactive")
                        DeepReport.Add_SimpleText("Thus, As_req will be equal to the minimum reinforcing area considering the crack control spacing limitations as follows")
                        DeepReport.Add_SimpleText("As_minimum approach is used to determine the longitudinal spacing of each layer of reinforcement")
                    End If

                    If As_main_spacing(0) >= ASMIN_U(0) Then
                        Total_REPORT = Total_REPORT & ("The provided area is adequate")
                        Total_REPORT = Total_REPORT & vbNewLine & "OK"
                        DeepReport.Formulas.Add("The provided area" & SelectConfigTextByIndex(2923) & " is adequate")
                        DeepReport.Formulas.Add("----> OK")
                    Else
                        inp_slab.Sections(0).Extra_reinf_area(1) = inp_slab.Sections(0).As_DL_slab(1)
                        Return_Extra_reinf_String(inp_slab.Sections(0).Extra_reinf_area(1), inp_slab.Sections(0).spacing_DL_slab(1), Total_REPORT, DeepReport)
                        Total_REPORT = Total_REPORT & vbNewLine
                    End If

                    ' Nothing follows the Select, so leaving here has the same effect as reaching
                    ' End Select.
                    Exit Sub

                ' This case mirrors Case 1 on the UL layer: first section 2 with MomentX(1), then
                ' the section at index IndexFifteen with MomentX(3).
                Case Is = 0
                    Total_REPORT = Total_REPORT & vbNewLine & "COMPARING THE REQUIRED  AREA OF REINF. ALONG X-DIRECTION REOUIREMENTS WITH THE AS_MIN REQUIREMENTS FOR X-EDGE SLAB"
                    DeepReport.Formulas.Add("COMPARING THE REQUIRED  AREA OF REINF. ALONG X-DIRECTION REOUIREMENT" & SelectConfigTextByIndex(2924) & " WITH THE AS_MIN REQUIREMENT FOR X-EDGE SLAB")

                    DeepReport.Formulas.Add("STEP 1: The area of reinforcement, As, for any bar diameter per meter width is given as follow:")

                    ' Rebuilt from section 1's UL area with the same factor as in Case 1,
                    ' overwriting section 2's previous value.
                    inp_slab.Sections(2).As_UL_slab(1) = inp_slab.Sections(1).As_UL_slab(1) * BinaryResources.GetDouble(DepthDivisor)
                    As_main_spacing(1) = Return_As_prov_from_spacing(inp_slab.Sections(2).As_UL_slab(1), inp_slab.Sections(2).spacing_UL_slab(1), Txt_details)
                    Return_As_prov_String_from_spacing(inp_slab.Sections(2).As_UL_slab(1), inp_slab.Sections(2).spacing_UL_slab(1), As_main_spacing(1), Total_REPORT, Txt_details, DeepReport)

                    'As min CHECK
                    ASMIN_U(1) = As_req_slab(inp_slab, 2, inp_slab.MomentX(1), cover, Total_REPORT, False, Txt_details, DD, DeepReport, As_distr_spacing(1), bars)
                    If As_distr_spacing(1) > 8 Then
                        DeepReport.Add_SimpleText("The required spacing of reinf. is greater than 200 mm. ")
                        DeepReport.Add_SimpleText("Hence the distance between parallel bars will be increased so that one bar will be inactive")
                        DeepReport.Add_SimpleText("Thus, As_req will be equal to the minimum reinforcing area considering the crack control spacing limitations as follows")
                        DeepReport.Add_SimpleText("As_minimum approach is used to determine the longitudinal spacing of each layer of reinforcement")
                    End If

                    ' Same rule as in the Y direction: equal areas pass, and a smaller provided
                    ' area sets section 2's Extra_reinf_area(1) from its As_UL_slab(1).
                    If As_main_spacing(1) >= ASMIN_U(1) Then
                        Total_REPORT = Total_REPORT & ("The provided area is adequate")
                        Total_REPORT = Total_REPORT & vbNewLine & "OK"

                        DeepReport.Formulas.Add("The provided area" & SelectConfigTextByIndex(2925) & " is adequate")
                        DeepReport.Formulas.Add("----> OK")
                    Else
                        inp_slab.Sections(2).Extra_reinf_area(1) = inp_slab.Sections(2).As_UL_slab(1)
                        Return_Extra_reinf_String(inp_slab.Sections(2).Extra_reinf_area(1), inp_slab.Sections(2).spacing_UL_slab(1), Total_REPORT, DeepReport)
                        Total_REPORT = Total_REPORT & vbNewLine
                    End If


                    Total_REPORT = Total_REPORT & vbNewLine & "STEP 2: Mid-span"

                    DeepReport.Formulas.Add("COMPARING THE REQUIRED  AREA OF REINF. ALONG X-DIRECTION REOUIREMENT" & SelectConfigTextByIndex(2926) & " WITH THE AS_MIN REQUIREMENT FOR X-EDGE SLAB")
                    DeepReport.Formulas.Add("STEP 2: The area of reinforcement, As, for any bar diameter per meter width is given as follow:")

                    ' The target section index comes from BinaryResources.GetInt(IndexFifteen) and
                    ' is read again on each use below. All of these reads must name the same
                    ' section so that the area, spacing and extra-area writes match.
                    inp_slab.Sections(BinaryResources.GetInt(IndexFifteen)).As_UL_slab(1) = inp_slab.Sections(1).As_UL_slab(1) * BinaryResources.GetDouble(DepthDivisor)
                    As_main_spacing(0) = Return_As_prov_from_spacing(inp_slab.Sections(BinaryResources.GetInt(IndexFifteen)).As_UL_slab(1), inp_slab.Sections(BinaryResources.GetInt(IndexFifteen)).spacing_UL_slab(1), Txt_details)
                    Return_As_prov_String_from_spacing(inp_slab.Sections(BinaryResources.GetInt(IndexFifteen)).As_UL_slab(1), inp_slab.Sections(BinaryResources.GetInt(IndexFifteen)).spacing_UL_slab(1), As_main_spacing(0), Total_REPORT, Txt_details, DeepReport)

                    'As min CHECK
                    ASMIN_U(0) = As_req_slab(inp_slab, BinaryResources.GetInt(IndexFifteen), inp_slab.MomentX(3), cover, Total_REPORT, False, Txt_details, DD, DeepReport, As_distr_spacing(0), bars)
                    ' The required area here comes from MomentX(3) for that section.
                    If As_distr_spacing(0) > 8 Then
                        DeepReport.Add_SimpleText("The required spacing of reinf. is greater than 200 mm. ")
                        DeepReport.Add_SimpleText("Hence the distance between parallel bars will be increased so that one bar will be inactive")
                        DeepReport.Add_SimpleText("Thus, As_req will be equal to the minimum reinforcing area considering the crack control spacing limitations as follows")
                        DeepReport.Add_SimpleText("As_minimum approach is used to determine the longitudinal spacing of each layer of reinforcement")
                    End If

                    ' Passing appends the adequate text to both reports; failing copies the
                    ' section's As_UL_slab(1) into its Extra_reinf_area(1) and reports it.
                    If As_main_spacing(0) >= ASMIN_U(0) Then
                        Total_REPORT = Total_REPORT & ("The provided area is adequate")

                        Total_REPORT = Total_REPORT & vbNewLine & "OK"
                        DeepReport.Formulas.Add("The provided area" & SelectConfigTextByIndex(2927) & " is adequate")
                        DeepReport.Formulas.Add("----> OK")
                    Else
                        inp_slab.Sections(BinaryResources.GetInt(IndexFifteen)).Extra_reinf_area(1) = inp_slab.Sections(BinaryResources.GetInt(IndexFifteen)).As_UL_slab(1)
                        Return_Extra_reinf_String(inp_slab.Sections(BinaryResources.GetInt(IndexFifteen)).Extra_reinf_area(1), inp_slab.Sections(BinaryResources.GetInt(IndexFifteen)).spacing_UL_slab(1), Total_REPORT, DeepReport)
                        Total_REPORT = Total_REPORT & vbNewLine
                    End If
                    Exit Sub
            End Select
        End Sub

    End Class
End Module
