Option Strict Off
Option Explicit On

Partial Module MOD_ImportDingo

#Region "Supporting classes"

    ''' <summary>
    ''' One record per depth reading at a location. Numeric fields are Nullable, so a blank reading
    ''' can stay Nothing instead of becoming a zero reading.
    ''' </summary>
    Class CPTDataPointDingo
        Property LocationId As String ' Vị trí hố đào
        Property Depth As Nullable(Of Double) ' Chiều sâu
        Property QcValue As Nullable(Of Double) ' Sức kháng mũi (qc)
        Property QtValue As Nullable(Of Double) ' Sức kháng tổng cộng (qt)
        Property FsValue As Nullable(Of Double) ' Sức kháng ma sát (fs)
        Property U2Value As Nullable(Of Double) ' Áp lực nước kẽ (u2)
        Property U0Value As Nullable(Of Double) ' Áp lực nước thủy tĩnh (u0)
        Property U1Value As Nullable(Of Double) ' Áp lực nước kẽ (u1)
        ''' <summary>
        ''' Nothing here derives Rf from FsValue and QcValue, so the stored ratio can differ from
        ''' them.
        ''' </summary>
        Property RfValue As Nullable(Of Double) ' Tỉ số ma sát (Rf)
        Property SoilType As String ' Loại đất
        Property Remarks As String ' Ghi chú
    End Class

    ''' <summary>
    ''' Depth and the limits are Nullable, so a sample that has only some of its tests keeps the
    ''' others as Nothing.
    ''' </summary>
    Class AtterbergLimit
        Property LocationId As String ' Vị trí hố đào
        Property Depth As Nullable(Of Double) ' Chiều sâu
        Property MoistureContent As Nullable(Of Double) ' Độ ẩm tự nhiên
        Property LiquidLimit As Nullable(Of Double) ' Giới hạn chảy
        Property PlasticLimit As Nullable(Of Double) ' Giới hạn dẻo
        ''' <summary>
        ''' Nothing in this class keeps the index equal to LiquidLimit minus PlasticLimit, for
        ''' example 45 - 20 = 25, so a mismatch is kept as read.
        ''' </summary>
        Property PlasticityIndex As Nullable(Of Double) ' Chỉ số dẻo
        Property Description As String ' Mô tả

    End Class


    ''' <summary>
    ''' UndrainedShearStrength and CellPressure are independent Nullable values, and either can be
    ''' Nothing when the other is set.
    ''' </summary>
    Class DingoTriaxialTest
        Property LocationId As String ' Vị trí hố đào
        Property Depth As Nullable(Of Double) ' Chiều sâu
        Property UndrainedShearStrength As Nullable(Of Double) ' Sức kháng cắt không thoát nước
        Property CellPressure As Nullable(Of Double) ' Áp lực buồng
        Property SpecimenDiameter As Nullable(Of Double) ' Đường kính mẫu
        Property TestType As String ' Loại thí nghiệm
        Property Remarks As String ' Ghi chú
    End Class

    ' === DingoPileDetailImporter ===

    Class DingoPile
        ''' <summary>
        ''' Detail, test and result records point to a pile only through a matching PileId string.
        ''' These classes do not check that the match exists.
        ''' </summary>
        Property Id As String
        Property Material As String
        Property InstallationMethod As String
        ''' <summary>
        ''' Length is not tied to GroundLevel and BaseLevel. For example, 10.0 - (-15.0) = 25.0 is
        ''' not enforced.
        ''' </summary>
        Property Length As Nullable(Of Double)
        Property GroundLevel As Nullable(Of Double)
        Property BaseLevel As Nullable(Of Double)
        ''' <summary>
        ''' The section values are stored as given, not computed from Shape and Dimension, so they
        ''' can disagree.
        ''' </summary>
        Property ShaftCircumference As Nullable(Of Double)
        Property ShaftArea As Nullable(Of Double)
        Property BaseArea As Nullable(Of Double)
        Property Shape As String
        Property Dimension As Nullable(Of Double)
        Property BaseDimension As Nullable(Of Double)
        Property CasingDepth As Nullable(Of Double)
        Property CasingType As String
        Property WallThickness As Nullable(Of Double)
        Property Purpose As String
        Property DesignLoad As Nullable(Of Double)
        Property SupportFluid As String
        Property Remarks As String
        Property ConcreteStrengthClass As String
        Property ConcreteDesignClass As String

    End Class

    ' === BoredPileDetailImporter ===
    Class DingoBoredPileDetail
        Property PileId As String
        ''' <summary>
        ''' Times stay as text and are never parsed here, so sorting them compares strings, not
        ''' clock times.
        ''' </summary>
        Property StartTime As String
        Property ShaftBoredTime As String
        Property BaseBoredTime As String
        Property ConcretedTime As String
        Property Diameter As Nullable(Of Double)
        Property Remarks As String
        Property GroutDetails As String
    End Class

    ' === DrivenPileDetailImporter ===
    Class DingoDrivenPileDetail
        Property PileId As String
        Property PreboreTime As String
        Property DrivingTime As String
        Property InstallationRate As Nullable(Of Double)
        Property CastTime As String
        ''' <summary>
        ''' Integer keeps the blow count whole, and Nothing marks a count that was not recorded.
        ''' </summary>
        Property Blows As Nullable(Of Integer)
        Property Penetration As Nullable(Of Double)
        Property ShoeDetails As String
        Property GroutDetails As String
        Property Remarks As String
    End Class

    ''' <summary>
    ''' Represents a Dingo file pile test summary record.
    ''' </summary>
    Class DingoPileTest
        ' Pile Id (e.g., “RC95-6.6f”)
        Property PileId As String

        ' Test Id (e.g., “1”)
        Property TestId As String

        ' Buoyancy / active loading type (e.g., “Buoyancy”)
        Property LoadingType As String

        ' Time from installation (e.g., “6 days”)
        Property TimeFromInstall As String

        ' Test rate or speed (e.g., “60 mm/min”)
        Property TestRate As Nullable(Of Double)

        ' Remarks for the test block (may include pipes, notes, etc.)
        Property Remarks As String
    End Class

    ''' <summary>
    ''' Represents a static load test result over time (all attributes captured from dataframe).
    ''' </summary>
    Class DingoStaticLoadTestResult
        ' Pile Id (e.g., “RC95-6.6f”)
        Property PileId As String
        ''' <summary>
        ''' This is a string, so "10" sorts before "2". A result row matches its DingoPileTest only
        ''' by equal PileId and TestId text.
        ''' </summary>
        Property TestId As String

        ' Applied load (in tonnes, or numeric)
        Property Load As Nullable(Of Double)

        ' Settlement (in mm, or numeric)
        Property Settlement As Nullable(Of Double)

        ' Time in minutes from start of load hold
        Property Time As Nullable(Of Double)

        ' LoadCell2 Depth (e.g., “13000”)
        Property LoadCell2Depth As String

        ' LoadCell2 Load (numeric)
        Property LoadCell2Load As Nullable(Of Double)

        ' LoadCell2 Settlement (numeric)
        Property LoadCell2Settlement As Nullable(Of Double)

        ' LoadCell3 Depth (e.g., “25000”)
        Property LoadCell3Depth As String

        ' LoadCell3 Load (numeric)
        Property LoadCell3Load As Nullable(Of Double)

        ' LoadCell3 Settlement (numeric)
        Property LoadCell3Settlement As Nullable(Of Double)

        ' LoadCell4 Depth (e.g., “32600”)
        Property LoadCell4Depth As String

        ' LoadCell4 Load (numeric)
        Property LoadCell4Load As Nullable(Of Double)

        ' LoadCell4 Settlement (numeric)
        Property LoadCell4Settlement As Nullable(Of Double)

        ' Optional free‐form annotation
        Property Description As String
    End Class

    ''' <summary>
    ''' Represents a cyclic load test result row for a given pile and test, preserving all dataframe attributes exactly.
    ''' </summary>
    Class DingoCyclicLoadTestResult
        ' Pile Id (e.g., "CL1")
        Property PileId As String

        ' Test Id (e.g., "1")
        Property TestId As String

        ' Cycle number (e.g., "3")
        Property CycleNumber As Nullable(Of Integer)

        ' Applied load (e.g., "159.000")
        Property Load As Nullable(Of Double)

        ' Settlement (numeric, e.g., "72.9")
        Property Settlement As Nullable(Of Double)

        ' Time in minutes (e.g., "0", "1", "2", …)
        Property Time As Nullable(Of Double)

        ' Optional remarks in the form "key:[value1,value2,…]" (e.g., "Force_Data_Count:[3],Gauge_Data_Count:[3],Time:[0,1,2]")
        Property Remarks As String
    End Class

#End Region

    ' ══════════════════════════════════════════════════════════════
    ' DINGO DATA PROCESSING UTILITIES
    ' ══════════════════════════════════════════════════════════════

#Region "Dingo Boring Log"

    Partial Public Class BoringLogImporter
        ''' <summary>
        ''' ReadOnly sets the reference once, at construction, and each BoringLogImporter owns its
        ''' own instance.
        ''' </summary>
        Private ReadOnly importer As New DingoImporter

    End Class

#End Region

End Module
