' Declares the report form's disposal, its designer component container and three controls, and
' integer numbering schemes for report sections, detail-result kinds and stage-graph kinds. Each
' scheme runs from 0 with no gaps and ends in a count constant one past its last index, which is
' the length an array needs to hold one entry per item. Template state is split between a shared
' default template with an initialization flag and a per-form template. The folder for report
' logos is worked out once, when the class is first used, from the application's startup path.
Imports DeepEx.plug
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports OpenTK
Imports OpenTK.GLControl
Imports OpenTK.Graphics.OpenGL

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FRM_Reports
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is disposed even if disposing the component
        ' container throws.
        Try
            ' The container is disposed only on an explicit Dispose call (disposing True) and only
            ' if it was ever created, so a form with no components is still disposed without
            ' error.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Friend WithEvents ActionButton As Elegant.Ui.Button
    Friend WithEvents StageGraphList As System.Windows.Forms.CheckedListBox
    Friend WithEvents DragButton As Elegant.Ui.Button

    ''' <summary>
    ''' One instance is shared by every form, built when the class is first used; the flag below
    ''' starts False and is separate from that construction.
    ''' </summary>
    Public Shared defaultTemplate As New ReportTemplate()
    Public Shared defaultTemplateInitialized As Boolean = False
    ''' <summary>
    ''' A per-form template that starts as Nothing until assigned, unlike the shared default above.
    ''' </summary>
    Public template As ReportTemplate

    ''' <summary>
    ''' Declared without a size, so it is Nothing until assigned; the section constants below give
    ''' its indices.
    ''' </summary>
    Public reportSectionStrings() As String

    ''' <summary>
    ''' Section numbers run 0 to 99 with no gaps or repeats, so a new section needs the next free
    ''' value and SEC_COUNT must be raised to match.
    ''' </summary>
    Public Const SEC1_GLOBAL_PROPERTIES As Integer = 0
    Public Const SEC1_MODEL As Integer = 1
    Public Const SEC1_RESULTS As Integer = 2
    Public Const SEC1_SLOPE_STABILITY As Integer = 3
    Public Const SEC1_COSTS As Integer = 4

    Public Const SECN_DESIGN_CODES As Integer = 5
    Public Const SECN_SOIL_TYPES As Integer = 6
    Public Const SECN_SOIL_LAYERS As Integer = 7
    Public Const SECN_STRUCTURAL_MATERIALS As Integer = 8
    Public Const SECN_WALL_SECTIONS As Integer = 9
    Public Const SECN_GRAVITY_WALL_SECTIONS As Integer = 10

    Public Const SEC2_STRUCTURAL_SECTIONS As Integer = 11
    Public Const SECN_STRUTS As Integer = 12
    Public Const SECN_SLABS As Integer = 13
    Public Const SECN_TIEBACKS As Integer = 14
    Public Const SECN_RAKERS As Integer = 15
    Public Const SEC2_GLOBAL_LOADS As Integer = 16
    Public Const SECN_FOOTINGS As Integer = 17
    Public Const SECN_BUILDINGS As Integer = 18
    Public Const SECN_VEHICLES As Integer = 19
    Public Const SECN_3D_POINT_LOADS As Integer = 20
    Public Const SECN_AREA_LOADS As Integer = 21


    Public Const SECN_STATISTICAL_SOIL_DATA As Integer = 22
    Public Const SECN_PROJECT_INFORMATION As Integer = 23
    Public Const SECN_WALL_PROPERTIES As Integer = 24
    Public Const SECN_STAGE_SKETCH As Integer = 25
    Public Const SECN_STAGE_ASSUMPTIONS As Integer = 26
    Public Const SECN_SUPPORT_PROPERTIES As Integer = 27
    Public Const SECN_QUICK_SUMMARY As Integer = 28
    Public Const SECN_TOE_STABILITY As Integer = 29

    'detailed results
    Public Const SECN_DETAIL_TABLES As Integer = 30
    'stages graphs
    Public Const SECN_STAGE_GRAPHS As Integer = 31


    Public Const SEC2_LOADS_AND_CONDITIONS As Integer = 32
    'loads and prescribed condition sections
    Public Const SECN_LINE_LOADS_TABLES As Integer = 33
    Public Const SECN_SURCHARGE_TABLES As Integer = 34
    Public Const SECN_PRESCRIBED_CONDITIONS As Integer = 35

    'supports
    Public Const SEC2_SUPPORTS As Integer = 36
    Public Const SECN_REACTIONS As Integer = 37

    Public Const SECN_STRESS_CHECKS As Integer = 38
    Public Const SECN_CAPACITIES As Integer = 39


    Public Const SEC2_FLOWNETS_CONTOURS As Integer = 40
    'flownets and contours
    Public Const SECN_WATER_PRESSURE_SHADING As Integer = 41
    Public Const SECN_WATER_HEAD_SHADING As Integer = 42
    Public Const SECN_WATER_HEAD_GRID As Integer = 43
    Public Const SECN_UPLIFT_FS As Integer = 44
    Public Const SECN_TOTAL_VERTICAL_STRESS As Integer = 45
    Public Const SECN_EFFECTIVE_VERTICAL_STRESS As Integer = 46


    'statistical results
    Public Const SECN_STATISTICAL_RESTULTS_ALL_STAGES As Integer = 47

    'slope stability
    Public Const SECN_SLOPE_STABILITY_ASSUMPTIONS As Integer = 48
    Public Const SECN_SLOPE_STABILITY_CONTOURS As Integer = 49
    Public Const SECN_SLOPE_STABILITY_SLICE_RESULTS As Integer = 50

    'costing
    Public Const SECN_BASIC_COST_DATA As Integer = 51
    Public Const SECN_COST_ESTIMATE_SUMMARY As Integer = 52
    Public Const SECN_COST_EST_VS_TIME_GRAPH As Integer = 53
    Public Const SECN_COST_EST_VS_STAGE As Integer = 54
    Public Const SECN_ACTUAL_EXPENSE_TABLES As Integer = 55

    Public Const SECN_CONSTRUCTION_TEAM_DATA As Integer = 56
    Public Const SECN_CONSTRUCTION_TEAM_CREWS As Integer = 57


    Public Const SECN_INDEX As Integer = 58
    Public Const SECN_SUMMARY_TABLES As Integer = 59


    Public Const SECN_BASICS_AND_UNITS As Integer = 60
    Public Const SECN_SCOPE As Integer = 61
    Public Const SECN_REFERENCES As Integer = 62
    Public Const SECN_CODES As Integer = 63
    Public Const SECN_GENERAL_ASSUMPTIONS As Integer = 64
    Public Const SECN_DESIGN_PARAMETERS As Integer = 65
    Public Const SECN_SEISMIC As Integer = 66
    Public Const SECN_SLOPE_SOILNAILS_ONE_DS As Integer = 67
    Public Const SECN_WALE_SECTIONS As Integer = 68
    Public Const SECN_WALEBEAM_RESULTS As Integer = 69
    Public Const SECN_SLOPE_SOILNAIL_ALL_NAILS As Integer = 70
    Public Const SECN_HELICAL As Integer = 71
    Public Const SECN_SETTLEMENTS As Integer = 72
    Public Const SECN_CLOUGH_DXP As Integer = 73
    Public Const SECN_CLOUGH_DX As Integer = 74
    Public Const SECN_SOILNAIL_GRAPHS As Integer = 75
    Public Const SECN_MOMENT_TABLES As Integer = 76
    Public Const SECN_FAILUREMODE_SKETCHES As Integer = 77
    Public Const SECN_LOADGROUP_DATA As Integer = 78
    Public Const SECN_STAGE_SKETCH_DEPTH_ANALYSIS As Integer = 79
    Public Const SECN_STAGE_SKETCH_SETTLEMENT_ANALYSIS As Integer = 80
    Public Const SECN_PY_RESPONSE_DATA As Integer = 81
    Public Const SECN_INSTALLATION_TORQUE As Integer = 82
    Public Const SECN_PLATE_RESULTS As Integer = 83
    Public Const SECN_STRESS_POINTS As Integer = 84
    Public Const SECN_DETAILED_CALCULATIONS As Integer = 85
    Public Const SECN_STAGE_LATERALRESULTS As Integer = 86
    Public Const SECN_STRESS_POINTS_LATERAL As Integer = 87
    Public Const SECN_STRESS_POINTS_LATERAL_TABLE As Integer = 88
    Public Const SEC4_PILEGROUP_PILECAP As Integer = 89
    Public Const SECN_PILEGROUP_STAGE_SUMMARY As Integer = 90
    Public Const SECN_PILEGROUP_Lateral_result_views As Integer = 91
    Public Const SECN_PILEGROUP_moments As Integer = 92
    Public Const SECN_PILEGROUP_shears As Integer = 93
    Public Const SECN_PILEGROUP_lateral_displacements As Integer = 94
    Public Const SECN_PILEGROUP_settlements As Integer = 95
    Public Const SECN_PILEGROUP_Individual_pile_table_results As Integer = 96
    Public Const SECN_PILEGROUP_Pile_cap_data As Integer = 97
    Public Const SECN_PILECAP_REINFORCEMENT_COMPLETE_RESULTS As Integer = 98
    Public Const SECN_PILECAP_PUNCHING_SUMMARY As Integer = 99
    ''' <summary>
    ''' One past the highest section index (99), so it fits as the length of an array with one slot
    ''' per section.
    ''' </summary>
    Public Const SEC_COUNT As Integer = 100

    ''' <summary>
    ''' Parallel arrays indexed by the DET constants, one flag and one string per detail-result
    ''' kind; both are Nothing until assigned.
    ''' </summary>
    Public detailResultDefault() As Boolean
    Public detailResultStrings() As String
    Public Const DET_TOTAL_PRESSURES As Integer = 0
    Public Const DET_SOIL_PRESSURES As Integer = 1
    Public Const DET_SURCHARGE_PRESSURES As Integer = 2
    Public Const DET_WATER_PRESSURES As Integer = 3
    Public Const DET_BENDING_MOMENTS As Integer = 4
    Public Const DET_SHEAR_REACTIONS As Integer = 5
    Public Const DET_WALL_DEFLECTIONS As Integer = 6
    Public Const DET_SEISMIC_PRESSURES As Integer = 7
    Public Const DET_WALL_BENDING_CAPACITY As Integer = 8
    Public Const DET_WALL_SHEAR_CAPACITY As Integer = 9

    ''' <summary>
    ''' One past DET_WALL_SHEAR_CAPACITY (9), giving ten detail-result kinds.
    ''' </summary>
    Public Const DET_COUNT As Integer = 10
    ''' <summary>
    ''' The stage-graph indices 0 to 7 follow the same order as DET 0 to 7, so STG_x equals DET_x
    ''' for each shared kind; the two capacity kinds have no stage-graph entry.
    ''' </summary>
    Public stageGraphStrings() As String
    Public Const STG_TOTAL_PRESSURES As Integer = 0
    Public Const STG_SOIL_PRESSURES As Integer = 1
    Public Const STG_SURCHARGE_PRESSURES As Integer = 2
    Public Const STG_WATER_PRESSURES As Integer = 3
    Public Const STG_BENDING_MOMENTS As Integer = 4
    Public Const STG_SHEAR_REACTIONS As Integer = 5
    Public Const STG_WALL_DEFLECTIONS As Integer = 6
    Public Const STG_SEISMIC_PRESSURES As Integer = 7
    ''' <summary>
    ''' One past STG_SEISMIC_PRESSURES (7), giving eight stage-graph kinds.
    ''' </summary>
    Public Const STG_COUNT As Integer = 8

    Private _selectedNode As TreeNode

    Private _currentElement As ListElement


    ''' <summary>
    ''' The leading backslash lets this be appended straight to a directory path without adding a
    ''' separator.
    ''' </summary>
    Public Shared defaultLogoFile As String = "\Nairobi_Skyline.jpg"
    ''' <summary>
    ''' When the startup path ends in "\Debug" (case-sensitive), that suffix is cut off before
    ''' "\orderfiles\reportlogos" is appended. For example, "C:\app\bin\Debug" gives
    ''' "C:\app\bin\orderfiles\reportlogos", while "C:\app" gives "C:\app\orderfiles\reportlogos".
    ''' IIf evaluates both branches before choosing one and returns Object, which the &amp; operator
    ''' converts to a string.
    ''' </summary>
    Public Shared reportLogoDirectory As String =
        IIf(Application.StartupPath.EndsWith("\Debug"), Application.StartupPath.Substring(0, Application.StartupPath.Length - "\Debug".Length), Application.StartupPath) & "\orderfiles\reportlogos"

End Class
