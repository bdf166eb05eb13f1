''' <summary>
''' Maps integer load-type codes to display text and to coarse groupings for a load-entry user
''' interface. ResetLoadTypeDescriptions builds a string array indexed by code from 0 to 54. Both
''' UpdateComboBox overloads rebuild that array on every call and copy entries 1 to 54 into a
''' WinForms list, so a list position equals the code minus one. QuickDescription answers one code
''' at a time from its own Select Case text, which is kept apart from the array and does not always
''' agree with it (code 0 gives different text in each). ReturnBasicLoadType and IsPermanent
''' classify a code by ranges and explicit cases, and nothing is shared between calls.
''' </summary>
Module LoadTypeHelpers

    ''' <summary>
    ''' Every member is Shared. The constants follow two numbering schemes,
    ''' None/OneAlt/TwoAlt/ThreeAlt and LoadTypeCode0 to LoadTypeCode58, and the two overlap on
    ''' values 0 to 3, so a value there matches a name from either scheme.
    ''' </summary>
    Public Class LoadTypeCatalog

        ''' <summary>
        ''' Has the value 0, the same as LoadTypeCode0, so an array index or Select Case written
        ''' with one name also hits the other.
        ''' </summary>
        Public Const LoadTypeNone As Integer = 0

        ''' <summary>
        ''' Veicular Load.
        ''' </summary>
        Public Const LoadTypeOneAlt As Integer = 1

        ''' <summary>
        ''' Pedestrian Load.
        ''' </summary>
        Public Const LoadTypeTwoAlt As Integer = 2

        ''' <summary>
        ''' Natural Hazard Induced Load.
        ''' </summary>
        Public Const LoadTypeThreeAlt As Integer = 3

        ''' <summary>
        ''' Temporary Load - Meteorological
        ''' </summary>
        Public Const LoadTypeCode0 As Integer = 0

        ''' <summary>
        ''' Earth Dam Construction
        ''' </summary>
        Public Const LoadTypeCode1 As Integer = 1

        ''' <summary>
        ''' Permanent Load - Structures + Deadload
        ''' </summary>
        Public Const LoadTypeCode2 As Integer = 2

        ''' <summary>
        ''' Permanent Load - COMPACTION
        ''' </summary>
        Public Const LoadTypeCode3 As Integer = 3

        ''' <summary>
        ''' Permanent Load - PRESTRESSING
        ''' </summary>
        Public Const LoadTypeCode4 As Integer = 4

        ''' <summary>
        ''' Permanent Load - SETTLEMENTS
        ''' </summary>
        Public Const LoadTypeCode5 As Integer = 5

        ''' <summary>
        ''' Permanent load - SHRINKAGE
        ''' </summary>
        Public Const LoadTypeCode6 As Integer = 6

        ''' <summary>
        ''' Permanent load - CREEP
        ''' </summary>
        Public Const LoadTypeCode7 As Integer = 7


        ''' <summary>
        ''' Permanent Load Thermal Expansion
        ''' </summary>
        Public Const LoadTypeCode8 As Integer = 8

        ''' <summary>
        ''' Permanent Load - XAD
        ''' </summary>
        Public Const LoadTypeCode9 As Integer = 9

        ''' <summary>
        ''' Described as the final-stage prestressing load in both the description array and
        ''' QuickDescription.
        ''' </summary>
        Public Const LoadTypeCode10 As Integer = 10

        ''' <summary>
        ''' Described as wind on the erected structure, and IsPermanent groups it with codes 2 to
        ''' 10.
        ''' </summary>
        Public Const LoadTypeCode11 As Integer = 11


        ''' <summary>
        ''' Accidental load debris flood impact.
        ''' </summary>
        Public Const LoadTypeCode12 As Integer = 12

        ''' <summary>
        ''' Accidental load Earthquake.
        ''' </summary>
        Public Const LoadTypeCode13 As Integer = 13

        ''' <summary>
        ''' Accidental Fire Load
        ''' </summary>
        Public Const LoadTypeCode14 As Integer = 14

        ''' <summary>
        ''' Codes 15 to 23 continue the accidental group in both lookups; 19 repeats the earthquake
        ''' wording of 13 under a separate code.
        ''' </summary>
        Public Const LoadTypeCode15 As Integer = 15
        Public Const LoadTypeCode16 As Integer = 16
        Public Const LoadTypeCode17 As Integer = 17
        Public Const LoadTypeCode18 As Integer = 18
        Public Const LoadTypeCode19 As Integer = 19
        Public Const LoadTypeCode20 As Integer = 20
        Public Const LoadTypeCode21 As Integer = 21
        Public Const LoadTypeCode22 As Integer = 22
        Public Const LoadTypeCode23 As Integer = 23


        ''' <summary>
        ''' Variable load bridge live load - LiverLoad
        ''' </summary>
        Public Const LoadTypeCode24 As Integer = 24

        ''' <summary>
        ''' Variable load bridge live load - LiverLoad
        ''' </summary>
        Public Const LoadTypeCode25 As Integer = 25

        ''' <summary>
        ''' Codes 26 to 28 are the maintenance, special-vehicle and congestion traffic variants; 29
        ''' is the fatigue reduction factor, which ReturnBasicLoadType maps to LoadTypeCode2.
        ''' </summary>
        Public Const LoadTypeCode26 As Integer = 26
        Public Const LoadTypeCode27 As Integer = 27
        Public Const LoadTypeCode28 As Integer = 28
        Public Const LoadTypeCode29 As Integer = 29


        ''' <summary>
        ''' The description array calls this highway bridge traffic loading, while QuickDescription
        ''' returns vehicular bridge load text for it.
        ''' </summary>
        Public Const LoadTypeCode30 As Integer = 30


        Public Const LoadTypeCode31 As Integer = 31
        Public Const LoadTypeCode32 As Integer = 32


        Public Const LoadTypeCode33 As Integer = 33

        ''' <summary>
        ''' Variable load bridge live load - BRAKING
        ''' </summary>
        Public Const LoadTypeCode34 As Integer = 34

        ''' <summary>
        ''' Variable load bridge live load - Longitudinal Resistances
        ''' </summary>
        Public Const LoadTypeCode35 As Integer = 35

        ''' <summary>
        ''' Bridge deck temperature. ReturnBasicLoadType maps it to LoadTypeCode2, the same result
        ''' it gives for 29.
        ''' </summary>
        Public Const LoadTypeCode36 As Integer = 36

        ''' <summary>
        ''' From 37 upward ReturnBasicLoadType returns LoadTypeThreeAlt, which takes in all the rail
        ''' model and crane codes through 58.
        ''' </summary>
        Public Const LoadTypeCode37 As Integer = 37
        Public Const LoadTypeCode38 As Integer = 38
        Public Const LoadTypeCode39 As Integer = 39


        ''' <summary>
        ''' Codes 40 to 45 are short rail load-model labels, and both lookups give them the same
        ''' literal text.
        ''' </summary>
        Public Const LoadTypeCode40 As Integer = 40
        Public Const LoadTypeCode41 As Integer = 41
        Public Const LoadTypeCode42 As Integer = 42
        Public Const LoadTypeCode43 As Integer = 43
        Public Const LoadTypeCode44 As Integer = 44
        Public Const LoadTypeCode45 As Integer = 45


        Public Const LoadTypeCode46 As Integer = 46


        Public Const LoadTypeCode47 As Integer = 47


        Public Const LoadTypeCode48 As Integer = 48


        ''' <summary>
        ''' Codes 49 and 50 both carry the same dash placeholder text in both lookups.
        ''' </summary>
        Public Const LoadTypeCode49 As Integer = 49
        Public Const LoadTypeCode50 As Integer = 50

        '''<summary>
        ''' Accidental - Reserved for Future Uses.
        ''' </summary>
        Public Const LoadTypeCode51 As Integer = 51

        ''' <summary>
        ''' Codes 52 to 54 are the last entries the description array can hold; 55 to 58 exist only
        ''' as QuickDescription cases.
        ''' </summary>
        Public Const LoadTypeCode52 As Integer = 52
        Public Const LoadTypeCode53 As Integer = 53
        Public Const LoadTypeCode54 As Integer = 54
        Public Const LoadTypeCode55 As Integer = 55
        Public Const LoadTypeCode56 As Integer = 56
        Public Const LoadTypeCode57 As Integer = 57
        Public Const LoadTypeCode58 As Integer = 58

        Public Shared LoadTypeDescriptions() As String

        ''' <summary>
        ''' ByRef is required because ReDim gives the caller's variable a new 55-element array
        ''' (indices 0 to 54), discarding whatever it held before, Nothing included.
        ''' </summary>
        Public Shared Sub ResetLoadTypeDescriptions(ByRef LoadDes() As String)

            ReDim LoadDes(LoadTypeNone To LoadTypeCode54)
            ' The order matters because None/Alt and Code0 to Code3 share the values 0 to 3. The
            ' Alt texts written here are overwritten by the Code0 to Code3 lines below, so index 0
            ' ends as the meteorological text, 1 as earth dam, 2 as structures plus deadload and 3
            ' as compaction.
            LoadDes(LoadTypeOneAlt) = "Veicular Load"
            LoadDes(LoadTypeNone) = "For Testing Purposes"
            LoadDes(LoadTypeTwoAlt) = "Pedestrian Load"
            LoadDes(LoadTypeThreeAlt) = "Natural Hazard Load"
            LoadDes(LoadTypeCode0) = "Temporary Meteorological Load"
            LoadDes(LoadTypeCode1) = "Temporary Earth Dam Construction"
            LoadDes(LoadTypeCode2) = "Permanent Load - Structures + Deadload"
            LoadDes(LoadTypeCode3) = "Permanent Load - Compaction"
            LoadDes(LoadTypeCode4) = "Permanent Load - Prestressing"
            LoadDes(LoadTypeCode5) = "Permanent Load - Settlements"
            LoadDes(LoadTypeCode6) = "Permanent Load - Shrinkage"
            LoadDes(LoadTypeCode7) = "Permanent Load - Creep"
            LoadDes(LoadTypeCode8) = "Permanent Load - Thermal Expansion"
            LoadDes(LoadTypeCode9) = "Permanent - XAD"
            LoadDes(LoadTypeCode10) = "Permanent Load - Prestressing (Final Stage)"
            LoadDes(LoadTypeCode11) = "Permanent Load - Wind on Erected Structure"
            LoadDes(LoadTypeCode12) = "Accidental - Debris Flood Impact"
            LoadDes(LoadTypeCode13) = "Accidental Earthquake Load"
            LoadDes(LoadTypeCode14) = "Accidental Fire Load"
            LoadDes(LoadTypeCode15) = "Accidental Load due to Collision with Aircrafts"
            LoadDes(LoadTypeCode16) = "Accidental Tsunamic Loading"
            LoadDes(LoadTypeCode17) = "Accidental Load - Explosions"
            LoadDes(LoadTypeCode18) = "Accidental Load - Wild Fire"
            LoadDes(LoadTypeCode19) = "Accidental Load - Earthquake"
            LoadDes(LoadTypeCode20) = "Accidental Load - Water"
            LoadDes(LoadTypeCode21) = "Accidental Load - Dam Failure"
            LoadDes(LoadTypeCode22) = "Accidental Load - Avalanche"
            LoadDes(LoadTypeCode23) = "Accidental Load - Settlements"
            ' Codes 24 and 25 get identical text, so a list filled from this array shows two equal
            ' entries next to each other.
            LoadDes(LoadTypeCode24) = "Variable Bridge Traffic Load"
            LoadDes(LoadTypeCode25) = "Variable Bridge Traffic Load"
            LoadDes(LoadTypeCode26) = "Variable Bridge Traffic Load - Maintenance Vehicle"
            LoadDes(LoadTypeCode27) = "Variable Bridge Traffic Load - Special Vehicles"
            LoadDes(LoadTypeCode28) = "Variable Bridge Traffic Load - Congestion"
            LoadDes(LoadTypeCode29) = "Reduction Factor for Loading Fatigue Verification"
            LoadDes(LoadTypeCode30) = "Highway Bridge Traffic Loading"
            LoadDes(LoadTypeCode31) = "Railway Bridge Traffic Loading"
            LoadDes(LoadTypeCode32) = "Railway Bridge Special Loading"
            LoadDes(LoadTypeCode33) = "Railway Bridge Traffic Loading"
            LoadDes(LoadTypeCode34) = "Variable Load Braking or Acceleration"
            LoadDes(LoadTypeCode35) = "Variable Load Longitudinal Resistances"
            LoadDes(LoadTypeCode36) = "Bridge Deck Temperature Loading"
            LoadDes(LoadTypeCode37) = "Ferroviary Bridge Traffic Load"
            LoadDes(LoadTypeCode38) = "UIC 71"
            LoadDes(LoadTypeCode39) = "SW"
            LoadDes(LoadTypeCode40) = "LM 71"
            LoadDes(LoadTypeCode41) = "LM 71 + LM 71"
            LoadDes(LoadTypeCode42) = "Sw/0"
            LoadDes(LoadTypeCode43) = "Sw/2"
            LoadDes(LoadTypeCode44) = "1.1 x UIT 71"
            LoadDes(LoadTypeCode45) = "1.1 x Sw/2 + LM 71"
            LoadDes(LoadTypeCode46) = "Variable Load Crane"
            LoadDes(LoadTypeCode47) = "Variable Load Marine Crane"
            LoadDes(LoadTypeCode48) = "Variable Load Crane - Stanchion"

            LoadDes(LoadTypeCode49) = "- - -"
            LoadDes(LoadTypeCode50) = "- - -"

            LoadDes(LoadTypeCode51) = "Other Load Type"

            ' LoadTypeCode54 is the upper bound set by the ReDim above; giving text to 55 or a
            ' later code needs that bound raised first, or the assignment throws
            ' IndexOutOfRangeException.
            LoadDes(LoadTypeCode52) = "Q_vehicle"
            LoadDes(LoadTypeCode53) = "Q_trailer"
            LoadDes(LoadTypeCode54) = "Q_truck"

        End Sub

        ''' <summary>
        ''' Select Case runs the first matching case. Because Code0 to Code3 have no cases of their
        ''' own, 0 and 1 both return the vehicular text, 2 the pedestrian text and 3 the natural
        ''' hazard text. A value outside 0 to 58, such as 99 or -1, falls to Case Else and returns
        ''' the same text as code 51.
        ''' </summary>
        Public Shared Function QuickDescription(ByRef loadType As Integer) As String

            Select Case loadType
                Case LoadTypeOneAlt
                    Return ("Veicular Load")
                Case LoadTypeNone
                    Return ("Veicular Load")
                Case LoadTypeTwoAlt
                    Return ("Pedestrian Load")
                Case LoadTypeThreeAlt
                    Return ("Natural Hazard Load")
                Case LoadTypeCode4
                    Return ("Permanent Load - Prestressing")
                Case LoadTypeCode5
                    Return ("Permanent Load - Settlements")
                Case LoadTypeCode6
                    Return ("Permanent Load - Shrinkage")
                Case LoadTypeCode7
                    Return ("Permanent Load - Creep")
                Case LoadTypeCode8
                    Return ("Permanent Load - Thermal Expansion")
                Case LoadTypeCode9
                    Return ("Permanent Load - XAD")
                Case LoadTypeCode10
                    Return ("Permanent Load - Prestressing (Final Stage)")
                Case LoadTypeCode11
                    Return ("Permanent Load - Wind on Erected Structures")
                Case LoadTypeCode12
                    Return ("Accidental - Debris Flood Impact")
                Case LoadTypeCode13
                    Return ("Accidental Earthquake Load")
                Case LoadTypeCode14
                    Return ("Accidental Fire Load")
                Case LoadTypeCode15
                    Return ("Accidental Load due to Collision with Aircraft")
                Case LoadTypeCode16
                    Return ("Accidental Tsunamic Loading")
                Case LoadTypeCode17
                    Return ("Accidental Explosion Loading")
                Case LoadTypeCode18
                    Return ("Accidental Load - Wild Fire")
                Case LoadTypeCode19
                    Return ("Accidental Load - Earthquake")
                Case LoadTypeCode20
                    Return ("Accidental Load - Water")
                Case LoadTypeCode21
                    Return ("Accidental Load - Dam Failure")
                Case LoadTypeCode22
                    Return ("Accidental Load - Snow")
                Case LoadTypeCode23
                    Return ("Accidental Load - Settlements")
                Case LoadTypeCode24
                    Return ("Variable Bridge Traffic Load")
                Case LoadTypeCode25
                    Return TextDecoder.Decode("", 59138)
                Case LoadTypeCode26
                    Return ("Variable Bridge Traffic Load - Maintenance Vehicle")
                Case LoadTypeCode27
                    Return ("Variable Bridge Traffic Load - Special Vehicles")
                Case LoadTypeCode28
                    Return ("Variable Bridge Traffic Load - Congestion")
                Case LoadTypeCode29
                    Return ("Reduction Factor for Loading Fatigue Verification")
                Case LoadTypeCode30
                    Return ("Veicular Bridge Load")
                Case LoadTypeCode31
                    Return ("Railway Bridge Traffic Loading")
                Case LoadTypeCode32
                    Return ("Bridge Special Loading")
                Case LoadTypeCode33
                    Return ("Railway Traffic Loading UIC")
                Case LoadTypeCode34
                    Return ("Variable Load Braking or Acceleration")
                Case LoadTypeCode35
                    Return ("Variable Load Longitudinal Resistances")
                Case LoadTypeCode36
                    Return ("Variable Load Thermal Effects")
                Case LoadTypeCode37
                    Return ("Ferroviary Bridge Traffic Load")
                Case LoadTypeCode38
                    Return ("UIC 71")
                Case LoadTypeCode39
                    Return ("SW")
                Case LoadTypeCode40
                    Return ("LM 71")
                Case LoadTypeCode41
                    Return ("LM 71 + LM 71")
                Case LoadTypeCode42
                    Return ("Sw/0")
                Case LoadTypeCode43
                    Return ("Sw/2")
                Case LoadTypeCode44
                    Return ("1.1 x UIT 71")
                Case LoadTypeCode45
                    Return ("1.1 x Sw/2 + LM 71")
                Case LoadTypeCode46
                    Return ("Variable Load Crane")
                Case LoadTypeCode47
                    Return ("Variable Load Marine Crane")
                Case LoadTypeCode48
                    Return ("Variable Load Crane - Stanchion")
                Case LoadTypeCode49
                    Return ("- - -")
                Case LoadTypeCode50
                    Return ("- - -")
                Case LoadTypeCode51
                    Return ("Other Load Type")
                Case LoadTypeCode52
                    Return TextDecoder.Decode("", 63456)
                Case LoadTypeCode53
                    Return TextDecoder.Decode("", 62548)
                Case LoadTypeCode54
                    Return TextDecoder.Decode("", 61162)
                Case LoadTypeCode55
                    Return TextDecoder.Decode("", 63248)
                Case LoadTypeCode56
                    Return TextDecoder.Decode("", 58652)
                Case LoadTypeCode57
                    Return TextDecoder.Decode("", 63622)
                Case LoadTypeCode58
                    Return TextDecoder.Decode("", 58065)
                Case Else
                    Return ("Other Load Type")
            End Select
        End Function

        ''' <summary>
        ''' The three branches leave codes 4 to 28 and 30 to 35 unmatched, so no Return runs for
        ''' them and the function yields the Integer default 0. For example, 12 returns 0 and 40
        ''' returns 3.
        ''' </summary>
        Public Shared Function ReturnBasicLoadType(ByRef loadType As Integer) As Integer

            ' Any value up to 3, negatives included, comes back unchanged; 2 returns 2 and -5
            ' returns -5.
            If loadType <= LoadTypeThreeAlt Then
                Return loadType

            ElseIf loadType = LoadTypeCode29 Or loadType = LoadTypeCode36 Then

                Return LoadTypeCode2


            ElseIf loadType < LoadTypeCode24 And loadType > LoadTypeCode36 Then

                Return LoadTypeOneAlt

            ElseIf loadType >= LoadTypeCode37 Then

                Return LoadTypeThreeAlt

            End If

        End Function

        ''' <summary>
        ''' Clearing first means repeated calls replace the items rather than append to them. The
        ''' description array is rebuilt from scratch on every call.
        ''' </summary>
        Public Shared Sub UpdateComboBox(ByRef comboBox As System.Windows.Forms.ComboBox)

            comboBox.Items.Clear()

            Dim Des() As String = Nothing
            ResetLoadTypeDescriptions(Des)

            Dim i As Integer
            ' The loop starts at 1, so index 0 is never listed. GetUpperBound(0) is 54, so 54
            ' items are added and item k holds the text for code k+1; for example, item 0 is the
            ' earth dam text for code 1.
            For i = 1 To Des.GetUpperBound(0)
                comboBox.Items.Add(Des(i))
            Next

        End Sub

        ''' <summary>
        ''' Fills a DataGridView combo column the same way as the ComboBox overload. The cell values
        ''' are the description strings themselves, so codes with equal text (24 and 25, 49 and 50)
        ''' cannot be told apart by value.
        ''' </summary>
        Public Shared Sub UpdateComboBox(ByRef column As System.Windows.Forms.DataGridViewComboBoxColumn)

            column.Items.Clear()

            Dim Des() As String = Nothing
            ResetLoadTypeDescriptions(Des)

            Dim i As Integer
            ' As in the ComboBox overload, starting at 1 skips code 0, so column item k describes
            ' code k+1.
            For i = 1 To Des.GetUpperBound(0)
                column.Items.Add(Des(i))
            Next

        End Sub

        ''' <summary>
        ''' Two outcomes are possible. Codes 2 through 11 return mIN (False); every other value,
        ''' including 0, 1, 12 and anything outside the defined codes, returns mOUT (True).
        ''' </summary>
        Public Shared Function IsPermanent(ByRef loadType As Integer) As Boolean

            Const mOUT As Boolean = True
            Const mIN As Boolean = False

            ' Setting the function name first sets the result for any value that matches no case,
            ' since the Select below has no Case Else.
            IsPermanent = mOUT

            Select Case loadType
                Case LoadTypeCode2
                    Return mIN
                Case LoadTypeCode3
                    Return mIN
                Case LoadTypeCode4
                    Return mIN
                Case LoadTypeCode5
                    Return mIN
                Case LoadTypeCode6
                    Return mIN
                Case LoadTypeCode7
                    Return mIN
                Case LoadTypeCode8
                    Return mIN
                Case LoadTypeCode9
                    Return mIN
                Case LoadTypeCode10
                    Return mIN
                Case LoadTypeCode11
                    Return mIN
            End Select

        End Function

    End Class


End Module
