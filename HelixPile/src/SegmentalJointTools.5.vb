Imports DeepEx
Imports DeepEx.DxfClass
Imports DeepEx.ToolsClass.Algebra
Imports dxSectionTriangulator
Imports DeepEx.ToolsClass
Imports DeepEx.ToolsClass.MathFunctions

Partial Module SegmentalJointTools
    Partial Public Class SegmentalJoint

        ''' <summary>
        ''' Writes each field as a child element named as ReadXML expects, so the two methods must
        ''' be kept in step when a field is added. Numbers and Booleans reach WriteElementString
        ''' through implicit conversion to String. Booleans come out as "True"/"False", which CBool
        ''' reads back.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "SegmentalJoint")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString(XML_Expressions_ReadWrite.ID_ATT, ID)
            w.WriteElementString("Name", Name)
            w.WriteElementString("TYPE", TYPE)
            w.WriteElementString("Joint_L", Joint_L)
            w.WriteElementString("TAG", TAG)
            w.WriteElementString("Internal_hr", Internal_hr)
            w.WriteElementString("Internal_t", Internal_t)
            w.WriteElementString("Internal_slant", Internal_slant)
            w.WriteElementString("Internal_Chamfer", Internal_Chamfer)
            w.WriteElementString("Internal_ChamferT", Internal_ChamferT)
            w.WriteElementString("InternalJointType", InternalJointType)
            w.WriteElementString("External_hr", External_hr)
            w.WriteElementString("External_t", External_t)
            w.WriteElementString("External_slantOut", External_slantOut)
            w.WriteElementString("External_JointIsInternal", External_JointIsInternal)
            w.WriteElementString("External_slantIn", External_slantIn)
            w.WriteElementString("External_hst", External_hst)
            w.WriteElementString("External_tOUT", External_tOUT)
            w.WriteElementString("External_HasSmallInsertStart", External_HasSmallInsertStart)
            w.WriteElementString("External_hInsert", External_hInsert)
            w.WriteElementString("External_tInsert", External_tInsert)
            w.WriteElementString("External_HasChamfer", External_HasChamfer)
            w.WriteElementString("External_Chamfer", External_Chamfer)
            w.WriteElementString("rConvex", rConvex)
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Unknown element names are skipped and absent ones leave the field unchanged, so a joint
        ''' built with a fresh tag keeps that tag if no TAG node is present. CInt, CDbl and CBool
        ''' throw on text they cannot convert, and CDbl parses with the current culture.
        ''' </summary>
        Public Sub ReadXML(ByRef Nodes As Xml.XmlNodeList)
            For Each x As Xml.XmlNode In Nodes
                Select Case x.LocalName
                    Case "Name"
                        Name = x.InnerText
                    Case "TYPE"
                        TYPE = CInt(x.InnerText)
                    Case "Joint_L"
                        Joint_L = CDbl(x.InnerText)
                    Case "TAG"
                        TAG = x.InnerText
                    Case "Internal_hr"
                        Internal_hr = CDbl(x.InnerText)
                    Case "Internal_t"
                        Internal_t = CDbl(x.InnerText)
                    Case "Internal_slant"
                        Internal_slant = CDbl(x.InnerText)
                    Case "Internal_Chamfer"
                        Internal_Chamfer = CDbl(x.InnerText)
                    Case "Internal_ChamferT"
                        Internal_ChamferT = CDbl(x.InnerText)
                    Case "InternalJointType"
                        InternalJointType = CInt(x.InnerText)
                    Case "External_hr"
                        External_hr = CDbl(x.InnerText)
                    Case "External_t"
                        External_t = CDbl(x.InnerText)
                    Case "External_slantOut"
                        External_slantOut = CDbl(x.InnerText)
                    Case "External_JointIsInternal"
                        External_JointIsInternal = CBool(x.InnerText)
                    Case "External_slantIn"
                        External_slantIn = CDbl(x.InnerText)
                    Case "External_hst"
                        External_hst = CDbl(x.InnerText)
                    Case "External_tOUT"
                        External_tOUT = CDbl(x.InnerText)
                    Case "External_HasSmallInsertStart"
                        External_HasSmallInsertStart = CBool(x.InnerText)
                    Case "External_hInsert"
                        External_hInsert = CDbl(x.InnerText)
                    Case "External_tInsert"
                        External_tInsert = CDbl(x.InnerText)
                    Case "External_HasChamfer"
                        External_HasChamfer = CBool(x.InnerText)
                    Case "External_Chamfer"
                        External_Chamfer = CDbl(x.InnerText)
                    Case "rConvex"
                        rConvex = CDbl(x.InnerText)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Linear search by TAG that returns the zero-based index of the first match. It returns -1
        ''' for a Nothing list, an empty list or no match.
        ''' </summary>
        Public Shared Function ReturnIndexFromTag(ByRef Joints As List(Of SegmentalJoint), ByRef SearchTag As String) As Integer
            If Joints Is Nothing Then Return -1
            If Joints.Count = 0 Then Return -1
            Dim Index As Integer = -1
            For Each x As SegmentalJoint In Joints
                Index += 1
                If x.TAG = SearchTag Then Return Index
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Same search as ReturnIndexFromTag, returning the joint itself or Nothing.
        ''' </summary>
        Public Shared Function ReturnFromTag(ByRef Joints As List(Of SegmentalJoint), ByRef SearchTag As String) As SegmentalJoint
            If Joints Is Nothing Then Return Nothing
            If Joints.Count = 0 Then Return Nothing
            For Each x As SegmentalJoint In Joints
                If x.TAG = SearchTag Then Return x
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Outer offset by TYPE, where 0 gives 0. For 1 and 2, a joint flagged
        ''' External_JointIsInternal adds all six external dimensions; otherwise only
        ''' External_slantIn + External_hr count (for example 5 + 10 = 15). Types 3 and 4 fall to
        ''' Case Else and give 0.
        ''' </summary>
        Public Function ReturnOuterOffset() As Double
            Select Case TYPE
                Case 0
                    Return 0
                Case 1, 2
                    If External_JointIsInternal Then
                        Return External_slantOut + External_slantIn + External_hr + External_hst + External_hInsert + External_tInsert
                    Else
                        Return External_slantIn + External_hr
                    End If
                Case Else
                    Return 0
            End Select
        End Function

        ''' <summary>
        ''' Internal offset for TYPE 1 or 2: Internal_hr + Internal_slant, plus Internal_Chamfer
        ''' when InternalJointType is 1. An InternalJointType other than 0 or 1 leaves the inner
        ''' Select without a Return, so the function yields the Double default 0. TYPE 0 and any
        ''' other TYPE also give 0. Example: hr 8, slant 2 and chamfer 1 give 10 straight and 11
        ''' bevelled.
        ''' </summary>
        Public Function ReturnInternalOffset() As Double
            Select Case TYPE
                Case 0
                    Return 0
                Case 1, 2
                    Select Case InternalJointType
                        Case 0
                            Return Internal_hr + Internal_slant
                        Case 1
                            Return Internal_hr + Internal_slant + Internal_Chamfer
                    End Select
                Case Else
                    Return 0
            End Select
        End Function

        ''' <summary>
        ''' Multiplies every length, including rConvex, by U.L in place, then optionally rounds each
        ''' to U.h decimal places. Repeating the call scales again. TYPE, InternalJointType and the
        ''' Boolean flags are not touched.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByVal DoRound As Boolean)
            Joint_L *= U.L
            Internal_hr *= U.L
            Internal_t *= U.L
            Internal_slant *= U.L
            Internal_Chamfer *= U.L
            Internal_ChamferT *= U.L
            External_hr *= U.L
            External_t *= U.L
            External_slantOut *= U.L
            External_slantIn *= U.L
            External_hst *= U.L
            External_tOUT *= U.L
            External_hInsert *= U.L
            External_tInsert *= U.L
            External_Chamfer *= U.L
            rConvex *= U.L
            If DoRound Then
                Joint_L = Math.Round(Joint_L, U.h)
                Internal_hr = Math.Round(Internal_hr, U.h)
                Internal_t = Math.Round(Internal_t, U.h)
                Internal_slant = Math.Round(Internal_slant, U.h)
                Internal_Chamfer = Math.Round(Internal_Chamfer, U.h)
                Internal_ChamferT = Math.Round(Internal_ChamferT, U.h)
                External_hr = Math.Round(External_hr, U.h)
                External_t = Math.Round(External_t, U.h)
                External_slantOut = Math.Round(External_slantOut, U.h)
                External_slantIn = Math.Round(External_slantIn, U.h)
                External_hst = Math.Round(External_hst, U.h)
                External_tOUT = Math.Round(External_tOUT, U.h)
                External_hInsert = Math.Round(External_hInsert, U.h)
                External_tInsert = Math.Round(External_tInsert, U.h)
                External_Chamfer = Math.Round(External_Chamfer, U.h)
                rConvex = Math.Round(rConvex, U.h)
            End If
        End Sub

    End Class

    Partial Public Class RingGenerator
        ''' <summary>
        ''' Adds a default flat joint when the joint set is empty, then builds the ring segments.
        ''' Both sides of every segment are linked to the last joint in Panels.JOINTS, which is that
        ''' default joint only when the list started empty.
        ''' </summary>
        Public Shared Function GenerateSegmentalRingsAndJoints(ByRef Panels As PanelSet, ByVal TYPE As Integer, ByRef RAD As Double, ByRef W As Double, ByRef U As ProjectInfoHelper.ProjectInfo2, Optional ByRef Angle As Double = 67.5, Optional ByVal bump_Depth As Double = -1) As List(Of Panel2)
            If Panels.JOINTS.Count = 0 Then
                Dim DefaultJoint As SegmentalJoint
                DefaultJoint = GenerateDefaultFlatJoint(U)
                Panels.JOINTS.Add(DefaultJoint)
            End If
            Dim Segments As List(Of Panel2) = GenerateSegmentalRings(TYPE, RAD, W, U, Angle, bump_Depth)
            ' An unsupported ring type returns Nothing; no tags are assigned and Nothing is passed
            ' back to the caller.
            If Segments IsNot Nothing Then
                'ASSIGN LAST JOINT TO SEGMENTAL
                Dim LastJoint As SegmentalJoint = Panels.JOINTS(Panels.JOINTS.Count - 1)
                For Each x As Panel2 In Segments
                    x.TAG_JOINT_LEFT = LastJoint.TAG
                    x.TAG_JOINT_RIGHT = LastJoint.TAG
                Next
            End If
            Return Segments
        End Function

        ''' <summary>
        ''' Dispatches on ring type. Only 0, handled by GenerateSegmentalRingsRectTyp, builds
        ''' segments; 1 or any other value returns Nothing.
        ''' </summary>
        Public Shared Function GenerateSegmentalRings(ByVal TYPE As Integer, ByRef RAD As Double, ByRef W As Double, ByRef U As ProjectInfoHelper.ProjectInfo2, Optional ByRef Angle As Double = 67.5, Optional ByVal bump_Depth As Double = -1) As List(Of Panel2)
            Select Case TYPE
                Case 0
                    Return GenerateSegmentalRingsRectTyp(RAD, W, U, Angle, bump_Depth)
                Case 1
                    Return Nothing
                Case Else
                    Return Nothing
            End Select
        End Function

        ''' <summary>
        ''' Returns one panel per segment kind, not one per piece in the ring. The list holds the
        ''' full segment and, when a leftover angle remains, CounterRev, CounterNorm and Key in that
        ''' order. FullSegmentCount serves only to find the leftover angle given to the key.
        ''' </summary>
        Public Shared Function GenerateSegmentalRingsRectTyp(ByRef RAD As Double, ByRef W As Double, ByRef U As ProjectInfoHelper.ProjectInfo2, ByVal Angle As Double, Optional ByVal bump_Depth As Double = -1) As List(Of Panel2)
            Dim Segments As New List(Of Panel2)
            ' CInt rounds to the nearest integer (ties to even), so the leftover can be negative.
            ' Angle 67.5 gives 5 pieces and 22.5° left for the key. Angle 72 gives 0 left and no
            ' key. Angle 65 rounds 5.54 up to 6 and gives -30, which also yields no key.
            Dim FullSegmentCount As Integer = CInt(360 / Angle)
            Dim UneventDegrees As Double = 360 - Angle * FullSegmentCount
            '' FULL SEGMENT
            Dim FullSegment = New Panel2(True)
            Dim beta = W

            ' Replaces the panel created just above, whose construction with True has already
            ' advanced the shared tag counter. Category 0 set next is CategoryPlain.
            FullSegment = GenerateRectSegment(RAD, beta, U, Angle, bump_Depth)
            FullSegment.Category = 0
            FullSegment.Name = "Full"
            Segments.Add(FullSegment)
            If UneventDegrees > 0 Then
                Dim KeySegment As New Panel2(False)
                ' The key's taper value comes from a resource entry, a different one when
                ' U.UnitSystem is 1. It is multiplied by a further resource entry before
                ' GenerateKeySegment uses it.
                Dim temp As Double = BinaryResources.GetDouble(288)
                If U.UnitSystem = 1 Then
                    temp = BinaryResources.GetDouble(93)
                End If
                KeySegment = GenerateKeySegment(RAD, beta, U, UneventDegrees, temp * BinaryResources.GetDouble(11), bump_Depth)
                KeySegment.Name = "Key"
                Dim CounterRev = New Panel2(False)
                ' The key must be generated first, because its taperOffsetRight feeds both
                ' counter-segment generators.
                Dim TaperOffset As Double = KeySegment.taperOffsetRight
                CounterRev = GenerateCounterSegmentOneSide(RAD, beta, U, Angle, TaperOffset, bump_Depth)
                CounterRev.Name = "CounterRev"
                Dim CounterNorm = New Panel2(False)
                CounterNorm = GenerateCounterSegmentOneSideMirror(RAD, beta, U, Angle, TaperOffset, bump_Depth)
                CounterNorm.Name = "CounterNorm"
                Segments.Add(CounterRev)
                Segments.Add(CounterNorm)
                Segments.Add(KeySegment)
            End If
            Return Segments
        End Function
    End Class

End Module

' Names of the XML items the segmental joint writers share: the ID attribute, as the other writers of this module name it.
Module XML_Expressions_ReadWrite
    ''' <summary>
    ''' SegmentalJoint.ReadXML does not read this attribute back; it matches only child element
    ''' names.
    ''' </summary>
    Public Const ID_ATT As String = "ID"
End Module
