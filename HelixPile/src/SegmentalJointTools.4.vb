Imports DeepEx.Combinatorics
Imports DeepEx.MathematicalFunctionsAndToolkit

Partial Module SegmentalJointTools

    Partial Public Class Panel2

        ''' <summary>
        ''' Category codes; 3 is CategoryHoneyComb, declared with the other Panel2 fields. Category
        ''' is written to XML and compared in both section-matching functions.
        ''' </summary>
        Public Const CategoryPlain As Integer = 0
        Public Const CategoryCurved As Integer = 1
        Public Const CategoryTapered As Integer = 2
        Public Const CategoryOther As Integer = 4

        ''' <summary>
        ''' RADIUS_TYPE codes read by GetOuterRadius; the third code, 2, is RadiusOther.
        ''' </summary>
        Public Const RadiusFixed As Integer = 0
        Public Const RadiusVariable As Integer = 1

        ''' <summary>
        ''' Reads section's properties
        ''' </summary>
        ''' <param name="oNodes"></param>
        ''' <remarks></remarks>
        Sub ReadXML(ByRef oNodes As Xml.XmlNodeList)
            ' Matches child nodes by local name, so their order does not matter and unknown names
            ' are skipped. A field whose node is absent keeps its current value; GroupId, Height
            ' and Weight have no case here and keep what the constructor set. Note the short names
            ' "T" for Thickness and "r" for BaseRadius. Numeric fields take InnerText through VB's
            ' implicit string conversion, which uses the current culture and throws on text that
            ' is not a number.
            For Each ChildNode As Xml.XmlNode In oNodes
                Select Case ChildNode.LocalName
                    Case "Name" : Me.Name = ChildNode.InnerText
                    Case "Category" : Me.Category = ChildNode.InnerText
                    Case "HoneyCombOffset" : Me.HoneyCombOffset = ChildNode.InnerText
                    Case "LarcEndIn" : Me.LarcEndIn = ChildNode.InnerText
                    Case "LarcEndOut" : Me.LarcEndOut = ChildNode.InnerText
                    Case "LarcStartOut" : Me.LarcStartOut = ChildNode.InnerText
                    Case "LarcStartIn" : Me.LarcStartIn = ChildNode.InnerText
                    Case "RADIAL_SLANT_TYPE" : Me.RADIAL_SLANT_TYPE = ChildNode.InnerText
                    Case "RADIUS_TYPE" : Me.RADIUS_TYPE = ChildNode.InnerText
                    Case "Shape" : Me.Shape = ChildNode.InnerText
                    Case "T" : Me.Thickness = ChildNode.InnerText
                    Case "TAG" : Me.TAG = ChildNode.InnerText
                    Case "taperAngleLeft" : Me.taperAngleLeft = ChildNode.InnerText
                    Case "taperAngleRight" : Me.taperAngleRight = ChildNode.InnerText
                    Case "taperLongEnd" : Me.taperLongEnd = ChildNode.InnerText
                    Case "taperLongStart" : Me.taperLongStart = ChildNode.InnerText
                    Case "taperOffsetLeft" : Me.taperOffsetLeft = ChildNode.InnerText
                    Case "taperOffsetRight" : Me.taperOffsetRight = ChildNode.InnerText
                    Case "taperVerticalEnd" : Me.taperVerticalEnd = ChildNode.InnerText
                    Case "taperVerticalStart" : Me.taperVerticalStart = ChildNode.InnerText
                    Case "TAG_JOINT_LEFT" : Me.TAG_JOINT_LEFT = ChildNode.InnerText
                    Case "TAG_JOINT_RIGHT" : Me.TAG_JOINT_RIGHT = ChildNode.InnerText
                    Case "TAPER_DEFINITION" : Me.TAPER_DEFINITION = ChildNode.InnerText
                    Case "THETA_DEG" : Me.THETA_DEG = ChildNode.InnerText
                    Case "width" : Me.width = ChildNode.InnerText
                    Case "CenterOffsetFromStart" : Me.CenterOffsetFromStart = ChildNode.InnerText
                    Case "r" : Me.BaseRadius = ChildNode.InnerText
                    Case "ConcMatIndex" : Me.ConcMatIndex = ChildNode.InnerText
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Linear search that returns the first panel whose TAG equals tagId. It returns Nothing
        ''' for a Nothing list, an empty list or no match. With duplicate tags, the later panels are
        ''' never returned.
        ''' </summary>
        Public Shared Function ReturnFromTag(ByRef oUnitSegmentSections As List(Of Panel2), ByRef tagId As String) As Panel2

            If oUnitSegmentSections Is Nothing Then
                Return Nothing
            Else
                If oUnitSegmentSections.Count = 0 Then
                    Return Nothing
                Else
                    For Each oSection As Panel2 In oUnitSegmentSections
                        If oSection.TAG = tagId Then
                            Return oSection
                        End If
                    Next
                End If
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' Same search as ReturnFromTag, but returns the zero-based position, counted up from -1
        ''' for each panel visited. Returns -1 when nothing matches.
        ''' </summary>
        Public Shared Function ReturnIndexFromTag(ByRef oUnitSegmentSections As List(Of Panel2), ByRef tagId As String) As Integer

            If oUnitSegmentSections Is Nothing Then
                Return -1
            Else
                If oUnitSegmentSections.Count = 0 Then
                    Return -1
                Else
                    Dim value As Integer = -1
                    For Each oSection As Panel2 In oUnitSegmentSections
                        value += 1
                        If oSection.TAG = tagId Then
                            Return value
                        End If
                    Next
                End If
            End If

            Return -1
        End Function

        ''' <summary>
        ''' Find a matching tapered section compared to a given one
        ''' </summary>
        Public Shared Function FindMatchingSectionForTapers(ByRef oSect_YOld As Panel2,
                                                          ByRef oUnitSegmentSections As List(Of Panel2),
                                                          ByRef reversed As Boolean) As Integer

            ' Position of the current candidate. It is advanced before the tests, so it equals the
            ' candidate's list index when returned.
            Dim value As Integer = -1

            For Each os As Panel2 In oUnitSegmentSections

                value += 1

                ' A candidate must have a different Shape but the same Category, Thickness, width,
                ' THETA_DEG and GroupId. All comparisons are exact Double equality, so values that
                ' differ only by rounding do not match.
                If os.Shape <> oSect_YOld.Shape AndAlso os.Category = oSect_YOld.Category AndAlso os.Thickness = oSect_YOld.Thickness AndAlso
                           os.width = oSect_YOld.width AndAlso os.THETA_DEG = oSect_YOld.THETA_DEG AndAlso
                           os.GroupId = oSect_YOld.GroupId Then

                    ' dovrc stays True only if the candidate's taperLongStart and taperLongEnd
                    ' equal the old section's both in the same order and in swapped order, which
                    ' holds only when all four values are equal. For example, 0.1/0.1 against
                    ' 0.1/0.1 passes, while 0.1/0.2 against 0.1/0.2 fails at the swapped test.
                    Dim dovrc As Boolean = False

                    If os.taperLongStart = oSect_YOld.taperLongStart And os.taperLongEnd = oSect_YOld.taperLongEnd Then
                        dovrc = True
                    End If
                    If os.taperLongStart = oSect_YOld.taperLongEnd And os.taperLongEnd = oSect_YOld.taperLongStart Then
                        If dovrc Then
                            reversed = True
                        End If

                    Else
                        dovrc = False
                    End If

                    ' With the same taper definition, left/right values equal side for side give
                    ' reversed = True. Crossed values (candidate left = old right and the reverse)
                    ' give reversed = False. The first qualifying candidate in list order wins.
                    If dovrc AndAlso os.TAPER_DEFINITION = oSect_YOld.TAPER_DEFINITION Then

                        Select Case os.TAPER_DEFINITION
                            Case TaperByAngle
                                If os.taperAngleLeft = oSect_YOld.taperAngleLeft And os.taperAngleRight = oSect_YOld.taperAngleRight Then
                                    reversed = True
                                    Return value
                                ElseIf os.taperAngleLeft = oSect_YOld.taperAngleRight And os.taperAngleRight = oSect_YOld.taperAngleLeft Then
                                    reversed = False
                                    Return value
                                End If

                            Case TaperByOffset
                                If os.taperOffsetLeft = oSect_YOld.taperOffsetLeft And os.taperOffsetRight = oSect_YOld.taperOffsetRight Then
                                    reversed = True
                                    Return value
                                ElseIf os.taperOffsetLeft = oSect_YOld.taperOffsetRight And os.taperOffsetRight = oSect_YOld.taperOffsetLeft Then
                                    reversed = False
                                    Return value
                                End If

                        End Select

                    End If

                End If

            Next

            ' No candidate qualified. reversed may still hold True from an earlier candidate that
            ' passed the taper-length test.
            Return -1
        End Function

        ''' <summary>
        ''' Returns the indices of every panel whose BaseRadius equals half of RADIUS and whose
        ''' Category and Shape both match. Each optional filter applies only when given: sectWidth
        ''' and sectDepth when greater than zero (checked against width and Thickness), and o when
        ''' zero or more (checked against GroupId). A Nothing or empty list yields an empty list,
        ''' never Nothing.
        ''' </summary>
        Public Shared Function MatchBasedOnCategoryAndShape(ByRef RADIUS As Double,
                                                         ByRef Category As Integer,
                                                         ByRef Shape As Integer,
                                                         ByRef oUnitSegmentSections As List(Of Panel2),
                                                         Optional ByVal o As Integer = -1,
                                                         Optional ByVal sectWidth As Double = -1,
                                                         Optional ByVal sectDepth As Double = -1) As List(Of Integer)
            Dim value As New List(Of Integer)
            If oUnitSegmentSections Is Nothing Then
                Return value
            ElseIf oUnitSegmentSections.Count = 0 Then
                Return value
            Else


                For i As Integer = 0 To oUnitSegmentSections.Count - 1
                    ' Both sides are rounded to 12 decimals so that floating-point noise from
                    ' halving does not break an exact match. For example, RADIUS 6.0 matches a
                    ' BaseRadius of 3.0.
                    If Math.Round(oUnitSegmentSections(i).BaseRadius, 12) = Math.Round(0.5# * RADIUS, 12) _
                        AndAlso (oUnitSegmentSections(i).Category = Category And oUnitSegmentSections(i).Shape = Shape) Then

                        Dim tobeAdded As Boolean = True
                        If sectWidth > 0.0# AndAlso oUnitSegmentSections(i).width <> sectWidth Then
                            tobeAdded = False
                        End If

                        If sectDepth > 0.0# AndAlso oUnitSegmentSections(i).Thickness <> sectDepth Then
                            tobeAdded = False
                        End If

                        If o >= 0 Then
                            If oUnitSegmentSections(i).GroupId <> o Then
                                tobeAdded = False
                            End If
                        End If

                        If tobeAdded Then
                            value.Add(i)
                        End If

                    End If
                Next
                Return value
            End If
        End Function

        ''' <summary>
        ''' Outer radius by RADIUS_TYPE, with Thickness scaled by projectInfo.Span: 0 returns
        ''' BaseRadius, 1 adds the full scaled thickness and 2 adds half of it. With BaseRadius 3,
        ''' Thickness 0.3 and Span 1 this gives 3, 3.3 and 3.15. Any other code returns 0.
        ''' </summary>
        Public Function GetOuterRadius(ByRef projectInfo As ProjectInfoHelper.ProjectInfo2) As Double

            GetOuterRadius = 0.0#
            Select Case RADIUS_TYPE
                Case RadiusFixed
                    GetOuterRadius = Me.BaseRadius
                Case 2
                    GetOuterRadius = Me.BaseRadius + Me.Thickness * projectInfo.Span / 2.0#
                Case RadiusVariable
                    GetOuterRadius = Me.BaseRadius + Me.Thickness * projectInfo.Span

            End Select
        End Function

        ''' <summary>
        ''' Area of an annular sector between the outer radius and a radius one scaled thickness
        ''' inside it, multiplied by AreaCoeff, width and Span. Example: THETA_DEG 90 (fi about
        ''' 1.5708), r 3.3 and r_1 3.0 give 0.5 × 1.5708 × 1.89 ≈ 1.484, then × AreaCoeff 25 × width
        ''' 1.5 × Span 1 ≈ 55.7. For RADIUS_TYPE 0 the sector lies inside BaseRadius.
        ''' </summary>
        Public Function GetWeight(ByRef AreaCoeff As Double, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2) As Double
            Dim fi As Double = GeometryHelpers.ToRadians(Me.THETA_DEG)
            Dim r As Double = Me.GetOuterRadius(projectInfo)
            Dim r_1 As Double = r - Me.Thickness * projectInfo.Span
            GetWeight = 0.5# * fi * (r ^ 2.0# - r_1 ^ 2.0#) * AreaCoeff * Me.width * projectInfo.Span
        End Function

    End Class

    Partial Public Class SegmentalJoint

        Public Name As String

        Public TAG As String

        ''' <summary>
        ''' Joint kind code. ReturnOuterOffset and ReturnInternalOffset use the literals 0, 1 and 2
        ''' for FlatType, SegmentalType and TypeExternal, and treat 3 and 4 like any unknown code.
        ''' </summary>
        Public TYPE As Integer
        Public Const FlatType As Integer = 0
        Public Const SegmentalType As Integer = 1
        Public Const TypeExternal As Integer = 2
        Public Const TypeSlant As Integer = 3
        Public Const TypeCustom As Integer = 4

        Public Joint_L As Double

        Public Internal_hr As Double
        Public Internal_t As Double
        Public Internal_slant As Double
        Public Internal_Chamfer As Double
        Public Internal_ChamferT As Double
        ''' <summary>
        ''' JointStraight or JointBevel; only a bevel adds Internal_Chamfer in ReturnInternalOffset.
        ''' </summary>
        Public InternalJointType As Integer = 0

        Public Const JointStraight As Integer = 0
        Public Const JointBevel As Integer = 1

        Public External_hr As Double
        Public External_t As Double
        Public External_slantOut As Double
        ''' <summary>
        ''' Chooses between the full external offset sum and the short External_slantIn +
        ''' External_hr form in ReturnOuterOffset.
        ''' </summary>
        Public External_JointIsInternal As Boolean
        Public External_slantIn As Double
        Public External_hst As Double
        Public External_tOUT As Double
        Public External_HasSmallInsertStart As Boolean
        Public External_hInsert As Double
        Public External_tInsert As Double
        Public External_HasChamfer As Boolean
        Public External_Chamfer As Double

        Public rConvex As Double


        ''' <summary>
        ''' Pre-increments the shared joint counter and adds the "j_" prefix, so the first tag is
        ''' "j_0". The joint and Panel2 counters are independent.
        ''' </summary>
        Public Shared Function GetNextTag() As String
            TagCounter += 1
            Return "j_" & TagCounter
        End Function

        Public Shared TagCounter As Integer = -1

        Public Sub New(Optional ByVal NewTag As Boolean = False)
            If NewTag Then
                Me.TAG = GetNextTag()
            End If
        End Sub

        ''' <summary>
        ''' Clones the segmental joint
        ''' </summary>
        ''' <param name="keepTAG">keeps the original tag</param>
        ''' <returns>a new segmental joint with the same amount of properties</returns>
        ''' <remarks>If keep tag=false the object tag is renewed</remarks>
        Public Function Clone(Optional ByVal keepTAG As Boolean = False) As SegmentalJoint
            ' Constructing with True draws a tag before MemberwiseClone replaces the object. Each
            ' Clone therefore advances the counter once, and twice when keepTAG is False.
            ' MemberwiseClone is a shallow copy, which here carries every field because all of
            ' them are value types or strings.
            Dim value As New SegmentalJoint(True)
            value = Me.MemberwiseClone
            If keepTAG = False Then
                value.TAG = GetNextTag()
            End If
            Return value
        End Function

        ''' <summary>
        ''' Writes the joint counter as "counT" before the joints, so ReadXMLlist can restore
        ''' numbering. Each joint follows under "SegmentalJointProperties", with its zero-based
        ''' position converted implicitly to the String ID parameter.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef oXML As Xml.XmlWriter, ByRef oSJList As List(Of SegmentalJoint),
                                       ByRef attr_A_Id As String,
                                       Optional ByRef strTAG As String = "SegmentalJointList")
            oXML.WriteStartElement(strTAG)
            oXML.WriteAttributeString("Id", attr_A_Id)

            oXML.WriteElementString("counT", TagCounter)

            Dim j As Integer = -1
            For Each oSJ As SegmentalJoint In oSJList

                j += 1
                oSJ.WriteToXML(oXML, j, "SegmentalJointProperties")

            Next

            oXML.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Restores TagCounter from "counT" and rebuilds one joint per "SegmentalJointProperties"
        ''' node, appended in document order. Other nodes are ignored.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef oNodes As Xml.XmlNodeList,
                                      ByRef oSJList As List(Of SegmentalJoint))
            For Each ChildNode As Xml.XmlNode In oNodes
                Select Case ChildNode.LocalName
                    Case "counT" : TagCounter = ChildNode.InnerText
                    Case "SegmentalJointProperties"
                        ' Built with True, so each joint read advances the counter past the
                        ' restored value before ReadXML overwrites TAG with the stored one.
                        Dim sj As New SegmentalJoint(True)
                        sj.ReadXML(ChildNode.ChildNodes)
                        oSJList.Add(sj)
                End Select
            Next
        End Sub

    End Class

End Module
