Partial Friend Module EarthPressure
    Partial Public Class StatusCodes
        Public Const CodeOne As Integer = 1
        Public Const CodeTwo As Integer = 2
        Public Const CodeThree As Integer = 3
        Public Const CodeFour As Integer = 4
        Public Const CodeSix As Integer = 6
        Public Const CodeSeven As Integer = 7

        ''' <summary>
        ''' Returns the USCS code string for a code index
        ''' </summary>
        Public Shared Function GetUSCSCodeString(i_adr As Integer) As String
            Select Case i_adr

                Case 1
                    GetUSCSCodeString = TextDecoder.Decode("GM-Š", 59836)
                Case 2
                    GetUSCSCodeString = TextDecoder.Decode("GC-Ų", 62328)
                Case 3
                    GetUSCSCodeString = TextDecoder.Decode("SW-Ŏ", 61330)
                Case 4
                    GetUSCSCodeString = TextDecoder.Decode("SP-ş", 60900)
                Case 5
                    GetUSCSCodeString = TextDecoder.Decode("GW-Ķ", 63579)
                Case 6
                    GetUSCSCodeString = TextDecoder.Decode("CL-Š", 59208)
                Case 7
                    GetUSCSCodeString = TextDecoder.Decode("CH-đ", 61562)
                Case 8
                    GetUSCSCodeString = TextDecoder.Decode("OL-œ", 57408)
                Case 9
                    GetUSCSCodeString = TextDecoder.Decode("OH-§", 60955)
                Case 10
                    GetUSCSCodeString = TextDecoder.Decode("ML-Ţ", 59531)
                Case 11
                    GetUSCSCodeString = TextDecoder.Decode("MH-Š", 61504)
                Case 12
                    GetUSCSCodeString = TextDecoder.Decode("SM-ä", 59453)
                Case 13
                    GetUSCSCodeString = TextDecoder.Decode("SC-Ť", 58882)
                Case 14
                    GetUSCSCodeString = TextDecoder.Decode("SC-SM-Ĵ", 60403)
                Case 15
                    GetUSCSCodeString = TextDecoder.Decode("Entisol-Ż", 62334)
                Case 16
                    GetUSCSCodeString = TextDecoder.Decode("Histosol-Ŏ", 63675)
                Case 17
                    GetUSCSCodeString = TextDecoder.Decode("Aridisol-ð", 59277)
                Case 18
                    GetUSCSCodeString = TextDecoder.Decode("Molisol-ė", 62182)
                Case 19
                    GetUSCSCodeString = TextDecoder.Decode("Alfisol-ě", 62852)
                Case 20
                    GetUSCSCodeString = TextDecoder.Decode("Spodosol-œ", 63326)
                Case 21
                    GetUSCSCodeString = TextDecoder.Decode("Ultisol-Ķ", 62782)
                Case 22
                    GetUSCSCodeString = TextDecoder.Decode("Oxisol-ę", 61147)
                Case 23
                    GetUSCSCodeString = TextDecoder.Decode("Vertisol-Î", 58826)
                Case 24
                    GetUSCSCodeString = TextDecoder.Decode("Inceptisol-Ź", 60421)
                Case 25
                    GetUSCSCodeString = TextDecoder.Decode("Gelisol-ğ", 61353)
                Case 26
                    GetUSCSCodeString = TextDecoder.Decode("Andisol-Ŝ", 63609)
                Case 27
                    GetUSCSCodeString = TextDecoder.Decode("Limestone-Ż", 58044)
                Case 28
                    GetUSCSCodeString = TextDecoder.Decode("Marble-ģ", 57760)
                Case 29
                    GetUSCSCodeString = TextDecoder.Decode("", 59763)
                Case 30
                    GetUSCSCodeString = TextDecoder.Decode("Basalt-ù", 62528)
                Case 31
                    GetUSCSCodeString = TextDecoder.Decode("Shale-ÿ", 61545)
                Case 32
                    GetUSCSCodeString = TextDecoder.Decode("Sandstone-Ĺ", 58157)
                Case 0
                    GetUSCSCodeString = TextDecoder.Decode("Ś", 57702)
                Case Else
                    GetUSCSCodeString = TextDecoder.Decode("Ś", 57702)
            End Select
        End Function

        ''' <summary>
        ''' Creates a data table to store USCS code information
        ''' </summary>
        ''' <returns>A DataTable to store USCS code info</returns>
        Public Shared Function CreateUSCSCodeTable() As DataTable
            Dim USCSTable As New DataTable(TextDecoder.Decode("S.U.C.S Codis", 60935))
            USCSTable.Columns.Add(TextDecoder.Decode("Codi USCS", 58855), GetType(String))
            USCSTable.Columns.Add(TextDecoder.Decode("Descripció", 61756), GetType(String))
            USCSTable.Columns.Add(TextDecoder.Decode("Espessor mínim m3p", 60168), GetType(String))
            USCSTable.Columns.Add(TextDecoder.Decode("Data creació", 61012), GetType(Date))
            USCSTable.Columns.Add(TextDecoder.Decode("Font espessor mínim", 58353), GetType(String))
            USCSTable.Columns.Add(TextDecoder.Decode("Data darrera modificació", 62495), GetType(Date))

            ' Population of Table
            AddUSCSCodeRow(USCSTable, TextDecoder.Decode("GM-Š", 58041), TextDecoder.Decode("Grava llimosa", 59465), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)))
            AddUSCSCodeRow(USCSTable, TextDecoder.Decode("GC-Ų", 63114), TextDecoder.Decode("Grava argilosa", 59229), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)))
            AddUSCSCodeRow(USCSTable, TextDecoder.Decode("SW-Ŏ", 59731), TextDecoder.Decode("Sorra ben graonada", 57612), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)))
            AddUSCSCodeRow(USCSTable, TextDecoder.Decode("SP-ş", 62801), TextDecoder.Decode("Sorra mal graonada", 62277), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)))
            AddUSCSCodeRow(USCSTable, TextDecoder.Decode("GW-Ķ", 59247), TextDecoder.Decode("Grava ben graonada", 63684), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)))
            AddUSCSCodeRow(USCSTable, TextDecoder.Decode("CL-Š", 61335), TextDecoder.Decode("Argila inorgànica de baixa plasticitat", 63120), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)))
            AddUSCSCodeRow(USCSTable, TextDecoder.Decode("CH-đ", 57626), TextDecoder.Decode("Argila inorgànica d'alta plasticitat", 57668), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)))
            AddUSCSCodeRow(USCSTable, TextDecoder.Decode("OL-œ", 57488), TextDecoder.Decode("Llims orgànics i argiles de baixa plasticitat", 63067), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)))
            AddUSCSCodeRow(USCSTable, TextDecoder.Decode("OH-§", 61722), TextDecoder.Decode("Llims orgànics i argiles d’alta plasticitad", 62204), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)))
            AddUSCSCodeRow(USCSTable, TextDecoder.Decode("ML-Ţ", 58220), TextDecoder.Decode("Llims inorgànics i argiles de baixa plasticitat", 60787), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)))
            AddUSCSCodeRow(USCSTable, TextDecoder.Decode("MH-Š", 57772), TextDecoder.Decode("Llims inorgànics d’elevada plasticitat", 60538), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)))
            AddUSCSCodeRow(USCSTable, TextDecoder.Decode("SM-ä", 57969), TextDecoder.Decode("Sorra llimosa", 58111), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)))
            AddUSCSCodeRow(USCSTable, TextDecoder.Decode("SC-Ť", 59850), TextDecoder.Decode("Sorra argilosa", 61237), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)))
            AddUSCSCodeRow(USCSTable, TextDecoder.Decode("SC-SM-Ĵ", 59658), TextDecoder.Decode("Mescla de sorra argilosa i sorra llimosa", 58687), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)))

            AddUSCSCodeRow(USCSTable, TextDecoder.Decode("Entisol-Ż", 57763), TextDecoder.Decode("Entisol-Ż", 62222), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)))
            AddUSCSCodeRow(USCSTable, TextDecoder.Decode("Histosol-Ŏ", 61420), TextDecoder.Decode("Histosol-Ŏ", 58902), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)))
            AddUSCSCodeRow(USCSTable, TextDecoder.Decode("Aridisol-ð", 62760), TextDecoder.Decode("Aridisol-ð", 61649), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)))
            AddUSCSCodeRow(USCSTable, TextDecoder.Decode("Molisol-ė", 60528), TextDecoder.Decode("Molisol-ė", 57710), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)))
            AddUSCSCodeRow(USCSTable, TextDecoder.Decode("Alfisol-ě", 57438), TextDecoder.Decode("Alfisol-ě", 59746), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)))
            AddUSCSCodeRow(USCSTable, TextDecoder.Decode("Spodosol-œ", 60813), TextDecoder.Decode("Spodosol-œ", 61087), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)))
            AddUSCSCodeRow(USCSTable, TextDecoder.Decode("Ultisol-Ķ", 61329), TextDecoder.Decode("Ultisol-Ķ", 60829), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)))
            AddUSCSCodeRow(USCSTable, TextDecoder.Decode("Oxisol-ę", 58136), TextDecoder.Decode("Oxisol-ę", 61085), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)))
            AddUSCSCodeRow(USCSTable, TextDecoder.Decode("Vertisol-Î", 62486), TextDecoder.Decode("Vertisol-Î", 60826), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)))
            AddUSCSCodeRow(USCSTable, TextDecoder.Decode("Inceptisol-Ź", 59797), TextDecoder.Decode("Inceptisol-Ź", 61569), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)))
            AddUSCSCodeRow(USCSTable, TextDecoder.Decode("Gelisol-ğ", 60834), TextDecoder.Decode("Gelisol-ğ", 58499), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)))
            AddUSCSCodeRow(USCSTable, TextDecoder.Decode("Andisol-Ŝ", 57375), TextDecoder.Decode("Andisol-Ŝ", 58469), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)))


            AddUSCSCodeRow(USCSTable, TextDecoder.Decode("Limestone-Ż", 61962), TextDecoder.Decode("Limestone-Ż", 61553), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)))
            AddUSCSCodeRow(USCSTable, TextDecoder.Decode("Marble-ģ", 60926), TextDecoder.Decode("Marble-ģ", 63034), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)))
            AddUSCSCodeRow(USCSTable, TextDecoder.Decode("Ś", 59440), TextDecoder.Decode("Shale-ÿ", 62004), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)))
            AddUSCSCodeRow(USCSTable, TextDecoder.Decode("Sandstone-Ĺ", 63167), TextDecoder.Decode("Sandstone-Ĺ", 62979), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)))
            AddUSCSCodeRow(USCSTable, TextDecoder.Decode("Mudstone-ħ", 58172), TextDecoder.Decode("Mudstone-ħ", 63740), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)))
            AddUSCSCodeRow(USCSTable, TextDecoder.Decode("Granite-ə", 60949), TextDecoder.Decode("Granite-ə", 58502), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)), TextDecoder.Decode("Ś", 59440), New Date(BinaryResources.GetLong(0)))

            Return USCSTable
        End Function

        ''' <summary>
        ''' Adds a row to the USCS code data table
        ''' </summary>
        ''' <param name="USCSTable">The DataTable to add the row to</param>
        ''' <param name="codi">The USCS code</param>
        ''' <param name="descripcio">Description of the material</param>
        ''' <param name="espessorMinimP3m3">Espessor mínim</param>
        ''' <param name="dataCreacio">Data de creació</param>
        ''' <param name="fontespessorMin">Font de l'espessor Mínim</param>
        ''' <param name="dataModif">Data Darrera Modificació</param>
        Private Shared Sub AddUSCSCodeRow(USCSTable As DataTable, codi As String,
                                          descripcio As String, espessorMinimP3m3 As String, dataCreacio As Date,
                                          fontespessorMin As String, dataModif As Date)

            Dim newRow As DataRow = USCSTable.NewRow()
            newRow(TextDecoder.Decode("Codi USCS", 61960)) = codi
            newRow(TextDecoder.Decode("Descripció", 61008)) = descripcio
            newRow(TextDecoder.Decode("Espessor mínim m3p", 59326)) = espessorMinimP3m3
            newRow(TextDecoder.Decode("Data creació", 57815)) = dataCreacio
            newRow(TextDecoder.Decode("Font espessor mínim", 58739)) = fontespessorMin
            newRow(TextDecoder.Decode("Data darrera modificació", 57992)) = dataModif
            USCSTable.Rows.Add(newRow)
        End Sub

        ''' <summary>
        ''' Gets the description of a USCS code
        ''' </summary>
        ''' <param name="codi">The USCS code</param>
        ''' <returns>Description of the material</returns>
        Public Shared Function GetUSCSCodeDescription(codi As String) As String
            Dim rowResult As DataRow() = CreateUSCSCodeTable().Select(String.Format(TextDecoder.Decode("Codi USCS = '{0}'", 62529), codi))

            If rowResult.Length > BinaryResources.GetInt(1) Then
                Return rowResult(BinaryResources.GetInt(1)).Item(TextDecoder.Decode("Descripció", 62444)).ToString()
            Else
                ' No matching row: return the default text
                Return TextDecoder.Decode("Ś", 59076)
            End If
        End Function
        ''' <summary>
        ''' Gets the description of a USCS code index
        ''' </summary>
        ''' <param name="i_adr">The USCS code index</param>
        ''' <returns>Description of the material</returns>
        Public Shared Function GetUSCSCodeDescription(i_adr As Integer) As String
            Return GetUSCSCodeDescription(GetUSCSCodeString(i_adr))
        End Function
        ''' <summary>
        ''' Gets a dictionary of all USCS codes and their values
        ''' </summary>
        ''' <returns>Dictionary with USCS codes as keys and integer values</returns>
        Public Shared Function GetAllUSCSCodes() As Dictionary(Of String, Integer)
            Dim codesDictionary As New Dictionary(Of String, Integer) From {
                {TextDecoder.Decode("GM-Š", 62333), BinaryResources.GetInt(0)},
                {TextDecoder.Decode("SC-Ĵ", 61220), BinaryResources.GetInt(3)},
                {TextDecoder.Decode("GC-Ų", 59349), BinaryResources.GetInt(2)},
                {TextDecoder.Decode("Entisol-Ż", 62418), BinaryResources.GetInt(15)},
                {TextDecoder.Decode("Histosol-Ŏ", 59688), BinaryResources.GetInt(16)},
                {TextDecoder.Decode("Aridisol-ð", 60897), BinaryResources.GetInt(17)},
                {TextDecoder.Decode("Molisol-ė", 57546), BinaryResources.GetInt(18)},
                {TextDecoder.Decode("Alfisol-ě", 57491), BinaryResources.GetInt(19)},
                {TextDecoder.Decode("Spodosol-œ", 61002), BinaryResources.GetInt(20)},
                {TextDecoder.Decode("Ultisol-Ķ", 58644), BinaryResources.GetInt(21)},
                {TextDecoder.Decode("Oxisol-ę", 59933), BinaryResources.GetInt(22)},
                {TextDecoder.Decode("Vertisol-Î", 61922), BinaryResources.GetInt(23)},
                {TextDecoder.Decode("Inceptisol-Ź", 59537), BinaryResources.GetInt(24)},
                {TextDecoder.Decode("Gelisol-ğ", 62188), BinaryResources.GetInt(25)},
                {TextDecoder.Decode("Andisol-Ŝ", 59294), BinaryResources.GetInt(26)},
                {TextDecoder.Decode("Limestone-Ż", 58213), BinaryResources.GetInt(27)},
                {TextDecoder.Decode("Marble-ģ", 59864), BinaryResources.GetInt(28)},
                {TextDecoder.Decode("SC-SM-Ĵ", 59160), BinaryResources.GetInt(14)},
                {TextDecoder.Decode("SpecificGravity-õ", 63206), BinaryResources.GetInt(66)},
                {TextDecoder.Decode("CorrosionRate-Í", 62909), BinaryResources.GetInt(42)},
                {TextDecoder.Decode("Aquifer-Ö", 61608), BinaryResources.GetInt(67)},
                {TextDecoder.Decode("Aquitard-Ñ", 62948), BinaryResources.GetInt(68)},
                {TextDecoder.Decode("Aquiclude-ŝ", 63417), BinaryResources.GetInt(69)},
                {TextDecoder.Decode("PhreaticSource-Ż", 60457), BinaryResources.GetInt(70)},
                {TextDecoder.Decode("ConfinedSpringVein-ó", 59754), BinaryResources.GetInt(71)},
                {TextDecoder.Decode("Well-Ś", 58040), BinaryResources.GetInt(72)},
                {TextDecoder.Decode("PhreaticVerticalWell-ģ", 60978), BinaryResources.GetInt(73)},
                {TextDecoder.Decode("ConfinedVerticalWell-Ŋ", 58328), BinaryResources.GetInt(74)},
                {TextDecoder.Decode("FlowGradient-Ĺ", 63068), BinaryResources.GetInt(75)},
                {TextDecoder.Decode("TargetTDS-ø", 63159), BinaryResources.GetInt(76)},
                {TextDecoder.Decode("Pressure-Ř", 60724), BinaryResources.GetInt(43)},
                {TextDecoder.Decode("SpringDischarge-ń", 61399), BinaryResources.GetInt(77)}
            }

            Return codesDictionary
        End Function
    End Class


End Module
