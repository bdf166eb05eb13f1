Option Strict Off
Option Explicit On

Imports System.Xml


Partial Module BuildingModel


    Partial Public Class Beam2




        ''' <summary>
        ''' Writes one beam as an element named by GENNAME, with the ID as an attribute and one
        ''' child element per field. ReadXML below dispatches on the same child names, so a tag
        ''' renamed here must be renamed there too. The order of the children does not matter to
        ''' that reader. Scalar numbers and flags reach WriteElementString as text through the
        ''' implicit conversions that Option Strict Off allows.
        ''' </summary>
        Public Sub WriteToXML(ByRef wn As XmlWriter, ByRef GENNAME As String, ByRef ID As String)
            wn.WriteStartElement(GENNAME)

            wn.WriteAttributeString("ID", ID)

            'Active
            XmlStore.WriteBooleanArrayToXM(wn, "IsActive", IsActive, "N")

            'Section Type
            Building.WriteSectionToXML(wn, "SEC", SEC, "SecType")

            'Material Type
            WriteStructuralMaterialToXML(Material, wn, "MAT", "MatType")

            ' The start point (X1, Y1, Z1) and the end point (X2, Y2, Z2) are written as separate
            ' scalar elements. Create_RectBuilding gives both ends the same Z, but nothing in this
            ' writer depends on that.
            wn.WriteElementString("X1", StartX)
            wn.WriteElementString("Y1", StartY)
            wn.WriteElementString("Z1", StartZ)

            wn.WriteElementString("X2", EndX)
            wn.WriteElementString("Y2", EndY)
            wn.WriteElementString("Z2", EndZ)

            ' The end restraints are double arrays stored under the tags R1z and R2z, which the
            ' reader maps back to StartRestraints and EndRestraints. Each XmlStore helper call in
            ' this method passes the same trailing "N" argument.
            XmlStore.WriteDoubleArrayToXM(wn, "R1z", StartRestraints, "N")
            XmlStore.WriteDoubleArrayToXM(wn, "R2z", EndRestraints, "N")

            wn.WriteElementString("W", Weight)
            wn.WriteElementString("Level_N", Level_N)

            ' Create_RectBuilding fills these two-dimensional arrays by support slot and design
            ' stage, and they go through the 2Array helpers. The reader hands the matching helpers
            ' the element's ChildNodes instead of the element itself.
            XmlStore.WriteBoolean2ArrayToXML(wn, "SupportsItems", SupportsItems, "N")

            XmlStore.WriteIntegerArrayToXML(wn, "SupType", SupType, "N")

            XmlStore.WriteInteger2ArrayToXML(wn, "SupFL_I", SupportFlagsI, "N")
            XmlStore.WriteInteger2ArrayToXML(wn, "SupFL_J", SupportFlagsJ, "N")
            XmlStore.WriteInteger2ArrayToXML(wn, "SupFL_K", SupportFlagsK, "N")

            XmlStore.WriteInteger2ArrayToXML(wn, "SupIndex", SupIndex, "N")

            XmlStore.WriteBooleanArrayToXM(wn, "IsSupportedOnCol", IsSupportedOnCol, "N")

            ' These are the column indices (I, J, K) at the two beam ends. Create_RectBuilding
            ' writes K = -1 for grade beams that sit on footings, and otherwise the index of the
            ' storey below.
            wn.WriteElementString("Sup_ColIndex1I", Sup_ColIndex1I)
            wn.WriteElementString("Sup_ColIndex1J", Sup_ColIndex1J)
            wn.WriteElementString("Sup_ColIndex1K", Sup_ColIndex1K)

            wn.WriteElementString("Sup_ColIndex2I", Sup_ColIndex2I)
            wn.WriteElementString("Sup_ColIndex2J", Sup_ColIndex2J)
            wn.WriteElementString("Sup_ColIndex2K", Sup_ColIndex2K)

            wn.WriteElementString("IsSupportedOnFooting", IsSupportedOnFooting)

            wn.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Restores a beam from the element written by WriteToXML by walking its direct children
        ''' and matching each LocalName. Unknown children are skipped, and an absent child leaves
        ''' its field at whatever value it already held. A partly written element therefore yields a
        ''' mix of file values and prior state. Scalar fields are filled from InnerText by implicit
        ''' conversion, which throws on text that does not parse as the field's type.
        ''' </summary>
        Public Sub ReadXML(ByRef node As XmlNode)
            Dim myItem As XmlNode

            For Each myItem In node.ChildNodes
                Select Case myItem.LocalName
                    Case "IsActive"
                        Call XmlStore.ReadBooleanArrayFromXML(myItem, IsActive)
                    Case "SEC"
                        Call Building.ReadSectionToXML(myItem, SEC)
                    Case "MAT"
                        Call ReadStructuralMaterialXML(Material, myItem)
                    Case "X1"
                        StartX = myItem.InnerText
                    Case "Y1"
                        StartY = myItem.InnerText
                    Case "Z1"
                        StartZ = myItem.InnerText
                    Case "X2"
                        EndX = myItem.InnerText
                    Case "Y2"
                        EndY = myItem.InnerText
                    Case "Z2"
                        EndZ = myItem.InnerText
                    Case "R1z"
                        XmlStore.ReadDoubleArrayFromXML(myItem, StartRestraints)
                    Case "R2z"
                        XmlStore.ReadDoubleArrayFromXML(myItem, EndRestraints)
                    Case "W"
                        Weight = myItem.InnerText
                    Case "Level_N"
                        Level_N = myItem.InnerText

                    ' Unlike the one-dimensional arrays, the two-dimensional ones are read from
                    ' myItem.ChildNodes, which matches how their writer helpers nest the rows.
                    Case "SupportsItems"
                        XmlStore.ReadBoolean2ArrayXML(myItem.ChildNodes, SupportsItems)

                    Case "SupType"
                        XmlStore.ReadIntegerArrayFromXML(myItem, SupType)

                    Case "SupFL_I"
                        XmlStore.ReadInteger2ArrayXML(myItem.ChildNodes, SupportFlagsI)

                    Case "SupFL_J"
                        XmlStore.ReadInteger2ArrayXML(myItem.ChildNodes, SupportFlagsJ)

                    Case "SupFL_K"
                        XmlStore.ReadInteger2ArrayXML(myItem.ChildNodes, SupportFlagsK)

                    Case "SupIndex"
                        XmlStore.ReadInteger2ArrayXML(myItem.ChildNodes, SupIndex)

                    Case "IsSupportedOnCol"
                        XmlStore.ReadBooleanArrayFromXML(myItem, IsSupportedOnCol)

                    Case "Sup_ColIndex1I"
                        Sup_ColIndex1I = myItem.InnerText
                    Case "Sup_ColIndex1J"
                        Sup_ColIndex1J = myItem.InnerText
                    Case "Sup_ColIndex1K"
                        Sup_ColIndex1K = myItem.InnerText

                    Case "Sup_ColIndex2I"
                        Sup_ColIndex2I = myItem.InnerText
                    Case "Sup_ColIndex2J"
                        Sup_ColIndex2J = myItem.InnerText
                    Case "Sup_ColIndex2K"
                        Sup_ColIndex2K = myItem.InnerText


                    ' The text is converted implicitly back into the field, mirroring the implicit
                    ' conversion used when it was written.
                    Case "IsSupportedOnFooting"
                        IsSupportedOnFooting = myItem.InnerText

                End Select
            Next
        End Sub

    End Class

    Partial Public Class Wall2

        ''' <summary>
        ''' Draw and Draw_Rotated use this as the vertical extent drawn above BaseElevation.
        ''' Create_RectBuilding sets it to the clear distance from one floor level up to the
        ''' underside of the next.
        ''' </summary>
        Public Height As Double                  'Beam Depth
        ''' <summary>
        ''' DrawPlan offsets both faces of the wall by a multiple of this value. When the wall is
        ''' seen edge-on, Draw_Rotated uses this value divided by 1000 as a width in pixels.
        ''' </summary>
        Public Thickness As Double               'Beam Width
        Public [Type] As Integer

        Public StartX As Double                  'Beam Start XCoord
        Public StartY As Double                  'Beam Start YCoord

        Public EndX As Double                    'Beam End XCoord
        Public EndY As Double                    'Beam End YCoord

        ''' <summary>
        ''' This is the bottom elevation of the wall. The Trim test in both elevation drawers keeps
        ''' only walls that lie wholly between MC.Ymin and MC.Ymax.
        ''' </summary>
        Public BaseElevation As Double

        Public Weight As Double                  'Gravity Loading Parameter

        ''' <summary>
        ''' Holds one entry per design stage. Draw indexes it directly, while Draw_Rotated and
        ''' DrawPlan clamp the stage to the last entry, so a later stage reuses the final stored
        ''' state.
        ''' </summary>
        Public IsActive() As Boolean             'Active Element

        '================================================================
        'BASIC BEAM MATERIAL PARAMETERS
        '================================================================
        Public DENS As Double                    'Element Density (Elements)

        ''' <summary>
        ''' This is the fill colour in every drawer. ToString and WriteToXML store it as a signed
        ''' ARGB integer.
        ''' </summary>
        Public MyColor As Color                  'Elements Color

        '================================================================
        'SINGLE BEAM OPENNING PARAMETERS
        '================================================================

        Public PERcentOpen As Double             'Openings Percent


        '================================================================
        'SINGLE BEAM MATERIAL PARAMETERS----MULTIPLE MATERIALS
        '================================================================

        'Multiple Materials
        Public USE_MAT As Boolean                'Flag for Multiple Materials use within Single Element
        Public Material As MaterialRoutines.Material 'Element Material



        'Multiple Materials Within a Single Element


        Public Const ModeNone = 0

        '================================================================
        'SINGLE BEAM MATERIAL PARAMETERS
        'OPENING
        '================================================================

        'Elements
        Public LoadsType As Integer

        ''' <summary>
        ''' Create_RectBuilding fills these with the grid indices (I, J, level) of the floor panel
        ''' whose edge the wall stands on. It sets Load_Index to the edge slot, 0 to 3, that the
        ''' panel's WallIndex and HasWall arrays use for this wall.
        ''' </summary>
        Public Load_I As Integer                 'Left Cols/Groundb/Beam Elevation Index
        Public Load_J As Integer                 'Right Cols/Groundb/Beam Elevation Index
        Public Load_K As Integer

        Public Load_Index As Integer             'Assigned Interior Load Set Index



        'Elements
        Public Const StateTwo = 2
        Public Const StateThree = 3
        Public Const StateFour = 4
        Public Const StateFive = 5


        ''' <summary>
        ''' Create_RectBuilding writes 2 for basement walls, 1 for exterior walls and 0 for interior
        ''' walls. These are the same values as the Interior, Exterior and Boundary constants.
        ''' </summary>
        Public IsLocationType As Integer         'For Fiber Sets Load Location

        ''' <summary>
        ''' Create_RectBuilding sets this to 1 for generated basement walls and 2 for interior
        ''' walls. Exterior walls copy it from the ExteriorWall template.
        ''' </summary>
        Public LoadBearingType As Integer        'For Load Bearing Elements

        ''' <summary>
        ''' These defaults stay until Set_eCritical or String_ToBuildingWall overwrites them.
        ''' Set_eCritical only looks up a material case when MatCritIndex reaches the lower bound
        ''' read from BinaryResources.
        ''' </summary>
        Public eCrit As Double = 101
        Public MatCritIndex As Integer = -1

        ''' <summary>
        ''' Leaves IsActive as Nothing. Copy and ToString catch the resulting failure of
        ''' GetUpperBound and treat it as having no stages.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Sizes IsActive to ElNum entries, with indices 0 to ElNum - 1. For example, ElNum = 3
        ''' gives indices 0, 1 and 2, and ElNum = 0 gives an empty array.
        ''' </summary>
        Public Sub New(ByVal ElNum As Integer)
            ReDim Preserve IsActive(ElNum - 1)
        End Sub

        ''' <summary>
        ''' Draws the wall in elevation as a filled rectangle. Plan X maps to screen X and elevation
        ''' maps to screen Y; plan Y is ignored. Example: XNull = 10, MC.Xmin = 0, StartX = 2, EndX
        ''' = 6 and PixPerM_X = 20 give rX = 50 and rW = 80. Then YNull = 5, MC.Ymax = 10,
        ''' BaseElevation = 0, Height = 3 and PixPerM_Y = 20 give rY = 5 + 7 × 20 = 145 and rH = 60.
        ''' </summary>
        Public Sub Draw(ByRef i As Integer, ByRef g As Graphics, ByRef MC As GraphDrawing2.GraphSettings, ByRef PixPerM_X As Double, ByRef PixPerM_Y As Double, ByRef XNull As Integer, ByRef YNull As Integer, ByRef Trim As Boolean)

            ' i is used unclamped, so it must be a valid index into IsActive.
            If IsActive(i) Then

                ' With Trim set, a wall whose top rises above MC.Ymax, or whose base drops below
                ' MC.Ymin, is skipped entirely rather than clipped.
                If Trim = False OrElse Not (BaseElevation + Height > MC.Ymax Or BaseElevation < MC.Ymin) Then

                    Dim p As New Pen(Color.Black)
                    p.Width = 0.0F

                    Dim fnt As New Font("Times New Roman", 5, FontStyle.Bold)

                    Dim B As New SolidBrush(Color.LightGray)

                    ' The rectangle starts at the smaller X, so a wall drawn from either end
                    ' produces the same box. Screen Y is measured down from MC.Ymax to the top of
                    ' the wall.
                    Dim rX As Integer = XNull + (Math.Min(StartX, EndX) - MC.Xmin) * PixPerM_X
                    Dim rY As Integer = YNull + (MC.Ymax - BaseElevation - Height) * PixPerM_Y

                    Dim rW As Integer = Math.Abs(StartX - EndX) * PixPerM_X
                    Dim rH As Integer = Height * PixPerM_Y

                    ' The wall's own colour replaces the LightGray set at construction before the
                    ' fill.
                    B.Color = MyColor

                    ' The fill comes first and the outline second, so the border stays visible
                    ' over the fill.
                    g.FillRectangle(B, rX, rY, rW, rH)
                    g.DrawRectangle(p, rX, rY, rW, rH)

                End If

            End If
        End Sub

        ''' <summary>
        ''' Draws the same elevation rectangle as Draw, but first passes the plan end points through
        ''' TransformCoordinatesXref with the centre (xC, yC) and AngleC. The transformed X values
        ''' then set the horizontal position and the width.
        ''' </summary>
        Public Sub Draw_Rotated(ByRef i As Integer, ByRef g As Graphics, ByRef MC As GraphDrawing2.GraphSettings,
                           ByRef PixPerM_X As Double, ByRef PixPerM_Y As Double, ByRef XNull As Integer, ByRef YNull As Integer,
                           ByRef Trim As Boolean, ByRef xC As Double, ByRef yC As Double, ByRef AngleC As Double)


            ' Clamps the stage to the last IsActive entry. A negative i is not clamped.
            Dim i1 As Integer = Math.Min(i, IsActive.GetUpperBound(0))

            If IsActive(i1) Then

                If Trim = False OrElse Not (BaseElevation + Height > MC.Ymax Or BaseElevation < MC.Ymin) Then

                    ' Index 1 holds the start point and index 0 the end point. The arrays are
                    ' handed to the transform and read back afterwards.
                    Dim xx(1) As Double
                    Dim yy(1) As Double

                    xx(1) = StartX
                    xx(0) = EndX


                    yy(1) = StartY
                    yy(0) = EndY

                    ' When AngleC is exactly 90, the transform is skipped and the raw plan X
                    ' values are used.
                    If AngleC <> 90 Then TransformCoordinatesXref(xx, yy, xC, yC, AngleC, True)

                    Dim p As New Pen(Color.Black)
                    p.Width = 0.0F


                    Dim fnt As New Font("Times New Roman", 5, FontStyle.Bold)

                    Dim B As New SolidBrush(Color.LightGray)

                    Dim rX As Integer = XNull + (Math.Min(xx(1), xx(0)) - MC.Xmin) * PixPerM_X
                    Dim rY As Integer = YNull + (MC.Ymax - BaseElevation - Height) * PixPerM_Y

                    Dim rW As Integer = Math.Abs(xx(0) - xx(1)) * PixPerM_X

                    ' A wall whose transformed ends share the same X would get zero width. Its
                    ' width becomes Thickness × PixPerM_X / 1000, and it is shifted left by that
                    ' amount. For example, Thickness = 200 and PixPerM_X = 20 give a 4-pixel strip
                    ' that ends at the original rX.
                    If rW = 0 Then
                        rX = rX + (-Thickness) * PixPerM_X / 1000.0F
                        rW = (Thickness) * PixPerM_X / 1000.0F
                    End If

                    Dim rH As Integer = Height * PixPerM_Y

                    B.Color = MyColor

                    g.FillRectangle(B, rX, rY, rW, rH)
                    g.DrawRectangle(p, rX, rY, rW, rH)

                End If
            End If
        End Sub

        ''' <summary>
        ''' Delegates to the two-argument Copy. Both parameters are ByRef and that overload assigns
        ''' a new Wall2 to its target, so the caller's variable ends up holding a fresh object
        ''' filled from this wall.
        ''' </summary>
        Public Sub Copy(ByRef B2 As Wall2)
            Copy(Me, B2)
        End Sub


    End Class

End Module
