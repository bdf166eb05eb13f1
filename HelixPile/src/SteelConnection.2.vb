Option Explicit On

Partial Module SteelConnection

    ''' <summary>
    ''' Result container for one connection check: scalar results, nested weld, stiffener, stage and
    ''' base plate result objects, and warning text. ModifyUnits rescales it in place, WriteToXML
    ''' saves it as one XML element, and readxml fills it back from that element's children.
    ''' </summary>
    Public Class ConnectionResults

        Public F_Normal As Double
        Public Vx As Double
        Public Vy As Double
        Public Myy As Double
        Public P_axial As Double
        Public FS_LOADS As Double
        ''' <summary>
        ''' Both weld objects are created with the instance, so readxml can fill them directly;
        ''' WriteToXML still checks for Nothing because the fields are public and can be replaced.
        ''' </summary>
        Public WeldStrength As New WeldStrengthValues
        Public WeldStrengthStrut As New WeldStrengthValues

        Public Ixwelds As Double
        Public Iywelds As Double
        Public Sxwelds As Double
        Public Sywelds As Double
        Public WeldsLength As Double
        Public WeldsStressRatio As Double
        Public WeldsStress As Double
        Public WeldsStressMax As Double
        Public WeldsOK As Boolean
        Public TweldsMin As Double
        Public Twelds As Double
        Public LweldFlange As Double
        Public LweldWeb As Double

        Public StrutCz As Double
        Public StrutCx As Double
        Public StrutIefZ As Double
        Public StrutIefX As Double
        Public StrutAef As Double


        ''' <summary>
        ''' Starts with the one entry the constructor adds. StiffenerRes reads this list by index,
        ''' and readxml appends further entries after whatever it already holds.
        ''' </summary>
        Public RES As New List(Of StageSummary)
        Public STIFFEQ As New List(Of StiffenerEquation)
        ''' <summary>
        ''' Built with equation index BinaryResources.GetInt(1), the same index readxml gives every
        ''' StiffenerEquation it reads into STIFFEQ.
        ''' </summary>
        Public StiffSummary As New StiffenerEquation(BinaryResources.GetInt(1))
        Public StiffStageSummary As New StageSummary

        ''' <summary>
        ''' Saved and loaded as a string list through XmlStore rather than as single elements.
        ''' </summary>
        Public TextWarnings As New List(Of String)

        Public Nbear As Double


        Public fasd As Double

        Public Pbf As Double
        Public PbfTension As Double
        ''' <summary>
        ''' A VB array declared with upper bound n - 1 has n elements, so these hold
        ''' BinaryResources.GetInt(16) and BinaryResources.GetInt(2) values. The lengths are fixed
        ''' here and are not changed by ModifyUnits.
        ''' </summary>
        Public Pflange As Double() = New Double(BinaryResources.GetInt(16) - 1) {}
        Public Pweb As Double() = New Double(BinaryResources.GetInt(2) - 1) {}

        Public UseStiffeners As Boolean


        ''' <summary>
        ''' The base plate object is allocated whatever this flag holds, and WriteToXML writes it
        ''' whenever it is not Nothing, independent of the flag.
        ''' </summary>
        Public HasBasePlateResults As Boolean
        Public BasePlateRes As New BasePlateResults


        Public Stub_WeldResistanceProvided As Double
        Public Stub_WeldResistanceStressCheck As Double
        Public Stub_AxialShearStrength As Double
        Public Stub_AxialShearStrengthCheck As Double
        Public Stub_AxialMemberStrength As Double
        Public Stub_AxialMemberStressCheck As Double

        Public Sub New()


            ' Seeds RES so that a new result always has a first stage entry before any stage
            ' results are added.
            RES.Add(New StageSummary) 'SET BASE FORCES INPUT AND RESULTS
        End Sub

        ''' <summary>
        ''' Indexes RES with BinaryResources.GetInt(1); the list must already hold an entry at that
        ''' index, otherwise List indexing throws ArgumentOutOfRangeException.
        ''' </summary>
        Public Function StiffenerRes() As StageSummary
            Return RES(BinaryResources.GetInt(1))
        End Function
        ''' <summary>
        ''' Multiplies stored values in place by factors from U, so each call applies the conversion
        ''' again: calling it twice with a factor of 2 scales a value by 4. Each group of fields
        ''' uses one factor: SecondMoment, EnergyFactor, D, DensityFactor, CrossSectionArea or
        ''' PoissonRatio. Its own scalars are not rounded; DoRound is only passed on to the nested
        ''' objects.
        ''' </summary>
        Public Overloads Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)

            Ixwelds *= U.SecondMoment
            Iywelds *= U.SecondMoment

            Sxwelds *= U.EnergyFactor
            Sywelds *= U.EnergyFactor

            WeldsLength *= U.D

            WeldsStress *= U.DensityFactor
            WeldsStressMax *= U.DensityFactor

            TweldsMin *= U.D
            Twelds *= U.D
            LweldFlange *= U.D
            LweldWeb *= U.D

            StrutCz *= U.D
            StrutCx *= U.D
            StrutIefZ *= U.SecondMoment
            StrutIefX *= U.SecondMoment
            StrutAef *= U.CrossSectionArea

            Nbear *= U.D

            ' Each stiffener entry scales its own forces and rounds them when DoRound is True.
            For Each app In STIFFEQ
                app.ModifyUnits(U, DoRound)
            Next

            StiffSummary.ModifyUnits(U, DoRound)

            StiffStageSummary.ModifyUnits(U, DoRound)

            WeldStrength.ModifyUnits(U, DoRound)

            WeldStrengthStrut.ModifyUnits(U, DoRound)
            ' Pbf, PbfTension and every element of both arrays use the same factor, so values
            ' compared across them stay consistent after conversion.
            Pbf *= U.PoissonRatio
            PbfTension *= U.PoissonRatio
            GeometryHelpers.Array_Multiply(Pflange, U.PoissonRatio)
            GeometryHelpers.Array_Multiply(Pweb, U.PoissonRatio)

            ' BasePlateRes takes DoRound by value, so nothing it does can change the caller's
            ' flag.
            BasePlateRes.ModifyUnits(U, DoRound)


            F_Normal *= U.PoissonRatio
            Vx *= U.PoissonRatio
            Vy *= U.PoissonRatio
            P_axial *= U.PoissonRatio

            ' Only these two stub values are scaled; the matching ...Check fields keep their
            ' values through the conversion.
            Stub_WeldResistanceProvided *= U.PoissonRatio
            Stub_AxialShearStrength *= U.PoissonRatio

        End Sub
        'OUTPUT 
        Public Overloads Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "SteelConnectionResults")

            w.WriteStartElement(GENNAME)

            w.WriteAttributeString(TextDecoder.Decode("", 62527), ID)

            w.WriteElementString(TextDecoder.Decode("", 57569), F_Normal)
            w.WriteElementString(TextDecoder.Decode("", 58781), Vx)
            w.WriteElementString(TextDecoder.Decode("", 59781), Vy)
            w.WriteElementString(TextDecoder.Decode("", 57386), Myy)
            w.WriteElementString(TextDecoder.Decode("", 62686), P_axial)
            w.WriteElementString(TextDecoder.Decode("", 60857), FS_LOADS)

            ' The empty Then branch skips a nested object that has been set to Nothing instead of
            ' failing on it.
            If WeldStrength Is Nothing Then
            Else
                WeldStrength.WriteToXML(w, TextDecoder.Decode("", 61647), TextDecoder.Decode("", 59612))
            End If
            If WeldStrengthStrut Is Nothing Then
            Else
                WeldStrengthStrut.WriteToXML(w, TextDecoder.Decode("", 61647), TextDecoder.Decode("", 59273))
            End If

            w.WriteElementString(TextDecoder.Decode("", 59196), Ixwelds)
            w.WriteElementString(TextDecoder.Decode("", 61904), Iywelds)
            w.WriteElementString(TextDecoder.Decode("", 62254), Sxwelds)
            w.WriteElementString(TextDecoder.Decode("", 61105), Sywelds)
            w.WriteElementString(TextDecoder.Decode("", 57653), WeldsLength)
            w.WriteElementString(TextDecoder.Decode("", 59323), WeldsStressRatio)
            w.WriteElementString(TextDecoder.Decode("", 62873), WeldsStress)
            w.WriteElementString(TextDecoder.Decode("", 60169), WeldsStressMax)
            w.WriteElementString(TextDecoder.Decode("", 59729), WeldsOK)
            w.WriteElementString(TextDecoder.Decode("", 58523), TweldsMin)
            w.WriteElementString(TextDecoder.Decode("", 60921), Twelds)
            w.WriteElementString(TextDecoder.Decode("", 58974), LweldFlange)
            w.WriteElementString(TextDecoder.Decode("", 58252), LweldWeb)

            w.WriteElementString(TextDecoder.Decode("", 61270), StrutCz)
            w.WriteElementString(TextDecoder.Decode("", 62342), StrutCx)
            w.WriteElementString(TextDecoder.Decode("", 63522), StrutIefZ)
            w.WriteElementString(TextDecoder.Decode("", 58578), StrutIefX)
            w.WriteElementString(TextDecoder.Decode("", 63181), StrutAef)


            If RES Is Nothing Then
            Else
                ' The counter starts at -1 and grows by BinaryResources.GetInt(0) before each
                ' write, so the first entry's id is -1 plus that step. The Integer is converted to
                ' the String id parameter.
                Dim i As Integer = -1
                For Each APP In RES
                    i += BinaryResources.GetInt(0)
                    APP.WriteToXML(w, i, TextDecoder.Decode("", 60330))
                Next
            End If

            If STIFFEQ Is Nothing Then
            Else
                ' Same id scheme as the RES loop, counted separately, so stiffener ids restart
                ' from the same start value.
                Dim i As Integer = -1
                For Each APP In STIFFEQ
                    i += BinaryResources.GetInt(0)
                    APP.WriteXML(w, i, TextDecoder.Decode("", 57345))
                Next
            End If

            If StiffSummary Is Nothing Then
            Else
                StiffSummary.WriteXML(w, TextDecoder.Decode("", 57908), TextDecoder.Decode("", 60909))

            End If

            If StiffStageSummary Is Nothing Then
            Else
                StiffStageSummary.WriteToXML(w, TextDecoder.Decode("", 61471), TextDecoder.Decode("", 62448))
            End If

            ' The list goes through an XmlStore helper that takes a container name and a per-item
            ' name rather than writing one element.
            XmlStore.WriteStringListToXML(w, TextDecoder.Decode("", 60641), TextWarnings, TextDecoder.Decode("", 63126))

            w.WriteElementString(TextDecoder.Decode("", 57623), Nbear)
            w.WriteElementString(TextDecoder.Decode("", 61494), fasd)

            w.WriteElementString(TextDecoder.Decode("", 60550), Pbf)
            w.WriteElementString(TextDecoder.Decode("", 57411), PbfTension)
            ' Both arrays share the same item element name as the warning list; they are told
            ' apart by their container names.
            XmlStore.WriteDoubleArrayToXM(w, TextDecoder.Decode("", 61373), Pflange, TextDecoder.Decode("", 63126))
            XmlStore.WriteDoubleArrayToXM(w, TextDecoder.Decode("", 59025), Pweb, TextDecoder.Decode("", 63126))

            w.WriteElementString(TextDecoder.Decode("", 58764), UseStiffeners)

            w.WriteElementString(TextDecoder.Decode("", 59897), HasBasePlateResults)

            w.WriteElementString(TextDecoder.Decode("", 59577), Stub_WeldResistanceProvided)
            w.WriteElementString(TextDecoder.Decode("", 63067), Stub_WeldResistanceStressCheck)
            w.WriteElementString(TextDecoder.Decode("", 61981), Stub_AxialShearStrength)
            w.WriteElementString(TextDecoder.Decode("", 62847), Stub_AxialShearStrengthCheck)
            w.WriteElementString(TextDecoder.Decode("", 58111), Stub_AxialMemberStrength)
            w.WriteElementString(TextDecoder.Decode("", 57730), Stub_AxialMemberStressCheck)

            ' Written last so the base plate block comes after all scalar results inside the
            ' element.
            If BasePlateRes Is Nothing Then
            Else
                BasePlateRes.WriteToXML(w, TextDecoder.Decode("", 59823), TextDecoder.Decode("", 60626))
            End If

            ' Closes the GENNAME element; every WriteStartElement here has a matching end, so the
            ' writer is left at the same depth it was called at.
            w.WriteEndElement()

        End Sub
        ''' <summary>
        ''' Walks the given child nodes once and dispatches on LocalName; names that match no case
        ''' are ignored, and fields whose element is absent keep their current values. Scalars are
        ''' assigned from InnerText by implicit VB conversion using the current culture, so text
        ''' that does not parse throws InvalidCastException. Select Case runs only the first case
        ''' whose name matches.
        ''' </summary>
        Public Overloads Sub readxml(ByRef nodes As Xml.XmlNodeList)

            For Each xlchild As Xml.XmlNode In nodes
                Select Case xlchild.LocalName

                    Case TextDecoder.Decode("", 60288) : F_Normal = xlchild.InnerText
                    Case TextDecoder.Decode("", 58922) : Vx = xlchild.InnerText
                    Case TextDecoder.Decode("", 62581) : Vy = xlchild.InnerText
                    Case TextDecoder.Decode("", 58892) : Myy = xlchild.InnerText
                    Case TextDecoder.Decode("", 63703) : P_axial = xlchild.InnerText
                    Case TextDecoder.Decode("", 58793) : FS_LOADS = xlchild.InnerText

                    ' Nested objects read from the child's own node list, so their elements are
                    ' matched one level down.
                    Case TextDecoder.Decode("", 60313) : WeldStrength.readxml(xlchild.ChildNodes)
                    Case TextDecoder.Decode("", 60717) : WeldStrengthStrut.readxml(xlchild.ChildNodes)

                    Case TextDecoder.Decode("", 60604) : Ixwelds = xlchild.InnerText
                    Case TextDecoder.Decode("", 60172) : Iywelds = xlchild.InnerText
                    Case TextDecoder.Decode("", 62718) : Sxwelds = xlchild.InnerText
                    Case TextDecoder.Decode("", 58016) : Sywelds = xlchild.InnerText
                    Case TextDecoder.Decode("", 61684) : WeldsLength = xlchild.InnerText
                    Case TextDecoder.Decode("", 59473) : WeldsStressRatio = xlchild.InnerText
                    Case TextDecoder.Decode("", 59265) : WeldsStress = xlchild.InnerText
                    Case TextDecoder.Decode("", 59222) : WeldsStressMax = xlchild.InnerText
                    Case TextDecoder.Decode("", 59014) : WeldsOK = xlchild.InnerText
                    Case TextDecoder.Decode("", 58295) : TweldsMin = xlchild.InnerText
                    Case TextDecoder.Decode("", 63620) : Twelds = xlchild.InnerText
                    Case TextDecoder.Decode("", 62330) : LweldFlange = xlchild.InnerText
                    Case TextDecoder.Decode("", 60530) : LweldWeb = xlchild.InnerText

                    Case TextDecoder.Decode("", 61612) : StrutCz = xlchild.InnerText
                    Case TextDecoder.Decode("", 58466) : StrutCx = xlchild.InnerText
                    Case TextDecoder.Decode("", 57691) : StrutIefZ = xlchild.InnerText
                    Case TextDecoder.Decode("", 62545) : StrutIefX = xlchild.InnerText
                    Case TextDecoder.Decode("", 59928) : StrutAef = xlchild.InnerText


                    ' Each matching element adds a new StageSummary, so the list grows by one per
                    ' element and keeps any entries it already held.
                    Case TextDecoder.Decode("", 62060)
                        Dim app As New StageSummary
                        app.readxml(xlchild.ChildNodes)
                        RES.Add(app)

                    Case TextDecoder.Decode("", 58764)
                        ' The new entry gets equation index BinaryResources.GetInt(1) first;
                        ' ReadXML overwrites Equation only if the element carries it.
                        Dim APP As New StiffenerEquation(BinaryResources.GetInt(1))
                        APP.ReadXML(xlchild.ChildNodes)
                        STIFFEQ.Add(APP)


                    Case TextDecoder.Decode("", 63467) : StiffSummary.ReadXML(xlchild.ChildNodes)
                    Case TextDecoder.Decode("", 59765) : StiffStageSummary.readxml(xlchild.ChildNodes)
                    ' The whole node is passed, not its children, because the helper reads the
                    ' item elements itself into TextWarnings.
                    Case TextDecoder.Decode("", 58705) : XmlStore.ReadStringListFromXML(xlchild, TextWarnings)

                    Case TextDecoder.Decode("", 60657) : Nbear = xlchild.InnerText

                    Case TextDecoder.Decode("", 60230) : fasd = xlchild.InnerText

                    Case TextDecoder.Decode("", 61109) : Pbf = xlchild.InnerText
                    Case TextDecoder.Decode("", 59978) : PbfTension = xlchild.InnerText
                    ' The existing fixed-length arrays are passed to the helper rather than new
                    ' ones being created here.
                    Case TextDecoder.Decode("", 57636) : XmlStore.ReadDoubleArrayFromXML(xlchild, Pflange)
                    Case TextDecoder.Decode("", 57358) : XmlStore.ReadDoubleArrayFromXML(xlchild, Pweb)

                    Case TextDecoder.Decode("", 59455) : UseStiffeners = xlchild.InnerText


                    Case TextDecoder.Decode("", 63404) : HasBasePlateResults = xlchild.InnerText
                    Case TextDecoder.Decode("", 60836) : Stub_WeldResistanceProvided = xlchild.InnerText
                    Case TextDecoder.Decode("", 57524) : Stub_WeldResistanceStressCheck = xlchild.InnerText
                    Case TextDecoder.Decode("", 61025) : Stub_AxialShearStrength = xlchild.InnerText
                    Case TextDecoder.Decode("", 59937) : Stub_AxialShearStrengthCheck = xlchild.InnerText
                    Case TextDecoder.Decode("", 60657) : Stub_AxialMemberStrength = xlchild.InnerText
                    Case TextDecoder.Decode("", 60395) : Stub_AxialMemberStressCheck = xlchild.InnerText

                    ' Fills the already allocated BasePlateRes in place; HasBasePlateResults is
                    ' read separately and does not control this.
                    Case TextDecoder.Decode("", 58955) : BasePlateRes.ReadXML(xlchild.ChildNodes)


                End Select

            Next


        End Sub

    End Class


    ''' <summary>
    ''' Result of one stiffener equation: required compression and tension forces, stiffener count
    ''' and resistance provided, with unit scaling and XML read and write.
    ''' </summary>
    Public Class StiffenerEquation

        Public OK As Boolean

        Public Equation As Integer
        Public EquationName As String

        Public StiffenerForceReqC As Double
        Public StiffenerForceReqT As Double
        Public StiffenersRequired As Integer

        Public ResistanceProvided As Double

        ''' <summary>
        ''' Scales the three force values in place by U.PoissonRatio. When DoRound is True they are
        ''' then rounded, so conversion always happens before rounding.
        ''' </summary>
        Public Overloads Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            StiffenerForceReqC *= U.PoissonRatio
            StiffenerForceReqT *= U.PoissonRatio
            ResistanceProvided *= U.PoissonRatio

            ' Math.Round with a digit count rounds halves to even: with 0 digits 2.5 becomes 2 and
            ' 3.5 becomes 4. U.rF must be between 0 and 15, or Math.Round throws
            ' ArgumentOutOfRangeException.
            If DoRound Then
                StiffenerForceReqC = Math.Round(StiffenerForceReqC, U.rF)
                StiffenerForceReqT = Math.Round(StiffenerForceReqT, U.rF)
                ResistanceProvided = Math.Round(ResistanceProvided, U.rF)
            End If

        End Sub

        ''' <summary>
        ''' Equation is set only here and by ReadXML; every other field starts at its default.
        ''' </summary>
        Public Sub New(ByVal equationIndex As Integer)
            Equation = equationIndex
        End Sub

        ''' <summary>
        ''' Same layout as the other writers here: one element with an id attribute, then fixed
        ''' children. The Integer fields Equation and StiffenersRequired are converted to text
        ''' implicitly.
        ''' </summary>
        Public Overloads Sub WriteXML(ByRef writer As Xml.XmlWriter, ByRef id As String, Optional ByRef elementName As String = "StiffenerEquationResult")

            writer.WriteStartElement(elementName)

            writer.WriteAttributeString(TextDecoder.Decode("", 59872), id)


            writer.WriteElementString(TextDecoder.Decode("", 60982), OK)
            writer.WriteElementString(TextDecoder.Decode("", 62885), Equation)
            writer.WriteElementString(TextDecoder.Decode("", 57513), EquationName)

            writer.WriteElementString(TextDecoder.Decode("", 61980), StiffenerForceReqC)
            writer.WriteElementString(TextDecoder.Decode("", 59739), StiffenerForceReqT)
            writer.WriteElementString(TextDecoder.Decode("", 63108), StiffenersRequired)
            writer.WriteElementString(TextDecoder.Decode("", 57477), ResistanceProvided)

            writer.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Matches children by LocalName and converts InnerText implicitly into Boolean, Integer,
        ''' String or Double; text that does not parse throws InvalidCastException, and unmatched
        ''' names are ignored.
        ''' </summary>
        Public Sub ReadXML(ByRef nodes As Xml.XmlNodeList)

            For Each xlChild As Xml.XmlNode In nodes

                Select Case xlChild.LocalName

                    Case TextDecoder.Decode("", 61543) : OK = xlChild.InnerText
                    Case TextDecoder.Decode("", 58620) : Equation = xlChild.InnerText
                    Case TextDecoder.Decode("", 63206) : EquationName = xlChild.InnerText

                    Case TextDecoder.Decode("", 58751) : StiffenerForceReqC = xlChild.InnerText
                    Case TextDecoder.Decode("", 60401) : StiffenerForceReqT = xlChild.InnerText
                    Case TextDecoder.Decode("", 60420) : StiffenersRequired = xlChild.InnerText
                    Case TextDecoder.Decode("", 63599) : ResistanceProvided = xlChild.InnerText

                End Select

            Next

        End Sub
    End Class

    ''' <summary>
    ''' Weld capacity figures for one weld group; ConnectionResults keeps two of them, one for the
    ''' weld and one for the strut.
    ''' </summary>
    Public Class WeldStrengthValues

        Public Capacity As Double
        Public CapacityRatio As Double
        Public TransverseCapacity As Double
        Public LongitudinalCapacity As Double
        Public Fexx, Fnw, Ftnw, StrutStress, DesignStress As Double

        Sub New()

        End Sub

        ''' <summary>
        ''' Capacity and TransverseCapacity are multiplied by DensityFactor, while CapacityRatio and
        ''' LongitudinalCapacity are multiplied by DensityFactor / U.D. For example, a DensityFactor
        ''' of 2 and a U.D of 4 multiply those two by 0.5. Since this is Double division, a U.D of
        ''' zero gives infinity or NaN instead of an exception.
        ''' </summary>
        Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            Capacity *= U.DensityFactor
            CapacityRatio *= (U.DensityFactor / U.D)
            TransverseCapacity *= U.DensityFactor
            LongitudinalCapacity *= (U.DensityFactor / U.D)
        End Sub

        ''' <summary>
        ''' The caller supplies both the id and the element name; ConnectionResults passes the same
        ''' id for both weld objects and tells them apart by element name.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "WeldResults")

            w.WriteStartElement(GENNAME)

            w.WriteAttributeString(TextDecoder.Decode("", 62168), ID)
            w.WriteElementString(TextDecoder.Decode("", 57843), Capacity)
            w.WriteElementString(TextDecoder.Decode("", 63000), CapacityRatio)
            w.WriteElementString(TextDecoder.Decode("", 62838), TransverseCapacity)
            w.WriteElementString(TextDecoder.Decode("", 58768), LongitudinalCapacity)

            w.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Reads the four capacity values by element name and leaves anything else unchanged.
        ''' </summary>
        Public Sub readxml(ByRef nodes As Xml.XmlNodeList)

            For Each xlchild As Xml.XmlNode In nodes
                Select Case xlchild.LocalName
                    Case TextDecoder.Decode("", 62481) : Capacity = xlchild.InnerText
                    Case TextDecoder.Decode("", 61309) : CapacityRatio = xlchild.InnerText
                    Case TextDecoder.Decode("", 63043) : TransverseCapacity = xlchild.InnerText
                    Case TextDecoder.Decode("", 60564) : LongitudinalCapacity = xlchild.InnerText
                End Select
            Next

        End Sub
    End Class

    ''' <summary>
    ''' Plate geometry, material strengths, weld and bolt settings for one plate; it only offers
    ''' unit scaling and has no XML methods.
    ''' </summary>
    Public Class PlateProperties

        Public T As Double
        Public B As Double
        Public W As Double
        Public Area As Double
        Public Fy As Double
        Public Fu As Double

        ''' <summary>
        ''' Defaults to BinaryResources.GetInt(3); the constants below give the two named section
        ''' types that code can compare SectionType against.
        ''' </summary>
        Public SectionType As Integer = BinaryResources.GetInt(3)
        Public Const SectionTypeRolled As Integer = 1
        Public Const SectionTypeWelded As Integer = 2
        ''' <summary>
        ''' Defaults to BinaryResources.GetInt(0); the three constants name the bolted, welded and
        ''' hybrid modes.
        ''' </summary>
        Public ConnectionMode As Integer = BinaryResources.GetInt(0)
        Public Const ConnectionModeBolted As Integer = 1
        Public Const ConnectionModeWelded As Integer = 2
        Public Const ConnectionModeHybrid As Integer = 3

        Public Weld As Double
        Public WeldLength As Double

        Public StiffenerCount As Integer
        Public WeldsOK As Boolean
        Public OK As Boolean

        Public IsGusseted As Boolean
        Public IsChamfered As Boolean
        Public IsCoped As Boolean
        Public ShearLag As Double
        Public DepthFactor As Double
        Public WeldThroat As Double
        Public BoltDiameter As Double
        Public BoltGrade As Integer
        Public BoltDistance As Double
        Public BoltGauge As Double
        Public BoltPitch As Double
        Public PlateLayout As Integer
        Public AnchorsOK As Boolean
        Public GaugeDLR As Double


        Sub New()

        End Sub

        ''' <summary>
        ''' Scales lengths, including the weld values, by U.D and Fy and Fu by U.DensityFactor in
        ''' place, so a second call scales them again.
        ''' </summary>
        Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            T *= U.D
            B *= U.D
            W *= U.D
            Fy *= U.DensityFactor
            Fu *= U.DensityFactor

            Weld *= U.D
            WeldLength *= U.D

            WeldThroat *= U.D
        End Sub
    End Class

    ''' <summary>
    ''' Base plate check results: bolt, weld, shear and bending values, each with a matching
    ''' maximum, plus the required plate thickness.
    ''' </summary>
    Public Class BasePlateResults

        Public PlateIndex As Integer

        Public BoltShearStress As Double
        Public BoltTensionStress As Double
        Public BoltBearing As Double
        Public WeldStress As Double

        Public BoltShearStressMax As Double
        Public BoltTensionStressMax As Double
        Public BoltBearingMax As Double
        Public WeldsStressMax As Double
        Public WeldStressRatio As Double
        Public Trequired As Double
        Public Shear As Double
        Public BendingStress As Double
        Public ShearMax As Double
        Public BendingStressMax As Double

        Sub New()

        End Sub

        ''' <summary>
        ''' Scales every value except PlateIndex in place: stresses by DensityFactor, Trequired by
        ''' D, and Shear, ShearMax and BoltBearingMax by PoissonRatio.
        ''' </summary>
        Overloads Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByVal DoRound As Boolean)

            BoltShearStress *= U.DensityFactor
            BoltTensionStress *= U.DensityFactor
            BoltBearing *= U.DensityFactor
            WeldStress *= U.DensityFactor

            BoltShearStressMax *= U.DensityFactor
            BoltTensionStressMax *= U.DensityFactor
            BoltBearingMax *= U.PoissonRatio
            WeldsStressMax *= U.DensityFactor

            Trequired *= U.D
            Shear *= U.PoissonRatio
            BendingStress *= U.DensityFactor
            ShearMax *= U.PoissonRatio
            BendingStressMax *= U.DensityFactor

        End Sub

        ''' <summary>
        ''' GENNAME is required here, unlike in the other writers, so every caller must name the
        ''' element.
        ''' </summary>
        Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, ByRef GENNAME As String)

            w.WriteStartElement(GENNAME)

            w.WriteAttributeString(TextDecoder.Decode("", 57537), ID)

            w.WriteElementString(TextDecoder.Decode("", 61292), PlateIndex)
            w.WriteElementString(TextDecoder.Decode("", 62645), BoltShearStress)
            w.WriteElementString(TextDecoder.Decode("", 59942), BoltTensionStress)
            w.WriteElementString(TextDecoder.Decode("", 59246), BoltBearing)

            w.WriteElementString(TextDecoder.Decode("", 63702), WeldStress)
            w.WriteElementString(TextDecoder.Decode("", 60476), BoltShearStressMax)
            w.WriteElementString(TextDecoder.Decode("", 60763), BoltTensionStressMax)
            w.WriteElementString(TextDecoder.Decode("", 58609), BoltBearingMax)

            w.WriteElementString(TextDecoder.Decode("", 58855), WeldsStressMax)
            w.WriteElementString(TextDecoder.Decode("", 63187), WeldStressRatio)
            w.WriteElementString(TextDecoder.Decode("", 63658), Trequired)
            w.WriteElementString(TextDecoder.Decode("", 60855), Shear)
            w.WriteElementString(TextDecoder.Decode("", 58423), BendingStress)
            w.WriteElementString(TextDecoder.Decode("", 59970), ShearMax)
            w.WriteElementString(TextDecoder.Decode("", 58940), BendingStressMax)

            w.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Fills fields by LocalName using implicit conversion from InnerText; PlateIndex becomes
        ''' an Integer, and text that does not parse throws InvalidCastException.
        ''' </summary>
        Sub ReadXML(ByRef nodes As Xml.XmlNodeList)

            For Each xlchild As Xml.XmlNode In nodes
                Select Case xlchild.LocalName
                    Case TextDecoder.Decode("", 60613) : PlateIndex = xlchild.InnerText
                    Case TextDecoder.Decode("", 60620) : BoltShearStress = xlchild.InnerText
                    Case TextDecoder.Decode("", 62682) : BoltTensionStress = xlchild.InnerText
                    Case TextDecoder.Decode("", 58189) : BoltBearing = xlchild.InnerText
                    Case TextDecoder.Decode("", 62461) : WeldStress = xlchild.InnerText

                    Case TextDecoder.Decode("", 58509) : BoltShearStressMax = xlchild.InnerText
                    Case TextDecoder.Decode("", 57345) : BoltTensionStressMax = xlchild.InnerText
                    Case TextDecoder.Decode("", 57434) : BoltBearingMax = xlchild.InnerText
                    Case TextDecoder.Decode("", 62292) : WeldsStressMax = xlchild.InnerText
                    Case TextDecoder.Decode("", 60977) : WeldStressRatio = xlchild.InnerText
                    Case TextDecoder.Decode("", 57925) : Trequired = xlchild.InnerText
                    Case TextDecoder.Decode("", 59948) : Shear = xlchild.InnerText
                    Case TextDecoder.Decode("", 60315) : BendingStress = xlchild.InnerText
                    Case TextDecoder.Decode("", 58178) : ShearMax = xlchild.InnerText
                    Case TextDecoder.Decode("", 58941) : BendingStressMax = xlchild.InnerText

                End Select

            Next

        End Sub

    End Class

End Module
