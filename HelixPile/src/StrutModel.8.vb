Imports System.Xml

Friend Module StrutModel

    Partial Public Class Strut

        ''' <summary>
        ''' Fills the caller's profile from child elements by matching each LocalName against
        ''' decoded names, and elements that match none are ignored. The profile is a structure
        ''' passed ByRef, so the assignments reach the caller's copy. CBool throws when a flag's
        ''' text is not a Boolean.
        ''' </summary>
        Public Shared Sub ReadStrutCapacityEnvelopeProfileXML(ByRef nodes As XmlNodeList, ByRef profile As CapProfile)
            For Each node As XmlNode In nodes
                Dim nodeName As String = node.LocalName
                Select Case nodeName
                    Case TextDecoder.Decode("", 62304)
                        profile.Name = node.InnerText
                    Case TextDecoder.Decode("", 57612)
                        profile.IsStartPinned = CBool(node.InnerText)
                    Case TextDecoder.Decode("", 58327)
                        profile.IsEndPinned = CBool(node.InnerText)
                    Case TextDecoder.Decode("", 63054)
                        XmlStore.ReadDoubleArrayFromXML(node, profile.Pressures)
                    Case TextDecoder.Decode("", 57355)
                        XmlStore.ReadDoubleArrayFromXML(node, profile.Lengths)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Returns a new list holding a MemberwiseClone of each strut. The copy is shallow:
        ''' reference fields such as StandardLengths, the transition lists and CapProfiles are
        ''' shared with the originals, so changing them through a clone changes the source too. Each
        ''' clone also keeps its original's TAG, so ReturnFromTag on a merged list finds the earlier
        ''' one.
        ''' </summary>
        Public Shared Function CloneList(ByRef list As List(Of Strut)) As List(Of Strut)
            Dim result As New List(Of Strut)
            For Each item As Strut In list
                result.Add(DirectCast(item.MemberwiseClone(), Strut))
            Next
            Return result
        End Function
    End Class

    ''' <summary>
    ''' ModifyUnitsStrutTransition converts each transition segment by scaling Length with the
    ''' length factor and the other dimensions with the Dx factor; the Integer counts and ShapeType
    ''' are left unchanged.
    ''' </summary>
    Public Structure StrutTransition
        ' ShapeType: 1 the box (rectangular hollow, with its width B), 0 the plate girder, as the transition table lists them
        Public Enum enumShape
            PlateGirder = 0
            RectangularHSS = 1
        End Enum
        Public ID As String
        Public ShapeType As Integer
        Public Length As Double
        Public Dstart As Double
        Public Dend As Double
        Public Bstart As Double
        Public Bend As Double
        Public ConnectionFlangeStart As Double
        Public ConnectionFlangeEnd As Double
        Public tFlanges As Double
        Public WebThickness As Double
        Public HasStiffenersStart As Boolean
        Public HasStiffenersEnd As Boolean
        Public StiffennersConnect As Boolean
        Public Lstiff1 As Double
        Public Lstiff2 As Double
        Public Dstiff1 As Double
        Public Dstiff2 As Double
        Public Tstiff As Double
        Public Nstiffeners As Integer
        Public Nitems As Integer
        Public Offset As Double
    End Structure

    Public Structure StrutPlate
        Public UsePlate As Boolean
        Public ShapeType As Integer 'General1 HSSRound2 , HSSSquare3, HSSRect4
        Public BottomLength As Double
        Public LstTop As Double
        Public Dstiff1 As Double
        Public tStiff As Double
        Public PlateWidth As Double
        Public PlateDepth As Double
        Public Tplate As Double
        Public Nstiff As Integer
        Public HasStiffeners As Boolean
    End Structure

    ''' <summary>
    ''' Pressures and Lengths are parallel arrays: ModifyUnits_CapProfile indexes both with the same
    ''' index from 1 upward, so Lengths must reach at least the upper bound it reads from Pressures.
    ''' </summary>
    Public Structure CapProfile
        Public Name As String
        Public IsStartPinned As Boolean
        Public IsEndPinned As Boolean
        Public Pressures() As Double
        Public Lengths() As Double
    End Structure

    Public Structure StrutConnector2
        Public Type As Integer
        Public ID As String
        Public PlateThickness As Double
        Public Depth As Double
        Public Width As Double
        Public Npl_Start As Integer
        Public Npl_Strut As Integer
    End Structure

End Module
